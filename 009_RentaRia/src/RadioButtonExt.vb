Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles

Public Class RadioButtonExt
    Inherits RadioButton

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ctrlName As String, defaultTextIn As String, Optional tipCtrl As System.Windows.Forms.ToolTip = Nothing)
        MyBase.New()

        Me.Name = ctrlName
        ' This call stores the raw text as m_DefaultText through the overridden setter; the
        ' capitalized form replaces it below.
        Me.Text = defaultTextIn
        Me.AutoSize = True
        Me.Dock = Windows.Forms.DockStyle.Fill

        ' Only the first character is upper-cased, so "yes" becomes "Yes". Empty text is left
        ' alone, while Nothing would fail when Length is read.
        If defaultTextIn.Length > 0 Then
            defaultTextIn = defaultTextIn.Substring(0, 1).ToUpper() + defaultTextIn.Substring(1)
        End If

        m_DefaultText = defaultTextIn

        SetTruncText(defaultTextIn)
        InitializeTooltip(tipCtrl, "")
    End Sub

    Dim m_DefaultText As String
    Private _isTruncating As Boolean = False
    Private m_TooltipText As String = ""

    ''' <summary>
    ''' Bug in windows OS, auto truncating fails. Fix by hand ! 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Resized(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' Truncation always starts from the full text, so growing the control can bring back
        ' characters that were cut earlier.
        SetTruncText(m_DefaultText)

        Dim nHeight As Integer
        Using g As Graphics = CreateGraphics()
            ' The height follows the check box glyph size of the current visual style rather than
            ' the font, plus DefaultMargin.Top above and below. For example, a 13 px glyph and a 3
            ' px margin give 19.
            nHeight = CheckBoxRenderer.GetGlyphSize(g, CheckBoxState.CheckedNormal).Height + 2 * Me.DefaultMargin.Top
        End Using
        ' The parent's layout gives this height too, so it starts no new layout that undoes it.
        Me.MinimumSize = New Size(0, nHeight)
        ' Equal minimum and maximum lock the height against the layout.
        Me.MaximumSize = New Size(0, nHeight)
        Me.Height = nHeight
    End Sub

    Private Sub SetTruncText(ByVal defaultText As String)
        ' While the flag is set, the Text setter leaves m_DefaultText untouched.
        _isTruncating = True
        Text = CTruncate.TruncateText(Me, defaultText, -1)
        _isTruncating = False
    End Sub

    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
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
        End If
    End Sub
End Class
