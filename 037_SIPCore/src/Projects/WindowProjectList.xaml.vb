Imports System.Windows

Namespace Projects
''' <summary>
''' The project overview as a dialog (005's Manage projects).
''' </summary>
Public Class WindowProjectList
    Public Sub New()
        InitializeComponent()
        Me.Icon = WPFCommon.ImageConverter.ConvertImgToImageSource(My.Resources.gear)
    End Sub

    Private Sub Close_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub
End Class
End Namespace
