' Lets the user search a list of kd or ls entries and build a selection list from the results,
' shown as a dialog that returns the chosen entries. Init picks the mode, builds the same three
' columns (cc, code, txt) in the found and selection lists, and fills the found list with every
' entry through Search with an empty text. Entries move to the selection list by double-click, the
' right button or drag and drop, and all of these go through FillList, which skips Ids that are
' already present. After every change to the selection, SetFoundListColor colours found rows blue
' when their Id is selected. Callers may preload the selection with SetList and read it back with
' GetList after OK.
Imports LngSelect.LocalisationDb
Imports SearchArea.TypeKD
Imports System.ComponentModel
Imports System.Threading

Public Class FormKdLsX
    Inherits Common.Forms.SipSimpleForm

    ''' <summary>
    ''' Mode of the dialog; it decides the title, the icon and which data source GetKdLsResList
    ''' reads.
    ''' </summary>
    Public Enum WindowType
        kd = 3
        ls = 4
    End Enum

    Private wType As WindowType
    Private dlgTxtCtrl As TextBox
    Private dlgBtnCtrl As Common.Forms.DialogBox.Button
    ''' <summary>
    ''' Set when Enter in the phrase dialog presses its OK button; the next phrase-button click
    ''' handler reads it once and clears it.
    ''' </summary>
    Private noClick As Boolean = False
    ''' <summary>
    ''' Toggle state of the two select-all buttons, one per list; true means the next click clears
    ''' the selection.
    ''' </summary>
    Private isAllSelFoundList As Boolean = False
    Private isAllSelSelList As Boolean = False

    Public Sub New(ByVal w As WindowType)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Init(w)
    End Sub

    ''' <summary>
    ''' Counts are kept up to date by listening to each list's RowsOrg changes. Both handlers are
    ''' also called once directly so the labels show the starting row counts before any change
    ''' happens.
    ''' </summary>
    Private Sub FormAssInvKdLs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        AddHandler ctrlSelList.RowsOrg.CollectionChanged, AddressOf ctrlSelList_ListChanged
        AddHandler ctrlFoundList.RowsOrg.CollectionChanged, AddressOf ctrlFoundList_ListChanged
        ctrlSelList_ListChanged(ctrlSelList, Nothing)
        ctrlFoundList_ListChanged(ctrlFoundList, Nothing)
        ' Column index 2 is the third column added by InitKd and InitLs, the "txt" column, so the
        ' text column takes up the spare width.
        ctrlSelList.ResizeColumn = 2
        ctrlFoundList.ResizeColumn = 2
    End Sub

    ''' <summary>
    ''' Any other WindowType value only stores the mode and builds no columns; FillList and GetList
    ''' then add or return nothing.
    ''' </summary>
    Public Sub Init(ByVal iType As WindowType, Optional ByVal inIdList As List(Of TypeKD) = Nothing)
        wType = iType
        If iType = WindowType.kd Then
            InitKd(inIdList)
        ElseIf iType = WindowType.ls Then
            InitLs(inIdList)
        End If
    End Sub

    Private Sub InitKd(ByVal idLst As List(Of TypeKD))
        Me.Text = GetLng(1756)
        Me.Icon = System.Drawing.Icon.FromHandle(My.Resources.document_attribute.GetHicon)
        Panel2.Visible = False

        ' Each Columns.Add returns the new index, which is used at once to set that column's
        ' width; clearing first lets Init run again without duplicating columns.
        ctrlFoundList.Columns.Clear()
        ctrlFoundList.Columns(ctrlFoundList.Columns.Add("cc", "CC")).Width = 70
        ctrlFoundList.Columns(ctrlFoundList.Columns.Add("code", "Code")).Width = 70
        ctrlFoundList.Columns(ctrlFoundList.Columns.Add("txt", "Text")).Width = 390
        ctrlFoundList.ResizeColumn = ctrlFoundList.Columns("txt").Index

        ctrlSelList.Columns.Clear()
        ctrlSelList.Columns(ctrlSelList.Columns.Add("cc", "CC")).Width = 70
        ctrlSelList.Columns(ctrlSelList.Columns.Add("code", "Code")).Width = 70
        ctrlSelList.Columns(ctrlSelList.Columns.Add("txt", "Text")).Width = 390
        ctrlSelList.ResizeColumn = ctrlSelList.Columns("txt").Index

        ' The filters are bound only after the columns exist, and Search runs last so the found
        ' list opens holding every entry.
        fltFound.Init(ctrlFoundList)
        fltSel.Init(ctrlSelList)

        ' An empty search text makes GetKdLsResList return the whole list.
        Me.Search("")
    End Sub

    ''' <summary>
    ''' Same layout as InitKd; only the title text and the icon differ, and Search later reads the
    ''' ls source.
    ''' </summary>
    Private Sub InitLs(ByVal idLst As List(Of TypeKD))
        Me.Text = GetLng(1760)
        Me.Icon = System.Drawing.Icon.FromHandle(My.Resources.para.GetHicon)
        Panel2.Visible = False

        ctrlFoundList.Columns.Clear()
        ctrlFoundList.Columns(ctrlFoundList.Columns.Add("cc", "CC")).Width = 70
        ctrlFoundList.Columns(ctrlFoundList.Columns.Add("code", "Code")).Width = 70
        ctrlFoundList.Columns(ctrlFoundList.Columns.Add("txt", "Text")).Width = 390
        ctrlFoundList.ResizeColumn = ctrlFoundList.Columns("txt").Index

        ctrlSelList.Columns.Clear()
        ctrlSelList.Columns(ctrlSelList.Columns.Add("cc", "CC")).Width = 70
        ctrlSelList.Columns(ctrlSelList.Columns.Add("code", "Code")).Width = 70
        ctrlSelList.Columns(ctrlSelList.Columns.Add("txt", "Text")).Width = 390
        ctrlSelList.ResizeColumn = ctrlSelList.Columns("txt").Index

        fltFound.Init(ctrlFoundList)
        fltSel.Init(ctrlSelList)

        Me.Search("")
    End Sub

    Private Sub Search(ByVal srchTxt As String)
        Dim resList As List(Of TypeKD) = Nothing
        If wType = WindowType.kd Then
            resList = GetKdLsResList(srchTxt, True)
        ElseIf wType = WindowType.ls Then
            resList = GetKdLsResList(srchTxt, False)
        End If
        ' FillList is called with clearList True, so old results are replaced and are not added
        ' to.
        If resList IsNot Nothing Then FillList(ctrlFoundList, resList, True)
        ' The found list now holds new rows, so the select-all toggle is reset and the button gets
        ' the label it has when the toggle is off.
        isAllSelFoundList = False
        btnSelAll1.LngId = 42
    End Sub

    ''' <summary>
    ''' Builds TypeKD records from the kd or ls constant list, sorted by the matching comparer. The
    ''' match is a case-insensitive substring test on the text: "bolt" matches "Hex Bolt M8". An
    ''' empty or Nothing search text (Len gives 0) returns every entry.
    ''' </summary>
    Private Function GetKdLsResList(ByVal srchTxt As String, ByVal isKd As Boolean) As List(Of TypeKD)
        Dim res As New List(Of TypeKD)
        Dim resTd As TypeKD
        If isKd Then
            If Len(srchTxt) > 0 Then
                Dim kdLst As List(Of INavOptions.SIPConst.FkdMat) = INavOptions.ExtendedInterface.Default.ConstXml.FkdMatList
                ' Sort works in place on the list returned by FkdMatList, so the results come out
                ' ordered by that comparer.
                kdLst.Sort(New INavOptions.SIPConst.FkdMatCcKdComparer)
                For Each kd As INavOptions.SIPConst.FkdMat In kdLst
                    If kd.txt.ToLower.Contains(srchTxt.ToLower) Then
                        resTd = New TypeKD
                        resTd.CC = kd.Cc
                        resTd.Code = kd.Kd
                        resTd.Text = kd.txt
                        resTd.Id = kd.KdId
                        res.Add(resTd)
                    End If
                Next
            Else
                Dim kdLst As List(Of INavOptions.SIPConst.FkdMat) = INavOptions.ExtendedInterface.Default.ConstXml.FkdMatList
                kdLst.Sort(New INavOptions.SIPConst.FkdMatCcKdComparer)
                For Each kd As INavOptions.SIPConst.FkdMat In kdLst
                    resTd = New TypeKD
                    resTd.CC = kd.Cc
                    resTd.Code = kd.Kd
                    resTd.Text = kd.txt
                    resTd.Id = kd.KdId
                    res.Add(resTd)
                Next
            End If
        Else
            If Len(srchTxt) > 0 Then
                Dim lsLst As List(Of INavOptions.SIPConst.FprsMat) = INavOptions.ExtendedInterface.Default.ConstXml.FprsMatList
                lsLst.Sort(New INavOptions.SIPConst.FprsCcPrsComparer)
                For Each ls As INavOptions.SIPConst.FprsMat In lsLst
                    If ls.Txt.ToLower.Contains(srchTxt.ToLower) Then
                        resTd = New TypeKD
                        resTd.CC = ls.Cc
                        ' For ls entries the code shown joins two fields: Prs "12" and Kd "4" give
                        ' "12/4". The row Id is PrsId, not the kd Id.
                        resTd.Code = ls.Prs & "/" & ls.Kd
                        resTd.Text = ls.Txt
                        resTd.Id = ls.PrsId
                        res.Add(resTd)
                    End If
                Next
            Else
                Dim lsLst As List(Of INavOptions.SIPConst.FprsMat) = INavOptions.ExtendedInterface.Default.ConstXml.FprsMatList
                lsLst.Sort(New INavOptions.SIPConst.FprsCcPrsComparer)
                For Each ls As INavOptions.SIPConst.FprsMat In lsLst
                    resTd = New TypeKD
                    resTd.CC = ls.Cc
                    resTd.Code = ls.Prs & "/" & ls.Kd
                    resTd.Text = ls.Txt
                    resTd.Id = ls.PrsId
                    res.Add(resTd)
                Next
            End If
        End If
        Return res
    End Function

    ''' <summary>
    ''' With onlySel False it returns every row. With onlySel True it returns only rows that are
    ''' both selected and visible, so rows hidden by the filter are never moved even when selected.
    ''' Cells 0 to 2 hold CC, Code and Text as FillList wrote them, and the row key is the Id.
    ''' </summary>
    Public Function GetListKd(ByVal ctrlList As Common.Controls.SipExtendedView, ByVal onlySel As Boolean) As List(Of TypeKD)
        Dim res As New List(Of TypeKD)
        Dim resTd As TypeKD
        Dim row As Common.Controls.SipViewRow
        For Each row In ctrlList.Rows
            If Not onlySel Or (row.Selected = True And row.Visible = True And onlySel = True) Then
                resTd = New TypeKD
                resTd.CC = row.Cells(0).Value
                resTd.Code = row.Cells(1).Value
                resTd.Text = row.Cells(2).Value
                resTd.Id = row.Key
                res.Add(resTd)
            End If
        Next
        Return res
    End Function

    ''' <summary>
    ''' Nothing as input leaves the list unchanged, even when clearList is True. Rows are keyed by
    ''' Id, and an Id that is already present is skipped: if the selection holds Ids 5 and 7 and the
    ''' input holds 7 and 9, only 9 is added.
    ''' </summary>
    Private Sub FillList(ByVal ctrlList As Common.Controls.SipExtendedView, ByVal resList As List(Of TypeKD), ByVal clearList As Boolean)
        If resList Is Nothing Then Exit Sub
        If clearList Then ctrlList.Rows.Clear()
        Dim item As Object()
        If wType = WindowType.kd Or wType = WindowType.ls Then
            ReDim item(2)
            For Each resTd As TypeKD In resList
                item(0) = resTd.CC
                item(1) = resTd.Code
                item(2) = resTd.Text
                If Not (ctrlList.Rows.ContainsKey(resTd.Id)) Then
                    ctrlList.Rows.Add(resTd.Id, item)
                End If
            Next
        End If
        ' The found-list colours depend on what is in the selection list, so they are recomputed
        ' after every fill, including a fill of the found list itself.
        SetFoundListColor()
    End Sub

    ''' <summary>
    ''' Same row rule as GetListKd, but it returns nothing unless the form is in kd or ls mode.
    ''' </summary>
    Public Function GetList(ByVal ctrlList As Common.Controls.SipExtendedView, ByVal onlySel As Boolean) As List(Of TypeKD)
        Dim res As New List(Of TypeKD)
        Dim resTd As TypeKD
        Dim row As Common.Controls.SipViewRow
        For Each row In ctrlList.Rows
            If Not onlySel Or (row.Selected = True And row.Visible = True And onlySel = True) Then
                If wType = WindowType.ls Or wType = WindowType.kd Then
                    resTd = New TypeKD
                    resTd.CC = row.Cells(0).Value
                    resTd.Code = row.Cells(1).Value
                    resTd.Text = row.Cells(2).Value
                    resTd.Id = row.Key
                    res.Add(resTd)
                End If
            End If
        Next
        Return res
    End Function

    Public Function GetList() As List(Of TypeKD)
        Return GetList(ctrlSelList, False)
    End Function

    ''' <summary>
    ''' Replaces the current selection with the given entries; entries with a duplicate Id are added
    ''' only once.
    ''' </summary>
    Public Sub SetList(ByVal inList As List(Of TypeKD))
        FillList(ctrlSelList, inList, True)
    End Sub

    ''' <summary>
    ''' Adds the found rows that are currently selected and visible, not just the row that was
    ''' double-clicked.
    ''' </summary>
    Private Sub ctrlFoundList_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ctrlFoundList.CellDoubleClick
        ' jenem Widget Einträge hinzufügen
        FillList(ctrlSelList, GetList(ctrlFoundList, True), False)
    End Sub

    Private Sub ctrlSelList_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ctrlSelList.CellDoubleClick
        ' A header double-click gives RowIndex -1, and that case is ignored.
        If e.RowIndex > -1 Then
            ctrlSelList.Rows.Remove(ctrlSelList.Rows.ItemByIndex(e.RowIndex))
            SetFoundListColor()
        End If
    End Sub

#Region " DragDrop-Stuff "

    ''' <summary>
    ''' The drag carries the found list's selected, visible entries as a List(Of TypeKD) under the
    ''' "selRows" format, which the selection list's DragEnter and DragDrop look for.
    ''' </summary>
    Private Sub ctrlFoundList_PreDragDrop(ByRef data As Object, ByRef allowedEffects As System.Windows.Forms.DragDropEffects, ByVal control As Boolean, ByVal shift As Boolean, ByVal alt As Boolean) Handles ctrlFoundList.PreDragDrop
        Dim outData As New DataObject
        outData.SetData("selRows", GetList(ctrlFoundList, True))
        data = outData
        allowedEffects = DragDropEffects.All
    End Sub

    Private Sub ctrlSelList_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ctrlSelList.DragDrop
        If e.Data.GetDataPresent("selRows") Then
            ' The payload is the list placed by PreDragDrop; FillList still drops Ids that are
            ' already selected.
            FillList(ctrlSelList, e.Data.GetData("selRows"), False)
        End If
    End Sub

    Private Sub ctrlSelList_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ctrlSelList.DragEnter
        If e.Data.GetDataPresent("selRows") Then
            e.Effect = DragDropEffects.All
        End If
    End Sub

#End Region

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRight.Click
        If wType = WindowType.kd Or wType = WindowType.ls Then
            Dim addLst As List(Of TypeKD) = GetListKd(ctrlFoundList, True)
            FillList(ctrlSelList, addLst, False)
        End If
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            Search(txtSearch.Text)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub txtSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyDown
        Try
            If e.KeyData = Keys.Enter Then Search(txtSearch.Text)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles between selecting and clearing the found list, and switches the button's localised
    ''' label to match the new state.
    ''' </summary>
    Private Sub btnSelAll1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelAll1.Click
        If isAllSelFoundList Then
            SetSelection(ctrlFoundList, False)
            btnSelAll1.LngId = 42
            isAllSelFoundList = False
        Else
            SetSelection(ctrlFoundList, True)
            btnSelAll1.LngId = 2714
            isAllSelFoundList = True
        End If
    End Sub

    Private Sub btnSelAll2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelAll2.Click
        If isAllSelSelList Then
            SetSelection(ctrlSelList, False)
            btnSelAll2.LngId = 42
            isAllSelSelList = False
        Else
            SetSelection(ctrlSelList, True)
            btnSelAll2.LngId = 2714
            isAllSelSelList = True
        End If
    End Sub

    Private Sub btnRemSel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemSel2.Click
        RemoveSelected(ctrlSelList)
    End Sub

    ''' <summary>
    ''' A click marked by noClick is swallowed and the flag is cleared; otherwise the phrase dialog
    ''' opens.
    ''' </summary>
    Private Sub btnSelPhrase1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelPhrase1.Click
        If Not noClick Then
            noClick = False
            SelectPhrase(ctrlFoundList)
        Else
            noClick = False
        End If
    End Sub

    Private Sub btnSelPhrase2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelPhrase2.Click
        If Not noClick Then
            noClick = False
            SelectPhrase(ctrlSelList)
        Else
            noClick = False
        End If
    End Sub

    Private Sub SetSelection(ByVal ctrlList As AssInvKdLsView, ByVal isSel As Boolean)
        If isSel Then
            ctrlList.SelectVisibleRows()
        Else
            ctrlList.ClearSelection()
        End If
    End Sub

    ''' <summary>
    ''' Indices are collected from the last row to the first, so each removal leaves the indices
    ''' still to be removed unchanged: with rows 1 and 3 selected, row 3 goes first, then row 1.
    ''' </summary>
    Private Sub RemoveSelected(ByVal ctrlList As Common.Controls.SipExtendedView)
        Dim delLst As New List(Of Long)
        Dim i As Integer
        For i = ctrlList.Rows.Count - 1 To 0 Step -1
            If ctrlList.Rows.ItemByIndex(i).Selected Then
                delLst.Add(i)
            End If
        Next
        For Each ind As Long In delLst
            ctrlList.Rows.Remove(ctrlList.Rows.ItemByIndex(ind))
        Next
        SetFoundListColor()
    End Sub

    ''' <summary>
    ''' Replaces the selection with every row whose trimmed text contains the phrase, ignoring case;
    ''' non-matching rows are deselected. The phrase "steel" selects "Stainless Steel pipe". Nothing
    ''' changes if the dialog is cancelled or left empty.
    ''' </summary>
    Private Sub SelectPhrase(ByVal ctrlList As Common.Controls.SipExtendedView)
        Dim res As String = ""
        Dim col As String = "nme"
        If GetPhrase(res) Then
            ' Switches the compared column to "txt", the text column that InitKd and InitLs
            ' create.
            If WindowType.kd Or wType = WindowType.ls Then
                col = "txt"
            End If
            For Each row As Common.Controls.SipViewRow In ctrlList.Rows
                If row.Cells(col).Value.ToString.Trim.ToLower.Contains(res.ToLower) Then
                    row.Selected = True
                Else
                    row.Selected = False
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True and the trimmed text only when OK was clicked and the text is not blank;
    ''' otherwise outPhrase keeps its incoming value. The textbox and OK button are stored in fields
    ''' so that DlgTxt_KeyDown and SetTxtFocus can reach them.
    ''' </summary>
    Private Function GetPhrase(ByRef outPhrase As String) As Boolean
        Dim dlg As New Common.Forms.DialogBox
        Dim res As Boolean = False
        dlgTxtCtrl = New TextBox
        dlgBtnCtrl = dlg.Buttons.OK
        RemoveHandler dlgTxtCtrl.KeyDown, AddressOf DlgTxt_KeyDown
        AddHandler dlgTxtCtrl.KeyDown, AddressOf DlgTxt_KeyDown
        RemoveHandler dlg.VisibleChanged, AddressOf Dlg_Load
        AddHandler dlg.VisibleChanged, AddressOf Dlg_Load
        dlg.ShowDialog("Please enter phrase to search.", "SIP", New Control() {dlgTxtCtrl, dlg.Buttons.OK, dlg.Buttons.Cancel})
        If dlg.ClickedButton Is dlg.Buttons.OK AndAlso dlgTxtCtrl.Text.Trim.Length > 0 Then
            outPhrase = dlgTxtCtrl.Text.Trim
            res = True
        End If
        Return res
    End Function

    ''' <summary>
    ''' Enter in the phrase box presses the dialog's OK button and sets noClick for the form's
    ''' phrase-button handlers.
    ''' </summary>
    Private Sub DlgTxt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            noClick = True
            dlgBtnCtrl.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' VisibleChanged fires on both show and hide, so focus is requested only when the dialog
    ''' becomes visible.
    ''' </summary>
    Private Sub Dlg_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.visible Then SetTxtFocusDelayed()
    End Sub

    Private Sub SetTxtFocusDelayed()
        Dim thr As New Threading.Thread(AddressOf SetTxtFocus)
        thr.Start()
    End Sub

    ''' <summary>
    ''' Runs on a worker thread. It waits half a second so the modal dialog has finished appearing,
    ''' then moves the Focus call onto the control's owning UI thread through Invoke.
    ''' </summary>
    Private Sub SetTxtFocus()
        Threading.Thread.Sleep(500)
        If dlgTxtCtrl.InvokeRequired Then
            dlgTxtCtrl.Invoke(New MethodInvoker(Sub() dlgTxtCtrl.Focus()))
        Else
            dlgTxtCtrl.Focus()
        End If
    End Sub

    Private Sub ctrlFoundList_ListChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
        lblFoundCount.Text = ctrlFoundList.Rows.Count.ToString
    End Sub

    Private Sub ctrlSelList_ListChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
        lblSelCount.Text = ctrlSelList.Rows.Count.ToString
    End Sub

    ''' <summary>
    ''' The first cell's style object is changed and then given to every cell, so the whole row
    ''' shares one colour. Blue means the row's Id is already in the selection list.
    ''' </summary>
    Private Sub SetFoundListColor()
        For Each row As Common.Controls.SipViewRow In ctrlFoundList.Rows
            Dim style As DataGridViewCellStyle = row.Cells(0).Style
            If ctrlSelList.Rows.ContainsKey(row.Key) Then
                style.ForeColor = Color.Blue
                style.SelectionForeColor = Color.Blue
            Else
                style.ForeColor = Color.Black
                style.SelectionForeColor = Color.Black
            End If
            For i As Integer = 0 To ctrlFoundList.Columns.Count - 1
                row.Cells(i).Style = style
            Next
        Next
    End Sub

    ''' <summary>
    ''' Keys are gathered first, so no row is removed from SelectedRows while it is being
    ''' enumerated. ReDim Preserve grows the array by one slot for each selected row.
    ''' </summary>
    Private Sub ctrlSelList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ctrlSelList.KeyDown
        If e.KeyCode = Keys.Delete Then
            Dim delRows(-1) As Long
            For Each row As Common.Controls.SipViewRow In ctrlSelList.SelectedRows
                ReDim Preserve delRows(delRows.Length)
                delRows(delRows.Length - 1) = row.Key
            Next
            For Each key As Long In delRows
                ctrlSelList.Rows.Remove(key)
            Next
            Me.SetFoundListColor()
        End If
    End Sub

    ''' <summary>
    ''' Acts only when both lists have a column keyed "nme", making that column fill the spare
    ''' width.
    ''' </summary>
    Private Sub FormAssInvKdLsX_Resize() Handles MyBase.Resize
        If ctrlFoundList.Columns("nme") IsNot Nothing And ctrlSelList.Columns("nme") IsNot Nothing Then
            ctrlFoundList.Columns("nme").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            ctrlSelList.Columns("nme").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If
    End Sub

    ''' <summary>
    ''' txtSrchExmpl is a hint shown over the search box; it is hidden as soon as the user clicks it
    ''' or types.
    ''' </summary>
    Private Sub txtSrchExmpl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSrchExmpl.Click
        txtSrchExmpl.Visible = False
        txtSearch.Focus()
    End Sub

    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        If txtSrchExmpl.Visible Then txtSrchExmpl.Visible = False
    End Sub
End Class
