' A dialog that exports the documents selected in the overview form to an Excel workbook, with the
' columns and additional fields the user ticks. On load it fills the additional-field grid and the
' status-comment choice, then restores the last options from the server user options. OK re-reads
' the selection, checks it against the user's export limit and saves the options back. It then
' writes the column flags into the shared ShowColumn.showCol object, downloads the rows through
' resList, asks for a target path and hands everything to ExcelExport_v2. The family-view button
' can narrow the document ids, and that narrowed list is used only while the overview selection
' stays the same.
Imports Common
Imports INavOptions
Imports VelneZa
Imports LngSelect
Imports INavOptions.INavOptionsDb
Imports InExport
Imports RentaRia

Public Class FormExcelExport
    Inherits RentaRia.InavBaseForm

#Region "Members"

    ''' <summary>
    ''' Holds the downloaded rows, images, patents and the additional-field lookup used by
    ''' GetSelAddFlds. It is a form field, so the same instance is reused by every export while the
    ''' form lives.
    ''' </summary>
    Private resList As ResultListData = New ResultListData(ResultListData.ExportType.Excel)
    ''' <summary>
    ''' Toggle state for btnChkAll: True means the last click checked everything and the next click
    ''' clears it.
    ''' </summary>
    Private allChk As Boolean
    ''' <summary>
    ''' The document and member ids from the last stored selection start as zero-length arrays, so
    ''' the first comparison in IsSelectionChanged sees any non-empty selection as changed.
    ''' </summary>
    Private mDocIds(-1) As Integer
    Private mMemIds(-1) As Integer
    ''' <summary>
    ''' Document ids returned by the family view, in reversed order; they are exported instead of
    ''' mDocIds while m_bFamilySelection is True.
    ''' </summary>
    Private mDocIds_ByFamView(-1) As Integer
    ''' <summary>
    ''' Template path restored from the server options, cleared when the file no longer exists, then
    ''' saved back and passed on as ShowColumn.showCol.TemplatePath.
    ''' </summary>
    Private tmplPath As String = ""
    ''' <summary>
    ''' Set by btnFamilyView and cleared in btnOk_Click when the overview selection no longer
    ''' matches the stored ids.
    ''' </summary>
    Private m_bFamilySelection As Boolean = False
    ''' <summary>
    ''' True only while the body of btnOk_Click runs past the selection checks; the Finally block
    ''' resets it even when the export throws.
    ''' </summary>
    Private m_bIsRunning As Boolean = False

#End Region

#Region "Properties"

    Public ReadOnly Property IsRunning As Boolean
        Get
            Return m_bIsRunning
        End Get
    End Property

#End Region

#Region "Initialisierungen"

    ''' <summary>
    ''' Sets the grid's field-name header and the localized captions; the remaining setup that needs
    ''' the server options happens in FormExcelExport_Load.
    ''' </summary>
    Sub New()
        ' Dieser Aufruf ist für Windows Form-Designer erforderlich.
        InitializeComponent()

        colAddFldName.HeaderText = LngSelect.My.Resources.strings.fieldName

        Translate()

    End Sub


#End Region

    ''' <summary>
    ''' Keeps references to the caller's arrays; later calls to IsSelectionChanged compare new
    ''' selections against exactly these arrays.
    ''' </summary>
    Sub SetDocAndMemIds(docIds() As Integer, memIds() As Integer)
        mDocIds = docIds
        mMemIds = memIds
    End Sub

    Public Sub Translate()
        LabelHintExcelExport.Text = LngSelect.My.Resources.strings.hintExcelExport
        btnFamilyView.Text = LngSelect.My.Resources.strings.selectFamilyMembers

        btnOk.Text = LngSelect.My.Resources.strings.ok
        btnCancel.Text = LngSelect.My.Resources.strings.cancel
        btnChkAll.Text = LngSelect.My.Resources.strings.selectAll
        btnHelp.Text = "?"
        chkCititation.Text = LngSelect.My.Resources.strings.citations
        chkPriority.Text = LngSelect.My.Resources.strings.priority
        chkFiledYearNumb.Text = LngSelect.My.Resources.strings.applicationDateNumber
        chkPriorityDate.Text = LngSelect.My.Resources.strings.priorityDate
        chkBxSgt.Text = LngSelect.My.Resources.strings.patentContainingFolder
        chkGrant.Text = LngSelect.My.Resources.strings.granted
        chkPdfLink.Text = LngSelect.My.Resources.strings.pdfDownloadLink
        chkCpc.Text = "CPC"
        chkBxIPC.Text = "IPC"
        chkBxOppDate.Text = LngSelect.My.Resources.strings.OppositionDate
        chkBxFamLegalStat.Text = LngSelect.My.Resources.strings.legalStatusOfPatentFamily
        chkBxLegalStat.Text = LngSelect.My.Resources.strings.simplifiedLegalStatus
        chkBxNoDocLink.Text = LngSelect.My.Resources.strings.noDocLink
        chkBxInternalFamId.Text = LngSelect.My.Resources.strings.internalFamID
        chkBxApplicant.Text = LngSelect.My.Resources.strings.applicant
        chkBxInventor.Text = LngSelect.My.Resources.strings.inventor
        chkBxImg.Text = LngSelect.My.Resources.strings.image
        chkBxTitle.Text = LngSelect.My.Resources.strings.title
        chkBxAbst.Text = LngSelect.My.Resources.strings.abstract
        chkBxPub.Text = LngSelect.My.Resources.strings.publishedDate
        chkBxFiled.Text = LngSelect.My.Resources.strings.filed
        chkBxCorpAbst.Text = LngSelect.My.Resources.strings.corporateAbst
        chkBxPatentFamily.Text = LngSelect.My.Resources.strings.patentFamily
        LabelMax.Text = "max."

        gbExportDetails.Text = LngSelect.My.Resources.strings.bibliographicData
        gbCompanyDetails.Text = LngSelect.My.Resources.strings.companySpecificData
        LabelCommentStatus.Text = LngSelect.My.Resources.strings.commentStatus
        LabelAdditionalFields.Text = LngSelect.My.Resources.strings.additionalFields

        ' btnOk_Click and SveOptToSvr tell the four status-comment items apart only by their Text,
        ' so these captions must stay distinct from each other.
        btnNone.Text = "<" & LngSelect.My.Resources.strings.none & ">"
        btnHighestStatusCommentOfPatentFamily.Text = LngSelect.My.Resources.strings.highestStatusCommentOfPatentFamily
        btnLastStatusCommentOfDocument.Text = LngSelect.My.Resources.strings.lastStatusCommentOfDocument
        btnLastStatusCommentOfPatentFamily.Text = LngSelect.My.Resources.strings.lastStatusCommentOfPatentFamily
    End Sub

#Region "Forms/Controls Events"

    ''' <summary>
    ''' The grid rows and the status-comment items are created here before InitDefVal runs, because
    ''' LoadOptFromSvr ticks rows by key and selects items by reference and needs both to exist.
    ''' </summary>
    Private Sub FormExcelExport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        allChk = False
        progBar.Visible = False

        ' Zusätzliche Felder laden
        Dim addFlds As AdditionalFieldList = InAdditionalField.GetFieldList()

        If addFlds.Count > 0 Then
            For Each addFld As AdditionalField In addFlds.Values
                ' The row key is the field id and cell 0 is the tick box, starting unticked;
                ' GetSelAddFlds, GetSelFldIds and LoadOptFromSvr all rely on this layout.
                lstAddFlds.AddRow(addFld.Id, New Object() {False, addFld.Name})
            Next
        End If

        cboStatCmt.Items.Clear()
        ' btnNone is added first, so index 0 stands for no status-comment column and stays the
        ' selection when the stored options pick none.
        cboStatCmt.Items.AddRange(New System.Windows.Forms.ToolStripItem() {btnNone, btnLastStatusCommentOfPatentFamily, btnLastStatusCommentOfDocument, btnHighestStatusCommentOfPatentFamily})
        cboStatCmt.SelectedIndex = 0 ' does somehow not work in the designer file

        SetLng()
        InitDefVal()

        btnFamilyView.Visible = True

        ActiveControl = chkBxTitle
    End Sub

    Private Sub InitDefVal()
        LoadOptFromSvr()
    End Sub

    ''' <summary>
    ''' Replaces purely numeric captions with localized text, using the number as the lookup key;
    ''' for example a control whose Text is "1234" gets GetLng(1234). Controls inside GroupBox1 or
    ''' GroupBox2 are visited only when the group box's own caption is numeric.
    ''' </summary>
    Private Sub SetLng()
        For Each cntrl As Control In Me.Controls
            If IsNumeric(cntrl.Text) Then
                If cntrl.Name = "GroupBox1" Or cntrl.Name = "GroupBox2" Then
                    For Each cntrl1 As Control In cntrl.Controls
                        ' nudMaxFamCnt is skipped because its Text is its current numeric value,
                        ' not a localisation key.
                        If IsNumeric(cntrl1.Text) And cntrl1.Name <> "nudMaxFamCnt" Then
                            cntrl1.Text = LngSelect.LocalisationDb.GetLng(Convert.ToInt64(cntrl1.Text))

                        End If
                    Next
                End If

                ' The container's own caption is translated after its children, since its numeric
                ' Text is what opened the inner loop.
                cntrl.Text = LngSelect.LocalisationDb.GetLng(Convert.ToInt64(cntrl.Text))
            End If
        Next
    End Sub

    ''' <summary>
    ''' allChk is set false in FormExcelExport_Load, so the first click checks all boxes, as the label says.
    ''' </summary>
    Private Sub btnChkAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChkAll.Click
        ' Flips all tick boxes and grid rows together and relabels the button to show what the
        ' next click will do.
        If allChk Then
            ChkAll(False)
            allChk = False
            btnChkAll.Text = LngSelect.My.Resources.strings.selectAll
        Else
            ChkAll(True)
            allChk = True
            btnChkAll.Text = LngSelect.My.Resources.strings.unselectAll
        End If
    End Sub

    ''' <summary>
    ''' The steps run in this order: selection checks, option save, column flags, download, path
    ''' prompt, and then the workbook. Every Return inside the Try still passes through Finally,
    ''' which re-enables the buttons and resets the cursor and m_bIsRunning.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim exportLimit As Integer = InavUserIni.Instance.ExcelExportLimit

        Try
            Dim resDocIds() As Integer, resMemIds() As Integer

            ' Generate List of resultMemberIds
            ' -------------------------------------
            ' throws ex if place 2 member does not exist
            resDocIds = MeGlob.Glob1.FormOverView.GetSelDocIdsInt()
            resMemIds = MeGlob.Glob1.FormOverView.GetSelMemIds()

            ' An empty member selection stops here with a message, before any option is saved or
            ' any data is downloaded.
            If resMemIds.Length = 0 Then
                MsgBox(LngSelect.My.Resources.strings.nothingToDownload, MsgBoxStyle.Information, Application.ProductName)
                Return
            Else
                ' The limit counts document ids, not members; with a limit of 500, a selection of
                ' 501 documents is refused outright.
                If resDocIds.Length > exportLimit Then
                    MsgBox("The maximum number of documents for Excel-Export is " + exportLimit.ToString, MsgBoxStyle.Exclamation, Application.ProductName)
                    Return
                End If

                ' A family-view narrowing is kept only while the overview selection is unchanged.
                ' Otherwise the flag is dropped and the current selection replaces the stored ids.
                If m_bFamilySelection Then
                    If IsSelectionChanged(resDocIds, resMemIds) Then
                        m_bFamilySelection = False
                        SetDocAndMemIds(resDocIds, resMemIds)
                    End If
                Else
                    SetDocAndMemIds(resDocIds, resMemIds)
                End If
            End If

            m_bIsRunning = True
            ' Options are uploaded before the download, so they are stored even when the download
            ' or the export later fails.
            SveOptToSvr()

            Dim excelExp As ExcelExport_v2 = New ExcelExport_v2

            Dim addInfoOptions As Dictionary(Of String, Boolean) = New Dictionary(Of String, Boolean)()

            ' The link flag is the inverse of the "no document link" box and is passed to
            ' CreateExcelWorksheet separately from ShowColumn.showCol.ShowDocNoLink.
            Dim showDocLink As Boolean

            If chkBxNoDocLink.Checked Then
                showDocLink = False
            Else
                showDocLink = True
            End If

            ' Init Export Data 
            ' -------------------
            ShowColumn.showCol.ImgCol = chkBxImg.Checked
            ' The column choices are not passed as arguments to Download or CreateExcelWorksheet.
            ' This shared object is filled before either call runs.
            ShowColumn.showCol.TitleCol = chkBxTitle.Checked
            ShowColumn.showCol.AbstCol = chkBxAbst.Checked
            ShowColumn.showCol.FiledCol = chkBxFiled.Checked
            ShowColumn.showCol.AppCol = chkBxApplicant.Checked
            ShowColumn.showCol.InvCol = chkBxInventor.Checked
            ShowColumn.showCol.LegalStatCol = chkBxLegalStat.Checked
            ShowColumn.showCol.PubCol = chkBxPub.Checked
            ShowColumn.showCol.CorpAbstCol = chkBxCorpAbst.Checked

            ShowColumn.showCol.IpcCol = chkBxIPC.Checked
            ShowColumn.showCol.CpcCol = chkCpc.Checked
            ShowColumn.showCol.SgtCol = chkBxSgt.Checked
            ShowColumn.showCol.FamIdCol = chkBxInternalFamId.Checked
            ShowColumn.showCol.FamCol = chkBxPatentFamily.Checked
            ' The up-down control holds a Decimal, so it is converted to the integer family-count
            ' limit.
            ShowColumn.showCol.MaxPatFamCnt = Convert.ToInt32(nudMaxFamCnt.Value)
            ShowColumn.showCol.FamLegalStatCol = chkBxFamLegalStat.Checked
            ShowColumn.showCol.ShowDocNoLink = chkBxNoDocLink.Checked
            ShowColumn.showCol.OppCol = chkBxOppDate.Checked
            ShowColumn.showCol.PdfDocLink = chkPdfLink.Checked
            ShowColumn.showCol.TemplatePath = tmplPath
            ShowColumn.showCol.useAsDef = True
            ShowColumn.showCol.PrioDate = chkPriorityDate.Checked
            ShowColumn.showCol.Citation = chkCititation.Checked
            ShowColumn.showCol.Granted = chkGrant.Checked
            ShowColumn.showCol.AppYearNumber = chkFiledYearNumb.Checked
            ShowColumn.showCol.Prio = chkPriority.Checked

            ShowColumn.showCol.CmtFamCol = False
            ShowColumn.showCol.CmtDocCol = False
            ShowColumn.showCol.CmtValCol = False
            ' DirectCast requires the selected item to be a ToolStripMenuItem; the combo is filled
            ' only with the four menu buttons, and Load selects one of them.
            Dim selecedStatusComment As ToolStripMenuItem = DirectCast(cboStatCmt.SelectedItem, ToolStripMenuItem)
            If selecedStatusComment.Text = btnLastStatusCommentOfPatentFamily.Text Then
                ShowColumn.showCol.CmtFamCol = True
            ElseIf selecedStatusComment.Text = btnLastStatusCommentOfDocument.Text Then
                ShowColumn.showCol.CmtDocCol = True
            ElseIf selecedStatusComment.Text = btnHighestStatusCommentOfPatentFamily.Text Then
                ShowColumn.showCol.CmtValCol = True
            End If

            ' Buttons are disabled so the export cannot be started twice or the form hidden
            ' mid-run. DoEvents repaints the progress bar and cursor before the blocking download
            ' starts.
            btnCancel.Enabled = False
            btnOk.Enabled = False
            btnChkAll.Enabled = False

            progBar.Visible = True
            progBar.Value = 0

            Me.Cursor = Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()

            ' Downloads the family-view list when a narrowing is active, otherwise the stored
            ' selection.
            If m_bFamilySelection Then
                resList.Download(mDocIds_ByFamView)
            Else
                resList.Download(mDocIds)
            End If

            ' When the download reports an error, nothing is exported and no message is shown
            ' here.
            If Not resList.HasError Then
                Dim isExportNeeded As Boolean = True

                ' A cancelled download exports only when some rows arrived and the user confirms;
                ' a cancel with zero rows ends silently.
                If resList.Cancelled Then
                    isExportNeeded = False
                    If resList.RowCount > 0 Then
                        If MsgBox("Some infos were loaded, do you want to export them?", CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), Application.ProductName) = MsgBoxResult.Yes Then
                            isExportNeeded = True
                        End If
                    End If
                Else
                    isExportNeeded = True
                End If

                If isExportNeeded Then
                    Dim expPath As String
                    If m_bFamilySelection Then
                        expPath = GetFilePath(mDocIds_ByFamView)
                    Else
                        expPath = GetFilePath(mDocIds)
                    End If

                    ' An empty path means there were no ids or no file was chosen, and the
                    ' workbook is then skipped.
                    If expPath <> "" Then
                        ' The additional fields are resolved from resList.AddFldList after the
                        ' download, so the lookup reflects the data just fetched.
                        excelExp.CreateExcelWorksheet(resList, resList.ImageList, resList.PatentList, showDocLink, expPath, GetSelAddFlds, progBar)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure from the selection, the upload, the download or the workbook ends up in
            ' this single message box.
            MsgBox("Error in ExcelExport: " + ex.Message, MsgBoxStyle.Critical)
        Finally
            btnOk.Enabled = True
            btnCancel.Enabled = True
            btnChkAll.Enabled = True

            Me.Cursor = Cursors.Default
            m_bIsRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns the export target file, not a template; the local tmplPath hides the form field of
    ''' the same name. With no ids it shows a message and returns "". A chosen path without the
    ''' extension gets it appended, for example "C:\out\report" becomes "C:\out\report.xlsx", and an
    ''' empty path from the dialog is returned unchanged.
    ''' </summary>
    Private Function GetFilePath(docIds() As Integer) As String
        Dim tmplPath As String = ""

        Dim uiCulture As System.Globalization.CultureInfo
        uiCulture = System.Threading.Thread.CurrentThread.CurrentCulture

        If docIds.Count = 0 Then
            MsgBox("Unable to export: no data available/selected", MsgBoxStyle.Information, Application.ProductName)
            Return tmplPath
        Else
            tmplPath = InExport.ExcelExportCommon.GetFilePath()
        End If

        If tmplPath <> "" Then
            If Not tmplPath.EndsWith(".xlsx") Then
                tmplPath = tmplPath + ".xlsx"
            End If

            Return tmplPath
        End If

        Return tmplPath
    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        OnClose()
    End Sub

    Private Sub OnClose()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Closing is cancelled and the form only hidden, so the instance keeps its stored ids,
    ''' family-view list and tick state for the next time it is shown.
    ''' </summary>
    Private Sub FormExcelExport_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        e.Cancel = True
        OnClose()
    End Sub


#End Region

#Region "Export von Feldern"

    ''' <summary>
    ''' Sets every grid row and every tick box, the no-link box included, to the same value. It
    ''' leaves the status-comment choice and the family count alone. Changing chkBxPatentFamily here
    ''' also fires its handler, which enables or disables the dependent controls.
    ''' </summary>
    Private Sub ChkAll(ByVal chk As Boolean)
        For Each row As DataGridViewRowExt In lstAddFlds.Rows
            row.Cells(0).Value = chk
        Next row

        chkBxNoDocLink.Checked = chk
        chkBxImg.Checked = chk
        chkBxTitle.Checked = chk
        chkBxAbst.Checked = chk
        chkBxFiled.Checked = chk
        chkBxPub.Checked = chk
        chkBxApplicant.Checked = chk
        chkBxInventor.Checked = chk
        chkBxLegalStat.Checked = chk
        chkBxCorpAbst.Checked = chk

        chkBxIPC.Checked = chk
        chkCpc.Checked = chk
        chkBxSgt.Checked = chk
        chkBxInternalFamId.Checked = chk
        chkBxPatentFamily.Checked = chk
        chkBxFamLegalStat.Checked = chk
        chkBxOppDate.Checked = chk
        chkPdfLink.Checked = chk
        chkPriorityDate.Checked = chk
        chkCititation.Checked = chk
        chkGrant.Checked = chk
        chkFiledYearNumb.Checked = chk
        chkPriority.Checked = chk
    End Sub

    ''' <summary>
    ''' Maps each ticked row key to its AdditionalField in resList.AddFldList, so every ticked key
    ''' must exist in that list once the download has run.
    ''' </summary>
    Private Function GetSelAddFlds() As List(Of AdditionalField)
        Dim selAddFlds As List(Of AdditionalField) = New List(Of AdditionalField)

        For Each row As DataGridViewRowExt In lstAddFlds.Rows
            If CType(row.Cells(0).Value, Boolean) Then
                selAddFlds.Add(resList.AddFldList(row.Key))
            End If
        Next row

        Return selAddFlds
    End Function

    '' returns a list of iNavAdditionalFieldValue.id
    Private Function GetSelFldIds() As List(Of Long)
        Dim selFldIds As List(Of Long) = New List(Of Long)

        For Each row As DataGridViewRowExt In lstAddFlds.Rows
            If CType(row.Cells(0).Value, Boolean) Then
                selFldIds.Add(row.Key)
            End If
        Next row

        Return selFldIds
    End Function

#End Region

#Region "SetOptValToSvr/GetOpValFromSvr for every field"

    ''' <summary>
    ''' Encodes the choices as 26 characters of "1" or "0". Positions 0 to 8 are the bibliographic
    ''' boxes, 9 to 11 the status-comment choice (at most one "1"), and 12 to 25 the remaining
    ''' boxes. For example, only Title ticked with the last comment of the document selected gives
    ''' "01000000001000000000000000".
    ''' </summary>
    Private Sub SveOptToSvr()
        Dim selecedStatusComment As ToolStripMenuItem = DirectCast(cboStatCmt.SelectedItem, ToolStripMenuItem)

        Dim cmtFam As Boolean = selecedStatusComment.Text = btnLastStatusCommentOfPatentFamily.Text
        Dim cmtDoc As Boolean = selecedStatusComment.Text = btnLastStatusCommentOfDocument.Text
        Dim cmtVal As Boolean = selecedStatusComment.Text = btnHighestStatusCommentOfPatentFamily.Text
        Dim optStr As String = Convert.ToInt32(chkBxImg.Checked).ToString & _
            Convert.ToInt32(chkBxTitle.Checked).ToString & _
            Convert.ToInt32(chkBxAbst.Checked).ToString & _
            Convert.ToInt32(chkBxFiled.Checked).ToString & _
            Convert.ToInt32(chkBxApplicant.Checked).ToString & _
            Convert.ToInt32(chkBxInventor.Checked).ToString & _
            Convert.ToInt32(chkBxLegalStat.Checked).ToString & _
            Convert.ToInt32(chkBxPub.Checked).ToString & _
            Convert.ToInt32(chkBxCorpAbst.Checked).ToString & _
            Convert.ToInt32(cmtFam).ToString & _
            Convert.ToInt32(cmtDoc).ToString & _
            Convert.ToInt32(cmtVal).ToString & _
            Convert.ToInt32(chkBxIPC.Checked).ToString & _
            Convert.ToInt32(chkBxSgt.Checked).ToString & _
            Convert.ToInt32(chkBxInternalFamId.Checked).ToString & _
            Convert.ToInt32(chkBxPatentFamily.Checked).ToString & _
            Convert.ToInt32(chkBxFamLegalStat.Checked).ToString & _
            Convert.ToInt32(chkBxNoDocLink.Checked).ToString & _
            Convert.ToInt32(chkBxOppDate.Checked).ToString & _
            Convert.ToInt32(chkPdfLink.Checked).ToString & _
            Convert.ToInt32(chkCpc.Checked).ToString & _
            Convert.ToInt32(chkPriorityDate.Checked).ToString & _
            Convert.ToInt32(chkCititation.Checked).ToString & _
            Convert.ToInt32(chkGrant.Checked).ToString & _
            Convert.ToInt32(chkFiledYearNumb.Checked).ToString & _
            Convert.ToInt32(chkPriority.Checked).ToString

        ' Joins the ticked field ids with commas and then removes the trailing comma, so ids 3 and
        ' 7 give "3,7" and no ticked row gives "".
        Dim selFldIds As List(Of Long) = GetSelFldIds()

        Dim addFldIdStr As String = ""
        For Each fldId As Long In selFldIds
            addFldIdStr = addFldIdStr & fldId.ToString & ","
        Next fldId

        If addFldIdStr.Length > 0 Then
            If addFldIdStr(addFldIdStr.Length - 1) = "," Then
                addFldIdStr = addFldIdStr.Substring(0, addFldIdStr.Length - 1)
            End If
        End If

        ' Four keys are set on the shared options object and sent in one Upload; LoadOptFromSvr
        ' reads the same keys back.
        Dim uo As ServerUserOptions = ServerUserOptions.UserOptions
        uo.ValStr("exclExp_Opt") = optStr
        uo.ValNum("exclExp_OptFamCnt") = Convert.ToInt32(nudMaxFamCnt.Value)
        ' tmplPath holds the template path from the stored options, not an export's file.
        uo.ValStr("exclExp_OptTmplPath") = tmplPath
        uo.ValStr("exclExp_AddFlds") = addFldIdStr
        uo.Upload()
    End Sub

    Private Sub LoadOptFromSvr()
        Dim uo As ServerUserOptions = ServerUserOptions.UserOptions
        Dim optStr As String = uo.ValStr("exclExp_Opt")

        ' The read positions must mirror the order in SveOptToSvr. A flag is applied only when the
        ' stored string is longer than its position. A shorter or empty string leaves the
        ' designer defaults in place for the remaining boxes.
        If optStr.Length > 0 Then chkBxImg.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(0))))
        If optStr.Length > 1 Then chkBxTitle.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(1))))
        If optStr.Length > 2 Then chkBxAbst.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(2))))
        If optStr.Length > 3 Then chkBxFiled.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(3))))
        If optStr.Length > 4 Then chkBxApplicant.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(4))))
        If optStr.Length > 5 Then chkBxInventor.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(5))))
        If optStr.Length > 6 Then chkBxLegalStat.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(6))))
        If optStr.Length > 7 Then chkBxPub.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(7))))
        If optStr.Length > 8 Then chkBxCorpAbst.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(8))))
        ' The comment choice is read only when all three of its positions exist. Family wins over
        ' document, and document over highest. When all three are "0", the combo keeps the index 0
        ' set in Load.
        If optStr.Length > 11 Then
            If Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(9)))) Then
                cboStatCmt.SelectedItem = btnLastStatusCommentOfPatentFamily
            ElseIf Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(10)))) Then
                cboStatCmt.SelectedItem = btnLastStatusCommentOfDocument
            ElseIf Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(11)))) Then
                cboStatCmt.SelectedItem = btnHighestStatusCommentOfPatentFamily
            Else
                btnNone.Select()
            End If
        End If

        If optStr.Length > 12 Then chkBxIPC.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(12))))
        If optStr.Length > 13 Then chkBxSgt.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(13))))
        If optStr.Length > 14 Then chkBxInternalFamId.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(14))))
        If optStr.Length > 15 Then chkBxPatentFamily.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(15))))
        If optStr.Length > 16 Then chkBxFamLegalStat.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(16))))
        If optStr.Length > 17 Then chkBxNoDocLink.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(17))))
        If optStr.Length > 18 Then chkBxOppDate.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(18))))
        If optStr.Length > 19 Then chkPdfLink.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(19))))
        If optStr.Length > 20 Then chkCpc.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(20))))
        If optStr.Length > 21 Then chkPriorityDate.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(21))))
        If optStr.Length > 22 Then chkCititation.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(22))))
        If optStr.Length > 23 Then chkGrant.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(23))))
        If optStr.Length > 24 Then chkFiledYearNumb.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(24))))
        If optStr.Length > 25 Then chkPriority.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr(25))))

        ' NumericUpDown rejects values outside its Minimum and Maximum with an exception, so a
        ' stored count must fit the designer's range.
        nudMaxFamCnt.Value = uo.ValNum("exclExp_OptFamCnt")
        tmplPath = uo.ValStr("exclExp_OptTmplPath")

        ' A stored template that no longer exists is reported and cleared, so the next SveOptToSvr
        ' stores an empty path.
        If tmplPath <> "" AndAlso Not System.IO.File.Exists(tmplPath) Then
            MsgBox("Template file does not exist: " & vbNewLine & vbNewLine & tmplPath)
            tmplPath = ""
        End If

        ' An empty stored list splits into one empty string, which matches no row key. Rows are
        ' only ever ticked here, never cleared, and they start unticked from Load.
        Dim selAddFlds() As String = uo.ValStr("exclExp_AddFlds").Split(CChar(","))

        Dim i As Integer
        Dim addFldId As String

        For i = 0 To selAddFlds.Length - 1
            addFldId = selAddFlds(i)

            For Each row As DataGridViewRowExt In lstAddFlds.Rows
                ' Keys are compared as text, so the stored id "12" ticks only the row whose key
                ' prints as "12".
                If row.Key.ToString = addFldId Then
                    row.Cells(0).Value = True
                End If
            Next row
        Next i
    End Sub

#End Region

#Region "Help Event"

    ''' <summary>
    ''' Also handles HelpRequested, so pressing F1 on the form opens the same help entry as the "?"
    ''' button.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click, Me.HelpRequested
        Try
            HelpLink.OpenHelp("G_Lnk_Help_ExcelExport_")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the string to Process.Start; any failure is sent to the error reporting and shown,
    ''' and it does not propagate.
    ''' </summary>
    Private Sub NavigateURL(inUrl As String)
        Try
            System.Diagnostics.Process.Start(inUrl)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

#Region "Combobox Choice from Patent Family Status Check Box into Family Status Legal Checkbox "

    ''' <summary>
    ''' The family count and the family legal status only make sense with the family column, so
    ''' their enabled state follows chkBxPatentFamily.
    ''' </summary>
    Private Sub chkBxFam_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBxPatentFamily.CheckedChanged
        If chkBxPatentFamily.Checked Then
            nudMaxFamCnt.Enabled = True
            chkBxFamLegalStat.Enabled = True
        Else
            nudMaxFamCnt.Enabled = False
            chkBxFamLegalStat.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Opens the family view on the current selection and stores the ids it returns for the next
    ''' export.
    ''' </summary>
    Private Sub btnFamilyView_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFamilyView.Click
        Dim selDocIds() As Integer = MeGlob.Glob1.FormOverView.GetSelDocIdsInt()
        Dim selMemIds() As Integer = MeGlob.Glob1.FormOverView.GetSelMemIds()

        ' A changed overview selection replaces the stored ids and discards any earlier
        ' family-view result.
        If IsSelectionChanged(selDocIds, selMemIds) Then
            SetDocAndMemIds(selDocIds, selMemIds)
            mDocIds_ByFamView = New Integer() {}
        End If

        ' With no earlier result, the family view starts from the whole stored document selection.
        ' Otherwise it is seeded with the previous result, so repeated clicks refine the same
        ' list.
        If mDocIds_ByFamView.Length() = 0 Then
            ReDim mDocIds_ByFamView(mDocIds.Count - 1)
            mDocIds_ByFamView = mDocIds.ToArray
        End If

        Dim famView_Itf As New FamilyView.FamilyView_Itf(mMemIds, mDocIds_ByFamView)

        Dim docIds() As Integer = {}
        Dim docIdList As List(Of Integer) = New List(Of Integer)

        docIds = famView_Itf.GetDocids

        ' A null or empty result keeps the previous list; a non-empty one is stored in reverse
        ' order.
        If Not docIds Is Nothing Then
            If docIds.Count > 0 Then
                docIdList = docIds.ToList()
                docIdList.Reverse()

                mDocIds_ByFamView = docIdList.ToArray
            End If
        End If

        ' Set even when the family view returned nothing, so btnOk_Click then exports the seeded
        ' or previous list.
        m_bFamilySelection = True
    End Sub

    ''' <summary>
    ''' Compares counts first, then checks membership both ways, so order does not matter.
    ''' Duplicates can hide a difference: stored {1,1,2} and new {1,2,2} have equal counts and every
    ''' value is contained, so they are reported as unchanged.
    ''' </summary>
    Private Function IsSelectionChanged(ByVal selDocIds() As Integer, ByVal selMemIds() As Integer) As Boolean
        Dim bValuesChanged As Boolean = False

        If selMemIds.Count <> mMemIds.Count Then
            bValuesChanged = True
        Else
            If selDocIds.Count <> mDocIds.Count Then
                bValuesChanged = True
            Else
                For Each MemId As Integer In selMemIds
                    If Not mMemIds.Contains(MemId) Then
                        bValuesChanged = True
                        Return bValuesChanged
                    End If
                Next
                For Each DocId As Integer In selDocIds
                    If Not mDocIds.Contains(DocId) Then
                        bValuesChanged = True
                        Return bValuesChanged
                    End If
                Next
            End If
        End If

        Return bValuesChanged

    End Function

#End Region

#Region "Checkbox Logik of IPC and CPC"

    ''' <summary>
    ''' CPC needs IPC: ticking CPC ticks IPC. That fires the IPC handler, but IPC is then checked,
    ''' so it does nothing and no loop occurs.
    ''' </summary>
    Private Sub chkCpc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCpc.CheckedChanged

        If chkCpc.Checked Then
            chkBxIPC.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Unticking IPC also unticks CPC. The CPC handler reacts only to ticking, so the pair stays
    ''' consistent in both directions.
    ''' </summary>
    Private Sub chkBxIPC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBxIPC.CheckedChanged

        If Not chkBxIPC.Checked Then
            chkCpc.Checked = False
        End If

    End Sub


#End Region

End Class
