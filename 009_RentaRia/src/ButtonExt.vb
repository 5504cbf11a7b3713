Imports System.ComponentModel
Imports System.Windows.Forms

Public Class ButtonExt
    Inherits Button

    Public Sub New()
        MyBase.New()

    End Sub

    Public Sub New(ctrlName As String, defaultTextIn As String, adaptToText As Boolean)
        Me.New(ctrlName, defaultTextIn, DirectCast(Nothing, System.Windows.Forms.ToolTip))

        If adaptToText Then
            AdaptWidthToText()
        End If
    End Sub

    Public Sub New(ctrlName As String, defaultTextIn As String, Optional tipCtrl As System.Windows.Forms.ToolTip = Nothing)
        MyBase.New()

        Me.Name = ctrlName
        Me.Text = defaultTextIn
        Me.AutoSize = True
        Me.Dock = Windows.Forms.DockStyle.Fill

        If defaultTextIn.Length > 0 Then
            defaultTextIn = defaultTextIn.Substring(0, 1).ToUpper() + defaultTextIn.Substring(1)
        End If

        m_DefaultText = defaultTextIn

        SetTruncText(defaultTextIn)
        InitializeTooltip(tipCtrl, "")
    End Sub

    Private m_DefaultText As String
    Private _isTruncating As Boolean = False
    Private m_TooltipText As String = ""
    Private m_nState As Integer = 0

    Private Sub Resized(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Bug in windows OS, auto truncating fails. Fix by hand ! 
        SetTruncText(m_DefaultText)

        Dim nHeight As Integer = TextRenderer.MeasureText("TEST", Me.Font).Height + 2 * Me.DefaultMargin.Top

        If Not Me.Image Is Nothing Then
            If Me.Image.Height + 2 * Me.DefaultMargin.Top > nHeight Then
                nHeight = Me.Image.Height + 2 * Me.DefaultMargin.Top
            End If
        End If

        ' Hack to set correct height for grid row. An auto-sized button takes the height its
        ' layout gives it, so setting one only starts that layout again.
        If Not Me.AutoSize Then Me.Height = nHeight
    End Sub

    Private Sub SetTruncText(ByVal defaultText As String)
        _isTruncating = True
        Me.Text = CTruncate.TruncateText(Me, defaultText, -1)
        _isTruncating = False
    End Sub

    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            If Not _isTruncating Then
                m_DefaultText = value
            End If
            MyBase.Text = value
        End Set
    End Property

    Public ReadOnly Property DefaultText As String
        Get
            Return m_DefaultText
        End Get
    End Property

    ''' <summary>
    ''' Adapt button width to length of default text
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AdaptWidthToText()
        Using graphics = Me.CreateGraphics()
            Dim nWidth = TextRenderer.MeasureText(Me.DefaultText, MyBase.Font).Width
            Dim nMargin As Integer = CInt(TextRenderer.MeasureText(" ", MyBase.Font).Width / 2)
            Me.Width = nWidth + nMargin
        End Using
    End Sub

    Public Property TooltipText As String
        Get
            Return m_TooltipText
        End Get
        Set(value As String)
            m_TooltipText = value
        End Set
    End Property

    Public Sub InitializeTooltip(tipCtrl As System.Windows.Forms.ToolTip, Optional optionalText As String = "")
        If tipCtrl IsNot Nothing Then
            If Not String.IsNullOrEmpty(optionalText) Then
                m_TooltipText = optionalText
            ElseIf String.IsNullOrEmpty(m_TooltipText) Then
                m_TooltipText = m_DefaultText
            End If
            tipCtrl.SetToolTip(Me, m_TooltipText)
        End If
    End Sub

    Public Property ReadState As Integer
        Get
            Return m_nState
        End Get
        Set(nValue As Integer)
            m_nState = nValue
        End Set
    End Property

    ' The plain ReadState (0) under the names that designer files set.
    Public Enum BtnState
        Empty = 0
    End Enum

    Public Enum EReadState
        eRSNone = 0
    End Enum

    Public Enum State
        Text = 0
    End Enum

End Class
