Namespace My

    ' Startup: frmUpdateExchange is the main form, started as UpdateExchange.exe <targetDir> <appName>.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.UpdateExchange.frmUpdateExchange
        End Sub
    End Class
End Namespace
