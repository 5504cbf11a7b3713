' Provides an inventor search block with two modes chosen by radio buttons: a list of inventors
' picked by id through a dialog, or free text typed into a text box. The two radio click handlers
' switch which input is visible, and they are also called directly when the block is built,
' reopened from XML or seeded by InitList. GetSearch and MakeGlobXML turn the current mode into a
' search object or into XML whose type attribute is 1 for the list and 2 for text. OpenSearch
' reads that XML back, parsing the "id#name##" string written by GetIdList. A collection-changed
' handler keeps the row count label in step with the list.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml
Imports Common.Controls
Imports LngSelect
Imports IxsaLix.Types
Imports SearchArea.Common
Imports System.Text


Public Class SSBInventor
    Inherits BaseSimpleSearchBlock

    Private WithEvents btnSelect As SipSimpleButton
    Private WithEvents txtInvOrg As SipFlatTextBox
    Private invList As SipExtendedView
    Private lblTip As Label
    Private lblCount As Label
    Private WithEvents optInvNorm As RadioButton
    Private WithEvents optInvOrg As RadioButton
    Private meFormInv As FormAssInvX = Nothing
    ''' <summary>
    ''' Prefix for the count label, made of localised text plus ": " and set in CreateControls.
    ''' </summary>
    Private countTextDeEn As String = ""

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()
        ' Expanded and collapsed titles share one localised text, and Title adds a "Simple" prefix
        ' to it.
        meTitleExpand = LocalisationDb.GetLng(828)
        meTitleCollapsed = meTitleExpand
        Title = "Simple" & meTitleExpand
        lblTitle.Text = meTitleExpand
        lblImg.Image = My.Resources.inv
        lblTip.Text = LocalisationDb.GetLng(1856)
        meHelpLinkKey = "G_Lnk_Help_SBInventor"
    End Sub

    ''' <summary>
    ''' The example hint becomes a child of the text box and is brought to the front so that it
    ''' draws over the typing area until it is hidden.
    ''' </summary>
    Protected Overrides Sub SetExampleText(ByVal ctrlExampleText As System.Windows.Forms.TextBox)
        ctrlExampleText.Size = New Size(450, 64)
        ctrlExampleText.Location = New Point(155, 28)
        ctrlExampleText.Text = "Müller"
        txtInvOrg.Controls.Add(ctrlExampleText)
        ctrlExampleText.BringToFront()

    End Sub

    Protected Overrides Sub CreateControls()
        ' The list and the text box are both placed at 155,28 with width 450, and only one of them
        ' is visible at a time.
        optInvNorm = MakeCtrl(New RadioButton, "optInvNorm", New Size(15, 15), New Point(9, 30), 0)
        optInvOrg = MakeCtrl(New RadioButton, "optInvOrg", New Size(105, 22), New Point(9, 53), 1823)
        lblTip = MakeCtrl(New Label, "lblTib", New Size(105, 85), New Point(7, 56), 1856)
        btnSelect = MakeCtrl(New SipSimpleButton, "btnSelect", New Size(125, 20), New Point(25, 28), 47)
        invList = MakeCtrl(New SipExtendedView, "lstRes", New Size(450, 50), New Point(155, 28), 0)
        lblCount = MakeCtrl(New Label, "lstCount", New Size(50, 12), New Point(75, 100), 0)

        lblCount.Text = "0"
        lblCount.TextAlign = ContentAlignment.BottomRight
        lblCount.AutoSize = True
        lblCount.Visible = False

        ' Columns.Add returns the new index, so the single "invCol" column (read by name in
        ' GetIdList) is widened to the full list width.
        invList.Columns(invList.Columns.Add("invCol", "Inventor")).Width = invList.Width
        'Invisble Header Column for Inventor
        invList.ColumnHeadersVisible = False
        invList.ScrollBars = ScrollBars.Vertical
        invList.AllowUserToDeleteRows = True
        invList.RowHeight = 15
        invList.ResizeColumn = 0

        txtInvOrg = MakeCtrl(New SipFlatTextBox, "txtInvOrg", New Size(450, 50), New Point(155, 28), 0)

        invList.Visible = False
        txtInvOrg.Visible = True

        ' Setting Checked from code does not raise Click, so the handler is called to apply the
        ' text-mode visibility at start.
        optInvOrg.Checked = True
        countTextDeEn = LocalisationDb.GetLng(1050) & ": "
        optInvOrg_Click(Nothing, Nothing)
        ' Any row added, removed or cleared goes through RowsOrg, so the count label is refreshed
        ' on every change.
        AddHandler invList.RowsOrg.CollectionChanged, AddressOf List_Changed

    End Sub

    Protected Overrides Sub AddControls()
        AddControl(optInvNorm)
        AddControl(optInvOrg)
        AddControl(btnSelect)
        AddControl(invList)
        AddControl(txtInvOrg)
        AddControl(lblCount)

    End Sub

    Private Sub List_Changed(ByVal sender As System.Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)

        ' With three rows this shows the localised prefix followed by "3". The label is
        ' auto-sized, so its width is known here and it is right-aligned 3 px left of the list and
        ' bottom-aligned with it.
        lblCount.Text = countTextDeEn & invList.Rows.Count.ToString
        lblCount.Left = invList.Left - lblCount.Width - 3
        lblCount.Top = invList.Bottom - lblCount.Height

    End Sub

    ''' <summary>
    ''' List mode enables the picker, shows the list and its count, and hides the text box together
    ''' with its hint.
    ''' </summary>
    Private Sub optInvNorm_Click(sender As Object, e As EventArgs) Handles optInvNorm.Click
        btnSelect.Enabled = True
        invList.Visible = True
        lblCount.Visible = True

        txtInvOrg.Visible = False
        HideExampleText()
    End Sub

    ''' <summary>
    ''' Text mode disables the picker. The hint shows only while the text is blank, because the
    ''' Visible test is always true after the line above.
    ''' </summary>
    Private Sub optInvOrg_Click(sender As Object, e As EventArgs) Handles optInvOrg.Click
        txtInvOrg.Visible = True

        btnSelect.Enabled = False
        invList.Visible = False

        lblCount.Visible = False

        If txtInvOrg.Visible And String.IsNullOrWhiteSpace(txtInvOrg.Text) Then
            ShowExampleText()
        Else : HideExampleText()
        End If

    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        Dim objList As List(Of KeyNameType)
        Dim objItem As KeyNameType
        Dim newList As List(Of KeyNameType)

        ' This single-cell array is reused for every row, since Rows.Add takes the key separately
        ' from the cell values.
        Dim row As Object() = New Object(0) {}

        'Create list for Inventors already selected 
        objList = New List(Of KeyNameType)
        ' The current rows are handed to the dialog as preselected entries, with the name from the
        ' first cell and the id from the row key.
        For Each itm In invList.Rows
            objItem = New KeyNameType
            objItem.Name = itm.cells(0).value.ToString
            objItem.Id = itm.key
            objList.Add(objItem)
        Next

        'Show Search Form for Inventor
        Dim frmInv As New FormAssInvX(FormAssInvX.WindowType.inv)
        frmInv.SetList(objList)

        'Check if user pressed OK in frmAssInv
        If frmInv.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'Show Listcontrol, hide textbox and example
            txtInvOrg.Visible = False
            HideExampleText()

            ' On OK the list is replaced wholesale by the dialog's result, and on Cancel the rows
            ' stay unchanged.
            invList.Rows.Clear()

            'Create full list for Inventor
            newList = frmInv.GetList()

            'Add new Inventor to the listbox
            For Each objItem In newList
                row(0) = objItem.Name
                invList.Rows.Add(objItem.Id, row)
            Next
        End If
        ' The dialog is disposed on both outcomes, because ShowDialog does not dispose the form.
        frmInv.Dispose()
    End Sub

    Public Overrides Function GetSearch() As SearchBase

        ' List mode fills the search's id list through the list overload of GetIdList, while text
        ' mode passes the raw text. Both carry the whole-family flag.
        If optInvNorm.Checked Then
            Dim srch As New InventorSearch
            GetIdList(srch.List)
            srch.FullFamily = IncludeWholeFam
            Return srch
        Else
            Dim srch As New InventorTextSearch
            srch.Text = txtInvOrg.Text
            srch.FullFamily = IncludeWholeFam
            Return srch
        End If

    End Function

    Protected Overrides Sub MakeGlobXML(ByVal prs As Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        Dim attrib As XmlAttribute
        ' Opens an "inv" bracket and gives its active node a "type" attribute, whose value is set
        ' below from the mode.
        prs.xmlSrch.AddBrk(pos, "inv")

        With prs.xmlSrch.actNde
            attrib = .OwnerDocument.CreateAttribute("type")
            .Attributes.Append(attrib)
        End With

        If optInvNorm.Checked Then
            attrib.Value = "1"
            ' List mode writes the ids comma-joined plus the "id#name##" string. With makeShort
            ' both keep only the first row.
            prs.xmlSrch.AddCol("invlst", 0, xmlSearch.compareType.xsIn)
            prs.xmlSrch.AddMoreAttribute("invlst", GetIdList(False, makeShort))
            prs.xmlSrch.AddMoreAttribute("invnamelst", GetIdList(True, makeShort))
            prs.xmlSrch.AddMoreAttribute("wholefam", IncludeWholeFamNum.ToString())
        Else
            attrib.Value = "2"
            ' When makeShort is set, text longer than 100 characters after trimming is shortened
            ' by the applicant block's helper.
            If makeShort And txtInvOrg.Text.Trim.Length > 100 Then
                prs.CreateSrchXml(SBApplicant.GetShortText(txtInvOrg.Text), "inv", Parse.SearchType.srchBool, xmlSearch.compareType.xsDefault, True)
            Else
                prs.CreateSrchXml(txtInvOrg.Text, "inv", Parse.SearchType.srchBool, xmlSearch.compareType.xsDefault, True)
            End If
            ' In text mode, wholefam goes onto the node found four first-child steps below the
            ' document root.
            attrib = prs.xmlSrch.xDoc.CreateAttribute("wholefam")
            attrib.Value = IncludeWholeFamNum.ToString()
            prs.xmlSrch.xDoc.FirstChild.FirstChild.FirstChild.FirstChild.Attributes.Append(attrib)
        End If

        prs.xmlSrch.CloseCol()
        prs.xmlSrch.CloseBrk()

    End Sub

    ''' <summary>
    ''' Fills the caller's list in place after clearing it, converting each row key with CInt.
    ''' </summary>
    Private Sub GetIdList(ByVal lst As List(Of Integer))
        lst.Clear()

        For Each itm As SipViewRow In invList.Rows
            lst.Add(CInt(itm.Key))
        Next

    End Sub

    ''' <summary>
    ''' Rows (5,"A#B") and (9,"C") give "5#A&amp;$35;B##9#C##" with names, where the escape keeps
    ''' "#" free as a separator. Without names they give ",5,9", which is trimmed to "5,9". With
    ''' makeShort the results are "5#A&amp;$35;B##" or "5".
    ''' </summary>
    Private Function GetIdList(ByVal inWithName As Boolean, ByVal makeShort As Boolean) As String
        Dim sb As New StringBuilder
        Dim w As String = ""

        For Each itm As SipViewRow In invList.Rows
            If inWithName Then
                sb.Append(itm.Key.ToString() & "#" & itm.Cells("invCol").Value.ToString.Replace("#", "&$35;") & "##")
            Else
                sb.Append("," & itm.Key.ToString)
            End If
            If makeShort Then
                Exit For
            End If
        Next
        w = sb.ToString()
        If w.Length > 0 Then
            ' Only the id form starts with a comma, since the name form starts with a digit.
            If w.Trim.Substring(0, 1).Equals(",") Then
                w = w.Substring(1)
            End If
        End If
        Return w

    End Function

    Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)
        OpenSearch(xDoc, isSearchTest)
    End Sub

    Private Sub OpenSearch(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)

        Dim inText As String = ""
        Dim inList As System.Collections.Hashtable = Nothing
        Dim itm As KeyNameType
        Dim row As Object() = New Object(0) {}
        Dim xNd As XmlNode
        Dim srchType As Integer = 1

        ' The document's first child is expected to be the bracket carrying "type". Its first
        ' child holds wholefam and, in list mode, invnamelst.
        xNd = xDoc.FirstChild

        'norm 1 org 2
        If (xNd.Attributes.GetNamedItem("type") IsNot Nothing) Then
            ' A missing type leaves srchType at 1, which means list mode.
            srchType = CType(xNd.Attributes.GetNamedItem("type").Value, Long)
        End If


        ' If wholefam is absent, IncludeWholeFam keeps its current value.
        If (xNd.FirstChild.Attributes.GetNamedItem("wholefam") IsNot Nothing) Then
            If xNd.FirstChild.Attributes.GetNamedItem("wholefam").Value.Equals("1") Then
                IncludeWholeFam = True
            Else
                IncludeWholeFam = False
            End If
        End If

        If srchType = 1 Then
            optInvNorm_Click(Nothing, Nothing)
            optInvNorm.Checked = True
            invList.Rows.Clear()
            ' In list mode, invnamelst must be present on that node.
            inText = xNd.FirstChild.Attributes.GetNamedItem("invnamelst").Value


            If inText.Trim.Length > 0 Then
                inList = GetInvListFromString(inText, isSearchTest)
                ' Rows are added in Hashtable enumeration order, which need not match the order in
                ' the string. A search test keeps just one entry.
                For Each itm In inList.Values
                    row(0) = itm.Name
                    invList.Rows.Add(itm.Id, row)
                    If isSearchTest Then
                        Exit For
                    End If
                Next
            End If
        Else
            optInvOrg_Click(Nothing, Nothing)
            optInvOrg.Checked = True
            ' Text mode rebuilds the visible text from the condition node through the applicant
            ' block's helper.
            txtInvOrg.Text = SBApplicant.CreateTextFromNode(xNd.FirstChild)

        End If

    End Sub

    ''' <summary>
    ''' Adds rows without clearing the existing ones, then switches to list mode. A null dictionary
    ''' adds nothing but still switches the mode.
    ''' </summary>
    Public Sub InitList(ByVal invLst As Dictionary(Of Long, String))

        If Not invLst Is Nothing Then
            For Each itm As KeyValuePair(Of Long, String) In invLst
                invList.Rows.Add(itm.Key, New Object() {itm.Value})
            Next
        End If

        optInvNorm_Click(Nothing, Nothing)
        optInvNorm.Checked = True


    End Sub


    ''' <summary>
    ''' For "5#A&amp;$35;B##9#C##" the first "#" gives id 5, and the next "##" ends the name
    ''' "A&amp;$35;B", which is unescaped to "A#B". Scanning then resumes after the "##". It stops
    ''' when no "#" or closing "##" remains. A duplicate id throws from Hashtable.Add, and null or
    ''' empty input returns Nothing.
    ''' </summary>
    Private Function GetInvListFromString(ByVal inStr As String, ByVal isSearchTest As Boolean) As Hashtable

        Dim itm As KeyNameType
        Dim pos As Integer
        Dim start As Integer
        Dim invList As New Hashtable()
        Dim inventorID As Long

        Dim inventorName As String = ""
        pos = 0
        start = 0

        If inStr IsNot Nothing Then
            ' The Integer length converts to Boolean, so any non-zero length counts as true.
            If inStr.Length Then

                While (pos > -1)
                    pos = inStr.IndexOf("#", start)
                    If pos = -1 Then Exit While
                    ' A non-numeric id segment makes Long.Parse throw.
                    inventorID = Long.Parse(inStr.Substring(start, pos - start))
                    start = inStr.IndexOf("##", pos + 1)
                    If start = -1 Then Exit While
                    pos += 1
                    inventorName = inStr.Substring(pos, start - pos).Replace("&$35;", "#")
                    start += 2
                    itm = New KeyNameType()
                    itm.Id = inventorID
                    itm.Name = inventorName
                    invList.Add(inventorID, itm)

                    If isSearchTest Then
                        Exit While
                    End If

                End While
            Else : invList = Nothing

            End If
        Else : invList = Nothing
        End If

        Return invList

    End Function


    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()

        ' Both inputs track the block width, leaving 162 px for the radio buttons and picker on
        ' the left.
        If Not invList Is Nothing Then invList.Width = Me.Width - 162
        If Not txtInvOrg Is Nothing Then txtInvOrg.Width = Me.Width - 162

    End Sub

    ''' <summary>
    ''' Throws the localised message when the active input is empty. In text mode the text is then
    ''' passed to the parser, so an error raised while parsing it surfaces here.
    ''' </summary>
    Protected Overrides Sub CheckIsValid()

        If optInvNorm.Checked Then
            If invList.Rows.Count = 0 Then
                Throw New Exception(LocalisationDb.GetLng(2343))
            End If
        Else
            If txtInvOrg.Text.Trim.Length = 0 Then
                Throw New Exception(LocalisationDb.GetLng(2343))
            End If

            Dim prs As New Parse
            prs.CreateXmlEty("Cnd")
            prs.CreateSrchXml(txtInvOrg.Text, "ass", Parse.SearchType.srchBool, xmlSearch.compareType.xsDefault, True)
        End If

    End Sub

    ''' <summary>
    ''' If neither radio is checked, an InvalidOperationException is thrown.
    ''' </summary>
    Public Overrides Function CheckIsEmpty() As Boolean
        If optInvNorm.Checked Then
            If invList Is Nothing Then
                Return True
            End If
            If invList.Rows.Count = 0 Then
                Return True
            End If
        ElseIf optInvOrg.Checked Then
            If String.IsNullOrWhiteSpace(txtInvOrg.Text) Then
                Return True
            End If
        Else : Throw New InvalidOperationException

        End If
        Return False
    End Function

    Public Overrides Sub SetFocus()
        txtInvOrg.Focus()
    End Sub

    ''' <summary>
    ''' Puts the hint back when the box is left blank.
    ''' </summary>
    Private Sub txtInvOrg_LostFocus() Handles txtInvOrg.LostFocus
        If String.IsNullOrWhiteSpace(txtInvOrg.Text) Then
            ShowExampleText()
        End If
    End Sub

    ''' <summary>
    ''' Empties both inputs and shows the hint, but leaves the selected mode unchanged.
    ''' </summary>
    Public Overrides Sub ClearBlock()
        txtInvOrg.Text = ""
        invList.Rows.Clear()
        ShowExampleText()
    End Sub

    ''' <summary>
    ''' Clicking the hint brings the text box forward and focuses it, so typing goes into the box.
    ''' </summary>
    Protected Overrides Sub onExampleTextClick()
        txtInvOrg.BringToFront()
        txtInvOrg.Focus()
    End Sub

    Protected Overrides Sub onExampleTextDragEnter()
    End Sub
End Class
