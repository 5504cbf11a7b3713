''' <summary>
''' Dialog that picks which bibliographic and company-specific columns go into an Excel export of a
''' set of document ids, then downloads the data and writes the worksheet. On load it fills the
''' additional-field grid and the status-comment combo, then restores the last choices from the
''' per-user server options. OK saves the current choices back to the server, copies the check boxes
''' into ShowColumn.showCol, downloads the documents through resList and passes the result to
''' ExcelExport_v2. The ids come from SetDocAndMemIds and may be replaced by the family view.
''' Closing only hides the form, so the same instance and its state are reused.
''' </summary>
Public Class FormExcelExport_Old

#Region "Variables"

    ''' <summary>
    ''' Created once per form and reused by every OK click; the selected additional fields are
    ''' looked up by key in its AddFldList.
    ''' </summary>
    Private resList As New ResultListData(ResultListData.ExportType.Excel)
    Private allChk As Boolean '                 true: all fields checked; false: all fields unchecked
    ''' <summary>
    ''' Stays empty until SetDocAndMemIds is called; with no ids GetFilePath returns "" and no
    ''' worksheet is written.
    ''' </summary>
    Private mDocIds() As Integer = {}
    Private mMemIds() As Integer = {}
    ''' <summary>
    ''' Filled by LoadOptFromSvr and cleared there when the file is missing; only this loaded value
    ''' is saved back and passed to the export.
    ''' </summary>
    Private tmplPath As String = ""

    ''' <summary>
    ''' True only while btnOk_Click runs; the Finally block resets it even when the download or
    ''' export throws.
    ''' </summary>
    Private m_bIsRunning As Boolean = False

#End Region
#Region "Properties"
    Public ReadOnly Property IsRunning() As Boolean
        Get
            Return m_bIsRunning
        End Get
    End Property

#End Region
#Region "Constructor"
    ''' <summary>
    ''' Translate needs the designer controls, so it must run after InitializeComponent.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        colAddFldName.HeaderText = LngSelect.My.Resources.strings.fieldName

        Translate()

    End Sub
#End Region
#Region "Public Methods"
    ''' <summary>
    ''' mDocIds feeds both the download and the family view; mMemIds is only passed on to the family
    ''' view.
    ''' </summary>
    Public Sub SetDocAndMemIds(docIds() As Integer, memIds() As Integer)
        mDocIds = docIds 'array of docids to download
        mMemIds = memIds
    End Sub


    ''' <summary>
    ''' Fixed captions from the string resources; SetLng later replaces only captions that still
    ''' hold a numeric localisation id.
    ''' </summary>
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
        btnNone.Text = String.Format("<{0}>", LngSelect.My.Resources.strings.none)
        btnHighestStatusCommentOfPatentFamily.Text = LngSelect.My.Resources.strings.highestStatusCommentOfPatentFamily
        btnLastStatusCommentOfDocument.Text = LngSelect.My.Resources.strings.lastStatusCommentOfDocument
        btnLastStatusCommentOfPatentFamily.Text = LngSelect.My.Resources.strings.lastStatusCommentOfPatentFamily
    End Sub
#End Region
#Region "Form Events"
    ''' <summary>
    ''' Order matters: the grid and the combo must be filled before InitDefVal, because
    ''' LoadOptFromSvr ticks grid rows and sets the combo's selected item.
    ''' </summary>
    Private Sub FormExcelExport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        allChk = False 'Der erste Klick soll alle Optionen aktivieren, passend zur Beschriftung
        progBar.Visible = False

        Dim optionList As VelneZa.AdditionalFieldList = VelneZa.InAdditionalField.GetFieldList
        If optionList.Count > 0 Then
            Dim field As VelneZa.AdditionalField
            For Each field In optionList.Values
                ' Each row is keyed by the field id and starts with its check box cell (column 0)
                ' unchecked; GetSelAddFlds and GetSelFldIds read that cell and key back.
                lstAddFlds.AddRow(field.Id, New Object() {False, field.Name})
            Next
        End If

        cboStatCmt.Items.Clear()
        cboStatCmt.Items.AddRange(New System.Windows.Forms.ToolStripItem() {btnNone, btnLastStatusCommentOfPatentFamily, btnLastStatusCommentOfDocument, btnHighestStatusCommentOfPatentFamily})
        ' Index 0 is btnNone, so with no saved comment choice no comment column is exported.
        cboStatCmt.SelectedIndex = 0

        SetLng()
        InitDefVal()

        btnFamilyView.Visible = True

        Me.ActiveControl = chkBxTitle
    End Sub

    Private Sub InitDefVal()

        LoadOptFromSvr()


    End Sub
    ''' <summary>
    ''' A control whose Text is numeric is taken as a localisation id and replaced with the text
    ''' GetLng returns for it. For GroupBox1 and GroupBox2 the child controls are translated as
    ''' well; nudMaxFamCnt is skipped because its Text is its numeric value, not an id.
    ''' </summary>
    Private Sub SetLng()
        Dim c As Control

        For Each c In Me.Controls
            If IsNumeric(c.Text) Then
                If c.Name = "GroupBox1" Or c.Name = "GroupBox2" Then
                    Dim co As Control
                    For Each co In c.Controls()
                        If IsNumeric(co.Text) And co.Name <> "nudMaxFamCnt" Then
                            co.Text = LngSelect.LocalisationDb.GetLng(Convert.ToInt64(co.Text))
                        End If


                    Next

                End If

                c.Text = LngSelect.LocalisationDb.GetLng(Convert.ToInt64(c.Text))
            End If

        Next
    End Sub

#End Region
#Region "Button Events"
    ''' <summary>
    ''' allChk changes only here and in Load, so after single boxes are changed by hand the next
    ''' click still follows the flag, not the boxes.
    ''' </summary>
    Private Sub btnChkAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChkAll.Click
        If allChk Then
            ChkAll(False) 'Es sind alle Kästchen angekreuzt, also abwählen
            allChk = False
            btnChkAll.Text = LngSelect.My.Resources.strings.selectAll
        Else
            ChkAll(True) 'Alle Optionen aktivieren, falls nicht alles aktiviert ist
            allChk = True
            btnChkAll.Text = LngSelect.My.Resources.strings.unselectAll
        End If

    End Sub

    ''' <summary>
    ''' Nothing is exported when Download reports an error or GetFilePath returns "". After a
    ''' cancelled download the user is asked only when at least one row arrived.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        m_bIsRunning = True
        ' Options are saved before the export runs. The tmplPath stored here is the one from
        ' loading; the export's file chosen below is not stored.
        SveOptToSvr()
        Dim exExp As New ExcelExport_v2

        Dim IpcLngDict As New Generic.Dictionary(Of String, Boolean)

        ' Inverse of the no-document-link box: checked gives False.
        Dim withDocLink As Boolean

        If chkBxNoDocLink.Checked Then
            withDocLink = False
        Else
            withDocLink = True
        End If


        ' All column choices are written into ShowColumn.showCol before the download starts, so
        ' they are set by the time CreateExcelWorksheet runs.
        With ShowColumn.showCol
            .ImgCol = chkBxImg.Checked
            .TitleCol = chkBxTitle.Checked
            .AbstCol = chkBxAbst.Checked
            .FiledCol = chkBxFiled.Checked
            .AppCol = chkBxApplicant.Checked
            .InvCol = chkBxInventor.Checked
            .LegalStatCol = chkBxLegalStat.Checked
            .PubCol = chkBxPub.Checked
            .CorpAbstCol = chkBxCorpAbst.Checked
            .IpcCol = chkBxIPC.Checked
            .CpcCol = chkCpc.Checked
            .SgtCol = chkBxSgt.Checked
            .FamIdCol = chkBxInternalFamId.Checked
            .FamCol = chkBxPatentFamily.Checked
            .MaxPatFamCnt = nudMaxFamCnt.Value
            .FamLegalStatCol = chkBxFamLegalStat.Checked
            .ShowDocNoLink = chkBxNoDocLink.Checked
            .OppCol = chkBxOppDate.Checked
            .PdfDocLink = chkPdfLink.Checked
            .TemplatePath = tmplPath
            .useAsDef = True
            .PrioDate = chkPriorityDate.Checked
            .Citation = chkCititation.Checked
            .Granted = chkGrant.Checked
            .AppYearNumber = chkFiledYearNumb.Checked
            .Prio = chkPriority.Checked
            'Comments
            .CmtFamCol = False
            .CmtDocCol = False
            .CmtValCol = False
            If cboStatCmt.SelectedItem.Text = btnLastStatusCommentOfPatentFamily.Text Then
                .CmtFamCol = True
            ElseIf cboStatCmt.SelectedItem.Text = btnLastStatusCommentOfDocument.Text Then
                .CmtDocCol = True
            ElseIf cboStatCmt.SelectedItem.Text = btnHighestStatusCommentOfPatentFamily.Text Then
                .CmtValCol = True
            End If

        End With

        ' Buttons are disabled and DoEvents lets the form repaint the progress bar and cursor
        ' before the download blocks the UI thread.
        btnCancel.Enabled = False
        btnOk.Enabled = False
        btnChkAll.Enabled = False

        progBar.Visible = True
        progBar.Value = 0
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        Try
        resList.Download(mDocIds)
        ' go ends True when the download finished, or when it was cancelled with rows loaded and
        ' the user answered Yes; a cancelled download with zero rows exports nothing.
        If Not resList.HasError Then
            Dim go As Boolean = True
            If resList.Cancelled Then
                go = False
                If resList.RowCount > 0 Then
                    If MsgBox("Some infos were loaded, do you want to export them?", vbQuestion + vbYesNo, Application.ProductName) = vbYes Then
                        go = True
                    End If
                End If
            Else
                go = True
            End If

            If go Then

                Dim expPath As String = GetFilePath(mDocIds)
                If Not expPath = "" Then
                    exExp.CreateExcelWorksheet(resList, resList.ImageList, resList.PatentList, withDocLink, expPath, GetSelAddFlds, progBar)
                End If
            End If
        End If

        Finally
        ' Runs whether the export succeeded, was skipped or threw, so the dialog is usable again
        ' afterwards.
        btnOk.Enabled = True
        btnCancel.Enabled = True
        btnChkAll.Enabled = True

        Me.Cursor = Cursors.Default
        m_bIsRunning = False
        End Try

    End Sub


    ''' <summary>
    ''' Asks ExcelExportCommon for a target path only when there are ids. An empty result, from no
    ''' ids or an empty answer, makes btnOk_Click skip the export.
    ''' </summary>
    Private Function GetFilePath(docIds() As Integer) As String
        Dim filePath As String = ""
        Dim ci As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        If Not Linq.Enumerable.Count(docIds) = 0 Then
            filePath = ExcelExportCommon.GetFilePath
            If Not filePath = "" Then
                'Die Endung .xlsx wird hier nur fuer den Dialog gebraucht.
                If Not filePath.EndsWith(".xlsx") Then filePath &= ".xlsx"
            End If
        End If
        Return filePath
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        OnClose()
    End Sub
    ''' <summary>
    ''' The form is hidden rather than closed, so the instance keeps its ids and settings for the
    ''' next use.
    ''' </summary>
    Private Sub OnClose()
        Me.Hide()
    End Sub
    Private Sub FormExcelExport_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Cancelling the close keeps the form alive; closing it from the window frame behaves like
        ' Cancel.
        e.Cancel = True
        OnClose()
    End Sub
#End Region
#Region "Helper Methods"

    ''' <summary>
    ''' Sets the check cell of every additional-field row and every bibliographic box to the same
    ''' value. Turning all on also checks the no-document-link box, so the export then runs with
    ''' withDocLink False.
    ''' </summary>
    Private Sub ChkAll(ByVal chk As Boolean)
        Dim row As RentaRia.DataGridViewRowExt
        For Each row In lstAddFlds.Rows
            row.Cells(0).Value = chk
        Next

        ' einzelne Felder nun checken / unchecken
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
    ''' Liste mit selektierten Zusatzfeldern zusammenstellen 
    ''' </summary>
    Private Function GetSelAddFlds() As List(Of VelneZa.AdditionalField)
        Dim ls As New List(Of VelneZa.AdditionalField)
        Dim row As RentaRia.DataGridViewRowExt
        For Each row In lstAddFlds.Rows
            ' Column 0 holds the Boolean check cell; row.Key is the field id given in Load, used
            ' to fetch the field object from resList.AddFldList.
            If row.Cells(0).Value = True Then
                ls.Add(resList.AddFldList(row.Key))
            End If
        Next
        Return ls
    End Function

    ''' <summary>
    ''' Same selection as GetSelAddFlds, but returns only the ids, for saving to the server.
    ''' </summary>
    Private Function GetSelFldIds() As List(Of Long)
        Dim ls As New List(Of Long)
        Dim row As RentaRia.DataGridViewRowExt
        For Each row In lstAddFlds.Rows
            If row.Cells(0).Value = True Then
                ls.Add(row.Key)
            End If
        Next
        Return ls
    End Function

    ''' <summary>
    ''' Export-Optionen, die letztmalig eingegeben wurden, zur späteren Vewendung auf Server speichern
    ''' </summary>
    Private Sub SveOptToSvr()
        ' Positions 9 to 11 of the saved string hold these three flags in this order, matching the
        ' checks in LoadOptFromSvr.
        Dim commentDocSel As Boolean = (cboStatCmt.SelectedItem.Text = btnLastStatusCommentOfPatentFamily.Text)
        Dim commentValueSel As Boolean = (cboStatCmt.SelectedItem.Text = btnLastStatusCommentOfDocument.Text)
        Dim commentStatusSel As Boolean = (cboStatCmt.SelectedItem.Text = btnHighestStatusCommentOfPatentFamily.Text)
        Dim sOpt As String = Convert.ToInt32(chkBxImg.Checked).ToString & _
                        Convert.ToInt32(chkBxTitle.Checked).ToString & _
                        Convert.ToInt32(chkBxAbst.Checked).ToString & _
                        Convert.ToInt32(chkBxFiled.Checked).ToString & _
                        Convert.ToInt32(chkBxApplicant.Checked).ToString & _
                        Convert.ToInt32(chkBxInventor.Checked).ToString & _
                        Convert.ToInt32(chkBxLegalStat.Checked).ToString & _
                        Convert.ToInt32(chkBxPub.Checked).ToString & _
                        Convert.ToInt32(chkBxCorpAbst.Checked).ToString & _
                        Convert.ToInt32(commentDocSel).ToString & _
                        Convert.ToInt32(commentValueSel).ToString & _
                        Convert.ToInt32(commentStatusSel).ToString & _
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
        ' Ids are joined with commas; every id adds a trailing comma that the next step removes,
        ' e.g. ids 3 and 7 give "3,7," and then "3,7".
        Dim aFlds As List(Of Long) = GetSelFldIds()
        Dim aFldsStr As String = ""
        For Each Id As Long In aFlds
            aFldsStr &= Id.ToString() & ","
        Next

        If aFldsStr.Length > 0 Then
            If aFldsStr.Chars(aFldsStr.Length - 1) = "," Then
                aFldsStr = aFldsStr.Substring(0, aFldsStr.Length - 1)
            End If
        End If


        ' The four values are set under fixed keys and then sent with Upload; LoadOptFromSvr reads
        ' the same keys.
        Dim svrOpt As VelneZa.ServerOptions = VelneZa.ServerUserOptions.UserOptions

        svrOpt.ValStr("exclExp_Opt") = sOpt
        svrOpt.ValNum("exclExp_OptFamCnt") = Convert.ToInt32(nudMaxFamCnt.Value)
        svrOpt.ValStr("exclExp_OptTmplPath") = tmplPath
        svrOpt.ValStr("exclExp_AddFlds") = aFldsStr

        svrOpt.Upload()
    End Sub
    ''' <summary>
    ''' Ausgabe-Optionen letztmals eingegeben vom Server holen
    ''' </summary>
    Private Sub LoadOptFromSvr()
        ' Runs from Load after the grid and combo are filled. A shorter saved string leaves the
        ' later boxes at their designer defaults.
        Dim svrOpt As VelneZa.ServerOptions = VelneZa.ServerUserOptions.UserOptions
        Dim loadOpt As String = svrOpt.ValStr("exclExp_Opt")

        ' Each character of the saved string is a 0 or 1 at a fixed position. Chars(i) is read
        ' only when the string is longer than i. Any other digit counts as True. A
        ' non-digit makes CInt throw.
        If loadOpt.Length > 0 Then
            chkBxImg.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(0))))
        End If
        If loadOpt.Length > 1 Then
            chkBxTitle.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(1))))
        End If
        If loadOpt.Length > 2 Then
            chkBxAbst.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(2))))
        End If
        If loadOpt.Length > 3 Then
            chkBxFiled.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(3))))
        End If
        If loadOpt.Length > 4 Then
            chkBxApplicant.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(4))))
        End If
        If loadOpt.Length > 5 Then
            chkBxInventor.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(5))))
        End If
        If loadOpt.Length > 6 Then
            chkBxLegalStat.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(6))))
        End If
        If loadOpt.Length > 7 Then
            chkBxPub.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(7))))
        End If
        If loadOpt.Length > 8 Then
            chkBxCorpAbst.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(8))))
        End If
        ' The three comment flags are read together only when the string has at least 12
        ' characters. The first set flag wins in the order 9, 10, 11; when none is set the combo
        ' keeps index 0 from Load.
        If loadOpt.Length > 11 Then
            If Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(9)))) Then
                cboStatCmt.SelectedItem = btnLastStatusCommentOfPatentFamily
            ElseIf Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(10)))) Then
                cboStatCmt.SelectedItem = btnLastStatusCommentOfDocument
            ElseIf Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(11)))) Then
                cboStatCmt.SelectedItem = btnHighestStatusCommentOfPatentFamily
            Else
                btnNone.Select()
            End If
        End If
        If loadOpt.Length > 12 Then
            chkBxIPC.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(12))))
        End If

        If loadOpt.Length > 13 Then
            chkBxSgt.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(13))))
        End If
        If loadOpt.Length > 14 Then
            chkBxInternalFamId.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(14))))
        End If

        If loadOpt.Length > 15 Then
            chkBxPatentFamily.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(15))))
        End If
        If loadOpt.Length > 16 Then
            chkBxFamLegalStat.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(16))))
        End If
        If loadOpt.Length > 17 Then
            chkBxNoDocLink.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(17))))
        End If
        If loadOpt.Length > 18 Then
            chkBxOppDate.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(18))))
        End If
        If loadOpt.Length > 19 Then
            chkPdfLink.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(19))))
        End If
        If loadOpt.Length > 20 Then
            chkCpc.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(20))))
        End If
        If loadOpt.Length > 21 Then
            chkPriorityDate.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(21))))
        End If
        If loadOpt.Length > 22 Then
            chkCititation.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(22))))
        End If
        If loadOpt.Length > 23 Then
            chkGrant.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(23))))
        End If
        If loadOpt.Length > 24 Then
            chkFiledYearNumb.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(24))))
        End If
        If loadOpt.Length > 25 Then
            chkPriority.Checked = Convert.ToBoolean(CInt(Convert.ToString(loadOpt.Chars(25))))
        End If


        ' A NumericUpDown throws ArgumentOutOfRangeException when the stored number lies outside
        ' its Minimum to Maximum range.
        nudMaxFamCnt.Value = svrOpt.ValNum("exclExp_OptFamCnt")

        ' A missing file is reported and cleared, so a stale path is never handed on.
        tmplPath = svrOpt.ValStr("exclExp_OptTmplPath")
        If Not tmplPath = "" Then
            If Not System.IO.File.Exists(tmplPath) Then
                MsgBox("Template file does not exist: " & vbCrLf & vbCrLf & tmplPath)
                tmplPath = ""
            End If
        End If

        ''Zusaetzliche Felder ankreuzen, falls gespeichert
        Dim aFlds As String() = svrOpt.ValStr("exclExp_AddFlds").Split(","c)
        For i As Integer = 0 To aFlds.Length - 1
            Dim Id As String = aFlds(i)
            Dim row As RentaRia.DataGridViewRowExt
            For Each row In lstAddFlds.Rows
                If row.Key.ToString = Id Then
                    row.Cells(0).Value = True
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Also handles the form's HelpRequested event, so F1 opens the same help page as the ? button.
    ''' </summary>
    Private Sub btnHelp_Click(sender As System.Object, e As EventArgs) Handles btnHelp.Click, Me.HelpRequested
        Try
            VelneZa.HelpLink.OpenHelp("G_Lnk_Help_ExcelExport_")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Process.Start hands the string to the shell; any failure is reported through ErrorReporting
    ''' and shown to the user instead of being thrown.
    ''' </summary>
    Private Sub NavigateURL(ByVal inUrl As String)
        Try
            Diagnostics.Process.Start(inUrl)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' The family count and family legal status only apply when the family column is on. Setting
    ''' Checked from ChkAll or LoadOptFromSvr also raises this event, so the enabled state follows
    ''' restored values.
    ''' </summary>
    Private Sub chkBxFam_CheckedChanged(sender As Object, e As EventArgs) Handles chkBxPatentFamily.CheckedChanged
        If chkBxPatentFamily.Checked Then
            nudMaxFamCnt.Enabled = True
            chkBxFamLegalStat.Enabled = True
        Else
            nudMaxFamCnt.Enabled = False
            chkBxFamLegalStat.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Shows the family view for the current ids. When it returns ids, they replace mDocIds in
    ''' reversed order, e.g. {5, 9, 12} becomes {12, 9, 5}. Nothing or an empty array leaves mDocIds
    ''' unchanged, and mMemIds is never changed.
    ''' </summary>
    Private Sub btnFamilyView_Click_1(sender As System.Object, e As EventArgs) Handles btnFamilyView.Click
        Dim fv As New FamilyView.FamilyView_Itf(mMemIds, mDocIds)


        Dim a1() As Integer = {}
        Dim a2 As New Generic.List(Of Integer)


        a1 = fv.GetDocids

        If Not a1 Is Nothing AndAlso a1.Count > 0 Then
            a2 = a1.ToList
            a2.Reverse()
            mDocIds = a2.ToArray

        End If

    End Sub


#End Region
End Class
