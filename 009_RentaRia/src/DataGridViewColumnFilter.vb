Imports System.Windows.Forms
Imports System.Threading
Imports System.Drawing
Imports InavBasics.Threading


'''<summary>Class to add a filtering row to a DataGridView.</summary>
Public Class DataGridViewColumnFilter
    Inherits Panel

#Region " constructor "
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region " Events "
    Public Event FilterOperationReady()
    Public Event FilterChanged(ByVal visiblecount As Integer)
#End Region

#Region " Members "
    Private WithEvents mList As DataGridView = Nothing
    Private mFilterHandler As New MultipleCallHandler(False)
#End Region

    ''' <summary>attach this control to a DataGridView</summary>
    ''' <param name="lst">DataGridView</param>
    ''' <remarks>be sure the column headings are set</remarks>
    Public Sub Init(ByVal lst As DataGridView)
        ' Needs the columns to exist already. Each column gets one text box named by its
        ' index, and the filter looks the boxes up by that name.
        mList = lst
        Do While Controls.Count > 0
            Controls(0).Dispose()
        Loop
        Controls.Clear()
        For Each col As DataGridViewColumn In mList.Columns
            Dim ctrl As Control = CreateCtrl(col)
            AddHandler ctrl.TextChanged, AddressOf Ctrl_TextChanged
            Controls.Add(ctrl)
            ' Docking is laid out from the highest child index down, so putting each new box
            ' at index 0 lines the boxes up left to right in column order.
            Controls.SetChildIndex(ctrl, 0)
        Next
    End Sub

    Private mFilterByRows As Boolean = False
    Public Property FilterByRows() As Boolean
        Get
            Return mFilterByRows
        End Get
        Set(ByVal value As Boolean)
            mFilterByRows = value
        End Set
    End Property

    ''' <summary>Initializes the rows to search in.</summary>
    Private mRows As New List(Of DataGridViewRowExt)
    Public Sub InitRows(ByVal inRows As List(Of DataGridViewRowExt))
        mRows = inRows
    End Sub

    ''' <summary>called from Init(), create one Control per Column. Filter will be done IN this Control (not external).</summary>
    Private Function CreateCtrl(ByVal c As DataGridViewColumn) As Control
        Return New TextBox With {.Name = c.Index.ToString, _
          .Width = c.Width, _
          .Dock = DockStyle.Left}
    End Function

    ''' <summary>Handles resizing of a column if events are activated.</summary>
    Private Sub mList_ColumnWidthChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs) Handles mList.ColumnWidthChanged
        ' Columns added after Init have no box, so the lookup is guarded.
        If Me.Controls.ContainsKey(e.Column.Index.ToString) Then
            Controls.Item(e.Column.Index.ToString).Width = e.Column.Width
        End If
    End Sub

    Private Sub mList_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles mList.Resize
        For Each col As DataGridViewColumn In mList.Columns
            If Me.Controls.ContainsKey(col.Index.ToString) Then
                Controls.Item(col.Index.ToString).Width = col.Width
            End If
        Next
    End Sub

    Private Sub Ctrl_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Every text change starts its own thread. Only calls that MayHandle(500) lets through
        ' go on to filter.
        Dim thrd As Thread = New Thread(AddressOf Thread_StartFilter)
        thrd.Name = "DataGridViewColumnFilter: StartFilter"
        thrd.Start()
    End Sub

    Private Sub Thread_StartFilter()
        Try
            If mFilterHandler.MayHandle(500) Then StartFilter()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>A Thread in the background or a change in visibility, calls this function to do the filter work.</summary>
    Private Sub StartFilter()
        ' Invoke runs the filter on the grid's UI thread and blocks this worker until it is
        ' done. All grid and text box access therefore happens on the UI thread.
        mList.Invoke(New MethodInvoker(AddressOf INVOKE_StartFilter))
    End Sub

    ''' <summary>Kick off work (filter) in the Window's Thread to keep reentrance.</summary>
    Private Sub INVOKE_StartFilter()
        If mFilterByRows Then
            FilterAddRows()
        Else
            ' The 10,000-row limit applies only when hiding rows. FilterByRows rebuilds the
            ' grid from mRows without it.
            If mList.RowCount > 10000 Then
                ' because we will do filtering , which is expensive regarding time and memory, we limit to 10.000 Rows
                MsgBox("Unable to filter more than 10.000 entries", MsgBoxStyle.Information)
                Exit Sub
            End If
            FilterSetVisible()
        End If
    End Sub

    Private Sub FilterAddRows()
        ' fills mList by a matching FilterText
        Try
            ' Clear the Rows 
            Dim dgvRowX As DataGridViewExt = mList
            ' The grid is emptied and refilled from mRows, so mRows must hold the full
            ' unfiltered set with the same column layout.
            dgvRowX.Rows.Clear()

            ' Add the rows
            For Each sourceRow As DataGridViewRowExt In mRows
                Dim bShowRow As Boolean = True
                ' Filter
                For Each col As DataGridViewColumn In mList.Columns
                    ' Every column needs its text box, so columns must not change after Init.
                    Dim ctrl As Control = Controls.Item(col.Index.ToString)
                    Dim bContained As Boolean = True
                    If ctrl.Text.Length > 0 Then
                        ' Case-insensitive substring match. A box holding only spaces trims to
                        ' "", which every value contains. A cell without a value counts as "".
                        bContained = (Convert.ToString(sourceRow.Cells(col.Index).Value).ToLower.Contains(ctrl.Text.Trim.ToLower))
                    End If

                    ' If it fails for any column, don't show the row and skip next columns
                    If Not bContained Then
                        bShowRow = False
                        Exit For
                    End If
                Next
                If bShowRow Then
                    ' Duplicate keys in mRows show once; this includes all rows still keyed
                    ' -1.
                    dgvRowX.AddRowAsCopyOf(sourceRow, True)
                End If
            Next
            RaiseEvent FilterOperationReady()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FilterSetVisible()
        Try
            Dim visibleCount As Integer = 0
            ' Filter
            For Each Row As DataGridViewRow In mList.Rows
                Dim bShowRow As Boolean = True
                For Each col As DataGridViewColumn In mList.Columns
                    Dim ctrl As Control = Controls.Item(col.Index.ToString)
                    Dim bContained As Boolean = True
                    If ctrl.Text.Length > 0 Then
                        bContained = (Convert.ToString(Row.Cells(col.Index).Value).ToLower.Contains(ctrl.Text.Trim.ToLower))
                    End If

                    ' If it fails for any column, don't show the row and skip next columns
                    If Not bContained Then
                        bShowRow = False
                        Exit For
                    End If
                Next
                ' A row stays visible only if it matches every non-empty box, so with all
                ' boxes empty every row is shown.
                If Not bShowRow AndAlso Row Is mList.CurrentRow Then mList.CurrentCell = Nothing
                Row.Visible = bShowRow
                If Row.Visible Then
                    visibleCount += 1
                End If
            Next
            ' set visibility and trigger event
            RaiseEvent FilterChanged(visibleCount)
        Catch ex As Exception

        End Try
    End Sub
End Class
