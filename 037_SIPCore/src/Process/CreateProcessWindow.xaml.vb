Imports System.Windows
Imports WPFCommon
Namespace Process
''' <summary>
''' Interaction logic for CreateProcessWindow.xaml
''' </summary>
Public Class CreateProcessWindow


    ''' <summary>
    ''' The caller keeps its own reference to the view model and reads the entered values from it
    ''' after ShowDialog.
    ''' </summary>
    Sub New(viewModel As CreateProcessWindowViewModel)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.DataContext = viewModel
        Me.Icon = ImageConverter.ConvertImgToImageSource(My.Resources.gear)
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        ' ShowDialog returns True only through this button. Closing the window any other way does
        ' not return True.
        Me.DialogResult = True
        Me.Close()
    End Sub
End Class
End Namespace
