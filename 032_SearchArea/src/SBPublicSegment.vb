' Provides a search block for building a condition on public segments, held as rows in a list
' keyed by segment id. Rows arrive from a WPF segment-selection window, from dragged search
' objects or segment ids, or from saved condition XML. They leave as XML attributes (`sgtlst`,
' `sgtnamelist`, `wholefam`) or as a `PublicSegmentSearch` id list. The `isSelWndOpen` flag ties
' the grid to the selection window: while the window is shown, dropped segments are also ticked in
' its tree.
Imports SearchArea.Common
Imports IxsaLix.Types
Imports VelneZa.SipClient
Imports System.Xml
Imports IxsaLix.Types.Search
Imports System.Windows.Forms
Imports Common.Diagnostics

Public Class SBPublicSegment
    Inherits SearchArea.BaseSearchBlock

    ' member variables
    Private WithEvents btnSelect As Common.Controls.SipSimpleButton
    Private lstSgtList As Common.Controls.SipExtendedView
    Private lblCount As Label
    ''' <summary>
    ''' Set when the selection window is shown and cleared when it is hidden; `OpenFromSegmentId`
    ''' reads it to decide whether to tick the tree as well.
    ''' </summary>
    Private isSelWndOpen As Boolean = False
    ''' <summary>
    ''' Localized count-label prefix with ": " appended, built once in `CreateControls` and reused
    ''' on every list change.
    ''' </summary>
    Dim countTextDeEn As String = ""

#Region "Block init"

    Public Sub New()
        MyBase.New(False)
    End Sub

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()
        meTitleExpand = LngSelect.LocalisationDb.GetLng(2836) '"Public Segment(s)"
        meTitleCollapsed = meTitleExpand
        Me.Title = meTitleExpand
        meHelpLinkKey = "G_Lnk_Help_SBPubSgt"
    End Sub

    Protected Overrides Sub SetSize(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)
        ' `inBigHeight` is ignored, so the expanded height is always 140 whatever the caller
        ' passes.
        MyBase.SetSize(inSmallHeight, 140)
    End Sub

    ''' <summary>
    ''' Left empty so no whole-family button is created; the whole-family flag is still written to
    ''' and read from the XML.
    ''' </summary>
    Protected Overrides Sub AddWholeFamButton()
        'do nothing here
    End Sub

    Protected Overrides Sub CreateControls()
        Me.btnSelect = Me.MakeCtrl(New Common.Controls.SipSimpleButton, "btnSelect", New Size(145, 20), New Point(7, 4), 47)
        Me.lstSgtList = Me.MakeCtrl(New Common.Controls.SipExtendedView, "lstRes", New Size(450, 110), New Point(155, 4), 0)
        Me.lblCount = Me.MakeCtrl(New Label, "lstCount", New Size(50, 12), New Point(75, 100), 0)

        lblCount.Text = "0"
        lblCount.TextAlign = ContentAlignment.BottomRight
        lblCount.AutoSize = True
        lblCount.Visible = False

        btnSelect.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        btnSelect.Font = New Font(btnSelect.Font.Name, 8.5F)

        ' `Columns.Add` returns the new column's index, which is used to set its width; the key
        ' "sgt" is what `MakeIdLists` reads the name cell by.
        Me.lstSgtList.Columns(Me.lstSgtList.Columns.Add("sgt", "Segment")).Width = 480

        Me.lstSgtList.ColumnHeadersVisible = False
        Me.lstSgtList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lstSgtList.AllowDrop = True
        lstSgtList.AllowUserToDeleteRows = True

        Me.lstSgtList.RowHeight = 15

        lstSgtList.ResizeColumn = 0

        countTextDeEn = LngSelect.LocalisationDb.GetLng(1050) & ": "

        AddHandler lstSgtList.DragEnter, New DragEventHandler(AddressOf List_DragEnter)
        AddHandler lstSgtList.DragDrop, New DragEventHandler(AddressOf List_DragDrop)

        ' Hooking the underlying row collection updates the count label on every add, clear or
        ' user deletion, not only on programmatic changes.
        AddHandler lstSgtList.RowsOrg.CollectionChanged, AddressOf List_Changed
    End Sub

    Private Sub List_Changed(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        lblCount.Visible = True
        lblCount.Text = countTextDeEn & lstSgtList.Rows.Count.ToString()
        ' Places the label to the left of the list, bottom-aligned with it, separated by
        ' `lblCountSpace`.
        lblCount.Left = lstSgtList.Left - lblCount.Width - lblCountSpace
        lblCount.Top = lstSgtList.Bottom - lblCount.Height
    End Sub

    ' add controls to control list
    Protected Overrides Sub AddControls()
        AddControl(btnSelect)
        AddControl(lstSgtList)
        AddControl(lblCount)
    End Sub

    ' open layout tree selection mask
    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click

        Dim selList As List(Of Long)
        selList = New List(Of Long)
        ' The keys of the current rows are passed to the tree so it opens with the segments
        ' already in the list checked.
        For Each rw As Common.Controls.SipViewRow In Me.lstSgtList.Rows
            selList.Add(rw.Key)
        Next

        If (MeGlob.Glob.ServerTreeList IsNot Nothing) Then
            Try
                ' Removing before adding keeps repeated clicks from attaching the handler more
                ' than once.
                RemoveHandler MeGlob.Glob.ServerTreeList.SelectionForm.IsVisibleChanged, AddressOf SelectionForm_VisibleChanged
                AddHandler MeGlob.Glob.ServerTreeList.SelectionForm.IsVisibleChanged, AddressOf SelectionForm_VisibleChanged
                Dim fSg As SIPServerTreeWPF.FormSegmentSelectionViewModel = TryCast(MeGlob.Glob.ServerTreeList.SelectionForm.DataContext, SIPServerTreeWPF.FormSegmentSelectionViewModel)
                If fSg IsNot Nothing Then
                    fSg.SetTreeCheck(selList.ToArray())
                    MeGlob.Glob.ServerTreeList.SelectionForm.Show()
                    isSelWndOpen = True
                End If
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs on both show and hide; the grid is replaced only when the view model reports `IsOk`,
    ''' and the handler detaches itself once the window is hidden.
    ''' </summary>
    Public Sub SelectionForm_VisibleChanged(ByVal sender As Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
        'fill list field
        Dim fSg As SIPServerTreeWPF.FormSegmentSelectionViewModel = TryCast(MeGlob.Glob.ServerTreeList.SelectionForm.DataContext, SIPServerTreeWPF.FormSegmentSelectionViewModel)
        If fSg IsNot Nothing AndAlso fSg.IsOk Then
            Dim checkedSg As List(Of SIPServerTreeWPF.SegmentViewModel) = fSg.GetCheckedSegments()
            ' Clearing before refilling makes the grid mirror the checked set exactly, so segments
            ' the user unticked in the tree disappear from the grid.
            lstSgtList.Rows.Clear()
            For Each chk As SIPServerTreeWPF.SegmentViewModel In checkedSg
                lstSgtList.Rows.Add(chk.Id, chk.SegmentModel.Name)
            Next
        End If
        If (Not MeGlob.Glob.ServerTreeList.SelectionForm.IsVisible) Then
            RemoveHandler MeGlob.Glob.ServerTreeList.SelectionForm.IsVisibleChanged, AddressOf SelectionForm_VisibleChanged
            isSelWndOpen = False
        End If
    End Sub

#End Region

#Region "Drop new text"

    Public Sub List_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

        ' Two drag formats are handled: a whole search object, whose segment conditions are merged
        ' in, or a single segment id with its name.
        If e.Data.GetDataPresent("searchObject") = True Then
            Dim dragObject As Object = e.Data.GetData("searchObject")
            Dim sgtLst As IxsaLix.Types.Search.FieldList
            Dim sObj As IxsaLix.Types.Search.Object = dragObject
            sgtLst = GetSgtFields(sObj)
            ' `GetSgtFields` serves only as a count check; each "sgt" field's condition XML is
            ' then opened, and `AddSgtRow` skips ids already listed.
            If sgtLst.Count > 0 Then
                For Each sField As IxsaLix.Types.Search.Field In sObj.fields.Values
                    If Me.GetTypeFromXML(sField.xmlCond).Trim.Equals("sgt") Then
                        OpenSearch(sField.xmlCond)
                    End If
                Next
            End If

        ElseIf e.Data.GetDataPresent("publicSegment") = True Then
            OpenFromSegmentId(CType(e.Data.GetData("publicSegment"), Long), CType(e.Data.GetData("publicSegmentName"), String))
        End If
    End Sub

    Public Sub List_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs)

        If e.Data.GetDataPresent("searchObject") = True Then
            e.Effect = DragDropEffects.All
        ElseIf e.Data.GetDataPresent("publicSegment") = True Then
            ' The same threshold as `OpenFromSegmentId`: ids below 100000000 show a no-drop
            ' cursor.
            Dim oId As Long = Convert.ToInt32(e.Data.GetData("publicSegment"))
            If oId >= 100000000 Then
                e.Effect = DragDropEffects.All
            Else
                e.Effect = DragDropEffects.None
            End If

        End If

    End Sub

    Public Sub OpenFromSegmentId(ByVal sgtId As Long, ByVal sgtName As String)
        ' Ids below 100000000 are ignored silently, so such drops add nothing.
        If (sgtId < 100000000) Then
            Return
        End If

        'Set checked field
        If (Me.isSelWndOpen) Then
            Dim fSg As SIPServerTreeWPF.FormSegmentSelectionViewModel = TryCast(MeGlob.Glob.ServerTreeList.SelectionForm.DataContext, SIPServerTreeWPF.FormSegmentSelectionViewModel)
            If fSg IsNot Nothing Then
                fSg.AddTreeCheck(sgtId)
            End If
        End If
        'Add to grid
        AddSgtRow(sgtId, sgtName)
    End Sub

#End Region

    ' get all sgt fields contained in search object
    Private Function GetSgtFields(ByVal sObj As IxsaLix.Types.Search.Object) As IxsaLix.Types.Search.FieldList
        Dim sgtLst As IxsaLix.Types.Search.FieldList
        sgtLst = New IxsaLix.Types.Search.FieldList

        If sObj IsNot Nothing Then
            For Each sField As IxsaLix.Types.Search.Field In sObj.fields.Values
                ' Matches fields whose condition root has `val` "sgt"; clones are keyed by field
                ' position.
                If Me.GetTypeFromXML(sField.xmlCond).Trim.Equals("sgt") Then
                    sgtLst.Add(sField.pos, sField.Clone)
                End If
            Next
        End If

        Return sgtLst
    End Function

    ' get tye from xml code
    Private Function GetTypeFromXML(ByVal inXML As String) As String
        Dim ret As String
        ret = ""
        Try
            Dim xn As XmlDocument

            xn = New XmlDocument
            xn.LoadXml(inXML)
            ' Reads the `val` attribute of the document's first node; malformed XML or a missing
            ' attribute is reported and yields "", so the field is not treated as a segment
            ' condition.
            ret = xn.FirstChild.Attributes("val").Value

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            ret = ""
        End Try

        Return ret
    End Function

#Region "xml expand/condense"

    ' create condense xml
    Protected Overrides Sub MakeGlobXML(ByVal prs As SearchArea.DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        ' `makeShort` is ignored; the block always writes its condensed form.
        Me.MakeCondXML(prs, pos)
    End Sub

    Public Overrides Function GetSearch() As SearchBase
        Dim sea As PublicSegmentSearch
        sea = New PublicSegmentSearch
        ' `GetList` clears the target list and fills it with the row keys narrowed to Integer.
        Me.GetList(sea.SgtLst)
        sea.FullFamily = Me.IncludeWholeFam

        Return sea
    End Function

    ' create condense xml
    Private Sub MakeCondXML(ByVal prs As SearchArea.DownLoadCommon.Parse, ByVal pos As Integer)
        Dim sgtLst As String = ""
        Dim sgtNameLst As String = ""

        Me.MakeIdLists(sgtLst, sgtNameLst)
        ' The whole-family flag is written as its numeric form, which `OpenSearch` later compares
        ' against "1".
        CreateSearchXML(prs, pos, sgtLst, sgtNameLst, Me.IncludeWholeFamNum)
    End Sub

    Public Shared Function CreateXml(ByVal sgtLst As String, ByVal sgtNameLst As String, ByVal withFam As Long) As String
        Dim prs As SearchArea.DownLoadCommon.Parse = New SearchArea.DownLoadCommon.Parse
        ' Creates a "Cnd" root so the standalone XML has the same shape as block output, with the
        ' condition at position 0.
        prs.CreateXmlEty("Cnd")
        CreateSearchXML(prs, 0, sgtLst, sgtNameLst, CInt(withFam))
        Return prs.GetSource
    End Function

    ' create xml
    Public Shared Sub CreateSearchXML(ByVal prs As SearchArea.DownLoadCommon.Parse, ByVal pos As Long, ByVal sgtLst As String, ByVal sgtNameLst As String, ByVal ifam As Integer)

        ' Writes an "sgt" bracket holding one "insgt" column with an In comparison; segment ids,
        ' names and the whole-family flag travel as attributes on that column.
        prs.xmlSrch.AddBrk(pos, "sgt")
        prs.xmlSrch.AddCol("insgt", 0, xmlSearch.compareType.xsIn)
        prs.xmlSrch.AddMoreAttribute("sgtlst", sgtLst)
        prs.xmlSrch.AddMoreAttribute("sgtnamelist", sgtNameLst)
        prs.xmlSrch.AddMoreAttribute("wholefam", ifam.ToString)
        prs.xmlSrch.CloseCol()
        prs.xmlSrch.CloseBrk()

    End Sub

    ' create id list for saving
    Private Sub MakeIdLists(ByRef outIdLst As String, ByRef outNameLst As String)
        ' Ids are concatenated without separators, which `GetSgtListFromString` reads back in
        ' 9-character chunks; e.g. rows 100000001 and 100000002 give "100000001100000002". Rows
        ' with a key of 0 or less are skipped.
        outIdLst = ""
        outNameLst = ""
        For Each rw As Common.Controls.SipViewRow In Me.lstSgtList.Rows
            If rw.Key > 0 Then
                outIdLst &= rw.Key.ToString
                ' Each entry becomes "id#name##"; removing "#" from names keeps the single and
                ' double delimiters unambiguous when parsing.
                outNameLst = outNameLst & rw.Key.ToString & "#" & rw.Cells("sgt").Value.ToString.Replace("#", "") & "##"
            End If
        Next
    End Sub

    ' get list of selected segment ids
    Private Sub GetList(ByVal SgtLst As List(Of Integer))
        SgtLst.Clear()

        For Each rw As Common.Controls.SipViewRow In Me.lstSgtList.Rows
            If rw.Key > 0 Then
                SgtLst.Add(CInt(rw.Key))
            End If
        Next
    End Sub

#End Region

#Region "open xml"

    Protected Overrides Sub OpenGlobal(ByVal xDoc As XmlDocument, ByVal isSearchTest As Boolean)
        Me.OpenSearch(xDoc)
    End Sub

    ' open xml document
    Private Sub OpenSearch(ByVal xmlStr As String)
        Dim xDoc As XmlDocument
        xDoc = New XmlDocument
        xDoc.LoadXml(xmlStr)
        Me.OpenSearch(xDoc)
    End Sub

    ' open xml document
    Private Sub OpenSearch(ByVal xDoc As XmlDocument)
        Dim xNodeRet As XmlNode
        Dim sgtIdList As String
        Dim sgtNameList As String
        sgtIdList = ""
        sgtNameList = ""

        ' Expects the condition node to be the root's first child; `wholefam` "1" sets the flag,
        ' any other value clears it, and a missing attribute leaves it unchanged.
        xNodeRet = xDoc.FirstChild.FirstChild
        If xNodeRet.Attributes.GetNamedItem("wholefam") IsNot Nothing Then
            If xNodeRet.Attributes.GetNamedItem("wholefam").Value.Equals("1") Then
                Me.IncludeWholeFam = True
            Else
                Me.IncludeWholeFam = False
            End If
        End If

        If xNodeRet.Attributes("sgtnamelist") IsNot Nothing Then
            sgtNameList = xNodeRet.Attributes("sgtnamelist").Value
        End If
        If xNodeRet.Attributes("sgtlst") IsNot Nothing Then
            sgtIdList = xNodeRet.Attributes("sgtlst").Value
        End If
        Dim sLst As Dictionary(Of Int64, TypeSgt)

        ' Rows are added to whatever the grid already holds; duplicates are filtered by
        ' `AddSgtRow`, not by clearing first.
        sLst = Me.GetSgtListFromString(sgtIdList, sgtNameList)
        For Each regT As TypeSgt In sLst.Values
            AddSgtRow(regT.Id, regT.Text)
        Next
    End Sub

    Private Sub AddSgtRow(ByVal sgtId As Long, ByVal sgtName As String)
        If (sgtName Is Nothing) Then
            sgtName = ""
        End If
        ' Row keys are segment ids, so an id already listed keeps its existing name; a Nothing
        ' name is stored as "".
        If Not Me.lstSgtList.Rows.ContainsKey(sgtId) Then
            Me.lstSgtList.Rows.Add(sgtId, sgtName)
        End If
    End Sub

#End Region

#Region "get value list from string"

    ' get list of sgtIds and Names from string
    Private Function GetSgtListFromString(ByVal sgtLstStr As String, ByVal sgtNameListStr As String) As Dictionary(Of Int64, TypeSgt)
        Dim pos As Integer
        Dim pos1 As Integer
        Dim ident As Int64
        Dim nam As String
        Dim tSgt As TypeSgt
        Dim ret As Dictionary(Of Int64, TypeSgt)

        ret = New Dictionary(Of Int64, TypeSgt)
        pos = 0
        pos1 = 0

        nam = ""
        If sgtLstStr IsNot Nothing AndAlso sgtLstStr.Length <> 0 Then
            ' A comma-separated list accepts ids of any length; otherwise the string is taken as
            ' fixed 9-digit ids with no separators.
            If sgtLstStr.Contains(",") Then
                Dim strAry As String() = sgtLstStr.Split(","c)
                For Each it As String In strAry
                    If it.Trim.Length > 0 Then
                        tSgt = New TypeSgt
                        tSgt.Id = CType(it, Int64)
                        If Not ret.ContainsKey(tSgt.Id) Then
                            ret.Add(tSgt.Id, tSgt)
                        End If
                    End If
                Next
            Else
                ' The loop runs to `Length` inclusive so the final chunk is read; for 18
                ' characters, i=9 reads characters 0–8 and i=18 reads 9–17. Trailing characters
                ' that do not fill a chunk are ignored.
                For i As Integer = 0 To sgtLstStr.Length
                    If ((i Mod 9) = 0) And i > 0 Then
                        ident = Convert.ToInt64(sgtLstStr.Substring(i - 9, 9))
                        If Not ret.ContainsKey(ident) Then
                            tSgt = New TypeSgt
                            tSgt.Id = ident
                            ret.Add(ident, tSgt)
                        End If
                    End If
                Next
            End If
        End If
        If sgtNameListStr IsNot Nothing AndAlso sgtNameListStr.Length <> 0 Then
            ' Walks "id#name##" entries: for "100000001#North##100000002#South##", the first pass
            ' finds # at 9, giving id 100000001. The ## is found at 15, giving name "North", and
            ' pos1 moves to 17. The next pass yields 100000002/"South", and the third finds no #
            ' and exits.
            While pos > -1
                pos = sgtNameListStr.IndexOf("#", pos1)
                If pos = -1 Then
                    Exit While
                End If
                ident = CLng(sgtNameListStr.Substring(pos1, pos - pos1))
                pos1 = sgtNameListStr.IndexOf("##", pos + 1)
                If pos1 = -1 Then
                    Exit While
                End If
                pos = pos + 1
                nam = sgtNameListStr.Substring(pos, pos1 - pos)
                pos1 = pos1 + 2
                ' Names whose id is not in the id list are skipped.
                If ret.ContainsKey(ident) Then
                    tSgt = ret(ident)
                    tSgt.Text = nam
                End If
            End While
        End If
        Return ret
    End Function

#End Region

    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()

        If lstSgtList IsNot Nothing Then
            ' The list starts at x=155, so width minus 162 leaves a 7-pixel margin on the right,
            ' matching the button's left offset.
            lstSgtList.Width = Me.Width - 162
        End If
    End Sub

    Protected Overrides Sub CheckIsValid()
        ' An empty list fails validation with a localized message.
        If lstSgtList.Rows.Count = 0 Then
            Throw New Exception(LngSelect.LocalisationDb.GetLng(2351)) '"Public Segment needs to be filled"
        End If
    End Sub

    Public Overrides Function CheckIsEmpty() As Boolean
        ' Always False, so this block never reports itself as empty, even with no rows.
        Return False
    End Function

    Public Overrides Sub ClearBlock()
        ' Clearing rows also refreshes the count label through `List_Changed`.
        Me.lstSgtList.Rows.Clear()
    End Sub

End Class
