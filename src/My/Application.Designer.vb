Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ConnectionChanger.FrmConnection
        End Sub
    End Class
End Namespace
