''' <summary>
''' Asks for the name of a new folder; its view model is FormAddSegmentModelView.
''' </summary>
Partial Public Class FormAddSegment
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
