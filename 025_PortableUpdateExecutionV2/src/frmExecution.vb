''' <summary>
''' Starts the update from the Shown event, so the form is already visible while the blocking steps
''' run.
''' </summary>
Public Class frmExecution

    Private Sub frmUpdate_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub frmUpdate_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim manager As ExecutionManager
        manager = New ExecutionManager
        manager.UpdatePortable()
    End Sub
End Class
