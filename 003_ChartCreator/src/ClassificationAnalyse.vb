' Fetches top-class counts for IPC or CPC classifications from a server module, shows them in a
' checkable grid on a top-class form, and passes the rows the user checks to a chart builder.
' StartIpc and StartIpcPerYear call the server synchronously, store the request parameters in
' fields and prepare the form. They then start a worker thread that marshals four steps onto the
' form's UI thread in order: column building, the loading bar, the row fill and hiding the bar.
' The results live in _classLst or _classPerYearLst, chosen by _isYearAnalise, and the fill
' methods and the OK handler read whichever list that flag selects. A level change on the form
' re-enters the same Start method with the stored parameters, and _fillRun lets a fill from an
' earlier run stop.
Imports VelneZa
Imports IPCSelect
Imports LngSelect
Imports VelneZa.SpecificClasses.Analyse
Imports Common.Controls
Imports Common.Diagnostics

''' <summary>
''' Keeps one form and one chart creator for its lifetime; each is created again only when it is
''' Nothing, and the form also when it has been disposed.
''' </summary>
Public Class ClassificationAnalyse

    ''' <summary>
    ''' holds the topclass result, the first key is the year
    ''' </summary>
    ''' <remarks></remarks>
    Private _classPerYearLst As Dictionary(Of Long, Analyse.ClassPerYearEty) = New Dictionary(Of Long, Analyse.ClassPerYearEty)

    ''' <summary>
    ''' holds the topclass result
    ''' </summary>
    ''' <remarks></remarks>
    Private _classLst As List(Of Analyse.ClassEty) = New List(Of Analyse.ClassEty)

    ''' <summary>
    ''' These fields keep the last request so a level change on the form can run it again with the
    ''' same years, date type and tab.
    ''' </summary>
    Private _dteType As Analyse.AnalyseDate
    ''' <summary>
    ''' Passed to the chart creator and replayed on a level change; the server call receives the
    ''' caller's value directly.
    ''' </summary>
    Private _isMemberbased As Boolean
    ''' <summary>
    ''' Chooses the IPC or CPC fill in BuildClassLst and is passed to the chart creator; a level
    ''' change replays the stored value.
    ''' </summary>
    Private _isIpc As Boolean
    Private _startYear As Short ' holds the startyear of the period
    Private _endYear As Short ' holds the endyear of the period
    ''' <summary>
    ''' Sent to the chart creator when OK is clicked; a level change takes the tab id from the
    ''' form's event instead.
    ''' </summary>
    Private _svrTabId As Long
    ''' <summary>
    ''' True after StartIpcPerYear and False after StartIpc; it selects which result field the fill
    ''' methods and frmTopClass_Ok read.
    ''' </summary>
    Private _isYearAnalise As Boolean
    ''' <summary>
    ''' Read at the start of each fill and compared after every DoEvents. PrepareForm increments it
    ''' before clearing the grid, so an older fill exits without adding more rows to the cleared
    ''' grid.
    ''' </summary>
    Private _fillRun As Integer ' counts the runs PrepareForm set up; a fill of an older run stops

    ''' <summary>
    ''' WithEvents makes the Handles clauses below follow whichever instance is assigned, including
    ''' a form created again after the user closed the old one.
    ''' </summary>
    Private WithEvents _topClassFrm As FormTopClass = New FormTopClass
    Private WithEvents _chartCrtr As ChartCreator = New ChartCreator

    ''' <summary>
    ''' reference to server analyse module
    ''' </summary>
    ''' <remarks></remarks>
    Private _svrTopCls As ServerTopClassification = New ServerTopClassification

#Region "Find Classes per Year"
    ''' <summary>
    ''' start the request for Top-Ipc and Top-Cpc using a year period
    ''' </summary>
    ''' <param name="isMemberbased">is the caller member based?</param>
    ''' <param name="startYear">the startyear of the period</param>
    ''' <param name="endYear">the endyear of the period</param>
    ''' <param name="isIpc">is Ipc Class?</param>
    ''' <param name="ipcLvl">the Ipc-Level for the analyse</param>
    ''' <param name="range">the range of the patents</param>
    ''' <param name="memLst">the member list</param>
    ''' <param name="serverTabId">server table id</param>
    ''' <remarks></remarks>
    Public Sub StartIpcPerYear(ByVal isMemberbased As Boolean, _
                               ByVal startYear As Long, _
                               ByVal endYear As Long, _
                               ByVal isIpc As Boolean, _
                               ByVal ipcLvl As Short, _
                               ByVal dteType As Analyse.AnalyseDate, _
                               ByVal range As Long, _
                               ByVal memLst As Integer(), _
                               ByVal serverTabId As Long)
        ' The parameters are stored before the server call so IpcLvlChanged can replay them; they
        ' are stored even when the call then fails.
        _isYearAnalise = True
        _isMemberbased = isMemberbased
        _isIpc = isIpc
        ' startYear is a Long narrowed into a Short field, so a value outside the Short range
        ' raises an OverflowException at this assignment.
        _startYear = startYear
        _endYear = endYear
        _dteType = dteType
        _svrTabId = serverTabId

        ' A new dictionary for each request; the worker thread later puts it into _classPerYearLst
        ' in place of the earlier result.
        Dim _clxLst As Dictionary(Of Long, Analyse.ClassPerYearEty) = New Dictionary(Of Long, Analyse.ClassPerYearEty)

        ' If the server returns False, an error dialog appears and the method returns before the
        ' form is touched, so the grid still shows the previous result.
        If _svrTopCls Is Nothing Then _svrTopCls = New ServerTopClassification
        If Not _svrTopCls.GetClassesPerYear(serverTabId, isIpc, isMemberbased, ipcLvl, startYear, endYear, _clxLst, dteType, range, memLst) Then
            Dim _dlg As New Common.Forms.DialogBox
            _dlg.ShowError("Server Error in Analyse")
            Exit Sub
        End If

        ' A form the user has closed is disposed, so a new one is created; the event handlers move
        ' to it through WithEvents.
        If _topClassFrm Is Nothing Or _topClassFrm.IsDisposed Then
            _topClassFrm = New FormTopClass
        End If

        ' Off the UI thread, PrepareForm runs through Invoke, which blocks until it finishes. The
        ' grid is therefore cleared and _fillRun increased before the worker thread starts.
        If _topClassFrm.InvokeRequired Then
            _topClassFrm.Invoke(New MethodInvoker(Sub() PrepareForm(memLst, serverTabId, isIpc)))
        Else
            PrepareForm(memLst, _svrTabId, isIpc)
        End If

        ' The server call has already finished at this point. The thread only hands the list over
        ' and drives the fill through BuildClassLst, and this method returns while the grid is
        ' still filling.
        Dim _thrdsta As New System.Threading.ThreadStart(Sub() THREAD_StartPerYear(_clxLst, isIpc))
        Dim _thrd As New System.Threading.Thread(_thrdsta)
        _thrd.Start()
    End Sub

    ''' <summary>
    ''' start the request for Top-Ipc
    ''' </summary>
    ''' <param name="isIpc">is Ipc request</param>
    ''' <param name="isMemberbased">is it a request from member, so from a region pageview</param>
    ''' <param name="range">the range of patents</param>
    ''' <param name="memLst">the list of the members, can also be nothing</param>
    ''' <param name="serverTabId">the server tab id</param>
    Public Sub StartIpc(ByVal isIpc As Boolean, _
                        ByVal isMemberbased As Boolean, _
                        ByVal range As Long, _
                        ByVal memLst As Integer(), _
                        ByVal serverTabId As Long, _
                        ByVal ipcLvl As Long)
        ' Same flow as StartIpcPerYear without a year period; _startYear, _endYear and _dteType
        ' keep the values of any earlier per-year request.
        _isYearAnalise = False
        _isMemberbased = isMemberbased
        _isIpc = isIpc
        _svrTabId = serverTabId

        ' Filled by GetClasses, then handed to THREAD_Start, which stores it in _classLst.
        Dim _clxLst As New List(Of Analyse.ClassEty)

        If _svrTopCls Is Nothing Then _svrTopCls = New ServerTopClassification
        If Not _svrTopCls.GetClasses(serverTabId, isIpc, isMemberbased, ipcLvl, _clxLst, range, memLst) Then
            Dim _dlg As New Common.Forms.DialogBox
            _dlg.ShowError("Server Error in Analyse")
            Exit Sub
        End If

        If _topClassFrm Is Nothing Or _topClassFrm.IsDisposed Then
            _topClassFrm = New FormTopClass
        End If
        If _topClassFrm.InvokeRequired Then
            _topClassFrm.Invoke(New MethodInvoker(Sub() PrepareForm(memLst, serverTabId, isIpc)))
        Else
            PrepareForm(memLst, _svrTabId, isIpc)
        End If

        Dim _thrdsta As New System.Threading.ThreadStart(Sub() THREAD_Start(_clxLst, isIpc))
        Dim _thrd As New System.Threading.Thread(_thrdsta)
        _thrd.Start()
    End Sub

    ''' <summary>
    ''' Resets the form for a new request on the UI thread: it sets the title and member context,
    ''' hides the grid behind the loading label, increases _fillRun, empties the grid and arranges
    ''' the level controls.
    ''' </summary>
    Private Sub PrepareForm(ByVal memIds As Integer(), ByVal svrTabId As Long, ByVal isIpc As Boolean)
        Dim _title As String
        If isIpc Then
            _title = "Top IPC"
        Else
            _title = "Top CPC"
        End If

        ' The Boolean passed to the form tells it whether a member list came with this request.
        If memIds Is Nothing Then
            _topClassFrm.SetParams(_title, False, svrTabId, Nothing)
        Else
            _topClassFrm.SetParams(_title, True, svrTabId, memIds)
        End If

        ' The grid stays hidden until a fill runs to its end and makes it visible again.
        _topClassFrm.lstClass.Visible = False


        _topClassFrm.lblLoading.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
        _topClassFrm.lblLoading.LngId = 1126

        ' Increasing the run number before the rows are cleared means that a fill waiting in
        ' DoEvents sees the new number at its next check and stops.
        _fillRun += 1
        ' Columns are cleared as well because BuildColumns adds all five columns again on every
        ' run.
        _topClassFrm.lstClass.Rows.Clear()
        _topClassFrm.lstClass.Columns.Clear()

        ' On first show the form gets Glob.Own as owner; a form that is already visible is
        ' restored from minimised instead.
        If Not _topClassFrm.Visible Then
            _topClassFrm.Show(Glob.Own)
        Else
            _topClassFrm.WindowState = FormWindowState.Normal
        End If

        ' CPC offers no level choice, so the level checkbox and combo are hidden; for IPC their
        ' visibility is left as the form has it.
        If Not isIpc Then
            _topClassFrm.chkUseLvl.Visible = False
            _topClassFrm.cmbIpcLvl.Visible = False
        End If

        _topClassFrm.cmdChange.Visible = True

        ' For CPC, the change button is moved to cmbTop's row and given its height. For IPC, the
        ' level checkbox is lined up horizontally with chkCummulated.
        If Not isIpc Then
            _topClassFrm.chkUseLvl.Visible = False
            _topClassFrm.cmbIpcLvl.Visible = False

            Dim _s As System.Drawing.Size = _topClassFrm.cmdChange.Size
            _s.Height = _topClassFrm.cmbTop.Size.Height
            _topClassFrm.cmdChange.Size = _s

            Dim _p As Point = _topClassFrm.cmdChange.Location
            _p.Y = _topClassFrm.cmbTop.Location.Y
            _topClassFrm.cmdChange.Location = _p

        Else
            Dim _p As Point = _topClassFrm.chkUseLvl.Location
            _p.X = _topClassFrm.chkCummulated.Location.X
            _topClassFrm.chkUseLvl.Location = _p
        End If


    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Exceptions thrown inside the invoked UI steps come back through
    ''' Invoke and are reported here instead of ending the thread unhandled.
    ''' </summary>
    Private Sub THREAD_StartPerYear(ByVal clsLst As Dictionary(Of Long, Analyse.ClassPerYearEty), ByVal isIpc As Boolean)
        _classPerYearLst = clsLst
        Try
            BuildClassLst(isIpc)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same as THREAD_StartPerYear for the plain top list, storing the server list in _classLst.
    ''' </summary>
    Private Sub THREAD_Start(ByVal clsLst As List(Of Analyse.ClassEty), ByVal isIpc As Boolean)
        _classLst = clsLst

        Try
            BuildClassLst(isIpc)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the four UI steps in a fixed order, each through a blocking Invoke when off the UI
    ''' thread and directly otherwise. Columns must exist before rows are added, the bar must be
    ''' shown before the fill updates it, and hiding comes last.
    ''' </summary>
    Private Sub BuildClassLst(ByVal isIpc As Boolean)
        If _topClassFrm.InvokeRequired Then
            _topClassFrm.Invoke(New MethodInvoker(Sub() BuildColumns(isIpc)))
        Else
            BuildColumns(isIpc)
        End If

        If _topClassFrm.InvokeRequired Then
            _topClassFrm.Invoke(New MethodInvoker(Sub() BuildLoading()))
        Else
            BuildLoading()
        End If

        ' The whole fill runs as one long Invoke call; the DoEvents inside its loop keeps the form
        ' painting and responding in the meantime.
        If _topClassFrm.InvokeRequired Then
            If isIpc Then
                _topClassFrm.Invoke(New MethodInvoker(Sub() CreateIpcLst()))
            Else
                _topClassFrm.Invoke(New MethodInvoker(Sub() CreateCpcLst()))
            End If
        Else
            If isIpc Then
                CreateIpcLst()
            Else
                CreateCpcLst()
            End If
        End If

        ' Runs after the fill returns, whether it completed or stopped early because a newer run
        ' began.
        If _topClassFrm.InvokeRequired Then
            _topClassFrm.Invoke(New MethodInvoker(Sub() HideLoading()))
        Else
            HideLoading()
        End If


    End Sub

    ''' <summary>
    ''' Column order matters. The fill methods add cells in this order, frmTopClass_Ok reads index 0
    ''' as the check value, and indexes 2 and 3 get their size modes after the fill.
    ''' </summary>
    Private Sub BuildColumns(ByVal isIpc As Boolean)
        Dim _useClm As New DataGridViewCheckBoxColumn
        _useClm.SortMode = DataGridViewColumnSortMode.Automatic
        _useClm.HeaderText = LocalisationDb.GetLng(2778) 'use
        _useClm.Width = 75
        _useClm.Name = "clmUse"

        ' Automatic sorting with the custom header cell lets the user sort by clicking a header.
        ' Rank cells hold Integer values, so they sort numerically, not as text.
        Dim _classRankClm As New DataGridViewColumn(New DataGridViewTextBoxCell)
        _classRankClm.HeaderCell = New SipSortArrowColumnHeaderCell
        _classRankClm.Width = 55
        _classRankClm.SortMode = DataGridViewColumnSortMode.Automatic
        _classRankClm.HeaderText = LocalisationDb.GetLng(1021) 'rank
        _classRankClm.Name = "clmRank"

        Dim _classNumberClm As New DataGridViewColumn(New DataGridViewTextBoxCell)
        _classNumberClm.HeaderCell = New SipSortArrowColumnHeaderCell
        _classNumberClm.SortMode = DataGridViewColumnSortMode.Automatic
        If isIpc Then
            _classNumberClm.HeaderText = "IPC"
        Else
            _classNumberClm.HeaderText = "CPC"
        End If
        _classNumberClm.Name = "clmClass"

        Dim _classTextClm As New DataGridViewColumn(New DataGridViewTextBoxCell)
        _classTextClm.HeaderCell = New SipSortArrowColumnHeaderCell
        _classTextClm.SortMode = DataGridViewColumnSortMode.Automatic
        _classTextClm.HeaderText = LocalisationDb.GetLng(65) 'Classification
        _classTextClm.Name = "clmClassTxt"

        Dim _classCountClm As New DataGridViewColumn(New DataGridViewTextBoxCell)
        _classCountClm.HeaderCell = New SipSortArrowColumnHeaderCell
        _classCountClm.Width = 60
        _classCountClm.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        _classCountClm.SortMode = DataGridViewColumnSortMode.Automatic
        _classCountClm.HeaderText = LocalisationDb.GetLng(1050) 'patents
        _classCountClm.Name = "clmCount"

        _topClassFrm.lstClass.Columns.Add(_useClm)
        _topClassFrm.lstClass.Columns.Add(_classRankClm)
        _topClassFrm.lstClass.Columns.Add(_classNumberClm)
        _topClassFrm.lstClass.Columns.Add(_classTextClm)
        _topClassFrm.lstClass.Columns.Add(_classCountClm)

    End Sub

    ''' <summary>
    ''' Stretches the bar to the form width less 60 at 20 px from the left, centred vertically, and
    ''' centres the label 20 px above it. For example, a 500×400 form with a 20 px bar gives a 440
    ''' px bar at Y 190; a 100 px wide, 30 px tall label then goes to X 200, Y 140.
    ''' </summary>
    Private Sub BuildLoading()
        _topClassFrm.progressbar.Enabled = True
        _topClassFrm.progressbar.Visible = True
        _topClassFrm.lblLoading.Enabled = True
        _topClassFrm.lblLoading.Visible = True

        Dim _width As Integer
        Dim _size As System.Drawing.Size = _topClassFrm.progressbar.Size
        _width = _topClassFrm.Width - 60
        _size.Width = _width
        _topClassFrm.progressbar.Size = _size

        Dim _point As New Point
        _point.X = 20
        ' The division yields a Double, and the conversion to Integer rounds halves to even: (401
        ' − 20) / 2 = 190.5 becomes 190.
        _point.Y = (_topClassFrm.Height - _size.Height) / 2

        _topClassFrm.progressbar.ForeColor = Color.LightGray
        _topClassFrm.progressbar.Location = _point

        ' Both percentages start at zero; the fill raises GrayPercent as rows are added.
        _topClassFrm.progressbar.GrayPercent = 0
        _topClassFrm.progressbar.GreenPercent = 0

        _point.X = (_topClassFrm.Width - _topClassFrm.lblLoading.Width) / 2

        _point.Y = _topClassFrm.progressbar.Location.Y - _topClassFrm.lblLoading.Size.Height - 20
        _topClassFrm.lblLoading.Location = _point
        ' Repaints now, because the UI thread goes straight into the fill afterwards and repaints
        ' only inside its DoEvents calls.
        _topClassFrm.Refresh()
    End Sub

    ''' <summary>
    ''' Looks up the IPC items for all result ids in one batch call and stores each item on its
    ''' result. It then adds one grid row per result: check cell, rank, short name, shortened text
    ''' and count.
    ''' </summary>
    Private Sub CreateIpcLst()
        ' Captured once so the loop can tell when PrepareForm has started a newer request.
        Dim _run As Integer = _fillRun
        Dim _i As Integer = 0
        Dim _text As String = ""
        Dim _progress As Double = 0
        If _isYearAnalise Then 'when IPC/CPC per year

            Dim _ipcIdLst As New List(Of Integer)
            For Each cl As Analyse.ClassPerYearEty In _classPerYearLst.Values
                _ipcIdLst.Add(cl.id)
            Next

            Dim _ipcLst As Dictionary(Of Integer, IPCItem) = IPCList.GetItemsById(_ipcIdLst.ToArray)

            ' Only results whose id the lookup returned get an item assigned.
            For Each cl As Analyse.ClassPerYearEty In _classPerYearLst.Values
                If _ipcLst.ContainsKey(cl.id) Then cl.ipc = _ipcLst(cl.id)
            Next

            For Each cl As Analyse.ClassPerYearEty In _classPerYearLst.Values

                Dim _ipc As IPCItem = cl.ipc

                Dim _viewRow As New SipViewRow
                Dim _checkcell As New DataGridViewCheckBoxCell
                _checkcell.Value = False
                _viewRow.Cells.Add(_checkcell)
                Dim _numcell As New DataGridViewTextBoxCell
                ' Rank is the position in the enumeration order, starting at 1, so the final sort
                ' on clmRank restores the order in which rows were added.
                _numcell.Value = _i + 1
                _viewRow.Cells.Add(_numcell)

                Dim _infoCell As New DataGridViewTextBoxCell
                _infoCell.Value = _ipc.GetShortName
                _viewRow.Cells.Add(_infoCell)

                _infoCell = New DataGridViewTextBoxCell
                ' Drops the start of the text before its first space at or after index 5, or
                ' failing that at or after index 3; the space itself is kept. For example, "A01B
                ' 1/00 Hand tools" has its first space at or after 5 at index 9, leaving " Hand
                ' tools".
                _text = _ipc.Text
                Try
                    If _text.IndexOf(" ", 5) <> -1 Then
                        _text = _text.Substring(_text.IndexOf(" ", 5), _text.Length - _text.IndexOf(" ", 5))
                    ElseIf _text.IndexOf(" ", 3) <> -1 Then
                        _text = _text.Substring(_text.IndexOf(" ", 3), _text.Length - _text.IndexOf(" ", 3))
                    End If
                Catch ex As Exception

                End Try

                _infoCell.Value = _text

                _viewRow.Cells.Add(_infoCell)

                _infoCell = New DataGridViewTextBoxCell
                _infoCell.Value = cl.GetAllYearsCummulated
                _viewRow.Cells.Add(_infoCell)

                ' The key links the row to its result: frmTopClass_Ok compares it with each
                ' result's id to set the use flags.
                _viewRow.Key = CInt(cl.id)

                _topClassFrm.lstClass.Rows.Add(_viewRow.Key, _viewRow)

                _i += 1
                ' Each row adds 100 divided by the result count, so the bar reaches 100 at the
                ' last row; with 8 results it rises by 12.5 per row. An empty list skips the loop
                ' and never divides.
                _progress += 100 / _classPerYearLst.Count
                _topClassFrm.progressbar.GrayPercent = _progress
                ' The UI thread is busy inside Invoke, so DoEvents is what lets the bar repaint.
                ' It also lets user input such as clicks be handled before the grid is complete;
                ' after a level change's new run this fill stops.
                Application.DoEvents()
                ' Leaves the grid hidden and unsorted; the newer request's fill shows it when that
                ' fill completes.
                If _run <> _fillRun Then Exit Sub

            Next


        Else 'when Top IPC/CPC Analyse
            ' Same row layout for the plain top list, with IpcId as key and Cnt in the count
            ' column.
            Dim _ipcIdLst As New List(Of Integer)
            For Each cl As Analyse.ClassEty In _classLst
                _ipcIdLst.Add(cl.IpcId)
            Next

            Dim _ipcLst As Dictionary(Of Integer, IPCItem) = IPCList.GetItemsById(_ipcIdLst.ToArray)

            For Each cl As Analyse.ClassEty In _classLst
                If _ipcLst.ContainsKey(cl.IpcId) Then cl.ipc = _ipcLst(cl.IpcId)
            Next

            For Each cl As Analyse.ClassEty In _classLst
                Dim _ipc As IPCItem = cl.ipc

                Dim _viewRow As New SipViewRow
                Dim _checkcell As New DataGridViewCheckBoxCell
                _checkcell.Value = False
                _viewRow.Cells.Add(_checkcell)
                Dim _numcell As New DataGridViewTextBoxCell
                _numcell.Value = _i + 1
                _viewRow.Cells.Add(_numcell)

                Dim _infoCell As New DataGridViewTextBoxCell
                _infoCell.Value = _ipc.GetShortName
                _viewRow.Cells.Add(_infoCell)

                _infoCell = New DataGridViewTextBoxCell
                _text = _ipc.Text
                Try
                    If _text.IndexOf(" ", 5) <> -1 Then
                        _text = _text.Substring(_text.IndexOf(" ", 5), _text.Length - _text.IndexOf(" ", 5))
                    ElseIf _text.IndexOf(" ", 3) <> -1 Then
                        _text = _text.Substring(_text.IndexOf(" ", 3), _text.Length - _text.IndexOf(" ", 3))
                    End If
                Catch ex As Exception

                End Try

                _infoCell.Value = _text

                _viewRow.Cells.Add(_infoCell)

                _infoCell = New DataGridViewTextBoxCell
                _infoCell.Value = cl.Cnt
                _viewRow.Cells.Add(_infoCell)

                _viewRow.Key = cl.IpcId

                _topClassFrm.lstClass.Rows.Add(_viewRow.Key, _viewRow)

                _i += 1
                _progress += 100 / _classLst.Count
                _topClassFrm.progressbar.GrayPercent = _progress
                Application.DoEvents()
                ' Same early exit as in the per-year branch when a newer run has begun.
                If _run <> _fillRun Then Exit Sub
            Next
        End If


        ' Reached only by a complete fill. Sorting by rank ascending undoes any header sort the
        ' user clicked during DoEvents. Column 3, the class text, takes the remaining width, and
        ' column 2, the class number, keeps a fixed width.
        _topClassFrm.lstClass.Visible = True
        _topClassFrm.lstClass.Sort(_topClassFrm.lstClass.Columns("clmRank"), System.ComponentModel.ListSortDirection.Ascending)

        _topClassFrm.lstClass.Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        _topClassFrm.lstClass.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
    End Sub

    ''' <summary>
    ''' Create the Cpc list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateCpcLst()
        ' CPC version of the fill. Unlike the IPC fill, it does not store the looked-up items on
        ' the results and leaves cells empty for ids missing from the lookup. It also shows a
        ' fixed text for id 0 and shortens the text further so it starts at a letter.
        Dim _run As Integer = _fillRun
        Dim _i As Integer = 0
        Dim _text As String = ""
        Dim _progress As Double = 0
        If _isYearAnalise Then 'when Top CPC per Year
            Dim _ipcIdLst As New List(Of Integer)
            For Each cl As Analyse.ClassPerYearEty In _classPerYearLst.Values
                _ipcIdLst.Add(cl.id)
            Next

            Dim _ipcLst As Dictionary(Of Integer, IPCItem) = IPCList.GetItemsById(_ipcIdLst.ToArray)

            For Each cl As Analyse.ClassPerYearEty In _classPerYearLst.Values
                Dim _viewRow As New SipViewRow
                Dim _checkcell As New DataGridViewCheckBoxCell
                _checkcell.Value = False
                _viewRow.Cells.Add(_checkcell)

                Dim _numcell As New DataGridViewTextBoxCell
                _numcell.Value = _i + 1
                _viewRow.Cells.Add(_numcell)

                Dim _infoCell As New DataGridViewTextBoxCell
                ' An id of 0, or one the lookup did not return, leaves the class number cell empty
                ' in this branch.
                If cl.id <> 0 Then
                    Dim _ipc As IPCItem = Nothing
                    If _ipcLst.TryGetValue(cl.id, _ipc) Then
                        _infoCell.Value = _ipc.GetShortName
                    End If
                End If

                _viewRow.Cells.Add(_infoCell)

                _infoCell = New DataGridViewTextBoxCell
                If cl.id <> 0 Then
                    Dim _ipc As IPCItem = Nothing
                    If _ipcLst.TryGetValue(cl.id, _ipc) Then
                        _text = _ipc.Text
                    End If

                    ' Same shortening as in CreateIpcLst, with the same empty Catch when the text
                    ' is too short for the search start.
                    Try
                        If _text.IndexOf(" ", 5) <> -1 Then
                            _text = _text.Substring(_text.IndexOf(" ", 5), _text.Length - _text.IndexOf(" ", 5))
                        ElseIf _text.IndexOf(" ", 3) <> -1 Then
                            _text = _text.Substring(_text.IndexOf(" ", 3), _text.Length - _text.IndexOf(" ", 3))
                        End If
                    Catch ex As Exception

                    End Try
                    ' Then cuts everything before the first letter, dropping the leading space
                    ' along with any digits or punctuation; for example, " Hand tools" becomes
                    ' "Hand tools".
                    Dim _c As Char() = _text.ToCharArray
                    Dim _pos As Integer
                    For i As Integer = 0 To _c.Length - 1
                        If Char.IsLetter(_c(i)) Then
                            _pos = i
                            Exit For
                        End If
                    Next
                    _text = _text.Substring(_pos, _text.Length - _pos)
                    _infoCell.Value = _text
                Else
                    ' Id 0 groups the patents that have no CPC class, so a fixed label replaces
                    ' the class text.
                    _infoCell.Value = "Patents with no Cpc-Classification"
                End If


                _viewRow.Cells.Add(_infoCell)

                _infoCell = New DataGridViewTextBoxCell
                _infoCell.Value = cl.GetAllYearsCummulated
                _viewRow.Cells.Add(_infoCell)

                ' Matched against cl.id in frmTopClass_Ok, as in the IPC fill.
                _viewRow.Key = CInt(cl.id)

                _topClassFrm.lstClass.Rows.Add(_viewRow.Key, _viewRow)

                _i += 1
                ' Same step size as the IPC fill: 100 divided by the number of results per row.
                _progress += 100 / _classPerYearLst.Count
                _topClassFrm.progressbar.GrayPercent = _progress
                Application.DoEvents()
                If _run <> _fillRun Then Exit Sub

            Next

        Else 'when Top CPC

            Dim _ipcIdLst As New List(Of Integer)
            For Each cl As Analyse.ClassEty In _classLst
                _ipcIdLst.Add(cl.IpcId)
            Next

            Dim _ipcLst As Dictionary(Of Integer, IPCItem) = IPCList.GetItemsById(_ipcIdLst.ToArray)

            For Each cl As Analyse.ClassEty In _classLst

                Dim _viewRow As New SipViewRow
                Dim _checkcell As New DataGridViewCheckBoxCell
                _checkcell.Value = False
                _viewRow.Cells.Add(_checkcell)

                Dim _numcell As New DataGridViewTextBoxCell
                _numcell.Value = _i + 1
                _viewRow.Cells.Add(_numcell)

                Dim _infoCell As New DataGridViewTextBoxCell
                ' In this branch id 0 shows "0" in the class number cell, while the per-year
                ' branch leaves that cell empty.
                If cl.IpcId <> 0 Then
                    Dim _ipc As IPCItem = Nothing
                    If _ipcLst.TryGetValue(cl.IpcId, _ipc) Then
                        _infoCell.Value = _ipc.GetShortName
                    End If
                Else
                    _infoCell.Value = "0"
                End If

                _viewRow.Cells.Add(_infoCell)

                _infoCell = New DataGridViewTextBoxCell
                If cl.IpcId <> 0 Then

                    Dim _ipc As IPCItem = Nothing
                    If _ipcLst.TryGetValue(cl.IpcId, _ipc) Then
                        _text = _ipc.Text
                    End If

                    Try
                        If _text.IndexOf(" ", 5) <> -1 Then
                            _text = _text.Substring(_text.IndexOf(" ", 5), _text.Length - _text.IndexOf(" ", 5))
                        ElseIf _text.IndexOf(" ", 3) <> -1 Then
                            _text = _text.Substring(_text.IndexOf(" ", 3), _text.Length - _text.IndexOf(" ", 3))
                        End If
                    Catch ex As Exception

                    End Try
                    ' Same letter search as in the per-year branch, so the text starts at its
                    ' first letter.
                    Dim _c As Char() = _text.ToCharArray
                    Dim _pos As Integer
                    For i As Integer = 0 To _c.Length - 1
                        If Char.IsLetter(_c(i)) Then
                            _pos = i
                            Exit For
                        End If
                    Next
                    _text = _text.Substring(_pos, _text.Length - _pos)
                    _infoCell.Value = _text
                Else
                    _infoCell.Value = "Patents with no Cpc-Classification"
                End If


                _viewRow.Cells.Add(_infoCell)

                _infoCell = New DataGridViewTextBoxCell
                _infoCell.Value = cl.Cnt
                _viewRow.Cells.Add(_infoCell)

                ' The key is compared with IpcId in frmTopClass_Ok when the use flags are set.
                _viewRow.Key = cl.IpcId

                _topClassFrm.lstClass.Rows.Add(_viewRow.Key, _viewRow)

                _i += 1
                _progress += 100 / _classLst.Count
                _topClassFrm.progressbar.GrayPercent = _progress
                Application.DoEvents()
                If _run <> _fillRun Then Exit Sub

            Next
        End If

        ' As in CreateIpcLst, only a complete fill shows the grid, sorts it by rank and sets the
        ' column size modes.
        _topClassFrm.lstClass.Visible = True
        _topClassFrm.lstClass.Sort(_topClassFrm.lstClass.Columns("clmRank"), System.ComponentModel.ListSortDirection.Ascending)

        _topClassFrm.lstClass.Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        _topClassFrm.lstClass.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
    End Sub

    Private Sub HideLoading()
        _topClassFrm.progressbar.Visible = False
        _topClassFrm.lblLoading.Visible = False
    End Sub

    ''' <summary>
    ''' Turns the checked rows into use flags on the stored results and passes the whole result set
    ''' to the chart creator. If no row is checked, it shows an error and builds no chart.
    ''' </summary>
    Private Sub frmTopClass_Ok() Handles _topClassFrm.OkClicked
        Try
            Dim _use As Boolean = _topClassFrm.chkCummulated.Checked
            Dim i As Integer = 0
            If _chartCrtr Is Nothing Then _chartCrtr = New ChartCreator
            If _isYearAnalise Then
                ' Flags are cleared first because the same result objects may already have been
                ' charted with another selection.
                For Each _cly As Analyse.ClassPerYearEty In _classPerYearLst.Values
                    _cly.use = False
                Next
                For Each viewR As SipViewRow In _topClassFrm.lstClass.Rows
                    ' The check cell's value is compared with True under late binding. A result is
                    ' flagged when its id equals the key of any checked row, and i counts the
                    ' checked rows.
                    If viewR.Cells(0).Value = True Then 'if use
                        i += 1
                        For Each _cly As Analyse.ClassPerYearEty In _classPerYearLst.Values
                            If _cly.id = viewR.Key Then _cly.use = True
                        Next
                    End If
                Next
                If i < 1 Then
                    Dim _dlg As New Common.Forms.DialogBox
                    _dlg.ShowError("Nothing selected")
                    Exit Sub
                Else
                    ' The per-year chart also receives the cumulated checkbox state and the date
                    ' type stored with the request; the plain chart below receives neither.
                    _chartCrtr.CreateIpcClassesPerYearChart(_classPerYearLst, _isMemberbased, _isIpc, _use, _dteType, _svrTabId)
                End If
            Else
                For Each _cl As Analyse.ClassEty In _classLst
                    _cl.Use = False
                Next
                For Each viewR As SipViewRow In _topClassFrm.lstClass.Rows
                    If viewR.Cells(0).Value = True Then 'if use
                        i += 1
                        For Each _cl As Analyse.ClassEty In _classLst
                            If _cl.IpcId = viewR.Key Then _cl.Use = True
                        Next
                    End If
                Next
                If i < 1 Then
                    Dim _dlg As New Common.Forms.DialogBox
                    _dlg.ShowError("Nothing selected")
                    Exit Sub
                Else
                    _chartCrtr.CreateIpcClassesChart(_classLst, _isMemberbased, _isIpc, _svrTabId)
                End If
            End If

        Catch ex As Exception
            ' Reported first and then shown to the user as a message box.
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replays the stored request with the new level and with the range and tab supplied by the
    ''' form, without a member list; the member-based flag still comes from the stored request.
    ''' </summary>
    Private Sub IpcLvlChanged(ByVal ipcLvl As Short, ByVal svrTabId As Long, ByVal range As Long) Handles _topClassFrm.IpcLvlChanged
        If _isYearAnalise Then
            StartIpcPerYear(_isMemberbased, _startYear, _endYear, _isIpc, ipcLvl, _dteType, range, Nothing, svrTabId)
        Else
            StartIpc(_isIpc, _isMemberbased, range, Nothing, svrTabId, ipcLvl)
        End If
    End Sub
    ''' <summary>
    ''' Same replay, but with the member list that comes with the form's event.
    ''' </summary>
    Private Sub IpcLvlMemLstChanged(ByVal ipcLvl As Short, ByVal memLst As Integer(), ByVal svrTabId As Long, ByVal range As Long) Handles _topClassFrm.IpcLvlChangedMemLst
        If _isYearAnalise Then
            StartIpcPerYear(_isMemberbased, _startYear, _endYear, _isIpc, ipcLvl, _dteType, range, memLst, svrTabId)
        Else
            StartIpc(_isIpc, _isMemberbased, range, memLst, svrTabId, ipcLvl)
        End If
    End Sub

#End Region

End Class
