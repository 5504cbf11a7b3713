' Lets the user edit a Filter. The constructor copies an existing filter's expression, case flag
' and kind into the controls. GetFilter then builds a fresh filter of the selected kind from the
' controls and calls Test on it. The OK and Cancel buttons only set DialogResult and close, so
' callers should call GetFilter after ShowDialog returns OK.
Partial Public Class FilterDialog
    Protected m_fitler As Filter

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal filter As Filter)
        m_fitler = filter
        InitializeComponent()
        If Not m_fitler Is Nothing Then
            txtExpression.Text = m_fitler.Expression
            cbMatchCase.Checked = m_fitler.CaseSensitive
            ' Exact type comparison, so a subclass of these filters leaves every radio button
            ' unchecked.
            If m_fitler.GetType Is GetType(SimpleFilter) Then
                rbSimple.Checked = True
            End If
            If m_fitler.GetType Is GetType(RegexFilter) Then
                rbRegex.Checked = True
            End If
            If m_fitler.GetType Is GetType(WcFilter) Then
                rbWildcard.Checked = True
            End If
        End If
    End Sub

    Public Function GetFilter() As Filter
        Dim filter As Filter = Nothing
        If rbSimple.Checked Then
            filter = New SimpleFilter
        End If
        If rbWildcard.Checked Then
            filter = New WcFilter
        End If
        ' Checks run in sequence, so if more than one option were checked, the last match here
        ' decides the kind.
        If rbRegex.Checked Then
            filter = New RegexFilter
        End If

        filter.CaseSensitive = cbMatchCase.Checked
        filter.Expression = txtExpression.Text
        ' Test compiles regex-based patterns now, so an invalid pattern raises from GetFilter
        ' rather than during matching.
        filter.Test()
        Return filter
    End Function

    Private Sub cmdOK_Paint(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Paint(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
