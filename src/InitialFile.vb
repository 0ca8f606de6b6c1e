Imports System.IO
Imports System.Text

''' <summary>
''' The program's INI helper: [section] headers and key=value lines, read and written as UTF-8.
''' Section and key names are matched without regard to case, as the Windows profile-string calls
''' did.
''' </summary>
Public Class InitialFile
    ''' <summary>
    ''' Returns the key's value, or strDefault when the file, the section or the key is missing.
    ''' </summary>
    Public Function GetInitial(ByVal strFileName As String, ByVal strSection As String, ByVal strKey As String, ByVal strDefault As String) As String
        Dim strLines As List(Of String) = ReadLines(strFileName)
        Dim intRow As Integer
        Dim strLine As String

        intRow = FindKey(strLines, strSection, strKey, 0)
        If intRow < 0 Then
            Return strDefault
        End If
        strLine = strLines(intRow)
        Return strLine.Substring(strLine.IndexOf("=") + 1).Trim()
    End Function

    ''' <summary>
    ''' Replaces the key's value where it stands, or adds the key at the end of its section, or
    ''' adds the section at the end of the file. The file is created when missing; every other line
    ''' is left alone.
    ''' </summary>
    Public Sub SetInitial(ByVal strFileName As String, ByVal strSection As String, ByVal strKey As String, ByVal strValue As String)
        Dim strLines As List(Of String) = ReadLines(strFileName)
        Dim intRow As Integer
        Dim intEnd As Integer

        intRow = FindKey(strLines, strSection, strKey, intEnd)
        If intRow >= 0 Then
            strLines(intRow) = strKey & "=" & strValue
        ElseIf intEnd >= 0 Then
            strLines.Insert(intEnd, strKey & "=" & strValue)
        Else
            strLines.Add("[" & strSection & "]")
            strLines.Add(strKey & "=" & strValue)
        End If
        File.WriteAllLines(strFileName, strLines, New UTF8Encoding(False))
    End Sub

    ''' <summary>
    ''' The file's lines, or none when the file is missing.
    ''' </summary>
    Private Function ReadLines(ByVal strFileName As String) As List(Of String)
        Dim strLines As New List(Of String)
        If File.Exists(strFileName) = True Then
            strLines.AddRange(File.ReadAllLines(strFileName, Encoding.UTF8))
        End If
        Return strLines
    End Function

    ''' <summary>
    ''' Returns the row of the key in the first section of that name, or -1. intEnd receives the
    ''' row after the section's last non-blank line, or -1 when there is no such section.
    ''' </summary>
    Private Function FindKey(ByVal strLines As List(Of String), ByVal strSection As String, ByVal strKey As String, ByRef intEnd As Integer) As Integer
        Dim i As Integer
        Dim strLine As String
        Dim blnInSection As Boolean

        intEnd = -1
        For i = 0 To strLines.Count - 1
            strLine = strLines(i).Trim()
            If strLine.StartsWith("[") And strLine.EndsWith("]") Then
                If blnInSection = True Then
                    Exit For
                End If
                blnInSection = String.Compare(strLine.Substring(1, strLine.Length - 2).Trim(), strSection, True) = 0
                If blnInSection = True Then
                    intEnd = i + 1
                End If
            ElseIf blnInSection = True And strLine <> "" Then
                intEnd = i + 1
                If strLine.IndexOf("=") > 0 AndAlso String.Compare(strLine.Substring(0, strLine.IndexOf("=")).Trim(), strKey, True) = 0 Then
                    Return i
                End If
            End If
        Next i
        Return -1
    End Function
End Class
