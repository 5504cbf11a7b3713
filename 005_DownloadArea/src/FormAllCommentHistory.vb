' Shows and edits the comment history of one patent document in a single reusable window. The
' window has three parts: a grid of document comments with evaluation statuses, a family-level
' abstract text, and per-document additional fields. Opening stores the user and document, clears
' the grid (offering to save pending edits), shows a placeholder row and starts a
' CommentHistoryDataDownload. The download's ready events fill the abstract, the status combo, the
' grid and the fields, with Invoke moving grid and combo work onto the UI thread. Edits switch the
' form into a mode where Save/Cancel replace New and the grid is locked. The flags _docCmtChanged
' and _famCmtChanged tell SaveComments which parts to send to the server; after each server change
' the comment list is reloaded and events report the affected and highest status.
Imports System.ComponentModel
Imports InavBasics.Threading
Imports RentaRia
Imports LngSelect
Imports VelneZa
Imports VelneZa.Evaluation
Imports VelneZa.User

Public Class FormAllCommentHistory
    Inherits InavBaseForm


    ''' <summary>
    ''' Raised by SaveComments after the family abstract is uploaded, with the family and member ids
    ''' taken from corpAbst.
    ''' </summary>
    Public Event FamCommentChanged(ByVal famId As Long, ByVal memId As Long, ByVal newCmt As String)
    ''' <summary>
    ''' Raised only when addFldTab.Save reports at least one changed field value.
    ''' </summary>
    Public Event AddFldChanged(ByVal famId As Long, ByVal memId As Long, ByVal docId As Long, ByVal chngAddFldData As AdditionalFieldDataList)
    ''' <summary>
    ''' s is the status of the affected comment; for a deletion it is the status the comment had
    ''' before removal. sHighest is recomputed from the reloaded CommentList. isDelete is True only
    ''' from the removal column of the grid.
    ''' </summary>
    Public Event DocCmtStatChanged(ByVal famId As Long, ByVal memId As Long, ByVal docId As Long, ByVal cmtId As Long, ByVal s As Status.Model, ByVal sHighest As Status.Model, ByVal isDelete As Boolean)

    ''' <summary>
    ''' Stays Nothing until a non-navigation key is pressed in the abstract box; SaveComments
    ''' uploads the abstract only when this exists and _famCmtChanged is set.
    ''' </summary>
    Private corpAbst As CorporateAbstract = Nothing
    ''' <summary>
    ''' Last abstract text loaded into the box, which Cancel restores when corpAbst carries no text.
    ''' </summary>
    Private setCorpAbst As String

    ''' <summary>
    ''' Status definitions keyed by status id, assigned only when DocCmtReady arrives; grid, combo
    ''' and permission checks index into it, so they fail with a missing key before then.
    ''' </summary>
    Private m_CmtStatusList As Dictionary(Of Integer, Status.Model)
    ''' <summary>
    ''' Comments keyed by comment id; it is replaced wholesale by a fresh server list after every
    ''' add, modify or remove.
    ''' </summary>
    Private CommentList As New DocCommentList
    Private meDocId As Long = 0
    Private meMemId As Long = 0
    Private meFamId As Long = 0
    Private meCC As String = ""
    Private meDocNo As String = ""
    Private meKD As String = ""
    ''' <summary>
    ''' WithEvents lets the Handles clauses bind; assigning a new download in StartDownload moves
    ''' the FamCmtReady, DocCmtReady and AddFldReady handlers to it.
    ''' </summary>
    Private WithEvents meDataDownload As CommentHistoryDataDownload = Nothing
    ''' <summary>
    ''' One handler object is shared by every download this form starts.
    ''' </summary>
    Private meCallHandler As New MultipleCallHandler
    ''' <summary>
    ''' Set once the additional-field layout has been built, so the layout is built only once per
    ''' form instance.
    ''' </summary>
    Private meAddFldInitDone As Boolean = False
    Private _docCmtChanged As Boolean = False
    Private _famCmtChanged As Boolean = False
    ''' <summary>
    ''' True while code sets rTxtBxCmt.Text, so rTxtBxCmt_TextChanged does not treat that change as
    ''' a user edit.
    ''' </summary>
    Private _docCmtIsFromLst As Boolean = False

    ''' <summary>
    ''' Placeholder user with id -1, used until Init or SetData supplies a real one.
    ''' </summary>
    Private _User As User.Model = New User.Model(-1, "<UNDEFINED>")

    ''' <summary>
    ''' Private so the Instance property is the only way to get the form.
    ''' </summary>
    Private Sub New()
        InitializeComponent()
        Translate()
    End Sub


    Private Shared _instance As FormAllCommentHistory
    ''' <summary>
    ''' Lazily creates the one form; because FormClosing hides instead of closing, the same instance
    ''' and its state are reused on every later open.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As FormAllCommentHistory
        Get
            If _instance Is Nothing Then
                _instance = New FormAllCommentHistory()
            End If
            Return (_instance)
        End Get
    End Property

    ''' <summary>
    ''' Init runs first because it forces the window handle that the Invoke calls in ClearList and
    ''' SetData depend on. When the window is already visible, it is only reloaded and not shown
    ''' again.
    ''' </summary>
    Public Sub OpenCmtHistory(ByVal parForm As IWin32Window, ByVal cc As String, ByVal docNo As String, ByVal kd As String, ByVal famCmt As String, ByVal docId As Long, ByVal memId As Long, ByVal famId As Long, ByVal inUser As User.Model)
        Init(inUser)
        ClearList()
        SetData(cc, docNo, kd, famCmt, docId, memId, famId, inUser)
        If Not Visible Then
            If parForm Is Nothing Then
                Show()
            Else
                Show(parForm)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ignored while the window is hidden. doReload runs a full reload with a new download and
    ''' keeps the current user (Nothing is passed). Otherwise only the stored identity and the
    ''' header text boxes change, and nothing is fetched.
    ''' </summary>
    Public Sub SetDocument(ByVal docId As Long, ByVal memId As Long, ByVal famId As Long, ByVal cc As String, ByVal docNo As String, ByVal kd As String, ByVal cmt As String, ByVal doReload As Boolean)
        If Visible Then
            If doReload Then
                ClearList()
                SetData(cc, docNo, kd, cmt, docId, memId, famId, Nothing)
            Else
                SetDocument(docId, memId, famId, cc, docNo, kd)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Texts are looked up by numeric id in LocalisationDb; the save button's tooltip is cleared.
    ''' </summary>
    Public Sub Translate()
        clmnPatNo.HeaderText = LocalisationDb.GetLng(2424) 'Patentnummer
        clmnDate.HeaderText = LocalisationDb.GetLng(1049) 'Datum
        clmnCmtName.HeaderText = LocalisationDb.GetLng(2425) 'Autor
        clmnCmt.HeaderText = LocalisationDb.GetLng(66) 'Kommentar
        clmnStat.HeaderText = LocalisationDb.GetLng(2048)
        cmdNewCmt.Text = LocalisationDb.GetLng(2533)
        btnCmtHstr.Text = LocalisationDb.GetLng(2255) 'Historie
        cmdSveCmt.Text = LocalisationDb.GetLng(211) 'Speichern
        cmdCancel.Text = LocalisationDb.GetLng(24) 'Abbrechen
        lblAddFld.Text = LocalisationDb.GetLng(1582) & " (" & LngSelect.My.Resources.strings.documentSpecific & ")" 'Zusaetzliche Felder
        lblFamCmt.Text = LocalisationDb.GetLng(2429) 'Firmenabstract
        lblPatCmt.Text = LocalisationDb.GetLng(147) & " " & LocalisationDb.GetLng(2255) & " (" & LngSelect.My.Resources.strings.patentFamily & ")"
        Me.Text = LocalisationDb.GetLng(66) & " " & LocalisationDb.GetLng(2255)
        cmdSveCmt.TooltipText = ""
    End Sub

    ''' <summary>
    ''' CreateHandle gives the form a handle before it is ever shown, so Invoke and IsHandleCreated
    ''' checks work during the first load; any exception from it is swallowed.
    ''' </summary>
    Public Sub Init(ByVal inUser As User.Model)
        _User = inUser

        Try
            Me.CreateHandle()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: controls are reset to read-only first, the document is stored, the field
    ''' layout is built (only once), old field values are cleared and the passed abstract is shown.
    ''' Then the placeholder row appears before the download whose events replace these values. A
    ''' Nothing user keeps the previous one.
    ''' </summary>
    Public Sub SetData(ByVal inCC As String, ByVal inDocNo As String, ByVal inKD As String, ByVal inFamCmt As String, ByVal inDocId As Long, ByVal inMemId As Long, ByVal inFamId As Long, ByVal inUser As User.Model)
        If Not inUser Is Nothing Then
            _User = inUser
        End If

        SetCtrlEnabledOnCancelClick()
        SetDocument(inDocId, inMemId, inFamId, inCC, inDocNo, inKD)
        InitAddFld()

        addFldTab.Clear()
        SetFamComment(inFamCmt)
        ShowInitializeRow()
        StartDownload()
    End Sub

    ''' <summary>
    ''' The running download is cancelled and dropped first, so results for a previously opened
    ''' document do not arrive into the new view.
    ''' </summary>
    Private Sub StartDownload()
        If Not meDataDownload Is Nothing Then
            meDataDownload.Cancel()
            meDataDownload = Nothing
        End If
        meDataDownload = New CommentHistoryDataDownload(_User.Id, meCallHandler)
        meDataDownload.StartDownload(_User.Id, meDocId, meMemId, meFamId)
    End Sub


    ''' <summary>
    ''' Besides storing the identity, this fills the name and date boxes with the current user and
    ''' time, as defaults for a new comment.
    ''' </summary>
    Private Sub SetDocument(ByVal inDocId As Long, ByVal inMemId As Long, ByVal inFamId As Long, ByVal inCC As String, ByVal inDocNo As String, ByVal inKD As String)
        meDocId = inDocId
        meMemId = inMemId
        meFamId = inFamId
        meCC = inCC
        meDocNo = inDocNo
        meKD = inKD
        SetCtrlText(rTxtBxPatNo, inCC & " " & inDocNo & " " & inKD)
        SetCtrlText(rTxtBxName, _User.Name)
        SetCtrlText(rTxtBxDte, Date.Now.ToString)
    End Sub

    ''' <summary>
    ''' Uses BeginInvoke when called off the control's thread, so the text may be set only after
    ''' this method returns.
    ''' </summary>
    Public Sub SetCtrlText(ByVal txtBox As TextboxExt, ByVal inTxt As String)

        If txtBox.InvokeRequired Then
            txtBox.BeginInvoke(New MethodInvoker(Sub() INVOKE_SetCtrlText(txtBox, inTxt)))
        Else
            INVOKE_SetCtrlText(txtBox, inTxt)
        End If
    End Sub

    Public Sub INVOKE_SetCtrlText(ByVal txtBox As TextboxExt, ByVal inTxt As String)
        txtBox.Text = inTxt
    End Sub

    Private Sub FormAllCommentHistory_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        OnResized()
    End Sub

    ''' <summary>
    ''' The splitter goes just below the additional-field panel. The grid takes what remains of
    ''' Panel2 after the label, Panel2, the bottom panel and four top margins. Example: 400 - 20 -
    ''' 60 - 40 - 4*3 = 268.
    ''' </summary>
    Private Sub OnResized()
        SplitContainer2.SplitterDistance = addFldTab.Height + DefaultMargin.Top
        dataGridVwPatCmt.Height = SplitContainer2.Panel2.Height - lblPatCmt.Height - Panel2.Height - BottomPanel.Height - 4 * DefaultMargin.Top
    End Sub


    ''' <summary>
    ''' The grid layout is finished here on first show rather than in the constructor.
    ''' </summary>
    Private Sub frmCmt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Application.EnableVisualStyles()
        Try
            If cmdNewCmt.Enabled Then
                cmdSveCmt.Enabled = False
                cmdCancel.Enabled = False
            End If

            dataGridVwPatCmt.GridColor = Color.FromArgb(255, 160, 160, 160)
            ' Any of the first six headers that is still numeric is treated as a localisation id,
            ' so a header "66" becomes GetLng(66).
            For i As Integer = 0 To 5
                If Microsoft.VisualBasic.IsNumeric(dataGridVwPatCmt.Columns(i).HeaderText) Then
                    dataGridVwPatCmt.Columns(i).HeaderText = LocalisationDb.GetLng(Long.Parse(dataGridVwPatCmt.Columns(i).HeaderText))
                End If
            Next

            dataGridVwPatCmt.Columns("clmnCmt").MinimumWidth = 120
            dataGridVwPatCmt.Columns("clmnCmt").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dataGridVwPatCmt.Columns("clmnCmt").DefaultCellStyle.WrapMode = DataGridViewTriState.True
            dataGridVwPatCmt.Columns("clmnRem").CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dataGridVwPatCmt.Columns("clmnClr").CellTemplate.Style.Alignment = DataGridViewContentAlignment.TopLeft

            ' The removal column is shown only for network id 0 or super admins; Or evaluates both
            ' operands.
            dataGridVwPatCmt.Columns("clmnRem").Visible = _User.Network.Id = 0 Or _User.SuperAdmin

            OnResized()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Closing is always cancelled; the form is hidden so the singleton survives. While Save or
    ''' Cancel is enabled, even hiding is refused.
    ''' </summary>
    Private Sub frmCmt_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            e.Cancel = True
            If cmdCancel.Enabled Or cmdSveCmt.Enabled Then
                MsgBox("You need to finish your comment first!", MsgBoxStyle.Information)
            Else
                Me.Hide()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Runs both as the FamCmtReady handler and directly from SetData and Cancel; setCorpAbst keeps
    ''' the shown text for a later Cancel.
    ''' </summary>
    Public Sub SetFamComment(ByVal inCmt As String) Handles meDataDownload.FamCmtReady
        rTxtBxAbst.SetText(inCmt, True)
        setCorpAbst = inCmt
    End Sub


    ''' <summary>
    ''' New is always the opposite of Save/Cancel, so the edit and idle states exclude each other.
    ''' </summary>
    Private Sub EnableSaveCancelComment(ByVal bEnable As Boolean)
        cmdSveCmt.Enabled = bEnable
        cmdCancel.Enabled = bEnable
        cmdNewCmt.Enabled = Not bEnable
    End Sub

    Private Sub EnableTextBoxComment(ByVal bEnable As Boolean)
        If bEnable Then
            rTxtBxCmt.ReadOnly = False
            rTxtBxCmt.BackColor = Color.White
        Else
            rTxtBxCmt.ReadOnly = True
            rTxtBxCmt.BackColor = SystemColors.ButtonFace
        End If
        ' The clear is guarded so it is not mistaken for a user edit in rTxtBxCmt_TextChanged.
        _docCmtIsFromLst = True
        rTxtBxCmt.Text = ""
        _docCmtIsFromLst = False
    End Sub

    Private Sub EnableComboEvaluationStatus(ByVal bEnable As Boolean)
        If bEnable Then
            cmboBoxStat.BackColor = Color.White
            cmboBoxStat.Enabled = True
        Else
            cmboBoxStat.BackColor = SystemColors.ButtonFace
            cmboBoxStat.Enabled = False
        End If
        ' Every call drops the selection; the SelectedIndexChanged handler exits when nothing is
        ' selected.
        cmboBoxStat.SelectedIndex = -1
    End Sub

    Private Sub EnableDataGrid(ByVal bEnable As Boolean)
        dataGridVwPatCmt.Enabled = bEnable
    End Sub

    ''' <summary>
    ''' Clearing the grid selection makes SaveComments see no selected row, so it adds a new comment
    ''' instead of modifying one.
    ''' </summary>
    Private Sub cmdNewCmt_Click(sender As Object, e As EventArgs) Handles cmdNewCmt.Click
        Try
            If dataGridVwPatCmt.SelectedRows.Count > 0 Then
                dataGridVwPatCmt.ClearSelection()
            End If

            EnableSaveCancelComment(True)
            EnableTextBoxComment(True)
            EnableComboEvaluationStatus(True)
            EnableDataGrid(False)
            rTxtBxPatNo.Text = meCC & " " & meDocNo & " " & meKD

            _docCmtChanged = True

            ' A single status is preselected and focus goes to the text; with several statuses the
            ' list opens so the user must choose one.
            If cmboBoxStat.Items.Count > 0 Then
                If cmboBoxStat.Items.Count = 1 Then
                    cmboBoxStat.SelectedIndex = 0
                    rTxtBxCmt.Focus()
                Else
                    cmboBoxStat.DroppedDown = True
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Additional fields are reverted by reloading from the server, and only when something
    ''' changed.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Try
            If addFldTab.SomethingChanged Then
                addFldTab.Reset2Unchanged()
                ResetAddFldValues()
            End If

            ' An empty CorporateAbstract is created when none exists; its text is shown if set,
            ' otherwise the last loaded abstract.
            If corpAbst Is Nothing Then corpAbst = New CorporateAbstract
            If Not corpAbst.Text Is Nothing Then
                SetFamComment(corpAbst.Text)
            Else
                SetFamComment(setCorpAbst)
            End If

            _docCmtChanged = False
            SetCtrlEnabledOnCancelClick()

            ' Stays a default Status.Model when no status key is selected.
            Dim oldStat As New Status.Model

            If cmboBoxStat.SelectedKey > -1 Then
                oldStat = m_CmtStatusList(CInt(cmboBoxStat.SelectedKey))
            End If

            If dataGridVwPatCmt.SelectedRows.Count > 0 Then
                Dim rowIndex As Integer = dataGridVwPatCmt.SelectedRows(0).Index
                dataGridVwPatCmt.ClearSelection()
                ' The previously selected row is selected again only when its status allows
                ' editing (Pms above 2).
                If oldStat.Pms > 2 Then
                    dataGridVwPatCmt.Rows(rowIndex).Selected = True
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    ''' <summary>
    ''' Idle state: Save/Cancel off, comment read-only, status combo off and cleared, grid usable.
    ''' </summary>
    Private Sub SetCtrlEnabledOnCancelClick()
        EnableSaveCancelComment(False)
        rTxtBxAbst.Enabled = True
        EnableComboEvaluationStatus(False)
        EnableTextBoxComment(False)
        EnableDataGrid(True)
    End Sub

    Private Sub cmdSveCmt_Click(sender As Object, e As EventArgs) Handles cmdSveCmt.Click
        SaveComments()
    End Sub

    ''' <summary>
    ''' errStep marks which of the three saves (fields, family abstract, document comment) was
    ''' running.
    ''' </summary>
    Private Sub SaveComments()
        Dim errStep As Integer = 0
        Try
            errStep = 1
            'Save Additional Field
            Dim newFldData As AdditionalFieldDataList = Nothing
            ' Save fills newFldData with the changed values. When it returns False, the field
            ' values are reloaded from the server.
            Dim isInit As Boolean = addFldTab.Save(meDocId, meMemId, _User.Id, newFldData)
            If newFldData.Count > 0 Then
                RaiseEvent AddFldChanged(meFamId, meMemId, meDocId, newFldData)
            End If
            If Not isInit Then
                ResetAddFldValues()
            End If

            errStep = 2
            'Save Family Comment
            If Not corpAbst Is Nothing And _famCmtChanged Then
                corpAbst.Text = rTxtBxAbst.Text
                SendFamCmtToSvr()
                RaiseEvent FamCommentChanged(corpAbst.FamId, corpAbst.MemId, corpAbst.Text)
                _famCmtChanged = False
            End If

            errStep = 3
            'Save Document Comment
            If _docCmtChanged Then
                ' Either exit below returns before the control reset at the end, so the form stays
                ' in edit mode and the user can still pick a status.
                If rTxtBxCmt.Text = "" And cmboBoxStat.SelectedItem Is Nothing Then
                    Exit Sub
                End If
                If cmboBoxStat.SelectedKey = -1 Then
                    Exit Sub
                End If
                ' Only statuses with Pms above 1 are saved, the same ones offered in the combo. No
                ' selected row means a new comment; a selected row means modify.
                If m_CmtStatusList(CInt(cmboBoxStat.SelectedKey)).Pms > 1 Then
                    Dim isAddNew As Boolean = dataGridVwPatCmt.SelectedRows.Count = 0

                    SetRow(Nothing, isAddNew)
                    _docCmtChanged = False
                    ' After saving, the selection is dropped and the header shows the current
                    ' document again instead of the edited row.
                    If dataGridVwPatCmt.SelectedRows.Count > 0 Then
                        dataGridVwPatCmt.ClearSelection()
                        SetCtrlText(rTxtBxPatNo, meCC & " " & meDocNo & " " & meKD)
                    End If

                End If
            End If

            EnableSaveCancelComment(False)
            EnableTextBoxComment(False)
            EnableComboEvaluationStatus(False)
            EnableDataGrid(True)
            rTxtBxAbst.Enabled = True

        Catch ex As Exception
            Dim errTxt As String = String.Format("Error in function SaveComments ({0})", errStep)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a one-entry list holding the abstract for this member and family.
    ''' </summary>
    Private Sub SendFamCmtToSvr()
        Dim CmtList As New ServerFamCmtList
        CmtList.SetFamMemId(corpAbst.MemId, corpAbst.FamId)
        CmtList.Add(corpAbst.MemId, corpAbst.Text)
        CmtList.Upload()
    End Sub


    ''' <summary>
    ''' -1 makes GetMaxCommentStatus consider every comment in CommentList.
    ''' </summary>
    Private Function GetMaxCommentStatusOfFamily() As Status.Model
        Return GetMaxCommentStatus(-1)
    End Function

    ''' <summary>
    ''' Restricts the maximum to comments whose DocId equals docID.
    ''' </summary>
    Private Function GetMaxCommentStatusOfFamilyOfDocument(ByVal docID As Long) As Status.Model
        Return GetMaxCommentStatus(docID)
    End Function

    ''' <summary>
    ''' Picks the status with the largest Value; on ties the first one found is kept. Example:
    ''' values 2, 5, 3 give the status with 5. Returns Nothing for an empty list or no matching
    ''' comment.
    ''' </summary>
    Private Function GetMaxCommentStatus(ByVal docID As Long) As Status.Model
        Dim maxStat As Status.Model = Nothing
        Dim maxStatValue As Integer = -1
        For Each cmt As DocumentComment In CommentList.Values
            If docID <= -1 OrElse cmt.DocId = docID Then
                Dim cmtStatVal As Integer = m_CmtStatusList.Item(cmt.StatId).Value
                If cmtStatVal > maxStatValue Then
                    maxStatValue = cmtStatVal
                    maxStat = m_CmtStatusList.Item(cmt.StatId)
                End If
            End If
        Next
        Return maxStat
    End Function

    ''' <summary>
    ''' Returns the grid index of the added or modified row, or -1. When adding with inCmt Nothing,
    ''' the comment is created on the server from the text box and combo. A CmtId above 0 marks
    ''' success. The list is then reloaded and the event raised. CC, DocNo and KD are copied from
    ''' the current document for display. A passed inCmt (initial load) is only added as a row.
    ''' </summary>
    Private Function SetRow(ByVal inCmt As DocumentComment, ByVal addNew As Boolean) As Integer
        Dim newIndex As Integer = -1
        If addNew Then 'Add New Comment

            Dim c As DocumentComment = Nothing

            If inCmt Is Nothing Then
                Dim cmtStatid As Integer = CInt(cmboBoxStat.SelectedKey)
                c = ServerDocComment.AddComment(meDocId, meMemId, cmtStatid, rTxtBxCmt.Text)
                If c.CmtId > 0 Then
                    CommentList = ServerDocComment.GetCommentList(meDocId, meMemId)
                    Dim maxStat As Status.Model = GetMaxCommentStatusOfFamily()
                    RaiseEvent DocCmtStatChanged(meFamId, meMemId, meDocId, c.CmtId, m_CmtStatusList.Item(cmtStatid), maxStat, False)
                    c.CC = meCC
                    c.DocNo = meDocNo
                    c.KD = meKD
                End If
            Else
                c = inCmt
            End If

            If c.CmtId > 0 Then
                newIndex = AddNewRow(c)
            End If
        Else 'Modify Comment
            ' Modify path: the stored object is updated before the server call. On success the
            ' list is reloaded, the event is raised and the row's cells are updated in place,
            ' without a re-sort.
            If dataGridVwPatCmt.SelectedRows.Count > 0 Then
                Dim cmtStatid As Integer = CInt(cmboBoxStat.SelectedKey)
                Dim rowIndex As Integer = dataGridVwPatCmt.SelectedRows(0).Index
                Dim selCmtId As Long = CLng(dataGridVwPatCmt.Rows(rowIndex).Cells("clmnCmtId").Value)
                Dim cmt As DocumentComment = CommentList.Item(selCmtId)
                ' Checked against the comment's current status, not the newly chosen one.
                If m_CmtStatusList.Item(cmt.StatId).Pms > 2 Then
                    cmt.Comment = rTxtBxCmt.Text
                    cmt.StatId = cmtStatid
                    If ServerDocComment.ModifyComment(cmt.CmtId, cmt.StatId, cmt.Comment) Then
                        'change array List
                        CommentList = ServerDocComment.GetCommentList(meDocId, meMemId)

                        Dim maxStat As Status.Model = GetMaxCommentStatusOfFamilyOfDocument(meDocId)
                        RaiseEvent DocCmtStatChanged(meFamId, meMemId, meDocId, cmt.CmtId, m_CmtStatusList.Item(cmt.StatId), maxStat, False)
                        dataGridVwPatCmt.Rows(rowIndex).Cells("clmnCmt").Value = rTxtBxCmt.Text
                        DirectCast(dataGridVwPatCmt.Rows(rowIndex).Cells("clmnClr"), DataGridViewImageCell).Value = m_CmtStatusList.Item(cmt.StatId).Icon
                        DirectCast(dataGridVwPatCmt.Rows(rowIndex).Cells("clmnClr"), DataGridViewImageCell).ToolTipText = m_CmtStatusList.Item(cmt.StatId).Value.ToString
                        dataGridVwPatCmt.Rows(rowIndex).Cells("clmnStat").Value = m_CmtStatusList.Item(cmt.StatId).Text
                        newIndex = rowIndex
                    End If
                End If
            End If
        End If

        Return newIndex
    End Function

    ''' <summary>
    ''' Row selection is handled first. A click in the removal column deletes after confirmation,
    ''' and only when the comment's current status has Pms above 2.
    ''' </summary>
    Private Sub dataGridVwPatCmt_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dataGridVwPatCmt.CellMouseClick
        Try
            If e.RowIndex > -1 Then
                HandleRowSelection()

                If e.ColumnIndex = dataGridVwPatCmt.Columns("clmnRem").Index Then
                    Dim selCmtId As Long = CLng(dataGridVwPatCmt.Rows(e.RowIndex).Cells("clmnCmtId").Value)
                    Dim prevStat As Status.Model = m_CmtStatusList.Item(CommentList.Item(selCmtId).StatId)
                    If prevStat.Pms > 2 Then
                        If AskUserForDelete() = True Then
                            If ServerDocComment.RemoveComment(selCmtId) = True Then
                                CommentList = ServerDocComment.GetCommentList(meDocId, meMemId)

                                Dim maxStat As Status.Model = GetMaxCommentStatusOfFamily()
                                RaiseEvent DocCmtStatChanged(meFamId, meMemId, meDocId, selCmtId, prevStat, maxStat, True)

                                ' The row is looked up by the comment id used as its key in
                                ' AddNewRow.
                                Dim obsRow As DataGridViewRow = dataGridVwPatCmt.ItemByKey(selCmtId)

                                dataGridVwPatCmt.Rows.Remove(obsRow)

                                EnableSaveCancelComment(False)
                                EnableTextBoxComment(False)
                                EnableComboEvaluationStatus(False)
                                EnableDataGrid(True)
                                rTxtBxAbst.Enabled = True
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the user answers Yes.
    ''' </summary>
    Private Function AskUserForDelete() As Boolean
        AskUserForDelete = False

        If MsgBox(LngSelect.LocalisationDb.GetLng(2083) & " " & LngSelect.My.Resources.strings.DocumentComment & "?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            AskUserForDelete = True
        End If
    End Function

    Private Sub rTxtBxCmt_TextChanged(sender As Object, e As EventArgs) Handles rTxtBxCmt.TextChanged
        Try
            ' With no row selected (new-comment mode) the flags are already set by
            ' cmdNewCmt_Click; programmatic changes are also skipped.
            If dataGridVwPatCmt.SelectedRows.Count < 1 Then Exit Sub
            If _docCmtIsFromLst Then Exit Sub
            Dim rowIndex As Integer = dataGridVwPatCmt.SelectedRows(0).Index
            Dim selCmtId As Long = CLng(dataGridVwPatCmt.Rows(rowIndex).Cells("clmnCmtId").Value)
            ' Typing into an existing comment enters edit mode only if the comment is still in the
            ' list and its status allows editing.
            If CommentList.ContainsKey(selCmtId) AndAlso m_CmtStatusList(CommentList(selCmtId).StatId).Pms > 2 Then
                EnableSaveCancelComment(True)
                EnableDataGrid(False)
                _docCmtChanged = True
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    ''' <summary>
    ''' A field change enables Save/Cancel but leaves New and the grid as they are.
    ''' </summary>
    Private Sub addFldTab_SomethingChaged() Handles addFldTab.SomethingChaged
        cmdSveCmt.Enabled = True
        cmdCancel.Enabled = True
    End Sub

    Private Sub rTxtBxAbst_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles rTxtBxAbst.KeyDown
        ' Alt combinations and pure navigation keys do not count as edits.
        If Not (e.Alt Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Or e.KeyCode = Keys.Left _
           Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.PageUp Or e.KeyCode = Keys.PageDown _
           Or e.KeyCode = Keys.End Or e.KeyCode = Keys.Home) Then
            ' Needs a real member id. A fresh CorporateAbstract is created whenever no abstract
            ' edit is pending or Save is off; its text is taken from the box only when saving.
            If (meMemId > 0 And (Not _famCmtChanged Or Not cmdSveCmt.Enabled)) Then
                corpAbst = New CorporateAbstract
                corpAbst.CreateUserId = _User.Id
                corpAbst.MemId = meMemId
                corpAbst.FamId = meFamId
                cmdSveCmt.Enabled = True
                cmdCancel.Enabled = True
                _famCmtChanged = True
            End If
        End If
    End Sub


    Private Sub dataGridVwPatCmt_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dataGridVwPatCmt.ColumnHeaderMouseClick
        Try
            ' Clicking the date header always sorts newest-first by clmnTme (last modification),
            ' whatever the previous direction.
            If e.ColumnIndex = 1 Then

                dataGridVwPatCmt.Sort(dataGridVwPatCmt.Columns("clmnTme"), System.ComponentModel.ListSortDirection.Descending)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Synchronous Invoke, skipped when no handle exists yet.
    ''' </summary>
    Private Sub ShowInitializeRow()
        If Me.IsHandleCreated Then
            dataGridVwPatCmt.Invoke(New MethodInvoker(Sub() INVOKE_ShowInitializeRow()))
        End If
    End Sub

    ''' <summary>
    ''' Fills the grid with one placeholder row keyed -99 that carries text only in the first
    ''' column; Array.Resize leaves the other cells Nothing.
    ''' </summary>
    Private Sub INVOKE_ShowInitializeRow()
        dataGridVwPatCmt.Rows.Clear()
        Dim rowValues(-1) As Object
        Array.Resize(rowValues, dataGridVwPatCmt.Columns.Count)
        For Each v As Object In rowValues
            v = Nothing
        Next
        rowValues(0) = "Initialize ..."
        dataGridVwPatCmt.AddRow(-99, rowValues)
    End Sub

    ''' <summary>
    ''' Values follow column order: number, creation date, author name plus a new line and e-mail,
    ''' text, status value, status text, removal mark, last change, id. The row key is the comment
    ''' id, so a CmtId beyond Integer range makes CInt throw and the function return -1.
    ''' </summary>
    Private Function AddNewRow(ByVal cmt As DocumentComment) As Integer
        Dim dGrdVwRow As DataGridViewRow = Nothing
        Try
            Dim rowValues(-1) As Object
            Array.Resize(rowValues, dataGridVwPatCmt.Columns.Count)
            rowValues(0) = cmt.CC & " " & cmt.DocNo & " " & cmt.KD
            rowValues(1) = cmt.CrDate
            rowValues(2) = cmt.LModUsr.PreName & " " & cmt.LModUsr.SurName & Environment.NewLine & cmt.LModUsr.Email
            rowValues(3) = cmt.Comment
            rowValues(4) = m_CmtStatusList(cmt.StatId).Value
            rowValues(5) = m_CmtStatusList(cmt.StatId).Text
            rowValues(6) = "X"
            rowValues(7) = cmt.LMod
            rowValues(8) = cmt.CmtId
            Dim newIndex As Integer = dataGridVwPatCmt.AddRow(CInt(cmt.CmtId), rowValues)
            dGrdVwRow = dataGridVwPatCmt.Rows(newIndex)
            ' Two text lines plus two margins; text height 13 and margin 3 give 32, and the icon
            ' padding is then 32/4 = 8.
            dGrdVwRow.Height = 2 * TextRenderer.MeasureText("TEST", dataGridVwPatCmt.Font).Height + 2 * DefaultMargin.Top
            Dim iPad As Integer = CInt(dGrdVwRow.Height / 4)
            dGrdVwRow.Cells("clmnClr").Style.Padding = New Padding(iPad, iPad, 0, 0)
            DirectCast(dGrdVwRow.Cells("clmnClr"), DataGridViewImageCell).Value = m_CmtStatusList(cmt.StatId).Icon
            DirectCast(dGrdVwRow.Cells("clmnClr"), DataGridViewImageCell).ToolTipText = m_CmtStatusList(cmt.StatId).Value.ToString
            rTxtBxDte.Text = cmt.LMod.ToString
            ' The grid is re-sorted after each add, so the returned index is the row's position
            ' after sorting.
            dataGridVwPatCmt.Sort(dataGridVwPatCmt.Columns("clmnTme"), System.ComponentModel.ListSortDirection.Descending)
        Catch ex As Exception
            Return -1
        End Try
        Return dGrdVwRow.Index
    End Function

    ''' <summary>
    ''' Copies the selected row into the editor. Editing is allowed only for super admins and
    ''' statuses with Pms above 2.
    ''' </summary>
    Private Sub HandleRowSelection()
        Try
            If dataGridVwPatCmt.SelectedRows.Count < 1 Then
                EnableTextBoxComment(False)
                EnableComboEvaluationStatus(False)
            Else
                Dim dataGridVwRow As DataGridViewRow = dataGridVwPatCmt.SelectedRows(0)
                If dataGridVwRow.Cells("clmnPatNo").Value.ToString = "" Then Exit Sub
                Dim selCmtId As Long = CLng(dataGridVwRow.Cells("clmnCmtId").Value)
                ' The placeholder row has no id value, which converts to 0 and lands in the
                ' clearing branch.
                If selCmtId > 0 Then
                    Dim cmt As DocumentComment = CommentList.Item(selCmtId)
                    Dim cmtStat As Status.Model = m_CmtStatusList(cmt.StatId)
                    Dim IsModify As Boolean = cmtStat.Pms > 2 And _User.SuperAdmin
                    rTxtBxPatNo.Text = dataGridVwRow.Cells("clmnPatNo").Value.ToString
                    rTxtBxDte.Text = dataGridVwRow.Cells("clmnDate").Value.ToString
                    Dim usrInfoTxt As String = ""
                    If cmt.LModUsr.Email.Length > 0 Then usrInfoTxt = String.Format(" ({0})", cmt.LModUsr.Email)
                    rTxtBxName.Text = cmt.LModUsr.PreName & " " & cmt.LModUsr.SurName & usrInfoTxt
                    EnableTextBoxComment(IsModify)
                    EnableComboEvaluationStatus(IsModify)
                    _docCmtIsFromLst = True
                    rTxtBxCmt.Text = dataGridVwRow.Cells("clmnCmt").Value.ToString
                    _docCmtIsFromLst = False
                    ' Set after EnableComboEvaluationStatus, which always resets the selection to
                    ' -1.
                    cmboBoxStat.SelectedKey = cmtStat.Id
                    ' When editable, the caret is placed after the last character.
                    If IsModify Then
                        rTxtBxCmt.Select()
                        rTxtBxCmt.TextBox.Select(rTxtBxCmt.Text.Length, 0)
                    End If
                Else
                    rTxtBxPatNo.Text = ""
                    rTxtBxDte.Text = ""
                    rTxtBxName.Text = ""
                    rTxtBxCmt.Text = ""
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only acts when an existing row is selected. Choosing the status the comment already has
    ''' changes nothing; another status on an editable comment enters edit mode.
    ''' </summary>
    Private Sub cmboBoxStat_ItemSelected(sender As Object, e As EventArgs) Handles cmboBoxStat.SelectedIndexChanged
        Try
            If cmboBoxStat.SelectedItem Is Nothing Then Exit Sub
            If dataGridVwPatCmt.SelectedRows.Count = 0 Then Exit Sub

            If cmdSveCmt.Enabled Then
                rTxtBxCmt.Select()
                rTxtBxCmt.TextBox.Select(rTxtBxCmt.Text.Length, 0)
            End If
            Dim rowIndex As Integer = dataGridVwPatCmt.SelectedRows(0).Index
            Dim selCmtId As Long = CLng(dataGridVwPatCmt.Rows(rowIndex).Cells("clmnCmtId").Value)
            Dim selCmt As DocumentComment = CommentList.Item(selCmtId)
            Dim cmtStat As Status.Model = m_CmtStatusList(selCmt.StatId)
            If cmtStat.Pms > 2 Then
                'cmtStat es das bestehende
                'cmboBoxStat.SelectedKey ist das selektierte
                If cmtStat.Id = CInt(cmboBoxStat.SelectedKey) Then
                    Exit Sub
                End If
                EnableSaveCancelComment(True)
                EnableDataGrid(False)
                _docCmtChanged = True
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Shared Sub OpenLink(ByVal linkText As String)
        Dim linkUri As Uri = Nothing
        If Not Uri.TryCreate(linkText, UriKind.Absolute, linkUri) Then
            If Not Uri.TryCreate("http://" & linkText, UriKind.Absolute, linkUri) Then Exit Sub
        End If
        If linkUri.Scheme = Uri.UriSchemeHttp OrElse linkUri.Scheme = Uri.UriSchemeHttps OrElse linkUri.Scheme = Uri.UriSchemeMailto Then
            System.Diagnostics.Process.Start(linkUri.AbsoluteUri)
        End If
    End Sub

    Private Sub rTxtBxAbst_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles rTxtBxAbst.LinkClicked
        Try
            OpenLink(e.LinkText)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub rTxtBxCmt_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles rTxtBxCmt.LinkClicked
        Try
            OpenLink(e.LinkText)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Both lists are stored before the combo and grid are filled, since both look up statuses in
    ''' m_CmtStatusList.
    ''' </summary>
    Public Sub DocCommentReady(ByVal cmtStatList As Dictionary(Of Integer, Status.Model), ByVal cmtList As DocCommentList) Handles meDataDownload.DocCmtReady
        m_CmtStatusList = cmtStatList
        CommentList = cmtList
        InitEvaluationAttributes()
        InitFamEvaluations()
    End Sub

    ''' <summary>
    ''' Runs on the grid's thread; exceptions, such as from a missing handle, are swallowed.
    ''' </summary>
    Private Sub InitFamEvaluations()
        Try
            dataGridVwPatCmt.Invoke(New MethodInvoker(Sub() INVOKE_InitFamEvaluations()))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid by passing each existing comment to SetRow, so no server call is made. The
    ''' selection is then cleared and the header reset to the current document.
    ''' </summary>
    Private Sub INVOKE_InitFamEvaluations()

        dataGridVwPatCmt.Rows.Clear()

        For Each cmt As DocumentComment In CommentList.Values
            SetRow(cmt, True)
        Next
        dataGridVwPatCmt.ClearSelection()

        SetCtrlText(rTxtBxPatNo, meCC & " " & meDocNo & " " & meKD)

        OnResized()
    End Sub

    ''' <summary>
    ''' Exceptions from the cross-thread call are swallowed as in InitFamEvaluations.
    ''' </summary>
    Private Sub InitEvaluationAttributes()
        Try
            cmboBoxStat.Invoke(New MethodInvoker(Sub() INVOKE_InitEvaluationAttributes()))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only statuses with Pms above 1 are offered, matching the threshold in SaveComments.
    ''' </summary>
    Private Sub INVOKE_InitEvaluationAttributes()
        cmboBoxStat.Items.Clear()

        For Each s As Status.Model In m_CmtStatusList.Values
            If s.Pms > 1 Then
                Dim sTxt As String = s.Text
                Dim cbItem As New ComboBoxItem(sTxt, s.Id, s.IconImage)
                cmboBoxStat.Items.Add(cbItem)
            End If
        Next

        cmboBoxStat.AdaptWidthToText()
    End Sub

    ''' <summary>
    ''' Pending edits are handled first: Save/Cancel are disabled, then the user may save through
    ''' the same handler as the button. The grid is cleared only when a handle exists.
    ''' </summary>
    Public Sub ClearList()
        Try
            If cmdSveCmt.Enabled Then
                cmdSveCmt.Enabled = False
                cmdCancel.Enabled = False

                If MsgBox(LocalisationDb.GetLng(709), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
                    cmdSveCmt_Click(Nothing, Nothing)
                End If
            End If
            If Me.IsHandleCreated Then
                dataGridVwPatCmt.Invoke(New MethodInvoker(Sub() INVOKE_ClearList()))
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub INVOKE_ClearList()
        dataGridVwPatCmt.Rows.Clear()
    End Sub


    ''' <summary>
    ''' -1 keeps the icon at its own size.
    ''' </summary>
    Public Shared Function GetStatImage(ByVal s As DocCmtStatus) As Image
        Return GetStatImage(s, -1)
    End Function

    ''' <summary>
    ''' A positive size gives a square thumbnail, otherwise a copy of the icon. Without a usable
    ''' icon, a 16x16 bitmap filled with the status colour is returned. The caller owns the returned
    ''' image.
    ''' </summary>
    Public Shared Function GetStatImage(ByVal s As DocCmtStatus, ByVal imgSize As Integer) As Image
        If s.IconOK Then
            If imgSize > 0 Then
                Return s.Icon.GetThumbnailImage(imgSize, imgSize, Nothing, Nothing)
            Else
                Return s.Icon.Clone
            End If
        Else
            Dim bmp As New Bitmap(16, 16)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.Clear(s.Color)
            g.Dispose()
            Return bmp
        End If
    End Function

    ''' <summary>
    ''' The family abstract history opens in a new, separate form each time.
    ''' </summary>
    Private Sub btnCmtHstr_Click(sender As Object, e As EventArgs) Handles btnCmtHstr.Click
        Try
            Dim formCorpAbstrCmtHistory As New FormCorpAbstrCmtHistory
            formCorpAbstrCmtHistory.Show(meMemId, meFamId, _User, Me)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' SyncLock with the flag ensures the field list is fetched and laid out only once per form,
    ''' even if called from several threads.
    ''' </summary>
    Public Sub InitAddFld()
        Dim fldLst As AdditionalFieldList = Nothing       'Zusaetzliche Felder
        SyncLock Me
            If Not meAddFldInitDone Then
                meAddFldInitDone = True
                fldLst = InAdditionalField.GetFieldList
                InitAddFldColumns(fldLst)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' The splitter is placed at the panel's height; OnResized later adds the top margin.
    ''' </summary>
    Private Sub InitAddFldColumns(ByVal fldLst As AdditionalFieldList)
        addFldTab.InitAsTLP(fldLst, 5)
        SplitContainer2.SplitterDistance = addFldTab.Height
    End Sub

    ''' <summary>
    ''' Discards edits by reading the current document's stored field values from the server again.
    ''' </summary>
    Private Sub ResetAddFldValues()
        Try
            Dim newFldData As AdditionalFieldDataList = Nothing
            Dim fldLst As New AdditionalFieldList
            newFldData = InAdditionalField.GetFieldData(New Long() {meDocId}, False, fldLst)
            SetAdditionalFields(newFldData)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Also the AddFldReady handler. Values are cleared first and then set by field id text, so
    ''' fields missing from fldVals stay empty.
    ''' </summary>
    Private Sub SetAdditionalFields(ByVal fldVals As AdditionalFieldDataList) Handles meDataDownload.AddFldReady
        addFldTab.Clear()
        For Each fld As AdditionalFieldData In fldVals
            addFldTab.SetText(fld.FldId.ToString, fld.Value)
        Next
    End Sub

    ''' <summary>
    ''' Only an ArgumentException during formatting or preferred-size calculation prompts the user.
    ''' Answering Yes suppresses the exception and cancels the operation; other errors keep the
    ''' grid's default handling.
    ''' </summary>
    Private Sub dataGridVwPatCmt_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dataGridVwPatCmt.DataError
        If e.Exception IsNot Nothing Then
            Dim dataGridViewColumn1 As DataGridViewColumn = dataGridVwPatCmt.Columns(e.ColumnIndex)
            Dim type As System.Type = dataGridViewColumn1.ValueType
            Dim msg As String = ""
            Dim name As String = dataGridViewColumn1.Name
            If e.Context = DataGridViewDataErrorContexts.Formatting Then
                If TypeOf e.Exception Is ArgumentException Then
                    msg = String.Format("DataGrid Formatting Error at row index: {0}, column index: {1}, column name: {2}, column type: {3}", e.RowIndex, e.ColumnIndex, name, type.ToString)
                End If
            ElseIf e.Context = DataGridViewDataErrorContexts.PreferredSize Then
                If TypeOf e.Exception Is ArgumentException Then
                    msg = String.Format("DataGrid PreferredSize Error at row index: {0}, column index: {1}, column name: {2}, column type: {3}", e.RowIndex, e.ColumnIndex, name, type.ToString)
                End If
            End If
            If Not String.IsNullOrEmpty(msg) Then
                If MsgBox("Do You want to continue? " & msg, MsgBoxStyle.Critical Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    e.ThrowException = False
                    e.Cancel = True
                End If
            End If
        End If
    End Sub
End Class
