' Plain OK/Cancel dialog: each button sets DialogResult, which ShowDialog then returns to the
' caller.
Option Explicit On
Option Strict On

Namespace Tasks
Public Class WindowTaskItemDetails

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOK.Click
        ' Setting DialogResult works only when the window was opened with ShowDialog; otherwise it
        ' throws.
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnCancel.Click
        Me.DialogResult = False
        Me.Close()
    End Sub
End Class
End Namespace
