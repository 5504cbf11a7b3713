''' <summary>
''' Main form: shows the download of the new portable package, then hands over to
''' PortableUpdateExecutionV2.exe. Runs on Shown so the form is visible before the blocking update.
''' </summary>
Public Class frmUpdate

    Private Sub frmUpdate_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim manager As New UpdateManager
        manager.UpdatePortable()
    End Sub
End Class
