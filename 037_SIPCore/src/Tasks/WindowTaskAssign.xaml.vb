' Code-behind for a window whose only handler closes it without setting DialogResult.
Imports System.Windows

Namespace Tasks
    Public Class WindowTaskAssign

        Public Sub Close_Click(sender As Object, e As RoutedEventArgs)
            Me.Close()


        End Sub

    End Class
End Namespace
