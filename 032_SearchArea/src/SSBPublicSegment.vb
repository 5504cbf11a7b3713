' Keeps a list of public segments, keyed by segment Id, as one simple search condition. Rows come
' from three places: the shared selection window opened by the button, drag-and-drop of a segment
' or a saved search object, and saved condition XML. MakeIdLists and CreateSearchXML write the
' rows out as attributes, and OpenSearch with GetSgtListFromString reads those attributes back in.
' Writer and reader must therefore keep the same formats: Ids joined with no separator, and names
' as "id#name##". isSelWndOpen is shared between the button handler, the visibility handler and
' OpenFromSegmentId, so that drops made while the window is open also check the segment in its
' tree.
Imports SearchArea.Common
Imports SearchArea.BaseSimpleSearchBlock
Imports Common.Controls
Imports LngSelect
Imports Common.Diagnostics
Imports SIPServerTreeWPF

''' <summary>
''' Each row key is the segment Id and the single "sgt" cell holds its display name. AddSgtRow keeps
''' keys unique.
''' </summary>
Public Class SSBPublicSegment
    Inherits BaseSimpleSearchBlock

    Private WithEvents btnSelect As SipSimpleButton
    Private lstSgtList As SipExtendedView
    Private lblCount As Windows.Forms.Label
    ''' <summary>
    ''' Set just before the modal selection window is shown and cleared when it hides.
    ''' OpenFromSegmentId reads it to decide whether to also check a dropped segment in that window.
    ''' </summary>
    Private isSelWndOpen As Boolean = False
    ''' <summary>
    ''' Localized prefix for the count label, filled once in CreateControls before any row change
    ''' can fire List_Changed.
    ''' </summary>
    Private countTextDeEn As String = ""

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()
        ' The expanded and collapsed titles are the same localized text. Only the Title property
        ' gets the "Simple" prefix.
        meTitleExpand = LocalisationDb.GetLng(2836)
        meTitleCollapsed = meTitleExpand
        Title = "Simple" + meTitleExpand
        lblTitle.Text = meTitleExpand
        lblImg.Image = My.Resources.SimpleFolder
        meHelpLinkKey = "G_Lnk_Help_SBPubSgt"
    End Sub

    Protected Overrides Sub CreateControls()
        btnSelect = MakeCtrl(New SipSimpleButton, "btnSelect", New System.Drawing.Size(140, 20), New System.Drawing.Point(10, 26), 47)
        lstSgtList = MakeCtrl(New SipExtendedView, "lstRes", New System.Drawing.Size(450, 50), New System.Drawing.Point(155, 28), 0)
        lblCount = MakeCtrl(New System.Windows.Forms.Label, "lstCount", New System.Drawing.Size(50, 12), New System.Drawing.Point(75, 60), 0)
        lblCount.Text = "0"
        lblCount.TextAlign = ContentAlignment.BottomRight
        lblCount.AutoSize = True
        lblCount.Visible = False
        btnSelect.TextAlign = SipSimpleButton.SipButtonTextAlign.left
        btnSelect.Font = New Font(btnSelect.Font.Name, 8.5F)
        With lstSgtList
            .Columns(.Columns.Add("sgt", "Segment")).Width = 480
            .ColumnHeadersVisible = False
            .ScrollBars = Windows.Forms.ScrollBars.Vertical
            .AllowDrop = True
            .AllowUserToDeleteRows = True
            .RowHeight = 15
            .ResizeColumn = 0
            countTextDeEn = LocalisationDb.GetLng(1050) + ": "
            AddHandler .DragEnter, AddressOf List_DragEnter
            AddHandler .DragDrop, AddressOf List_DragDrop
            ' Every change to the underlying row collection refreshes the count label, so the
            ' label first appears on the first change.
            AddHandler .RowsOrg.CollectionChanged, AddressOf List_Changed
        End With
    End Sub

    Private Sub List_Changed(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        lblCount.Visible = True
        ' Worked example: with three rows the label reads the localized prefix followed by "3".
        lblCount.Text = countTextDeEn + lstSgtList.Rows.Count.ToString
        ' The label sits 3 pixels to the left of the list, with its bottom aligned to the list's
        ' bottom. With AutoSize on, Width is the measured text width.
        lblCount.Left = lstSgtList.Left - lblCount.Width - 3
        lblCount.Top = lstSgtList.Bottom - lblCount.Height
    End Sub

    Protected Overrides Sub AddControls()
        AddControl(btnSelect)
        AddControl(lstSgtList)
        AddControl(lblCount)
    End Sub

    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' The current row keys are passed to the selection window so it opens with those segments
        ' already checked.
        Dim selList As New List(Of Long)
        For Each sRow As Common.Controls.SipViewRow In lstSgtList.Rows
            'Fill Vm
            selList.Add(sRow.Key)
        Next sRow
        If (Not MeGlob.Glob.ServerTreeList Is Nothing) Then
            ' Removing the handler before adding it leaves exactly one subscription, even after
            ' repeated clicks.
            RemoveHandler MeGlob.Glob.ServerTreeList.SelectionForm.IsVisibleChanged, AddressOf SelectionForm_VisibleChanged
            AddHandler MeGlob.Glob.ServerTreeList.SelectionForm.IsVisibleChanged, AddressOf SelectionForm_VisibleChanged
            Dim segSelVm As FormSegmentSelectionViewModel
            segSelVm = TryCast(MeGlob.Glob.ServerTreeList.SelectionForm.DataContext, FormSegmentSelectionViewModel)
            If Not segSelVm Is Nothing Then
                segSelVm.SetTreeCheck(selList.ToArray)
                ' The flag is set before ShowDialog because ShowDialog blocks until the window
                ' closes. Drops that happen meanwhile must see the window as open.
                isSelWndOpen = True
                MeGlob.Glob.ServerTreeList.SelectionForm.ShowDialog()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on both show and hide. Whenever the view model reports IsOk, the list is replaced with
    ''' the window's checked segments, not merged with them.
    ''' </summary>
    Sub SelectionForm_VisibleChanged(ByVal sender As Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
        Dim segSelVm As FormSegmentSelectionViewModel
        segSelVm = TryCast(MeGlob.Glob.ServerTreeList.SelectionForm.DataContext, FormSegmentSelectionViewModel)
        If Not segSelVm Is Nothing Then
            If segSelVm.IsOk Then
                'get CheckedSegements()
                Dim sgtList As List(Of SegmentViewModel)
                sgtList = segSelVm.GetCheckedSegments
                lstSgtList.Rows.Clear()
                For Each sgt As SegmentViewModel In sgtList
                    lstSgtList.Rows.Add(sgt.Id, sgt.SegmentModel.Name)
                Next
            End If
        End If
        ' Only the hide transition ends the session: the handler is detached and the flag is
        ' cleared, so the next click starts fresh.
        If MeGlob.Glob.ServerTreeList.SelectionForm.IsVisible Then
            'Nothing changed
        Else
            RemoveHandler MeGlob.Glob.ServerTreeList.SelectionForm.IsVisibleChanged, AddressOf SelectionForm_VisibleChanged
            isSelWndOpen = False
        End If
    End Sub

    ''' <summary>
    ''' A search object adds the segments of every "sgt" field it holds, one OpenSearch call per
    ''' field. Rows are merged and duplicates are skipped in AddSgtRow. A public segment arrives as
    ''' an Id plus a separate name entry.
    ''' </summary>
    Public Sub List_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        'Here Segment or Search Object will be dropped
        If e.Data.GetDataPresent("searchObject") Then
            Dim sObj As IxsaLix.Types.Search.Object
            sObj = e.Data.GetData("searchObject")
            Dim sgtFieldList As IxsaLix.Types.Search.FieldList
            sgtFieldList = GetSgtFields(sObj)
            If sgtFieldList.Count > 0 Then
                For Each fld As IxsaLix.Types.Search.Field In sgtFieldList.Values
                    OpenSearch(fld.xmlCond)
                Next
            End If
        ElseIf e.Data.GetDataPresent("publicSegment") Then
            OpenFromSegmentId(e.Data.GetData("publicSegment"), e.Data.GetData("publicSegmentName"))
        End If
    End Sub


    Public Sub List_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' Search objects are always accepted. Segment drops are accepted only from 100000000
        ' upward, the same threshold that OpenFromSegmentId applies, so a refused drop never
        ' reaches it.
        If e.Data.GetDataPresent("searchObject") Then
            e.Effect = DragDropEffects.All
        ElseIf e.Data.GetDataPresent("publicSegment") Then
            Dim publicSegmentId As Long = Convert.ToInt32(e.Data.GetData("publicSegment"))
            If publicSegmentId >= 100000000 Then
                e.Effect = DragDropEffects.All
            Else
                e.Effect = DragDropEffects.None
            End If
        End If
    End Sub

    ''' <summary>
    ''' sgtId must match publicSegment, else it will fail silently; no error message.
    ''' </summary>
    ''' <param name="sgtId">The segment Id. Identifier for the public segment. The public segment Id is used to decide if it is a public segment (Id not less than 100000000).</param>
    ''' <param name="sgtName">The name of the public segment.</param>
    Public Sub OpenFromSegmentId(ByVal sgtId As Int64, ByVal sgtName As String)
        ' Ids below the threshold are ignored with no message. Accepted Ids go to the list even
        ' when the selection window is closed.
        If sgtId >= 100000000L Then
            If (Me.isSelWndOpen = True) Then
                Dim segSelVm As FormSegmentSelectionViewModel
                segSelVm = TryCast(MeGlob.Glob.ServerTreeList.SelectionForm.DataContext, FormSegmentSelectionViewModel)
                If segSelVm IsNot Nothing Then
                    segSelVm.AddTreeCheck(sgtId)
                End If
            End If
            AddSgtRow(sgtId, sgtName)
        End If
    End Sub

    ''' <summary>
    ''' A field is kept when the "val" attribute of its condition's first node is "sgt". Kept fields
    ''' are cloned under their original position key. A null object gives an empty list.
    ''' </summary>
    Private Function GetSgtFields(ByVal sObj As IxsaLix.Types.Search.Object) As IxsaLix.Types.Search.FieldList
        Dim fldLst As New IxsaLix.Types.Search.FieldList
        If Not sObj Is Nothing Then
            For Each sFld As IxsaLix.Types.Search.Field In sObj.fields.Values
                Dim fldName As String = ""
                fldName = GetTypeFromXML(sFld.xmlCond)
                If fldName.Trim.Equals("sgt") Then
                    fldLst.Add(sFld.pos, sFld.Clone)
                End If
            Next
        End If
        Return fldLst
    End Function

    ''' <summary>
    ''' Any parse failure, or a first node without "val", is reported and yields "". The caller then
    ''' treats the field as not a segment field.
    ''' </summary>
    Private Function GetTypeFromXML(ByVal inXML As String) As String
        Dim outType As String = ""
        Try
            Dim xDoc As New Xml.XmlDocument
            xDoc.XmlResolver = Nothing
            xDoc.LoadXml(inXML)
            outType = xDoc.FirstChild.Attributes("val").Value
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            outType = ""
        End Try
        Return outType
    End Function

    ''' <summary>
    ''' The makeShort flag has no effect here. Long and short output are identical.
    ''' </summary>
    Protected Overrides Sub MakeGlobXML(ByVal prs As DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        MakeCondXML(prs, pos)
    End Sub

    Private Sub MakeCondXML(ByVal prs As DownLoadCommon.Parse, ByVal pos As Integer)
        Dim sgtLst As String = ""
        Dim sgtNameLst As String = ""
        MakeIdLists(sgtLst, sgtNameLst)
        CreateSearchXML(prs, pos, sgtLst, sgtNameLst, IncludeWholeFam)
    End Sub

    ''' <summary>
    ''' Uses the same filter as MakeIdLists: rows whose key is not positive are left out.
    ''' </summary>
    Public Overrides Function GetSearch() As SearchBase
        Dim pSearch As PublicSegmentSearch = New PublicSegmentSearch()
        For Each sRow As Common.Controls.SipViewRow In lstSgtList.Rows
            If (sRow.Key > 0) Then
                pSearch.SgtLst.Add(CInt(sRow.Key.ToString()))
            End If
        Next
        pSearch.FullFamily = IncludeWholeFam
        Return pSearch
    End Function

    ''' <summary>
    ''' Builds a standalone condition under a new "Cnd" entity at position 0. Any non-zero withFam
    ''' turns the whole-family flag on.
    ''' </summary>
    Public Shared Function CreateXml(ByVal sgtLst As String, ByVal sgtNameLst As String, ByVal withFam As Int64) As String
        Dim prs As New SearchArea.DownLoadCommon.Parse
        prs.CreateXmlEty("Cnd")
        SSBPublicSegment.CreateSearchXML(prs, 0, sgtLst, sgtNameLst, withFam <> 0)
        Return prs.GetSource
    End Function

    ''' <summary>
    ''' Writes one "sgt" break holding an "insgt" in-comparison column. The segment data travels
    ''' only in the three extra attributes, which OpenSearch reads back. wholefam is written as "1"
    ''' or "0".
    ''' </summary>
    Public Shared Sub CreateSearchXML(ByVal prs As DownLoadCommon.Parse, ByVal pos As Long, ByVal sgtLst As String, ByVal sgtNameLst As String, ByVal fam As Boolean)
        Dim include As Integer = 0
        If (fam) Then
            include = 1
        End If
        prs.xmlSrch.AddBrk(pos, "sgt")
        prs.xmlSrch.AddCol("insgt", 0L, xmlSearch.compareType.xsIn)
        prs.xmlSrch.AddMoreAttribute("sgtlst", sgtLst)
        prs.xmlSrch.AddMoreAttribute("sgtnamelist", sgtNameLst)
        prs.xmlSrch.AddMoreAttribute("wholefam", include.ToString)
        prs.xmlSrch.CloseCol()
        prs.xmlSrch.CloseBrk()
    End Sub

    ''' <summary>
    ''' Worked example: rows 100000001 "North" and 100000002 "South" give the Id list
    ''' "100000001100000002" and the name list "100000001#North##100000002#South##".
    ''' </summary>
    Private Sub MakeIdLists(ByRef outIdLst As String, ByRef outNameLst As String)
        outIdLst = ""
        outNameLst = ""
        For Each sRow As Common.Controls.SipViewRow In lstSgtList.Rows
            If (sRow.Key > 0) Then
                outIdLst += sRow.Key.ToString
                outNameLst += sRow.Key.ToString + "#" + sRow.Cells("sgt").Value + "##"
            End If
        Next sRow
    End Sub

    Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)
        OpenSearch(xDoc)
    End Sub

    Private Sub OpenSearch(ByVal xmlStr As String)
        Dim xDoc As New Xml.XmlDocument
        xDoc.XmlResolver = Nothing
        xDoc.LoadXml(xmlStr)
        OpenSearch(xDoc)
    End Sub

    Private Sub OpenSearch(ByVal xDoc As System.Xml.XmlDocument)
        Dim sgtLstStr As String = ""
        Dim sgtNameListStr As String = ""
        ' The attributes are read from the first child of the document's first node, where
        ' CreateSearchXML puts its column.
        Dim nod As Xml.XmlNode = xDoc.ChildNodes.Item(0).FirstChild
        ' When wholefam is absent, the current IncludeWholeFam setting is left as it is.
        If Not nod.Attributes.GetNamedItem("wholefam") Is Nothing Then
            If nod.Attributes.GetNamedItem("wholefam").Value.Equals("1") Then
                IncludeWholeFam = True
            Else
                IncludeWholeFam = False
            End If
        End If

        If Not nod.Attributes("sgtnamelist") Is Nothing Then
            sgtNameListStr = nod.Attributes("sgtnamelist").Value
        End If

        If Not nod.Attributes("sgtlst") Is Nothing Then
            sgtLstStr = nod.Attributes("sgtlst").Value
        End If

        Dim sgtList As Dictionary(Of Int64, TypeSgt)
        ' A missing attribute leaves its string empty. No Ids then means no rows, whatever names
        ' are present.
        sgtList = GetSgtListFromString(sgtLstStr, sgtNameListStr)
        For Each sgtVal As TypeSgt In sgtList.Values
            AddSgtRow(sgtVal.Id, sgtVal.Text)
        Next
    End Sub

    Private Sub AddSgtRow(ByVal sgtId As Int64, ByVal sgtName As String)
        ' Duplicate Ids are dropped, so the first name seen for an Id wins.
        If Not lstSgtList.Rows.ContainsKey(sgtId) Then
            lstSgtList.Rows.Add(sgtId, sgtName)
        End If
    End Sub

    Private Function GetSgtListFromString(ByVal sgtLstStr As String, ByVal sgtNameListStr As String) As Dictionary(Of Int64, TypeSgt)
        Dim lst As New Dictionary(Of Int64, TypeSgt)
        Dim nextEnt As Integer = 0
        Dim nextEnd As Integer = 0
        Dim sgt As TypeSgt
        Dim sgtId As Int64
        Dim sgtN As String = ""
        If Not sgtLstStr Is Nothing AndAlso sgtLstStr.Length <> 0 Then
            ' A comma list is split, blank entries are skipped and repeated Ids are kept once.
            ' Without commas, the string is read as back-to-back 9-character Ids.
            If sgtLstStr.Contains(",") Then
                Dim splitArr() As String = sgtLstStr.Split(","c)
                For Each idStr As String In splitArr
                    If (idStr.Trim.Length > 0) Then
                        sgt = New TypeSgt
                        sgt.Id = idStr
                        If Not lst.ContainsKey(sgt.Id) Then
                            lst.Add(sgt.Id, sgt)
                        End If
                    End If
                Next
            Else

                ' The loop runs to Length inclusive, so the last full chunk is read. Worked
                ' example: for a length of 18, j=9 takes characters 0 to 8 and j=18 takes
                ' characters 9 to 17. Trailing characters that do not fill a chunk are ignored.
                For j As Integer = 0 To sgtLstStr.Length
                    If j Mod 9 = 0 And j > 0 Then
                        Dim idStr As String
                        Dim id As Int64
                        idStr = sgtLstStr.Substring(j - 9, 9)
                        id = Convert.ToInt64(idStr)
                        If Not lst.ContainsKey(id) Then
                            sgt = New TypeSgt
                            sgt.Id = id
                            lst.Add(id, sgt)
                        End If
                    End If
                Next
            End If
        End If
        If Not sgtNameListStr Is Nothing AndAlso sgtNameListStr.Length <> 0 Then
            While (nextEnt > -1)
                ' Each entry is "id#name##". Worked example on "100000001#North##": # is found at
                ' 9, the Id is characters 0 to 8, "##" is found at 15, the name is characters 10
                ' to 14 ("North"), and the scan resumes at 17.
                nextEnt = sgtNameListStr.IndexOf("#", nextEnd)
                If nextEnt = -1 Then
                    Exit While
                End If
                sgtId = Long.Parse(sgtNameListStr.Substring(nextEnd, nextEnt - nextEnd))
                nextEnd = sgtNameListStr.IndexOf("##", nextEnt + 1)
                If nextEnd = -1 Then
                    Exit While
                End If
                nextEnt += 1
                sgtN = sgtNameListStr.Substring(nextEnt, nextEnd - nextEnt)
                nextEnd += 2
                ' Names are applied only to Ids already taken from the Id list. Entries for other
                ' Ids are read and discarded.
                If lst.ContainsKey(sgtId) Then
                    sgt = lst(sgtId)
                    sgt.Text = sgtN
                End If
            End While
        End If
        Return lst
    End Function

    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()
        If Not lstSgtList Is Nothing Then
            ' The list starts at x 155, so subtracting 162 leaves a 7-pixel right margin. For
            ' example, a block 620 pixels wide gives a list 458 pixels wide.
            lstSgtList.Width = Me.Width - 162
        End If
    End Sub

    Protected Overrides Sub CheckIsValid()
        If lstSgtList.Rows.Count = 0 Then
            ' An empty list is rejected with a localized message thrown as an exception.
            Throw New Exception(LocalisationDb.GetLng(2351))
        End If
    End Sub

    Public Overrides Function CheckIsEmpty() As Boolean
        ' Also reports empty before CreateControls has created the list.
        If lstSgtList Is Nothing Then
            Return True
        ElseIf lstSgtList.Rows.Count = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Sub ClearBlock()
        lstSgtList.Rows.Clear()
    End Sub

    ''' <summary>
    ''' This block has no example text, so both example hooks do nothing.
    ''' </summary>
    Protected Overrides Sub onExampleTextClick()
    End Sub

    Protected Overrides Sub onExampleTextDragEnter()
    End Sub

End Class
