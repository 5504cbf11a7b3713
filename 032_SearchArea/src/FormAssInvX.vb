' A dialog for choosing items found by a server text search. The user enters a term, Search builds
' an XML request, sends it through VelneZa.SimpleInterface.ExecuteProcess and loads the results
' into the found list. Rows move to the selection list by double-click, the right button or drag
' and drop, and leave it by double-click, the Delete key or the remove button. Init must run
' before Search because wType decides the columns, the column name in the request and which result
' fields are read. Every fill and every removal from the selection list ends in SetFoundListColor,
' which keeps the found list's colors in step with the selection.
Imports Common.Data
Imports Common.Diagnostics
Imports IxsaLix.Types
Imports VelneZa
Imports LngSelect


Public Class FormAssInvX

    Inherits Common.Forms.SipSimpleForm
    ''' <summary>
    ''' The mode of the window. app and apporg share every code path and differ only in the column
    ''' name sent with the search ("ass" or "assorg"). inv has its own request and its own result
    ''' fields.
    ''' </summary>
    Enum WindowType
        app = 1
        inv = 2
        apporg = 6
    End Enum

    ''' <summary>
    ''' Set by Init and read by Search, GetAppInvResList, GetList, FillList and SelectPhrase. The
    ''' fill and read paths only act for app, apporg and inv.
    ''' </summary>
    Private wType As WindowType

    ''' <summary>
    ''' These are kept as fields so that DlgTxt_KeyDown and SetTxtFocus, which run outside
    ''' GetPhrase, can reach the phrase dialog's text box and OK button. Each GetPhrase call
    ''' replaces both.
    ''' </summary>
    Private dlgTxtCtrl As TextBox
    Private dlgBtnCtrl As Common.Forms.DialogBox.Button

    ''' <summary>
    ''' DlgTxt_KeyDown sets this to True just before it clicks OK. The phrase buttons' handlers
    ''' reset it to False on both branches, so a click that arrives while it is True skips
    ''' SelectPhrase once.
    ''' </summary>
    Private noClick As Boolean = False

    ''' <summary>
    ''' These hold the state of the select-all toggle buttons. Search resets isAllSelFoundList
    ''' because it replaces the found list's rows.
    ''' </summary>
    Private isAllSelFoundList As Boolean = False
    Private isAllSelSelList As Boolean = False

    '################################################################################################################
    '##### general stuff ############################################################################################
    '################################################################################################################

    Sub New(wt As WindowType)
        ' Dieser Aufruf ist für den Designer erforderlich.
        Application.EnableVisualStyles()
        InitializeComponent()
        ' Init runs after InitializeComponent because it writes the title, icon, columns and
        ' filters of controls that the designer creates.
        Init(wt)
    End Sub

    Private Sub FormAssInvKdLs_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' The count labels follow row changes through these subscriptions. The two direct calls
        ' below pass Nothing to set the initial counts; both handlers ignore their arguments.
        AddHandler ctrlSelList.RowsOrg.CollectionChanged, AddressOf ctrlSelList_ListChanged
        AddHandler ctrlFoundList.RowsOrg.CollectionChanged, AddressOf ctrlFoundList_ListChanged
        ctrlSelList_ListChanged(ctrlSelList, Nothing)
        ctrlFoundList_ListChanged(ctrlFoundList, Nothing)
        ctrlSelList.ResizeColumn = ctrlSelList.Columns("nme").Index
        ctrlFoundList.ResizeColumn = ctrlFoundList.Columns("nme").Index
    End Sub

    ''' <summary>
    ''' apporg takes the same branch as app. A value other than the three members leaves the form
    ''' without columns. inIdList is passed on but not read by either init method.
    ''' </summary>
    Sub Init(iType As WindowType, Optional inIdList As ArrayList = Nothing)
        wType = iType
        If iType = WindowType.app Or iType = WindowType.apporg Then InitApp(inIdList)
        If iType = WindowType.inv Then InitInv(inIdList)
    End Sub

    Private Sub InitApp(ByVal idLst As ArrayList)

        Me.Text = LocalisationDb.GetLng(1821)
        Me.Icon = Icon.FromHandle(My.Resources.factory.GetHicon)
        txtSrchExmpl.Text = LocalisationDb.GetLng(120)

        ctrlFoundList.Columns.Clear()
        ' Columns.Add returns the index of the new column, so the width is set in the same
        ' statement.
        ctrlFoundList.Columns(ctrlFoundList.Columns.Add("nme", "Name")).Width = 530
        ctrlFoundList.ResizeColumn = ctrlFoundList.Columns("nme").Index

        ctrlSelList.Columns.Clear()
        ctrlSelList.Columns(ctrlSelList.Columns.Add("nme", "Name")).Width = 530
        ctrlSelList.ResizeColumn = ctrlSelList.Columns("nme").Index

        fltFound.Init(ctrlFoundList)
        fltSel.Init(ctrlSelList)

    End Sub

    Private Sub InitInv(ByVal idLst As ArrayList)

        Me.Text = LocalisationDb.GetLng(1734)
        Me.Icon = Icon.FromHandle(My.Resources.inv.GetHicon)
        txtSrchExmpl.Text = LocalisationDb.GetLng(828)

        ctrlFoundList.Columns.Clear()
        ctrlFoundList.Columns(ctrlFoundList.Columns.Add("nme", "Name")).Width = 530
        ctrlFoundList.ResizeColumn = ctrlFoundList.Columns("nme").Index

        ctrlSelList.Columns.Clear()
        ctrlSelList.Columns(ctrlSelList.Columns.Add("nme", "Name")).Width = 530
        ctrlSelList.ResizeColumn = ctrlSelList.Columns("nme").Index

        fltFound.Init(ctrlFoundList)
        fltSel.Init(ctrlSelList)

    End Sub


    ''' <summary>
    ''' Builds a three-column layout (cc, code, txt) with txt as the resize column, hides Panel2 and
    ''' then calls Search with an empty string. GetListKd reads rows in this column order.
    ''' </summary>
    Private Sub InitKd(ByVal idLst As ArrayList)

        Me.Text = LocalisationDb.GetLng(1756)
        Me.Icon = Icon.FromHandle(My.Resources.document_attribute.GetHicon)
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
        Search("")

    End Sub

    Private Sub InitLs(ByVal idLst As ArrayList)

        Me.Text = LocalisationDb.GetLng(1760)
        Me.Icon = Icon.FromHandle(My.Resources.para.GetHicon)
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
        Search("")
    End Sub

    ''' <summary>
    ''' A Nothing result means the server call failed, and the found list keeps its rows. An empty
    ''' list, from a blank search, clears the found list because FillList clears before adding.
    ''' Either way the select-all toggle is reset to the LngId that btnSelAll1_Click uses for the
    ''' not-all-selected state.
    ''' </summary>
    Private Sub Search(srchTxt As String)

        Dim resList As List(Of KeyNameType) = Nothing

        If wType = WindowType.app Or wType = WindowType.apporg Then resList = GetAppInvResList(srchTxt, True)
        If wType = WindowType.inv Then resList = GetAppInvResList(srchTxt, False)

        If resList IsNot Nothing Then FillList(ctrlFoundList, resList, True)
        isAllSelFoundList = False
        btnSelAll1.LngId = 42

    End Sub

    ''' <summary>
    ''' Whitespace-only text returns an empty list without contacting the server. A failed
    ''' ExecuteProcess returns Nothing. A response that is not valid XML is thrown with the raw
    ''' response as the exception message.
    ''' </summary>
    Private Function GetAppInvResList(srchTxt As String, isApp As Boolean) As List(Of KeyNameType)
        Dim xmlReq As String = ""
        Dim xmlRes As String = ""

        Dim ks As KeyNameType
        Dim resList As New List(Of KeyNameType)
        Dim rs As Database.RecordSet = Nothing
        Dim xm As New Common.Data.XML.Manager
        Dim db As New Database.Connector
        Dim dlg As New Common.Forms.DialogBox

        If srchTxt.Trim.Length = 0 Then Return resList

        ' The ampersand must be escaped first. Otherwise the ampersands added by the later
        ' replacements would be escaped again. Example: A&B<C becomes A&amp;B&lt;C, not
        ' A&amp;B&amp;lt;C.
        srchTxt = srchTxt.Replace("&", "&amp;")
        ' Quotes and apostrophes are escaped too, because the text is placed inside a
        ' double-quoted attribute value. For example, a"b is sent as a&quot;b.
        srchTxt = srchTxt.Replace(ControlChars.Quote, "&quot;")
        srchTxt = srchTxt.Replace("'", "&apos;")
        srchTxt = srchTxt.Replace("<", "&lt;")
        srchTxt = srchTxt.Replace(">", "&gt;")

        Dim sb As New System.Text.StringBuilder
        ' The condition nests brk, then col, then val. The col value names the searched column and
        ' the val value carries the escaped text. The idx, pos and cmp attributes are the same
        ' fixed literals in both branches.
        If isApp Then
            Dim type As String = "ass"
            If wType = WindowType.apporg Then type = "assorg"

            sb.Append("<search><cnd><brk val="""" idx=""1"" pos=""0"" cmp=""0""><col val=")
            sb.Append(ControlChars.Quote)
            sb.Append(type)
            sb.Append(ControlChars.Quote)
            sb.Append(" idx=""2"" pos=""0"" cmp=""0""><val val=")
            sb.Append(ControlChars.Quote)
            sb.Append(srchTxt)
            sb.Append(ControlChars.Quote)
            sb.Append(" idx=""3"" pos=""0"" cmp=""0"" /></col></brk></cnd></search>")
        Else
            sb.Append("<search><cnd><brk val="""" idx=""1"" pos=""0"" cmp=""0""><col val=""inv"" idx=""2"" pos=""0"" cmp=""0""><val val=")
            sb.Append(ControlChars.Quote)
            sb.Append(srchTxt)
            sb.Append(ControlChars.Quote)
            sb.Append(" idx=""3"" pos=""0"" cmp=""0"" /></col></brk></cnd></search>")
        End If
        xmlReq = sb.ToString
        ' ExecuteProcess fills xmlRes through its ByRef argument. Only a True return lets parsing
        ' go on.
        If Not VelneZa.SimpleInterface.ExecuteProcess(ServerObject.Type.textsearch, xmlReq, xmlRes) Then Return Nothing

        xm.Source = xmlRes
        If Not xm.IsValid Then Throw New Exception(xmlRes)
        ' Reads the "Result" table row by row with MoveNext until EOF. A response with no rows
        ' gives an empty list.
        xm.SetTable("Result")

        Do Until xm.EOF
            ks = New KeyNameType
            If isApp Then
                ' The name is trimmed, entity-decoded, and has <BR> and ; replaced by spaces. For
                ' example, "A;B<BR>C" becomes "A B C".
                ks.Name = xm.Value("ass").Trim()
                ks.Name = Common.Data.XML.EntityConverter.Convert(ks.Name, True)
                ks.Name = Replace(ks.Name, "<BR>", " ")
                ks.Name = Replace(ks.Name, ";", " ")
                ' The app key comes from auid through ValNum. The inv key below is assigned from
                ' the string value of iuid.
                ks.Id = xm.ValNum("auid")
            Else
                ks.Name = xm.Value("inv").Trim()
                ks.Name = Common.Data.XML.EntityConverter.Convert(ks.Name, True)
                ks.Name = Replace(ks.Name, ";", " ")
                ks.Id = xm.Value("iuid")
            End If
            resList.Add(ks)
            xm.MoveNext()
        Loop
        Return resList

    End Function

    ''' <summary>
    ''' Returns every row of the selection list, selected or not, as the dialog's result.
    ''' </summary>
    Public Function GetList() As List(Of KeyNameType)
        Return GetList(ctrlSelList, False)
    End Function

    Public Function GetList(ctrlList As Common.Controls.SipExtendedView, onlySel As Boolean) As List(Of KeyNameType)
        Dim rw As Common.Controls.SipViewRow
        Dim ks As KeyNameType
        Dim lst As New List(Of KeyNameType)
        For Each rw In ctrlList.Rows
            ' When onlySel is False, every row passes. When it is True, a row must be both
            ' selected and visible, so selected rows that are hidden are left out.
            If Not onlySel Or (rw.Selected And rw.Visible And onlySel) Then
                If wType = WindowType.app Or wType = WindowType.apporg Or wType = WindowType.inv Then
                    ks = New KeyNameType
                    ks.Id = rw.Key
                    ' The name is read from the first cell, which is the only column in app,
                    ' apporg and inv modes.
                    ks.Name = CType(rw.Cells(0).Value, String)
                    lst.Add(ks)
                End If
            End If
        Next rw
        Return lst
    End Function

    ''' <summary>
    ''' Reads cells 0, 1 and 2 as CC, Code and Text, which matches the three-column layout built by
    ''' InitKd and InitLs. Each row therefore needs at least three cells.
    ''' </summary>
    Public Function GetListKd(ctrlList As Common.Controls.SipExtendedView, onlySel As Boolean) As List(Of TypeKD)
        Dim rw As Common.Controls.SipViewRow
        Dim ks As TypeKD
        Dim lst As New List(Of TypeKD)
        For Each rw In ctrlList.Rows
            If Not onlySel Or (rw.Selected And rw.Visible And onlySel) Then
                ks = New TypeKD
                ks.CC = CType(rw.Cells.Item(0).Value, String)
                ks.Code = CType(rw.Cells.Item(1).Value, String)
                ks.Text = CType(rw.Cells.Item(2).Value, String)
                ks.Id = rw.Key
                lst.Add(ks)
            End If
        Next rw
        Return lst
    End Function

    ''' <summary>
    ''' With clearList True the list's rows are replaced; with False they are appended. A key
    ''' already present is skipped, so a list never holds two rows with the same Id.
    ''' </summary>
    Private Sub FillList(ctrlList As Common.Controls.SipExtendedView, resList As List(Of KeyNameType), clearList As Boolean)
        If resList Is Nothing Then Return
        If clearList Then ctrlList.Rows.Clear()
        Dim rowArr() As Object
        Dim ks As KeyNameType
        If wType = WindowType.app Or wType = WindowType.apporg Or wType = WindowType.inv Then
            ReDim rowArr(0)
            For Each ks In resList
                rowArr(0) = ks.Name
                ' For example, dropping ids 5 and 7 onto a list that already holds 5 adds only the
                ' row for 7.
                If Not ctrlList.Rows.ContainsKey(ks.Id) Then ctrlList.Rows.Add(ks.Id, rowArr)
            Next ks
        End If
        SetFoundListColor()
    End Sub

    ''' <summary>
    ''' Replaces the whole selection list. The found-list colors are refreshed through FillList.
    ''' </summary>
    Public Sub SetList(inList As List(Of KeyNameType))
        FillList(ctrlSelList, inList, True)
    End Sub

    Private Sub ctrlFoundList_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ctrlFoundList.CellDoubleClick
        ' Copies all selected, visible found rows, not only the row that was double-clicked.
        FillList(ctrlSelList, GetList(ctrlFoundList, True), False)
    End Sub

    Private Sub ctrlSelList_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ctrlSelList.CellDoubleClick
        ' A RowIndex of -1 is a header double-click, and it is ignored.
        If e.RowIndex > -1 Then
            ctrlSelList.Rows.Remove(ctrlSelList.Rows.ItemByIndex(e.RowIndex))
            SetFoundListColor()
        End If
    End Sub

    ''' <summary>
    ''' Packs the selected, visible found rows under the "selRows" format and hands them back
    ''' through the ByRef data argument.
    ''' </summary>
    Private Sub ctrlFoundList_PreDragDrop(ByRef data As Object, ByRef allowedEffects As System.Windows.Forms.DragDropEffects, control As Boolean, shift As Boolean, alt As Boolean) Handles ctrlFoundList.PreDragDrop
        Dim dataObj As New DataObject

        dataObj.SetData("selRows", GetList(ctrlFoundList, True))

        data = dataObj
        allowedEffects = DragDropEffects.All
    End Sub

    Private Sub ctrlSelList_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles ctrlSelList.DragDrop
        ' Only "selRows" data is accepted. It goes through FillList without clearing, so
        ' duplicates are skipped just as with the button.
        If e.Data.GetDataPresent("selRows") Then FillList(ctrlSelList, CType(e.Data.GetData("selRows"), List(Of KeyNameType)), False)
    End Sub

    Private Sub ctrlSelList_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles ctrlSelList.DragEnter
        If e.Data.GetDataPresent("selRows") Then e.Effect = DragDropEffects.All
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        ' DialogResult is set before Close so the caller can tell OK from Cancel.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnRight_Click(sender As Object, e As System.EventArgs) Handles btnRight.Click
        Dim result = GetList(ctrlFoundList, True)
        FillList(ctrlSelList, result, False)
    End Sub

    Private Sub btnSearch_Click(sender As System.Object, e As System.EventArgs) Handles btnSearch.Click
        Try
            ' Errors from the server or from parsing are reported and shown. The found list keeps
            ' its rows because the exception comes before FillList.
            Search(txtSearch.Text)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    Private Sub txtSearch_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyDown
        Try
            ' KeyData includes modifier keys, so only a plain Enter starts a search; Shift+Enter
            ' does not.
            If e.KeyData = Keys.Enter Then
                Search(txtSearch.Text)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnSelAll1_Click(sender As Object, e As System.EventArgs) Handles btnSelAll1.Click
        ' Toggles between selecting all visible rows and clearing the selection, and swaps the
        ' button's LngId to match.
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

    Private Sub btnSelAll2_Click(sender As Object, e As System.EventArgs) Handles btnSelAll2.Click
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

    Private Sub btnRemSel2_Click(sender As System.Object, e As System.EventArgs) Handles btnRemSel2.Click
        RemoveSelected(ctrlSelList)
    End Sub

    Private Sub btnSelPhrase1_Click(sender As System.Object, e As System.EventArgs) Handles btnSelPhrase1.Click
        ' A click that arrives while noClick is True is swallowed once, and the flag is cleared on
        ' both branches.
        If Not noClick Then
            noClick = False
            SelectPhrase(ctrlFoundList)
        Else
            noClick = False
        End If
    End Sub

    Private Sub btnSelPhrase2_Click(sender As System.Object, e As System.EventArgs) Handles btnSelPhrase2.Click
        If Not noClick Then
            noClick = False
            SelectPhrase(ctrlSelList)
        Else
            noClick = False
        End If
    End Sub

    '################################################################################################################
    '##### control specific methods #################################################################################
    '################################################################################################################

    Private Sub SetSelection(ctrlList As AssInvKdLsView, isSel As Boolean)

        ' SelectVisibleRows selects only visible rows, matching the visible-only rule used by
        ' GetList.
        If isSel Then
            ctrlList.SelectVisibleRows()
        Else
            ctrlList.ClearSelection()
        End If

    End Sub


    Private Sub RemoveSelected(ctrlList As Common.Controls.SipExtendedView)

        Dim selRows As New List(Of Long)
        Dim selRow As Long

        ' Indices are collected from last to first so that each removal does not shift a row still
        ' waiting to be removed. For example, with rows 1 and 3 selected, the list is [3, 1]:
        ' removing 3 first leaves index 1 on the same row.
        For i As Integer = ctrlList.Rows.Count - 1 To 0 Step -1
            If ctrlList.Rows.ItemByIndex(i).Selected Then selRows.Add(i)
        Next i

        For Each selRow In selRows
            ctrlList.Rows.Remove(ctrlList.Rows.ItemByIndex(selRow))
        Next selRow
        SetFoundListColor()

    End Sub


    ''' <summary>
    ''' Asks for a phrase, then sets each row's selection to whether its trimmed "nme" cell contains
    ''' the phrase, ignoring case. Rows that do not match are deselected. For example, "pump"
    ''' matches "Water Pump".
    ''' </summary>
    Private Sub SelectPhrase(ctrlList As Common.Controls.SipExtendedView)

        Dim srchPhrase As String = ""
        Dim cName As String = "nme"
        Dim ru As Common.Controls.SipViewRow

        If Not GetPhrase(srchPhrase) Then Return

        If wType = WindowType.app Or wType = WindowType.inv Then
            cName = "nme"
        End If

        For Each ru In ctrlList.Rows
            If ru.Cells(cName).Value.ToString.Trim.ToLower.Contains(srchPhrase.ToLower) Then
                ru.Selected = True
            Else
                ru.Selected = False
            End If
        Next ru

    End Sub

    ''' <summary>
    ''' Returns True only when OK was clicked and the text is not blank. In that case outPhrase
    ''' receives the trimmed text; otherwise it is left unchanged.
    ''' </summary>
    Private Function GetPhrase(ByRef outPhrase As String) As Boolean

        Dim dlg As New Common.Forms.DialogBox
        Dim retVal As Boolean = False

        dlgTxtCtrl = New TextBox
        dlgBtnCtrl = dlg.Buttons.OK

        RemoveHandler dlgTxtCtrl.KeyDown, AddressOf DlgTxt_KeyDown
        AddHandler dlgTxtCtrl.KeyDown, AddressOf DlgTxt_KeyDown

        RemoveHandler dlg.VisibleChanged, AddressOf Dlg_Load
        AddHandler dlg.VisibleChanged, AddressOf Dlg_Load

        ' The dialog is modal and shows the new text box with the OK and Cancel buttons.
        ' VisibleChanged triggers the focus handling below.
        dlg.ShowDialog("Please enter phrase to search.", "SIP", New Control() {dlgTxtCtrl, dlg.Buttons.OK, dlg.Buttons.Cancel})
        If dlg.ClickedButton Is dlg.Buttons.OK AndAlso dlgTxtCtrl.Text.Trim.Length > 0 Then
            outPhrase = dlgTxtCtrl.Text.Trim
            retVal = True
        End If

        Return retVal

    End Function

    Private Sub DlgTxt_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        ' Enter in the phrase box clicks the stored OK button, with noClick set first.
        If e.KeyCode = Keys.Enter Then
            noClick = True
            dlgBtnCtrl.PerformClick()
        End If
    End Sub

    Private Sub Dlg_Load(sender As Object, e As EventArgs)
        ' VisibleChanged fires on both show and hide. Focus is scheduled only when the dialog
        ' becomes visible, and sender is read late-bound.
        If sender.visible Then SetTxtFocusDelayed()
    End Sub

    Private Sub SetTxtFocusDelayed()
        ' A separate thread is used so that the wait in SetTxtFocus does not block the dialog from
        ' appearing.
        Dim thr As New Threading.Thread(AddressOf SetTxtFocus)
        thr.Start()
    End Sub

    Private Sub SetTxtFocus()
        Try
            ' After a 500 ms wait the focus call is sent to the control's thread through Invoke
            ' whenever it is needed. Errors are reported, not thrown.
            System.Threading.Thread.Sleep(500)
            If dlgTxtCtrl.InvokeRequired Then
                dlgTxtCtrl.Invoke(New MethodInvoker(Sub() dlgTxtCtrl.Focus()))
            Else
                dlgTxtCtrl.Focus()
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    '################################################################################################################
    '##### control specific methods #################################################################################
    '################################################################################################################

    Private Sub ctrlFoundList_ListChanged(sender As Object, e As ComponentModel.CollectionChangeEventArgs)
        ' This label shows the found-list row count.
        lblFoundCount.Text = ctrlFoundList.Rows.Count.ToString
    End Sub

    Private Sub ctrlSelList_ListChanged(sender As Object, e As ComponentModel.CollectionChangeEventArgs)
        lblSelCount.Text = ctrlSelList.Rows.Count.ToString
    End Sub

    ''' <summary>
    ''' A found row is shown blue when its key is also in the selection list and black otherwise.
    ''' The selection fore color is set as well, so the mark stays visible on selected rows. The
    ''' style taken from the first cell is given to every cell of the row, so all columns share one
    ''' color.
    ''' </summary>
    Private Sub SetFoundListColor()
        Dim ru As Common.Controls.SipViewRow
        Dim clStyle As DataGridViewCellStyle
        For Each ru In ctrlFoundList.Rows
            clStyle = ru.Cells(0).Style
            If ctrlSelList.Rows.ContainsKey(ru.Key) Then
                clStyle.ForeColor = Color.Blue
                clStyle.SelectionForeColor = Color.Blue
            Else
                clStyle.ForeColor = Color.Black
                clStyle.SelectionForeColor = Color.Black
            End If
            For i As Integer = 0 To ctrlFoundList.Columns.Count - 1
                ru.Cells(i).Style = clStyle
            Next i
        Next ru
    End Sub

    Private Sub ctrlSelList_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ctrlSelList.KeyDown

        ' On Delete, the keys of the selected rows are gathered first and then removed by key, so
        ' the removals do not alter SelectedRows while it is being looped over.
        If e.KeyCode = Keys.Delete Then
            Dim selRows(-1) As Long
            For Each ru As Common.Controls.SipViewRow In ctrlSelList.SelectedRows
                ' The array starts empty (upper bound -1) and grows by one slot for each selected
                ' row.
                ReDim Preserve selRows(selRows.Length)
                selRows(selRows.Length - 1) = ru.Key
            Next ru

            For Each id As Long In selRows
                ctrlSelList.Rows.Remove(id)
            Next id

            SetFoundListColor()
        End If

    End Sub

    Private Sub FormAssInvKdLsX_Resize() Handles Me.Resize
        ' The columns switch to Fill only when both lists have an "nme" column, which the app,
        ' apporg and inv modes create.
        If Not ctrlFoundList.Columns("nme") Is Nothing And Not ctrlSelList.Columns("nme") Is Nothing Then
            ctrlFoundList.Columns("nme").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            ctrlSelList.Columns("nme").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If
    End Sub

    Private Sub txtSrchExmpl_Click(sender As Object, e As System.EventArgs) Handles txtSrchExmpl.Click
        ' The example text lies over the search box. Clicking it hides it and moves focus to the
        ' search box.
        txtSrchExmpl.Visible = False
        txtSearch.Focus()
    End Sub

    Private Sub txtSearch_TextChanged(sender As Object, e As System.EventArgs) Handles txtSearch.TextChanged
        ' Typing hides the example text the first time the search box changes.
        If txtSrchExmpl.Visible Then
            txtSrchExmpl.Visible = False
        End If
    End Sub

End Class
