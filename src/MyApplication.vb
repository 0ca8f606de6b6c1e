Namespace My
    ''' <summary>
    ''' The Visual Basic application framework starts the program here and opens frmMain.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.CF_SE_Selector.frmMain
        End Sub
    End Class
End Namespace
