Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ControlC_Installer.frmMain
        End Sub
    End Class
End Namespace
