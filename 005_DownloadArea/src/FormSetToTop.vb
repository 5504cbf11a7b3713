' Implements a dialog where the user picks countries from a full list into an ordered top list and
' saves that order as server user options. LoadCountries must run first: it reads the country code
' list and the saved options into countryList and topList, and FillCCList and FillTopList then
' fill the two grids from them. A country on the top list is not deleted from the left grid but
' hidden, and it is matched back by the code text in cell 0. Reordering in the top list removes
' the selected rows and reinserts them through InsertRows at a target index. The form is only ever
' hidden, and isOk tells the caller whether OK ended it.
Imports System.ComponentModel
Imports RentaRia

Public Class FormSetToTop

#Region "classmembers"
    ''' <summary>
    ''' Set True only by btnOk; Cancel, or closing while visible, sets it False.
    ''' </summary>
    Public isOk As Boolean
    ''' <summary>
    ''' The pos field is used as the grid row key: in countryList it equals the ccId, and in topList
    ''' it is the saved position.
    ''' </summary>
    Private Structure TypeCountry
        Public ccId As Long
        Public cc As String
        Public text As String
        Public pos As Integer
    End Structure
    ''' <summary>
    ''' Keyed by country code; SetTopList uses it to map a top-list row's cell 0 back to its ccId. A
    ''' duplicate code would make Add throw.
    ''' </summary>
    Private countryList As New Generic.Dictionary(Of String, TypeCountry)
    ''' <summary>
    ''' Keyed by saved position, so two saved options with the same Val2 would make Add throw.
    ''' </summary>
    Private topList As New Generic.Dictionary(Of Integer, TypeCountry)
    ''' <summary>
    ''' Highest key used in the top list so far; InsertRows increments it before each copied row, so
    ''' with no saved entries the first copy gets key 0.
    ''' </summary>
    Private _topListMaxIdx As Integer = -1
    Private topListCanDrag As Boolean
#End Region

#Region "Ctor"
    Public Sub New()
        MyBase.New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = LngSelect.My.Resources.strings.setToTop
        Me.DataGridViewTextBoxColumn4.HeaderText = LngSelect.My.Resources.strings.country
        Me.DataGridViewTextBoxColumn2.HeaderText = LngSelect.My.Resources.strings.country
        colCountry.HeaderText = LngSelect.My.Resources.strings.country
        Me.CountryColumn.HeaderText = LngSelect.My.Resources.strings.country

        lblAllEtys.Text = LngSelect.LocalisationDb.GetLng(268)
        lblTopList.Text = "Top List " & LngSelect.LocalisationDb.GetLng(32)
    End Sub
#End Region

#Region "load/fill"
    Private Sub frmSetToTop_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = Drawing.Icon.FromHandle(My.Resources.setToTop.GetHicon)
        ' LoadCountries must precede both Fill calls, which only read the dictionaries it fills.
        LoadCountries()
        FillCCList()
        FillTopList()

        ctrlCCList.Sort(ctrlCCList.Columns(0), ListSortDirection.Ascending)

    End Sub


    Private Sub FillCCList()
        For Each t As TypeCountry In countryList.Values
            ' The key is t.pos, which LoadCountries set to the ccId, so ItemByKey(t.pos) below
            ' finds the row just added.
            ctrlCCList.AddRow(t.pos, {t.cc, t.text})

            ' Linear scan of topList for each country; a country already on the top list stays in
            ' the grid but hidden.
            If IsInTopList(t.cc) Then
                ctrlCCList.ItemByKey(t.pos).Visible = False
            End If

        Next
    End Sub

    Private Function IsInTopList(ByVal cc As String) As Boolean
        For Each t As TypeCountry In topList.Values
            If t.cc.Equals(cc) Then
                Return True
            End If
        Next

        Return False
    End Function
    Private Sub FillTopList()

        ' Adds rows in ascending pos order by scanning topList once per index. Only entries whose
        ' pos lies in 0..Count-1 are added; e.g. saved positions 0, 1 and 3 give Count 3 and idx
        ' 0..2, so the entry at 3 is not shown.
        For idx As Integer = 0 To topList.Values.Count - 1
            For Each t As TypeCountry In topList.Values
                If idx = t.pos Then
                    ctrlTopList.AddRow(t.pos, {t.cc, t.text})
                End If
            Next
        Next
    End Sub

    Private Sub LoadCountries()

        ' Each option under this key pairs Val1 (a ccId) with Val2 (a position), the same pairs
        ' SetTopList writes.
        Dim svrOpts() As VelneZa.ServerOptionList.SvrOpt = New VelneZa.ServerOptionList(VelneZa.ServerUserOptions.UserOptions, "SetToTopList").GetOptionList

        ' mapping der lngcodes an lngtexte
        Dim list As List(Of INavOptions.SIPConst.CountryCode) = INavOptions.ExtendedInterface.Default.ConstXml.CountryCodeList
        list.Sort(New INavOptions.SIPConst.CountryCcComparer)

        Dim t As TypeCountry
        For Each cntry As INavOptions.SIPConst.CountryCode In list
            t = New TypeCountry
            t.ccId = cntry.CcId
            t.cc = cntry.Cc
            t.text = cntry.Text
            ' The left grid's row keys are therefore the ccIds.
            t.pos = cntry.CcId


            countryList.Add(t.cc, t)

            ' Only the first option matching this ccId is used, because of the Exit For.
            For Each svrOpt As VelneZa.ServerOptionList.SvrOpt In svrOpts
                If svrOpt.Val1 = t.ccId Then

                    ' Tracks the largest saved position so keys given to later copies start above
                    ' every loaded key.
                    If _topListMaxIdx < svrOpt.Val2 Then
                        _topListMaxIdx = svrOpt.Val2
                    End If

                    Dim t2 As New TypeCountry
                    t2.ccId = t.ccId
                    t2.cc = t.cc
                    t2.text = t.text
                    t2.pos = svrOpt.Val2

                    topList.Add(t2.pos, t2)
                    Exit For
                End If
            Next

        Next
    End Sub

#End Region
#Region "set selection"
    Private Sub SetSelection(ByVal ctrl As RentaRia.DataGridViewExt, ByVal rows As IEnumerable(Of DataGridViewRow))
        ' Clears first, so only the passed rows end up selected.
        ctrl.ClearSelection()
        For Each row As DataGridViewRow In rows
            row.Selected = True
        Next
    End Sub
#End Region

#Region "insert/remove rows in datagrid"
    Private Sub RemoveRows(ByVal rows As DataGridViewRowCollection, ByVal rowsToDel As IEnumerable(Of DataGridViewRow))
        ' Rows are removed by reference; callers pass a snapshot from GetSelRowList rather than
        ' the live SelectedRows, which changes as rows are removed.
        For Each row As DataGridViewRow In rowsToDel
            rows.Remove(row)
        Next

    End Sub
    ''' <summary> insert a row in a datagrid
    '''  </summary>
    ''' <param name="ctrl"> datagridview</param>
    ''' <param name="rowsToInsert">list of rows to insert</param>
    ''' <param name="pos">pos to insert</param>
    ''' <param name="bSelectInsertedRows">select inserted rows</param>
    ''' <param name="makeCopy">create new entrys</param>
    ''' <remarks>makecopy: if rowstoinsert from dgv -> make true</remarks>
    Private Sub InsertRows(ByVal ctrl As RentaRia.DataGridViewExt, ByVal rowsToInsert As List(Of RentaRia.DataGridViewRowExt), ByVal pos As Integer, ByVal bSelectInsertedRows As Boolean, Optional ByVal makeCopy As Boolean = False)

        Try
            Dim insertedKeys As New List(Of RentaRia.DataGridViewRowExt)


            For idx As Integer = 0 To rowsToInsert.Count - 1

                Dim row As RentaRia.DataGridViewRowExt = rowsToInsert(idx)

                ' Copy mode gives each row a fresh key: AddRow appends it, and the appended row is
                ' then removed and a copy inserted at pos. E.g. with _topListMaxIdx 4, two rows
                ' dropped at pos 1 get keys 5 and 6 at indexes 1 and 2.
                If makeCopy = True Then

                    _topListMaxIdx += 1

                    Dim key As Integer = ctrl.AddRow(_topListMaxIdx, {row.Cells(0).Value, row.Cells(1).Value})
                    Dim neueRow As RentaRia.DataGridViewRowExt = ctrl.Rows(key)
                    ctrl.Rows.Remove(neueRow)
                    ctrl.InsertRowAsCopyOf(pos, neueRow)

                    insertedKeys.Add(neueRow)
                    ' Advancing pos keeps the inserted rows contiguous and in input order.
                    pos += 1

                Else

                    ' Here the caller has already removed the row, and a copy of it is inserted at
                    ' pos.
                    ctrl.InsertRowAsCopyOf(pos, row)

                    insertedKeys.Add(row)
                    pos += 1


                End If
            Next

            ' Selection is matched by Key because the grid holds copies, not the objects kept in
            ' insertedKeys.
            If bSelectInsertedRows Then
                ctrl.ClearSelection()
                For Each tmp As DataGridViewRowExt In insertedKeys
                    For Each row As DataGridViewRowExt In ctrl.Rows
                        If row.Key = tmp.Key Then
                            row.Selected = True
                            Exit For
                        End If
                    Next
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
#End Region

#Region "setvisible"
    ''' <summary>
    ''' set row to visible or invisible 
    ''' </summary>
    ''' <param name="rows">datagridview row collection</param>
    ''' <param name="rowsToSet">rows to change visibility</param>
    ''' <param name="isVisible">new visibility</param>
    ''' <remarks> compares cell(0).value ( = cc)</remarks>  
    Private Function SetRowsVisible(ByVal rows As DataGridViewRowCollection, ByVal rowsToSet As IEnumerable(Of DataGridViewRow), ByVal isVisible As Boolean) As List(Of DataGridViewRow)

        ' Matches rows by case-insensitive comparison of cell 0 text, so rows from either grid can
        ' be paired. It returns every row whose visibility changed; on an exception, such as a
        ' null cell value, the rows collected so far are returned after the message box.
        Dim resultList As New List(Of DataGridViewRow)

        Try
            For Each rowToSet As DataGridViewRow In rowsToSet
                For Each row As DataGridViewRow In rows
                    If row.Cells(0).Value.ToString.ToLower.Equals(rowToSet.Cells(0).Value.ToString.ToLower) Then
                        row.Visible = isVisible
                        resultList.Add(row)
                    End If
                Next
            Next

            Return resultList


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Return resultList
        End Try

    End Function
#End Region

#Region "GetIndexOf"

    Private Function GetHighestIndex(ByVal rows As DataGridViewSelectedRowCollection) As Integer

        ' Starts at 0, so an empty selection yields 0.
        Dim highest As Integer
        For Each tmp As DataGridViewRow In rows
            If tmp.Index > highest Then

                highest = tmp.Index
            End If
        Next

        Return highest

    End Function
    Private Function GetLowestIndex(ByVal rows As DataGridViewSelectedRowCollection) As Integer

        ' An empty selection yields Integer.MaxValue; btnUp guards that case with its Count check.
        Dim lowest As Integer = Integer.MaxValue
        For Each tmp As DataGridViewRow In rows
            If tmp.Index < lowest Then

                lowest = tmp.Index
            End If
        Next

        Return lowest
    End Function
    Private Function GetRowPosFromPoint(ByVal x As Integer, ByVal y As Integer) As Integer

        ' HitTest gives -1 for a point not over a row, e.g. below the last row; the drop handler
        ' treats that as "append".
        Return ctrlTopList.HitTest(x, y).RowIndex

    End Function
#End Region


#Region "dragdrop toplist"
    ''' <summary> drop rows to positio of mouse pointer drop</summary>
    Private Sub ctrlTopList_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles ctrlTopList.DragDrop
        Try

            ' DragEventArgs coordinates are screen coordinates, so they are converted before the
            ' hit test.
            Dim point As Drawing.Point = ctrlTopList.PointToClient(New Drawing.Point(e.X, e.Y))
            Dim pos As Integer = GetRowPosFromPoint(point.X, point.Y)

            ' Drops without a "sender" entry change nothing.
            If e.Data.GetDataPresent("sender") Then
                If e.Data.GetData("sender").ToString.ToLower.Equals("ctrlorgtoplist") Then
                    Dim rowsToIns As List(Of DataGridViewRowExt) = GetSelRowList(ctrlTopList.SelectedRows)
                    ' Removing the k moved rows shrinks the grid by k, so pos is capped at
                    ' Count-k. E.g. 10 rows with 3 selected dropped on row 9 gives pos 7, the end
                    ' of the 7 remaining rows.
                    If pos > ctrlTopList.Rows.Count - rowsToIns.Count Then
                        pos = ctrlTopList.Rows.Count - rowsToIns.Count
                    End If
                    If pos = -1 Then
                        pos = ctrlTopList.Rows.Count - rowsToIns.Count
                    End If

                    RemoveRows(ctrlTopList.Rows, rowsToIns)
                    InsertRows(ctrlTopList, rowsToIns, pos, True, Nothing)
                ElseIf e.Data.GetData("sender").ToString.ToLower.Equals("ctrlcclist") Then
                    Dim rowsToIns As List(Of DataGridViewRowExt) = GetSelRowList(ctrlCCList.SelectedRows)
                    ' The moved rows are not removed from the top list first, so the append
                    ' position is the full Count.
                    If pos = -1 Then
                        pos = ctrlTopList.Rows.Count
                    End If

                    ' Hidden before insertion; the left-grid rows are kept and only become visible
                    ' again when removed from the top list.
                    SetRowsVisible(ctrlCCList.Rows, rowsToIns, False)
                    InsertRows(ctrlTopList, rowsToIns, pos, True, makeCopy:=True)
                    ctrlCCList.ClearSelection()

                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Finally
            ' Re-sorts the left grid after every drop, including one that failed.
            ctrlCCList.Sort(ctrlCCList.Columns(0), ListSortDirection.Ascending)
        End Try
    End Sub
    ''' <summary>
    ''' move row to top
    ''' </summary>
    Private Sub btnTop_Click(sender As System.Object, e As System.EventArgs) Handles btnTop.Click
        If ctrlTopList.SelectedRows.Count > 0 Then
            Dim rows As DataGridViewSelectedRowCollection = ctrlTopList.SelectedRows
            Dim rowsToMove As List(Of DataGridViewRowExt) = GetSelRowList(rows)

            RemoveRows(ctrlTopList.Rows, rowsToMove)

            ' A non-contiguous selection is gathered into one block at index 0.
            InsertRows(ctrlTopList, rowsToMove, 0, True, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' move row one up
    ''' </summary>
    Private Sub btnUp_Click(sender As System.Object, e As System.EventArgs) Handles btnUp.Click
        ' Computed before the Count check, so it may be Integer.MaxValue here.
        Dim lowestIdx As Integer = GetLowestIndex(ctrlTopList.SelectedRows)

        If ctrlTopList.SelectedRows.Count > 0 AndAlso lowestIdx > 0 Then

            ' Reinserts the block one row above the topmost selected row, directly above the row
            ' that was above it.
            Dim newPos As Integer = lowestIdx - 1

            Dim rowsToMove As List(Of DataGridViewRowExt) = GetSelRowList(ctrlTopList.SelectedRows)

            RemoveRows(ctrlTopList.Rows, rowsToMove)

            InsertRows(ctrlTopList, rowsToMove, newPos, True, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' move row one down
    ''' </summary>
    Private Sub btnDown_Click(sender As System.Object, e As System.EventArgs) Handles btnDown.Click
        Dim highestIdx As Integer = GetHighestIndex(ctrlTopList.SelectedRows)

        If ctrlTopList.SelectedRows.Count > 0 AndAlso highestIdx < ctrlTopList.Rows.Count - 1 Then

            ' After removal, the row below the block sits at highest-count+1, so inserting at
            ' highest-count+2 places the block after it. E.g. rows 3 and 4 selected, highest 4 and
            ' count 2, gives newPos 4, so the block lands at 4 and 5.
            Dim newPos As Integer = highestIdx - ctrlTopList.SelectedRows.Count + 2

            Dim rowsToMove As List(Of DataGridViewRowExt) = GetSelRowList(ctrlTopList.SelectedRows)

            RemoveRows(ctrlTopList.Rows, rowsToMove)

            InsertRows(ctrlTopList, rowsToMove, newPos, True, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' move row to bottom
    ''' </summary>
    Private Sub btnBottom_Click(sender As System.Object, e As System.EventArgs) Handles btnBottom.Click
        If ctrlTopList.SelectedRows.Count > 0 Then
            Dim rowsToMove As List(Of DataGridViewRowExt) = GetSelRowList(ctrlTopList.SelectedRows)

            RemoveRows(ctrlTopList.Rows, rowsToMove)

            ' Rows.Count is read after the removal, so the block is appended at the end.
            InsertRows(ctrlTopList, rowsToMove, ctrlTopList.Rows.Count, True, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' get list of selected rows
    '''  </summary>
    ''' <param name="rows"></param>
    ''' <returns>list example: rowcollection of dgv</returns>
    ''' <remarks></remarks>
    Private Function GetSelRowList(ByVal rows As DataGridViewSelectedRowCollection) As List(Of DataGridViewRowExt)
        Dim result As New List(Of DataGridViewRowExt)
        ' Each row is cast to DataGridViewRowExt, and the list follows the collection's
        ' enumeration order.
        For Each row As DataGridViewRowExt In rows
            result.Add(row)
        Next

        Return result
    End Function
#End Region

#Region "dragdrop cclist"

    ''' <summary>
    ''' move row to right (change visiblity top = false)
    ''' </summary>
    Private Sub btnRight_Click(sender As System.Object, e As System.EventArgs) Handles btnRight.Click

        ' No Count check; an empty selection inserts nothing.
        Dim rowsToMove As List(Of DataGridViewRowExt) = GetSelRowList(ctrlCCList.SelectedRows)

        SetRowsVisible(ctrlCCList.Rows, rowsToMove, False)

        ' Copies go to the end of the top list with new keys from _topListMaxIdx.
        InsertRows(ctrlTopList, rowsToMove, ctrlTopList.Rows.Count, True, makeCopy:=True)

        ctrlCCList.ClearSelection()
    End Sub
    ''' <summary>
    ''' move row to left (change visiblity top = true)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnLeft_Click(sender As System.Object, e As System.EventArgs) Handles btnLeft.Click

        ' Rows are restored and selected in the left grid by code before the top-list rows are
        ' removed; the second GetSelRowList still sees the selection because nothing is removed
        ' yet.
        SetSelection(ctrlCCList, SetRowsVisible(ctrlCCList.Rows, GetSelRowList(ctrlTopList.SelectedRows), True))

        RemoveRows(ctrlTopList.Rows, GetSelRowList(ctrlTopList.SelectedRows))

        ctrlTopList.ClearSelection()

    End Sub
    ''' <summary>
    ''' drag to cc list (delete from top list)
    ''' </summary>

    Private Sub ctrlCCList_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles ctrlCCList.DragDrop
        Try
            ' Drops from the left grid onto itself are ignored.
            If e.Data.GetDataPresent("sender") AndAlso e.Data.GetData("sender").ToString.ToLower.Equals("ctrlcclist") Then
                Return
            End If
            ' Any other drop, including one without a "sender" entry, removes the current top-list
            ' selection and reveals its codes in the left grid.
            SetRowsVisible(ctrlCCList.Rows, GetSelRowList(ctrlTopList.SelectedRows), True)

            RemoveRows(ctrlTopList.Rows, GetSelRowList(ctrlTopList.SelectedRows))

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Finally
            ctrlCCList.Sort(ctrlCCList.Columns(0), ListSortDirection.Ascending)
        End Try
    End Sub


    Private Sub ctrlOrgTopList_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles ctrlTopList.DragEnter
        ' Accepting every effect lets each grid receive drops regardless of the effect the source
        ' allows.
        e.Effect = DragDropEffects.All
    End Sub

    Private Sub ctrlOrgCCList_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles ctrlCCList.DragEnter
        e.Effect = DragDropEffects.All
    End Sub
#End Region


    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        isOk = False
        Me.Hide()

    End Sub

    Private Sub frmSetToTop_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close while visible counts as cancel; Cancel is set so the instance stays alive
        ' and can be shown again with its grids intact.
        If Me.Visible Then isOk = False
        e.Cancel = True 'don't close, only hide 
        Me.Hide()
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        isOk = True
        ' Saved before hiding, so isOk and the stored options agree when the caller resumes.
        SetTopList()

        Me.Hide()
    End Sub
    Private Sub SetTopList()
        Dim key As String = "SetToTopList"
        VelneZa.ServerUserOptions.UserOptions.ValStr(key) = ""
        Dim row As DataGridViewRowExt

        ' Each AddOption stores ccId with the row index, the Val1/Val2 pairs LoadCountries reads
        ' back.
        Dim svrOptions As New VelneZa.ServerOptionList(VelneZa.ServerUserOptions.UserOptions, key)

        For idx As Integer = 0 To ctrlTopList.Rows.Count - 1
            row = ctrlTopList.ItemByIndex(idx)
            ' Cell 0 holds the country code, which is countryList's key; a code missing from it
            ' would throw KeyNotFoundException.
            Dim t As TypeCountry = countryList(row.Cells(0).Value.ToString)
            svrOptions.AddOption(t.ccId, idx)
        Next


    End Sub

    Private Sub FormSetToTop_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        ' The layout panel is resized to the client area and row 6 fixed to the button height plus
        ' top margins.
        Me.tlpLeft.Size = Me.ClientSize

        Me.tlpLeft.RowStyles(6).SizeType = SizeType.Absolute
        Me.tlpLeft.RowStyles(6).Height = Me.btnCancel.Height + 2 * Me.Margin.Top
    End Sub
End Class
