Imports System.Windows.Forms

Public Class LinkLabelExt
    Inherits LinkLabel

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ctrlName As String, defaultText As String)
        MyBase.New()

        Me.Name = ctrlName
        Me.Text = defaultText
        Me.AutoSize = True
        Me.AutoEllipsis = True
        Me.Dock = Windows.Forms.DockStyle.Fill

        m_DefaultText = defaultText

        SetTruncText(defaultText)
    End Sub

    ''' <summary>
    ''' This public field holds the full text; changing it directly shows nothing new until the next
    ''' resize.
    ''' </summary>
    Public m_DefaultText As String
    Private _isTruncating As Boolean = False

    Private Sub Resized(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' The full text is truncated here, and SetTruncText truncates the result again before it
        ' is shown.
        Dim sDefault = CTruncate.TruncateText(Me, m_DefaultText, -1)
        SetTruncText(sDefault)
    End Sub

    Private Sub SetTruncText(ByVal defaultText As String)
        ' There is no re-entry check here. The flag only stops the Text setter from overwriting
        ' m_DefaultText with the shortened text.
        _isTruncating = True
        Me.Text = CTruncate.TruncateText(Me, defaultText, -1)
        _isTruncating = False
    End Sub

    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            MyBase.Text = value
            ' Outside truncation, every new value becomes the full text kept for later resizes.
            If Not _isTruncating Then
                m_DefaultText = value
            End If
        End Set
    End Property

End Class
