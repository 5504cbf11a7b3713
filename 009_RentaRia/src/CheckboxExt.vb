Imports System.Windows.Forms

Public Class CheckboxExt
    Inherits CheckBox

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ctrlName As String, defaultText As String, Optional tipCtrl As ToolTip = Nothing)
        MyBase.New()

        Me.Name = ctrlName
        Me.Text = defaultText
        Me.AutoSize = True
        Me.Dock = Windows.Forms.DockStyle.Fill
        ' The width may grow to twice the measured text width. The height is one text line plus
        ' Margin.Top above and below, which matches the Height set next.
        Me.MaximumSize = New Size(2 * TextRenderer.MeasureText(defaultText, MyBase.Font).Width, TextRenderer.MeasureText(defaultText, MyBase.Font).Height + 2 * Me.Margin.Top)
        Me.Height = TextRenderer.MeasureText(defaultText, MyBase.Font).Height + 2 * Me.Margin.Top

        m_DefaultText = defaultText

        SetTruncText(defaultText)
        InitializeTooltip(tipCtrl, "")
    End Sub

    Dim m_DefaultText As String
    Private _isTruncating As Boolean = False
    Private m_TooltipText As String = ""
    Private _tipCtrl As ToolTip

    Private Sub Resized(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' The full text is shortened here, and SetTruncText shortens that result once more before
        ' it is shown.
        Dim sDefault = CTruncate.TruncateText(Me, m_DefaultText, -1)
        SetTruncText(sDefault)
    End Sub

    Private Sub SetTruncText(ByVal defaultText As String)
        ' Setting Text on an AutoSize control can resize it and re-enter through Resized; this
        ' flag makes that nested call return at once.
        If _isTruncating Then
            Exit Sub
        End If

        _isTruncating = True
        Text = CTruncate.TruncateText(Me, defaultText, -1)
        _isTruncating = False
    End Sub

    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            ' The base text is set before m_DefaultText, and writes made during truncation leave
            ' m_DefaultText holding the full text.
            MyBase.Text = value
            If Not _isTruncating Then
                m_DefaultText = value
            End If
        End Set
    End Property

    Public ReadOnly Property DefaultText As String
        Get
            Return m_DefaultText
        End Get
    End Property

    Public Sub InitializeTooltip(tipCtrl As System.Windows.Forms.ToolTip, Optional optionalText As String = "")
        If tipCtrl IsNot Nothing Then
            If Not String.IsNullOrEmpty(optionalText) Then
                m_TooltipText = optionalText
            ElseIf String.IsNullOrEmpty(m_TooltipText) Then
                m_TooltipText = m_DefaultText
            End If
            tipCtrl.SetToolTip(Me, m_TooltipText)
            ' The ToolTip is kept so that SetTooltip can change the tip later.
            _tipCtrl = tipCtrl
        End If
    End Sub

    Public Sub SetTooltip(TooltipText As String)
        ' This does nothing until InitializeTooltip has stored a ToolTip, and it also does nothing
        ' while the stored tip text is empty.
        If _tipCtrl IsNot Nothing AndAlso
           Not String.IsNullOrEmpty(m_TooltipText) Then
            m_TooltipText = TooltipText
            _tipCtrl.SetToolTip(Me, m_TooltipText)
        End If
    End Sub
End Class
