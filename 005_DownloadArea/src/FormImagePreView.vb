''' <summary>
''' Borderless popup that shows a thumbnail as its background image beside the cursor
''' (used by ImagePreView, which sets size, colour, image and position).
''' </summary>
Public Class FormImagePreView
    Inherits Form

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        BackgroundImageLayout = ImageLayout.Zoom
    End Sub

    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property
End Class
