Imports System.Windows.Forms

Public Class LabelExt
    Inherits Label

    Public Sub New()
        MyBase.New()

    End Sub

    Public Sub New(ctrlName As String, defaultText As String)
        MyBase.New()

        Me.Name = ctrlName
        Me.Text = defaultText
        MyBase.AutoSize = True
        Me.Dock = Windows.Forms.DockStyle.Fill

        m_DefaultText = defaultText

        SetTruncText()
    End Sub

    ''' <summary>
    ''' This public field holds the full text. Writing it directly changes nothing on screen until
    ''' SetTruncText runs or the label is resized.
    ''' </summary>
    Public m_DefaultText As String
    Private _isTruncating As Boolean = False

    Private Sub Resized(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        SetTruncText()

        ' Hack to set correct height for grid row
        Dim nHeight As Integer = TextRenderer.MeasureText("TEST", Me.Font).Height + 2 * Me.DefaultMargin.Top
        ' The parent's layout gives this height too, so it starts no new layout that undoes it.
        Me.MinimumSize = New Size(0, nHeight)
        Me.MaximumSize = New Size(0, nHeight)
        Me.Height = nHeight
    End Sub

    Public Sub SetTruncText()
        ' Writing Text can resize an AutoSize label and call back here through Resized; the flag
        ' makes that nested call return.
        If _isTruncating Then
            Exit Sub
        End If

        _isTruncating = True
        Me.Text = CTruncate.TruncateText(Me, m_DefaultText, -1)
        _isTruncating = False
    End Sub

    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            ' Only a value written outside truncation replaces the full text that later
            ' truncations start from.
            If Not _isTruncating Then
                m_DefaultText = value
            End If
            MyBase.Text = value
        End Set
    End Property

End Class
