' Displays a search result's patent members as rows of a grid, either one row per member or, with
' the one-per-family option, one representative per family whose siblings can be picked from a
' drop-down on the document number cell. ShowResult stores the SearchResult that the list, sort
' and download code read through MemberList and PatentList. RowsToList then builds the rows from
' GetMemRow, applies the stored server sort order, selects and shows the first row, and signals
' loadListReady, which fills the drop-downs and starts downloads for displayed rows. Abstracts,
' family comments and first-page images are fetched on worker threads, and scrolling, resizing and
' sorting restart that download through a one-shot timer, with repaints marshalled back to the UI
' thread. Column positions live in the idx fields and in a key-to-index map, so Init must run
' SetColumnIndexes before sort fields, column keys or rows are used.
Imports SearchArea
Imports VelneZa
Imports VelneZa.Tasks
Imports VelneZa.Evaluation

''' <summary>
''' Rows are SipResultListRow instances keyed by member id (row.Key); SetRowType in Init makes the
''' base grid create that type, and the casts throughout the class rely on it.
''' </summary>
Public Class SipResultList
  Inherits Common.Controls.SipExtendedView

  Public Event PDFDownloadReady()

  ''' <summary>
  ''' Shown when the image server returns no first page for a member, and for rows whose key has no
  ''' member; it is not assigned anywhere in this class.
  ''' </summary>
  Public noPictureImage As Image
  ''' <summary>
  ''' Assigned in Init; shown in the comment-status cell of rows without a family comment status,
  ''' but only when the comment feature is enabled.
  ''' </summary>
  Public emptyStatusImage As Image
  ''' <summary>
  ''' The result on display; Nothing after a failed search. MemberList and PatentList read through
  ''' it, so both throw while it is Nothing.
  ''' </summary>
  Private m_result As SearchResult
  ''' <summary>
  ''' One popup reused by ShowImagePreview and HideImagePreview.
  ''' </summary>
  Private imgPreView As ImagePreView = New ImagePreView()
  ''' <summary>
  ''' Stays False while Init calls UpdateView, so that call applies only the row layout and builds
  ''' no rows.
  ''' </summary>
  Private meInitDone As Boolean = False
  ''' <summary>
  ''' Checked by PatentDataLoadReady to continue with LoadAllRowData, which clears it again.
  ''' </summary>
  Private meIsLoading As Boolean
  ''' <summary>
  ''' Set when CopySelectedRows defers a copy until data has been downloaded; PatentDataLoadReady
  ''' repeats the copy, and that repeated call clears the flag.
  ''' </summary>
  Private copyRowsAfterLoad As Boolean = False
  ''' <summary>
  ''' Member id last sent to the patent view, with 0 meaning none; clicking the row that is already
  ''' shown does nothing.
  ''' </summary>
  Private actShownMemId As Integer = 0

#Region " Image Downloader "
  ''' <summary>
  ''' Looks the row up by member id key, not by grid index; isAvailable is never written.
  ''' </summary>
  Public Function GetImage(ByVal memid As Integer, ByRef isAvailable As Boolean) As Image
    Return CType(Rows(memid), SipResultListRow).GetImage()
  End Function
  ''' <summary>
  ''' Replaced on every PDF click. WithEvents lets OnPDFDwonloadReady restore the cursor when the
  ''' current download finishes or fails.
  ''' </summary>
  Private WithEvents m_pdfDownload As ImageDownload

  ''' <summary>
  ''' Families of the current result by family id; needs m_result to be set.
  ''' </summary>
  Private ReadOnly Property PatentList As Dictionary(Of Integer, PatentFamily)
    Get
      Return m_result.PatentList
    End Get
  End Property

  ''' <summary>
  ''' Members of the current result by member id; every row key is looked up here.
  ''' </summary>
  Private ReadOnly Property MemberList As Dictionary(Of Integer, PatentMember)
    Get
      Return m_result.MemberList
    End Get
  End Property
#End Region

  ''' <summary>
  ''' Holds the sort columns and their directions, used by PerformSort and SetSortOrder.
  ''' </summary>
  Private meSorter As New RowSorter()
  ''' <summary>
  ''' Sort key of the last clicked header, or -1 before any click; GetPatentMemberCompareValue
  ''' builds its compare values from this key.
  ''' </summary>
  Public m_ColKey As Integer = -1

  ''' <summary>
  ''' Grid column indexes, filled by SetColumnIndexes from the designer column names; until Init
  ''' runs, every one except idxTitle is 0.
  ''' </summary>
  Public idxRank As Integer = 0
  Public idxBlank As Integer = 0
  Public idxReadStat As Integer = 0
  Public idxDocCmt As Integer = 0
  Public idxDocNo As Integer = 0
  Public idxFiled As Integer = 0
  Public idxApp As Integer = 0
  Public idxInv As Integer = 0
  Public idxLs As Integer = 0
  Public idxPdf As Integer = 0
  Public idxDocLnk As Integer = 0
  Public idxFamSgt As Integer = 0
  Public idxFamSgtUsr As Integer = 0
  Public idxAppNo As Integer = 0
  ''' <summary>
  ''' SetColumnIndexes does not set this one, so the title sort field and its compare case both key
  ''' on this fixed value instead of a real column lookup.
  ''' </summary>
  Public idxTitle As Integer = 1001
  Public idxPublished As Integer = 0
  Public idxGranted As Integer = 0
  Public idxPrio As Integer = 0
  Public idxCitationFrw As Integer = 0


  ''' <summary>
  ''' Writes the sort fields to the XML manager in position order: the outer loop walks positions 0
  ''' to n-1 and the inner loop finds the field at each position, so n fields take n² checks and a
  ''' field whose Pos is outside that range is never written. Rank (key 102) is always left out.
  ''' Each entry gets sortorder 1 for Ascending and -1 for any other direction, so None is also
  ''' written as -1.
  ''' </summary>
  Shadows Sub CreateSortXml(ByVal xml As Common.Data.XML.Manager)
    Dim i As Integer
    Dim col As SortField

    For i = 0 To mSortFieldList.Count - 1
      For Each col In mSortFieldList
        If col.Pos = i Then
          Dim strCol As String = Nothing

          If col.Key <> 102 Then
            Select Case col.Key
              Case 103 : strCol = "userMemStat"
              Case 104 : strCol = "userDocCmtStat"
              Case 106 : strCol = "documentNumber"
              Case 107 : strCol = "filed"
              Case 108 : strCol = "applicant"
              Case 109 : strCol = "inventor"
              Case 110 : strCol = "ls"
              Case 112 : strCol = "documentlinkcnt"
              Case 113 : strCol = "title"
              Case 114 : strCol = "appno"
              Case 115 : strCol = "sgt.assignusername"
              Case 116 : strCol = "sgt.assigndate"
              Case 117 : strCol = "firstPub"
              Case 118 : strCol = "firstGrant"
              Case 119 : strCol = "prio"
              Case 120 : strCol = "citCount"
            End Select
            If Not strCol Is Nothing Then
              xml.AddNew()
              xml.ValStr("sort") = strCol
              If col.Direction = SortOrder.Ascending Then xml.ValNum("sortorder") = 1 Else xml.ValNum("sortorder") = -1
            Else
              ' Keys with no named server field, such as those added by AddAdditionalColumn, are
              ' written as AddField with the key as the field id.
              xml.AddNew()
              xml.ValStr("sort") = "AddField"
              xml.ValNum("fldId") = col.Key
              If col.Direction = SortOrder.Ascending Then xml.ValNum("sortorder") = 1 Else xml.ValNum("sortorder") = -1
            End If
          End If
        End If
      Next
    Next

  End Sub

#Region "timer"
  ''' <summary>
  ''' Created on the first scroll or resize by EnableScrollTimer. No synchronizing object is set, so
  ''' Elapsed runs on a thread-pool thread.
  ''' </summary>
  Private WithEvents scrollTimer As System.Timers.Timer
#End Region

  ''' <summary>
  ''' Hides the base Clear: it empties the rows and resets the status bar, setting the status and
  ''' target fields to empty and the four counters to "0".
  ''' </summary>
  Public Shadows Sub Clear()

    Me.ClearList()
    StatusViewer.Instance.SetText("", False, StatusViewer.typeStat.status, 0)
    StatusViewer.Instance.SetText("", False, StatusViewer.typeStat.targetdb, 0)
    StatusViewer.Instance.SetText("0", False, StatusViewer.typeStat.SrchResult, 0)
    StatusViewer.Instance.SetText("0", False, StatusViewer.typeStat.Loaded, 0)
    StatusViewer.Instance.SetText("0", False, StatusViewer.typeStat.Displayed, 0)
    StatusViewer.Instance.SetText("0", False, StatusViewer.typeStat.selected, 0)
  End Sub
  ''' <summary>
  ''' Shortens the filing-date column header by a text replacement; a header without the searched
  ''' text stays unchanged.
  ''' </summary>
  Public Sub SetFiledColumn()
    Columns(Me.idxFiled).HeaderText = Columns(Me.idxFiled).HeaderText.Replace("Anmeldedatum", "Angemeldet")
  End Sub
  ''' <summary>
  ''' Must run before any rows are added, because SetColumnIndexes fills the idx fields that every
  ''' later column access uses. UpdateView is called while meInitDone is False, so it only applies
  ''' the row layout; meInitDone turns True only afterwards.
  ''' </summary>
  Public Overrides Sub Init()


    emptyStatusImage = My.Resources.EmptyStatus

    ' From here on the base grid creates SipResultListRow rows, which RowToList, SetImage and the
    ' download code cast to.
    MyBase.SetRowType(GetType(SipResultListRow))

    Me.AutoResizeCols = False
    Me.ScrollBars = ScrollBars.Both
    SetColumnIndexes()

    meInitDone = False


    UpdateView()
    meInitDone = True

    Me.AutomaticCheck = False
    Me.SubTextStartColumn = 1
    Me.SubTextEndColumn = Me.Columns.Count
    ' Cells in these columns raise ContentClick, handled by ResultList_ContentClick; the comment
    ' column is added only when the comment feature is enabled.
    Me.ContentClickIndexList.Add(Me.idxReadStat)
    If INavOptions.ExtendedInterface.AllowCommentFeature Then
      Me.ContentClickIndexList.Add(Me.idxDocCmt)
    End If
    Me.ContentClickIndexList.Add(Me.idxLs)
    Me.ContentClickIndexList.Add(Me.idxPdf)
    Me.ContentClickIndexList.Add(Me.idxDocLnk)

    Me.Rows.SetSubTextControlType(GetType(SubTextHLBox))

    ' Document numbers are drawn in the same link color whether the row is selected or not, and
    ' the hand cursor below marks them as clickable.
    CType(CType(Me.Columns(Me.idxDocNo), Common.Controls.SipDropDownColumn).DefaultCellStyle, DataGridViewCellStyle).ForeColor = Color.FromArgb(255, 51, 153, 255)
    CType(CType(Me.Columns(Me.idxDocNo), Common.Controls.SipDropDownColumn).DefaultCellStyle, DataGridViewCellStyle).SelectionForeColor = Color.FromArgb(255, 51, 153, 255)
    CType(Me.Columns(Me.idxDocNo), Common.Controls.SipDropDownColumn).ReadOnlyForeColor = Color.FromArgb(255, 51, 153, 255)
    CType(Me.Columns(Me.idxDocNo), Common.Controls.SipDropDownColumn).Cursor = Cursors.Hand
    If INavOptions.ExtendedInterface.AllowCommentFeature Then CType(Me.Columns(Me.idxDocCmt), Common.Controls.SipImageColumn).Cursor = Cursors.Hand
    CType(Me.Columns(Me.idxPdf), Common.Controls.SipImageColumn).Cursor = Cursors.Hand
    CType(Me.Columns(Me.idxLs), Common.Controls.SipImageColumn).Cursor = Cursors.Hand

    CType(Me.Columns(Me.idxDocLnk), Common.Controls.SipImageColumn).Cursor = Cursors.Hand


    Me.selectionColor = Color.FromArgb(255, 252, 254, 200)

    ' Runs after the read-status and comment columns are set up, because the blank column pads
    ' their combined width.
    SetBlankColWidth()
  End Sub

  ''' <summary>
  ''' Passes the flag on to every current row; rows added later are not affected.
  ''' </summary>
  Public Sub SetHighlightingEnabled(ByVal isEnabled As Boolean)
    For Each Row As SipResultListRow In Me.Rows
      Row.SetHighlightingEnabled(isEnabled)
    Next
  End Sub

  ''' <summary>
  ''' Returns the optional columns by option key with their display names and, as a side effect,
  ''' maps each key to its current column index. Call it only after Init; before that the idx fields
  ''' are still 0, so every key would map to column 0.
  ''' </summary>
  Public Function GetColumnList() As Dictionary(Of Integer, String)
    Dim dicCols As New Dictionary(Of Integer, String)
    dicCols.Add(100001, LngSelect.My.Resources.strings.filingDate)
    dicCols.Add(100002, LngSelect.My.Resources.strings.applicant)
    dicCols.Add(100003, LngSelect.My.Resources.strings.inventor)
    dicCols.Add(100005, LngSelect.My.Resources.strings.legalStatus)
    dicCols.Add(100006, "PDF")
    dicCols.Add(100007, LngSelect.My.Resources.strings.documentLinks)
    dicCols.Add(100008, LngSelect.My.Resources.strings.applicationNumber)
    dicCols.Add(100009, LngSelect.My.Resources.strings.nameOfAssigningUser)
    dicCols.Add(100010, LngSelect.My.Resources.strings.assignmentDate)
    dicCols.Add(100011, LngSelect.My.Resources.strings.firstPublished)
    dicCols.Add(100012, LngSelect.My.Resources.strings.granted)
    dicCols.Add(100013, LngSelect.My.Resources.strings.priority)
    dicCols.Add(100014, LngSelect.My.Resources.strings.citations)

    SetColumnKeyIndex(100001, idxFiled)
    SetColumnKeyIndex(100002, idxApp)
    SetColumnKeyIndex(100003, idxInv)
    SetColumnKeyIndex(100005, idxLs)
    SetColumnKeyIndex(100006, idxPdf)
    SetColumnKeyIndex(100007, idxDocLnk)
    SetColumnKeyIndex(100008, idxAppNo)
    SetColumnKeyIndex(100009, idxFamSgtUsr)
    SetColumnKeyIndex(100010, idxFamSgt)
    SetColumnKeyIndex(100011, idxPublished)
    SetColumnKeyIndex(100012, idxGranted)
    SetColumnKeyIndex(100013, idxPrio)
    SetColumnKeyIndex(100014, idxCitationFrw)

    Return dicCols
  End Function
  ''' <summary>
  ''' Maps option keys (100001 to 100014) and additional field ids to grid column indexes; width,
  ''' visibility, width persistence and additional field values all go through it.
  ''' </summary>
  Private colKeyIdxList As New Dictionary(Of Integer, Integer)
  ''' <summary>
  ''' Overwrites an existing mapping instead of throwing on a duplicate key.
  ''' </summary>
  Private Sub SetColumnKeyIndex(ByVal key As Integer, ByVal idx As Integer)
    If colKeyIdxList.ContainsKey(key) Then colKeyIdxList.Remove(key)
    colKeyIdxList.Add(key, idx)
  End Sub
  ''' <summary>
  ''' Invoke runs the change on the UI thread and blocks the caller until it is done.
  ''' </summary>
  Public Sub SetColumnVisible(ByVal key As Integer, ByVal isVisible As Boolean)
    Invoke(Sub() INVOKE_SetColumnVisible(key, isVisible))
  End Sub
  Public Sub SetColumnWidth(ByVal key As Integer, ByVal w As Integer)
    Invoke(Sub() INVOKE_SetColumnWidth(key, w))
  End Sub
  ''' <summary>
  ''' Widths below 1 and the three icon columns (legal status, PDF, document links) are ignored, so
  ''' stored widths never resize those icons; unknown keys do nothing.
  ''' </summary>
  Public Sub INVOKE_SetColumnWidth(ByVal key As Integer, ByVal w As Integer)
    If w < 1 Then Exit Sub
    If colKeyIdxList.ContainsKey(key) Then
      If colKeyIdxList(key) = idxLs Or colKeyIdxList(key) = idxPdf Or colKeyIdxList(key) = idxDocLnk Then Exit Sub
      Me.Columns(colKeyIdxList(key)).Width = w
    End If
  End Sub
  ''' <summary>
  ''' An unknown key changes no column, but the subtext span and the blank-column padding are still
  ''' recomputed.
  ''' </summary>
  Public Sub INVOKE_SetColumnVisible(ByVal key As Integer, ByVal isVisible As Boolean)
    If colKeyIdxList.ContainsKey(key) Then Me.Columns(colKeyIdxList(key)).Visible = isVisible
    Me.SubTextEndColumn = Columns.Count
    SetBlankColWidth()
  End Sub
  Public Sub SetMemStatColVisible(ByVal isVisible As Boolean)
    Columns(idxReadStat).Visible = isVisible
  End Sub
#Region "IT taskstat columns"
  ''' <summary>
  ''' Rebuilds the task status columns for the active task. Old columns are collected first and
  ''' removed afterwards, because removing from Columns while enumerating it would break the loop,
  ''' and their content-click registrations go with them. New columns follow TaskStatusManager's
  ''' statuses sorted by Value, limited to those the active task contains and excluding the two
  ''' deadline types.
  ''' </summary>
  Public Sub InitTaskStatColumns()
    Dim removeList As New List(Of DataGridViewColumn)
    For Each col As DataGridViewColumn In Columns
      If TypeOf col Is ResultListTaskStatColumn Then
        removeList.Add(col)
        ContentClickIndexList.Remove(col.Index)
      End If
    Next
    For Each col As DataGridViewColumn In removeList
      Columns.Remove(col)
    Next
    If Not TaskManager.ActiveTask Is Nothing Then
      If Not TaskManager.ActiveTask Is Nothing Then
        Dim list As List(Of TaskStat) = New List(Of TaskStat)((From s As TaskStat In TaskStatusManager.GetTaskStatus().Values Order By s.Value))
        For Each s As TaskStat In list
          If TaskManager.ActiveTask.Status.Contains(s.ID) Then
            If s.Type <> TaskStatType.Deadline And s.Type <> TaskStatType.DeadlineFinish Then
              AddTaskStatColumn(s)
            End If
          End If
        Next
      End If
    End If
  End Sub
  ''' <summary>
  ''' Places the new column right after the last task status column, or right after rank for the
  ''' first one, so the columns appear in the order they are added. Example: rank at display index 1
  ''' and status columns at 2 and 3 put the new one at 4.
  ''' </summary>
  Private Sub AddTaskStatColumn(ByVal s As TaskStat)
    Dim col As New ResultListTaskStatColumn(s)
    col.DisplayIndex = GetLastTaskStatColDisplayIndex() + 1
    col.ToolTipText = s.Text
    Columns.Add(col)
    ContentClickIndexList.Add(col.Index)
    SetBlankColWidth()
  End Sub

  ''' <summary>
  ''' Starts from rank's display index, so with no task columns the result is rank's own index.
  ''' </summary>
  Private Function GetLastTaskStatColDisplayIndex() As Integer
    Dim idx As Integer = Columns(idxRank).DisplayIndex
    For Each col As DataGridViewColumn In Columns
      If TypeOf col Is ResultListTaskStatColumn Then
        If col.DisplayIndex > idx Then
          idx = col.DisplayIndex
        End If
      End If
    Next
    Return idx
  End Function
  Public Function IsTaskStatCol(ByVal idx As Integer) As Boolean
    Return TypeOf Columns(idx) Is ResultListTaskStatColumn
  End Function
#End Region

  ''' <summary>
  ''' Marshals to the UI thread with a blocking Invoke.
  ''' </summary>
  Public Sub AddAdditionalColumn(ByVal key As Integer, ByVal name As String)
    Invoke(New MethodInvoker(Sub() INVOKE_AddAdditionalColumn(key, name)))
  End Sub
  ''' <summary>
  ''' Adds a text column named colAdd plus the key, maps the key to the new index and appends a sort
  ''' field for it, so header clicks and CreateSortXml treat it as an additional field.
  ''' ResultList_CellDoubleClick relies on the name prefix to recognise editable columns and to
  ''' parse the key back out.
  ''' </summary>
  Public Sub INVOKE_AddAdditionalColumn(ByVal key As Integer, ByVal name As String)
    Dim idx As Integer = Columns.Add("colAdd" & key.ToString(), name)

    ' Builds the cached sort field collection first if it does not exist yet, so the fixed fields
    ' always come before this one.
    Dim dicSort As SortFieldCollection = GetSortFields()


    Columns(idx).Width = 80
    Columns(idx).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
    ' Programmatic mode stops the grid from sorting by itself; Me_CellClick and PerformSort do the
    ' sorting on header clicks.
    Columns(idx).SortMode = DataGridViewColumnSortMode.Programmatic

    SetColumnKeyIndex(key, idx)

    dicSort.Add(New SortField(idx, key, name))

    Me.SubTextEndColumn = Me.Columns.Count
  End Sub
  ''' <summary>
  ''' Records the new width in the user option list ColumnWidthList under the column's key. It is
  ''' skipped while the overview form is missing or still initialising, and for columns that have no
  ''' key.
  ''' </summary>
  Private Sub SipResultList_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles Me.ColumnWidthChanged

    If MeGlob.Glob1.FormOverView Is Nothing Then Exit Sub
    If Not MeGlob.Glob1.FormOverView.FormInitDone Then Exit Sub
    Dim useropt As New ServerOptionList(ServerUserOptions.UserOptions, "ColumnWidthList")
    If Me.GetColKey(e.Column.Index) > -1 Then useropt.AddOption(Me.GetColKey(e.Column.Index), e.Column.Width)
  End Sub
  ''' <summary>
  ''' Pads the fixed icon columns up to SipResultListRow.DefaultImageWidth with the blank column.
  ''' Counted are read status and comment status when visible, plus every task status column.
  ''' Example: fixed widths of 20, 20 and 20 against a default image width of 100 leave 40 for the
  ''' blank column. When the fixed columns already reach the default width, the blank column's width
  ''' and visibility are left as they were.
  ''' </summary>
  Private Sub SetBlankColWidth()
    Dim hasWidth As Boolean = False

    Dim blankwidth As Integer = 0


    Dim fixwidth As Integer = 0

    If Columns(idxReadStat).Visible Then
      fixwidth += Columns(idxReadStat).Width
    End If

    If Columns(idxDocCmt).Visible Then
      fixwidth += Columns(idxDocCmt).Width
    End If

    For Each col As DataGridViewColumn In Columns
      If TypeOf col Is ResultListTaskStatColumn Then fixwidth += col.Width
    Next

    If fixwidth < SipResultListRow.DefaultImageWidth Then
      hasWidth = True
      blankwidth = SipResultListRow.DefaultImageWidth - fixwidth
    End If

    If hasWidth Then
      Columns(idxBlank).Visible = hasWidth
      If blankwidth > 0 Then Columns(idxBlank).Width = blankwidth
    End If
  End Sub
  Public Function IsDocCmtColumn(ByVal idx As Integer) As Boolean
    Return idx = idxDocCmt
  End Function
  Public Function IsReadStatColumn(ByVal idx As Integer) As Boolean
    Return idx = idxReadStat
  End Function

  ''' <summary>
  ''' Looks each column up by its designer name; a missing name returns Nothing and reading .Index
  ''' on it throws.
  ''' </summary>
  Private Sub SetColumnIndexes()
    idxReadStat = Columns("colReadStat").Index
    idxDocCmt = Columns("colDocCmt").Index
    idxBlank = Columns("colBlank").Index
    idxRank = Columns("colRank").Index
    idxDocNo = Columns("colDocNo").Index
    idxFiled = Columns("colFiled").Index
    idxApp = Columns("colApp").Index
    idxInv = Columns("colInv").Index
    idxLs = Columns("colLs").Index
    idxPdf = Columns("colPdf").Index
    idxDocLnk = Columns("colDocLnk").Index
    idxFamSgt = Me.Columns("colFamSgt").Index
    idxFamSgtUsr = Me.Columns("colFamSgtUsr").Index
    idxAppNo = Me.Columns("colAppNo").Index

    idxPublished = Columns("colPublished").Index
    idxGranted = Columns("colGranted").Index
    idxPrio = Columns("colPrio").Index
    idxCitationFrw = Columns("colCitationFrw").Index
  End Sub


  ''' <summary>
  ''' Does nothing until the base grid reports init done; after that it rebuilds through UpdateView.
  ''' </summary>
  Public Sub FilterUpdateList()

    If Not Me.initDone Then Exit Sub


    Me.UpdateView()

  End Sub

  ''' <summary>
  ''' Re-reads each row's member read status into its icon and tooltip.
  ''' </summary>
  Public Sub RefreshStatus()
    For Each Row As Common.Controls.SipViewRow In Me.Rows
      UpdateListMemStat(Row)
    Next

  End Sub

  ''' <summary>
  ''' Picks one of two layouts from the overview options: row height 50 with single-line subtext
  ''' when image, abstract and family comment are all off, or row height 185 with multiline subtext
  ''' when any of them is on. The settings are assigned before MyBase.Init runs.
  ''' </summary>
  Public Shadows Sub InitView()
    Dim isImageOpt As Boolean = MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.image)
    Dim isAbstOpt As Boolean = MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.Abstract)
    Dim isFamCmtOpt As Boolean = MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.FamCmt)
    If Not isImageOpt And Not isAbstOpt And Not isFamCmtOpt Then
      Me.RowHeight = 50
      Me.SubTextPositionY = 20
      Me.SubTextHeight = 30
      Me.SubTextEndColumn = Me.Columns.Count
      Me.SubTextMultiline = False
      Me.ShowSubText = True
    Else
      Me.RowHeight = 185
      Me.SubTextPositionY = 25
      Me.SubTextHeight = 158
      Me.SubTextEndColumn = Me.Columns.Count
      Me.SubTextMultiline = True
      Me.ShowSubText = True
    End If
    MyBase.Init()
  End Sub
  ''' <summary>
  ''' Always reapplies the layout; after Init it also rebuilds the rows, or clears the list when no
  ''' result is set.
  ''' </summary>
  Public Sub UpdateView()
    InitView()

    If Not meInitDone Then Exit Sub

    Me.Abort()
    If m_result Is Nothing Then
      Me.Clear()

      Exit Sub
    End If

    Me.PatentsToList()
  End Sub

  Public Sub Abort()
  End Sub



  ''' <summary>
  ''' On success, stores the result, reports three read states to the search manager and builds the
  ''' rows on the UI thread. An empty result with inClearLists True clears the search result and
  ''' shows the empty message instead; with inClearLists False the rebuild runs and leaves no rows.
  ''' On failure the result is dropped, so IsResultAvailable returns False, and the failure info is
  ''' shown as the message row.
  ''' </summary>
  Public Sub ShowResult(ByVal list As SearchResult, Optional ByVal inClearLists As Boolean = True)

    If list.Success Then
      m_result = list
      Me.SetReadStatus(ResultReadStatus.abstReadReady)
      Me.SetReadStatus(ResultReadStatus.imageReadReady)
      Me.SetReadStatus(ResultReadStatus.setImageReady)

      If m_result.PatentList.Count = 0 Then
        If inClearLists Then
          MeGlob.Glob1.Search.ClearResult()
          ShowEmptyMessage()
          Exit Sub
        End If
      End If
      If Me.InvokeRequired Then
        Invoke(Sub() Me.RowsToList())
      Else
        Me.RowsToList()
      End If
    Else
      m_result = Nothing
      ShowErrorMessage(list.Info)
    End If

  End Sub

  ''' <summary>
  ''' Power-of-two values, passed one at a time to the search manager by SetReadStatus.
  ''' </summary>
  Public Enum ResultReadStatus
    clipReadReady = 1
    abstReadReady = 2
    imageReadReady = 4
    patentReadReady = 8
    loadListReady = 16
    setImageReady = 32
  End Enum

  ''' <summary>
  ''' Only loadListReady does extra work here: it fills the document number drop-downs and starts
  ''' the download for displayed rows. Every status is then forwarded to the search manager.
  ''' </summary>
  Private Sub SetReadStatus(ByVal inStat As ResultReadStatus)
    If inStat = ResultReadStatus.loadListReady Then
      Me.SetDropDownItems()
      StartDownloadData(DownloadMemberDataOptions.visible)
    End If
    MeGlob.Glob1.Search.ResultList_ResultReadStatusChanged(inStat)
  End Sub

  ''' <summary>
  ''' Loads one row's first-page thumbnail; DownloadImages runs it on its own thread, SetMember on
  ''' the calling thread. For a known member the wait picture shows while the image server is asked
  ''' for the first page of its DocId. The page data is decoded and passed to CreateValidThumbnail
  ''' with 200, and only then is the preview enabled. No page gives noPictureImage; any exception
  ''' gives the empty picture. Every path ends with ImageLoaded True, so the row is not requested
  ''' again.
  ''' </summary>
  Private Sub SetImage(ByVal row As SipResultListRow)
    row.ImageLoading = True
    Dim MemId As Integer = row.Key

    Dim pm As PatentMember = Nothing
    If m_result.MemberList.TryGetValue(MemId, pm) Then
      row.SetImage(My.Resources.WaitPicture, False)
      row.SetShowImagePreview(False)
      Try
        Dim docid As Integer = pm.DocId
        Dim res As VelneZa.PatDownload.FirstPageQueryResult = VelneZa.SimpleInterface.GetImageServer().GetFirstPages(New Integer() {docid})
        Dim imagedata As Byte() = Nothing

        ' If several returned pages carry the DocId, the last one wins.
        For Each page As VelneZa.PatDownload.ImagePage In res.Pages
          If page.DocId = docid Then
            imagedata = page.ImageData
          End If
        Next
        If imagedata Is Nothing Then
          row.SetImage(Me.noPictureImage, False)
          row.SetShowImagePreview(False)
        Else
          Using stream As New IO.MemoryStream(imagedata)
            Using img As Image = Image.FromStream(stream)
              Dim img2 As Image = ResultListImage.CreateValidThumbnail(img, 200)
              row.SetImage(img2, True)
              row.SetShowImagePreview(True)
            End Using
          End Using
        End If
        row.ImageLoaded = True
      Catch ex As Exception
        row.SetImage(My.Resources.EmptyPicture, False)
        row.SetShowImagePreview(False)
      End Try
    Else
      ' Keys -99 and -88 get the wait and the empty picture; any other key without a member gets
      ' noPictureImage.
      If MemId = -99 Then
        row.SetImage(My.Resources.WaitPicture, False)
      ElseIf MemId = -88 Then
        row.SetImage(My.Resources.EmptyPicture, False)
      Else
        row.SetImage(Me.noPictureImage, False)
      End If
      row.SetShowImagePreview(False)
    End If
    row.ImageLoaded = True
    row.ImageLoading = False
  End Sub


  ''' <summary>
  ''' From a worker thread, BeginInvoke queues the rebuild without waiting, so exceptions from
  ''' RowsToList are then not caught by this handler.
  ''' </summary>
  Private Sub PatentsToList()
    Try
      If Me.InvokeRequired Then
        Me.BeginInvoke(Sub() RowsToList())
      Else
        Me.RowsToList()
      End If
    Catch ex As Exception
      MsgBox("Error in method PatentsToList: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub

  ''' <summary>
  ''' From a worker thread, Invoke clears the rows on the UI thread and waits for it to finish.
  ''' </summary>
  Private Sub ClearList()
    If Me.InvokeRequired Then
      Invoke(Sub() Me.Rows.Clear())
    Else
      Me.Rows.Clear()
    End If
  End Sub

  ''' <summary>
  ''' True as soon as any family has more than one member; False when all families are single-member
  ''' or there are none.
  ''' </summary>
  Public Function HasFullFamily() As Boolean
    Dim full As Boolean = False
    For Each fam As PatentFamily In PatentList.Values
      If fam.PatentMembers.Count > 1 Then
        full = True
        Exit For
      End If
    Next
    Return full
  End Function

  ''' <summary>
  ''' Rebuilds every row from PatentList. With onePerFam each family contributes only the member
  ''' SetToTopList picks; otherwise it contributes all its members. Members failing the overview
  ''' filter are left out. Afterwards loadListReady fills the drop-downs and starts downloads, the
  ''' stored server sort order is merged into meSorter and applied, and the first row is shown. It
  ''' touches Rows directly, so callers run it on the UI thread.
  ''' </summary>
  Private Sub RowsToList()
    Dim listCount As Long = 0
    Dim idToTopList As SetToTopList = Nothing
    Dim onePerFam As Boolean = MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.onePerFam)
    If onePerFam Then idToTopList = New SetToTopList
    Dim idList As New List(Of Integer)

    Rows.Clear()

    For Each fam As PatentFamily In PatentList.Values
      idList.Clear()

      If onePerFam Then
        ' SetToTopList picks one member of the family, and that member's MemId becomes the row
        ' key.
        idList.Add(idToTopList.Member(fam.PatentMembers).MemId)
      Else
        For Each mem As PatentMember In fam.Values
          idList.Add(mem.MemId)
        Next
      End If

      For Each memId As Integer In idList
        Dim patMem As PatentMember = Nothing
        If Me.GetMember(memId, patMem) Then

          If MeGlob.Glob1.FormOverView.PatentMatchesFilter(patMem) Then
            Dim memrow() As Object = Me.GetMemRow(patMem)
            Me.RowToList(patMem.MemId, memrow)
            listCount += 1
          End If
        Else
          ' Every id taken from a family must exist in MemberList; a missing one aborts the whole
          ' rebuild with an exception.
          Throw New Exception("Getmember failed")
        End If
      Next
    Next

    ' Reports the number of rows after filtering, not the number of members in the result.
    MeGlob.Glob1.FormOverView.UpdateProgressStatus(Me.Rows.Count)
    Me.SetReadStatus(ResultReadStatus.loadListReady)

    Me.SetSortOrder(ServerSortOrder.GetList)
    Me.PerformSort()

    'Selecting and showing first row
    If Me.Rows.Count > 0 Then
      ' An existing selection is kept, but Me_CellClick below still shows row 0, because it works
      ' on the index and not on the selection.
      If Me.SelectedRows.Count = 0 Then Me.Rows.ItemByIndex(0).Selected = True
      Me.Me_CellClick(0, Me.idxRank)
    End If


  End Sub

  ''' <summary>
  ''' Adds a row keyed by member id with the prepared cell values, then styles it: legal-status text
  ''' color, tooltip and icon, red text for incorrect members, the PDF icon, and a full or light
  ''' document-link icon. Task, comment, read-status and subtext cells are then filled from the
  ''' member. Any exception makes it return Nothing; RowsToList counts the row either way.
  ''' </summary>
  Private Function RowToList(ByRef memId As Integer, ByRef row() As Object) As SipResultListRow
    Try
      Dim addRow As SipResultListRow = TryCast(Me.Rows.Add(memId, row), SipResultListRow)

      If Not addRow Is Nothing Then
        addRow.SetShowImage(MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.image))
        addRow.Cells(Me.idxLs).Style.ForeColor = VelneZa.SipPatentMember.GetLsColor(MemberList(memId).LegalStatus)
        addRow.Cells(Me.idxLs).Style.SelectionForeColor = addRow.Cells(Me.idxLs).Style.ForeColor
        addRow.Cells(Me.idxLs).ToolTipText = addRow.Cells(Me.idxLs).Value.ToString
        If MemberList(memId).IsIncorrect Then
          CType(addRow.Cells(Me.idxDocNo), Common.Controls.SipDropDownCell).Style.ForeColor = Color.Red
          CType(addRow.Cells(Me.idxDocNo), Common.Controls.SipDropDownCell).Style.SelectionForeColor = Color.Red
          CType(addRow.Cells(Me.idxDocNo), Common.Controls.SipDropDownCell).ReadOnlyForeColor = Color.Red
          addRow.DefaultCellStyle.ForeColor = Color.Red
        End If

        CType(addRow.Cells(Me.idxLs), Common.Controls.SipImageCell).Image = MeGlob.Glob1.GetLSImage(MemberList(memId).LegalStatus)
        CType(addRow.Cells(Me.idxPdf), Common.Controls.SipImageCell).Image = MeGlob.Glob1.PdfImage
        If MemberList(memId).HasDocLinks Then
          CType(addRow.Cells(Me.idxDocLnk), Common.Controls.SipImageCell).Image = MeGlob.Glob1.DocLnkImage
        Else
          CType(addRow.Cells(Me.idxDocLnk), Common.Controls.SipImageCell).Image = MeGlob.Glob1.DocLnkImageLight
        End If
      End If
      Me.UpdateTaskStatValues(addRow)
      Me.UpdateDocCmtValues(addRow)
      Me.UpdateListMemStat(addRow)
      Me.UpdateRowSubText(addRow)
      Return addRow
    Catch ex As Exception
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Refreshes the task status cells of every row.
  ''' </summary>
  Private Sub UpdateTaskStatValues()
    For Each r As Common.Controls.SipViewRow In Me.Rows
      Me.UpdateTaskStatValues(r)
    Next
  End Sub
  ''' <summary>
  ''' Gives each task status cell the column's colored image when the member's task item has that
  ''' column's status, and the grayed image otherwise, including members with no task item or
  ''' status. Rows keyed -99999 and an empty or missing member list are skipped.
  ''' </summary>
  Private Sub UpdateTaskStatValues(ByVal r As Common.Controls.SipViewRow)
    If r.Key = -99999 Then Exit Sub

    If (Me.MemberList Is Nothing) OrElse (Me.MemberList.Count = 0) Then Exit Sub

    For Each col As DataGridViewColumn In Columns
      If TypeOf col Is ResultListTaskStatColumn Then
        Dim c As ResultListTaskStatColumn = TryCast(col, ResultListTaskStatColumn)
        Dim tsc As Common.Controls.SipImageCell = TryCast(r.Cells(col.Index), Common.Controls.SipImageCell)
        If Not tsc Is Nothing Then
          tsc.ToolTipText = col.ToolTipText
          Dim mem As PatentMember = MemberList(r.Key)
          If c IsNot Nothing Then
            If mem.TaskItem Is Nothing OrElse mem.TaskItem.Stat Is Nothing Then
              tsc.Image = c.GrayedImage
            ElseIf mem.TaskItem.Stat.ID = c.TaskStat.ID Then
              tsc.Image = c.Image
            Else
              tsc.Image = c.GrayedImage
            End If
          End If
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Refreshes the comment status cell of every row.
  ''' </summary>
  Private Sub UpdateDocCmtValues()
    For Each row As SipResultListRow In Rows
      Me.UpdateDocCmtValues(row)
    Next
  End Sub

  ''' <summary>
  ''' Shows the family's highest comment status (GetDocCmtStat with isFam True): the status value
  ''' goes into the cell, its text into the tooltip, and its icon is shrunk to fit 20 by 20 when
  ''' larger. If the resize throws, the original icon is used. With no status the value is 0, and
  ''' the empty status image is shown only when comments are enabled.
  ''' </summary>
  Private Sub UpdateDocCmtValues(ByVal r As SipResultListRow)
    Dim ds As VelneZa.Evaluation.Status.Model = Nothing
    If Me.GetDocCmtStat(r.Key, True, ds) Then
      r.Cells(Me.idxDocCmt).Value = ds.Value

      r.Cells(Me.idxDocCmt).ToolTipText = ds.Text
      Try
        If ds.IconImage.Width > 20 OrElse ds.IconImage.Height > 20 Then
          CType(r.Cells(Me.idxDocCmt), Common.Controls.SipImageCell).Image = Common.Imaging.Graphics.CreateThumbnail(ds.IconImage, 20, 20)
        Else
          CType(r.Cells(Me.idxDocCmt), Common.Controls.SipImageCell).Image = ds.IconImage
        End If


      Catch ex As Exception
        CType(r.Cells(Me.idxDocCmt), Common.Controls.SipImageCell).Image = ds.IconImage
      End Try
    Else
      r.Cells(Me.idxDocCmt).Value = 0
      If INavOptions.ExtendedInterface.AllowCommentFeature Then CType(r.Cells(Me.idxDocCmt), Common.Controls.SipImageCell).Image = Me.emptyStatusImage
    End If
  End Sub
  ''' <summary>
  ''' Reloads the task items of all members for the active task and project, then repaints the task
  ''' status cells. It does nothing for an empty list or the Regular start mode. Each member's
  ''' TaskItem is cleared before the reload, so members missing from the answer end up grayed. The
  ''' repaint goes through Invoke, so the server call itself may run on a worker thread.
  ''' </summary>
  Public Sub UpdateTaskStat()
    Try
      If Me.Rows.Count = 0 Then Exit Sub

      If VelneZa.User.Login.StartMode = User.InavStartType.Regular Then Exit Sub
      If TaskManager.ActiveTask IsNot Nothing Then
        Dim clst As New List(Of Long)
        For Each Mem As SearchArea.PatentMember In Me.MemberList.Values
          clst.Add(Mem.DocId)
          Mem.TaskItem = Nothing
        Next

        Dim itemXml As String = VelneZa.Tasks.Items.ItemManager.GetTaskItemsFromDocStr(TaskManager.ActiveTask.Id, VelneZa.Projects.ProjectManager.ActiveProject.Id, clst.ToArray)

        Me.m_result.InitTaskItems(New Common.Data.XML.Manager(itemXml))

        Invoke(New MethodInvoker(Sub() UpdateTaskStatValues()))
      End If
    Catch ex As Exception
      MsgBox("Error in method UpdateTaskStat: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub
  ''' <summary>
  ''' Fetches comments for all row keys and resets every member's DocStatus first, so members
  ''' without a comment in the answer end up with none. The XML is loaded into the result and the
  ''' comment cells are repainted through Invoke.
  ''' </summary>
  Public Sub UpdateDocCmt()
    Try
      If Me.Rows.Count = 0 Then Exit Sub

      If VelneZa.User.Login.StartMode = User.InavStartType.Regular Then Exit Sub

      Dim doccmtxml As String = VelneZa.Evaluation.DocCmt.GetCommentsForResultXML(Me.GetMemIds)

      For Each mem As SearchArea.PatentMember In Me.MemberList.Values
        mem.DocStatus = Nothing
      Next

      Me.m_result.InitDocComment(New Common.Data.XML.Manager(doccmtxml))
      Invoke(New MethodInvoker(Sub() UpdateDocCmtValues()))

    Catch ex As Exception
      MsgBox("Error in method UpdateDocCmt: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub

  ''' <summary>
  ''' Only SipResultListRow rows get subtext: the title plus the enabled abstract and family
  ''' comment, together with their format sections.
  ''' </summary>
  Private Sub UpdateRowSubText(ByVal r As Common.Controls.SipViewRow)
    If TypeOf r Is SipResultListRow Then
      Dim f() As SIP.TextFormatting.FormatSection = New SIP.TextFormatting.FormatSection() {}
      Dim s As String = GetSubText(r.Key, True, f)
      DirectCast(r, SipResultListRow).SetFormattedSubText(s, f)
    End If
  End Sub
  ''' <summary>
  ''' Rows whose key has no member are left unchanged.
  ''' </summary>
  Private Sub UpdateListMemStat(ByVal r As Common.Controls.SipViewRow)
    Dim m As PatentMember = Nothing
    If Me.GetMember(r.Key, m) Then
      Me.SetMemStatCell(CType(r.Cells(Me.idxReadStat), Common.Controls.SipImageCell), m, m.ReadStat)
    End If
  End Sub
  ''' <summary>
  ''' The icon comes from the read status cache; statuses other than the three named ones get an
  ''' empty tooltip.
  ''' </summary>
  Private Sub SetMemStatCell(ByVal cell As Common.Controls.SipImageCell, ByVal m As PatentMember, ByVal stat As SipPatentMember.ReadStatus)
    cell.Image = Me.GetDocStatImage(stat)
    Dim LblName As String = ""
    Select Case stat
      Case SipPatentMember.ReadStatus.Unread : LblName = LngSelect.My.Resources.strings.unread
      Case SipPatentMember.ReadStatus.Read : LblName = LngSelect.My.Resources.strings.read
      Case SipPatentMember.ReadStatus.NotRelevant : LblName = LngSelect.My.Resources.strings.notRelevant
    End Select
    cell.ToolTipText = LblName
  End Sub
  ''' <summary>
  ''' Updates every member with this DocId that has a row: its HasDocLinks flag, the cell value 1 or
  ''' 0, and the full or light icon. Members without a row are not touched, not even their flag.
  ''' </summary>
  Public Sub UpdateLinkIcon(ByVal docId As Long, ByVal isEnabled As Boolean)
    For Each mem In MemberList.Values
      If mem.DocId = docId Then
        If Rows.ContainsKey(mem.MemId) Then
          Dim cell As Common.Controls.SipImageCell = CType(Rows(mem.MemId).Cells(Me.idxDocLnk), Common.Controls.SipImageCell)
          mem.HasDocLinks = isEnabled
          cell.Value = Convert.ToInt32(IIf(isEnabled, 1, 0))
          cell.Image = CType(IIf(isEnabled, MeGlob.Glob1.DocLnkImage, MeGlob.Glob1.DocLnkImageLight), Image)
        End If
      End If
    Next
  End Sub
#Region " Document Comments "
  ''' <summary>
  ''' Stores the member's new comment status and the family's new maximum, then repaints the
  ''' member's row if it has one. The row shows the family maximum, while the member's own status is
  ''' what AddDropDownItem uses for drop-down icons.
  ''' </summary>
  Public Sub OnAddOrChangedDocComment(ByVal memId As Integer, ByVal newDocStatus As Evaluation.Status.Model, ByVal FamMaxCmtStatus As Evaluation.Status.Model)

    Dim patMem As PatentMember = Nothing
    If GetMember(memId, patMem) Then

      Dim patFam As PatentFamily = PatentList(patMem.FamId)
      If patMem.DocStatus IsNot Nothing Then
        patFam.Member(memId).DocStatus = newDocStatus
      Else
        patMem.DocStatus = newDocStatus
      End If

      patFam.FamMaxDocStatus = FamMaxCmtStatus



      If Rows.ContainsKey(patMem.MemId) Then
        UpdateDocCmtValues(CType(Rows(patMem.MemId), SipResultListRow))
      End If
    End If
  End Sub

  ''' <summary>
  ''' Returns True and sets outStat only for a status whose Id is above 0. With isFam the family's
  ''' maximum status is used, otherwise the member's own. Unknown members, missing statuses and Ids
  ''' of 0 or below return False and leave outStat unchanged.
  ''' </summary>
  Public Function GetDocCmtStat(ByVal memId As Integer, ByVal isFam As Boolean, ByRef outStat As Evaluation.Status.Model) As Boolean
    If Not MemberList.ContainsKey(memId) Then Return False

    If isFam Then
      Dim patFam As PatentFamily = PatentList(MemberList(memId).FamId)
      If patFam.FamMaxDocStatus Is Nothing Then Return False
      If patFam.FamMaxDocStatus.Id > 0 Then
        outStat = patFam.FamMaxDocStatus
        Return True
      Else
        Return False
      End If
    Else
      If MemberList(memId).DocStatus IsNot Nothing Then
        If MemberList(memId).DocStatus.Id > 0 Then
          outStat = MemberList(memId).DocStatus
          Return True
        Else
          Return False
        End If
      Else
        Return False
      End If
    End If
  End Function


#End Region
  ''' <summary>
  ''' Stores the status on the member and redraws that member's row icon; unknown member ids are
  ''' ignored.
  ''' </summary>
  Public Sub SetMemStat(ByVal memId As Integer, ByVal stat As Integer)
    Dim patMem As PatentMember = Nothing
    If Me.GetMember(memId, patMem) Then
      patMem.ReadStat = CType(stat, SipPatentMember.ReadStatus)
      Me.UpdateListMemStat(Me.Rows(patMem.MemId))
    End If
  End Sub


  ''' <summary>
  ''' Builds one value per current column, each at its column's index, so columns added later also
  ''' get slots. Document numbers join CC, DocNo and KD with spaces; for example US, 123 and B2 give
  ''' "US 123 B2".
  ''' </summary>
  Private Function GetMemRow(ByRef inPatMem As PatentMember) As Object()

    Dim row() As Object = New Object() {}
    Array.Resize(row, Columns.Count)

    row(idxDocNo) = inPatMem.CC & " " & inPatMem.DocNo & " " & inPatMem.KD
    row(idxApp) = inPatMem.Applicant
    row(idxInv) = inPatMem.Inventor
    row(idxDocLnk) = IIf(inPatMem.HasDocLinks, 1, 0)
    row(idxAppNo) = inPatMem.AppNo
    ' A SgtLmod equal to the OLE Automation zero date means no assignment, so both assignment
    ' cells stay empty.
    If inPatMem.SgtLmod.ToOADate <> 0 Then
      row(idxFamSgtUsr) = inPatMem.SgtLmodUsr.Name
      row(idxFamSgt) = inPatMem.SgtLmod.ToString("yyyy-MM-dd")
    Else
      row(idxFamSgtUsr) = ""
      row(idxFamSgt) = ""
    End If

    If inPatMem.LegalStatus = LSType.NotSet Then
      row(idxLs) = ""
    Else
      row(idxLs) = VelneZa.SipPatentMember.GetLsName(inPatMem.LegalStatus)
    End If

    ' Rank -1, which the message row uses, leaves the rank cell empty.
    If inPatMem.Rank > -1 Then
      row(idxRank) = inPatMem.Rank.ToString
    Else
      row(idxRank) = ""
    End If

    row(idxFiled) = GetDateStr(inPatMem.Filed)
    row(idxPublished) = GetDateStr(inPatMem.Published)
    row(idxGranted) = GetDateStr(inPatMem.Granted)
    row(idxPrio) = GetDateStr(inPatMem.Prio)


    row(idxCitationFrw) = inPatMem.CitFrwCnt

    ' Additional field values go only into columns registered under their field id; all other
    ' values are dropped.
    For Each dat As AdditionalFieldData In inPatMem.AddFldData
      If colKeyIdxList.ContainsKey(dat.FldId) Then
        Dim idx As Integer = colKeyIdxList(dat.FldId)
        row(idx) = dat.Value
      End If

    Next


    Return row
  End Function

  ''' <summary>
  ''' Builds a comparable value for one member from the field behind m_ColKey, in that key's current
  ''' direction. The key is resolved to a column index and matched against the idx fields in order,
  ''' so the first matching case wins. Keys matching no fixed column compare by the additional field
  ''' whose FldId equals the key, or by an empty string. Before any header click the key is -1,
  ''' which gives every member an empty string. Any exception falls back to rank, ascending.
  ''' </summary>
  Public Function GetPatentMemberCompareValue(ByVal PatMem As SearchArea.PatentMember) As PatentMemberCompareValue
    Dim cmpValue As PatentMemberCompareValue = Nothing
    Try
      'Sort When clicking on Column
      Dim sortDir As SortOrder = meSorter.GetSortOrder(m_ColKey)
      Dim colIdx As Integer = Me.GetSortColumnIdx(m_ColKey)

      Dim cmp As String = ""
      Dim idx As Integer = 0
      Dim cmpDate As Date = Nothing

      Select Case colIdx
        Case Me.idxRank
          ' Negative ranks compare as 0.
          If PatMem.Rank > -1 Then
            idx = PatMem.Rank
          Else
            idx = 0
          End If
          cmpValue = New PatentMemberCompareValue(idx, sortDir)
        Case Me.idxReadStat
          cmpValue = New PatentMemberCompareValue(CInt(PatMem.ReadStat), sortDir)
        Case Me.idxDocCmt
          Dim ds As Evaluation.Status.Model = Nothing
          If Me.GetDocCmtStat(PatMem.MemId, True, ds) Then
            cmpValue = New PatentMemberCompareValue(ds.Value, sortDir)
          Else
            cmpValue = New PatentMemberCompareValue(0, sortDir)
          End If
        Case Me.idxDocNo
          cmp = PatMem.CC & " " & PatMem.DocNo & " " & PatMem.KD
          cmpValue = New PatentMemberCompareValue(cmp, sortDir)
        Case Me.idxFiled
          cmpValue = New PatentMemberCompareValue(PatMem.Filed, sortDir)
        Case Me.idxApp
          cmpValue = New PatentMemberCompareValue(PatMem.Applicant, sortDir)
        Case Me.idxInv
          cmpValue = New PatentMemberCompareValue(PatMem.Inventor, sortDir)
        Case Me.idxLs
          idx = PatMem.LegalStatus
          cmpValue = New PatentMemberCompareValue(idx, sortDir)
        Case Me.idxDocLnk
          cmpValue = New PatentMemberCompareValue(PatMem.HasDocLinks, sortDir)
        Case Me.idxTitle
          cmpValue = New PatentMemberCompareValue(PatMem.Title, sortDir)
        Case Me.idxAppNo
          cmpValue = New PatentMemberCompareValue(PatMem.AppNo, sortDir)
        Case Me.idxFamSgtUsr
          If PatMem.SgtLmod.ToOADate <> 0 Then
            cmp = PatMem.SgtLmodUsr.Name
          Else
            cmp = ""
          End If
          cmpValue = New PatentMemberCompareValue(cmp, sortDir)
        Case Me.idxFamSgt
          If PatMem.SgtLmod.ToOADate <> 0 Then
            cmp = PatMem.SgtLmod.ToString("yyyy-MM-dd")
          Else
            cmp = ""
          End If
          cmpValue = New PatentMemberCompareValue(cmp, sortDir)
        Case Me.idxPublished
          cmpValue = New PatentMemberCompareValue(PatMem.Published, sortDir)
        Case Me.idxGranted
          cmpValue = New PatentMemberCompareValue(PatMem.Granted, sortDir)
        Case Me.idxPrio
          cmpValue = New PatentMemberCompareValue(PatMem.Prio, sortDir)
        Case Me.idxCitationFrw
          idx = CInt(PatMem.CitFrwCnt)
          cmpValue = New PatentMemberCompareValue(idx, sortDir)
        Case Else
          cmp = ""
          If colKeyIdxList.ContainsKey(m_ColKey) Then
            For Each addInFld As AdditionalFieldData In PatMem.AddFldData
              If addInFld.FldId = m_ColKey Then
                cmp = addInFld.Value
                Exit For
              End If
            Next
          End If
          cmpValue = New PatentMemberCompareValue(cmp, sortDir)
      End Select
    Catch ex As Exception
      cmpValue = New PatentMemberCompareValue(CInt(PatMem.Rank), SortOrder.Ascending)
    End Try
    Return cmpValue
  End Function

  ''' <summary>
  ''' Formats as yyyy-MM-dd. Dates not after the threshold in the code, such as the default Date
  ''' value, and the OLE Automation zero date both render as "-".
  ''' </summary>
  Private Function GetDateStr(ByVal d As Date) As String
    Dim res As String = ""
    If d > New Date(1099, 1, 1) Then
      res = d.ToString("yyyy-MM-dd")
    Else
      res = "-"
    End If
    If d.ToString("yyyy-MM-dd") = "1899-12-30" Then res = "-"
    Return res
  End Function

  ''' <summary>
  ''' Writes a value only when its row exists and its field id has a registered column; other
  ''' entries are skipped.
  ''' </summary>
  Public Sub SetAddFldValues(addFldData As AdditionalFieldDataList)
    For Each dat As AdditionalFieldData In addFldData
      If colKeyIdxList.ContainsKey(dat.FldId) Then
        If Rows.ContainsKey(dat.MemId) Then
          Dim idx As Integer = colKeyIdxList(dat.FldId)
          Rows(dat.MemId).Cells(idx).Value = dat.Value
        End If
      End If

    Next
  End Sub


  ''' <summary>
  ''' Read status icons by status value, filled through AddReadStatImage.
  ''' </summary>
  Private readStatImageList As New Dictionary(Of Integer, Image)
  ''' <summary>
  ''' Falls back to the image under key 0, so key 0 must be registered before an unregistered status
  ''' is drawn, or the lookup throws.
  ''' </summary>
  Private Function GetDocStatImage(ByVal stat As VelneZa.SipPatentMember.ReadStatus) As Image
    If readStatImageList.ContainsKey(stat) Then
      Return readStatImageList(stat)
    Else
      Return readStatImageList(0)
    End If
  End Function
  ''' <summary>
  ''' Keeps the first image registered for a key and ignores later ones.
  ''' </summary>
  Public Sub AddReadStatImage(ByVal key As Integer, ByVal inImage As Image)
    If Not readStatImageList.ContainsKey(key) Then
      readStatImageList.Add(key, inImage)
    End If
  End Sub


#Region " DropDown "
  ''' <summary>
  ''' From a worker thread, Invoke fills the drop-downs on the UI thread and waits.
  ''' </summary>
  Private Sub SetDropDownItems()
    If Me.InvokeRequired Then
      Invoke(New MethodInvoker(Sub() INVOKE_SetDropDownItems()))
    Else
      INVOKE_SetDropDownItems()
    End If
  End Sub
  ''' <summary>
  ''' Every row's document number cell must be a SipDropDownCell, or this throws. With onePerFam
  ''' each cell lists the other family members and is editable only when there are any; otherwise
  ''' every cell is read-only. The handler is removed before it is added, so repeated calls leave
  ''' one subscription per cell.
  ''' </summary>
  Private Sub INVOKE_SetDropDownItems()
    Dim cell As Common.Controls.SipDropDownCell
    For Each row As Common.Controls.SipViewRow In Rows
      cell = TryCast(row.Cells(Me.idxDocNo), Common.Controls.SipDropDownCell)

      If cell Is Nothing Then Throw New NullReferenceException()

      If MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.onePerFam) Then
        AddDropDownItems(row.Key, cell)
        If cell.Items.Count < 1 Then
          CType(cell, Common.Controls.SipDropDownCell).ReadOnly = True
        Else
          CType(cell, Common.Controls.SipDropDownCell).ReadOnly = False
        End If
      Else
        CType(cell, Common.Controls.SipDropDownCell).ReadOnly = True
      End If
      RemoveHandler cell.ItemSelected, AddressOf DropDownCell_ItemSelected
      AddHandler cell.ItemSelected, AddressOf DropDownCell_ItemSelected
    Next
  End Sub

  ''' <summary>
  ''' Keys without a member in the current result are ignored.
  ''' </summary>
  Private Sub DropDownCell_ItemSelected(ByVal sender As Common.Controls.SipDropDownCell, ByVal key As Integer)
    If MemberList.ContainsKey(key) Then
      Dim selMem As PatentMember = MemberList(key)
      If selMem IsNot Nothing Then
        Me.SetMember(sender, selMem)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Turns a one-per-family row into the chosen sibling. The row key becomes the sibling's member
  ''' id, and every member-based cell, icon, comment, read status and subtext is rewritten. The
  ''' image is reset and reloaded, the patent view switches to the row, and the drop-down swaps
  ''' entries: the chosen member is removed and the previous one added.
  ''' </summary>
  Private Sub SetMember(ByVal inCell As Common.Controls.SipDropDownCell, ByVal selMember As PatentMember)
    Dim oldRow As SipResultListRow = CType(inCell.OwningRow, SipResultListRow)
    Dim oldMember As PatentMember = MemberList(oldRow.Key)
    oldRow.Key = selMember.MemId

    oldRow.Cells(idxDocNo).Value = selMember.CC & " " & selMember.DocNo & " " & selMember.KD
    oldRow.Cells(idxApp).Value = selMember.Applicant
    oldRow.Cells(idxInv).Value = selMember.Inventor
    oldRow.Cells(idxFiled).Value = selMember.Filed.ToString("yyyy-MM-dd")
    oldRow.Cells(idxDocLnk).Value = IIf(selMember.HasDocLinks, 1, 0)
    If selMember.HasDocLinks Then
      CType(oldRow.Cells(idxDocLnk), Common.Controls.SipImageCell).Image = MeGlob.Glob1.DocLnkImage
    Else
      CType(oldRow.Cells(idxDocLnk), Common.Controls.SipImageCell).Image = MeGlob.Glob1.DocLnkImageLight
    End If
    oldRow.Cells(idxAppNo).Value = selMember.AppNo
    If selMember.SgtLmod.ToOADate <> 0 Then
      oldRow.Cells(idxFamSgtUsr).Value = selMember.SgtLmodUsr.Name
      oldRow.Cells(idxFamSgt).Value = selMember.SgtLmod.ToString("yyyy-MM-dd")
    Else
      oldRow.Cells(idxFamSgtUsr).Value = ""
      oldRow.Cells(idxFamSgt).Value = ""
    End If
    If selMember.LegalStatus = LSType.NotSet Then
      oldRow.Cells(idxLs).Value = ""
    Else
      oldRow.Cells(idxLs).Value = VelneZa.SipPatentMember.GetLsName(selMember.LegalStatus)
    End If
    oldRow.Cells(idxLs).Style.ForeColor = VelneZa.SipPatentMember.GetLsColor(selMember.LegalStatus)
    oldRow.Cells(idxLs).Style.SelectionForeColor = oldRow.Cells(idxLs).Style.ForeColor
    oldRow.Cells(idxLs).ToolTipText = oldRow.Cells(idxLs).Value.ToString
    CType(oldRow.Cells(idxLs), Common.Controls.SipImageCell).Image = MeGlob.Glob1.GetLSImage(selMember.LegalStatus)
    If selMember.Rank > -1 Then
      oldRow.Cells(idxRank).Value = selMember.Rank.ToString
    Else
      oldRow.Cells(idxRank).Value = ""
    End If

    oldRow.Cells(idxCitationFrw).Value = selMember.CitFrwCnt


    oldRow.Cells(idxFiled).Value = GetDateStr(selMember.Filed)
    oldRow.Cells(idxPublished).Value = GetDateStr(selMember.Published)
    oldRow.Cells(idxGranted).Value = GetDateStr(selMember.Granted)
    oldRow.Cells(idxPrio).Value = GetDateStr(selMember.Prio)

    For Each dat As AdditionalFieldData In selMember.AddFldData
      If colKeyIdxList.ContainsKey(dat.FldId) Then
        Dim idx As Integer = colKeyIdxList(dat.FldId)
        oldRow.Cells(idx).Value = dat.Value
      End If
    Next

    Me.UpdateDocCmtValues(oldRow)

    Me.UpdateListMemStat(oldRow)

    Me.UpdateRowSubText(oldRow)


    oldRow.ClearImage()
    ' Runs on the calling thread rather than on a worker, so the image server call blocks it until
    ' the thumbnail is set.
    Me.SetImage(oldRow)

    Me.ShowPatentData(oldRow)
    StartDownloadData(DownloadMemberDataOptions.visible)

    'Change dropdownitems
    Me.RemDropDownItem(inCell, selMember.MemId)
    Me.AddDropDownItem(inCell, oldMember)

  End Sub

  ''' <summary>
  ''' Lists the family members other than memId, looking at no more than the first 100 members of
  ''' the family. The row's own member counts toward those 100, so a large family yields 99 or 100
  ''' items. The family id comes from GetFamFromMem, which gives 0 for an unknown member.
  ''' </summary>
  Private Sub AddDropDownItems(ByVal memId As Integer, ByRef dropDownCell As Common.Controls.SipDropDownCell)
    Dim pf As PatentFamily = PatentList(Me.GetFamFromMem(memId))
    Dim i As Integer = 0
    If Not pf Is Nothing Then
      For Each mem As PatentMember In pf.Values
        If i = 100 Then Exit For
        If mem.MemId <> memId Then
          AddDropDownItem(dropDownCell, mem)
        End If
        i += 1
      Next
    End If
  End Sub

  ''' <summary>
  ''' Items are named by member id text, as AddDropDownItem names them.
  ''' </summary>
  Private Sub RemDropDownItem(ByVal inCell As Common.Controls.SipDropDownCell, ByVal memId As Long)
    inCell.Items.RemoveByKey(memId.ToString)
  End Sub

  ''' <summary>
  ''' Uses the member's own comment icon, not the family maximum, and turns on the image margin once
  ''' any item has an icon.
  ''' </summary>
  Private Sub AddDropDownItem(ByVal inCell As Common.Controls.SipDropDownCell, ByVal inMember As PatentMember)
    inCell.Items.Add(inMember.CC & " " & inMember.DocNo & " " & inMember.KD).Name = inMember.MemId.ToString
    Dim ds As Evaluation.Status.Model = Nothing
    If GetDocCmtStat(inMember.MemId, False, ds) Then
      CType(inCell.DropDownMenu, ToolStripDropDownMenu).ShowImageMargin = True
      inCell.Items(inMember.MemId.ToString).Image = ds.IconImage
    End If

  End Sub


#End Region

  ''' <summary>
  ''' TryGetValue sets outMem to Nothing when the id is unknown.
  ''' </summary>
  Public Function GetMember(ByVal memId As Integer, ByRef outMem As PatentMember) As Boolean
    Return MemberList.TryGetValue(memId, outMem)
  End Function

  ''' <summary>
  ''' Returns 0 for an unknown member, because Nothing converts to 0 for an Integer result.
  ''' </summary>
  Public Function GetFamFromMem(ByVal inMemId As Integer) As Integer
    If Not MemberList.ContainsKey(inMemId) Then Return Nothing

    Dim m As PatentMember = MemberList(inMemId)
    If m Is Nothing Then
      Return Nothing
    Else
      Return m.FamId
    End If
  End Function

  Public Function IsIncorrect(ByVal memId As Integer) As Boolean
    Dim inc As Boolean = False
    If MemberList.ContainsKey(memId) Then
      inc = MemberList(memId).IsIncorrect
    End If
    Return inc
  End Function

  ''' <summary>
  ''' Prefers a non-empty entry in the result's TitleList and falls back to the member's Title. An
  ''' id found in neither returns Nothing, because the failed TryGetValue overwrites the initial
  ''' empty string.
  ''' </summary>
  Public Function GetTitle(ByVal memId As Integer) As String
    Dim title As String = ""
    Dim found As Boolean = False
    If Me.m_result.TitleList.TryGetValue(memId, title) Then
      If Not String.IsNullOrEmpty(title) Then found = True
    End If
    If Not found Then
      Dim pm As PatentMember = Nothing
      If Me.MemberList.TryGetValue(memId, pm) Then title = pm.Title
    End If
    Return title
  End Function

  ''' <summary>
  ''' The subtext includes the title only when bWithTitle is True; the RTF comes from
  ''' MarkSearchWords.
  ''' </summary>
  Public Function GetSubTextRtf(ByVal memId As Integer, ByVal bWithTitle As Boolean) As String
    Dim subText As String = GetSubText(memId, bWithTitle)
    Return MarkSearchWords(subText)
  End Function

  ''' <summary>
  ''' A new SearchFormattedText is created on each call, and its results are cleared and a new
  ''' search is flagged before GetRtf, so no state from earlier calls carries over.
  ''' </summary>
  Private Function MarkSearchWords(ByRef inText As String) As String

    Dim rtf As String = ""

    Dim SearchText As New SIP.TextHighlighting.SearchFormattedText()
    If Not SearchText Is Nothing Then
      SearchText.Text = inText
      SearchText.ClearResults(True)
      SearchText.NeedResearch = True

      rtf = SearchText.GetRtf()
    End If
    If rtf.Length = 0 Then
      rtf = ""
    End If
    Return rtf
  End Function
  Public Function GetSubText(ByVal memId As Integer, ByVal bWithTitle As Boolean) As String
    Dim f() As SIP.TextFormatting.FormatSection = New SIP.TextFormatting.FormatSection() {}
    Return GetSubText(memId, bWithTitle, f)
  End Function
  ''' <summary>
  ''' Missing abstract or family comment entries leave Nothing, which the builder below treats as
  ''' empty.
  ''' </summary>
  Public Function GetSubText(ByVal memId As Integer, ByVal bWithTitle As Boolean, ByRef outF() As SIP.TextFormatting.FormatSection) As String
    Dim tit As String = ""
    Dim Abstract As String = ""
    Dim fam As VelneZa.DocDataDownload.CommentValue = Nothing
    Me.m_result.AbstractList.TryGetValue(memId, Abstract)
    Me.m_result.FamCmtList.TryGetValue(memId, fam)
    If bWithTitle Then
      tit = Me.GetTitle(memId)
    End If

    Dim s As String = ""
    If Not fam Is Nothing Then s = fam.Comment

    Return GetSubText(tit, Abstract, s, outF)
  End Function


  ''' <summary>
  ''' Joins title, abstract and family comment, with two line breaks between parts, and records a
  ''' FormatSection for each run. The title is bold at height 18. Of each pair of separator breaks,
  ''' the first gets line space 250 and the second 50, both at height 9. A trailing break of height
  ''' 1 closes the text. The abstract and comment texts themselves get no section. Any exception
  ''' returns "" along with the sections built so far.
  ''' </summary>
  Public Function GetSubText(ByVal tit As String, ByVal abst As String, ByVal famCmt As String, ByRef outF() As SIP.TextFormatting.FormatSection) As String

    Dim lstFormatSection As New List(Of SIP.TextFormatting.FormatSection)()

    Dim text As String = ""
    Dim ls As Integer = 250
    Dim lsBold As Integer = 18
    Dim lsFm As Integer = 50
    Dim lsFmBold As Integer = 9

    Dim lstFormat As New List(Of SIP.TextFormatting.FormatSection)
    Try
      Dim bContents As Boolean = False
      Dim bAbstract As Boolean = False
      Dim bFamCmt As Boolean = False
      Dim bMultiContent As Boolean = False
      If Not String.IsNullOrEmpty(abst) And MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.Abstract) Then
        bAbstract = True
      End If
      If Not String.IsNullOrEmpty(famCmt) And MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.FamCmt) Then
        bFamCmt = True
      End If
      If Not String.IsNullOrEmpty(tit) Then
        bContents = True
      End If
      If bContents Then
        lstFormat.Add(CreateFormatSection(0, tit.Length, True, 0, lsBold))
        text &= tit
        bMultiContent = True
      End If

      ' bMultiContent puts separators only between parts, never before the first. Example with
      ' Windows two-character breaks: title "Pump" and abstract "Valve" give sections at 0 (4
      ' long), 4 (2), 6 (2) and the trailing one at 13 (2).
      If bAbstract Then
        If bMultiContent Then
          Dim newline As String = Environment.NewLine
          lstFormat.Add(CreateFormatSection(text.Length, newline.Length, False, ls, lsFmBold))
          text &= newline
          lstFormat.Add(CreateFormatSection(text.Length, newline.Length, False, lsFm, lsFmBold))
          text &= newline
        End If
        text &= abst
        bMultiContent = True
      End If

      If bFamCmt Then
        If bMultiContent Then
          Dim newline As String = Environment.NewLine
          lstFormat.Add(CreateFormatSection(text.Length, newline.Length, False, ls, lsFmBold))
          text &= newline
          lstFormat.Add(CreateFormatSection(text.Length, newline.Length, False, lsFm, lsFmBold))
          text &= newline
        End If
        text &= famCmt
        bMultiContent = True
      End If

      ' add last dummy part
      lstFormat.Add(CreateFormatSection(text.Length, Environment.NewLine.Length, False, ls, 1))
      text &= Environment.NewLine

    Catch ex As Exception
      text = ""
    End Try
    outF = lstFormat.ToArray
    Return text
  End Function

  ''' <summary>
  ''' Wraps the values in a visible section with MayRaiseEvent off; ls is the line space and fs the
  ''' height.
  ''' </summary>
  Private Function CreateFormatSection(ByVal iStart As Integer, ByVal iLength As Integer, ByVal bBold As Boolean, ByVal ls As Integer, ByVal fs As Integer) As SIP.TextFormatting.FormatSection
    Dim sec As New SIP.TextFormatting.FormatSection()
    With sec
      .Style.MayRaiseEvent = False
      .Style.Bold = bBold
      .Style.LineSpace = ls
      .Style.Height = fs
      .Start = iStart
      .Lenght = iLength
      .Visible = True
    End With
    Return sec
  End Function

  ''' <summary>
  ''' The argument is not read; RowsToList reads the one-per-family option from the overview form.
  ''' </summary>
  Public Sub SetOnePerFam(ByVal inValue As Boolean)
    Me.PatentsToList()
  End Sub


  Public Sub ReShowList()
    Me.PatentsToList()
  End Sub

  ''' <summary>
  ''' Reverse lookup in colKeyIdxList that returns -1 when no key maps to idx; if two keys share an
  ''' index, the first in dictionary order wins.
  ''' </summary>
  Public Function GetColKey(ByVal idx As Integer) As Integer
    Dim key As Integer = -1
    For Each kvp As KeyValuePair(Of Integer, Integer) In colKeyIdxList
      If kvp.Value = idx Then
        key = kvp.Key
        Exit For
      End If
    Next
    Return key
  End Function
  ''' <summary>
  ''' Ctrl+C copies the selected rows.
  ''' </summary>
  Private Sub ctrlDwnldLst_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    If e.Control And e.KeyValue = Keys.C Then
      Me.CopySelectedRows()
    End If
  End Sub
  ''' <summary>
  ''' Abstracts and comments are requested for every row; images still only for displayed rows, as
  ''' GetNextMemberList handles them.
  ''' </summary>
  Public Sub LoadAllRowData()
    Me.GetNextMemberList(1000000, DownloadMemberDataOptions.all)
    meIsLoading = False
  End Sub

  ''' <summary>
  ''' Copies all rows as tab-separated text: a header line of the selection's captions, then one
  ''' line per row with the cells at the selection's column indexes, in dictionary order. The last
  ''' value of each line ends with a newline instead of a tab; two columns give "DocNo", tab,
  ''' "Filed", newline. Clipboard calls run through Invoke on the UI thread. A cell without a value
  ''' throws, and the message box shows the error.
  ''' </summary>
  Public Sub CopyAllRows(ByVal copySelection As Dictionary(Of Integer, String))
    Dim listSorts As Long() = New Long() {}

    Dim AbstractIdList As Long() = New Long() {}
    Dim withFamCmt As Long() = New Long() {}
    Dim withoutFamCmt As Long() = New Long() {}

    Dim d As String = vbTab

    Dim withAbstract As Boolean = MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.Abstract)
    Dim withFamCm As Boolean = MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.FamCmt)

    Try
      Dim sw As New System.Text.StringBuilder

      Dim i As Integer = 1
      d = vbTab
      For Each sel As String In copySelection.Values
        If i = copySelection.Count Then d = Environment.NewLine
        sw.Append(sel & d)
        i += 1
      Next

      For Each row As Common.Controls.SipViewRow In Me.Rows
        i = 1
        d = vbTab
        For Each col As Integer In copySelection.Keys
          If i = copySelection.Count Then d = Environment.NewLine
          sw.Append(row.Cells(col).Value.ToString & d)
          i += 1
        Next
      Next

      Invoke(New MethodInvoker(Sub() Clipboard.Clear()))

      Invoke(New MethodInvoker(Sub() Clipboard.SetText(sw.ToString, TextDataFormat.Text)))

      System.Windows.MessageBox.Show(String.Format(Rows.Count.ToString & " " & LngSelect.LocalisationDb.GetLng(7181)), Application.ProductName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' RowToDownload compares these by equality, so a combined value matches none of them.
  ''' </summary>
  Public Enum DownloadMemberDataOptions
    all = 1
    visible = 2
    selected = 4
  End Enum

  ''' <summary>
  ''' With image, abstract and family comment all off, the selected rows go to the clipboard as
  ''' tab-separated plain text with a fixed header and the title from GetTitle. Otherwise they go as
  ''' RTF from OverallViewRtfCreator. Above 50 selected rows the user is offered an RTF file
  ''' instead, and declining copies nothing.
  ''' </summary>
  Public Sub CopySelectedRows()
    Dim rtf As String = ""
    Dim listSorts As Long() = New Long() {}

    Dim AbstractIdList As Long() = New Long() {}
    Dim withFamCmt As Long() = New Long() {}
    Dim withoutFamCmt As Long() = New Long() {}
    Dim withImage As Boolean = MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.image)
    Dim withAbstract As Boolean = MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.Abstract)
    Dim withFamCm As Boolean = MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.FamCmt)

    If Not (withImage Or withAbstract Or withFamCm) Then
      Try
        Dim sw As New System.Text.StringBuilder
        sw.Append("DocNo" & vbTab & "Title" & vbTab & "Filed" & vbTab & "Applicant" & vbTab & "Erfinder" & Environment.NewLine)
        For Each row As Common.Controls.SipViewRow In Me.SelectedRows()
          sw.Append(row.Cells(Me.idxDocNo).Value.ToString() & vbTab & Me.GetTitle(row.Key) & vbTab & row.Cells(Me.idxFiled).Value.ToString() & vbTab & row.Cells(Me.idxApp).Value.ToString() & vbTab & row.Cells(Me.idxInv).Value.ToString() & Environment.NewLine)
        Next
        Invoke(New MethodInvoker(Sub() Clipboard.Clear()))
        Invoke(New MethodInvoker(Sub() Clipboard.SetText(sw.ToString, TextDataFormat.Text)))

      Catch ex As Exception
        MsgBox(ex.Message)
      End Try
    Else

      ' A set copyRowsAfterLoad marks the repeated call after a deferred download, so the download
      ' step is skipped; the flag is cleared just below.
      If Not copyRowsAfterLoad Then
        Me.GetNextMemberList(1000000, DownloadMemberDataOptions.selected)

        If listSorts.Length > 0 Or AbstractIdList.Length > 0 Or withFamCmt.Length > 0 Or withoutFamCmt.Length > 0 Then
          If MsgBox("Not all abstracts/images are loaded for selected patents, would you like to download abstracts/images?", MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.Yes Then
            StartDownloadData(DownloadMemberDataOptions.selected)
            copyRowsAfterLoad = True
            Exit Sub
          End If
        End If
      End If

      copyRowsAfterLoad = False

      If Me.SelectedRows.Count > 50 Then
        If MsgBox("The amount of selected patents is too big, do you want to export data to an rtf-file?", MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.Yes Then
          Invoke(New MethodInvoker(Sub() SaveListRtfToFile()))
          Exit Sub
        End If
      Else
        rtf = OverallViewRtfCreator.GetRtf(Me, MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.image), Me.SelectedRows, False)

        If rtf.Trim.Length > 0 Then

          Invoke(New MethodInvoker(Sub() Clipboard.Clear()))

          Invoke(New MethodInvoker(Sub() Clipboard.SetText(rtf, TextDataFormat.Rtf)))
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Writes the same RTF the clipboard copy uses. A cancelled dialog writes nothing, and write
  ''' errors are shown in a message box.
  ''' </summary>
  Private Sub SaveListRtfToFile()
    Dim sfd As New SaveFileDialog()
    sfd.DefaultExt = ".rtf"
    sfd.Filter = "RTF-File | *.rtf"
    If sfd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
      Try
        System.IO.File.WriteAllText(sfd.FileName, OverallViewRtfCreator.GetRtf(Me, MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.image), Me.SelectedRows, False))
      Catch ex As Exception
        MsgBox("Error saving rtf-file, reason: " & Environment.NewLine & ex.Message, MsgBoxStyle.Exclamation)
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Continues work that waited for downloads: first a deferred copy, then a full load.
  ''' </summary>
  Private Sub PatentDataLoadReady()
    If copyRowsAfterLoad Then CopySelectedRows()
    If meIsLoading Then LoadAllRowData()
  End Sub


  ''' <summary>
  ''' Replaces the drag data with one DataObject. It carries the selected member ids under the
  ''' format "memIdList", the selected rows as RTF, and every format of the link data SipShortCut
  ''' builds from each row's document number and member id. Only Move is allowed. On error a message
  ''' is shown and data stays as it was.
  ''' </summary>
  Private Sub ctrlDwnldLst_PreDragDrop(ByRef data As System.Windows.Forms.DataObject, ByRef allowedEffects As System.Windows.Forms.DragDropEffects, ByVal control As Boolean, ByVal shift As Boolean, ByVal alt As Boolean) Handles Me.PreDragDrop
    Try
      Dim shortCutList() As SipShortCut.SipShortCutItem = New SipShortCut.SipShortCutItem() {}
      Dim memIdList() As Integer = New Integer() {}
      Dim idx As Integer = 0
      Dim listData As New System.Windows.Forms.DataObject()

      allowedEffects = DragDropEffects.Move
      For Each row As Common.Controls.SipViewRow In Me.SelectedRows

        Array.Resize(shortCutList, idx + 1)
        Array.Resize(memIdList, idx + 1)

        shortCutList(idx).name = row.Cells(Me.idxDocNo).Value.ToString
        shortCutList(idx).destination = "http://www.patentviewer.example/13_Data/PatentViewer.aspx?typ=1&ff=&m=" & row.Key.ToString
        memIdList(idx) = row.Key
        idx += 1
      Next

      listData.SetData("memIdList", memIdList)

      listData.SetText(OverallViewRtfCreator.GetRtf(Me, MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.image), Me.SelectedRows, False), TextDataFormat.Rtf)

      Dim dat As DataObject = SipShortCut.GetMultipleLinkData(shortCutList)
      CopyDataObjectData(listData, dat)

      data = listData
    Catch ex As Exception
      MsgBox("Error in handler ctrlDwnldLst.PreDragDrop: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub
  ''' <summary>
  ''' Copies every format the source offers, including ones it can convert to, into the target.
  ''' </summary>
  Private Sub CopyDataObjectData(ByVal tarObj As DataObject, ByVal srcObj As DataObject)
    For Each format As String In srcObj.GetFormats(True)
      tarObj.SetData(format, srcObj.GetData(format))
    Next
  End Sub
  Public Sub HideImagePreview()
    imgPreView.Hide()
  End Sub
  ''' <summary>
  ''' Shows whatever image the row holds at that moment, which may still be the wait picture.
  ''' </summary>
  Public Sub ShowImagePreview(ByVal memId As Integer)
    Dim row As SipResultListRow = CType(Me.Rows(memId), SipResultListRow)

    imgPreView.Show(row.GetImage)
  End Sub

  ''' <summary>
  ''' A click on the subtext of the row already shown does nothing.
  ''' </summary>
  Private Sub SipResultList_SubTextClick(ByVal row As Common.Controls.SipViewRow, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.SubTextClick
    Dim rsRow As SipResultListRow = TryCast(row, SipResultListRow)
    If Not rsRow Is Nothing Then
      If row.Key = actShownMemId Then
        'already shown
      Else
        Me.ShowPatentData(rsRow)
      End If
    End If
  End Sub

  ''' <summary>
  ''' After page or arrow keys the first selected row is shown, as if its rank cell had been
  ''' clicked.
  ''' </summary>
  Private Sub SipResultList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
    'key activated
    If e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.PageUp Or e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Then
      If Me.SelectedRows.Count > 0 Then
        Me.Me_CellClick(Me.SelectedRows(0).Index, Me.idxRank)
      End If
    End If

  End Sub
  Private Sub SipResultList_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Me.CellClick

    Me.Me_CellClick(e.RowIndex, e.ColumnIndex)
  End Sub

  ''' <summary>
  ''' Sorting changes which rows are displayed, so downloads restart for the newly displayed ones.
  ''' </summary>
  Private Sub SipResultList_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Sorted
    'reload image downloader
    StartDownloadData(DownloadMemberDataOptions.visible)
  End Sub

  ''' <summary>
  ''' A header click (row -1) on a sortable column makes that column's sort key current and
  ''' re-sorts. A row click in the citation column with a value other than "0" opens the citations;
  ''' any other row click sends the row to the patent view unless it is already shown. SelectNext
  ''' and SelectPrevious pass column -1, which always takes the show path.
  ''' </summary>
  Private Sub Me_CellClick(ByVal rowIdx As Integer, ByVal colIdx As Integer)

    If rowIdx = -1 Then 'Sort unsorted columns
      If colIdx >= 0 AndAlso Me.Columns(colIdx).SortMode <> DataGridViewColumnSortMode.NotSortable Then 'Sort when clicking on columnheader

        Dim sf As SortField = Me.GetSortFields.FromColIdx(colIdx)
        ' A column without a sort field keeps the previous key, so PerformSort re-sorts by that
        ' key.
        If Not sf Is Nothing Then Me.m_ColKey = sf.Key

        Me.PerformSort()


      End If
    Else 'row clicked
      Dim citationClicked As Boolean = False
      If colIdx = idxCitationFrw Then
        If Not Me.RowsOrg(rowIdx).Cells(colIdx).Value.ToString = "0" Then
          citationClicked = True
        End If
      End If
      If citationClicked Then
        Dim pm As PatentMember = Nothing
        If Me.GetMember(Me.Rows.ItemByIndex(rowIdx).Key, pm) Then

          MeGlob.Glob1.Search.ResultList_CitationFieldClicked(pm)
        End If

      ElseIf Me.Rows.ItemByIndex(rowIdx).Key = actShownMemId Then

        'already shown
      Else
        Dim row As SipResultListRow = TryCast(Me.Rows.ItemByIndex(rowIdx), SipResultListRow)

        ShowPatentData(row)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Registers m_ColKey with the sorter: a key added now has its direction switched, while a key
  ''' already present gets Ascending only if it has no direction. With m_ColKey -1 the sorter is
  ''' left unchanged. All rows are then sorted with a RowComparer over the sorter and this list.
  ''' </summary>
  Public Sub PerformSort()

    If Me.m_ColKey >= 0 Then
      If meSorter.AddSortCol(m_ColKey) Then
        meSorter.SwitchSortDirection(m_ColKey)
      Else 'column already added
        If meSorter.GetSortDirection(m_ColKey) = SortOrder.None Then
          meSorter.SetSortDirection(m_ColKey, SortOrder.Ascending)
        End If
      End If
    End If

    Sort(New RowComparer(meSorter, Me))
  End Sub

  Public Sub ShowPatentData()
    If Me.SelectedRows.Count > 0 Then
      ShowPatentData(TryCast(Me.SelectedRows(0), SipResultListRow))
    Else
      ShowPatentData(Nothing)
    End If
  End Sub
  ''' <summary>
  ''' Sends the member's title, abstract, applicant, inventor, filing date, number parts and, once
  ''' loaded, its image to the search manager, and records the member in actShownMemId. A missing
  ''' row, a negative key or an incorrect member sends "Nothing selected" with empty values and
  ''' resets actShownMemId to 0. A key absent from MemberList sends nothing.
  ''' </summary>
  Public Sub ShowPatentData(ByVal row As SipResultListRow)

    If row Is Nothing OrElse row.Key < 0 Then
      MeGlob.Glob1.Search.ResultList_PatentSelected(0, 0, "", "", "", "", New Date(1899, 1, 1), "", "", "Nothing selected", Nothing)
      actShownMemId = 0
      Exit Sub
    End If
    If MemberList.ContainsKey(row.Key) Then
      If Not MemberList(row.Key).IsIncorrect Then
        Dim patMem As PatentMember = MemberList(row.Key)
        Dim img As Image = Nothing
        Dim tit As String = ""
        Dim Abstract As String = ""
        actShownMemId = row.Key

        'add title
        tit = Me.GetTitle(row.Key)
        Me.m_result.AbstractList.TryGetValue(actShownMemId, Abstract)


        If row.ImageLoaded Then
          img = row.GetImage
        End If
        MeGlob.Glob1.Search.ResultList_PatentSelected(actShownMemId, MemberList(actShownMemId).DocId, tit, Abstract, patMem.Applicant, patMem.Inventor, patMem.Filed, patMem.CC, patMem.DocNo, patMem.KD, img)
      Else
        MeGlob.Glob1.Search.ResultList_PatentSelected(0, 0, "", "", "", "", New Date(1899, 1, 1), "", "", "Nothing selected", Nothing)
        actShownMemId = 0
      End If
    End If
  End Sub

  ''' <summary>
  ''' Any scroll with rows present arms the timer that downloads data for the newly displayed rows.
  ''' </summary>
  Private Sub SipResultList_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Me.Scroll
    Dim scrollSelInd As Integer = 0
    If Me.SelectedRows.Count > 0 Then
      scrollSelInd = Me.SelectedRows(0).Index
    End If

    If Me.Rows.Count > 0 Then
      EnableScrollTimer()
    End If
  End Sub


  Private Sub SipResultList_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
    If Me.Rows.Count > 0 Then
      EnableScrollTimer()
    End If

  End Sub

  ''' <summary>
  ''' Created on first use with a 200 ms interval; the Elapsed handler disables it after one tick,
  ''' so each arming gives one download round.
  ''' </summary>
  Private Sub EnableScrollTimer()
    If Me.scrollTimer Is Nothing Then
      scrollTimer = New Timers.Timer(200)
    End If
    scrollTimer.Enabled = True
  End Sub

  ''' <summary>
  ''' Does nothing until the overview form exists and reports init done.
  ''' </summary>
  Public Sub StartDownloadData(ByVal opt As DownloadMemberDataOptions)
    If MeGlob.Glob1.FormOverView Is Nothing Then Exit Sub
    If Not MeGlob.Glob1.FormOverView.FormInitDone Then Exit Sub
    DetermineIdsToDownload(opt)
  End Sub

  ''' <summary>
  ''' maxCnt only limits how many ids are collected; errors are shown in a message box.
  ''' </summary>
  Private Sub DetermineIdsToDownload(ByVal opt As DownloadMemberDataOptions)
    Try


      Dim maxCnt As Integer = 1000000
      GetNextMemberList(maxCnt, opt)

    Catch ex As Exception
      MsgBox("Error in method DetermineIdsToDownload: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub

  ''' <summary>
  ''' Collects the member ids of rows matching opt, skipping negative keys and incorrect members, up
  ''' to maxCnt. Abstracts and family comments are downloaded on a new thread when either option is
  ''' on. Images are requested for displayed rows regardless of opt, but only when the image option
  ''' is on. Displayed subtexts are then refreshed on the UI thread, since the timer calls this from
  ''' a thread-pool thread.
  ''' </summary>
  Private Sub GetNextMemberList(ByVal maxCnt As Integer, ByVal opt As DownloadMemberDataOptions)

    If m_result Is Nothing Then Exit Sub

    Dim withAbstract As Boolean = MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.Abstract)
    Dim wihtImage As Boolean = MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.image)
    Dim withFamCmt As Boolean = MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.FamCmt)

    Dim memIdList As New List(Of Integer)

    For Each row As Common.Controls.SipViewRow In Rows
      If RowToDownload(row, opt) Then

        Dim mem As PatentMember = Nothing
        If Me.MemberList.TryGetValue(row.Key, mem) Then
          If Not mem.IsIncorrect Then
            memIdList.Add(mem.MemId)
            If memIdList.Count = maxCnt Then Exit For
          End If
        End If
      End If
    Next

    If (memIdList.Count > 0) And (withAbstract Or withFamCmt) Then
      Dim Mythread As New System.Threading.Thread(Sub() Thread_DownloadAbstracts(memIdList, withAbstract, withFamCmt))
      Mythread.Start()
    End If

    If wihtImage Then
      DownloadImages()
    End If

    If Me.InvokeRequired Then
      Invoke(Sub() UpdateRows())
    Else
      UpdateRows()
    End If
  End Sub

  ''' <summary>
  ''' Runs on its own thread and downloads in batches of 10 ids; 23 ids give calls with 10, 10 and
  ''' 3, and fewer than 10 go in a single call. The returned counts are added up, and rows are
  ''' repainted through Invoke only when something was downloaded.
  ''' </summary>
  Private Sub Thread_DownloadAbstracts(ByVal memidList As List(Of Integer), ByVal withabst As Boolean, ByVal withfamcmt As Boolean)
    Dim i As Integer = 0
    If memidList.Count < 10 Then
      i = Me.m_result.DownloadAbst(memidList, withabst, withfamcmt)
    Else
      Dim dcnt As Integer = 0
      Dim selectedIDList As New List(Of Integer)

      Do While dcnt < memidList.Count
        Dim c As Integer = 10
        selectedIDList.Clear()
        Do While dcnt < memidList.Count And c > 0
          selectedIDList.Add(memidList.Item(dcnt))
          dcnt += 1
          c -= 1
        Loop
        i += Me.m_result.DownloadAbst(selectedIDList, withabst, withfamcmt)
      Loop
    End If
    If i > 0 Then
      Invoke(Sub() UpdateRowText())
    End If
  End Sub
  ''' <summary>
  ''' Starts one thread per displayed row whose image is neither loaded nor loading. ImageLoading is
  ''' set under the row lock before the thread starts, so a second call that arrives before SetImage
  ''' runs starts no second thread for that row.
  ''' </summary>
  Private Sub DownloadImages()
    Try

      For Each row As Common.Controls.SipViewRow In Me.Rows
        If row.Displayed Then
          Dim current As SipResultListRow = TryCast(row, SipResultListRow)
          If Not current Is Nothing Then
            SyncLock current
              If Not current.ImageLoaded AndAlso Not current.ImageLoading Then

                current.ImageLoading = True
                Dim myThread As New System.Threading.Thread(Sub() SetImage(current))
                myThread.Start()
              End If
            End SyncLock
          End If
        End If
      Next

    Catch ex As Exception
      MsgBox("Error in method DownloadImages: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub


  ''' <summary>
  ''' Negative keys never download; for all other rows the option decides: every row, selected rows,
  ''' or displayed rows.
  ''' </summary>
  Private Function RowToDownload(ByVal row As Common.Controls.SipViewRow, ByVal opt As DownloadMemberDataOptions) As Boolean
    If row.Key < 0 Then Return False

    If opt = DownloadMemberDataOptions.all Then Return True

    If opt = DownloadMemberDataOptions.selected AndAlso row.Selected Then Return True

    If opt = DownloadMemberDataOptions.visible AndAlso row.Displayed Then Return True

    Return False
  End Function
  ''' <summary>
  ''' With async a named thread queues the refresh; otherwise it is queued from the current thread.
  ''' </summary>
  Private Sub UpdateRows(ByVal [async] As Boolean)
    If [async] Then
      Dim startFbDg As New Threading.ThreadStart(Sub() THREAD_UpdateRows())
      Dim t As New Threading.Thread(startFbDg)
      t.Name = "UpdateRows"
      t.Start()
    Else
      Me.InvokeUpdateRows()
    End If

  End Sub
  Private Sub THREAD_UpdateRows()
    Try
      Me.InvokeUpdateRows()
    Catch ex As Exception
      MsgBox("Error in THREAD_UpdateRows: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub

  ''' <summary>
  ''' From a worker, BeginInvoke queues the refresh on the UI thread without waiting.
  ''' </summary>
  Private Sub InvokeUpdateRows()
    Try
      If Me.InvokeRequired Then
        Me.BeginInvoke(Sub() UpdateRows())
      Else
        Me.UpdateRows()
      End If
    Catch ex As Exception
      MsgBox("Error in invoke method UpdateRows: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub
  ''' <summary>
  ''' Rebuilds the subtext and invalidates only rows on screen with non-negative keys; other rows
  ''' keep their text until they are displayed and refreshed.
  ''' </summary>
  Public Sub UpdateRows()
    Try
      For Each row As Common.Controls.SipViewRow In Me.Rows
        If row.Displayed AndAlso row.Key >= 0 Then
          UpdateRowSubText(row)
          Me.InvalidateRow(row.Index)
        End If
      Next
    Catch ex As Exception
      MsgBox("Error in method UpdateRows: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub

  Private Sub UpdateRowText()
    UpdateRows()
  End Sub
  Private Sub UpdateRowImage()
    UpdateRows()
  End Sub


  ''' <summary>
  ''' True when the row collection returns a row for the key.
  ''' </summary>
  Private Function GetRow(ByVal memId As Integer, ByRef row As Common.Controls.SipViewRow) As Boolean
    row = Me.Rows(memId)
    If row Is Nothing Then Return False Else Return True
  End Function
  ''' <summary>
  ''' Disables the timer before downloading, so one arming triggers one download; this runs on a
  ''' thread-pool thread.
  ''' </summary>
  Private Sub scrollTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles scrollTimer.Elapsed
    scrollTimer.Enabled = False
    StartDownloadData(DownloadMemberDataOptions.visible)
  End Sub

  ''' <summary>
  ''' From a worker thread, Invoke moves the selection on the UI thread and waits.
  ''' </summary>
  Public Sub SelectNext()
    If Me.InvokeRequired Then
      Invoke(New MethodInvoker(Sub() INVOKE_SelectNext()))
    Else
      INVOKE_SelectNext()
    End If
  End Sub
  ''' <summary>
  ''' Moves to the row after the first selected one, scrolls it into view and shows it. With nothing
  ''' selected the current index counts as 0, so row 1 is chosen; on the last row nothing happens.
  ''' </summary>
  Private Sub INVOKE_SelectNext()
    Dim ind As Integer = GetActSelIndex() + 1
    If ind <= Rows.Count - 1 Then
      Me.SelectRowByIndex(ind)
      Me.SetNextSelectionShown(ind)
      Me.Me_CellClick(ind, -1)
    End If
  End Sub
  Public Sub SelectPrevious()
    If Me.InvokeRequired Then
      Invoke(New MethodInvoker(Sub() INVOKE_SelectPrevious()))
    Else
      INVOKE_SelectPrevious()
    End If
  End Sub

  ''' <summary>
  ''' With nothing selected, or on row 0, the index would be -1, so nothing happens.
  ''' </summary>
  Private Sub INVOKE_SelectPrevious()
    Dim ind As Integer = GetActSelIndex() - 1
    If ind >= 0 Then
      SelectRowByIndex(ind)
      Me.SetPrevSelectionShown(ind)
      Me.Me_CellClick(ind, -1)
    End If
  End Sub
  ''' <summary>
  ''' Scrolls so that the row becomes the first displayed one when it is off screen.
  ''' </summary>
  Private Sub SetPrevSelectionShown(ByVal idx As Integer)
    Dim r As Common.Controls.SipViewRow = CType(Me.RowsOrg(idx), Common.Controls.SipViewRow)
    If r Is Nothing Then Exit Sub

    If Not r.Displayed Then
      Me.SetFirstDisplayedRowIndex(idx)
    End If
  End Sub

  ''' <summary>
  ''' Exceptions from the grid's setter, such as for an index it cannot scroll to, are ignored.
  ''' </summary>
  Public Sub SetFirstDisplayedRowIndex(ByVal rowIndex As Integer)
    Try
      FirstDisplayedScrollingRowIndex = rowIndex
    Catch ex As Exception
    End Try
  End Sub
  ''' <summary>
  ''' Scrolls down just far enough for an off-screen row below the view: it counts rows from idx
  ''' back to the nearest displayed row and advances the first displayed index by that count.
  ''' Example: rows 0 to 9 displayed and idx 10 give a count of 1, so the view moves down one row.
  ''' </summary>
  Private Sub SetNextSelectionShown(ByVal idx As Integer)
    Dim r As Common.Controls.SipViewRow = CType(Me.RowsOrg(idx), Common.Controls.SipViewRow)
    Dim c As Integer = 0
    If r Is Nothing Then Exit Sub
    If r.Displayed Then Exit Sub

    For ii As Integer = idx To 0 Step -1
      If RowsOrg(ii).Displayed Then Exit For

      c += 1
    Next
    Try
      Me.SetFirstDisplayedRowIndex(Me.FirstDisplayedScrollingRowIndex + c)
    Catch ex As Exception
    End Try
  End Sub
  ''' <summary>
  ''' Leaves only the row at idx selected, or none when no row has that index.
  ''' </summary>
  Public Sub SelectRowByIndex(ByVal idx As Long)
    For Each row As Common.Controls.SipViewRow In Me.Rows
      If row.Index = idx Then
        row.Selected = True
      Else
        row.Selected = False
      End If
    Next
  End Sub
  ''' <summary>
  ''' Leaves only rows with this key selected and deselects all others.
  ''' </summary>
  Public Sub SelectRowByKey(ByVal memId As Long)
    For Each row As Common.Controls.SipViewRow In Me.Rows
      If row.Key = memId Then

        row.Selected = True
      Else
        row.Selected = False
      End If
    Next

  End Sub
  ''' <summary>
  ''' Returns 0 when nothing is selected, the same as when row 0 is selected.
  ''' </summary>
  Private Function GetActSelIndex() As Integer
    Dim i As Integer = 0

    If Me.SelectedRows.Count > 0 Then
      i = Me.SelectedRows(0).Index
    End If

    Return i
  End Function

  ''' <summary>
  ''' True only when a result is set and it has at least one family.
  ''' </summary>
  Public Function IsResultAvailable() As Boolean
    If m_result Is Nothing Then Return False
    Return m_result.PatentList.Count > 0
  End Function

  ''' <summary>
  ''' Member ids of the selected rows, in SelectedRows order, limited to keys above 0 and correct
  ''' members; an empty array when there is no result.
  ''' </summary>
  Public Function GetSelMemIds() As Integer()
    Dim selList As New List(Of Integer)

    If Not IsResultAvailable() Then Return selList.ToArray
    If MemberList Is Nothing Then Throw New Exception("memberlist is nothing!")
    If MemberList.Count <= 0 Then Return selList.ToArray
    For Each row As Common.Controls.SipViewRow In Me.SelectedRows
      If row.Key > 0 AndAlso Not MemberList(row.Key).IsIncorrect Then
        selList.Add(row.Key)
      End If
    Next
    Return selList.ToArray

  End Function


  ''' <summary>
  ''' Ids of all rows whose member is marked not relevant, skipping keys of 0 or less and incorrect
  ''' members; throws when no result is set.
  ''' </summary>
  Public Function GetNotRelMemIds() As Integer()
    Dim lst As New List(Of Integer)
    If MemberList Is Nothing Then Throw New Exception("memberlist is nothing!")
    If MemberList.Count > 0 Then
      For Each row As Common.Controls.SipViewRow In Me.Rows
        If row.Key > 0 Then
          Dim m As PatentMember = Nothing
          If Me.GetMember(row.Key, m) Then
            If m.IsNotRelevant AndAlso Not MemberList(row.Key).IsIncorrect Then
              lst.Add(row.Key)
            End If
          End If
        End If
      Next
    End If
    Return lst.ToArray

  End Function
  ''' <summary>
  ''' Same walk as GetNotRelMemIds, keeping members marked as read.
  ''' </summary>
  Public Function GetReadMemIds() As Integer()
    Dim lst As New List(Of Integer)
    If MemberList Is Nothing Then Throw New Exception("memberlist is nothing!")
    If MemberList.Count > 0 Then
      For Each row As Common.Controls.SipViewRow In Me.Rows
        If row.Key > 0 Then

          Dim m As PatentMember = Nothing
          If Me.GetMember(row.Key, m) Then
            If m.IsRead AndAlso Not MemberList(row.Key).IsIncorrect Then
              lst.Add(row.Key)
            End If
          End If
        End If
      Next
    End If
    Return lst.ToArray
  End Function
  ''' <summary>
  ''' Same walk, keeping members whose ReadStat is 0.
  ''' </summary>
  Public Function GetUnReadMemIds() As Integer()
    Dim lst As New List(Of Integer)
    If MemberList Is Nothing Then Throw New Exception("memberlist is nothing!")
    If MemberList.Count > 0 Then
      For Each row As Common.Controls.SipViewRow In Me.Rows
        If row.Key > 0 Then
          Dim m As PatentMember = Nothing
          If Me.GetMember(row.Key, m) Then
            If m.ReadStat = 0 AndAlso Not MemberList(row.Key).IsIncorrect Then
              lst.Add(row.Key)
            End If
          End If
        End If
      Next
    End If
    Return lst.ToArray
  End Function
  ''' <summary>
  ''' Uses row.Visible, not Displayed: rows scrolled out of view are included, hidden rows are not.
  ''' </summary>
  Public Function GetVisibleMemIds() As Integer()
    Dim lst As New List(Of Integer)
    If MemberList Is Nothing Then Throw New Exception("memberlist is nothing!")
    If MemberList.Count > 0 Then
      For Each row As Common.Controls.SipViewRow In Me.Rows
        If row.Visible Then
          If row.Key > 0 AndAlso Not MemberList(row.Key).IsIncorrect Then
            lst.Add(row.Key)
          End If
        End If
      Next
    End If
    Return lst.ToArray
  End Function
  ''' <summary>
  ''' Walks the rows in grid order and collects the DocId of each selected correct member, stopping
  ''' once it has as many ids as there are selected rows. When incorrect members are selected, the
  ''' walk runs to the end.
  ''' </summary>
  Public Function GetSelDocIds() As Integer()
    Dim lst As New List(Of Integer)
    If MemberList Is Nothing Then Throw New Exception("memberlist is nothing!")
    If MemberList.Count <= 0 Then Return lst.ToArray()
    Dim i As Integer = 0
    For Each row As Common.Controls.SipViewRow In Me.Rows
      If row.Selected And Not MemberList(row.Key).IsIncorrect Then
        lst.Add(MemberList(row.Key).DocId)
        i += 1
      End If
      If i = Me.SelectedRows.Count Then Exit For
    Next
    Return lst.ToArray
  End Function

  ''' <summary>
  ''' Same result as GetSelDocIds.
  ''' </summary>
  Friend Function GetSelDocIdsInt() As Integer()
    Dim lst As New List(Of Integer)
    If MemberList Is Nothing Then Throw New Exception("memberlist is nothing!")
    If MemberList.Count <= 0 Then Return lst.ToArray()
    Dim i As Integer = 0
    For Each row As Common.Controls.SipViewRow In Me.Rows
      If row.Selected And Not MemberList(row.Key).IsIncorrect Then
        lst.Add(MemberList(row.Key).DocId)
        i += 1
      End If
      If i = Me.SelectedRows.Count Then Exit For
    Next
    Return lst.ToArray
  End Function

  ''' <summary>
  ''' One family id per selected member, so two selected members of the same family give the id
  ''' twice.
  ''' </summary>
  Public Function GetSelFamIds() As Integer()
    Dim lst As New List(Of Integer)
    Dim selMem As Integer() = Me.GetSelMemIds
    For Each mem As Integer In selMem
      If MemberList.ContainsKey(mem) Then lst.Add(MemberList(mem).FamId)
    Next
    Return lst.ToArray
  End Function


  ''' <summary>
  ''' All row keys in grid order, including keys of rows without a member; empty unless a successful
  ''' result is set.
  ''' </summary>
  Public Function GetMemIds() As Integer()
    Dim memIds As New List(Of Integer)
    If Not m_result Is Nothing AndAlso m_result.Success Then
      For Each row As Common.Controls.SipViewRow In Me.Rows
        memIds.Add(row.Key)
      Next
    End If
    Return memIds.ToArray
  End Function

  ''' <summary>
  ''' True as soon as any row's subtext selection equals inText.
  ''' </summary>
  Public Function SubTextSelectionEquals(ByVal inText As String) As Boolean
    For Each row As Common.Controls.SipViewRow In Me.Rows
      If row.SubTextSelectionEquals(inText) Then Return True
    Next
    Return False
  End Function

  ''' <summary>
  ''' Clears the segment selection before the loading row replaces the list.
  ''' </summary>
  Public Sub ShowWaitMessage()
    MeGlob.Glob1.PubSgtPool.SetSegmentSelection(Nothing)
    Me.ShowMessage("Loading . . .", True)
  End Sub
  Public Sub ShowErrorMessage(ByVal errorMessage As String)
    Me.ShowMessage(errorMessage, False)
  End Sub

  Public Sub ShowEmptyMessage()
    Me.ShowMessage("No patents found.", False)
  End Sub

  ''' <summary>
  ''' Replaces the list with one message row on the UI thread; DoEvents then lets it paint before
  ''' the caller continues. Errors are shown in a message box.
  ''' </summary>
  Public Sub ShowMessage(ByVal msg As String, ByVal isWaitMessage As Boolean)
    Try
      Me.Abort()

      If Me.InvokeRequired Then
        Me.Invoke(New MethodInvoker(Sub() INVOKE_ShowMessage(msg, isWaitMessage)))
      Else
        INVOKE_ShowMessage(msg, isWaitMessage)
      End If
      Application.DoEvents()
    Catch ex As Exception
      MsgBox("Error in method ShowMessage: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub

  ''' <summary>
  ''' Builds a member used only for the message row: rank -1 leaves the rank cell empty, and the
  ''' minimal filing date makes GetDateStr print "-". ImageLoaded and ImageLoading are both set, so
  ''' DownloadImages never requests an image for it. The subtext is the message in bold at height
  ''' 18, and the document number cell is read-only. Clear also resets the status bar.
  ''' </summary>
  Public Sub INVOKE_ShowMessage(ByVal msg As String, ByVal isWaitMessage As Boolean)
    Try
      Dim mem As PatentMember
      Dim img As Image = Nothing
      If isWaitMessage Then
        mem = New PatentMember(-99999, -99, "", "", "")
        img = My.Resources.WaitPicture
      Else
        mem = New PatentMember(-99999, -88, "", "", "")
        img = My.Resources.EmptyPicture
      End If
      Dim doc As New Common.Data.RTF.Document()

      Dim t As New Common.Data.RTF.Text(msg)
      mem.Rank = -1
      mem.Filed = New Date(1, 1, 1)
      t.Bold = True
      doc.Elements.Add(t)
      Me.Clear()
      Me.Rows.Add(mem.MemId, Me.GetMemRow(mem), msg)
      Dim r As SipResultListRow = CType(Me.Rows(mem.MemId), SipResultListRow)
      r.SetImage(img, False)
      r.ImageLoaded = True
      r.ImageLoading = True


      r.SetShowImage(MeGlob.Glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.image))
      r.SetShowImagePreview(False)
      r.SubTextControl.Rtf = doc.RTF
      r.SetFormattedSubText(msg, New SIP.TextFormatting.FormatSection() {CreateFormatSection(0, msg.Length, True, 250, 18)})

      CType(r.Cells(Me.idxDocNo), Common.Controls.SipDropDownCell).ReadOnly = True
    Catch ex As Exception
      MsgBox("Error in invoke method ShowMessage: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub

  ''' <summary>
  ''' Built on the first GetSortFields call and kept for the lifetime of the list.
  ''' </summary>
  Private mSortFieldList As SortFieldCollection = Nothing
  ''' <summary>
  ''' Built once, with the fixed keys 102 to 120 and the idx values current at that moment, so it
  ''' must not be called before SetColumnIndexes; later index changes are not reflected.
  ''' AddAdditionalColumn appends to the same collection.
  ''' </summary>
  Public Shadows Function GetSortFields() As SortFieldCollection
    If mSortFieldList Is Nothing Then
      mSortFieldList = New SortFieldCollection
      mSortFieldList.Add(New SortField(idxRank, 102, "Rank"))
      mSortFieldList.Add(New SortField(idxReadStat, 103, LngSelect.My.Resources.strings.unreadReadNotRelevant))
      mSortFieldList.Add(New SortField(idxDocCmt, 104, LngSelect.My.Resources.strings.commentStatus))
      mSortFieldList.Add(New SortField(idxDocNo, 106, LngSelect.My.Resources.strings.documentNumber))
      mSortFieldList.Add(New SortField(idxFiled, 107, LngSelect.My.Resources.strings.filed))
      mSortFieldList.Add(New SortField(idxApp, 108, LngSelect.My.Resources.strings.applicant))
      mSortFieldList.Add(New SortField(idxInv, 109, LngSelect.My.Resources.strings.inventor))
      mSortFieldList.Add(New SortField(idxLs, 110, LngSelect.My.Resources.strings.legalStatus))
      mSortFieldList.Add(New SortField(idxDocLnk, 112, LngSelect.My.Resources.strings.documentLinks))
      mSortFieldList.Add(New SortField(idxTitle, 113, LngSelect.My.Resources.strings.title))
      mSortFieldList.Add(New SortField(idxAppNo, 114, LngSelect.My.Resources.strings.appNo))
      mSortFieldList.Add(New SortField(idxFamSgtUsr, 115, LngSelect.My.Resources.strings.nameOfAssigningUser))
      mSortFieldList.Add(New SortField(idxFamSgt, 116, LngSelect.My.Resources.strings.assignmentDate))
      mSortFieldList.Add(New SortField(idxPublished, 117, LngSelect.My.Resources.strings.firstPublication))
      mSortFieldList.Add(New SortField(idxGranted, 118, LngSelect.My.Resources.strings.granted))
      mSortFieldList.Add(New SortField(idxPrio, 119, LngSelect.My.Resources.strings.priority))
      mSortFieldList.Add(New SortField(idxCitationFrw, 120, LngSelect.My.Resources.strings.citations))


    End If
    Return mSortFieldList
  End Function

  Public Function GetSortColumn(ByVal key As Integer) As DataGridViewColumn
    Return Me.Columns(GetSortColumnIdx(key))
  End Function
  ''' <summary>
  ''' Returns -1 when no sort field has the key.
  ''' </summary>
  Public Function GetSortColumnIdx(ByVal key As Integer) As Integer
    Dim idx As Integer = -1
    Dim sf As SortField = GetSortFields.FromColKey(key)
    If Not sf Is Nothing Then idx = sf.Idx

    Return idx
  End Function

  Public ReadOnly Property RowSorter() As RowSorter
    Get
      Return meSorter
    End Get
  End Property

  Public ReadOnly Property PatentCount() As Integer
    Get
      Return Me.Rows.Count
    End Get
  End Property


  ''' <summary>
  ''' Adds the stored sort fields to meSorter in the collection's sorted order; only keys not yet in
  ''' the sorter take the stored direction, and existing ones keep theirs.
  ''' </summary>
  Shadows Sub SetSortOrder(ByVal col As SortFieldCollection)
    Dim lst() As SortField = col.GetSortedList

    For i As Integer = 0 To lst.Count - 1
      Dim c As SortField = lst(i)
      If meSorter.AddSortCol(c.Key) Then
        meSorter.SetSortDirection(c.Key, c.Direction)
      End If
    Next


  End Sub

  ''' <summary>
  ''' The search manager turns the enum value into the number of further patents to load.
  ''' </summary>
  Public Sub RunSearchMore(ByVal eSearchMoreIndex As SearchManager.EnumSearchMoreIndex)
    SearchMorePatents(SearchManager.HowManyMorePatents(eSearchMoreIndex))
  End Sub

  ''' <summary>
  ''' Loads more into the same result and rebuilds every row on the calling thread.
  ''' </summary>
  Private Sub SearchMorePatents(ByVal countPatents As Long)
    Me.m_result.LoadMore(countPatents)
    Me.RowsToList()
  End Sub

  ''' <summary>
  ''' Handles clicks on icon cells. handled starts True and turns False for other columns, or when
  ''' the overview form does not know the row's member. A read-status click cycles Unread to Read,
  ''' Read to NotRelevant and NotRelevant to Unread, stores the status, and passes it to the open
  ''' patent view when it shows the same member, otherwise to the global handler. Comment, task
  ''' status, legal status, PDF and document-link cells each start their own action.
  ''' </summary>
  Private Sub ResultList_ContentClick(ByVal cell As System.Windows.Forms.DataGridViewCell, ByVal row As Common.Controls.SipViewRow, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef handled As Boolean) Handles Me.ContentClick
    handled = True
    Try
      Dim mem As PatentMember = Nothing
      If row Is Nothing Then Exit Sub
      If MeGlob.Glob1.FormOverView.GetMember(row.Key, mem) Then
        If Me.IsReadStatColumn(cell.ColumnIndex) Then

          Dim newStat As SipPatentMember.ReadStatus

          If mem.ReadStat = SipPatentMember.ReadStatus.NotRelevant Then
            newStat = SipPatentMember.ReadStatus.Unread
          ElseIf mem.ReadStat = SipPatentMember.ReadStatus.Read Then
            newStat = SipPatentMember.ReadStatus.NotRelevant
          Else
            newStat = SipPatentMember.ReadStatus.Read
          End If
          Me.SetMemStat(mem.MemId, newStat)
          If MeGlob.Glob1.PatentView.Visible And MeGlob.Glob1.PatentView.MemId.Equals(mem.MemId) Then
            MeGlob.Glob1.PatentView.OnAdvanceReadStatus(newStat)
          Else
            MeGlob.Glob1.SetNewReadStatus(mem.MemId, newStat, False)
          End If
          MeGlob.Glob1.FormOverView.UpdateProgressStatus(Me.Rows.Count)
        ElseIf Me.IsDocCmtColumn(cell.ColumnIndex) Then
          MeGlob.Glob1.ShowDocComment(mem.DocId, mem.MemId, mem.FamId, mem.CC, mem.DocNo, mem.KD, True, True)
        ElseIf Me.IsTaskStatCol(cell.ColumnIndex) Then
          Dim col As ResultListTaskStatColumn = CType(Me.Columns(cell.ColumnIndex), ResultListTaskStatColumn)
          ' Setting a task status runs on a new thread, so the click returns at once.
          Dim t As New System.Threading.Thread(Sub() MeGlob.Glob1.Search.ResLstSetPatTaskStat(mem, col.TaskStat))
          t.Start()
        ElseIf cell.ColumnIndex = Me.Columns("colLs").Index Then
          ' The URL comes from a user option template: {LG} becomes the upper-case UI language and
          ' {memid} the row key before the system opens it.
          Dim LegalStatusUrl As String = ServerUserOptions.UserOptions.ValStr("G_Lnk_LegStatInfo")
          LegalStatusUrl = LegalStatusUrl.Replace("{LG}", LngSelect.LocalisationDb.SelectedLng.ToUpper)
          LegalStatusUrl = LegalStatusUrl.Replace("{memid}", row.Key.ToString)
          System.Diagnostics.Process.Start(LegalStatusUrl)
        ElseIf cell.ColumnIndex = Me.Columns("colPdf").Index Then
          Dim pdfMem As PatentMember = Nothing
          If Me.GetMember(row.Key, pdfMem) Then
            ' The wait cursor stays on the PDF column until this download object raises
            ' PDFDownloadReadyOrFailed.
            m_pdfDownload = New ImageDownload(pdfMem.CC, pdfMem.DocNo, pdfMem.KD)
            CType(Me.Columns(Me.idxPdf), Common.Controls.SipImageColumn).Cursor = Cursors.WaitCursor
            m_pdfDownload.StartDownloadSinglePDF(pdfMem.DocId, True)
          End If
        ElseIf cell.ColumnIndex = Me.Columns("colDocLnk").Index Then
          Dim lnkMem As PatentMember = Nothing
          If Me.GetMember(row.Key, lnkMem) Then
            MeGlob.Glob1.m_DocLinkBrowser.Show()
            MeGlob.Glob1.m_DocLinkBrowser.ShowLinks(lnkMem.DocId)
          End If
        Else
          handled = False
        End If
      Else
        handled = False
      End If
    Catch ex As Exception
      MsgBox("Error in handler ResultList_ContentClick: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub
  ''' <summary>
  ''' Restores the hand cursor on the UI thread, on success and failure alike.
  ''' </summary>
  Private Sub OnPDFDwonloadReady() Handles m_pdfDownload.PDFDownloadReadyOrFailed
    If Me.InvokeRequired Then
      Invoke(New MethodInvoker(Sub()
                                 CType(Me.Columns(Me.idxPdf), Common.Controls.SipImageColumn).Cursor = Cursors.Hand
                               End Sub))
    Else
      CType(Me.Columns(Me.idxPdf), Common.Controls.SipImageColumn).Cursor = Cursors.Hand
    End If

  End Sub

  ''' <summary>
  ''' Runs the base handling first, then the list's own double-click logic.
  ''' </summary>
  Protected Overrides Sub OnCellDoubleClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    MyBase.OnCellDoubleClick(e)
    Me.ResultList_CellDoubleClick(Me, e)
  End Sub
  ''' <summary>
  ''' Header rows and column 0 are ignored. Columns named colAdd plus a key are edited in an input
  ''' form prefilled with the cell text; the key is parsed from the column name, and the value is
  ''' stored for the DocId of the first selected row. A stored value updates the cell and, when the
  ''' patent view is visible, its family table. A refused value throws and shows the reason. Any
  ''' other column opens the patent preview.
  ''' </summary>
  Private Sub ResultList_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    Try

      If e.RowIndex <= -1 OrElse e.ColumnIndex <= 0 Then Exit Sub
      If Me.Columns(e.ColumnIndex).Name.ToLower.StartsWith("coladd") Then
        Dim docid As Long = Me.GetSelDocIds()(0)
        Dim afKey As String = Me.Columns(e.ColumnIndex).Name.Substring("coladd".Length)
        Dim addInFld As New InAdditionalField
        Dim cboxForm As New Common.Forms.SipInputForm(Me.RowsOrg(e.RowIndex).Cells(e.ColumnIndex).Value.ToString)
        Dim msg As String = ""
        cboxForm.Text = Me.Columns(e.ColumnIndex).HeaderText
        If cboxForm.ShowDialog(MeGlob.Glob1.FormOverView) = DialogResult.OK Then
          If addInFld.SetFieldValue(docid, Convert.ToInt32(afKey), cboxForm.InputText, msg) Then
            Me.RowsOrg(e.RowIndex).Cells(e.ColumnIndex).Value = cboxForm.InputText
            If MeGlob.Glob1.PatentView.Visible Then MeGlob.Glob1.PatentView.UpdateFamilyTable(True)
          Else
            Throw New Exception("Cannot set text, reason: " & msg)
          End If
        End If
      Else
        MeGlob.Glob1.Search.ShowPatentPreView()
      End If
    Catch ex As Exception
      MsgBox("Error in handler ResultList_CellDoubleClick: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub


End Class
