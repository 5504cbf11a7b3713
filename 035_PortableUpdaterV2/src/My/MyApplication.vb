Namespace My

    ' Startup: frmUpdate is the main form.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.PortableUpdaterV2.frmUpdate
        End Sub
    End Class
End Namespace
