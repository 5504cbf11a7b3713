Imports WPFCommon
Namespace NetworkGroups
Public Class NetworkGroupsWindow

    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Icon = ImageConverter.ConvertImgToImageSource(My.Resources.SIP.ToBitmap)

        ' Each window gets its own view model. Nothing is shared between open windows.
        Me.DataContext = New NetworkGroupsWindowViewModel

    End Sub

   
End Class
End Namespace
