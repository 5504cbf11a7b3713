' Provides a search block for document comments, letting the user combine a date condition,
' comment text, a set of statuses and a set of users. CreateControls builds and nests the
' controls, then PerformCheckClicks syncs each criterion's visibility with its checkbox.
' MakeGlobXML and GetSearch turn the current state into search XML attributes or a
' DocCommentSearch object, and OpenGlobal reads those attributes back. The createDone and
' noListInit flags decide when checkbox changes may rebuild the status and user lists, so restored
' checks are not overwritten.
Imports VelneZa

Public Class SBDocComment
	Inherits BaseSearchBlock

	Private WithEvents btnDateSelect As Common.Controls.SipDropDownButton
	Private WithEvents chkDate As CheckBox
	Private WithEvents chkCmt As CheckBox
	Private WithEvents chkStat As CheckBox
	Private WithEvents chkUser As CheckBox
	Private WithEvents lstStat As Common.Controls.SipExtendedView
	Private WithEvents lstUser As Common.Controls.SipExtendedView
	Private WithEvents btnShowUsr As LngSelect.LocalisedControls.SipSimpleButton
	''' <summary>
	''' These panels provide the docking frames for the user header and the date column; pnlDate and
	''' split1 are the two controls AddControls places directly on the block.
	''' </summary>
	Private pnlChkUsr, pnlDate, pnlDateContent, pnlDateSep, pnlDateSep2 As Panel
	Private txtDocCmt As CleanRichTextBox
	Private split1 As SplitContainer
	Private split2 As SplitContainer

	Private pnlStat, pnlUser, pnlDocCmt, pnlDateBg As Panel

	Private fldDate1, fldDate2 As DateField
	''' <summary>
	''' While True, InitUserList and InitStatList return without touching the lists; set around
	''' checkbox changes whose handler would otherwise rebuild a list with nothing checked.
	''' </summary>
	Private noListInit As Boolean = False
	''' <summary>
	''' Stays False until CreateControls has finished, so the PerformCheckClicks inside
	''' CreateControls cannot fill the lists before the data is loaded by UpdateAll.
	''' </summary>
	Private createDone As Boolean = False

	Public Sub New()
		MyBase.New(False)
	End Sub

	Public Overrides Sub InitBlock()
		MyBase.InitBlock()

		' The expanded and collapsed titles are the same text, so the header does not change when
		' the block is collapsed.
		Me.meTitleExpand = LngSelect.LocalisationDb.GetLng(66)
		Me.meTitleCollapsed = Me.meTitleExpand
		Me.Title = Me.meTitleExpand
		Me.meHelpLinkKey = "G_Lnk_Help_SBDocCmt"
	End Sub

	''' <summary>
	''' The requested big height is ignored; the block always uses 160 when expanded.
	''' </summary>
	Protected Overrides Sub SetSize(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)
		MyBase.SetSize(inSmallHeight, 160)
	End Sub

	''' <summary>
	''' The order matters: the checkboxes, lists and comment panel must exist before InitSplitFields
	''' places them, and btnDateSelect must exist before InitDateFields adds it to the date panel.
	''' </summary>
	Protected Overrides Sub CreateControls()
		InitCmtField()
		InitCheckBoxes()
		InitLists()
		InitBtnDateSelect()
		InitDateFields()
		InitSplitFields()

		PerformCheckClicks()
		' UpdateAll runs before createDone is set, so the lists are first built only after the
		' status and user data have been refreshed.
		MeGlob.Glob.SvrDocCmt.UpdateAll(True)
		Me.createDone = True

		' With TreeId 0 the status filter is forced on with every status checked, and both the
		' checkbox and the list are locked.
		If MeGlob.Glob.User.TreeId = 0 Then
			Me.chkStat.Checked = True
			' Setting Checked already raises the handler through WithEvents; the explicit call
			' runs InitStatList again, so the rows exist before the loop below checks them.
			CheckBox_CheckedChanged(Me.chkStat, Nothing)
			Me.chkStat.Enabled = False

			For Each v As Common.Controls.SipViewRow In Me.lstStat.Rows
				v.Cells(0).Value = True
				v.Selected = False
			Next

			Me.lstStat.Enabled = False
		End If
	End Sub

	Private Sub InitCmtField()
		Me.txtDocCmt = Me.MakeCtrl(New CleanRichTextBox, "txtDocCmt", New Size(500, 110), New Point(105, 4), 0)

		' The comment box is docked to fill this panel, which split1.Panel1 then holds under the
		' chkCmt header.
		Me.pnlDocCmt = Me.MakeCtrl(New Panel, "pnlDocCmt", New Size(1, 1), New Point(1, 1), 0)
		Me.txtDocCmt.Dock = DockStyle.Fill
		pnlDocCmt.Dock = DockStyle.Fill
		pnlDocCmt.BackColor = Color.DimGray
		Me.pnlDocCmt.Controls.Add(Me.txtDocCmt)
	End Sub

	Private Sub InitSplitFields()
		Me.split1 = Me.MakeCtrl(New SplitContainer, "split1", New Size(500, 130), New Point(108, 4), 0)
		Me.split2 = Me.MakeCtrl(New SplitContainer, "split2", New Size(1, 1), New Point(1, 1), 0)

		' This button sits at the right of the user header row and opens the full user picker.
		Me.btnShowUsr = MakeCtrl(New LngSelect.LocalisedControls.SipSimpleButton, "btnShowUsr", New Size(30, 15), New Point(1, 1), ". . .")
		Me.pnlChkUsr = MakeCtrl(New Panel, "pnlChkUsr", New Size(1, 20), New Point(1, 1), 0)
		pnlChkUsr.Dock = DockStyle.Top
		Me.chkUser.Dock = DockStyle.Fill
		Me.btnShowUsr.Dock = DockStyle.Right
		Me.pnlChkUsr.Controls.Add(Me.chkUser)
		Me.pnlChkUsr.Controls.Add(Me.btnShowUsr)

		Me.split2.SplitterDistance = 166
		Me.split1.SplitterDistance = 166

		Me.split2.Dock = DockStyle.Fill
		Me.split1.Dock = DockStyle.None
		' WinForms docks the control added last first, so adding the Fill panel before the Top
		' checkbox keeps the checkbox as a header above it; the same order is used for each pair
		' below.
		Me.split1.Panel1.Controls.Add(Me.pnlDocCmt)
		Me.split1.Panel1.Controls.Add(Me.chkCmt)
		Me.split1.Panel2.Controls.Add(Me.split2)
		Me.split2.Panel1.Controls.Add(Me.pnlStat)
		Me.split2.Panel1.Controls.Add(Me.chkStat)
		Me.split2.Panel2.Controls.Add(Me.pnlUser)
		Me.split2.Panel2.Controls.Add(Me.pnlChkUsr)
	End Sub

	Private Sub InitDateFields()
		' Left column of the block: ends at x 104, just before split1 starts at x 108.
		Me.pnlDate = Me.MakeCtrl(New Panel, "pnlDate", New Size(95, 130), New Point(9, 4), 0)
		Me.pnlDateContent = Me.MakeCtrl(New Panel, "pnlDateContent", New Size(1, 1), New Point(1, 1), 0)
		Me.pnlDateSep = Me.MakeCtrl(New Panel, "pnlDateSep", New Size(1, 10), New Point(1, 1), 0)
		Me.pnlDateSep2 = Me.MakeCtrl(New Panel, "pnlDateSep2", New Size(1, 5), New Point(1, 1), 0)
		Me.pnlDateBg = Me.MakeCtrl(New Panel, "pnlDateBg", New Size(1, 1), New Point(1, 1), 0)
		Me.fldDate1 = Me.MakeCtrl(New DateField, "fldDate1", New Size(90, 34), New Point(1, 1), 0)
		Me.fldDate2 = Me.MakeCtrl(New DateField, "fldDate2", New Size(90, 34), New Point(1, 1), 0)

		Me.fldDate1.Dock = DockStyle.Top
		Me.fldDate2.Dock = DockStyle.Bottom
		Me.fldDate1.TabIndex = 1
		Me.fldDate2.TabIndex = 2

		Me.pnlDate.Dock = DockStyle.None
		Me.pnlDateContent.Dock = DockStyle.Fill
		Me.pnlDateSep.Dock = DockStyle.Top
		Me.pnlDateSep2.Dock = DockStyle.Bottom
		Me.pnlDateBg.Dock = DockStyle.Fill

		pnlDateContent.BackColor = Me.BackColor
		pnlDateBg.BackColor = Color.DimGray

		Me.pnlDateBg.Controls.Add(Me.pnlDateContent)
		Me.pnlDate.Controls.Add(Me.pnlDateBg)
		Me.pnlDate.Controls.Add(Me.chkDate)
		' Because the last added control is docked first, the vertical order comes out as the
		' selector button, a 10 pixel gap, fldDate1, free space, fldDate2, then a 5 pixel gap.
		Me.pnlDateContent.Controls.Add(Me.fldDate2)
		Me.pnlDateContent.Controls.Add(Me.fldDate1)
		Me.pnlDateContent.Controls.Add(Me.pnlDateSep)
		Me.pnlDateContent.Controls.Add(Me.pnlDateSep2)
		Me.pnlDateContent.Controls.Add(Me.btnDateSelect)
	End Sub

	Private Sub InitBtnDateSelect()
		Me.btnDateSelect = Me.MakeCtrl(New Common.Controls.SipDropDownButton, "btnDateSelect", New Size(1, 12), New Point(1, 1), 0)

		' The item names "1" to "4" are the date modes used everywhere else: equal, after, before
		' and between.
		Me.btnDateSelect.Items.Add(LngSelect.LocalisationDb.GetLng(1869)).Name = "1"
		Me.btnDateSelect.Items.Add(LngSelect.LocalisationDb.GetLng(1868)).Name = "2"
		Me.btnDateSelect.Items.Add(LngSelect.LocalisationDb.GetLng(1867)).Name = "3"
		Me.btnDateSelect.Items.Add(LngSelect.LocalisationDb.GetLng(1866)).Name = "4"

		Me.btnDateSelect.SelectedKey = "1"
		Me.btnDateSelect.Dock = DockStyle.Top
		Me.btnDateSelect.ShowArrow = True

		Me.btnDateSelect.DropDownStyle = Common.Controls.SipDropDownButton.SipDropDownButtonStyle.DropDownButton
	End Sub

	Private Sub InitLists()
		Dim colChk As New DataGridViewCheckBoxColumn
		Dim colChk2 As New DataGridViewCheckBoxColumn
		Dim colClr As New DataGridViewImageColumn

		Me.lstStat = Me.MakeCtrl(New Common.Controls.SipExtendedView, "lstStat", New Size(1, 1), New Point(1, 1), 0)
		Me.lstUser = Me.MakeCtrl(New Common.Controls.SipExtendedView, "lstUser", New Size(1, 1), New Point(1, 1), 0)
		Me.pnlStat = Me.MakeCtrl(New Panel, "pnlStat", New Size(1, 1), New Point(1, 1), 0)
		Me.pnlUser = Me.MakeCtrl(New Panel, "pnlUser", New Size(1, 1), New Point(1, 1), 0)

		Me.pnlStat.Dock = DockStyle.Fill
		Me.pnlUser.Dock = DockStyle.Fill
		' AutomaticCheck is switched off here, and checking is handled by CheckRows and
		' CheckRowsOnClick through the KeyDown and CellMouseClick handlers.
		Me.lstStat.AutomaticCheck = False
		Me.lstUser.AutomaticCheck = False
		Me.lstStat.Dock = DockStyle.Fill
		Me.lstUser.Dock = DockStyle.Fill
		colChk2.Name = "colChk"
		colChk.Name = "colChk"
		colClr.Name = "colClr"
		colChk2.Width = 25
		colChk.Width = 25
		colClr.Width = 18
		' ResizeColumn looks like a column index: the status text is column 2 (after check and
		' colour), the user text is column 1.
		Me.lstStat.ResizeColumn = 2
		Me.lstUser.ResizeColumn = 1
		Me.lstStat.Columns.Add(colChk)
		Me.lstStat.Columns.Add(colClr)
		Me.lstStat.Columns.Add("colStat", "Status")
		Me.lstUser.Columns.Add(colChk2)
		Me.lstUser.Columns.Add("colUser", "User")
		Me.lstUser.Columns("colUser").Width = 70
		Me.lstStat.ColumnHeadersVisible = False
		Me.lstStat.ScrollBars = ScrollBars.Vertical
		Me.lstStat.RowHeight = 21
		Me.lstUser.ColumnHeadersHeight = 20
		Me.lstUser.ColumnHeadersVisible = False
		Me.lstUser.ScrollBars = ScrollBars.Vertical
		Me.lstUser.RowHeight = 21
		Me.pnlStat.BackColor = Color.DimGray
		Me.pnlUser.BackColor = Color.DimGray

		Me.pnlStat.Controls.Add(Me.lstStat)
		Me.pnlUser.Controls.Add(Me.lstUser)
	End Sub

	Private Sub InitCheckBoxes()
		' The last argument is a number for most checkboxes but a literal for chkStat, so it
		' appears to supply the caption either way.
		Me.chkDate = MakeCtrl(New CheckBox, "chkDate", New Size(500, 20), New Point(105, 4), 1049)
		Me.chkCmt = MakeCtrl(New CheckBox, "chkCmt", New Size(500, 20), New Point(105, 4), 66)
		Me.chkStat = MakeCtrl(New CheckBox, "chkStat", New Size(500, 20), New Point(105, 4), "Status")
		Me.chkUser = MakeCtrl(New CheckBox, "chkUser", New Size(500, 20), New Point(105, 4), 2425)

		Me.chkDate.Dock = DockStyle.Top
		Me.chkCmt.Dock = DockStyle.Top
		Me.chkStat.Dock = DockStyle.Top
		Me.chkUser.Dock = DockStyle.Top

		' Only the comment criterion is on by default; ClearBlock restores the same state.
		Me.chkCmt.Checked = True
	End Sub

	Protected Overrides Sub AddControls()
		Me.AddControl(Me.split1)
		Me.AddControl(Me.pnlDate)
	End Sub

	Protected Overrides Sub OnLayoutPerformed()
		MyBase.OnLayoutPerformed()
		If Me.split1 IsNot Nothing Then
			' split1 starts at x 108, so subtracting 112 leaves a 4 pixel margin on the right.
			Me.split1.Width = Me.Width - 112
		End If
	End Sub

#Region "CheckBoxes"
	Private Sub btnShowUsr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowUsr.Click
		Dim fUsr As New FormUserList
		Dim retList As New List(Of Long)

		' The dialog receives all users and the currently checked ids; only when it returns True
		' are the old checks cleared and replaced by its result list.
		If fUsr.ShowUserForm(MeGlob.Glob.SvrDocCmt.UserList, Me.lstUser.CheckedKeys(0), retList) Then
			Me.lstUser.ClearCheck(0)
			Me.lstUser.CheckedKeys(0) = retList
		End If
	End Sub

	Private Sub btnDateSelect_ItemSelected(ByVal sender As Object, ByVal key As Long) Handles btnDateSelect.ItemSelected
		SetDateFields()
	End Sub

	''' <summary>
	''' Runs the handler for each checkbox so that visibility and enabled state match the Checked
	''' values, without waiting for a change event.
	''' </summary>
	Private Sub PerformCheckClicks()
		Me.CheckBox_CheckedChanged(Me.chkDate, Nothing)
		Me.CheckBox_CheckedChanged(Me.chkCmt, Nothing)
		Me.CheckBox_CheckedChanged(Me.chkStat, Nothing)
		Me.CheckBox_CheckedChanged(Me.chkUser, Nothing)
	End Sub

	Private Sub CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDate.CheckedChanged, chkCmt.CheckedChanged, chkStat.CheckedChanged, chkUser.CheckedChanged
		If sender Is Me.chkDate Then
			SetDateFields()
			SetDateSelectBtn()
		ElseIf sender Is Me.chkCmt Then
			Me.txtDocCmt.Visible = Me.chkCmt.Checked
		ElseIf sender Is Me.chkStat Then
			Me.lstStat.Visible = Me.chkStat.Checked
			' A rebuild starts from an empty check set, so checking the box again loses earlier
			' selections unless noListInit blocks the rebuild.
			If Me.chkStat.Checked Then Me.InitStatList()
		ElseIf sender Is Me.chkUser Then
			Me.lstUser.Visible = Me.chkUser.Checked
			If Me.chkUser.Checked Then
				Me.InitUserList()
			End If
		End If
	End Sub

	Private Sub SetDateFields()
		' The null checks cover calls that happen before InitDateFields has created the fields.
		If Me.fldDate1 IsNot Nothing Then
			Me.fldDate1.SetEnabled(Me.chkDate.Checked)
		End If
		If Me.fldDate2 IsNot Nothing Then
			' The second date is only used for "between", so it is enabled only when the date
			' filter is on and key "4" is selected.
			Me.fldDate2.SetEnabled(Me.chkDate.Checked And Me.btnDateSelect.SelectedKey = "4")
		End If
	End Sub

	Private Sub SetDateSelectBtn()
		Me.pnlDateContent.Visible = Me.chkDate.Checked
		SetDateFields()
	End Sub

	Private Sub InitUserList()
		Me.InitUserList(New List(Of Long))
	End Sub

	Private Sub InitUserList(ByVal lstToCheck As List(Of Long))
		' Proceeds only when creation is done and noListInit is False; otherwise the list is left
		' as it is.
		If (Me.createDone And Me.noListInit = False) = False Then
			Return
		End If

		Dim isChk As Boolean
		Me.lstUser.Rows.Clear()

		For Each ut As IxsaLix.Types.User In MeGlob.Glob.SvrDocCmt.UserList
			isChk = lstToCheck.Contains(ut.Id)
			Me.lstUser.Rows.Add(ut.Id, isChk, ut.Name & "   (" & ut.Email & ")")
			' The row is indexed by the user id passed as the first Add argument, not by position,
			' and its check cell is set again to the same value.
			Me.lstUser.Rows(ut.Id).Cells(0).Value = isChk
		Next
		' Rows end up in alphabetical order of the "name   (email)" text.
		Me.lstUser.Sort(Me.lstUser.Columns("colUser"), System.ComponentModel.ListSortDirection.Ascending)
	End Sub

	Private Sub InitStatList()
		Me.InitStatList(New List(Of Long))
	End Sub

	Private Sub InitStatList(ByVal lstToCheck As List(Of Long))
		If (Me.createDone And Me.noListInit = False) = False Then
			Return
		End If

		Dim isChk As Boolean
		Me.lstStat.Rows.Clear()
		' Statuses are walked in ascending order of their Value property, with First and Next
		' until Nothing is returned.
		Dim so As New Common.Collections.SortedObjectList(MeGlob.Glob.SvrDocCmt.StatusList.Values, "Value", Common.Collections.SortedObjectList.AttributeType.prop)
		Dim ds As DocCmtStatus = so.First

		Do Until ds Is Nothing
			isChk = lstToCheck.Contains(ds.Id)
			Me.lstStat.Rows.Add(ds.Id, isChk, GetStatImage(ds), ds.Text)
			Me.lstStat.Rows(ds.Id).Cells(0).Value = isChk

			ds = so.Next
		Loop
	End Sub

	Private Function GetStatImage(ByVal s As DocCmtStatus) As Image
		' Uses the status icon scaled to 16x16 when it is usable, otherwise a 16x16 square filled
		' with the status colour.
		If s.IconOK Then
			Return s.Icon.GetThumbnailImage(16, 16, Nothing, Nothing)
		Else
			Dim cImg As New System.Drawing.Bitmap(16, 16)
			Dim gFx As Drawing.Graphics = Graphics.FromImage(cImg)

			gFx.Clear(s.Color)
			gFx.Dispose()

			Return cImg
		End If
	End Function

#End Region

#Region "Converting"
	Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)
		' All criteria are read as attributes of the first child of the root element.
		Dim colNde As Xml.XmlNode = xDoc.FirstChild.FirstChild

		Me.OpenTextFromXml(colNde)
		Me.OpenStatFromXml(colNde, isSearchTest)
		Me.OpenUserFromXml(colNde, isSearchTest)
		Me.OpenDateFromXml(colNde)
		' Runs the handlers only to sync visibility; noListInit stops them from rebuilding and
		' unchecking the lists just restored.
		Me.noListInit = True
		Me.PerformCheckClicks()
		Me.noListInit = False
	End Sub

	Private Sub OpenDateFromXml(ByVal colNde As Xml.XmlNode)
		' dte="38993+38997"

		If colNde.Attributes.GetNamedItem("dte") IsNot Nothing Then
			' rType is overwritten by ParseDate; the date fields are filled from the parsed values
			' and the selector is set to the mode.
			Dim rType As Long = 0
			Dim rD1 As New Date(0)
			Dim rD2 As New Date(0)
			ParseDate(colNde.Attributes.GetNamedItem("dte").Value, rType, rD1, rD2)

			Me.chkDate.Checked = True
			Me.fldDate1.SetDate(rD1)
			' The second date is only meaningful in mode 4, so fldDate2 keeps its previous value
			' for the other modes.
			If rType = 4 Then
				Me.fldDate2.SetDate(rD2)
			End If
			Me.btnDateSelect.SelectedKey = rType.ToString
		End If
	End Sub

	Public Shared Sub ParseDate(ByVal dteCnd As String, ByRef outType As Long, ByRef outD1 As Date, ByRef outD2 As Date)
		' dte="38993"			1: equal date
		' dte=">38993"			2: after date
		' dte="<38993"			3: before date
		' dte="38993+38997"		4: between dates

		Dim firstChr As String = dteCnd.Substring(0, 1)
		Dim dtePart1 As String = ""
		Dim dtePart2 As String = ""

		' A leading "<" or ">" selects before or after; otherwise anything longer than five
		' characters is treated as "between", e.g. "38993+38997" gives parts "38993" and "38997"
		' (the "+" at index 5 is skipped), while "38993" alone gives mode 1.
		If firstChr = ">" Then
			outType = 2
			dtePart1 = dteCnd.Substring(1)
		ElseIf firstChr = "<" Then
			outType = 3
			dtePart1 = dteCnd.Substring(1)
		ElseIf dteCnd.Length > 5 Then 'Between dates
			outType = 4
			dtePart1 = dteCnd.Substring(0, 5)		' date1+date2
			dtePart2 = dteCnd.Substring(6)
		Else
			outType = 1
			dtePart1 = dteCnd
		End If

		' Values are whole day numbers, so the dates come back with no time of day; outD2 is only
		' written for mode 4.
		outD1 = Date.FromOADate(Convert.ToInt32(dtePart1))
		If outType = 4 Then
			outD2 = Date.FromOADate(Convert.ToInt32(dtePart2))
		End If
	End Sub

	Private Sub MakeDateXML(ByVal prs As DownLoadCommon.Parse)
		' dte="38993"			1: equal date
		' dte=">38993"			2: after date
		' dte="<38993"			3: before date
		' dte="38993+38997"		4: between dates
		Dim d1, d2 As Long
		Dim dRange As String = ""

		' A date field whose date is not valid contributes 0 to the condition string.
		d1 = 0
		d2 = 0
		Dim dteCode As Integer = Convert.ToInt32(Me.btnDateSelect.SelectedKey)

		If Me.fldDate1.IsDateOk Then
			' ToOADate returns a day number with a fractional time part, and CLng rounds it to a
			' whole day.
			d1 = CLng(Me.fldDate1.GetDate.ToOADate)
		End If

		If Me.fldDate2.IsDateOk Then
			d2 = CLng(Me.fldDate2.GetDate.ToOADate)
		End If

		' Builds the same format ParseDate reads, e.g. mode 2 with day 38993 gives ">38993" and
		' mode 4 gives "38993+38997".
		If dteCode = 1 Then
			dRange = d1.ToString
		ElseIf dteCode = 2 Then
			dRange = ">" & d1.ToString
		ElseIf dteCode = 3 Then
			dRange = "<" & d1.ToString
		ElseIf dteCode = 4 Then
			dRange = d1.ToString & "+" & d2.ToString
		End If

		prs.xmlSrch.AddMoreAttribute("dte", dRange)
	End Sub

	Private Sub OpenUserFromXml(ByVal colNde As Xml.XmlNode, ByVal isSearchTest As Boolean)
		If colNde.Attributes.GetNamedItem("usr") IsNot Nothing Then
			Dim rStr As String = colNde.Attributes.GetNamedItem("usr").Value
			Dim usrStr() As String = rStr.Split(","c)
			' noListInit is raised only while the checkbox is set, so the handler shows the list
			' without rebuilding it empty; the list is then built once with the saved ids checked.
			noListInit = True
			chkUser.Checked = True
			noListInit = False
			' In a search test only the checkbox state matters, so the list is not built.
			If isSearchTest Then
				Return
			End If
			Me.InitUserList(Me.GetListFromArray(usrStr))
		End If
	End Sub

	Private Sub OpenStatFromXml(ByVal colNde As Xml.XmlNode, ByVal isSearchTest As Boolean)
		If colNde.Attributes.GetNamedItem("stat") IsNot Nothing Then
			Dim rStr As String = colNde.Attributes.GetNamedItem("stat").Value
			Dim statStr() As String = rStr.Split(","c)
			noListInit = True
			chkStat.Checked = True
			noListInit = False
			If isSearchTest Then
				Return
			End If
			Me.InitStatList(Me.GetListFromArray(statStr))
		End If
	End Sub

	Private Function OpenTextFromXml(ByVal colNde As Xml.XmlNode) As Boolean
		If colNde.Attributes.GetNamedItem("txt") IsNot Nothing Then
			Dim wrd As String = colNde.Attributes.GetNamedItem("txt").Value
			' A blank txt value leaves the checkbox and text unchanged, while a missing attribute
			' turns the comment criterion off.
			If wrd.Trim.Length > 0 Then
				Me.chkCmt.Checked = True
				Me.txtDocCmt.Text = wrd
			End If
		Else
			Me.chkCmt.Checked = False
		End If
	End Function

	''' <summary>
	''' e.g. "3,7" splits into {"3","7"} and returns [3, 7]; an empty attribute splits into one
	''' empty entry and returns an empty list.
	''' </summary>
	Private Function GetListFromArray(ByVal str() As String) As List(Of Long)
		GetListFromArray = New List(Of Long)
		' Empty entries are skipped. Every other entry must be numeric. Convert.ToInt32 throws a
		' FormatException otherwise.
		For Each s As String In str
			If s.Length > 0 Then GetListFromArray.Add(Convert.ToInt32(s))
		Next
	End Function

	Protected Overrides Sub MakeGlobXML(ByVal prs As DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
		' Opens a break and a column for the doccmt block, adds one attribute per checked
		' criterion, then closes them in reverse order.
		prs.xmlSrch.AddBrk(pos, "doccmt")
		prs.xmlSrch.AddCol("doccmt", 0, xmlSearch.compareType.xsEqual)
		prs.xmlSrch.AddMoreAttribute("wholefam", IncludeWholeFamNum.ToString)
		If Me.chkDate.Checked = True Then
			Me.MakeDateXML(prs)
		End If
		If Me.chkCmt.Checked = True Then
			Me.MakeCmtXML(prs)
		End If
		If Me.chkStat.Checked = True Then
			Me.MakeStatXML(prs)
		End If
		If Me.chkUser.Checked = True Then
			Me.MakeUserXML(prs)
		End If

		prs.xmlSrch.CloseCol()
		prs.xmlSrch.CloseBrk()
	End Sub

	Public Overrides Function GetSearch() As SearchBase
		Dim ss As New DocCommentSearch

		ss.SearchDate = Me.chkDate.Checked
		' Date1 is read only when the date filter is on, but DateSearchType is always set from the
		' selector below.
		If ss.SearchDate Then
			ss.Date1 = Me.fldDate1.GetDate
		End If

		Select Case Convert.ToInt32(Me.btnDateSelect.SelectedKey)
			Case 1 : ss.DateSearchType = DateRangeSearch.DateRangeSearchRangeType.equalDate1
			Case 2 : ss.DateSearchType = DateRangeSearch.DateRangeSearchRangeType.afterDate1
			Case 3 : ss.DateSearchType = DateRangeSearch.DateRangeSearchRangeType.beforeDate1
			Case 4
				ss.DateSearchType = DateRangeSearch.DateRangeSearchRangeType.between
				ss.Date2 = Me.fldDate2.GetDate

			' The selector only offers keys "1" to "4", so any other key throws.
			Case Else : Throw New InvalidOperationException
		End Select

		ss.SearchText = Me.chkCmt.Checked
		ss.Text = Me.txtDocCmt.Text

		ss.SearchStatus = Me.chkStat.Checked
		' The checked status and user ids are copied even when their checkbox is off; SearchStatus
		' and SearchUser say whether they apply.
		GetCheckedKeys(ss.Status, Me.lstStat)

		ss.SearchUser = Me.chkUser.Checked
		GetCheckedKeys(ss.User, Me.lstUser)

		ss.FullFamily = Me.IncludeWholeFam

		Return ss
	End Function

	Private Sub MakeUserXML(ByVal prs As DownLoadCommon.Parse)
		Dim tmpStr As String = Me.GetCheckedKeys(Me.lstUser)
		prs.xmlSrch.AddMoreAttribute("usr", tmpStr)
	End Sub

	Private Sub MakeStatXML(ByVal prs As DownLoadCommon.Parse)
		Dim tmpStr As String = Me.GetCheckedKeys(Me.lstStat)
		prs.xmlSrch.AddMoreAttribute("stat", tmpStr)
	End Sub

	Private Sub MakeCmtXML(ByVal prs As DownLoadCommon.Parse)
		Dim tmpStr As String = Me.txtDocCmt.Text.Trim
		' The ampersand is replaced first; done later, it would also turn the "&" inside "&lt;"
		' and "&gt;" into an entity.
		tmpStr = tmpStr.Replace("&", "&#38;")
		tmpStr = tmpStr.Replace("<", "&lt;")
		tmpStr = tmpStr.Replace(">", "&gt;")
		prs.xmlSrch.AddMoreAttribute("txt", tmpStr)
	End Sub

	Private Function GetCheckedKeys(ByVal lst As Common.Controls.SipExtendedView) As String
		Dim ret As String = ""

		' Builds ",3,7" and then drops the leading comma to give "3,7"; no checked rows gives an
		' empty string.
		For Each l As Long In lst.CheckedKeys(0)
			ret &= "," & l
		Next

		If ret.Length > 0 Then ret = ret.Substring(1)

		Return ret
	End Function

	Private Sub GetCheckedKeys(ByVal lst As List(Of Integer), ByVal lstControl As Common.Controls.SipExtendedView)
		lst.Clear()

		For Each l As Long In lstControl.CheckedKeys(0)
			lst.Add(CInt(l))
		Next
	End Sub
#End Region

	Protected Overrides Sub CheckIsValid()
		' With no criterion checked there is nothing to validate, so the block passes.
		If chkDate.Checked = False AndAlso chkCmt.Checked = False AndAlso chkStat.Checked = False AndAlso chkUser.Checked = False Then
			Return
		End If

		If chkDate.Checked Then
			' Mode 4 needs both dates; every other mode needs only the first.
			If btnDateSelect.SelectedKey = 4 Then
				If fldDate1.IsEmpty Or fldDate2.IsEmpty Then
					Throw New Exception("Date missing")
				End If
			Else
				If fldDate1.IsEmpty Then
					Throw New Exception("Date missing")
				End If
			End If
		End If

		' Text made only of whitespace counts as no search string.
		If chkCmt.Checked AndAlso String.IsNullOrWhiteSpace(txtDocCmt.Text) Then
			Throw New Exception("No search string")
		End If
	End Sub

	Public Overrides Function CheckIsEmpty() As Boolean
		' The block never reports itself as empty.
		Return False
	End Function

	Private Sub List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstUser.KeyDown, lstStat.KeyDown
		CheckRows(e.KeyCode, sender)
	End Sub

	Public Shared Sub CheckRows(ByVal k As Keys, ByVal lst As Common.Controls.SipExtendedView)
		' Space checks every selected row if any of them is unchecked, otherwise unchecks them
		' all; e.g. three selected rows with two checked become three checked.
		If k = Keys.Space Then
			Dim chk As Boolean = False

			For Each v As Common.Controls.SipViewRow In lst.SelectedRows
				If Not v.Cells(0).Value Then
					chk = True
					Exit For
				End If
			Next

			For Each v As Common.Controls.SipViewRow In lst.SelectedRows
				If chk Then
					v.Cells(0).Value = True
				Else
					v.Cells(0).Value = False
				End If
			Next
		End If
	End Sub

	Private Sub lstStat_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles lstStat.CellMouseClick, lstUser.CellMouseClick
		CheckRowsOnClick(sender, e.RowIndex, e.ColumnIndex)
	End Sub

	Public Shared Sub CheckRowsOnClick(ByVal lst As Common.Controls.SipExtendedView, ByVal rowIdx As Integer, ByVal colIdx As Integer)
		' A negative row index is a header click, which toggles nothing.
		If rowIdx < 0 Then
			Exit Sub
		End If
		' A click in any column of a row toggles its column-0 check, as long as column 0 is a
		' checkbox column.
		If TypeOf lst.Columns.Item(0) Is DataGridViewCheckBoxColumn Then
			Dim c As DataGridViewCell = lst.Rows.ItemByIndex(rowIdx).Cells(0)
			c.Value = Not c.Value
		End If
	End Sub

	Public Overrides Sub SetFocus()
		Me.txtDocCmt.Focus()
	End Sub

	Public Overrides Sub ClearBlock()
		Me.fldDate1.Clear()
		Me.fldDate2.Clear()
		Me.txtDocCmt.Text = ""
		' Setting these checkboxes raises their handlers, so visibility follows; the user and
		' status lists are not rebuilt because their boxes end unchecked.
		Me.chkCmt.Checked = True
		Me.chkDate.Checked = False
		Me.chkStat.Checked = False
		Me.chkUser.Checked = False
	End Sub
End Class
