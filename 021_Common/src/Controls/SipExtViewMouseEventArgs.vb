Namespace Controls

  ''' <summary>
  ''' Mouse event of a sub-text control passed on to the grid in grid coordinates. SenderControl
  ''' is the control that was clicked.
  ''' </summary>
  Public Class SipExtViewMouseEventArgs
    Inherits System.Windows.Forms.MouseEventArgs

    Private meSenderControl As System.Windows.Forms.Control

    Public Sub New(button As System.Windows.Forms.MouseButtons, clicks As Integer, x As Integer, y As Integer, delta As Integer, senderControl As System.Windows.Forms.Control)
      MyBase.New(button, clicks, x, y, delta)
      meSenderControl = senderControl
    End Sub

    Public ReadOnly Property SenderControl As System.Windows.Forms.Control
      Get
        Return meSenderControl
      End Get
    End Property

  End Class

End Namespace
