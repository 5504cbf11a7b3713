' A search block in which the user ticks additional fields and enters a search string.
' CreateControls builds a field list on the left, a splitter and a text box on the right. It
' forces a handle and then loads the fields on a worker thread, ticking them all on first use.
' MakeGlobXML stores the ticked ids and the escaped text as attributes, and OpenGlobal reads them
' back. GetSearch copies the same state into an AddFieldSearch, and the nested text box suggests
' values taken from the ticked fields.
Imports System.Windows.Forms
Imports Common.Controls
Imports Common.Diagnostics
Imports VelneZa

Public Class SbAddFieldPub
	Inherits BaseSearchBlock


	Private split As New Splitter
	Private pnlRight As Panel
    Private pnlLeft As Panel
    Private lblFld As Label
    Private lblSearch As Label
    Private WithEvents lstFld As SipExtendedView = Nothing
    Private WithEvents txtFld As AutoComplTextBox = Nothing

    Public Sub New()
        MyBase.New(False)

	End Sub

	Public Overrides Sub InitBlock()
		MyBase.InitBlock()

		meTitleExpand = LngSelect.LocalisationDb.GetLng(1582)
		meTitleCollapsed = meTitleExpand
		Title = meTitleExpand

		meHelpLinkKey = "G_Lnk_Help_SBAddFld"
	End Sub

	Protected Overrides Sub SetSize(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)
		' The expanded height is fixed at 150, whatever the caller passes.
		MyBase.SetSize(inSmallHeight, 150)
	End Sub

	Protected Overrides Sub CreateControls()

		Dim c As DataGridViewCheckBoxColumn = New DataGridViewCheckBoxColumn

		pnlRight = MakeCtrl(New Panel, "pnlRight", New Drawing.Size(0, 0), New Drawing.Point(0, 0), 0)
        pnlLeft = MakeCtrl(New System.Windows.Forms.Panel, "pnlLeft", New Drawing.Size(155, 0), New Drawing.Point(0, 0), 0)
        lblFld = MakeCtrl(New System.Windows.Forms.Label, "lblFld", New Drawing.Size(95, 18), New Drawing.Point(9, 10), 0)
        lblSearch = MakeCtrl(New System.Windows.Forms.Label, "lblSearch", New Drawing.Size(95, 18), New Drawing.Point(105, 10), 0)
        lstFld = MakeCtrl(New SipExtendedView, "lstFld", New Drawing.Size(115, 105), New Drawing.Point(9, 20), 0)
        txtFld = MakeCtrl(New AutoComplTextBox(Me), "txtFld", New Drawing.Size(80, 105), New Drawing.Point(125, 20), 0)

		With lstFld
			.ScrollBars = ScrollBars.Vertical
			.ColumnHeadersVisible = False
			.AutomaticCheck = False
			.ResizeColumn = 1
			.RowHeight = 18

			c.Name = "colFldChk"
			c.Width = 38
			.Columns.Add(c)
			.Columns.Add("colFld", "")

		End With

        lblFld.Text = LngSelect.LocalisationDb.GetLng(1582)
        lblSearch.Text = "Search String"

		lblFld.Dock = DockStyle.Top
		lblSearch.Dock = DockStyle.Top
		lstFld.Dock = DockStyle.Fill
		txtFld.Dock = DockStyle.Fill
		pnlRight.Dock = DockStyle.Fill
        pnlLeft.Dock = DockStyle.Left
		split.Dock = DockStyle.Left

		pnlLeft.Controls.Add(lstFld)
		pnlLeft.Controls.Add(lblFld)
		pnlRight.Controls.Add(txtFld)
		pnlRight.Controls.Add(lblSearch)

		' The handle must exist before the loader thread starts. Then IsHandleCreated is true
		' there and the rows are filled through Invoke on the UI thread.
		DoCreateHandle()


        ' With an empty id list and checkAll set, every loaded field starts ticked.
        InitFieldList(New List(Of Long), False, True)

	End Sub

	Protected Overrides Sub AddControls()

		AddControl(pnlRight)
		AddControl(split)
        AddControl(pnlLeft)

	End Sub

    Protected Overrides Sub OnLayoutPerformed()

        MyBase.OnLayoutPerformed()
        ' Layout can run before CreateControls has created the text box.
        If txtFld IsNot Nothing Then
            txtFld.Width = Me.Width - 122
        End If

	End Sub

    Private Sub InitFieldList(ids As List(Of Long), clearFields As Boolean, checkAll As Boolean)


        ' LoadFields runs on a separate thread so it does not block the UI.
        Dim t As Threading.Thread = _
            New Threading.Thread(Sub() THREAD_InitFieldList(ids, clearFields, checkAll))
        t.Name = "InitFieldList"
        t.Start()

    End Sub

    Private Sub THREAD_InitFieldList(ids As List(Of Long), clearFields As Boolean, checkAll As Boolean)

        Try
            MeGlob.Glob.SvrAddFld.LoadFields()

            If IsHandleCreated Then
                Invoke(Sub() INVOKE_InitFieldList(ids, clearFields, checkAll))
            Else
                INVOKE_InitFieldList(ids, clearFields, checkAll)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub INVOKE_InitFieldList(ids As List(Of Long), clearFields As Boolean, checkAll As Boolean)

        ' Rows that already exist are kept unless clearFields is set. If OpenGlobal has already
        ' filled and ticked the list, the background load's later call returns here without
        ' resetting the ticks.
        If lstFld.Rows.Count > 0 And Not clearFields Then
            Return
        End If

        lstFld.Rows.Clear()

        ' The fields are walked in Id order through First and Next until Next returns Nothing.
        Dim srt As Common.Collections.SortedObjectList = New Common.Collections.SortedObjectList(MeGlob.Glob.SvrAddFld.FieldList.Values, "Id", Common.Collections.SortedObjectList.AttributeType.prop)

        Dim f As AdditionalField = srt.First

        Do Until f Is Nothing

            lstFld.Rows.Add(f.Id, New Object() {False, f.Name})

            ' A row is ticked when its id is among the saved ids or when checkAll is set.
            If ids.Contains(f.Id) Or checkAll Then
                lstFld.Rows(f.Id).Cells(0).Value = True
            End If

            f = srt.Next

        Loop

    End Sub


	Private Sub List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFld.KeyDown
		SBDocComment.CheckRows(e.KeyCode, sender)

	End Sub

	Private Sub List_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles lstFld.CellMouseClick
		SBDocComment.CheckRowsOnClick(sender, e.RowIndex, e.ColumnIndex)
	End Sub

	Protected Overrides Sub MakeGlobXML(ByVal prs As SearchArea.DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
		prs.xmlSrch.AddBrk(pos, "addfldpub")
		prs.xmlSrch.AddCol("addfldpub", 0, xmlSearch.compareType.xsEqual)
		prs.xmlSrch.AddMoreAttribute("wholefam", IncludeWholeFamNum.ToString)
        ' The ticked ids go out as a comma-separated list, for example "3,7".
        prs.xmlSrch.AddMoreAttribute("fldlst", GetSelectedFields)

        ' Line breaks are escaped so the text fits in one attribute. For example, "a" & vbCrLf &
        ' "b" becomes "a###chr13###chr10b", and OpenGlobal reverses the replacement.
        prs.xmlSrch.AddMoreAttribute("txt", txtFld.Text.Replace(vbLf, "###chr10").Replace(vbCr, "###chr13"))

	End Sub

	Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)

		' The block's element is expected to be the first child of the document's root.
		Dim nde As Xml.XmlNode = xDoc.FirstChild.FirstChild
        txtFld.Text = nde.Attributes(("txt")).Value.Replace("###chr10", vbLf).Replace("###chr13", vbCr)
        ' Loads the field list on the calling thread first, then fills the rows. Only the saved
        ' ids are ticked.
        MeGlob.Glob.SvrAddFld.LoadFields()
        INVOKE_InitFieldList(GetIdListFromString(nde.Attributes(("fldlst")).Value), True, False)

    End Sub

	Public Shared Function GetIdListFromString(ByVal str As String) As List(Of Long)

		' Non-numeric parts are skipped. For example, "3,x,7" gives [3, 7], and an empty string
		' gives an empty list.
		Dim a As String() = str.Split(",")
		Dim fldLst As List(Of Long) = New List(Of Long)

		For Each s As String In a

            If IsNumeric(s) Then
                fldLst.Add(Convert.ToInt32(s))
            End If

		Next
        Return fldLst

	End Function

	''Return Selected Fields

	Public Function GetSelFldIds() As Long()

		' The autocomplete text box calls this to limit its suggestions to the ticked fields.
		Dim lst As List(Of Long) = New List(Of Long)

		For Each r As SipViewRow In lstFld.Rows
			If r.Cells(0).Value = True Then
				lst.Add(r.Key)
			End If
		Next

		Return lst.ToArray

	End Function

    Private Function GetSelectedFields() As String

		Dim sb As Text.StringBuilder = New Text.StringBuilder

		For Each r As SipViewRow In lstFld.Rows
			If r.Cells(0).Value = True Then
				sb.Append("," & r.Key.ToString)
			End If

		Next

		' Each id is prefixed with a comma, so the leading comma is trimmed. For example, ",3,7"
		' becomes "3,7", and no ticks give "".
		Return sb.ToString.Trim.Trim(","c)

	End Function


	''' <summary>
	''' Fills the caller's list in place, clearing it first. Row keys are narrowed to Integer with
	''' CInt.
	''' </summary>
	Private Sub GetSelectedFields(ByVal lst As List(Of Integer))
		lst.Clear()
		For Each r As SipViewRow In lstFld.Rows
			If r.Cells(0).Value = True Then
				lst.Add(CInt(r.Key))
			End If

		Next


	End Sub


	Protected Overrides Sub CheckIsValid()

	End Sub

	''' <summary>
	''' Always returns False, so this block is never treated as empty, even with no text.
	''' </summary>
	Public Overrides Function CheckIsEmpty() As Boolean

		Return False

	End Function


	''' <summary>
	''' Any failure creating the handle is reported rather than thrown out of CreateControls.
	''' </summary>
	Private Sub DoCreateHandle()
		Try
            CreateHandle()
		Catch ex As Exception
			ErrorReporting.ReportError(ex)
		End Try
	End Sub

	Public Overrides Sub SetFocus()
		txtFld.Focus()
	End Sub

	Public Overrides Sub ClearBlock()
		' Only the text is cleared; the field ticks stay as they are.
		txtFld.Text = ""
	End Sub


	Public Overrides Function GetSearch() As SearchArea.SearchBase
		Dim srch As New AddFieldSearch

		' The selected ids are written straight into the search's own list.
		GetSelectedFields(srch.selectedFieldLst)
		srch.Text = txtFld.Text
		srch.FullFamily = IncludeWholeFam

		Return srch

	End Function

	''' <summary>
	''' A text box whose drop-down suggestions depend on the owning block's ticked fields, which is
	''' why it keeps a reference to that block.
	''' </summary>
	Private Class AutoComplTextBox
		Inherits Common.Controls.SmartTextBox

		Dim mAddFldBlock As SbAddFieldPub = Nothing

		Public Sub New(ByVal inBlock As SbAddFieldPub)
			MyBase.New()

			MyBase.Height = 22
			mAddFldBlock = inBlock

		End Sub

		Protected Overrides Function GetDropDownItems(ByVal inText As String) As Common.Controls.BaseSmartTextBox.ItemTemplate()

			Dim lst As List(Of Common.Controls.BaseSmartTextBox.ItemTemplate) = New List(Of Common.Controls.BaseSmartTextBox.ItemTemplate)
			' The item list is fetched again on every call, so ticking or unticking a field
			' changes the next set of suggestions.
			Dim items() As String = MeGlob.Glob.AddFldAutoCompl.GetItemList(mAddFldBlock.GetSelFldIds)
			Dim outArr() As Common.Controls.BaseSmartTextBox.ItemTemplate

			For Each s As String In items
				' Suggestions are limited to the fields ticked at the time of typing. Each item
				' matches when its trimmed lower-case form starts with the lower-case inText.
				If s.Trim.ToLower.StartsWith(inText.ToLower) Then
					lst.Add(New Common.Controls.BaseSmartTextBox.ItemTemplate(s))
				End If

			Next

			outArr = lst.ToArray
			' The matches are sorted with the default comparer of ItemTemplate before they are
			' returned.
			Array.Sort(outArr)
			Return outArr


		End Function

	End Class


End Class
