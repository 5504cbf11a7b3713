Partial Public Class SSBApplicant
    Inherits BaseSimpleSearchBlock

    Private meFormApp As FormAssInvX = Nothing
    Private advanced As Boolean

    ''' <summary>
    ''' Prefix for the count label: localised text plus ": ", set once in CreateControls and joined
    ''' with the row count in List_Changed.
    ''' </summary>
    Private countTextDeEn As String = ""

    'type definition
    Public Enum AppSearchType
        ''' <summary>
        ''' These numbers are written as the "type" attribute of the "ass" break in CreateXml and
        ''' read back with CLng in OpenSearch. This block builds and opens only norm (list mode) and
        ''' text (text mode); CreateXml also maps nonstd and sipcls to the "asslstorg" column key.
        ''' </summary>
        norm = 1
        term = 2
        text = 3
        nonstd = 4
        sipcls = 5
    End Enum

#Region "Initialisation"

    ''' <summary>
    ''' Initialise Search block titel , images and controls specific to this search block
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub InitBlock()
        ' The base initialisation runs first, and the block-specific title, icon, help key and
        ' control states are applied on top of it.
        MyBase.InitBlock()

        ' The expanded and collapsed titles are the same localised text; only the Title property
        ' gets the "Simple" prefix.
        meTitleExpand = LngSelect.LocalisationDb.GetLng(120%)
        meTitleCollapsed = meTitleExpand
        Title = "Simple" & meTitleExpand

        lblTitle.Text = meTitleExpand

        'add icons that represent the searchblock
        lblImg.Image = My.Resources.factory

        'initialise help link
        Me.meHelpLinkKey = "G_Lnk_Help_SBApplicant"

        Me.btnAssStd.Visible = True
        Me.optAssStd.Visible = True
        Me.optAssOrg.Visible = True
        ' Leaves the block in text-search mode, with the applicant list hidden and the text box
        ' shown. The button's enabled state is set separately by HandleOptClick.
        Me.optAssOrg.Checked = True

        Me.appList.Visible = False
        Me.txtAssOrg.Visible = True

    End Sub

    Protected Overrides Sub CreateControls()
        ' Each control is built by the base's MakeCtrl from a name, size, location and a number,
        ' then cast back to its concrete type.
        Me.btnAssStd = CType(Me.MakeCtrl(New Common.Controls.SipSimpleButton, "btnAssStd", _
            New Size(125, 20), New Point(25, 28), LngSelect.LocalisationDb.GetLng(47%)), Common.Controls.SipSimpleButton)
        Me.optAssStd = CType(Me.MakeCtrl(New System.Windows.Forms.RadioButton, "optAssStd", _
            New Size(25, 15), New Point(9, 30), 0), System.Windows.Forms.RadioButton)

        Me.optAssOrg = CType(Me.MakeCtrl(New System.Windows.Forms.RadioButton, "optAssOrg", _
            New Size(105, 22), New Point(9, 53), 1823), System.Windows.Forms.RadioButton)

        Me.lblCount = CType(Me.MakeCtrl(New System.Windows.Forms.Label, "lblCount", _
            New Size(50, 12), New Point(75, 100), 0), System.Windows.Forms.Label)
        Me.lblCount.Text = "0"
        Me.lblCount.TextAlign = ContentAlignment.TopRight
        Me.lblCount.AutoSize = True
        Me.lblCount.Visible = False

        ' The text box and the applicant list share one location and size. HandleOptClick shows
        ' only one of them at a time.
        Me.txtAssOrg = CType(Me.MakeCtrl(New Common.Controls.SipFlatTextBox, "txtAssOrg", New Size(450, 50), New Point(155, 28), 0), Common.Controls.SipFlatTextBox)
        Me.appList = CType(Me.MakeCtrl(New Common.Controls.SipExtendedView, "lstRes", New Size(450, 50), New Point(155, 28), 0), Common.Controls.SipExtendedView)

        ' Columns.Add returns the new column's index, so this sizes the single "appCol" column to
        ' the full list width. GetIdListFromList reads cells by that column name.
        Me.appList.Columns(Me.appList.Columns.Add("appCol", "Applicant")).Width = Me.appList.Width

        'this property is important, too remove the line at the end of the last item
        Me.appList.ColumnHeadersVisible = False

        Me.appList.ScrollBars = ScrollBars.Vertical

        'change the height of the rows
        Me.appList.AllowUserToDeleteRows = True
        Me.appList.RowHeight = 15
        Me.appList.ResizeColumn = 0

        Me.countTextDeEn = LngSelect.LocalisationDb.GetLng(1050%) + ": "

        ' HandleOptClick(4) hides the list, disables the selection button, shows the text box and
        ' shows the example text while the box is blank. This happens even though the standard
        ' option is the one checked.
        Me.optAssStd.Checked = True
        Me.optAssOrg_Click(Nothing, Nothing)
        ' Keeps the count label in step with changes to the row collection.
        AddHandler Me.appList.RowsOrg.CollectionChanged, AddressOf Me.List_Changed

    End Sub

    Protected Overrides Sub AddControls()
        Me.AddControl(Me.btnAssStd)
        Me.AddControl(Me.optAssStd)

        Me.AddControl(Me.optAssOrg)
        Me.AddControl(txtAssOrg)

        Me.AddControl(Me.appList)
        Me.AddControl(Me.lblCount)
    End Sub

    ''' <summary>
    ''' The example box is 64 pixels high, over the text box's 50, and sits at the same point.
    ''' Because it is added as a child of txtAssOrg and brought to the front, it covers the input
    ''' until it is hidden.
    ''' </summary>
    Protected Overrides Sub SetExampleText(ByVal ctrlExampleText As TextBox)
        ctrlExampleText.Size = New Size(450, 64)
        ctrlExampleText.Location = New Point(155, 28)
        ctrlExampleText.Text = "Bosch AG"

        txtAssOrg.Controls.Add(ctrlExampleText)
        ctrlExampleText.BringToFront()
    End Sub
#End Region

#Region "User Touches"

    ''' <summary>
    ''' The label becomes visible on the first change and is right-aligned against the list's left
    ''' edge with a 3-pixel gap, bottom-aligned with the list. For example, with the list at Left
    ''' 155 and a label 50 wide, Left becomes 102.
    ''' </summary>
    Private Sub List_Changed(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        Me.lblCount.Visible = True
        Me.lblCount.Text = countTextDeEn & appList.Rows.Count.ToString()
        Me.lblCount.Left = appList.Left - lblCount.Width - 3
        Me.lblCount.Top = appList.Bottom - lblCount.Height
    End Sub

    ''' <summary>
    ''' The null checks keep a layout pass that runs before the controls exist from throwing. Both
    ''' inputs start at x=155, so a width of Me.Width - 162 leaves a 7-pixel right margin; a
    ''' 700-wide block gives 538.
    ''' </summary>
    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()
        If Not Me.appList Is Nothing Then
            appList.Width = Me.Width - 162
        End If
        If Not Me.txtAssOrg Is Nothing Then
            txtAssOrg.Width = Me.Width - 162
        End If


    End Sub
    ''' <summary>
    ''' Sends the current rows (key as Id, first cell as Name) to the selection dialog as its
    ''' starting list. The dialog mode is app when the standard option is checked and apporg
    ''' otherwise.
    ''' </summary>
    Private Sub btnAssNorm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssStd.Click
        Dim oneAppl As IxsaLix.Types.KeyNameType
        Dim FormRes As FormAssInvX
        Dim lstApp As New List(Of IxsaLix.Types.KeyNameType)
        Dim values(0) As Object
        Dim lstAppExist As New List(Of IxsaLix.Types.KeyNameType)
        Dim row As Object
        Dim doIt As Boolean = False

        For Each row In Me.appList.Rows
            oneAppl = New IxsaLix.Types.KeyNameType
            oneAppl.Name = row.cells(0).value.ToString
            oneAppl.Id = row.key
            lstAppExist.Add(oneAppl)
        Next

        If optAssStd.Checked Then
            FormRes = New FormAssInvX(FormAssInvX.WindowType.app)
        Else
            FormRes = New FormAssInvX(FormAssInvX.WindowType.apporg)
        End If

        FormRes.SetList(lstAppExist)
        ' Only OK replaces the rows; on cancel the list is left as it was. The returned list is
        ' taken before Dispose, and rows are rebuilt only afterwards.
        If FormRes.ShowDialog() = Windows.Forms.DialogResult.OK Then
            lstApp = FormRes.GetList
            doIt = True
        End If
        FormRes.Dispose()
        If doIt Then
            ' The list is replaced as a whole, not merged, so the dialog's list becomes the
            ' complete selection.
            appList.Rows.Clear()
            HideExampleText()
            For Each oneAppl In lstApp
                values(0) = oneAppl.Name
                appList.Rows.Add(oneAppl.Id, values)
            Next
        End If

    End Sub

    ''' <summary>
    ''' HandleOptClick accepts only 2 (list mode) and 4 (text mode).
    ''' </summary>
    Private Sub optAssStd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAssStd.Click
        HandleOptClick(2)
    End Sub

    Private Sub optAssOrg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAssOrg.Click
        HandleOptClick(4)
    End Sub

#End Region

#Region "Create Query"

    ''' <summary>
    ''' Makes the query XML for this search block
    ''' </summary>
    ''' <param name="prs">Parse object</param>
    ''' <param name="pos">Obsolete, the position of the query</param>
    ''' <remarks>The XML is created in the parse object</remarks>
    Protected Overrides Sub MakeGlobXML(ByVal prs As SearchArea.DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        'define type for DB
        Dim type As Long = 0
        ' The value in withFam is passed in CreateXml's txtSrchType position. A 1 there means that
        ' in text mode only the "ass" field is searched; the wholefam value comes from
        ' IncludeWholeFamNum.
        Dim withFam As Integer = 0

        'get type of search and get full family

        If Me.optAssOrg.Checked Then
            'add a line as the result of the firm search
            type = CInt(AppSearchType.text)
        ElseIf Me.optAssStd.Checked Then
            'add a line as the result of the standard search
            type = CInt(AppSearchType.norm)
        Else
            ' Neither option being checked is treated as a broken state rather than as an empty
            ' query.
            Throw New System.InvalidOperationException("Invalid Applicant Search State")
        End If

        withFam = 1

        ' GetAppIdList returns "" in text mode. In list mode, False gives the comma list of keys
        ' and True gives the "key#name##" list.
        CreateXml(prs, type, GetAppIdList(False, makeShort), GetAppIdList(True, makeShort), Me.txtAssOrg.Text, withFam, IncludeWholeFamNum, makeShort)

    End Sub

    ''' <summary>
    ''' Text mode returns a text search carrying the raw text. Otherwise it returns an applicant
    ''' search whose lst is filled with the row keys. Both get the epo type and the block's
    ''' whole-family flag.
    ''' </summary>
    Public Overrides Overloads Function GetSearch() As SearchBase
        If Me.optAssOrg.Checked Then
            Dim txt As New ApplicantTextSearch()
            txt.Type = ApplicantTextSearch.ApplicantTextSearchType.epo
            txt.Text = Me.txtAssOrg.Text
            txt.FullFamily = Me.IncludeWholeFam

            Return txt
        Else
            Dim app As New ApplicantSearch()
            app.Type = ApplicantSearch.ApplicantSearchType.epo
            GetList(app.lst)
            app.FullFamily = Me.IncludeWholeFam

            Return app
        End If
    End Function

    ''' <summary>
    ''' Builds a standalone condition: a fresh Parse with a "Cnd" entity, filled by the protected
    ''' overload with makeShort False, returned as source text.
    ''' </summary>
    Public Overloads Shared Function CreateXml(ByVal type As Integer, ByVal asslst As String, ByVal assnamelst As String, ByVal asstxt As String, ByVal txtSrchType As Long, ByVal withfam As Long) As String
        Dim Prs As New DownLoadCommon.Parse
        Prs.CreateXmlEty("Cnd")
        CreateXml(Prs, type, asslst, assnamelst, asstxt, txtSrchType, withfam, False)
        Return Prs.GetSource
    End Function

    ''' <summary>
    ''' Opens an "ass" break whose "type" attribute carries the search type. The break is closed at
    ''' the end on both paths.
    ''' </summary>
    Protected Shared Overloads Sub CreateXml(ByVal prs As SearchArea.DownLoadCommon.Parse, ByVal type As Integer, ByVal asslst As String, ByVal assnamelst As String, ByVal asstxt As String, ByVal txtSrchType As Long, ByVal withfam As Long, ByVal makeShort As Boolean)
        Dim addWholeFam As Boolean = False
        Dim xNde As Xml.XmlNode
        Dim xAtt As Xml.XmlAttribute

        prs.xmlSrch.AddBrk(0, "ass")

        xNde = prs.xmlSrch.actNde
        xAtt = xNde.OwnerDocument.CreateAttribute("type")
        xNde.Attributes.Append(xAtt)

        If type = CInt(AppSearchType.text) Then
            xAtt.Value = CInt(AppSearchType.text).ToString
            addWholeFam = True

            ' A short query replaces a text longer than 100 characters with its first token from
            ' GetShortText, searched in "ass" only. The txtSrchType bits are then ignored.
            If makeShort And asstxt.Length > 100 Then
                prs.CreateSrchXml(GetShortText(asstxt), "ass", DownLoadCommon.Parse.SearchType.srchBool, xmlSearch.compareType.xsDefault, False)
            Else
                ' txtSrchType is a bit set: 1 searches "ass", 2 "assorg" and 4 "assinp". For
                ' example, 3 adds both the "ass" and "assorg" criteria for the same text.
                If (txtSrchType And 1) = 1 Then
                    prs.CreateSrchXml(asstxt, "ass", DownLoadCommon.Parse.SearchType.srchBool, xmlSearch.compareType.xsDefault, False)
                End If
                If (txtSrchType And 2) = 2 Then
                    prs.CreateSrchXml(asstxt, "assorg", DownLoadCommon.Parse.SearchType.srchBool, xmlSearch.compareType.xsDefault, False)
                End If
                If (txtSrchType And 4) = 4 Then
                    prs.CreateSrchXml(asstxt, "assinp", DownLoadCommon.Parse.SearchType.srchBool, xmlSearch.compareType.xsDefault, False)
                End If
            End If
            If addWholeFam Then
                Dim xAttribute As Xml.XmlAttribute = prs.xmlSrch.xDoc.CreateAttribute("wholefam")
                xAttribute.Value = withfam.ToString
                ' The wholefam attribute goes on the node four FirstChild steps below the document
                ' root. This relies on the Parse document having exactly that nesting at this
                ' point.
                prs.xmlSrch.xDoc.FirstChild.FirstChild.FirstChild.FirstChild.Attributes.Append(xAttribute)
            End If
        Else
            Dim key As String = "asslst"
            xAtt.Value = type.ToString
            ' nonstd and sipcls lists use the "asslstorg" column; every other list type uses
            ' "asslst".
            If type = CInt(AppSearchType.nonstd) Or type = CInt(AppSearchType.sipcls) Then
                key = "asslstorg"
            End If
            ' The list criterion is one "in" column carrying the id list, the id#name list and the
            ' whole-family value as extra attributes.
            prs.xmlSrch.AddCol(key, 0, xmlSearch.compareType.xsIn)
            prs.xmlSrch.AddMoreAttribute("asslst", asslst)
            prs.xmlSrch.AddMoreAttribute("assnamelst", assnamelst)
            prs.xmlSrch.AddMoreAttribute("wholefam", withfam.ToString)
            prs.xmlSrch.CloseCol()
        End If

        prs.xmlSrch.CloseBrk()
    End Sub

    ''' <summary>
    ''' Returns the first token of the text, split on brackets, punctuation, spaces, tabs and line
    ''' breaks. Any exception is reported and yields "".
    ''' </summary>
    Public Shared Function GetShortText(ByRef inText As String) As String
        Try
            Dim delimiter() As Char = {"(", ")", ":", ";", ".", ",", "!", " ", vbTab, vbLf, vbCr}
            Dim firstPos As Integer = 0
            Dim lastPos As Integer = 0

            ' The first call searches from position 0 for where the token begins. -1 means no
            ' token, so the result is "".
            firstPos = Common.Tools.Text.GetNextPos(inText, delimiter, lastPos, False, Common.Tools.Text.SearchDirection.forward)
            If firstPos = -1 Then
                Return ""
            End If
            ' The second call searches from the token start for where it ends. -1 means the token
            ' runs to the end of the text; for example, a start of 0 and an end of 5 give the
            ' first five characters.
            lastPos = Common.Tools.Text.GetNextPos(inText, delimiter, firstPos, True, Common.Tools.Text.SearchDirection.forward)
            If lastPos = -1 Then
                lastPos = inText.Length
            End If

            Return inText.Substring(firstPos, lastPos - firstPos)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Only list mode has ids, so text mode always gets an empty string.
    ''' </summary>
    Private Function GetAppIdList(ByVal inWithName As Boolean, ByVal makeShort As Boolean) As String
        Dim result As String = ""

        'prepare query criteria
        If Me.optAssStd.Checked Then
            'simple search in Current EPO status
            result = Me.GetIdListFromList(inWithName, makeShort)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Two formats are built from the rows. With names, each row becomes key#name## with the name
    ''' entity-converted and "#" written as "&amp;$35;", which GetAppListFromString turns back into
    ''' "#". Without names, it becomes ",key".
    ''' </summary>
    Private Function GetIdListFromList(ByVal inWithName As Boolean, ByVal makeShort As Boolean) As String
        Dim row As Common.Controls.SipViewRow
        Dim result As String = ""
        Dim sb As New System.Text.StringBuilder()

        For Each row In Me.appList.Rows
            If inWithName Then
                'eg 123#The Name of my app##
                sb.Append(row.Key.ToString & "#" & Common.Data.XML.EntityConverter.Convert(row.Cells("appCol").Value.ToString).Replace("#", "&$35;") & "##")
            Else
                sb.Append("," & row.Key.ToString)
            End If

            ' A short query keeps only the first row.
            If makeShort Then
                Exit For
            End If
        Next

        result = sb.ToString
        ' Strips the leading comma of the id format, so rows 12 and 34 give ",12,34" and then
        ' "12,34". The name format ends in "##" and so is not changed by this trim.
        result = result.Trim(New Char() {" "c, ","c})

        Return result
    End Function

#End Region

#Region "Open Query"

    ''' <summary>
    ''' Open the search.
    ''' </summary>
    ''' <param name="xDoc">Xml document</param>
    ''' <param name="isSearchTest">true if the search should only be opened and not executed</param>
    ''' <remarks>the XML document represents the condition</remarks>
    Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)
        ' OpenSearch's Boolean result is not used here.
        Me.OpenSearch(xDoc, isSearchTest)
    End Sub

    Private Function OpenSearch(ByVal xDoc As Xml.XmlDocument, ByVal isSearchTest As Boolean) As Boolean
        Dim values(0) As Object
        Dim lst As System.Collections.Hashtable = Nothing
        Dim xNde, chdNde As Xml.XmlNode
        Dim assnams As String
        Dim SearchType As AppSearchType

        'get type of search
        xNde = xDoc.FirstChild
        ' The search type is the numeric "type" attribute of the document's first node. A missing
        ' or non-numeric value throws.
        SearchType = CType(CLng(xNde.Attributes.GetNamedItem("type").Value), AppSearchType)

        'wholefamily is existing in the condition
        If Not xNde.FirstChild.Attributes.GetNamedItem("wholefam") Is Nothing Then
            'open the checkitem
            If xNde.FirstChild.Attributes.GetNamedItem("wholefam").Value.Equals("1") Then
                ' Only the exact value "1" turns whole family on. A missing attribute leaves the
                ' current setting as it is.
                Me.IncludeWholeFam = True
            Else
                Me.IncludeWholeFam = False
            End If
        End If

        ' isSearchTest is passed as makeShort, so a test open parses only the first applicant. The
        ' option click clears the list, which is why it runs before the rows are added below.
        If SearchType = AppSearchType.norm Then
            'check if app list is available
            lst = Me.GetAppNormList(xDoc.InnerXml, isSearchTest)

            'init state
            Me.optAssStd_Click(Nothing, Nothing)
            'set the correction option
            'me change the search string before
            Me.optAssStd.Checked = True
        ElseIf SearchType = AppSearchType.text Then

            assnams = ""
            ' Every child must have the val "ass", or opening fails. The text is rebuilt from the
            ' first child on each pass, so it does not depend on which child the loop is on.
            For Each chdNde In xNde.ChildNodes

                assnams = SBApplicant.CreateTextFromNode(xNde.FirstChild)
                If assnams.Length > 0 Then
                    assnams = assnams.Replace("_", "?")
                End If

                If chdNde.Attributes("val").Value <> "ass" Then
                    Throw New InvalidOperationException("The simple search block can only search for EPO Standard")
                End If
            Next

            txtAssOrg.Text = assnams

            'select search type
            Me.optAssOrg_Click(Nothing, Nothing)
            Me.optAssOrg.Checked = True

        Else
            'set the error
            Throw New Exception("Search not supported")
        End If

        'init search dialog with the applicant which are not resolved
        If (Not lst Is Nothing) AndAlso Me.optAssStd.Checked Then
            'me change the search string before
            Dim applicant As IxsaLix.Types.KeyNameType
            ' The rows come from a Hashtable, whose enumeration order is not tied to the order of
            ' the saved string. A test open adds only the first entry.
            For Each applicant In lst.Values
                values(0) = applicant.Name
                Me.appList.Rows.Add(applicant.Id, values)
                If isSearchTest Then
                    Exit For
                End If
            Next
        End If

    End Function

    ''' <summary>Init the application list</summary>
    Public Sub InitList(ByVal appLst As Dictionary(Of Long, String), ByVal type As AppSearchType)
        Dim pair As KeyValuePair(Of Long, String)

        If type = AppSearchType.norm Then
            Me.optAssStd_Click(Nothing, Nothing)
            Me.optAssStd.Checked = True
        ElseIf type = AppSearchType.text Then
            Me.optAssOrg_Click(Nothing, Nothing)
            Me.optAssOrg.Checked = True
        End If

        If appLst Is Nothing = False Then
            For Each pair In appLst
                Dim values(0) As Object
                values(0) = pair.Value
                Me.appList.Rows.Add(pair.Key, values)
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds the boolean text from a condition tree and tidies the spacing. For example, val a,
    ''' op and, then brk(b or c) first gives "a and  (b or c ) ", which ends as "a and (b or c)".
    ''' </summary>
    Public Shared Function CreateTextFromNode(ByRef inNode As Xml.XmlNode) As String
        Dim outText As New System.Text.StringBuilder()

        AddTextFromNode(inNode, outText)

        Return outText.ToString.Trim.Replace("( ", "(").Replace(" )", ")").Replace("  ", " ")
    End Function

    ''' <summary>
    ''' Recurses into each "brk" inside parentheses and writes the "val" attribute of "val" and "op"
    ''' nodes with "_" turned into "?". Other node names are skipped.
    ''' </summary>
    Private Shared Sub AddTextFromNode(ByRef inNode As Xml.XmlNode, ByRef outText As System.Text.StringBuilder)
        Dim chdNde As Xml.XmlNode

        For Each chdNde In inNode.ChildNodes
            If chdNde.Name.ToLower.Trim.Equals("brk") Then
                outText.Append(" (")
                AddTextFromNode(chdNde, outText)
                outText.Append(") ")
            ElseIf chdNde.Name.ToLower.Trim.Equals("val") Or chdNde.Name.ToLower.Trim.Equals("op") Then
                outText.Append(chdNde.Attributes("val").Value.Replace("_", "?") & " ")
            End If
        Next
    End Sub

#Region "Role"
    ''' <summary>
    ''' Parses the condition text again and reads "assnamelst" from the first child of the root
    ''' node. If that attribute is absent, GetNamedItem returns Nothing and reading its Value
    ''' throws.
    ''' </summary>
    Private Function GetAppNormList(ByVal inCond As String, ByVal makeShort As Boolean) As System.Collections.Hashtable
        Dim result As Collections.Hashtable = New Collections.Hashtable()
        Dim assnams As String = ""
        Dim assInv As String = ""
        Dim db As Common.Data.Database.Connector = New Common.Data.Database.Connector()
        Dim oRs As Common.Data.Database.RecordSet = Nothing
        Dim xDoc As Xml.XmlDocument = New Xml.XmlDocument()
        Dim xNde As Xml.XmlNode

        xDoc.LoadXml(inCond)
        xNde = xDoc.FirstChild
        assnams = xNde.FirstChild.Attributes.GetNamedItem("assnamelst").Value

        'fill the key and name variable
        result = CType(Me.GetAppListFromString(assnams, makeShort), Collections.Hashtable)

        Return result
    End Function

    ''' <summary>
    ''' Splits on "##" into entries and on "#" into key and name, keeping each key once in
    ''' first-seen order. For example, entries with keys 12, 34, 12 give "12,34".
    ''' </summary>
    Private Function GetAppTermIdList(ByVal inStr As String) As String
        Dim result As String = ""
        Dim vals() As String = Common.Tools.Text.Split("##", inStr)
        Dim pairs() As String
        Dim appList As Generic.List(Of Long) = New Generic.List(Of Long)
        Dim val As String

        For Each val In vals
            pairs = Common.Tools.Text.Split("#", val)
            If appList.Contains(Convert.ToInt64(pairs(0))) = False Then
                appList.Add(Convert.ToInt64(pairs(0)))
                result &= "," & pairs(0)
            End If
        Next
        If result.Length > 0 Then
            result = result.Substring(1)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Parses "key#name##" entries into a Hashtable of KeyNameType keyed by Long. A Nothing or
    ''' empty string gives Nothing.
    ''' </summary>
    Private Function GetAppListFromString(ByVal inStr As String, ByVal makeShort As Boolean) As Object
        Dim result As Collections.Hashtable = New Collections.Hashtable()
        Dim oneApplicant As IxsaLix.Types.KeyNameType
        Dim nextCommaPos As Integer = 0
        Dim lastHashPos As Integer = 0
        Dim key As Long
        Dim value As String = ""

        If inStr Is Nothing Then
            result = Nothing
        Else
            If inStr.Length = 0 Then
                result = Nothing
            Else
                While nextCommaPos > -1
                    Try
                        ' For "12#Ab##34#C##", the first '#' is at 2 (key 12) and "##" at 5 (name
                        ' "Ab"), so reading resumes at 7. Next, '#' is at 9 (key 34) and "##" at
                        ' 11 (name "C"), so reading resumes at 13, the string length. There
                        ' IndexOf returns -1 and the loop ends.
                        nextCommaPos = inStr.IndexOf("#", lastHashPos)
                        If nextCommaPos = -1 Then
                            Exit While
                        End If
                        ' A non-numeric key makes this conversion throw, which the catch below
                        ' handles.
                        key = CType(inStr.Substring(lastHashPos, nextCommaPos - lastHashPos), Long)

                        lastHashPos = inStr.IndexOf("##", nextCommaPos)
                        If lastHashPos = -1 Then
                            Exit While
                        End If
                        If nextCommaPos = lastHashPos Then
                            lastHashPos += 1
                            value = ""
                        Else
                            nextCommaPos += 1
                            value = inStr.Substring(nextCommaPos, lastHashPos - nextCommaPos).Replace("&$35;", "#")
                        End If
                        lastHashPos += 2
                        oneApplicant = New IxsaLix.Types.KeyNameType
                        oneApplicant.Id = key
                        oneApplicant.Name = value

                        'update dictionary
                        result.Add(key, oneApplicant)

                        If makeShort Then Exit While
                    Catch ex As Exception
                        Common.Diagnostics.ErrorReporting.ReportError(ex)
                        ' A key that cannot be read leaves the read position at its entry:
                        ' reading stops there (a repeated key has moved past it).
                        If lastHashPos <= nextCommaPos Then Exit While
                    End Try
                End While
            End If
        End If

        Return result
    End Function

#End Region

#Region "Check"
    ''' <summary>
    ''' Text mode needs non-blank text, and a throwaway parse of it must succeed; list mode needs at
    ''' least one row. Each failure throws a localised message.
    ''' </summary>
    Protected Overrides Sub CheckIsValid()
        Dim prs As DownLoadCommon.Parse

        If Me.optAssOrg.Checked Then
            If Me.txtAssOrg.Text.Trim().Length = 0 Then
                Throw New Exception(LngSelect.LocalisationDb.GetLng(2338%))
            End If

            'check if the test condition can be resolved
            prs = New DownLoadCommon.Parse
            prs.CreateXmlEty("Cnd")
            prs.CreateSrchXml(Me.txtAssOrg.Text, "ass", DownLoadCommon.Parse.SearchType.srchBool, xmlSearch.compareType.xsDefault, False)
        Else
            If Me.appList.Rows.Count = 0 Then
                Throw New Exception(LngSelect.LocalisationDb.GetLng(2339%))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blank text counts as empty in text mode, and no rows counts as empty in list mode. Neither
    ''' option checked throws.
    ''' </summary>
    Public Overrides Function CheckIsEmpty() As Boolean
        If (Me.optAssOrg.Checked) Then
            If (String.IsNullOrWhiteSpace(Me.txtAssOrg.Text)) Then
                Return True
            End If
        ElseIf (Me.optAssStd.Checked) Then
            If (Me.appList.Rows.Count = 0) Then
                Return True
            End If
        Else
            Throw New System.InvalidOperationException()
        End If

        Return False
    End Function
#End Region

#Region "Helper"
    Public Overrides Sub SetFocus()
        Me.txtAssOrg.Focus()
    End Sub

    ''' <summary>
    ''' Only a zero-length text brings the example back. Whitespace-only text does not, unlike the
    ''' blank test in HandleOptClick.
    ''' </summary>
    Private Sub txtAssOrg_LostFocus() Handles txtAssOrg.LostFocus
        If Me.txtAssOrg.Text.Length = 0 Then
            Me.ShowExampleText()
        End If
    End Sub
    ''' <summary>
    ''' Clears both the text and the list, whatever the mode, and shows the example text.
    ''' </summary>
    Public Overrides Sub ClearBlock()
        Me.txtAssOrg.Text = ""
        Me.appList.Rows.Clear()
        Me.ShowExampleText()
    End Sub

    ''' <summary>
    ''' A click on the example brings the real text box forward and focuses it.
    ''' </summary>
    Protected Overrides Sub onExampleTextClick()
        Me.txtAssOrg.BringToFront()
        Me.txtAssOrg.Focus()
    End Sub

    Protected Overrides Sub onExampleTextDragEnter()
    End Sub

    ''' <summary>
    ''' Replaces the contents of the caller's list with the row keys, in row order.
    ''' </summary>
    Private Sub GetList(ByVal lst As Generic.List(Of Integer))
        Dim row As Common.Controls.SipViewRow
        lst.Clear()

        For Each row In Me.appList.Rows
            lst.Add(row.Key)
        Next
    End Sub

    ''' <summary>
    ''' 2 selects list mode: the list is cleared and shown, and the button enabled. 4 selects text
    ''' mode: the text box is shown. Any other value throws.
    ''' </summary>
    Private Sub HandleOptClick(ByVal t As Integer)
        If Not (t = 2 Or t = 4) Then
            Throw New InvalidOperationException("Simple search block does only support EPO Standard and Text Search")
        End If

        If t = 2 Then
            Me.appList.Rows.Clear() 'EPO Standard -> clear listview
        End If

        'EPO Standard
        Me.appList.Visible = t = 2
        Me.btnAssStd.Enabled = t = 2

        'Text Search
        Me.txtAssOrg.Visible = t = 4

        ' The example text shows only in text mode with blank input; in every other case it is
        ' hidden.
        If t = 4 And String.IsNullOrWhiteSpace(txtAssOrg.Text) Then
            Me.ShowExampleText()
        Else
            Me.HideExampleText()
        End If
    End Sub
#End Region


End Class
