' Provides a free-text comment search block, where a radio pair chooses whether the text is
' matched against the cmt or the netCmt column. MakeCondXML writes the text and choice to an XML
' condition, and OpenSearch reads them back from a saved one. GetSearch turns them into a
' CommentSearch after CheckIsValid has rejected blank text.
Imports SearchArea.Common
Imports INavOptions

Public Class SBComment
    Inherits BaseSearchBlock

    Private optLcl As RadioButton
    Private optNet As RadioButton
    Private txtCmt As Common.Controls.SipFlatTextBox
    Private lblTip As Label

    Public Sub New()
        MyBase.New(False)
    End Sub
    Public Overrides Sub InitBlock()
        MyBase.InitBlock()

        meTitleExpand = LngSelect.LocalisationDb.GetLng(66)
        meTitleCollapsed = meTitleExpand
        Title = meTitleExpand

    End Sub
    Protected Overrides Sub SetSize(inSmallHeight As Integer, inBigHeight As Integer)
        ' The expanded height is fixed at 140, which fits the 90-high text box placed at y 23.
        MyBase.SetSize(inSmallHeight, 140)
    End Sub
    Protected Overrides Sub CreateControls()

        optLcl = MakeCtrl(New RadioButton, "optLcl", New Size(70, 20), New Point(12, 3), 3)
        optNet = MakeCtrl(New RadioButton, "optNet", New Size(50, 20), New Point(82, 3), 1841)

        txtCmt = MakeCtrl(New Common.Controls.SipFlatTextBox, "txtCmt", New Size(500, 90), New Point(7, 23), 0)

        ' The tip label sits at x 180, to the right of the second radio button, which ends at x
        ' 132.
        lblTip = MakeCtrl(New Label, "lblTip", New Size(200, 20), New Point(180, 3), 1842)

        optLcl.Checked = True
    End Sub

    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()

        ' Width minus 14 keeps a 7-pixel margin on each side of the text box, which starts at x 7.
        If txtCmt IsNot Nothing Then txtCmt.Width = Me.Width - 14
    End Sub

    Protected Overrides Sub AddControls()
        AddControl(optLcl)
        AddControl(optNet)
        AddControl(lblTip)
        AddControl(txtCmt)
    End Sub

#Region "Xml Export/import"
    Protected Overrides Sub MakeGlobXML(ByVal prs As SearchArea.DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        MakeCondXML(prs, pos)
    End Sub
    Protected Overrides Sub OpenGlobal(xDoc As System.Xml.XmlDocument, isSearchTest As Boolean)
        OpenSearch(xDoc)
    End Sub

    Private Sub OpenSearch(ByVal xDoc As System.Xml.XmlDocument)
        Dim node As System.Xml.XmlNode
        Dim val As String
        Dim cmnt As String

        val = ""
        cmnt = ""

        ' Expects the root's first child to hold the column name in its val attribute and its own
        ' first child to hold the comment text in val. A missing node or attribute raises an
        ' exception.
        node = xDoc.FirstChild.FirstChild

        Dim textNode As System.Xml.XmlNode = node.FirstChild

        val = node.Attributes.GetNamedItem("val").Value

        cmnt = textNode.Attributes.GetNamedItem("val").Value


        ' Names are compared trimmed and lower-cased, so "netCmt" as written by MakeCondXML
        ' matches. Any other name keeps the current choice.
        If val.Trim.ToLower.Equals("netcmt") Then
            optNet.Checked = True
        ElseIf val.Trim.ToLower.Equals("cmt") Then
            optLcl.Checked = True
        End If

        txtCmt.Text = cmnt

    End Sub
    Private Sub MakeCondXML(ByVal prs As SearchArea.DownLoadCommon.Parse, ByVal pos As Integer)
        Dim colNam As String = ""

        If optLcl.Checked = True Then
            colNam = "cmt"
        Else
            colNam = "netCmt"
        End If

        prs.xmlSrch.AddBrk(pos, "cmt")
        ' The text goes through the easy search type with a like comparison, against the column
        ' chosen by the radio buttons.
        prs.CreateSrchXml(txtCmt.Text, colNam, SearchArea.DownLoadCommon.Parse.SearchType.srchEasy, xmlSearch.compareType.xsLike, True)
        prs.xmlSrch.CloseBrk()

    End Sub
#End Region

    Protected Overrides Sub CheckIsValid()

        If txtCmt.Text.Trim.Length = 0 Then
            Throw New Exception(LngSelect.LocalisationDb.GetLng(2340))
        End If

    End Sub
    Public Overrides Function CheckIsEmpty() As Boolean
        Return False

    End Function

    Public Overrides Sub SetFocus()
        ' this will make UserContrtol focused
        txtCmt.Focus()
    End Sub

    Public Overrides Sub ClearBlock()

    End Sub

    Public Overrides Function GetSearch() As SearchBase
        ' Blank or whitespace-only text throws here, before any search object is built.
        CheckIsValid()
        Dim srch As New CommentSearch()
        srch.Text = txtCmt.Text
        srch.FullFamily = IncludeWholeFam
        Return srch
    End Function
End Class
