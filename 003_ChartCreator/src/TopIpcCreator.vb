''' <summary>
''' Fills a ranked IPC list window with server data without blocking the caller. CreateTopIpcList
''' prepares the form on its UI thread, then starts a worker thread that requests the classes from
''' SvrTopClassification.GetClasses and hands them to BuildIpcLst. BuildIpcLst marshals the loading
''' display, the row fill and the hiding of the loading display onto the form's thread in that
''' order. One form, created in the constructor, is reused for every run. Its level-change events
''' start a new run with refresh set, and a fill in progress stops once FillRun changes. Unlike the
''' CPC creator, it has no label for entries without a classification and does not strip leading
''' non-letters from the text.
''' </summary>
Public Class TopIpcCreator : Inherits ClassificationCreator

#Region "Variable Declaration"

    ''' <summary>
    ''' Created once and reused for every run; WithEvents connects the Handles clauses for search
    ''' and level-change events.
    ''' </summary>
    Private WithEvents _topIpcFrm As FormTopIpc


#End Region

#Region "Events"

    ''' <summary>
    ''' Raised only by AddToInavSearch, with the form's arguments passed through unchanged.
    ''' </summary>
    Public Event AddToSearch(ByVal ipcLst() As IPCSelect.IPCItem, ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, ByVal smrtChk As Boolean)

#End Region


#Region "Constructors"

    ''' <summary>
    ''' The form is built on the constructing thread, which owns its handle and receives every
    ''' Invoke below.
    ''' </summary>
    Public Sub New(ByVal inType As ClassificationCreator.ClassType)
        Type = inType

        _topIpcFrm = New FormTopIpc("Top IPC", VelneZa.User.Login.ActiveUser)
    End Sub

#End Region

#Region "Create TopIpc Chart"

    ''' <summary>
    ''' Invoke blocks until PrepareForm has finished, so the form is always prepared before the
    ''' worker starts; ipcLvl defaults to 0 and goes to the server request.
    ''' </summary>
    Public Sub CreateTopIpcList(ByVal svrTabId As Long, ByVal range As Long, Optional ByVal memIds() As Integer = Nothing, Optional ByVal refresh As Boolean = False, Optional ByVal ipcLvl As Short = 0)
        If _topIpcFrm.InvokeRequired Then
            _topIpcFrm.Invoke(New DelegatePrepareForm(AddressOf PrepareForm), _topIpcFrm, memIds, svrTabId, refresh)
        Else
            PrepareForm(_topIpcFrm, memIds, svrTabId, refresh)
        End If

        ' Every call starts a new thread and returns immediately; nothing joins it.
        Dim threadTopIpcCreator As New Threading.Thread(Sub() THREAD_Start(svrTabId, range, memIds, ipcLvl))
        threadTopIpcCreator.Start()
    End Sub

    ''' <summary>
    ''' Worker thread body: on a False result it shows the error and builds nothing; exceptions are
    ''' reported and swallowed.
    ''' </summary>
    Private Sub THREAD_Start(ByVal svrTabId As Long, ByVal range As Long, ByVal memIds() As Integer, ByVal ipcLvl As Short)
        Try
            Dim ipcLst As New List(Of VelneZa.Analyse.ClassEty)

            ' The first flag (IPC) is True here, where the CPC creator passes False.
            If Not SvrTopClassification.GetClasses(svrTabId, True, True, ipcLvl, ipcLst, range, memIds) Then
                Dim dialogbox As New Common.Forms.DialogBox
                dialogbox.ShowError("Server Error in Analyse")
                Exit Sub
            End If

            BuildIpcLst(ipcLst)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread; the blocking Invokes keep columns, loading display, class list,
    ''' rows and hiding in that order.
    ''' </summary>
    Private Sub BuildIpcLst(ByVal ipcLst As List(Of VelneZa.Analyse.ClassEty))

        BuildColumns(_topIpcFrm)

        If _topIpcFrm.InvokeRequired Then
            _topIpcFrm.Invoke(New DelegateBuildLoading(AddressOf BuildLoading), _topIpcFrm)
        Else
            BuildLoading(_topIpcFrm)
        End If

        BuildClassList(ipcLst, _topIpcFrm)

        _topIpcFrm.SetClassList(ipcLst)

        If _topIpcFrm.InvokeRequired Then
            _topIpcFrm.Invoke(New DelegateBuildTopIpc(AddressOf BuildTopIpc), ipcLst)
        Else
            BuildTopIpc(ipcLst)
        End If
        If _topIpcFrm.InvokeRequired Then
            _topIpcFrm.Invoke(New DelegateHideLoading(AddressOf HideLoading))
        Else
            HideLoading()
        End If
    End Sub

    ''' <summary>
    ''' Builds one row per entry with five cells (position, name, text, count, percentage cell),
    ''' then sorts by count and stores the exact percentage in the last cell.
    ''' </summary>
    Private Sub BuildTopIpc(ByVal ipcLst As List(Of VelneZa.Analyse.ClassEty))
        ' Snapshot compared after each row; a newer run changes FillRun and ends this fill.
        Dim run As Integer = FillRun
        Dim text, counterString, percentString As String
        Dim controlLoadingPercentage As Double = 50
        Dim percentRate As Double
        For i As Integer = 0 To ipcLst.Count - 1
            Dim row As New Common.Controls.SipViewRow
            Dim cell As New DataGridViewTextBoxCell
            cell.Value = i + 1
            row.Cells.Add(cell)

            cell = New DataGridViewTextBoxCell
            cell.Value = ipcLst(i).IpcName
            row.Cells.Add(cell)

            cell = New DataGridViewTextBoxCell
            ' Unlike the CPC creator, a null text is not checked first: IndexOf throws, the error
            ' is reported and the cell gets no value.
            text = ipcLst(i).IpcText

            Try
                ' Cuts at the first space from index 5, else from index 3; "A01B 1/00 Hand tools"
                ' becomes " Hand tools", and the leading space is kept.
                If text.IndexOf(" ", 5, StringComparison.CurrentCulture) <> -1 Then
                    text = text.Substring(text.IndexOf(" ", 5, StringComparison.CurrentCulture), text.Length - text.IndexOf(" ", 5, StringComparison.CurrentCulture))
                ElseIf text.IndexOf(" ", 3, StringComparison.CurrentCulture) <> -1 Then
                    text = text.Substring(text.IndexOf(" ", 3, StringComparison.CurrentCulture), text.Length - text.IndexOf(" ", 3, StringComparison.CurrentCulture))
                End If
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
            End Try

            cell.Value = text
            row.Cells.Add(cell)

            cell = New DataGridViewTextBoxCell
            cell.Value = ipcLst(i).Cnt

            row.Cells.Add(cell)

            Dim progrerssCell As New Common.Controls.SipProgressCellSimple
            ' Cnt as a percent of MaxVal: Cnt 25 and MaxVal 200 give 12.5, shown as "12.50".
            percentRate = ipcLst(i).MaxVal / 100
            percentRate = ipcLst(i).Cnt / percentRate
            percentRate = Math.Round(percentRate, 2)

            If percentRate < 10 Then
                percentString = "  " & Format(percentRate, "n")
            Else
                percentString = Format(percentRate, "n")
            End If

            ' Pads MaxVal by its digit count so the labels align, e.g. "      200 (12.50%)".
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
            _topIpcFrm.lstTopIpc.Rows.Add(row.Key, row)

            ' Moves the progress bar from 50 up to 100 in equal steps, one per row.
            controlLoadingPercentage = controlLoadingPercentage + (50 / ipcLst.Count)
            _topIpcFrm.progressbar.GrayPercent = CInt(controlLoadingPercentage)
            ' DoEvents lets the progress bar repaint between rows while this runs on the UI
            ' thread; after a level change's new run this fill stops.
            Application.DoEvents()
            If run <> FillRun Then Exit Sub
        Next
        _topIpcFrm.lstTopIpc.Visible = True
        ' Sorts highest count first; the position numbers keep their pre-sort values.
        _topIpcFrm.lstTopIpc.Sort(_topIpcFrm.lstTopIpc.Columns("clmCount"), System.ComponentModel.ListSortDirection.Descending)
        ' Stores the unrounded percentage, finding the entry by the row's current position.
        For Each row As Common.Controls.SipViewRow In _topIpcFrm.lstTopIpc.Rows
            percentRate = ipcLst(row.Index).MaxVal / 100
            percentRate = ipcLst(row.Index).Cnt / percentRate

            row.Cells.Item(4).Value = percentRate
        Next
        _topIpcFrm.lstTopIpc.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
    End Sub

    Private Sub HideLoading()
        _topIpcFrm.progressbar.Visible = False
        _topIpcFrm.lblLoading.Visible = False
    End Sub

    ''' <summary>
    ''' True exactly when the form is visible.
    ''' </summary>
    Public ReadOnly Property IsVisible() As Boolean
        Get
            If Not _topIpcFrm.Visible Then Return False

            Return True
        End Get
    End Property

    ''' <summary>
    ''' The list window, which the host keeps to show, hide and translate it.
    ''' </summary>
    Public ReadOnly Property TopIpcFrm() As FormTopIpc
        Get
            Return _topIpcFrm
        End Get
    End Property

    Private Sub AddToInavSearch(ByVal ipcLst() As IPCSelect.IPCItem, ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, ByVal smrtChk As Boolean) Handles _topIpcFrm.AddToSearch
        RaiseEvent AddToSearch(ipcLst, eclaChk, cpcChk, icoChk, ipcChk, smrtChk)
    End Sub

#End Region


    ''' <summary>
    ''' Reruns the pipeline for the new level on a new thread, with refresh True and no member list.
    ''' </summary>
    Private Sub IpcLvlChanged(ByVal ipcLvl As Short, ByVal svrTabId As Long, ByVal range As Long) Handles _topIpcFrm.IpcLvlChanged
        CreateTopIpcList(svrTabId, range, , True, ipcLvl)
    End Sub
    ''' <summary>
    ''' Same as the handler above, but the form's member list is passed through as memIds.
    ''' </summary>
    Private Sub IpcLvlChangedMemlst(ByVal ipcLvl As Short, ByVal memLst() As Integer, ByVal svrTabId As Long, ByVal range As Long) Handles _topIpcFrm.IpcLvlChangedMemLst
        CreateTopIpcList(svrTabId, range, memLst, True, ipcLvl)
    End Sub

#Region "Delegates"

    ''' <summary>
    ''' Signatures match the methods passed to Invoke so they can run on the form's thread.
    ''' </summary>
    Private Delegate Sub DelegateBuildLoading(ByVal frm As FormTopIpc)
    Private Delegate Sub DelegateBuildTopIpc(ByVal ipcLst As List(Of VelneZa.Analyse.ClassEty))
    Private Delegate Sub DelegateHideLoading()
    Private Delegate Sub DelegatePrepareForm(ByVal frm As FormTopIpc, ByVal memIds() As Integer, ByVal svrTabId As Long, ByVal refresh As Boolean)

#End Region
End Class
