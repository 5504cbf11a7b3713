Imports System.ComponentModel

Namespace Controls
Public Class SipTransparentControl
    Implements ISupportInitialize
#Region "Transparency"
    ' This is the only thing that differentiates this
    ' control from an ordinary control
    Private Const WS_EX_TRANSPARENT As Short = &H20S
    Public Sub New()
        ' Opaque stops the control from painting its own background, so what lies behind it is not
        ' covered by BackColor.
        Me.SetStyle(ControlStyles.Opaque, True)
        Me.UpdateStyles()
        ' Required for Windows.Forms Class Composition Designer support
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' WS_EX_TRANSPARENT is added to whatever the base class sets, so the other extended styles are
    ''' kept.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim Result As CreateParams = MyBase.CreateParams
            ' Make sure to show the underlying form does not get 
            ' erased before you draw this control.
            Result.ExStyle = Result.ExStyle Or WS_EX_TRANSPARENT
            Return Result
        End Get
    End Property
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub
#End Region


    Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit

    End Sub

    Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit

    End Sub
End Class
End Namespace
