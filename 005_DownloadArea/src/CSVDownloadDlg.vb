''' <summary>
''' The CSV-Download-Dialog.
''' </summary>
''' <history>
''' 18.01.2012      Created
''' </history>
Public Class CSVDownloadDlg

    ''' <summary>
    ''' Builds the captions from the two counts: resultMaxCount goes on the complete-download button
    ''' and nNofMemIds on the selection button, each formatted with FormatNum and followed by the
    ''' localized word for patents.
    ''' </summary>
    Public Sub New(ByVal resultMaxCount As Long, ByVal nNofMemIds As Long)

        Me.InitializeComponent()
        Dim strThisTitle As String = "CSV-Download"
        Dim strThisQuestion As String = LngSelect.My.Resources.strings.pleaseSelectSeperatorAndPatentsToDownload
        Dim strThisCompleteDownload As String = LngSelect.My.Resources.strings.downloadCompleteActiveResult
        strThisCompleteDownload = strThisCompleteDownload + ": (" + Common.Tools.Text.FormatNum(resultMaxCount) + " " + LngSelect.My.Resources.strings.patents + ")"
        Dim strThisListDownload As String = LngSelect.My.Resources.strings.myPatentList
        ' Portable licenses label the second button with the selected-patents caption instead of
        ' the patent-list one, but the count after it is nNofMemIds either way.
        If VelneZa.User.Login.ActiveUser.License.IsPortable = True Then
            strThisListDownload = LngSelect.My.Resources.strings.selectedPatents
        End If
        strThisListDownload = strThisListDownload + ": (" + Common.Tools.Text.FormatNum(nNofMemIds) + " " + LngSelect.My.Resources.strings.patents + ")"
        Dim strThisCompleteText As String = strThisCompleteDownload
        Dim strThisListText As String = strThisListDownload

        ' 1837 - change the naming to better describe the intent
        Me.Text = strThisTitle
        Me.LabelQuestion.Text = strThisQuestion
        Me.btnCompleteDownload.Text = strThisCompleteText
        Me.btnSelectionDownload.Text = strThisListText

        ' These defaults are a comma separator, no Excel link and the full CSV rather than the
        ' number-only list, so Separator, UseExcelLink and OnlyCCDocNoKdList return these values
        ' if the user changes nothing.
        Me.optComma.Checked = True
        Me.optComma.Text = LngSelect.My.Resources.strings.comma
        Me.optSemicolon.Text = LngSelect.My.Resources.strings.semicolon
        Me.optLink.Checked = False
        Me.optLink.Text = "Use excel link"
        Me.chkCCDocnoKd.Checked = False
    End Sub

    ''' <summary>
    ''' When OK was clicked by the user, this Property returns if the separator is a semicolon or comma.
    ''' </summary>
    ''' <history>18.01.2012    Created</history>
    Public ReadOnly Property Separator() As String
        Get
            Dim strSeparator As String
            ' Any state other than semicolon checked yields a comma, including when neither option
            ' is checked.
            If Me.optSemicolon.Checked = True Then
                strSeparator = ";"
            Else
                strSeparator = ","
            End If
            Return strSeparator
        End Get
    End Property

    ''' <summary>
    ''' if true, links should be inserted in the CSV file.
    ''' </summary>
    Public ReadOnly Property UseExcelLink() As Boolean
        Get
            Return Me.optLink.Checked
        End Get
    End Property

    Private Sub btnCompleteDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompleteDownload.Click
        ' The caller tells the choices apart by DialogResult: Yes means the complete result, No
        ' means the selection and Cancel means abort; the option properties are read afterwards.
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub btnSelectionDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectionDownload.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Checking the number-list box forces a semicolon separator with no Excel link and disables
    ''' all three options so they cannot be changed; unchecking it only re-enables them and leaves
    ''' the semicolon selected.
    ''' </summary>
    Private Sub chkCCDocnoKd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCCDocnoKd.Click

        Me.optComma.Enabled = Not Me.chkCCDocnoKd.Checked
        Me.optSemicolon.Enabled = Not Me.chkCCDocnoKd.Checked
        Me.optLink.Enabled = Not Me.chkCCDocnoKd.Checked
        If Me.chkCCDocnoKd.Checked Then
            Me.optComma.Checked = False
            Me.optSemicolon.Checked = True
            Me.optLink.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' if true, the user wants to download only doc number list with country codes and kind codes.
    ''' </summary>
    Public ReadOnly Property OnlyCCDocNoKdList() As Boolean
        Get
            Return Me.chkCCDocnoKd.Checked
        End Get
    End Property

    ''' <summary>
    ''' Reads the same checkbox as OnlyCCDocNoKdList, so both properties are always equal.
    ''' </summary>
    Public ReadOnly Property AsText() As Boolean
        Get
            Return Me.chkCCDocnoKd.Checked
        End Get
    End Property


End Class
