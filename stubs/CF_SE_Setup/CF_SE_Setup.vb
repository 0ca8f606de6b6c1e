' A plain stand-in for CF_SE_Setup.exe, the companion installer, which this project does not
' hold: started, it says what it is and the folder it was started in, and does nothing else.
Module CF_SE_Setup
    Sub Main()
        MsgBox("CF_SE_Setup.exe (インストーラ) の代わりのスタンドインです。" & vbCrLf & "起動フォルダ: " & CurDir(), MsgBoxStyle.Information, "CF_SE_Setup")
    End Sub
End Module
