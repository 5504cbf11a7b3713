''' <summary>
''' A dialog where the user sets the order of sort fields and picks ascending or descending for
''' each. On load it fills a grid from the saved server sort order. The up and down buttons move the
''' selected row and renumber the first column. OK calls ApplySettings, which sets the result list's
''' row sorter from the grid and then uploads the same order. Both OK and Cancel set DialogResult
''' and then hide the form rather than close it.
''' </summary>
Public Class FormSortOrder

    ''' <summary>
    ''' The result list given to the constructor; ApplySettings writes sort columns and directions
    ''' into its RowSorter.
    ''' </summary>
    Dim m_resultList As SipResultList

    Public Sub New(ByVal resultList As SipResultList)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        m_resultList = resultList

        colDirection.HeaderText = LngSelect.My.Resources.strings.direction
        colName.HeaderText = LngSelect.My.Resources.strings.order
        ' The direction combo enters edit mode as soon as its cell gets focus, so one click is
        ' enough to open it.
        lstSortOrder.EditMode = DataGridViewEditMode.EditOnEnter
        colIdx.ReadOnly = True
        colName.ReadOnly = True
        ' Item order matters: Load and ApplySettings treat index 0 as ascending and index 1 as
        ' descending.
        colDirection.Items.AddRange(New Object() {LngSelect.My.Resources.strings.ascending, LngSelect.My.Resources.strings.descending})
        colDirection.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton

    End Sub

    Private Sub FormSortOrder_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Icon = Drawing.Icon.FromHandle(My.Resources.sort.GetHicon)

        Me.Text = LngSelect.My.Resources.strings.order 'sortieren


        ' Header sorting is disabled so the row order stays the one set with the buttons. Columns
        ' 0 and 1 keep fixed widths, and column 2 fills the rest.
        lstSortOrder.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        lstSortOrder.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        lstSortOrder.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        lstSortOrder.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        lstSortOrder.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
        lstSortOrder.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        lstSortOrder.MultiSelect = False

        ' The saved order decides the starting rows; fields keyed 100 or 101 get no row.
        Dim existingSortOrder As SortFieldCollection = ServerSortOrder.GetList

        For Each field As SortField In existingSortOrder
            If Not (field.Key = 100 Or field.Key = 101) Then
                ' The position text is the row count before adding, plus one, so the third row
                ' added shows "3". The direction cell starts empty and is filled in the next loop.
                lstSortOrder.AddRow(field.Key, New Object() {(lstSortOrder.Rows.Count + 1).ToString, field.Text, ""})
            End If
        Next

        For Each row As RentaRia.DataGridViewRowExt In lstSortOrder.Rows
            Dim combo As DataGridViewComboBoxCell = row.Cells(colDirection.Index)
            Dim i As Integer = 0
            ' The same field is looked up again by the row's key. Descending selects item 1, and
            ' any other direction selects item 0.
            If existingSortOrder.FromColKey(row.Key).Direction = SortOrder.Descending Then i = 1
            combo.Value = combo.Items(i)
        Next

    End Sub

    Private Sub lstSortOrder_CurrentCellDirtyStateChanged(sender As System.Object, e As System.EventArgs) Handles lstSortOrder.CurrentCellDirtyStateChanged
        If lstSortOrder.IsCurrentCellDirty Then
            ' Hat der Benutzer die Maustaste betätigt, um eine
            ' neue Reference auszuwählen, so wird die Bearbeitung abgeschlossen, sodass dann 
            ' der Wert in die Zelle geschrieben wird.
            lstSortOrder.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub lstSortOrder_CellValueChanged(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles lstSortOrder.CellValueChanged
        If e.ColumnIndex = colDirection.Index And e.RowIndex > -1 Then
            Dim Row As RentaRia.DataGridViewRowExt = lstSortOrder.Rows(e.RowIndex)
            Dim value = lstSortOrder.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
        End If
    End Sub

    Private Sub lstSortOrder_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles lstSortOrder.KeyDown
        ' Abort edit by pressing <Esc>
        If e.KeyCode = Keys.Escape Then
            lstSortOrder.CancelEdit()
        End If
    End Sub

    Private Sub btnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        MoveRow(1)
    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        MoveRow(-1)
    End Sub

    ''' <summary>
    ''' idx is an offset: -1 moves up and +1 moves down. Nothing happens without a selection or when
    ''' the target lies outside the grid; for example, the top row moved up gives nb = -1.
    ''' </summary>
    Private Sub MoveRow(ByVal idx As Integer)

        If lstSortOrder.SelectedRows.Count > 0 Then
            Dim Row As DataGridViewRow = lstSortOrder.SelectedRows(0)
            Dim nb As Integer = Row.Index + idx
            If nb > -1 And nb < lstSortOrder.Rows.Count Then
                ' The target index is computed before removal, so a one-step move lands correctly
                ' either way. For example, moving index 2 down on a four-row grid removes it and
                ' inserts it at 3, the end.
                lstSortOrder.Rows.Remove(Row)
                lstSortOrder.Rows.Insert(nb, Row)
                Row.Selected = True
                ' Every row's position text is rewritten from its new index, so the numbers stay
                ' 1-based and gapless.
                For Each Row In lstSortOrder.Rows
                    Row.Cells(0).Value = (Row.Index + 1).ToString
                Next
            End If
        End If

    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' The settings are applied before the form hides, and the caller then sees the OK result.
        DialogResult = Windows.Forms.DialogResult.OK
        ApplySettings()
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub ApplySettings()
        Dim UploadFields As New SortFieldCollection
        ' Each column is placed first, so walking from the bottom up leaves the top grid row as
        ' the primary sort key.
        For i = lstSortOrder.Rows.Count - 1 To 0 Step -1 ' immer an erster Stelle einsortieren
            m_resultList.RowSorter.AddSortCol2(lstSortOrder.ItemByIndex(i).Key)
            Dim combo As DataGridViewComboBoxCell = lstSortOrder.ItemByIndex(i).Cells(2)
            Dim currentItem As Integer
            ' The selected text is matched against the items to find its index; index 0 maps to
            ' ascending and any other index to descending.
            For j = 0 To combo.Items.Count - 1
                Dim itemValue = combo.Items(j).ToString
                Dim selectedValue = combo.Value.ToString
                If itemValue = selectedValue Then
                    currentItem = j
                    Exit For
                End If
            Next
            Dim direction As SortOrder = Windows.Forms.SortOrder.None
            If currentItem = 0 Then
                direction = SortOrder.Ascending
            Else
                direction = SortOrder.Descending
            End If
            m_resultList.RowSorter.SetSortDirection(lstSortOrder.ItemByIndex(i).Key, direction)
            Dim sf = New SortField
            sf.Key = lstSortOrder.ItemByIndex(i).Key
            ' Pos holds the 0-based grid index, one less than the shown number, although the
            ' collection is filled in reverse grid order.
            sf.Pos = i
            sf.Direction = direction
            UploadFields.Add(sf)
        Next
        ' The whole collection is uploaded once, after every row has been applied locally.
        ServerSortOrder.Upload(UploadFields)
    End Sub

End Class
