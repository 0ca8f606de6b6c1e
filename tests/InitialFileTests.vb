Imports System.Text

''' <summary>
''' The INI rules that every job rests on: lookup, default, in-place replacement and additions.
''' </summary>
Public Class InitialFileTests
    Implements IDisposable

    ''' <summary>
    ''' GetTempFileName creates the file empty; Dispose removes whatever the test left.
    ''' </summary>
    Private ReadOnly strFile As String = Path.GetTempFileName()
    Private ReadOnly objIni As New CF_SE_Selector.InitialFile

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub GetInitialMatchesWithoutCaseElseGivesDefault()
        File.Delete(strFile)
        Assert.Equal("d", objIni.GetInitial(strFile, "s", "k", "d"))
        ' [S] matches s without case, and the value after the first = is trimmed to v=1; x=2 sits
        ' in a second [s] section, which FindKey never reaches.
        File.WriteAllLines(strFile, {"[other]", "k=1", "[S]", "K = v=1 ", "[s]", "x=2"})
        Assert.Equal("v=1", objIni.GetInitial(strFile, "s", "k", "d"))
        Assert.Equal("d", objIni.GetInitial(strFile, "none", "k", "d"))
        Assert.Equal("d", objIni.GetInitial(strFile, "s", "x", "d"))
    End Sub

    <Fact>
    Public Sub SetInitialReplacesInPlaceAndAddsAtSectionEnd()
        File.WriteAllLines(strFile, {"; note", "[A]", "X=1", "y=2", "", "[B]", "z=3"})
        ' x is replaced in place, written with the argument's case; new goes in after y=2, before
        ' the blank line, and [c] is appended at the end.
        objIni.SetInitial(strFile, "a", "x", "ヘッドショット")
        objIni.SetInitial(strFile, "a", "new", "4")
        objIni.SetInitial(strFile, "c", "k", "5")
        Assert.Equal({"; note", "[A]", "x=ヘッドショット", "y=2", "new=4", "", "[B]", "z=3", "[c]", "k=5"}, File.ReadAllLines(strFile, Encoding.UTF8))
    End Sub
End Class
