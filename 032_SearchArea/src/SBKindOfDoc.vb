' Provides a search block that selects document kinds in one of two modes. In list mode (optNorm),
' rows are picked through a dialog; in text mode (optOrg), semicolon-separated names are typed and
' resolved to ids through MeGlob.Glob.KindOfDoc.GetKdIds. The checked radio button decides what
' GetSearch, MakeGlobXML and CheckIsValid read, and the click handlers switch which editor is
' visible. OpenGlobal reverses MakeGlobXML: the type attribute picks the mode, then either refills
' rows through OpenSearch or restores the typed text.
Imports INavOptions

Public Class SBKindOfDoc
	Inherits BaseSearchBlock

	Dim WithEvents btnSelect As Common.Controls.SipSimpleButton
	Dim txtOrg As Common.Controls.SipFlatTextBox
	Dim kdList As Common.Controls.SipExtendedView
	Dim lblTip As System.Windows.Forms.Label
	Dim lblCount As System.Windows.Forms.Label
	Dim WithEvents optNorm As System.Windows.Forms.RadioButton
	Dim WithEvents optOrg As System.Windows.Forms.RadioButton
	Dim meFormKd As FormAssInvX = Nothing
	''' <summary>
	''' Prefix for the count label, built once in CreateControls before the first UpdateCountLabel
	''' call.
	''' </summary>
	Dim countTextDeEn As String = ""

	Sub New()
		MyBase.New(False)
	End Sub

	Public Overrides Sub InitBlock()
		MyBase.InitBlock()
		meTitleExpand = LngSelect.LocalisationDb.GetLng(1770)
		meTitleCollapsed = meTitleExpand
		Me.Title = meTitleExpand
		meHelpLinkKey = "G_Lnk_Help_SBKindOfDoc"
	End Sub

	Protected Overrides Sub SetSize(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)
		' The requested big height is ignored, so the expanded block is always 160 high.
		MyBase.SetSize(inSmallHeight, 160)
	End Sub

	Protected Overrides Sub CreateControls()
		optNorm = CType(MakeCtrl(New System.Windows.Forms.RadioButton, "optNorm", New Size(15, 20), New Point(9, 6), 0), System.Windows.Forms.RadioButton)
		optOrg = CType(MakeCtrl(New System.Windows.Forms.RadioButton, "optOrg", New Size(95, 22), New Point(9, 32), 1479), System.Windows.Forms.RadioButton)
		lblTip = CType(MakeCtrl(New Label, "lblTib", New Size(130, 75), New Point(7, 55), 1860), System.Windows.Forms.Label)
		btnSelect = CType(MakeCtrl(New Common.Controls.SipSimpleButton, "btnSelect", New Size(125, 20), New Point(25, 4), 47), Common.Controls.SipSimpleButton)
		kdList = CType(MakeCtrl(New Common.Controls.SipExtendedView, "lstRes", New Size(350, 130), New Point(155, 4), 0), Common.Controls.SipExtendedView)
		lblCount = CType(MakeCtrl(New Label, "lstCount", New Size(50, 12), New Point(75, 100), 0), System.Windows.Forms.Label)

		lblCount.Text = "0"
		lblCount.TextAlign = System.Drawing.ContentAlignment.BottomRight
		lblCount.AutoSize = True
		lblCount.Visible = False

		btnSelect.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
		' Columns.Add returns the new index, so each width is set on the column just added;
		' ResizeColumn 2 refers to the text column.
		kdList.Columns(kdList.Columns.Add("cc", "CC")).Width = 30
		kdList.Columns(kdList.Columns.Add("code", "Code")).Width = 50
		kdList.Columns(kdList.Columns.Add("txt", "Text")).Width = kdList.Width
		kdList.AllowUserToDeleteRows = True
		kdList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		kdList.ResizeColumn = 2
		kdList.RowHeight = 15

		' txtOrg sits at the same spot as kdList, and only one of the two is visible at a time.
		txtOrg = CType(MakeCtrl(New Common.Controls.SipFlatTextBox, "txtOrg", New Size(450, 130), New Point(155, 4), 0), Common.Controls.SipFlatTextBox)
		kdList.Visible = False
		txtOrg.Visible = True

		optOrg.Checked = True

		countTextDeEn = LngSelect.LocalisationDb.GetLng(1050) & ": "
		' Setting Checked in code does not raise Click, so the handler is called directly to apply
		' text-mode visibility and tip.
		optOrg_Click(Nothing, Nothing)
		UpdateCountLabel()
		' Row additions and removals from the dialog, OpenSearch or user deletion all refresh the
		' count through this handler.
		AddHandler kdList.RowsOrg.CollectionChanged, AddressOf List_Changed

	End Sub

	Private Sub List_Changed(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
		UpdateCountLabel()
	End Sub

	Private Sub UpdateCountLabel()
		' The count shows only in list mode and is placed just left of the list, with its bottom
		' aligned to the list's bottom.
		lblCount.Visible = optNorm.Checked
		lblCount.Text = countTextDeEn & kdList.Rows.Count.ToString
		lblCount.Left = kdList.Left - lblCount.Width - lblCountSpace
		lblCount.Top = kdList.Bottom - lblCount.Height

	End Sub

	Protected Overrides Sub AddControls()
		AddControl(optNorm)
		AddControl(optOrg)
		AddControl(btnSelect)
		AddControl(kdList)
		AddControl(txtOrg)
		AddControl(lblCount)
		AddControl(lblTip)
	End Sub


	''' <summary>
	''' Passes the current rows to the dialog as TypeKD items, with Id from the row key and CC, Code
	''' and Text from cells 0 to 2. On OK all rows are replaced by the dialog's list; otherwise the
	''' rows stay untouched. The form is disposed either way.
	''' </summary>
	Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click

		Dim arr(2) As Object
		Dim frm As FormKdLsX
		Dim lst As New List(Of TypeKD)

		For Each av As Object In kdList.Rows
			Dim kd As New TypeKD
			kd.Id = av.key
			kd.CC = av.cells(0).value.ToString
			kd.Code = av.cells(1).value.ToString
			kd.Text = av.cells(2).value.ToString
			lst.Add(kd)
		Next
		frm = New FormKdLsX(FormKdLsX.WindowType.kd)
		frm.SetList(lst)

		If frm.ShowDialog = DialogResult.OK Then
			Dim lst2 As List(Of TypeKD)
			lst2 = frm.GetList

			kdList.Rows.Clear()

			For Each kd As TypeKD In lst2
				arr(0) = kd.CC
				arr(1) = kd.Code
				arr(2) = kd.Text

				kdList.Rows.Add(kd.Id, arr)
			Next

		End If
		frm.Dispose()
	End Sub

	''' <summary>
	''' Joins row keys with commas and strips the leading comma; keys 5 and 9 give "5,9", or "5"
	''' when makeShort is set. No rows give "".
	''' </summary>
	Private Function GetIdListFromList(ByVal makeShort As Boolean) As String
		Dim s As String = ""
		For Each srow As Common.Controls.SipViewRow In Me.kdList.Rows
			s &= "," & srow.Key.ToString
			If makeShort Then
				Exit For
			End If
		Next
		If s.Length > 0 Then s = s.Substring(1)
		Return s
	End Function

	Private Function GetIdListFromText(ByVal makeShort As Boolean) As String
		Dim kdNames() As String
		Dim ss As String

		kdNames = txtOrg.Text.Split(";")

		Dim sret As String = ""

		For Each ss In kdNames
			If ss.Trim.Length > 0 Then
				' Collapses runs of spaces; six spaces become two after the 5-space replace, then
				' one after the 2-space replace, before lowercasing and trimming.
				ss = ss.Replace(StrDup(5, " "), " ").Replace(StrDup(4, " "), " ").Replace(StrDup(3, " "), " ").Replace(StrDup(2, " "), " ").ToLower.Trim()
				Dim Id As Long()
				Id = MeGlob.Glob.KindOfDoc.GetKdIds(ss)
				Dim id2 As Long
				For Each id2 In Id
					sret = sret & "," & id2.ToString
				Next
			End If
		Next
		' Each id is prefixed with a comma, so the outer commas are trimmed; for ids 3 and 7 the
		' result is "3,7", and no matches give "".
		Return sret.Trim.Trim(",")
	End Function


#Region "CreateSearch"


	''' <summary>
	''' Clears the list, then fills it with each row key converted to Integer.
	''' </summary>
	Private Sub GetList(ByVal lst As List(Of Integer))
		lst.Clear()
		Dim srow As Common.Controls.SipViewRow
		For Each srow In Me.kdList.Rows
			lst.Add(CInt(srow.Key))
		Next
	End Sub

	Private Sub GetIdListFromText(ByVal lst As List(Of Integer))
		lst.Clear()
		Dim kdNames() As String = txtOrg.Text.Split(";")
		For Each ss As String In kdNames
			If ss.Trim.Length > 0 Then
				ss = ss.Replace(StrDup(5, " "), " ").Replace(StrDup(4, " "), " ").Replace(StrDup(3, " "), " ").Replace(StrDup(2, " "), " ").ToLower.Trim()
				Dim Id As Long() = MeGlob.Glob.KindOfDoc.GetKdIds(ss)
				' The Integer loop variable converts each Long id returned by GetKdIds.
				For Each KdId As Integer In Id
					lst.Add(KdId)
				Next
			End If
		Next
	End Sub

#End Region

#Region "GlobXml"

	''' <summary>
	''' Writes a "kd" bracket whose type attribute is 1 for list mode or 2 for text mode, plus one
	''' "in" column. Text mode also stores the trimmed raw text as srchexp so OpenGlobal can restore
	''' it. The column is closed before the bracket, the reverse of the opening order.
	''' </summary>
	Protected Overrides Sub MakeGlobXML(ByVal prs As DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
		prs.xmlSrch.AddBrk(pos, "kd")
		Dim att As Xml.XmlAttribute
		Dim node As Xml.XmlNode

		node = prs.xmlSrch.actNde
		att = node.OwnerDocument.CreateAttribute("type")
		node.Attributes.Append(att)
		If optNorm.Checked Then
			att.Value = "1"
		Else
			att.Value = "2"
		End If

		prs.xmlSrch.AddCol("kd", 0L, xmlSearch.compareType.xsIn)
		If optNorm.Checked Then
			prs.xmlSrch.AddMoreAttribute("kdlst", GetIdListFromList(makeShort))
		Else
			prs.xmlSrch.AddMoreAttribute("kdlst", GetIdListFromText(makeShort))
			prs.xmlSrch.AddMoreAttribute("srchexp", txtOrg.Text.Trim)
		End If
		prs.xmlSrch.AddMoreAttribute("wholefam", IncludeWholeFamNum.ToString)
		prs.xmlSrch.CloseCol()
		prs.xmlSrch.CloseBrk()

	End Sub

#End Region


	''' <summary>
	''' Fills search.List according to the active mode and copies the whole-family flag.
	''' </summary>
	Public Overrides Function GetSearch() As SearchBase
		Dim search As KindOfDocumentSearch
		search = New KindOfDocumentSearch

		If optNorm.Checked Then
			GetList(search.List)
		Else
			GetIdListFromText(search.List)
		End If
		search.FullFamily = IncludeWholeFam
		Return search
	End Function

	Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)
		' The type is read from the root element, and the other attributes from its first child,
		' the column node.
		Dim node As Xml.XmlNode = xDoc.FirstChild.FirstChild
		Dim type As Integer = 1

		If xDoc.FirstChild.Attributes.GetNamedItem("type") IsNot Nothing Then
			type = CLng(xDoc.FirstChild.Attributes.GetNamedItem("type").Value)
		End If

		Dim attrib As Xml.XmlAttribute

		attrib = node.Attributes.GetNamedItem("wholefam")

		' wholefam is applied only when present; "1" means true and any other value false.
		If attrib Is Nothing = False Then
			If attrib.Value.Equals("1") Then
				IncludeWholeFam = True

			Else
				IncludeWholeFam = False
			End If
		End If


		If type = 1 Then
			optNorm.Checked = True
			' Runs the handler directly so visibility, tip and count follow the restored mode.
			optNorm_Click(optNorm, Nothing)
		Else
			optOrg.Checked = True
			optOrg_Click(optOrg, Nothing)
		End If

		attrib = node.Attributes.GetNamedItem("kdlst")

		' Both branches require kdlst to be present, including the restore of srchexp text.
		If attrib Is Nothing = False Then
			If type = 1 Then
				'kdlist from kdlist
				OpenSearch(attrib.Value, isSearchTest)
			Else
				'kdlist from kdstr
				attrib = node.Attributes.GetNamedItem("srchexp")
				If attrib Is Nothing = False Then
					Me.txtOrg.Text = attrib.Value
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' For each entry of FkdMatList, compares every comma-split id numerically with its KdId and
	''' appends a row on a match, without clearing existing rows. Rows follow FkdMatList order, not
	''' input order. With isSearchTest, the scan for an entry stops at its first match. A
	''' non-numeric id throws, the error is reported, and rows added before it stay.
	''' </summary>
	Private Sub OpenSearch(ByVal inKdListStr As String, ByVal isSearchTest As Boolean)

		Dim arr(2) As Object
		Dim sar() As String = inKdListStr.Split(CChar(","))
		Dim sl As List(Of INavOptions.SIPConst.FkdMat) = INavOptions.ExtendedInterface.Default.ConstXml.FkdMatList
		Try
			For Each li As INavOptions.SIPConst.FkdMat In sl
				If sar IsNot Nothing Then
					For Each id As String In sar
						If CDbl(id.ToLower) = li.KdId Then
							arr(0) = li.Cc
							arr(1) = li.Kd
							arr(2) = li.Txt
							kdList.Rows.Add(li.KdId, arr)
							If isSearchTest Then
								Exit For
							End If
						End If
					Next
				End If
			Next
		Catch ex As Exception
			Common.Diagnostics.ErrorReporting.ReportError(ex)
		End Try
	End Sub

	Protected Overrides Sub OnLayoutPerformed()
		MyBase.OnLayoutPerformed()
		If Not Me.kdList Is Nothing Then
			' 162 leaves room for the left-hand controls, which end before x = 155.
			kdList.Width = Me.Width - 162
		End If
		If Not Me.txtOrg Is Nothing Then
			txtOrg.Width = Me.Width - 162
		End If
	End Sub

	''' <summary>
	''' Throws the localized message when list mode has no rows, or when text mode resolves no id.
	''' </summary>
	Protected Overrides Sub CheckIsValid()
		Dim hasKD As Boolean = False
		If optNorm.Checked Then
			If kdList.Rows.Count = 0 Then
				Throw New System.Exception(LngSelect.LocalisationDb.GetLng(2345))
			End If

		ElseIf GetIdListFromText(True).Length = 0 Then
			Throw New System.Exception(LngSelect.LocalisationDb.GetLng(2345))

		End If

	End Sub

	Public Overrides Function CheckIsEmpty() As Boolean
		' The block never reports itself as empty.
		Return False
	End Function

	Private Sub optOrg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optOrg.Click
		btnSelect.Enabled = False

		txtOrg.Visible = True
		kdList.Visible = False
		' Inserts a line break before the "e.g" or "z.B" marker in the tip text.
		lblTip.Text = LngSelect.LocalisationDb.GetLng(2592).Replace("e.g", System.Environment.NewLine & "e.g").Replace("z.B", System.Environment.NewLine & "z.B")
		UpdateCountLabel()
	End Sub

	Private Sub optNorm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optNorm.Click
		btnSelect.Enabled = True

		txtOrg.Visible = False
		kdList.Visible = True
		lblTip.Text = LngSelect.LocalisationDb.GetLng(1860)
		UpdateCountLabel()
	End Sub

	Public Overrides Sub SetFocus()
		' Focus goes to the text box regardless of the mode.
		txtOrg.Focus()

	End Sub

	Public Overrides Sub ClearBlock()
		' Clears both editors but keeps the mode and the whole-family flag.
		txtOrg.Text = ""
		kdList.Rows.Clear()
	End Sub
End Class
