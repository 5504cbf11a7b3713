' Shows one TextBox per column of a DataGridView, docked side by side with widths kept equal to
' the columns, and filters the grid by what is typed. Init builds the boxes and must run first.
' Each edit starts a worker thread that checks a MultipleCallHandler_Old with 500 before
' filtering, then runs the filter on the grid's thread through Invoke. A row passes only when
' every nonempty box is a case-insensitive substring of its column's cell. In row mode the grid is
' cleared and refilled from the list given to InitRows; otherwise rows are hidden in place and the
' visible count is raised.
Imports System.Threading
Imports System.Runtime.CompilerServices
Imports Common.Threading
Imports Common.Diagnostics
Imports Common.Forms

Namespace Controls

Public Class DataGridViewColumnFilter_Unused
    Inherits Panel

    Public Event FilterOperationReady()
    Public Event FilterChanged(ByVal visiblecount As Integer)
    ''' <summary>
    ''' The field is declared WithEvents so that the Handles clauses below follow whichever grid
    ''' Init assigns.
    ''' </summary>
    Private WithEvents mList As DataGridView = Nothing
    Private mFilterHandler As New MultipleCallHandler_Old(False)

    Private mFilterByRows As Boolean = False
    Private mRows As New List(Of SipViewRow)


    Public Sub Init(ByVal lst As DataGridView)
        mList = lst
        ' The old boxes are copied out before Clear so that each one can be unhooked and disposed.
        ' Calling Init again rebuilds the boxes for the new column set.
        Dim oldCtrls(Me.Controls.Count - 1) As Control
        Me.Controls.CopyTo(oldCtrls, 0)
        Me.Controls.Clear()
        For Each oldCtrl As Control In oldCtrls
            RemoveHandler oldCtrl.TextChanged, AddressOf Ctrl_TextChanged
            oldCtrl.Dispose()
        Next
        For Each col As DataGridViewColumn In mList.Columns
            Dim cctrl As Control = CreateCtrl(col)
            AddHandler cctrl.TextChanged, AddressOf Ctrl_TextChanged
            Me.Controls.Add(cctrl)
            ' Dock is laid out from the back of the z-order. Moving each new box to the front
            ' therefore puts earlier columns further left, matching the grid.
            Me.Controls.SetChildIndex(cctrl, 0)
        Next
    End Sub

    Public Property FilterByRows() As Boolean
        Get
            Return mFilterByRows
        End Get
        Set(ByVal value As Boolean)
            mFilterByRows = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the caller's list itself, not a copy, so later changes to that list are used by the
    ''' next row-mode filter.
    ''' </summary>
    Public Sub InitRows(ByVal inRows As List(Of SipViewRow))
        mRows = inRows
    End Sub

    Private Function CreateCtrl(ByVal c As DataGridViewColumn) As Control
        ' The box is named after the column index, and every later lookup finds a column's box by
        ' this name.
        Return New System.Windows.Forms.TextBox() With {.Name = c.Index.ToString, .Width = c.Width, .Dock = System.Windows.Forms.DockStyle.Left}
    End Function

    Private Sub mList_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles mList.ColumnWidthChanged
        ' A column added after Init has no box, so the name is checked first.
        If Me.Controls.ContainsKey(e.Column.Index.ToString) Then
            Me.Controls(e.Column.Index.ToString).Width = e.Column.Width
        End If
    End Sub

    Private Sub mList_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles mList.Resize
        For Each c As DataGridViewColumn In mList.Columns
            If Me.Controls.ContainsKey(c.Index.ToString) Then
                Me.Controls(c.Index.ToString).Width = c.Width
            End If
        Next
    End Sub

#Region "Filter"
    Private Sub Ctrl_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A new thread starts for every text change. The grid is only touched on its own thread,
        ' through StartFilter.
        Dim myThread As New Thread(AddressOf Thread_StartFilter)
        myThread.Name = "DataGridViewColumnFilter: StartFilter"
        myThread.Start()
    End Sub

    Private Sub Thread_StartFilter()
        Try
            If mFilterHandler.MayHandle(500) Then
                StartFilter()
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub


    Private Sub StartFilter()
        ' Invoke blocks this worker thread until the filter has finished on the grid's thread.
        mList.Invoke(New MethodInvoker(AddressOf INVOKE_StartFilter))
    End Sub

    Private Sub INVOKE_StartFilter()
        ' Row mode returns before the row-count check, so it has no 10000 limit.
        If mFilterByRows Then
            FilterAddRows()
            Return
        End If
        ' With 10001 rows the message is shown and no row is filtered.
        If mList.RowCount > 10000 Then
            Dim mesgBox As New Common.Forms.DialogBox
            mesgBox.ShowOk("unable to filter more than 10.000 entries", "SIP")
        Else
            FilterSetVisible()
        End If
    End Sub

    Private Sub FilterAddRows()
        Try
            ' The grid must be a SipExtendedView and every column must have a box from Init;
            ' otherwise the exception is caught and reported below.
            DirectCast(mList, SipExtendedView).Rows.Clear()
            For Each r As SipViewRow In mRows
                Dim allContained As Boolean = True
                For Each c As DataGridViewColumn In mList.Columns
                    Dim ctrl As Control = Me.Controls(c.Index.ToString)
                    Dim contained As Boolean = True
                    ' An empty box matches everything. A box holding only spaces has Length > 0
                    ' but trims to "", which every value contains. A cell whose Value is Nothing
                    ' is compared as an empty string.
                    If (ctrl.Text.Length > 0) Then
                        ' Example: the box text "Ab " becomes "ab", which matches a cell holding
                        ' "CAB".
                        contained = Convert.ToString(r.Cells(c.Index).Value).ToLower.Contains(ctrl.Text.Trim.ToLower)
                    End If
                    If Not contained Then
                        allContained = False
                        Exit For
                    End If
                Next
                If allContained Then
                    ' Each match is added with its Key and the SipViewRow itself, so matching rows
                    ' keep the order of mRows.
                    DirectCast(mList, SipExtendedView).Rows.Add(r.Key, r)
                End If
            Next
            ' Only row mode raises FilterOperationReady; only the visibility mode raises
            ' FilterChanged.
            RaiseEvent FilterOperationReady()
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub FilterSetVisible()
        Try
            Dim visibleCount As Integer = 0
            For Each r As DataGridViewRow In mList.Rows
                Dim allContained As Boolean = True
                For Each c As DataGridViewColumn In mList.Columns
                    Dim ctrl As Control = Me.Controls(c.Index.ToString)
                    Dim contained As Boolean = True
                    If (ctrl.Text.Length > 0) Then
                        contained = Convert.ToString(r.Cells(c.Index).Value).ToLower.Contains(ctrl.Text.Trim.ToLower)
                    End If
                    If Not contained Then
                        allContained = False
                        Exit For
                    End If
                Next
                ' The row for new entries stays visible and is counted, so a grid that has one
                ' reports at least 1 through FilterChanged.
                r.Visible = allContained OrElse r.IsNewRow
                If r.Visible Then
                    visibleCount += 1
                End If
            Next
            RaiseEvent FilterChanged(visibleCount)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub


#End Region

End Class

End Namespace
