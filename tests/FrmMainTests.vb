Imports System.Reflection

''' <summary>
''' Drives frmMain as a user does: the form shown, its buttons pressed, its dialogs answered.
''' Application.StartupPath is the runner's folder, the test output beside CFSESelector.exe, so
''' setting.ini and work\ are written there; each test removes them.
''' </summary>
Public Class FrmMainTests
    Implements IDisposable

    Private ReadOnly strApp As String = Application.StartupPath
    Private ReadOnly strSetting As String = Path.Combine(strApp, "setting.ini")
    ''' <summary>
    ''' A fresh folder under the system temp path for each test instance, since xUnit builds one
    ''' instance per test; it is created in New and removed with all its contents in Dispose, so the
    ''' waves, INI files and zips a test makes go with it.
    ''' </summary>
    Private ReadOnly strTemp As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Gets the text of each message box that Answer accepts; Start clears it so that a test sees
    ''' only the messages from its own presses.
    ''' </summary>
    Private ReadOnly strMessages As New List(Of String)
    Private ReadOnly frm As New CF_SE_Selector.frmMain
    ''' <summary>
    ''' Looked up by name in the form's own Controls, so this is Nothing unless lstSE sits directly
    ''' on the form.
    ''' </summary>
    Private ReadOnly lst As ListBox = frm.Controls("lstSE")

    Public Sub New()
        Directory.CreateDirectory(strTemp)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
        ' The form is disposed before setting.ini is deleted; File.Delete does not throw when the
        ' form never created the file.
        File.Delete(strSetting)
        Directory.Delete(strTemp, True)
    End Sub

    ''' <summary>
    ''' Runs the action while a timer answers each dialog it opens: a file dialog gets the next
    ''' path in its file-name box, a message box is accepted and its text kept in strMessages.
    ''' </summary>
    Private Sub Answer(ByVal action As Action, ByVal ParamArray strPaths() As String)
        ' Shared with the Tick handler: each file dialog takes strPaths(intNext) and moves it on
        ' by one.
        Dim intNext As Integer
        ' A Windows Forms timer ticks on the UI thread, so Tick runs only while a message loop
        ' pumps, which is while a modal dialog opened by the action is showing.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick,
            Sub()
                ' Takes the last opened visible form other than frm that has an accept button, and
                ' treats it as the dialog in front.
                Dim dlg As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f IsNot frm AndAlso f.Visible AndAlso f.AcceptButton IsNot Nothing)
                If dlg Is Nothing Then Return
                Dim cbo As ComboBox = FileNameBox(dlg)
                If cbo Is Nothing Then
                    ' No drop-down means a message box, whose text is read from its non-public
                    ' msgbox_text field; if that field is absent, GetValue fails on Nothing and
                    ' the test fails.
                    strMessages.Add(dlg.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg))
                Else
                    ' The folder first: Mono's dialog refuses a file while its own folder is missing.
                    If Directory.Exists(Path.GetDirectoryName(strPaths(intNext))) Then
                        ' For a path such as strTemp/a/one.wav, strTemp/a is entered and accepted
                        ' first, and the full path is then typed and accepted below.
                        cbo.Text = Path.GetDirectoryName(strPaths(intNext))
                        dlg.AcceptButton.PerformClick()
                    End If
                    cbo.Text = strPaths(intNext)
                    intNext = intNext + 1
                End If
                ' Pressed from the message loop, not from within Tick, so that a message box the
                ' press opens is answered by a later tick.
                dlg.BeginInvoke(New MethodInvoker(AddressOf dlg.AcceptButton.PerformClick))
            End Sub
        tmr.Start()
        Try
            action()
        Finally
            ' Disposed even when the action throws, so that no tick can answer a dialog opened by
            ' a later test.
            tmr.Dispose()
        End Try
        ' Every path passed in must have been used: Press("btnSave", strSaved) fails unless
        ' exactly one file dialog opened.
        Assert.Equal(strPaths.Length, intNext)
    End Sub

    ''' <summary>
    ''' The file-name box of a file dialog, its only plain drop-down; Nothing in a message box.
    ''' </summary>
    Private Function FileNameBox(ByVal ctl As Control) As ComboBox
        Dim cbo As ComboBox
        ' A depth-first search in Controls order: a DropDown-style ComboBox is returned as it is,
        ' while any other control, including a combo box of another style, is searched within.
        For Each c As Control In ctl.Controls
            cbo = TryCast(c, ComboBox)
            If cbo Is Nothing OrElse cbo.DropDownStyle <> ComboBoxStyle.DropDown Then
                cbo = FileNameBox(c)
            End If
            If cbo IsNot Nothing Then
                Return cbo
            End If
        Next
        Return Nothing
    End Function

    Private Sub Start()
        ' Showing the form can open a message box, which Answer accepts, and the clear then hides
        ' it from the test.
        Answer(AddressOf frm.Show)
        strMessages.Clear()
    End Sub

    Private Sub Press(ByVal strButton As String, ByVal ParamArray strPaths() As String)
        ' PerformClick runs the click handler on this thread, so any modal dialog it opens is
        ' answered by Answer's timer before the call returns.
        Answer(AddressOf CType(frm.Controls(strButton), Button).PerformClick, strPaths)
    End Sub

    ''' <summary>
    ''' A valid, silent PCM wave file, so that Play can load it.
    ''' </summary>
    Private Function MakeWave(ByVal strName As String) As String
        Dim strPath As String = Path.Combine(strTemp, strName)
        Directory.CreateDirectory(Path.GetDirectoryName(strPath))
        ' BinaryWriter writes each Integer as four little-endian bytes and these ASCII chars as
        ' one byte each, giving a 44-byte header.
        Using w As New BinaryWriter(File.Create(strPath))
            w.Write("RIFF".ToCharArray())
            ' The RIFF size counts everything after its own eight bytes: 44 + 800 - 8 = 836.
            w.Write(36 + 800)
            w.Write("WAVEfmt ".ToCharArray())
            ' The fmt chunk is 16 bytes: &H10001 packs PCM format 1 with one channel, then an 8000
            ' Hz rate and 8000 bytes per second, and &H80001 packs a block align of 1 with 8 bits
            ' per sample.
            For Each intField As Integer In {16, &H10001, 8000, 8000, &H80001}
                w.Write(intField)
            Next
            w.Write("data".ToCharArray())
            w.Write(800)
            ' For 8-bit PCM, 128 is the silent midpoint, and 800 bytes at 8000 bytes per second
            ' last 0.1 s.
            w.Write(Enumerable.Repeat(CByte(128), 800).ToArray())
        End Using
        Return strPath
    End Function

    ''' <summary>
    ''' The file that Play loaded. Mono's Play loads it on another thread, so this waits for the
    ''' load, before the test removes the file.
    ''' </summary>
    Private Function PlayedFile() As String
        Dim objPlayer As Media.SoundPlayer = frm.GetType().GetField("player", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)
        ' Waits at most 10000 ms; on a timeout SpinUntil returns False, and the location is still
        ' returned.
        Threading.SpinWait.SpinUntil(Function() objPlayer.IsLoadCompleted, 10000)
        ' Backslashes become slashes before GetFullPath, so a location stored with Windows
        ' separators can match the path MakeWave returned.
        Return Path.GetFullPath(objPlayer.SoundLocation.Replace("\", "/"))
    End Function

    <Fact>
    Public Sub FirstStartCreatesSettingsListsSlotsAndRemovesWork()
        File.Delete(strSetting)
        ' Made beforehand so that the last assertion shows startup removing it.
        Directory.CreateDirectory(Path.Combine(strApp, "work"))
        Answer(AddressOf frm.Show)
        Assert.Equal({"設定ファイルがないので作成します"}, strMessages)
        Assert.True(File.Exists(strSetting))
        ' Each Caption has a slot, numbered 0 to 83.
        Assert.Equal(84, lst.Items.Count)
        Assert.Equal("BL : ヘッドショット", lst.Items(0))
        Assert.Equal("? : stage_start_TM", lst.Items(83))
        Assert.False(Directory.Exists(Path.Combine(strApp, "work")))
    End Sub

    <Fact>
    Public Sub SlotListEndsAtFirstMissingCaption()
        ' Caption2 is missing, so Caption3 is never reached; no message appears because the file
        ' exists.
        File.WriteAllLines(strSetting, {"[english]", "Caption0=a", "Caption1=b", "Caption3=d", "Write0=w0", "Write1=w1"})
        Answer(AddressOf frm.Show)
        Assert.Empty(strMessages)
        Assert.Equal({"a", "b"}, lst.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub PlayPlaysChosenWaveElseGameFile()
        Start()
        ' The installed path points at strTemp, and the reload makes the game's wave for slot 0
        ' resolve under it.
        Call New CF_SE_Selector.InitialFile().SetInitial(strSetting, "common", "CrossfireInstalledPath", strTemp)
        frm.OpenSettingFile("english")
        Dim strGame As String = MakeWave("rez/Snd2/english/Message/Headshot_BL.wav")
        Press("btnPlay")
        Assert.Equal(strGame, PlayedFile())
        Dim strMine As String = MakeWave("mine.wav")
        Press("btnChange", strMine)
        Press("btnPlay")
        Assert.Equal(strMine, PlayedFile())
    End Sub

    <Fact>
    Public Sub ChangeChoosesWaveAndDoubleClickRefusesSameNameFromOtherFolder()
        Start()
        Press("btnChange", MakeWave("a/one.wav"))
        Assert.Equal("BL : ヘッドショット - one.wav", lst.Items(0))
        lst.SelectedIndex = 1
        ' Calls the protected OnMouseDoubleClick through reflection, as a two-click left press at
        ' (5, 5) on the selected slot 1.
        Dim doubleClick As Action = Sub() GetType(Control).GetMethod("OnMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lst, {New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)})
        Answer(doubleClick, MakeWave("b/one.wav"))
        ' b/one.wav has the same name as a/one.wav, already chosen for slot 0, from another
        ' folder, so it is refused and slot 1 keeps no wave.
        Assert.Equal({"別々のフォルダに保存されているファイル名が同じWAVEファイルは扱うことができません。"}, strMessages)
        Assert.Equal("BL : ナイフキル", lst.Items(1))
        Answer(doubleClick, Path.Combine(strTemp, "a/one.wav"))
        Assert.Equal("BL : ナイフキル - one.wav", lst.Items(1))
    End Sub

    <Fact>
    Public Sub ClearEmptiesOneSlotAndClearAllEveryOne()
        Dim strSaved As String = Path.Combine(strTemp, "saved.ini")
        Start()
        Press("btnChange", MakeWave("one.wav"))
        lst.SelectedIndex = 1
        Press("btnChange", MakeWave("two.wav"))
        Press("btnClear")
        Assert.Equal("BL : ナイフキル", lst.Items(1))
        Assert.Equal("BL : ヘッドショット - one.wav", lst.Items(0))
        Press("btnClearAll")
        Assert.Equal("BL : ヘッドショット", lst.Items(0))
        ' With every slot empty, the file dialog is still answered, yet no file is written.
        Press("btnSave", strSaved)
        Assert.False(File.Exists(strSaved))
    End Sub

    <Fact>
    Public Sub CopyButtonsCopyChoicesAcrossTeams()
        Start()
        Press("btnChange", MakeWave("bl.wav"))
        ' BL slot 0 maps to GR slot 41.
        Press("btnCopyBLGR")
        Assert.Equal("GR : ヘッドショット - bl.wav", lst.Items(41))
        lst.SelectedIndex = 41
        Press("btnClear")
        lst.SelectedIndex = 42
        Press("btnChange", MakeWave("gr.wav"))
        ' GR slot 41 is empty again, so copying clears BL slot 0, while slot 42 gives its wave to
        ' slot 1.
        Press("btnCopyGRBL")
        Assert.Equal("BL : ヘッドショット", lst.Items(0))
        Assert.Equal("BL : ナイフキル - gr.wav", lst.Items(1))
        Assert.Equal("? : stage_start_DM", lst.Items(80))
    End Sub

    <Fact>
    Public Sub SaveWritesChoicesReplacingOldFile()
        Dim strSaved As String = Path.Combine(strTemp, "saved.ini")
        Dim strWave As String = MakeWave("gr.wav")
        ' copy1 must vanish: Save replaces the whole file and does not merge into it.
        File.WriteAllLines(strSaved, {"[files]", "copy0=x,y", "copy1=x,y"})
        Start()
        lst.SelectedIndex = 41
        Press("btnChange", strWave)
        Press("btnSave", strSaved)
        ' Keys start at copy0, and each value is the wave path, a comma, then the slot's write
        ' path.
        Assert.Equal({"[files]", "copy0=" & strWave & ",rez\Snd2\english\Message\Headshot_GR.wav"}, File.ReadAllLines(strSaved))
    End Sub

    <Fact>
    Public Sub OpenLoadsChoicesByWritePathAndClearsOthers()
        Dim strOpen As String = Path.Combine(strTemp, "open.ini")
        ' copy1 names no slot and is ignored; since copy3 is missing, copy4 is never loaded, and
        ' slot 41 stays empty.
        File.WriteAllLines(strOpen, {"[files]", "copy0=/w/a.wav,rez\Snd2\english\Message\Knifekill_GR.wav", "copy1=/w/b.wav,no\slot.wav", "copy2=/w/c.wav,rez\Snd2\english\Message\Knifekill_BL.wav", "copy4=/w/d.wav,rez\Snd2\english\Message\Headshot_GR.wav"})
        Start()
        Press("btnChange", MakeWave("old.wav"))
        Press("btnOpen", strOpen)
        Assert.Equal("BL : ヘッドショット", lst.Items(0))
        Assert.Equal("BL : ナイフキル - c.wav", lst.Items(1))
        Assert.Equal("GR : ヘッドショット", lst.Items(41))
        Assert.Equal("GR : ナイフキル - a.wav", lst.Items(42))
    End Sub

    <Fact>
    Public Sub MakePackageZipsWavesWithSetupIni()
        Dim strZip As String = Path.Combine(strTemp, "pack.zip")
        Start()
        Press("btnChange", MakeWave("one.wav"))
        lst.SelectedIndex = 60
        Press("btnChange", MakeWave("two.wav"))
        Press("btnMakePackage", strZip)
        Assert.Empty(strMessages)
        Using objZip As New Compression.ZipArchive(File.OpenRead(strZip))
            Assert.Equal({"one.wav", "setup.ini", "two.wav"}, objZip.Entries.Select(Function(e) e.FullName).OrderBy(Function(n) n))
            Using objReader As New StreamReader(objZip.GetEntry("setup.ini").Open())
                ' The split is on LF only, so the expected lines assume setup.ini has no CR line
                ' endings.
                Assert.Equal({"[files]", "copy0=one.wav,rez\Snd2\english\Message\Headshot_BL.wav", "copy1=two.wav,rez\Snd2\english\Message\Found_B_Bomb_GR_1_C.wav"}, objReader.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries))
            End Using
        End Using
        Assert.False(Directory.Exists(Path.Combine(strApp, "work")))
    End Sub

    <Fact>
    Public Sub MakePackageFallsBackToFolderWhenZipFails()
        Start()
        Press("btnChange", MakeWave("one.wav"))
        ' The zip cannot be made in a missing folder, so the files go into a folder named after
        ' the zip without its extension, missing/pack.
        Press("btnMakePackage", Path.Combine(strTemp, "missing", "pack.zip"))
        Assert.Equal({Path.Combine(strTemp, "missing") & "\pack 内のファイルを手動で圧縮してください"}, strMessages)
        Assert.Equal({"one.wav", "setup.ini"}, Directory.GetFiles(Path.Combine(strTemp, "missing", "pack")).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        Assert.False(Directory.Exists(Path.Combine(strApp, "work")))
    End Sub

    <Fact>
    Public Sub BootInstallerStartsSetupBesideProgramElseSaysMissing()
        Dim strSetup As String = Path.Combine(strApp, "CF_SE_Setup.exe")
        Dim started As List(Of Process)
        Start()
        ' The file is put back in Finally, so that a failing press does not leave the installer
        ' missing for the second press.
        File.Move(strSetup, strSetup & ".away")
        Try
            Press("btnBootInstaller")
        Finally
            File.Move(strSetup & ".away", strSetup)
        End Try
        Assert.Equal({"CF_SE_Setup.exe が見つかりませんでした"}, strMessages)
        Press("btnBootInstaller")
        ' Finds the started installer by reading each mono-sgen process's command line from /proc,
        ' which exists only on Linux, then kills it.
        started = Process.GetProcessesByName("mono-sgen").Where(Function(p) File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains("CF_SE_Setup.exe")).ToList()
        started.ForEach(Sub(p) p.Kill())
        Assert.NotEmpty(started)
    End Sub
End Class
