' Shows the saved result sets held by Instance.ResultSets in the grid orgResLst and lets the user
' open, create, replace, append to, clear, rename, remove and publish them, or, in a modal select
' context, just pick one. The form runs in one of two EContext modes, set by Open_FromDownloadArea
' or Open_FromSearchAreaForSelect, and each editing handler returns at once in the select context.
' The list is rebuilt by InitListAsync, whose worker thread only hands InitList back to the UI
' thread through Invoke. The current search's server tab id and result count from
' SetGlobSearchParameters are the source for New, Replace and Append, and Clear saves with that
' count. A chosen set is reported through ResultSelected, or through IsOk and the selection
' properties after the form hides, and a user's close only hides the form so the same instance is
' reused.
Imports System.Xml
Imports System.ComponentModel
Imports VelneZa
Imports VelneZa.ResultSet.ResulSet
Imports IxsaLix.Types
Imports Common.Diagnostics
Imports RentaRia

Public Class FormResultSetOverview
    Implements IDownloadAreaFormResultSet
    ''' <summary>
    ''' Raised by OpenOrSelect in the download-area context only; in the select context the form
    ''' hides instead.
    ''' </summary>
    Public Event ResultSelected(ByVal result As TypeResult)
    ''' <summary>
    ''' Raised only after Instance.Remove succeeded and the row left the grid.
    ''' </summary>
    Public Event ResultRemoved()
    ''' <summary>
    ''' Server tab id of the current search: the source for New, Replace and Append. MakeNewResult
    ''' redirects it to the new set's id when that set was made from it.
    ''' </summary>
    Private m_GlobSearch_ServerTabId As Integer
    ''' <summary>
    ''' Result count of the current search; New refuses a count of 0 with a message.
    ''' </summary>
    Private m_GlobSearch_ResultMaxCount As Long
    Private m_bOK As Boolean
    ''' <summary>
    ''' Set by OpenOrSelect; read through the SelectedResult properties after the form hides.
    ''' </summary>
    Public m_SelectedResult As TypeResult
    Private meTop As Integer
    Private meLeft As Integer

    ''' <summary>
    ''' The loader thread. A new InitListAsync or OnClose aborts it while it is alive.
    ''' </summary>
    Private _initThreadListAsync As Threading.Thread

    ''' <summary>
    ''' Download area allows managing the sets; SelectAndAppend is the modal picker, where only Open
    ''' and Cancel act.
    ''' </summary>
    Private Enum EContext
        eContext_DownloadArea = 1
        eContext_SelectAndAppend = 2
    End Enum

#Region "CTOR"
    ''' <summary>
    ''' Translate runs here and again on Load, so the texts are set before the form is first shown.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Application.EnableVisualStyles()
        InitializeComponent()

        'Neue Bildschirmaufloesungen Checken
        Translate()
    End Sub
#End Region

    ''' <summary>
    ''' Must be called before New, Replace or Append to make them use the current search; left
    ''' unset, the count is 0 and New only shows the "no entry" message.
    ''' </summary>
    Public Sub SetGlobSearchParameters(ByVal serverTabId As Integer, ByVal nResultMaxCount As Long)
        m_GlobSearch_ServerTabId = serverTabId
        m_GlobSearch_ResultMaxCount = nResultMaxCount
    End Sub

    Private Sub FormResultSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The form icon is built from the handle of the set_2 resource bitmap.
        Icon = Icon.FromHandle(My.Resources.set_2.GetHicon)
        Translate()
        OnLayoutPerformed()
    End Sub

    ''' <summary>
    ''' Sizes the button panel to its widest button text, capped at a quarter of the client width,
    ''' gives the grid the rest, and splits the grid's columns 50/15/20 with the last column
    ''' filling. Example with client width 800 and DefaultMargin.Left at 3: widest text 150 becomes
    ''' 156, under the cap of 200; the grid gets 800-156-3 = 641, and the columns 320, 96 and 128
    ''' (CInt rounds half to even).
    ''' </summary>
    Protected Sub OnLayoutPerformed()
        Dim minWidth As Integer
        Dim textWidth As Integer
        Dim rowHeight As Integer = orgResLst.ColumnHeadersHeight
        ' Every control in RightPanel must be a ButtonExt, or this loop's cast fails. Each button
        ' gets the header row height.
        For Each comp As ButtonExt In RightPanel.Controls
            comp.Height = rowHeight
            comp.MaximumSize = New Size(CInt(ClientSize.Width / 4), rowHeight)
            Using g As Graphics = comp.CreateGraphics()
                textWidth = TextRenderer.MeasureText(comp.DefaultText, comp.Font).Width
                If textWidth > minWidth Then
                    minWidth = textWidth
                End If
            End Using
        Next

        'Cool. ButtonSize
        minWidth += 2 * DefaultMargin.Left

        'Maximale Größe auf 1/4 begrenzen
        If minWidth > CInt(ClientSize.Width / 4) Then
            minWidth = CInt(ClientSize.Width / 4)
        End If
        RightPanel.Width = minWidth
        orgResLst.Width = ClientSize.Width - RightPanel.Width - DefaultMargin.Left

        'Spaltenbreite anpassen
        'Erste Spalte (hier Name) soll die restlichen Zeilen zusammen haben: -> 50%
        'Zweite Spalte (CrTime) = 15%
        'Drittel Spalte (Count) = 20%
        'Bei der letzten Spalte (Permissions) sizetofill setzen)

        'Remember:
        'Spalte 1 (Name) 1
        'Spalte 2 (CrTme)
        'Spalte 3 (Cnt)
        'Spalte 4 (Pmbs)
        orgResLst.Columns(0).Width = CInt(0.5 * orgResLst.Width)
        orgResLst.Columns(1).Width = CInt(0.15 * orgResLst.Width)
        orgResLst.Columns(2).Width = CInt(0.2 * orgResLst.Width)
        'Dies übernimmt die restlichen 15% da die Last column auf autosize fill gesetzt ist
        orgResLst.SetAutoSizeColumn(orgResLst.Columns("colPms").Index)
    End Sub

    Private Sub FormResultSet_ResizeEnd(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ResizeEnd
        OnLayoutPerformed()
    End Sub

    
#Region "GUI"
    ''' <summary>
    ''' Texts come from the LngSelect string resources, so calling it again after a language change
    ''' relabels the title, headers and buttons.
    ''' </summary>
    Public Sub Translate()
        'Form Titel
        Text = LngSelect.My.Resources.strings.ResultSet

        'Liste
        colName.HeaderText = LngSelect.My.Resources.strings.result
        colCrTme.HeaderText = LngSelect.My.Resources.strings.creationTime
        colCnt.HeaderText = LngSelect.My.Resources.strings.count
        colPms.HeaderText = LngSelect.My.Resources.strings.permissions

        btnOpen.Text = LngSelect.My.Resources.strings.open
        btnNew.Text = LngSelect.My.Resources.strings.[new]
        btnAppend.Text = LngSelect.My.Resources.strings.append
        btnReplace.Text = LngSelect.My.Resources.strings.replace
        btnRename.Text = LngSelect.My.Resources.strings.rename
        btnClear.Text = LngSelect.My.Resources.strings.clear
        btnRemove.Text = LngSelect.My.Resources.strings.remove
        btnPublish.Text = LngSelect.My.Resources.strings.publish
        btnCancel.Text = LngSelect.My.Resources.strings.cancel
    End Sub

    ''' <summary>
    ''' btnOpen and btnCancel are never touched here, so they stay usable in both contexts.
    ''' </summary>
    Public Sub InitButtons(ByVal isEnabled As Boolean)
        btnAppend.Enabled = isEnabled
        btnPublish.Enabled = isEnabled
        btnReplace.Enabled = isEnabled
        btnRemove.Enabled = isEnabled
        btnRename.Enabled = isEnabled
        btnClear.Enabled = isEnabled

        btnNew.Enabled = isEnabled
    End Sub

#End Region

#Region "THREAD InitList Async"

    Public Sub InitListAsync(ByVal selId As Integer)
        ' Only one loader is kept live in the field: a previous one still running is aborted
        ' before the next starts.
        If _initThreadListAsync IsNot Nothing AndAlso _initThreadListAsync.IsAlive Then
            _initThreadListAsync.Abort()
        End If

        ' The grid handle must exist before the worker invokes onto it; reading Handle creates it
        ' on this thread, together with the form handle.
        If Not orgResLst.IsHandleCreated Then
            Dim h As IntPtr = orgResLst.Handle
        End If

        ' The lambda captures selId so the worker knows which row to select and scroll to.
        _initThreadListAsync = New Threading.Thread(Sub() THREAD_InitListAsync(selId))
        _initThreadListAsync.Name = "InitList"
        _initThreadListAsync.Start()
    End Sub

    Private Sub THREAD_InitListAsync(ByVal selId As Integer)
        ' Invoke runs InitList on the grid's UI thread and blocks the worker until it returns; all
        ' grid work happens there. Since InitListAsync is itself called on the UI thread, the load
        ' runs only once the message loop pumps again, e.g. inside ShowDialog.
        orgResLst.Invoke(New MethodInvoker(Sub() InitList(selId)))
    End Sub

    Private Sub InitList(ByVal selId As Integer)
        orgResLst.Rows.Clear()
        ' Instance.Init reloads the sets before FillList reads them; FillList clears the rows
        ' again itself.
        Instance.Init()

        FillList(selId)

        'Sortieren und so, wenn der Hightlight so weit entfernt ist das man für den nicht srcollen soll
        orgResLst.Sort(orgResLst.Columns(0), ListSortDirection.Ascending)

        Try
            If orgResLst.HasKey(selId) Then
                orgResLst.FirstDisplayedScrollingRowIndex = orgResLst.ItemByKey(selId).Index
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Only sets with pms of 0 or more are listed; a selId not in the grid, such as 0, leaves
    ''' nothing selected.
    ''' </summary>
    Private Sub FillList(ByVal selId As Integer)
        orgResLst.Rows.Clear()

        For Each kvp As TypeResult In Instance.ResultSets.Values
            If kvp.pms > -1 Then
                AddItem(kvp)
            End If
        Next

        If orgResLst.HasKey(selId) Then
            orgResLst.ItemByKey(selId).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' True after OpenOrSelect found a set or one of the fixed keys, False after Cancel; a close
    ''' with the title-bar X leaves it unchanged.
    ''' </summary>
    Public Property IsOk() As Boolean Implements IDownloadAreaFormResultSet.IsOk
        Get
            Return m_bOK
        End Get
        Set(ByVal value As Boolean)
            m_bOK = value
        End Set
    End Property
#End Region

#Region "ListView"
    ''' <summary>
    ''' Builds the four cells name, time, count and permission and keys the row by tRes.Key. For pms
    ''' 1, the read text plus " (" has every "(" removed, then "(" owner ")" is added: "Read" with
    ''' owner x gives "Read (x)". A pms other than 0, 1 or 2 leaves the permission cell empty.
    ''' </summary>
    Private Sub AddItem(ByVal tRes As TypeResult)
        Dim item(3) As Object

        item(0) = tRes.Name
        ' The sortable "s" format's T between date and time becomes a space.
        item(1) = tRes.lModSvr.ToString("s").Replace("T", " ")
        item(2) = Common.Tools.Text.FormatNum(tRes.count)

        If tRes.pms = 0 Then
            item(3) = LngSelect.My.Resources.strings.owner
        ElseIf tRes.pms = 1 Then
            item(3) = Replace(LngSelect.My.Resources.strings.read & " (", "(", "") & "(" & tRes.owner & ")"
        ElseIf tRes.pms = 2 Then
            item(3) = Replace(LngSelect.My.Resources.strings.write & " (", "(", "") & "(" & tRes.owner & ")"
        End If
        orgResLst.AddRow(tRes.Key, item)
    End Sub
#End Region

#Region "Events"

#Region "GUI Events"

    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Try
            OpenOrSelect()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the first selected row's key and name; with no selection the key stays 0 and nothing
    ''' happens.
    ''' </summary>
    Private Sub OpenOrSelect()
        'Get selected result
        Dim resultId As Long = 0
        Dim resultName As String = ""

        If orgResLst.SelectedRows.Count > 0 Then
            resultId = CType(orgResLst.SelectedRows(0), DataGridViewRowExt).Key
            resultName = orgResLst.SelectedRows(0).Cells(0).Value.ToString
        End If

        ' These two fixed negative keys skip the lookup in Instance.ResultSets: a new TypeResult
        ' is built from the key and the first cell's text, and the form hides in either context.
        If resultId = -29 Or resultId = -99 Then
            m_bOK = True
            m_SelectedResult = New TypeResult(resultId, resultName)
            Hide()
            Return
        End If

        'Das Resultset finden
        If resultId <> 0 Then
            If Instance.ResultSets(resultId) IsNot Nothing Then
                m_SelectedResult = Instance.ResultSets(resultId)
                m_bOK = True
                ' In the select context Hide ends the ShowDialog in Open_FromSearchAreaForSelect;
                ' in the download area the form stays open and the owner is told through the
                ' event.
                If m_Context = EContext.eContext_SelectAndAppend Then
                    Hide()
                Else
                    RaiseEvent ResultSelected(m_SelectedResult)
                End If
            End If
        End If
    End Sub

    Private Sub orgResLst_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles orgResLst.DragEnter
        ' Drops are accepted only when a serverTabId format is present.
        If e.Data.GetDataPresent("serverTabId") Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub orgResLst_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles orgResLst.DragDrop
        Try
            Dim srcSvrTabId As Long = 0
            Dim srcResCount As Long = 0

            If e.Data.GetDataPresent("serverTabId") Then
                srcSvrTabId = CLng(e.Data.GetData("serverTabId"))
            End If

            ' Without a resultCount the count stays 0, so MakeNewResult only shows its "no entry"
            ' message.
            If e.Data.GetDataPresent("resultCount") Then
                srcResCount = CLng(e.Data.GetData("resultCount"))
            End If

            MakeNewResult(srcSvrTabId, srcResCount)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Try
            If m_Context = EContext.eContext_SelectAndAppend Then
                Exit Sub
            End If
            MakeNewResult(m_GlobSearch_ServerTabId, m_GlobSearch_ResultMaxCount)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a name and passes it to the other overload. InputBox returns an empty string on
    ''' Cancel, which that overload ignores.
    ''' </summary>
    Public Sub MakeNewResult(ByVal svrTabId As Long, ByVal resCount As Long)
        Try
            If m_Context = EContext.eContext_SelectAndAppend Then
                Exit Sub
            End If

            If resCount = 0 Then
                MsgBox("Last search has no entry.", MsgBoxStyle.Information)
                Exit Sub
            End If

            Dim newName As String = InputBox("Please enter the new name", "New Name", "New Result")

            MakeNewResult(svrTabId, resCount, newName)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Instance.AddNew fills newId and bAsync by reference. When it reports bAsync, the whole list
    ''' reloads with the new set selected; otherwise only its row is added and the grid re-sorted by
    ''' name.
    ''' </summary>
    Public Sub MakeNewResult(ByVal svrTabId As Long, ByVal resCount As Long, ByVal newName As String)
        Dim newId As Integer = 0
        Dim bAsync As Boolean
        If Not String.IsNullOrEmpty(newName) Then
            If Instance.AddNew(newName, svrTabId, resCount, newId, bAsync, VelneZa.User.Login.ActiveUser) Then
                ' The new set becomes the current search's source id, so a later Replace on it is
                ' refused as replacing itself.
                If m_GlobSearch_ServerTabId = svrTabId Then m_GlobSearch_ServerTabId = newId
                If bAsync Then
                    InitListAsync(newId)
                Else
                    AddItem(Instance.ResultSets(newId))
                    orgResLst.Sort(orgResLst.Columns(0), ListSortDirection.Ascending)
                End If
            End If
        End If
    End Sub


    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If m_Context = EContext.eContext_SelectAndAppend Then
            Exit Sub
        End If

        'Sicherstellen, dass auch was in der Liste ausgewaehlt ist
        If orgResLst.SelectedRows.Count > 0 Then
            ' The row is kept so the same object can be removed from the grid after
            ' Instance.Remove succeeds.
            Dim oRow As DataGridViewRowExt = CType(orgResLst.SelectedRows(0), DataGridViewRowExt)

            'Das markierte Resultat ID lesen
            Dim resId As Long = oRow.Key

            'Resultat-Aufruf aus collRes Collection entfernen
            If Instance.Remove(resId) Then
                orgResLst.Rows.Remove(oRow)
                RaiseEvent ResultRemoved()
            End If
        End If
    End Sub

    Private Sub btnReplace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReplace.Click
        If m_Context = EContext.eContext_SelectAndAppend Then
            Exit Sub
        End If

        Try
            If orgResLst.SelectedRows.Count <= 0 Then
                Exit Sub
            End If

            ' Only the first selected row is used, even with several selected.
            Dim resID As Long = (CType(orgResLst.SelectedRows(0), DataGridViewRowExt)).Key
            If Instance.ResultSets(resID) Is Nothing Then
                Exit Sub
            End If

            Dim result As TypeResult = Instance.ResultSets(resID)

            ' The current search's source id equals this set's key, so it would be saved into
            ' itself.
            If result.Key = m_GlobSearch_ServerTabId Then
                MsgBox(LngSelect.My.Resources.strings.resultCannotBeReplacedByItself & ".", MsgBoxStyle.Information)
                Exit Sub
            End If

            ' The current search's rows are saved under the selected set's name and key; after
            ' success the set is read back to show its new time and count.
            If Instance.Save(result.Name, m_GlobSearch_ServerTabId, result.Key, m_GlobSearch_ResultMaxCount, VelneZa.User.Login.ActiveUser) Then
                result = Instance.ResultSets(result.Key)

                If result IsNot Nothing Then
                    orgResLst.SelectedRows(0).Cells(1).Value = result.lModSvr.ToString("s").Replace("T", " ")
                    orgResLst.SelectedRows(0).Cells(2).Value = Common.Tools.Text.FormatNum(result.count)
                End If
            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnAppend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAppend.Click
        If m_Context = EContext.eContext_SelectAndAppend Then
            Exit Sub
        End If

        Try
            'Get selected result
            If orgResLst.SelectedRows.Count <= 0 Then
                Exit Sub
            End If

            Dim resID As Long = (CType(orgResLst.SelectedRows(0), DataGridViewRowExt)).Key
            'Das Resultset finden

            If Instance.ResultSets(resID) Is Nothing Then
                Exit Sub
            End If

            Dim result As TypeResult = Instance.ResultSets(resID)

            ' The current search's rows are appended to the selected set with the active user's
            ' id, then the set's time and count are read back.
            If Instance.Append(result.Key, m_GlobSearch_ServerTabId, m_GlobSearch_ResultMaxCount, VelneZa.User.Login.ActiveUser.Id) Then
                result = Instance.ResultSets(result.Key)

                orgResLst.SelectedRows(0).Cells(1).Value = result.lModSvr.ToString("s").Replace("T", " ")
                orgResLst.SelectedRows(0).Cells(2).Value = Common.Tools.Text.FormatNum(result.count)
            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRename.Click
        If m_Context = EContext.eContext_SelectAndAppend Then
            Exit Sub
        End If

        If orgResLst.SelectedRows.Count > 0 Then
            Dim resID As Long = (CType(orgResLst.SelectedRows(0), DataGridViewRowExt)).Key
            'Das Resultset finden

            If Instance.ResultSets(resID) Is Nothing Then
                Exit Sub
            End If

            Dim result As TypeResult = Instance.ResultSets(resID)

            ' The input box offers the current name as default; whatever it returns, an empty
            ' string on Cancel included, goes to Instance.Rename.
            If Instance.Rename(InputBox(LngSelect.My.Resources.strings.pleaseEnterANewName & ".", "New Name", result.Name), result.Key) Then
                result = Instance.ResultSets(result.Key)

                orgResLst.SelectedRows(0).Cells(0).Value = result.Name
            End If
        End If
        ' Re-sorts by name even when nothing was selected or the rename failed.
        orgResLst.Sort(orgResLst.Columns(0), ListSortDirection.Ascending)
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        If m_Context = EContext.eContext_SelectAndAppend Then
            Exit Sub
        End If

        Try
            'Get selected result
            If orgResLst.SelectedRows.Count <= 0 Then
                Exit Sub
            End If

            Dim resID As Long = (CType(orgResLst.SelectedRows(0), DataGridViewRowExt)).Key

            If MsgBox(LngSelect.My.Resources.strings.areYouSure & "?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                'Das Resultset finden
                Dim result As TypeResult = Instance.ResultSets(resID)

                ' Saving with -1 as source server tab id clears the set; the count cell is then
                ' written as 0 directly rather than read back.
                If Instance.Save(result.Name, -1, result.Key, m_GlobSearch_ResultMaxCount, VelneZa.User.Login.ActiveUser) Then
                    result = Instance.ResultSets(result.Key)

                    orgResLst.SelectedRows(0).Cells(1).Value = result.lModSvr.ToString("s").Replace("T", " ")
                    orgResLst.SelectedRows(0).Cells(2).Value = Common.Tools.Text.FormatNum(0)
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub orgResLst_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles orgResLst.CellDoubleClick
        ' A double click on the header row (index -1) does not open anything.
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        OpenOrSelect()
    End Sub

    Private Sub orgResLst_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles orgResLst.CellClick
    End Sub

    Private Sub orgResLst_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles orgResLst.SelectionChanged
        If orgResLst.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        ' Only the first selected row decides the button states.
        Dim row As DataGridViewRowExt = CType(orgResLst.SelectedRows(0), DataGridViewRowExt)

        RowSelect(row)
    End Sub

    Private Sub RowSelect(ByVal row As DataGridViewRowExt)

        ' Buttons are enabled for a known set that has owner (0) or write (2) pms or whose owner
        ' matches the active user, ignoring case and outer spaces. They are never enabled in
        ' select context.
        If Instance.ResultSets.ContainsKey(row.Key) AndAlso _
            (Instance.ResultSets(row.Key).pms = 0 Or Instance.ResultSets(row.Key).pms = 2 _
            Or Instance.ResultSets(row.Key).owner.Trim.ToLower.Equals(VelneZa.User.Login.ActiveUser.Name.Trim.ToLower)) AndAlso _
            Not m_Context = EContext.eContext_SelectAndAppend Then
            InitButtons(True)
        Else
            InitButtons(False)
            ' A new list takes nothing from the selected one.
            btnNew.Enabled = Not m_Context = EContext.eContext_SelectAndAppend
        End If
    End Sub

    Private Sub btnPublish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPublish.Click
        If m_Context = EContext.eContext_SelectAndAppend Then
            Exit Sub
        End If

        Try
            Dim fPub As New FormPublishResultSet()
            Dim lSelKeys As ArrayList = GetSelectedKeys()
            Dim bForPub As Boolean = False
            If lSelKeys IsNot Nothing AndAlso lSelKeys.Count > 0 Then
                ' Publishing is offered with bForPub only for a set the user owns (pms 0); other
                ' sets still open the dialog with it False. The first selected key in grid order
                ' is used.
                If Instance.ResultSets(CLng(lSelKeys(0))).pms = 0 Then bForPub = True
                If lSelKeys.Count >= 1 Then
                    fPub.Show(Me, CLng(lSelKeys(0)), bForPub)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Walks all grid rows in display order and collects the keys of the selected ones.
    ''' </summary>
    Private Function GetSelectedKeys() As ArrayList
        Dim ral As New ArrayList
        For Each row As DataGridViewRowExt In orgResLst.Rows
            If row.Selected Then
                ral.Add(row.Key)
            End If
        Next
        Return ral
    End Function

    Private Function GetFieldXML(ByVal inXML As String) As String
        Dim xd As New XmlDocument
        xd.LoadXml(inXML)
        ' Returns the inner XML of the first child of the document's first node, so the input must
        ' begin with its root element; FirstChild takes the first node of any kind.
        Return xd.FirstChild.FirstChild.InnerXml
    End Function

    ''' <summary>
    ''' Joins the keys of selected rows above 0 with commas, then drops the leading comma: keys 5
    ''' and 7 give "5,7", no such rows give an empty string.
    ''' </summary>
    Private Function GetResultIdList() As String
        Dim addQry As String = ""
        Dim addCnt As String = ""
        For Each dgrRow As DataGridViewRowExt In orgResLst.SelectedRows
            If dgrRow.Key > 0 Then
                addQry &= "," & dgrRow.Key.ToString()
                addCnt &= ",0"
            End If
        Next
        addQry = addQry.Trim()
        addCnt = addCnt.Trim()

        If addQry.Length > 0 Then addQry = addQry.Substring(1)
        If addCnt.Length > 0 Then addCnt = addCnt.Substring(1)

        Return addQry
    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel reports no selection before hiding, which ends a ShowDialog in the select
        ' context.
        m_bOK = False
        OnClose()
    End Sub

    ''' <summary>
    ''' Cancelling the user's close keeps the form alive for reuse; an owner's close or the
    ''' application's exit goes on. Unlike Cancel, closing with the title-bar X leaves IsOk unchanged.
    ''' </summary>
    Private Sub FormResultSetOverview_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = (e.CloseReason = CloseReason.UserClosing)
        ' OnClose runs for every close reason, so a loader still alive is aborted even when the
        ' close goes through.
        OnClose()
    End Sub

    Private Sub OnClose()
        If _initThreadListAsync IsNot Nothing AndAlso _initThreadListAsync.IsAlive Then
            _initThreadListAsync.Abort()
        End If
        ' The form is hidden, not disposed, so m_Context, the selection and IsOk stay readable
        ' afterwards.
        Hide()
    End Sub

    ''' <summary>
    ''' Set by both open methods; every editing handler checks it first.
    ''' </summary>
    Private m_Context As EContext = EContext.eContext_DownloadArea

    Public Sub Open_FromDownloadArea(ByVal owner As IWin32Window)
        Try
            m_Context = EContext.eContext_DownloadArea
            ' Buttons start enabled; RowSelect then adjusts them from the selected set's pms and
            ' owner.
            InitButtons(True)
            If Visible Then
                BringToFront()
            Else
                Show(owner)
            End If
            ' The loader invokes onto the list, so it starts once the window has its handle.
            InitListAsync(0)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until OpenOrSelect or OnClose hides the form. The management buttons are
    ''' disabled, and selId is preselected and scrolled to.
    ''' </summary>
    ''' <summary>
    ''' The search window's "..." buttons (IDownloadAreaFormResultSet): pick the result list to
    ''' append to or save as.
    ''' </summary>
    Public Sub OpenForSelect(ByVal selId As Long, ByVal enableNewButton As Boolean) Implements IDownloadAreaFormResultSet.OpenForSelect
        ' CInt narrows selId; a key outside the Integer range throws OverflowException here,
        ' before the callee's handler.
        Open_FromSearchAreaForSelect(CInt(selId))
    End Sub

    Public Sub Open_FromSearchAreaForSelect(ByVal selId As Integer)
        Try
            m_Context = EContext.eContext_SelectAndAppend
            ' All management buttons start disabled; RowSelect also keeps them off in this
            ' context.
            InitButtons(False)
            ' The loader invokes onto the list, so the window has its handle before ShowDialog.
            If Not IsHandleCreated Then CreateHandle()
            InitListAsync(selId)
            ' When the form is already visible it is only brought forward, and the call returns
            ' without waiting for a pick.
            If Visible Then
                BringToFront()
            Else
                ShowDialog()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public ReadOnly Property IsResultSelected() As Boolean Implements IDownloadAreaFormResultSet.ResultSelected
        Get
            Return m_SelectedResult Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes go to m_SelectedResult, so they need a selection made by OpenOrSelect; with
    ''' it Nothing the access throws.
    ''' </summary>
    Public Property SelectedResultName() As String Implements IDownloadAreaFormResultSet.SelectedResultName
        Get
            Return m_SelectedResult.Name
        End Get
        Set(ByVal value As String)
            m_SelectedResult.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Same precondition as SelectedResultName: m_SelectedResult must be set, or the access throws.
    ''' </summary>
    Public Property SelectedResultId() As Integer Implements IDownloadAreaFormResultSet.SelectedResultId
        Get
            Return m_SelectedResult.Id
        End Get
        Set(ByVal value As Integer)
            m_SelectedResult.Id = value
        End Set
    End Property

    Private sortDirection As SortOrder = SortOrder.None
#End Region

#End Region


End Class
