' Provides a search block for inventors that works in one of two modes chosen by radio buttons: a
' list of inventors picked in a dialog and kept as key/name rows in a grid, or free boolean text
' typed into a text box. The click handlers swap which of the two controls is visible and whether
' the select button is enabled. GetSearch builds an InventorSearch from the row keys or an
' InventorTextSearch from the text. MakeGlobXML writes an "inv" break tagged type 1 or 2, and
' OpenSearch reads that document back, unpacking the list string with GetInvListFromString.
' CheckIsValid rejects empty input and, in text mode, also runs the text through the boolean
' parser.
Imports Common.Controls

Public Class SBInventor
    Inherits BaseSearchBlock

    Sub New()
        MyBase.New(False)
    End Sub

#Region " Controls "

    Private WithEvents btnSelect As Common.Controls.SipSimpleButton

    Private txtInvOrg As Common.Controls.SipFlatTextBox
    Private invList As Common.Controls.SipExtendedView
    Private lblTip As System.Windows.Forms.Label
    Private lblCount As System.Windows.Forms.Label

    Private WithEvents optInvNorm As System.Windows.Forms.RadioButton
    Private WithEvents optInvOrg As System.Windows.Forms.RadioButton


#End Region

    Private meFormInv As FormAssInvX = Nothing

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()

        meTitleExpand = LngSelect.LocalisationDb.GetLng(828)
        meTitleCollapsed = meTitleExpand
        Title = meTitleExpand

        Me.lblTip.Text = LngSelect.LocalisationDb.GetLng(1856)

        Me.meHelpLinkKey = "G_Lnk_Help_SBInventor"
    End Sub


    Protected Overrides Sub SetSize(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)
        ' The inBigHeight argument is ignored and the expanded height is fixed at 140, enough for
        ' the 110 px list or text box placed at y=4.
        MyBase.SetSize(inSmallHeight, 140)
    End Sub


    Protected Overrides Sub CreateControls()

        Me.optInvNorm = Me.MakeCtrl(New System.Windows.Forms.RadioButton, "optInvNorm", New System.Drawing.Size(15, 15), New System.Drawing.Point(9, 6), 0)
        Me.optInvOrg = Me.MakeCtrl(New System.Windows.Forms.RadioButton, "optInvOrg", New System.Drawing.Size(105, 22), New System.Drawing.Point(9, 32), 1823)
        Me.lblTip = Me.MakeCtrl(New System.Windows.Forms.Label, "lblTib", New System.Drawing.Size(105, 85), New System.Drawing.Point(7, 56), 1856)

        Me.btnSelect = Me.MakeCtrl(New Common.Controls.SipSimpleButton, "btnSelect", New System.Drawing.Size(125, 20), New System.Drawing.Point(25, 4), 47)

        ' The grid and the text box share the same position and size, so only one of them is
        ' visible at a time.
        Me.invList = Me.MakeCtrl(New Common.Controls.SipExtendedView, "lstRes", New System.Drawing.Size(450, 110), New System.Drawing.Point(155, 4), 0)
        Me.lblCount = Me.MakeCtrl(New System.Windows.Forms.Label, "lstCount", New System.Drawing.Size(50, 12), New System.Drawing.Point(75, 100), 0)

        Me.lblCount.Text = "0"
        Me.lblCount.TextAlign = ContentAlignment.BottomRight
        Me.lblCount.AutoSize = True
        Me.lblCount.Visible = False

        ' Columns.Add returns the new column's index, which is used to size that single column to
        ' the full grid width; GetIdList later reads the cell by the name "invCol".
        Me.invList.Columns(Me.invList.Columns.Add("invCol", "Inventor")).Width = Me.invList.Width
        Me.invList.ColumnHeadersVisible = False
        Me.invList.ScrollBars = ScrollBars.Vertical
        Me.invList.AllowUserToDeleteRows = True
        Me.invList.RowHeight = 15
        Me.invList.ResizeColumn = 0

        Me.txtInvOrg = Me.MakeCtrl(New Common.Controls.SipFlatTextBox, "txtInvOrg", New System.Drawing.Size(450, 110), New System.Drawing.Point(155, 4), 0)

        Me.invList.Visible = False
        Me.txtInvOrg.Visible = True
        Me.optInvOrg.Checked = True


        'make same text as in firma selection
        Me.countTextDeEn = LngSelect.LocalisationDb.GetLng(1050) + ": "

        ' Setting Checked in code does not raise Click, so the handler is called directly to sync
        ' visibility and button state with text mode.
        Me.optInvOrg_Click(Nothing, Nothing)

        ' The count label is refreshed whenever the underlying row collection changes, but
        ' List_Changed keeps it visible only in list mode.
        AddHandler Me.invList.RowsOrg.CollectionChanged, AddressOf List_Changed
    End Sub

    Private countTextDeEn As String = ""

    Private Sub List_Changed(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        Me.lblCount.Visible = Me.optInvNorm.Checked
        Me.lblCount.Text = countTextDeEn + Me.invList.Rows.Count.ToString
        ' Places the label just left of the grid, with lblCountSpace as the gap, and aligns it to
        ' the grid's bottom edge.
        Me.lblCount.Left = Me.invList.Left - Me.lblCount.Width - Me.lblCountSpace
        Me.lblCount.Top = Me.invList.Bottom - Me.lblCount.Height
    End Sub

    Private Sub optInvNorm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optInvNorm.Click
        Me.btnSelect.Enabled = True
        Me.txtInvOrg.Visible = False
        Me.invList.Visible = True
        Me.lblCount.Visible = True

    End Sub

    Private Sub optInvOrg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optInvOrg.Click
        Me.btnSelect.Enabled = False
        Me.txtInvOrg.Visible = True
        Me.invList.Visible = False
        Me.lblCount.Visible = False

    End Sub

    Protected Overrides Sub AddControls()

        Me.AddControl(Me.optInvNorm)
        Me.AddControl(Me.optInvOrg)
        Me.AddControl(Me.btnSelect)
        Me.AddControl(Me.invList)
        Me.AddControl(Me.txtInvOrg)
        Me.AddControl(Me.lblCount)

    End Sub

    ''' <summary>
    ''' The current rows are handed to the dialog as key/name pairs. On OK the grid is rebuilt from
    ''' the dialog's result, with Id as the row key and Name as the only cell; on any other result
    ''' the grid is left untouched, and the dialog is disposed either way.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Dim lItm As IxsaLix.Types.KeyNameType
        Dim lInventorForm As FormAssInvX

        Dim lTxt(0) As Object

        Dim list As New List(Of IxsaLix.Types.KeyNameType)
        For Each lRow In Me.invList.Rows
            lItm = New IxsaLix.Types.KeyNameType
            lItm.Name = lRow.cells(0).value.ToString
            lItm.Id = lRow.key
            list.Add(lItm)
        Next

        lInventorForm = New FormAssInvX(FormAssInvX.WindowType.inv)
        lInventorForm.SetList(list)
        If lInventorForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.invList.Rows.Clear()

            Dim lRes As List(Of IxsaLix.Types.KeyNameType)

            lRes = lInventorForm.GetList

            For Each lAss In lRes
                lTxt(0) = lAss.Name
                Me.invList.Rows.Add(lAss.Id, lTxt)
            Next

        End If
        lInventorForm.Dispose()
    End Sub
    Public Overrides Function GetSearch() As SearchBase
        If optInvNorm.Checked = True Then
            Dim lSearch As New InventorSearch()

            ' The overload taking a list clears it first, so the search receives exactly the keys
            ' of the current rows.
            Me.GetIdList(lSearch.List)
            lSearch.FullFamily = Me.IncludeWholeFam

            Return lSearch

        Else
            Dim lSearch As New InventorTextSearch()

            lSearch.Text = txtInvOrg.Text
            lSearch.FullFamily = Me.IncludeWholeFam

            Return lSearch
        End If

    End Function
    Protected Overrides Sub MakeGlobXML(ByVal prs As DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        prs.xmlSrch.AddBrk(pos, "inv")
        'make attribs
        Dim node As Xml.XmlNode
        Dim attri, attr2 As Xml.XmlAttribute
        node = prs.xmlSrch.actNde
        ' The "type" attribute goes on the break node just created: "1" marks list mode and "2"
        ' marks text mode, which is what OpenSearch branches on.
        attri = node.OwnerDocument.CreateAttribute("type")
        node.Attributes.Append(attri)

        If optInvNorm.Checked = True Then
            attri.Value = "1"

            prs.xmlSrch.AddCol("invlst", 0, xmlSearch.compareType.xsIn)
            ' Two forms of the list are stored: "invlst" holds comma-separated keys for the query,
            ' and "invnamelst" holds key#name## pairs so the names can be restored; with makeShort
            ' only the first row is written.
            prs.xmlSrch.AddMoreAttribute("invlst", GetIdList(False, makeShort))
            prs.xmlSrch.AddMoreAttribute("invnamelst", GetIdList(True, makeShort))
            prs.xmlSrch.AddMoreAttribute("wholefam", IncludeWholeFamNum.ToString)

        Else
            attri.Value = "2"
            'make entry for bool
            If makeShort And txtInvOrg.Text.Trim.Length > 100 Then
                prs.CreateSrchXml(SBApplicant.GetShortText(txtInvOrg.Text), "inv", DownLoadCommon.Parse.SearchType.srchBool, CType(-1, xmlSearch.compareType), False)
            Else
                prs.CreateSrchXml(txtInvOrg.Text, "inv", DownLoadCommon.Parse.SearchType.srchBool, CType(-1, xmlSearch.compareType), False)
            End If

            attr2 = prs.xmlSrch.xDoc.CreateAttribute("wholefam")
            attr2.Value = IncludeWholeFamNum.ToString
            'set attribut to cnd node
            prs.xmlSrch.xDoc.FirstChild.FirstChild.FirstChild.FirstChild.Attributes.Append(attr2)

        End If

        prs.xmlSrch.CloseCol()
        prs.xmlSrch.CloseBrk()
    End Sub

    Private Sub GetIdList(ByVal lst As List(Of Integer))
        lst.Clear()
        For Each lRow As SipViewRow In Me.invList.Rows
            lst.Add(lRow.Key)
        Next

    End Sub
    ''' <summary>
    ''' Example: rows (12,"Smith") and (7,"A#B") give "12#Smith##7#A&amp;$35;B##" with names, or
    ''' ",12,7" without names, which is trimmed to "12,7"; any "#" inside a name is escaped so that
    ''' "##" only ever ends an entry, and an empty grid gives "".
    ''' </summary>
    Private Function GetIdList(ByVal inWithName As Boolean, ByVal makeShort As Boolean) As String
        Dim lNms As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim lAssIdList As String = ""

        For Each lRow As SipViewRow In Me.invList.Rows
            If inWithName = True Then
                lNms.Append(lRow.Key.ToString + "#" + lRow.Cells("invCol").Value.ToString.Replace("#", "&$35;") + "##")
            Else
                lNms.Append("," + lRow.Key.ToString)
            End If
            If makeShort Then Exit For
        Next
        lAssIdList = lNms.ToString

        'if there is the , at the first place remove it
        If lAssIdList.Length > 0 AndAlso lAssIdList.Trim.Substring(0, 1).Equals(",") Then
            lAssIdList = lAssIdList.Substring(1)
        End If

        Return lAssIdList
    End Function


    Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)
        'set invlist first, to optInvOrg_Click does not change data
        Me.OpenSearch(xDoc, isSearchTest)

    End Sub

    Private Sub OpenSearch(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)
        Dim lTxt(0) As Object

        Dim invVal As String
        Dim invList As Hashtable
        invVal = ""
        invList = Nothing

        Dim type As Integer = 1

        Dim xNde As System.Xml.XmlNode

        xNde = xDoc.FirstChild

        'get type (if present)
        If xNde.Attributes.GetNamedItem("type") IsNot Nothing Then
            type = CLng(xNde.Attributes.GetNamedItem("type").Value)
        End If

        ' A missing "wholefam" attribute leaves IncludeWholeFam as it was, and any value other
        ' than "1" clears it.
        If xNde.FirstChild.Attributes.GetNamedItem("wholefam") IsNot Nothing Then
            If xNde.FirstChild.Attributes.GetNamedItem("wholefam").Value.Equals("1") Then
                Me.IncludeWholeFam = True
            Else
                Me.IncludeWholeFam = False
            End If
        End If

        If type = 1 Then

            ' The Click handler is called explicitly because assigning Checked does not raise
            ' Click.
            Me.optInvNorm_Click(Nothing, Nothing)
            Me.optInvNorm.Checked = True

            Me.invList.Rows.Clear()
            ' List mode expects an "invnamelst" attribute; if it is absent, GetNamedItem returns
            ' Nothing and reading Value throws.
            invVal = xNde.FirstChild.Attributes.GetNamedItem("invnamelst").Value
            If invVal.Trim.Length > 0 Then
                ' The result is a Hashtable keyed by id, so the rows may not come back in the
                ' saved order.
                invList = GetInvListFromString(invVal, isSearchTest)

                For Each lINv As IxsaLix.Types.KeyNameType In invList.Values
                    lTxt(0) = lINv.Name
                    Me.invList.Rows.Add(lINv.Id, lTxt)

                    ' In a search test only the first inventor is loaded, matching the parser,
                    ' which also stops after one entry.
                    If isSearchTest Then Exit For
                Next
            End If

        Else
            Me.optInvOrg_Click(Nothing, Nothing)

            Me.optInvOrg.Checked = True
            Me.txtInvOrg.Text = SBApplicant.CreateTextFromNode(xNde.FirstChild)
        End If
    End Sub

    ''' <summary>
    ''' Appends rows to whatever the grid already holds, without clearing it, then switches to list
    ''' mode; passing Nothing only switches the mode.
    ''' </summary>
    Public Sub InitList(ByVal invLst As Dictionary(Of Integer, String))
        If Not invLst Is Nothing Then
            For Each lKey In invLst
                Me.invList.Rows.Add(lKey.Key, New Object() {lKey.Value})
            Next
        End If
        Me.optInvNorm_Click(Nothing, Nothing)
        Me.optInvNorm.Checked = True
    End Sub

    ''' <summary>
    ''' Trace of "12#Smith##7#A&amp;$35;B##": the first "#" is at index 2, giving id 12; "##" is
    ''' found at 8, so the name is "Smith" and scanning resumes at 10; the next entry gives id 7 and
    ''' name "A#B". Parsing stops when no "#" or closing "##" remains. A repeated id makes
    ''' Hashtable.Add throw, and a null or empty input returns Nothing.
    ''' </summary>
    Private Function GetInvListFromString(ByVal inStr As String, ByVal isSearchTest As Boolean) As Object
        Dim invLst As Hashtable
        Dim findPos As Integer
        Dim lastPos As Integer

        Dim invNme As String = ""

        Dim invId As Long
        Dim inv As IxsaLix.Types.KeyNameType

        invLst = New Hashtable
        findPos = 0
        lastPos = 0

        If Not inStr Is Nothing Then
            If inStr.Length <> 0 Then
                While findPos > -1
                    findPos = inStr.IndexOf("#", lastPos)

                    If findPos = -1 Then Exit While

                    invId = CLng(inStr.Substring(lastPos, findPos - lastPos))
                    lastPos = inStr.IndexOf("##", findPos + 1)
                    If lastPos = -1 Then Exit While
                    'ohne trennzeichen kopieren
                    findPos += 1
                    invNme = inStr.Substring(findPos, lastPos - findPos).Replace("&$35;", "#")
                    lastPos += 2

                    inv = New IxsaLix.Types.KeyNameType
                    inv.Id = invId
                    inv.Name = invNme

                    invLst.Add(invId, inv)

                    If isSearchTest Then Exit While
                End While
            Else
                invLst = Nothing
            End If
        Else
            invLst = Nothing
        End If
        Return invLst
    End Function

    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()

        ' Both controls use the same 162 px offset, so whichever one is visible fills the width to
        ' the right of the radio buttons.
        If Not Me.invList Is Nothing Then Me.invList.Width = Me.Width - 162
        If Not Me.txtInvOrg Is Nothing Then Me.txtInvOrg.Width = Me.Width - 162

    End Sub



    Protected Overrides Sub CheckIsValid()
        ' Failures are reported by throwing an exception with a localised message, which the
        ' caller is expected to show.
        If Me.optInvNorm.Checked Then
            If Me.invList.Rows.Count = 0 Then
                Throw New Exception(LngSelect.LocalisationDb.GetLng(2343))
            End If
        Else
            If Me.txtInvOrg.Text.Trim.Length = 0 Then
                Throw New Exception(LngSelect.LocalisationDb.GetLng(2343))
            End If

            'check bool
            Dim lPrs As DownLoadCommon.Parse = New DownLoadCommon.Parse()
            lPrs.CreateXmlEty("Cnd")
            lPrs.CreateSrchXml(Me.txtInvOrg.Text, "ass", DownLoadCommon.Parse.SearchType.srchBool, xmlSearch.compareType.xsDefault, True)

        End If


    End Sub

    Public Overrides Function CheckIsEmpty() As Boolean
        Return False
    End Function

    Public Overrides Sub ClearBlock()
        Me.txtInvOrg.Text = ""
        ' Both modes' data is cleared, but the selected mode stays as it was.
        Me.invList.Rows.Clear()
    End Sub

    Public Overrides Sub SetFocus()
        Me.txtInvOrg.Focus()
    End Sub

End Class
