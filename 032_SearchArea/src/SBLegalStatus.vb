' Provides a legal-status search block with two modes chosen by radio buttons: a simple mode with
' five status checkboxes, and a list mode with rows picked through a selection dialog plus a
' free-text box. The radio button click handlers switch which panel is visible and whether the
' select button is enabled, and each of them ends in UpdateCountLabel. The current mode decides
' what MakeGlobXML writes ("rs" with checkbox values, or "prs" with row keys and text) and what
' GetSearch returns. OpenGlobal reads the same attributes back and restores the matching mode. The
' other members use the controls that CreateControls builds without checking for Nothing, except
' OnLayoutPerformed.
Imports Common.Controls
Imports Common.Diagnostics
Imports VelneZa
Imports ApplicantClass
Imports INavOptions
Imports INavOptions.SIPConst

Public Class SBLegalStatus
  Inherits BaseSearchBlock

  Public Sub New()
    MyBase.New(False)
  End Sub

  Public Overrides Sub InitBlock()
    MyBase.InitBlock()
    ' Expanded and collapsed titles use the same localized text.
    meTitleExpand = LngSelect.LocalisationDb.GetLng(72)
    meTitleCollapsed = meTitleExpand
    MyBase.Title = meTitleExpand
    meHelpLinkKey = "G_Lnk_Help_SBLegalStatus"
  End Sub

  Protected Overrides Sub SetSize(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)
    ' The requested big height is ignored: the expression evaluates to 165, so the expanded block
    ' is always 165 high, while the small height is passed through unchanged.
    MyBase.SetSize(inSmallHeight, 96 * 165 \ 96)
  End Sub

  Protected Overrides Sub InitControls()
    MyBase.InitControls()
    ' Shortens the German word in the button caption, so "... auswählen" becomes "... ausw." to
    ' fit the 125-wide button; a caption without that word is left unchanged.
    btnSelect.Text = btnSelect.Text.Replace("auswählen", "ausw.")
  End Sub

  Protected Overrides Sub CreateControls()
    ' The radio buttons are created first because CreateNormList calls UpdateCountLabel, which
    ' reads optLsNorm.Checked.
    optLsNorm = MakeCtrl(New RadioButton, "optLsNorm", New Size(15, 15), New Point(9, 6), 0)
    optLsSimple = MakeCtrl(New RadioButton, "optLsSimple", New Size(110, 25), New Point(9, 32), 2555)
    btnSelect = MakeCtrl(New SipSimpleButton, "btnSelect", New Size(125, 20), New Point(25, 4), 47)

    CreateNormList()

    CreateSimpleLs()

    ' Setting Checked does not raise Click, so the handler is called directly to hide the list
    ' panel, show the checkbox panel and disable the select button; the block therefore starts in
    ' simple mode.
    optLsSimple.Checked = True
    optLsSimple_Click(optLsSimple, Nothing)
  End Sub

  Dim WithEvents lblSimpleTip As SipFlatTextBox
  Dim WithEvents lsSimple As Panel
  Dim chkNotSpecified, chkPublic, chkGranted, chkDead, chkUtilityModel As CheckBox


  ''' <summary>
  ''' Each checkbox is 20 high and its top is 120 minus a step, giving tops 29, 49, 69, 89 and 109
  ''' at left 13, so the five boxes stack without gaps below the tip line at top 6.
  ''' </summary>
  Private Sub CreateSimpleLs()
    lsSimple = MakeCtrl(New Panel, "lstSimple", New Size((96 * 350 \ 96), (96 * 150 \ 96) - (96 * 15 \ 96)), New Point((96 * 160 \ 96) - ((96 * 5 \ 96)), (96 * 1 \ 96)), 0)

    chkNotSpecified = MakeCtrl(New CheckBox, "ctrlNotSpecified", New Size((96 * 390 \ 96), (96 * 20 \ 96)), New Point((96 * 10 \ 96) + ((96 * 3 \ 96)), (96 * 120 \ 96) - (96 * 91 \ 96)), 204)
    chkPublic = MakeCtrl(New CheckBox, "chkPublic", New Size((96 * 390 \ 96), (96 * 20 \ 96)), New Point((96 * 10 \ 96) + ((96 * 3 \ 96)), (96 * 120 \ 96) - (96 * 71 \ 96)), 205)
    chkGranted = MakeCtrl(New CheckBox, "chkGranted", New Size((96 * 390 \ 96), (96 * 20 \ 96)), New Point((96 * 10 \ 96) + ((96 * 3 \ 96)), (96 * 120 \ 96) - (96 * 51 \ 96)), 206)
    chkDead = MakeCtrl(New CheckBox, "chkDead", New Size((96 * 390 \ 96), (96 * 20 \ 96)), New Point((96 * 10 \ 96) + ((96 * 3 \ 96)), (96 * 120 \ 96) - (96 * 31 \ 96)), 207)
    chkUtilityModel = MakeCtrl(New CheckBox, "chkUtilityModel", New Size((96 * 390 \ 96), (96 * 20 \ 96)), New Point((96 * 10 \ 96) + ((96 * 3 \ 96)), (96 * 120 \ 96) - (96 * 11 \ 96)), 208)

    lblSimpleTip = MakeCtrl(New SipFlatTextBox, "lblSimpleTip", New Size((96 * 90 \ 96), (96 * 20 \ 96)), New Point((96 * 10 \ 96) + ((96 * 3 \ 96)), (96 * 1 \ 96) + ((96 * 5 \ 96))), "")
    lblSimpleTip.BackColor = Me.BackColor
    lblSimpleTip.BorderColor = Me.BackColor
    lblSimpleTip.Visible = True
    lblSimpleTip.Multiline = False
    lblSimpleTip.ReadOnly = True
    lblSimpleTip.TextBoxWhiteBorder = False
    lblSimpleTip.Font = New Font(lblSimpleTip.Font.FontFamily, 9.0)
    ' The tip text is parsed for links; clicks on them go to lblSimpleTip_SipLinkClicked.
    lblSimpleTip.ParseTextWithLinks(LngSelect.LocalisationDb.GetLng(2540))
    lblSimpleTip.Cursor = Cursors.Arrow
    lblSimpleTip.ContextMenuStrip = Nothing

    chkNotSpecified.AutoSize = True
    chkPublic.AutoSize = True
    chkGranted.AutoSize = True
    chkDead.AutoSize = True
    chkUtilityModel.AutoSize = True

    lsSimple.Controls.Add(lblSimpleTip)
    lsSimple.Controls.Add(chkNotSpecified)
    lsSimple.Controls.Add(chkPublic)
    lsSimple.Controls.Add(chkGranted)
    lsSimple.Controls.Add(chkDead)
    lsSimple.Controls.Add(chkUtilityModel)

  End Sub

  Dim lsList As SipExtendedView
  Dim pnlLsContent As Panel
  Dim txtLsText As SipFlatTextBox
  Dim lblCount As Label
  Private Sub CreateNormList()
    ' The content panel uses the same left (155) as the simple panel, so the mode handlers show
    ' only one of them at a time in the same place.
    pnlLsContent = MakeCtrl(New Panel, "pnlContent", New Size((96 * 350 \ 96), (96 * 136 \ 96) - (96 * 5 \ 96)), New Point((96 * 160 \ 96) - ((96 * 5 \ 96)), (96 * 4 \ 96)), 0)

    lblCount = MakeCtrl(New Label, "lstCount", New Size((96 * 50 \ 96), (96 * 12 \ 96)), New Point((96 * 89 \ 96) - ((96 * 4 \ 96)), (96 * 105 \ 96) - (96 * 5 \ 96)), 0)
    lblCount.Text = "0"
    lblCount.TextAlign = ContentAlignment.BottomRight
    lblCount.AutoSize = True
    lblCount.Visible = False

    lsList = MakeCtrl(New SipExtendedView, "lstRes", New Size((96 * 350 \ 96), (96 * 140 \ 96) - (96 * 5 \ 96)), New Point((96 * 160 \ 96) - ((96 * 5 \ 96)), (96 * 4 \ 96)), 0)
    lsList.Columns(lsList.Columns.Add("cc", "CC")).Width = 96 * 30 \ 96
    lsList.Columns(lsList.Columns.Add("code", "Code")).Width = 96 * 48 \ 96
    lsList.Columns(lsList.Columns.Add("txt", "Text")).Width = lsList.Width
    lsList.ScrollBars = ScrollBars.Vertical
    lsList.ColumnHeadersVisible = True
    lsList.AllowUserToDeleteRows = True
    lsList.ResizeColumn = 2
    lsList.RowHeight = 96 * 15 \ 96

    lsList.Dock = DockStyle.Fill

    txtLsText = MakeCtrl(New SipFlatTextBox, "txtLsText", New Size((96 * 25 \ 96) - ((96 * 5 \ 96)), (96 * 25 \ 96) - ((96 * 5 \ 96))), New Point(0, 0), 0)
    txtLsText.Dock = DockStyle.Bottom
    txtLsText.BorderColor = Color.White
    txtLsText.Multiline = False

    Dim pnlSep As Panel
    pnlSep = MakeCtrl(New Panel, "pnlSep", New Size(96 * 20 \ 96, 96 * 4 \ 96), New Point(0, 0), 0)
    pnlSep.Dock = DockStyle.Bottom


    ' Controls added later are docked first, so txtLsText takes the very bottom, pnlSep the 4-high
    ' strip above it, and the list fills the remaining space.
    pnlLsContent.Controls.Add(lsList)
    pnlLsContent.Controls.Add(pnlSep)
    pnlLsContent.Controls.Add(txtLsText)


    ' The prefix must be set before the first UpdateCountLabel, which puts it in front of the row
    ' count; with three rows the label reads the localized word followed by ": 3".
    countTextDeEn = LngSelect.LocalisationDb.GetLng(1050) + ": "
    UpdateCountLabel()
    ' Adding or clearing rows refreshes the count label.
    AddHandler lsList.RowsOrg.CollectionChanged, AddressOf List_Changed

  End Sub

  Protected Overrides Sub AddControls()
    AddControl(optLsNorm)
    AddControl(optLsSimple)
    AddControl(btnSelect)
    AddControl(pnlLsContent)
    AddControl(lsSimple)
    AddControl(lblCount)
  End Sub

  Dim meFormLs As FormAssInvX = Nothing
  Dim countTextDeEn As String = ""

  Private Sub List_Changed(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
    UpdateCountLabel()
  End Sub

  ''' <summary>
  ''' The count appears only in list mode, to the left of the content panel with a 3-pixel gap and
  ''' its bottom aligned with the panel's bottom; Width is read after Text is set, so the auto-sized
  ''' label already has its new width.
  ''' </summary>
  Private Sub UpdateCountLabel()
    lblCount.Visible = optLsNorm.Checked

    lblCount.Text = countTextDeEn + lsList.Rows.Count.ToString

    lblCount.Left = pnlLsContent.Left - lblCount.Width - 3
    lblCount.Top = pnlLsContent.Bottom - lblCount.Height
  End Sub

  Private Sub optLsNorm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optLsNorm.Click
    btnSelect.Enabled = True
    pnlLsContent.Visible = True
    lsSimple.Visible = False
    UpdateCountLabel()
  End Sub

  Private Sub optLsSimple_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optLsSimple.Click
    btnSelect.Enabled = False
    pnlLsContent.Visible = False
    lsSimple.Visible = True
    UpdateCountLabel()
  End Sub

  Dim WithEvents optLsNorm, optLsSimple As RadioButton
  Dim WithEvents btnSelect As SipSimpleButton
  ''' <summary>
  ''' Copies the rows into TypeKD items (cells 0 to 2 as CC, Code and Text, the row key as Id) and
  ''' lets the dialog edit them. Only on OK are all rows replaced with the dialog's list; Cancel
  ''' leaves the rows as they were. Using disposes the dialog in both cases.
  ''' </summary>
  Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click
    Dim inLsList As New List(Of TypeKD)

    Dim ls As TypeKD
    Dim lst(2) As Object
    For Each row In lsList.Rows
      ls = New TypeKD()
      ls.CC = row.cells(0).value.ToString()
      ls.Code = row.cells(1).value.ToString()
      ls.Text = row.cells(2).value.ToString()
      ls.Id = row.key
      inLsList.Add(ls)
    Next


    Using meFormLsX As New FormKdLsX(FormKdLsX.WindowType.ls)

    meFormLsX.SetList(inLsList)
    If meFormLsX.ShowDialog() = Windows.Forms.DialogResult.OK Then
      Dim resLsList As List(Of TypeKD) = meFormLsX.GetList

      lsList.Rows.Clear()
      For Each ls In resLsList
        lst(0) = ls.CC
        lst(1) = ls.Code
        lst(2) = ls.Text
        lsList.Rows.Add(ls.Id, lst)
      Next
    End If
    End Using
  End Sub

  ''' <summary>
  ''' Joins the LSType numbers of the checked boxes. AddLs always puts a comma in front, so two
  ''' checked boxes give ",a,b", and Trim removes the leading comma. With nothing checked the result
  ''' is empty, which CheckIsValid rejects.
  ''' </summary>
  Private Function GetSimpleIdList() As String
    Dim ls As String = ""
    If chkNotSpecified.Checked = True Then AddLs(LSType.NotSpecified, ls)
    If chkPublic.Checked = True Then AddLs(LSType.Published, ls)
    If chkGranted.Checked = True Then AddLs(LSType.Granted, ls)
    If chkDead.Checked = True Then AddLs(LSType.Dead, ls)
    If chkUtilityModel.Checked = True Then AddLs(LSType.Utility, ls)

    Return ls.Trim(","c)
  End Function

  Private Sub AddLs(ByVal ls As LSType, ByRef str As String)
    str = str & "," + Convert.ToInt32(ls).ToString
  End Sub

  ''' <summary>
  ''' Joins the row keys with commas and drops the leading comma; with makeShort only the first key
  ''' is kept, and an empty list gives "".
  ''' </summary>
  Private Function GetIdListFromList(ByVal makeShort As Boolean) As String
    Dim str As String = ""
    Dim row As SipViewRow
    For Each row In lsList.Rows
      str = str & "," & row.Key.ToString
      If makeShort Then Exit For
    Next
    If str.Length > 0 Then str = str.Substring(1)
    Return str
  End Function

  Private Sub GetList(ByVal lst As List(Of Integer))
    lst.Clear()
    Dim row As SipViewRow
    For Each row In lsList.Rows
      lst.Add(row.Key)
    Next
  End Sub


  ''' <summary>
  ''' Writes one "ls" bracket holding one "in" column: "rs" with the checkbox values in simple mode,
  ''' or "prs" with the row keys and the free text in list mode. The whole-family flag is written in
  ''' both modes. The column and the bracket are closed in reverse order of opening.
  ''' </summary>
  Protected Overrides Sub MakeGlobXML(ByVal prs As DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
    prs.xmlSrch.AddBrk(pos, "ls")

    prs.xmlSrch.AddCol(IIf(optLsSimple.Checked, "rs", "prs"), 0, xmlSearch.compareType.xsIn)

    If optLsSimple.Checked Then
      prs.xmlSrch.AddMoreAttribute("rslst", GetSimpleIdList)
    Else
      prs.xmlSrch.AddMoreAttribute("rslst", GetIdListFromList(makeShort))
      prs.xmlSrch.AddMoreAttribute("rstxt", txtLsText.Text)
    End If

    prs.xmlSrch.AddMoreAttribute("wholefam", IncludeWholeFamNum.ToString)
    prs.xmlSrch.CloseCol()
    prs.xmlSrch.CloseBrk()
  End Sub


  ''' <summary>
  ''' Simple mode adds the fixed values 1, 2, 4, 8 and 16, one per checked box, so chkPublic and
  ''' chkDead give [2, 8]. List mode passes the row keys and the free text.
  ''' </summary>
  Public Overrides Function GetSearch() As SearchBase
    If optLsSimple.Checked Then
      Dim search As New LegalStatusSimpleSearch
      If chkNotSpecified.Checked = True Then search.List.Add(1)
      If chkPublic.Checked = True Then search.List.Add(2)
      If chkGranted.Checked = True Then search.List.Add(4)
      If chkDead.Checked = True Then search.List.Add(8)
      If chkUtilityModel.Checked = True Then search.List.Add(16)
      search.FullFamily = IncludeWholeFam
      Return (search)
    Else
      Dim search As New LegalStatusSearch()

      GetList(search.List)
      search.Text = txtLsText.Text
      search.FullFamily = IncludeWholeFam
      Return search
    End If
  End Function

  ''' <summary>
  ''' Reads the first child of the root element. The wholefam attribute changes the flag only when
  ''' it is present, and sets it true only for exactly "1". The "val" attribute picks the mode: "rs"
  ''' restores checkboxes and "prs" restores rows and text.
  ''' </summary>
  Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)
    Dim ls As Xml.XmlNode = CType(xDoc.FirstChild.FirstChild, System.Xml.XmlNode)

    If (Not ls.Attributes.GetNamedItem("wholefam") Is Nothing) Then
      If ls.Attributes.GetNamedItem("wholefam").Value.ToString().Equals("1") Then
        IncludeWholeFam = True
      Else
        IncludeWholeFam = False
      End If
    End If
    If ls.Attributes("val").Value = "rs" Then
      If ls.Attributes("rslst") IsNot Nothing Then OpenSimpleSearch(ls.Attributes("rslst").Value)
    ElseIf ls.Attributes("val").Value = "prs" Then
      If ls.Attributes("rslst") IsNot Nothing Then OpenSearch(ls.Attributes("rslst").Value, isSearchTest)
      If ls.Attributes("rstxt") IsNot Nothing Then txtLsText.Text = ls.Attributes("rstxt").Value
    End If

  End Sub

  ''' <summary>
  ''' A numeric entry checks the box whose LSType value it equals; non-numeric or unmatched entries
  ''' are skipped, and boxes that are already checked stay checked. The block then switches to
  ''' simple mode.
  ''' </summary>
  Private Sub OpenSimpleSearch(ByVal inLsListStr As String)
    Dim lsListStr As String() = inLsListStr.Split(","c)
    For Each lst As String In lsListStr
      If IsNumeric(lst) Then
        Select Case Convert.ToInt32(lst)
          Case LSType.NotSpecified
            chkNotSpecified.Checked = True
          Case LSType.Published
            chkPublic.Checked = True
          Case LSType.Granted
            chkGranted.Checked = True
          Case LSType.Dead
            chkDead.Checked = True
          Case LSType.Utility
            chkUtilityModel.Checked = True
        End Select
      End If
    Next
    optLsSimple.Checked = True
    optLsSimple_Click(optLsSimple, Nothing)
  End Sub


  ''' <summary>
  ''' Adds a row for each FprsMatList entry whose PrsId equals a lower-cased id from the string.
  ''' Rows therefore follow the order of that list rather than the saved order, and unknown ids are
  ''' dropped. The code cell joins Prs and Kd with "/". With isSearchTest each entry yields at most
  ''' one row; otherwise a repeated id adds the row again. If an exception occurs it is reported,
  ''' and the switch to list mode is skipped.
  ''' </summary>
  Private Sub OpenSearch(ByVal inLsListStr As String, ByVal isSearchTest As Boolean)
    Dim lst(2) As Object
    Dim lsListStr As String() = inLsListStr.Split(","c)
    Try
      If (Not inLsListStr Is Nothing) AndAlso (inLsListStr.Trim.Length > 0) Then

        For Each prsMat As FprsMat In INavOptions.ExtendedInterface.Default.ConstXml.FprsMatList
          For Each str As String In lsListStr
            If str.ToLower = prsMat.PrsId Then
              lst(0) = prsMat.Cc
              lst(1) = prsMat.Prs & "/" & prsMat.Kd
              lst(2) = prsMat.Txt
              lsList.Rows.Add(prsMat.PrsId, lst)
              If isSearchTest Then Exit For
            End If
          Next
        Next
      End If
      optLsNorm.Checked = True
      optLsNorm_Click(optLsNorm, Nothing)
    Catch ex As Exception
      ErrorReporting.ReportError(ex)
    End Try
  End Sub


  ''' <summary>
  ''' Both panels keep a 163-pixel left margin: a block 600 wide gives 437-wide panels and a
  ''' 421-wide tip. The Nothing checks skip resizing while the panels do not exist yet.
  ''' </summary>
  Protected Overrides Sub OnLayoutPerformed()
    MyBase.OnLayoutPerformed()

    If Not pnlLsContent Is Nothing Then
      pnlLsContent.Width = Me.Width - 163 * 96 \ 96
    End If
    If Not lsSimple Is Nothing Then
      lsSimple.Width = Me.Width - 163 * 96 \ 96
      lblSimpleTip.Width = lsSimple.Width - 16 * 96 \ 96
    End If
  End Sub

  ''' <summary>
  ''' Signals an invalid block by throwing with a localized message instead of returning a result:
  ''' simple mode needs at least one checked box, and list mode needs a row or non-blank text.
  ''' </summary>
  Protected Overrides Sub CheckIsValid()
    Dim valid As Boolean = False
    If optLsSimple.Checked Then
      valid = (GetSimpleIdList.Length > 0)
    Else
      valid = (lsList.Rows.Count > 0) Or (txtLsText.Text.Trim.Length > 0)
    End If

    If Not valid Then Throw New Exception(LngSelect.LocalisationDb.GetLng(2346))
  End Sub

  Public Overrides Function CheckIsEmpty() As Boolean
    Return False
  End Function

  ''' <summary>
  ''' Draws a one-pixel gray frame; width and height minus one keep the right and bottom edges
  ''' inside the panel.
  ''' </summary>
  Private Sub lsSimple_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lsSimple.Paint
    e.Graphics.DrawRectangle(Pens.Gray, New Rectangle(0, 0, lsSimple.Width - 1, lsSimple.Height - 1))
  End Sub

  ''' <summary>
  ''' Opens the same help key whichever link in the tip was clicked; errors are reported rather than
  ''' passed on.
  ''' </summary>
  Private Sub lblSimpleTip_SipLinkClicked(ByVal l As SipFlatTextBox.Link) Handles lblSimpleTip.SipLinkClicked
    Try
      VelneZa.HelpLink.OpenHelp("G_Lnk_Help_SimpleLegStat_")
    Catch ex As Exception
      ErrorReporting.ReportError(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Resets checkboxes, rows and text only; the selected mode and the whole-family flag stay as
  ''' they were.
  ''' </summary>
  Public Overrides Sub ClearBlock()
    chkDead.Checked = False
    chkGranted.Checked = False
    chkNotSpecified.Checked = False
    chkPublic.Checked = False
    chkUtilityModel.Checked = False
    lsList.Rows.Clear()
    txtLsText.Text = ""
  End Sub
End Class
