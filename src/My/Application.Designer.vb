Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Age_Launcher.frmMain
        End Sub
    End Class
End Namespace
