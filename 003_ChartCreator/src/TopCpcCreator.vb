''' <summary>
''' Fills a ranked CPC list window with server data without blocking the caller. CreateTopCpcList
''' prepares the form on its UI thread, then starts a worker thread that requests the classes from
''' SvrTopClassification.GetClasses and hands them to BuildCpcLst. BuildCpcLst marshals three steps
''' onto the form's thread in order: the loading display, the row fill, then hiding the loading
''' display. One form, created in the constructor, is reused for every run. Its level-change events
''' call CreateTopCpcList again with refresh set, and a fill in progress stops once FillRun no
''' longer matches the value it started with.
''' </summary>
Public Class TopCpcCreator
    Inherits ClassificationCreator

#Region "Variable Declaration"

    ''' <summary>
    ''' Created once and reused by every run; WithEvents is what lets the Handles clauses below
    ''' receive the form's search and level-change events.
    ''' </summary>
    Private WithEvents _topCpcFrm As FormTopIpc

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised only by AddToInavSearch, with the form's arguments passed through unchanged.
    ''' </summary>
    Public Event AddToSearch(ByVal ipcLst() As IPCSelect.IPCItem, ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, ByVal smrtChk As Boolean)

#End Region


#Region "Constructors"

    ''' <summary>
    ''' Type is set on the base class; the form is built on the constructing thread, which therefore
    ''' owns its handle and is the target of every Invoke below.
    ''' </summary>
    Public Sub New(ByVal inType As ClassificationCreator.ClassType)
        Type = inType

        _topCpcFrm = New FormTopIpc("Top CPC", VelneZa.User.Login.ActiveUser)
    End Sub

#End Region

#Region "Create TopIpc Chart"

    ''' <summary>
    ''' Invoke blocks until PrepareForm has finished, so the form is always prepared before the
    ''' worker thread starts; refresh reaches only PrepareForm, while memIds and cpcLvl are passed
    ''' on to the server request.
    ''' </summary>
    Public Sub CreateTopCpcList(ByVal svrTabId As Long, ByVal range As Long, Optional ByVal memIds() As Integer = Nothing, Optional ByVal refresh As Boolean = False, Optional ByVal cpcLvl As Short = 0)
        If _topCpcFrm.InvokeRequired Then
            _topCpcFrm.Invoke(New DelegatePrepareForm(AddressOf PrepareForm), _topCpcFrm, memIds, svrTabId, refresh)
        Else
            PrepareForm(_topCpcFrm, memIds, svrTabId, refresh)
        End If

        ' Every call starts a new thread and returns at once; nothing waits for or joins it.
        Dim threadTopCpcCreator As New Threading.Thread(Sub() THREAD_Start(svrTabId, range, memIds, cpcLvl))
        threadTopCpcCreator.Start()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread; on a False result it shows the error and returns without building
    ''' any rows; any exception is reported and swallowed, so the thread ends quietly.
    ''' </summary>
    Private Sub THREAD_Start(ByVal svrTabId As Long, ByVal range As Long, ByVal memIds() As Integer, ByVal cpcLvl As Short)
        Try
            Dim cpcLst As New List(Of VelneZa.Analyse.ClassEty)

            ' The first flag (IPC) is False here, where the IPC creator passes True. Otherwise the
            ' two server calls are the same.
            If Not SvrTopClassification.GetClasses(svrTabId, False, True, cpcLvl, cpcLst, range, memIds) Then
                Dim dialogbox As New Common.Forms.DialogBox
                dialogbox.ShowError("Server Error in Analyse")
                Exit Sub
            End If

            BuildCpcLst(cpcLst)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Each Invoke blocks, so columns, loading display, class list, rows
    ''' and the hiding of the loading display happen strictly in this order.
    ''' </summary>
    Private Sub BuildCpcLst(ByVal cpcLst As List(Of VelneZa.Analyse.ClassEty))
        BuildColumns(_topCpcFrm)

        If _topCpcFrm.InvokeRequired Then
            _topCpcFrm.Invoke(New DelegateBuildLoading(AddressOf BuildLoading), _topCpcFrm)
        Else
            BuildLoading(_topCpcFrm)
        End If

        BuildClassList(cpcLst, _topCpcFrm)

        ' Gives the form the same list the rows are built from in the next step.
        _topCpcFrm.SetClassList(cpcLst)

        If _topCpcFrm.InvokeRequired Then
            _topCpcFrm.Invoke(New DelegateBuildTopIpc(AddressOf BuildTopIpc), cpcLst)
        Else
            BuildTopIpc(cpcLst)
        End If

        If _topCpcFrm.InvokeRequired Then
            _topCpcFrm.Invoke(New DelegateHideLoading(AddressOf HideLoading))
        Else
            HideLoading()
        End If
    End Sub

    ''' <summary>
    ''' Builds one row per entry with five cells (position, name, shortened text, count, percentage
    ''' cell), then sorts by count and stores the exact percentage in the last cell.
    ''' </summary>
    Private Sub BuildTopIpc(ByVal ipcLst As List(Of VelneZa.Analyse.ClassEty))
        ' Snapshot compared after every row; a newer run changes FillRun and ends this fill.
        Dim run As Integer = FillRun
        Dim text, counterString, percentString As String
        Dim controlLoadingPercentage As Double = 50
        Dim percentRate As Double
        For i As Integer = 0 To ipcLst.Count - 1
            Dim row As New Common.Controls.SipViewRow
            Dim cell As New DataGridViewTextBoxCell
            ' Position in server order; the later sort does not renumber it.
            cell.Value = i + 1
            row.Cells.Add(cell)

            cell = New DataGridViewTextBoxCell
            ' An IpcId of 0 marks patents with no classification: the name shows "0" and the text
            ' shows the fixed label below.
            If Not ipcLst(i).IpcId = 0 Then
                cell.Value = ipcLst(i).IpcName
            Else
                cell.Value = "0"
            End If
            row.Cells.Add(cell)

            cell = New DataGridViewTextBoxCell
			' Drops the code before the description: cut at the first space from index 5, else
			' from index 3. "A01B 1/00 Hand tools" has a space at index 9, giving " Hand tools",
			' which the letter scan turns into "Hand tools". Text shorter than five characters
			' throws in IndexOf; that is reported and the text is kept as it was.
			If Not ipcLst(i).IpcId = 0 Then
				text = ipcLst(i).IpcText
				' Null or empty text leaves the cell without a value.
				If Not String.IsNullOrEmpty(text) Then
					Try
						If text.IndexOf(" ", 5, StringComparison.CurrentCulture) <> -1 Then
							text = text.Substring(text.IndexOf(" ", 5, StringComparison.CurrentCulture), text.Length - text.IndexOf(" ", 5, StringComparison.CurrentCulture))
						ElseIf text.IndexOf(" ", 3, StringComparison.CurrentCulture) <> -1 Then
							text = text.Substring(text.IndexOf(" ", 3, StringComparison.CurrentCulture), text.Length - text.IndexOf(" ", 3, StringComparison.CurrentCulture))
						End If

					Catch ex As Exception
						Common.Diagnostics.ErrorReporting.ReportError(ex)
					End Try
					' Strips leading non-letters, such as the space left by the cut.
					Dim strArr() As Char = text.ToCharArray
					Dim firstLetterIndex As Integer
					For x As Integer = 0 To strArr.Length - 1
						If Char.IsLetter(strArr(x)) Then
							firstLetterIndex = x
							Exit For
						End If
					Next
					text = text.Substring(firstLetterIndex, text.Length - firstLetterIndex)
					cell.Value = text
				End If
			Else
				cell.Value = "Patents with no Cpc-Classification"
			End If

			row.Cells.Add(cell)

            cell = New DataGridViewTextBoxCell
            cell.Value = ipcLst(i).Cnt

            row.Cells.Add(cell)

            Dim progrerssCell As New Common.Controls.SipProgressCellSimple
            ' Cnt / (MaxVal / 100) is the count as a percent of MaxVal, e.g. Cnt 25 and MaxVal 200
            ' give 12.5.
            percentRate = ipcLst(i).MaxVal / 100
            percentRate = ipcLst(i).Cnt / percentRate
            percentRate = Math.Round(percentRate, 2)

            ' Format "n" gives two decimals, so 12.5 shows as "12.50"; values under 10 get two
            ' leading spaces, e.g. "  7.25", to line up with two-digit values.
            If percentRate < 10 Then
                percentString = "  " & Format(percentRate, "n")
            Else
                percentString = Format(percentRate, "n")
            End If

            ' Pads MaxVal by its digit count so labels line up. The label shows MaxVal rather than
            ' Cnt, e.g. "      200 (12.50%)".
            If ipcLst(i).MaxVal < 10 Then
                counterString = "          " & ipcLst(i).MaxVal
            ElseIf ipcLst(i).MaxVal < 100 Then
                counterString = "        " & ipcLst(i).MaxVal
            ElseIf ipcLst(i).MaxVal < 1000 Then
                counterString = "      " & ipcLst(i).MaxVal
            ElseIf ipcLst(i).MaxVal < 10000 Then
                counterString = "    " & ipcLst(i).MaxVal
            ElseIf ipcLst(i).MaxVal < 100000 Then
                counterString = "  " & ipcLst(i).MaxVal
            Else
                counterString = ipcLst(i).MaxVal.ToString
            End If

            progrerssCell.ToolTipText = counterString & " (" & percentString & "%)"

            progrerssCell.Text = counterString & " (" & percentString & "%)"
            row.Cells.Add(progrerssCell)

            row.Key = ipcLst(i).IpcId
            ' The row is added under its IpcId key.
            _topCpcFrm.lstTopIpc.Rows.Add(row.Key, row)

            ' Starts at 50 and adds 50/Count per row, so the last row reaches 100; with 4 rows
            ' that is 62.5, 75, 87.5, 100, shown as 62, 75, 88, 100 because CInt rounds halves to
            ' even.
            controlLoadingPercentage = controlLoadingPercentage + (50 / ipcLst.Count)
            _topCpcFrm.progressbar.GrayPercent = CInt(controlLoadingPercentage)
            ' This runs on the UI thread, so DoEvents lets the progress bar repaint between rows;
            ' after a level change's new run this fill stops.
            Application.DoEvents()
            If run <> FillRun Then Exit Sub
        Next
        _topCpcFrm.lstTopIpc.Visible = True
        ' Sorts by count, highest first; the position numbers in the first column keep their
        ' pre-sort values.
        _topCpcFrm.lstTopIpc.Sort(_topCpcFrm.lstTopIpc.Columns("clmCount"), System.ComponentModel.ListSortDirection.Descending)
        ' Lets the text column take the remaining width.
        _topCpcFrm.lstTopIpc.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        _topCpcFrm.IpcSelected = True
        ' Replaces each percentage cell's value with the unrounded percentage, finding the entry
        ' by the row's current position.
        For Each row As Common.Controls.SipViewRow In _topCpcFrm.lstTopIpc.Rows
            percentRate = ipcLst(row.Index).MaxVal / 100
            percentRate = ipcLst(row.Index).Cnt / percentRate

            row.Cells.Item(4).Value = percentRate
        Next
        _topCpcFrm.lstTopIpc.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
    End Sub

    ''' <summary>
    ''' Called through Invoke only after every row has been added.
    ''' </summary>
    Private Sub HideLoading()
        _topCpcFrm.progressbar.Visible = False
        _topCpcFrm.lblLoading.Visible = False
    End Sub

    Private Sub AddToInavSearch(ByVal ipcLst() As IPCSelect.IPCItem, ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, ByVal smrtChk As Boolean) Handles _topCpcFrm.AddToSearch
        RaiseEvent AddToSearch(ipcLst, eclaChk, cpcChk, icoChk, ipcChk, smrtChk)
    End Sub

#End Region

    ''' <summary>
    ''' True exactly when the form is visible.
    ''' </summary>
    Public ReadOnly Property IsVisible() As Boolean
        Get
            If Not _topCpcFrm.Visible Then Return False

            Return True
        End Get
    End Property

    ''' <summary>
    ''' The list window, which the host keeps to show, hide and translate it.
    ''' </summary>
    Public ReadOnly Property TopCpcFrm() As FormTopIpc
        Get
            Return _topCpcFrm
        End Get
    End Property

    ''' <summary>
    ''' A level change without a member list reruns the whole pipeline on a new thread, with refresh
    ''' True and memIds left as Nothing.
    ''' </summary>
    Private Sub IpcLvlChanged(ByVal ipcLvl As Short, ByVal svrTabId As Long, ByVal range As Long) Handles _topCpcFrm.IpcLvlChanged
        CreateTopCpcList(svrTabId, range, , True, ipcLvl)
    End Sub
    ''' <summary>
    ''' Same as the handler above, but the form's member list is passed through as memIds.
    ''' </summary>
    Private Sub IpcLvlChangedMemlst(ByVal ipcLvl As Short, ByVal memLst() As Integer, ByVal svrTabId As Long, ByVal range As Long) Handles _topCpcFrm.IpcLvlChangedMemLst
        CreateTopCpcList(svrTabId, range, memLst, True, ipcLvl)
    End Sub

#Region "Delegates"

    ''' <summary>
    ''' Signatures match the methods handed to Invoke, which needs a delegate to call them on the
    ''' form's thread.
    ''' </summary>
    Private Delegate Sub DelegateBuildColumns(ByVal ipcFrm As FormTopIpc)
    Private Delegate Sub DelegateBuildLoading(ByVal frm As FormTopIpc)
    Private Delegate Sub DelegateBuildTopIpc(ByVal ipcLst As List(Of VelneZa.Analyse.ClassEty))
    Private Delegate Sub DelegateHideLoading()
    Private Delegate Sub DelegatePrepareForm(ByVal frm As FormTopIpc, ByVal memIds() As Integer, ByVal svrTabId As Long, ByVal refresh As Boolean)

#End Region
End Class
