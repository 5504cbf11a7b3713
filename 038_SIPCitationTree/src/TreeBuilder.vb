' Builds and redraws a patent citation tree in a diagram on a tree form: one root patent, the
' forward citations it points to, and the backward citations that point to it. Build or
' CreateNewTab fetch the reply for one memid into resStr and parse it into rootPat, forwardCit and
' backwardCit. They then run a fixed chain: year list, assignee list, nodes and links, rs legend,
' and last the swimlane layout with links routed by hand. The order of years in yearLst decides
' each node's lane, and setStyle routes links around the root node kept in the root field, so
' those steps must run before layout. TabChanged, recreateDiagAfterFilters and changeStatus redraw
' from the lists already held, honouring the five disable flags each citation carries.
Imports LngSelect.LocalisationDb
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.Layout
Imports Common.Diagnostics
Imports Common.Data.XML
Imports System.Xml

Public Class TreeBuilder

    ''' <summary>
    ''' Root patent of the tree. CreateRootPat fills it from the reply, and Build and CreateNewTab
    ''' then overwrite its memid with the requested one.
    ''' </summary>
    Public rootPat As New RootPatent
    ''' <summary>
    ''' Citations drawn as nodes whose links run into the root. CreateBackwardCitations fills each
    ''' entry, and an entry is left out of the drawing while any of its five disable flags is set.
    ''' </summary>
    Public backwardCit As New List(Of BackwardCitations)
    ''' <summary>
    ''' Citations drawn as nodes that the root links out to. They have the same lifetime and filter
    ''' rule as backwardCit.
    ''' </summary>
    Public forwardCit As New List(Of ForwardCitations)
    ''' <summary>
    ''' CreateAssLst replaces this list as a whole. It holds one entry per distinct non-empty
    ''' assignee name, each with a colour and occurrence counts.
    ''' </summary>
    Public assigneeList As New List(Of Assignees)
    ''' <summary>
    ''' When set, each node shows the patent title on a second line. Titles longer than 60
    ''' characters are cut to 59.
    ''' </summary>
    Public showTitle As Boolean = False
    ''' <summary>
    ''' Turns on assignee highlighting in TabChanged and recreateDiagAfterFilters, and widens the
    ''' layout margin in setStyle.
    ''' </summary>
    Public useAssFilter As Boolean
    Public ccFilterLst As List(Of String)

    'Filters:
    Public disablePublished As Boolean
    Public disableGranted As Boolean
    Public disableNotSpecified As Boolean
    Public disableDead As Boolean
    Public disableUtility As Boolean

    Public useCCFilter As Boolean
    Public useYearFilter As Boolean
    Public useStatusFilter As Boolean
    Public useRsFilter As Boolean
    Public yearFilterStart As Integer
    Public yearFilterEnd As Integer
    Public statusFilterVal As Integer = 64

    ''' <summary>
    ''' Zoom and scroll position that TabChanged applies after a redraw, whatever values these
    ''' fields hold at that moment.
    ''' </summary>
    Public zoomFactor As Single
    Public scrollX As Single
    Public scrollY As Single

    Private tools As New Common
    ''' <summary>
    ''' Shared by the whole fetch-and-parse chain: getCitations fills it, and CreateRootPat and the
    ''' Manager built in Build and CreateNewTab parse it, so it must be fetched first.
    ''' </summary>
    Private resStr As String = ""    'Result string as received from server.
    ''' <summary>
    ''' Root node of the current drawing, stored at the end of createBoxes. setStyle walks its
    ''' incoming and outgoing links, so it only matches the diagram after BuildBoxes has run on that
    ''' same diagram.
    ''' </summary>
    Private root As ShapeNode         'Diagram nodes.
    ''' <summary>
    ''' Distinct filing years in ascending order. A year's index in this list is the swimlane lane
    ''' of its legend node and of every patent box filed that year.
    ''' </summary>
    Private yearLst As New List(Of Integer)    'List with the Filed Year Legends.
    ''' <summary>
    ''' Declared WithEvents so that tree_patChange receives the form's PatChange event. It is shared
    ''' through Glob.frm, so repeated Build calls reuse one open form.
    ''' </summary>
    Public WithEvents shwFrm As frmShwTree       'The Form which displays the tree.


#Region "Main functions"
    ''' <summary>
    ''' Raised by tree_patChange with the same arguments the form's PatChange event carried.
    ''' </summary>
    Public Event patChange(ByVal docid As String, ByVal memid As Integer, _
                               ByVal cc As String, ByVal docno As String, _
                               ByVal kd As String, ByVal status As Integer)

    ''' <summary>
    ''' Takes the memid as first parameter. All other infrmations are fetch 
    ''' directly from the server side. During the fetch the global varriable 
    ''' memory for holding the map-values are cleared.
    ''' </summary>
    ''' <param name="memid">Used for the searchcitations functions which fetch the informations from the server side.</param>
    ''' <remarks></remarks>
    Public Sub Build(ByVal memid As Long)
        'Some global variables might be used from other modules.
        lastActiveMemId = memid
        ' Reuses the form kept in Glob.frm. A new form is made and stored back only when none
        ' exists or the existing one has been disposed.
        shwFrm = Glob.frm
        If shwFrm Is Nothing OrElse shwFrm.IsDisposed Then
            shwFrm = New frmShwTree
            Glob.frm = shwFrm
        End If
        'If a system handles two treeswindows(or more) more than two maps will be open for one family.
        'On must be closed and the information displayed in the other map.
        ClearAll()
        shwFrm.treeDiag.BackBrush = New MindFusion.Drawing.SolidBrush(Color.White)
        ' The form is shown before the layout choice and the server call, so it is already visible
        ' while the data loads.
        shwFrm.Show()

        'If the form already exist and a search for a new family is done, a new tab is created and the info displayed there.
        'If the search is done and the form isn't visible, a new form is created and the info displayed in the very first tab.

        If Not CType(shwFrm.TabCtrl, TabControl).TabPages(0).Name = "Tab1" Then
            ' CreateNewTab fetches and draws the whole tree into the shared diagram. An empty or
            ' no-citations reply stays in resStr, and the test below then stops before any tab is
            ' added.
            Call CreateNewTab(memid, shwFrm)
            If resStr = "" OrElse resStr = "No citations found" Then
                Exit Sub
            End If
            ' The caption is the root's cc, docno and kd joined together, and the page Name holds
            ' the memid.
            Dim myNewTabPage As New LngSelect.LocalisedControls.TabPage(rootPat.cc & rootPat.docno & rootPat.kd)
            ' Adding the single DiagramView1 to the new page moves it out of the page it sat on,
            ' so the one view follows the newest tab.
            myNewTabPage.Controls.Add(shwFrm.DiagramView1)
            myNewTabPage.BackColor = Color.White
            myNewTabPage.Name = memid.ToString()
            CType(shwFrm.TabCtrl, TabControl).TabPages.Add(myNewTabPage)
            CType(shwFrm.TabCtrl, TabControl).SelectedTab = myNewTabPage

            ' Keeps the title toggle button in step with showTitle.
            shwFrm.btnTitle.Checked = showTitle
            shwFrm.DiagramView1.ZoomToFit()
        Else
            ' Only the first build asks for a layout. Later tabs keep Glob.treeLayout as it is.
            GetLayout()

            ' Stops with the diagram already cleared when the server call fails or returns no
            ' citations.
            If Not GetServerData(memid) Then
                Exit Sub
            End If

            ' CreateRootPat parses resStr on its own, while both citation readers share the single
            ' Manager built below over the same text.
            CreateRootPat()

            ' Manager is moved to a table with SetTable and walked with EOF and MoveNext. Both
            ' citation readers use this one instance one after the other.
            Dim xml As New Manager(resStr)

            CreateForwardCitations(xml)
            CreateBackwardCitations(xml)


            ' The requested memid replaces the one read from the reply, and the tab's Name below
            ' is taken from it.
            rootPat.memid = memid
            ' Glass, aero and shadow node effects are added only on this first-tab path. The
            ' new-tab path draws without calling setEffects.
            setEffects(shwFrm.treeDiag)

            shwFrm.Tab1.Text = rootPat.cc & rootPat.docno & rootPat.kd
            shwFrm.Tab1.Name = rootPat.memid.ToString()

            ' The order matters. CreateYearLst fixes the lanes before BuildBoxes reads them,
            ' BuildBoxes stores the root node before setStyle routes its links, and setStyle runs
            ' last so the layout sees every node.
            CreateYearLst(shwFrm.treeDiag)
            CreateAssLst(shwFrm.treeDiag)
            BuildBoxes(shwFrm.treeDiag)
            BuildRsLegend(shwFrm.treeDiag)
            setStyle(shwFrm.treeDiag)

            shwFrm.DiagramView1.ZoomToFit()

            'if magnify only zoom is allowed.
            shwFrm.DiagramView1.Behavior = MindFusion.Diagramming.Behavior.Magnify
        End If
    End Sub

    ''' <summary>
    ''' Empties the diagram, the year list, both citation lists and the assignee list. rootPat is
    ''' not reset; the next CreateRootPat overwrites it.
    ''' </summary>
    Public Sub ClearAll()
        shwFrm.treeDiag.ClearAll()
        yearLst.Clear()
        forwardCit.Clear()
        backwardCit.Clear()
        assigneeList.Clear()
    End Sub

    ''' <summary>
    ''' The function which connects the treebuilder and the big server-database.
    ''' </summary>
    ''' <param name="memId">Used as a parameter for the searchcitation function.</param>
    ''' <returns>Returns true if a connection to server was established correctly and the information could be fetched.</returns>
    ''' <remarks></remarks>
    Public Function GetServerData(ByVal memId As Long) As Boolean
        ' The server search takes an array of memids, so the single id is wrapped in a one-element
        ' array.
        Dim memLst(0) As Long
        memLst(0) = memId

        Glob.svrConn.setUser()
        If Not getCitations(memLst) Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Runs the citation search for the given memids and reports whether resStr holds a usable
    ''' reply. An empty reply and the exact text "No citations found" both count as failure.
    ''' </summary>
    Private Function getCitations(ByVal memLst As Long()) As Boolean
        Dim tools = New Common
        ' The checks below and every later parser read the reply back from resStr after this call.
        Glob.svrConn.SearchCitations(resStr, False, True, True, True, 31, _
                                     SearchSideCitations.searchsidecitBOTH, 1, _
                                     memLst)


        If resStr = "No citations found" Then
            Return False
        ElseIf resStr = "" Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Uses the stored option stndCitTreeLayt as the layout when it is non-zero, and otherwise
    ''' shows the layout dialog. setStyle treats layout 1 as vertical and any other value as
    ''' horizontal.
    ''' </summary>
    Public Sub GetLayout()
        Using layoutForm As New frmSelectLayout
        If INavOptions.SimpleInterface.Default.OptionNum("stndCitTreeLayt") <> 0 Then
            Glob.treeLayout = INavOptions.SimpleInterface.Default.OptionNum("stndCitTreeLayt")
        Else
            layoutForm.ShowDialog()
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Fetches the root information from the resultstring/xml
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateRootPat()
        ' This local root is an XmlNode and hides the ShapeNode field of the same name, so this
        ' method never touches the drawn root node.
        Dim root As XmlNode
        Dim doc As XmlDocument = New XmlDocument
        doc.LoadXml(resStr)
        Dim res As XmlElement = doc.SelectSingleNode("Search/ResultSel")
        If Not res Is Nothing Then
            ' Each child of ResultSel overwrites every rootPat field, so with several children the
            ' last one wins; with none, rootPat keeps its previous values. Every attribute read
            ' here must be present on the child.
            For Each root In res
                'Fetch information about root patent.
                rootPat.famid = CType(root.Attributes("famid").InnerText, Long)
                rootPat.memid = CType(root.Attributes("memid").InnerText, Long)
                rootPat.title = root.Attributes("mutitle").InnerText
                rootPat.cc = root.Attributes("cc").InnerText
                rootPat.docno = root.Attributes("docno").InnerText
                rootPat.docid = CType(root.Attributes("docid").InnerText, Long)
                rootPat.kd = root.Attributes("kd").InnerText
                rootPat.filed = tools.Number2Date(root.Attributes("mufiled").InnerText)
                ' Only the root's assignee goes through EntityConverter.Convert. Citation
                ' assignees are stored as read from the reply.
                rootPat.ass = EntityConverter.Convert(root.Attributes("muass").InnerText, True)
                rootPat.rs = root.Attributes("murs").InnerText

            Next
        End If

        ' Status comes from a separate table, and the stat child element of the last entry is the
        ' one kept.
        res = doc.SelectSingleNode("Search/statListSel")
        If Not res Is Nothing Then
            For Each root In res
                rootPat.status = CType(root("stat").InnerText, Long)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reads the ResultCit table into forwardCit, one object per row. A second pass over
    ''' statListCit then copies each row's stat onto every forward citation whose memid matches. The
    ''' second pass needs the list filled first; rows without a memid are skipped, and when two
    ''' status rows share a memid the later one wins.
    ''' </summary>
    Private Sub CreateForwardCitations(ByVal xml As Manager)
        Dim f As ForwardCitations
        If xml.SetTable("ResultCit") Then
            Do Until xml.EOF
                f = New ForwardCitations
                f.famid = xml.ValNum("famid")
                f.memid = xml.ValNum("memid")
                f.title = xml.ValStr("mutitle")
                f.cc = xml.ValStr("cc")
                f.docno = xml.ValStr("docno")
                f.docId = xml.ValStr("docid")
                f.kd = xml.ValStr("kd")
                f.filed = xml.ValDate("mufiled")
                f.ass = xml.ValStr("muass")
                f.rs = xml.ValStr("murs")

                forwardCit.Add(f)
                xml.MoveNext()
            Loop
        End If

        Dim f2 As ForwardCitations
        If xml.SetTable("statListCit") Then
            Do Until xml.EOF
                ' The memid is checked for Nothing as a string before the numeric comparison.
                If Not xml.ValStr("memid") Is Nothing Then
                    For Each f2 In forwardCit
                        If f2.memid = xml.ValNum("memid") Then
                            f2.status = CType(xml.ValStr("stat"), Long)
                        End If
                    Next
                End If
                xml.MoveNext()
            Loop
        End If
    End Sub
    ''' <summary>
    ''' Mirrors CreateForwardCitations, reading ResultCited and statListCited into backwardCit. Here
    ''' famid and memid are converted from their string values with CType instead of being read with
    ''' ValNum.
    ''' </summary>
    Private Sub CreateBackwardCitations(ByVal xml As Manager)
        Dim b As BackwardCitations
        If xml.SetTable("ResultCited") Then
            Do Until xml.EOF
                b = New BackwardCitations
                b.famid = CType(xml.ValStr("famid"), Long)
                b.memid = CType(xml.ValStr("memid"), Long)
                b.title = xml.ValStr("mutitle")
                b.cc = xml.ValStr("cc")
                b.docno = xml.ValStr("docno")
                b.docId = xml.ValStr("docid")
                b.kd = xml.ValStr("kd")
                b.filed = xml.ValDate("mufiled")
                b.ass = xml.ValStr("muass")
                b.rs = xml.ValStr("murs")

                backwardCit.Add(b)
                xml.MoveNext()
            Loop
        End If

        Dim b2 As BackwardCitations
        If xml.SetTable("statListCited") Then
            Do Until xml.EOF
                If Not xml.ValStr("memid") Is Nothing Then
                    For Each b2 In backwardCit
                        If b2.memid = xml.ValNum("memid") Then
                            b2.status = CType(xml.ValStr("stat"), Long)
                        End If
                    Next
                End If
                xml.MoveNext()
            Loop
        End If

    End Sub
    ''' <summary>
    ''' Adds glass, a 0.9-opacity aero and a smooth shadow effect to every node, turns emboss
    ''' effects on and turns node expansion off.
    ''' </summary>
    Private Sub setEffects(ByVal diag As Diagram)
        Dim aero As New MindFusion.Diagramming.AeroEffect

        aero.Opacity = 0.9
        diag.EnableEmbossEffects = True

        diag.NodesExpandable = False

        diag.NodeEffects.Add(New MindFusion.Diagramming.GlassEffect)
        diag.NodeEffects.Add(aero)
        diag.NodeEffects.Add(New MindFusion.Diagramming.SmoothShadowEffect)
    End Sub
    ''' <summary>
    ''' Adds the root's filing year and the year of every citation that passes all five disable
    ''' flags, skips years already present, then sorts. Example: root year 10 and shown citation
    ''' years 12, 8 and 8 give [8, 10, 12], so the root goes in lane 1. Only ClearAll and
    ''' recreateDiagAfterFilters empty the list, so a call without them keeps the years already in
    ''' it.
    ''' </summary>
    Private Sub CreateYearLst(ByVal diag As Diagram)
        If Not yearLst.Contains(rootPat.filed.Year) Then
            yearLst.Add(rootPat.filed.Year)
        End If

        For Each b As BackwardCitations In backwardCit
            ' A filtered-out citation adds no year, so a year that has only hidden patents gets no
            ' lane.
            If Not b.disableCountry And Not b.disableAssignee And Not b.disableStatus And Not b.disableYear And Not b.disableRs Then
                If Not yearLst.Contains(b.filed.Year) Then
                    yearLst.Add(b.filed.Year)
                End If
            End If
        Next
        For Each f As ForwardCitations In forwardCit
            If Not f.disableCountry And Not f.disableAssignee And Not f.disableStatus And Not f.disableYear And Not f.disableRs Then
                If Not yearLst.Contains(f.filed.Year) Then
                    yearLst.Add(f.filed.Year)
                End If
            End If
        Next
        ' Sorting before CreateYearLegend and BuildBoxes makes the lane indexes follow year order.
        yearLst.Sort()

        CreateYearLegend(diag)

    End Sub
    ''' <summary>
    ''' Makes one locked legend node per year, with Id Legend, placed in the lane equal to that
    ''' year's index. IndexOf is exact because CreateYearLst keeps the years distinct. Unlike the rs
    ''' legend, these nodes take part in layout, so the swimlane layout lines them up with their
    ''' lanes.
    ''' </summary>
    Private Sub CreateYearLegend(ByVal diag As Diagram)
        For Each x As Integer In yearLst
            Dim year As ShapeNode = New ShapeNode
            Dim pad As Thickness

            year = diag.Factory.CreateShapeNode(0, 0, 100, 60)
            year.Shape = Shapes.Rectangle
            year.EnableStyledText = True
            year.PolygonalTextLayout = True

            year.Id = "Legend"
            year.Text = "<b>" & x & "</b>"
            year.Transparent = True
            year.Font = New Font("Arial", 13, GraphicsUnit.World)
            year.TextFormat = StringFormat.GenericDefault
            year.Brush = New MindFusion.Drawing.SolidBrush(Color.WhiteSmoke)
            year.IgnoreLayout = False

            pad.Left = 2
            pad.Top = 2
            pad.Right = 2
            pad.Bottom = 2
            year.TextPadding = pad

            ' Fits the node to its bold year text with 2-unit padding, first freely and then
            ' keeping the rectangle shape.
            year.ResizeToFitText()
            year.ResizeToFitText(FitSize.KeepShape)

            year.LayoutTraits.Item(MindFusion.Layout.SwimlaneLayoutTraits.Lane) = yearLst.IndexOf(x)
            year.Locked = True
            diag.Nodes.Add(year)

        Next
    End Sub
    ''' <summary>
    ''' Creates a list of the assignees.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateAssLst(ByVal diag As Diagram)

        Dim tools As New Common
        Dim assList As New List(Of String)
        Dim assigneeLst As New List(Of Assignees)
        Dim count As Integer = 0

        ' Distinct non-empty names are collected in first-seen order: the root's, then forward,
        ' then backward citations. Disable flags are ignored here, so hidden citations still
        ' count.
        If rootPat.ass <> "" Then
            assList.Add(rootPat.ass)
        End If
        For Each f As ForwardCitations In forwardCit
            If Not f.ass = "" Then
                If Not assList.Contains(f.ass) Then
                    assList.Add(f.ass)
                End If
            End If
        Next
        For Each b As BackwardCitations In backwardCit
            If Not b.ass = "" Then
                If Not assList.Contains(b.ass) Then
                    assList.Add(b.ass)
                End If
            End If
        Next
        ' count is how many times the name occurs among the root and all citations. Example: the
        ' root and two forward citations sharing one name and a backward citation with another
        ' name give counts 3 and 1.
        For Each assTxt As String In assList
            For Each f As ForwardCitations In forwardCit
                If assTxt = f.ass Then
                    count += 1
                End If
            Next
            For Each b As BackwardCitations In backwardCit
                If assTxt = b.ass Then
                    count += 1
                End If
            Next

            If rootPat.ass = assTxt Then
                count += 1
            End If
            Dim ass As New Assignees
            ass.Name = assTxt
            ' Draws random colours until tools.CheckIfGoodColor accepts one against the assignees
            ' already made. The loop ends only when a colour is accepted.
            Dim newColor As Color = tools.randColor
            Do While tools.CheckIfGoodColor(newColor, assigneeLst) = False
                newColor = tools.randColor
            Loop
            ass.color = newColor
            ' The conversion to Short throws OverflowException for a count above 32767.
            ass.count = CType(count, Short)
            assigneeLst.Add(ass)
            count = 0
        Next
        ' Uses the same counting rule as the loop above, so countTotal equals count when this
        ' method returns.
        For Each ass As Assignees In assigneeLst
            For Each f As ForwardCitations In forwardCit
                If ass.Name = f.ass Then
                    count += 1
                End If
            Next
            For Each b As BackwardCitations In backwardCit
                If ass.Name = b.ass Then
                    count += 1
                End If
            Next
            If ass.Name = rootPat.ass Then
                count += 1
            End If
            ass.countTotal = CType(count, Short)
            count = 0
        Next
        ' Replaces the public list object, so a reference taken to the old list no longer sees
        ' later changes.
        assigneeList = assigneeLst
    End Sub

    ''' <summary>
    ''' Creates the root node first because every citation link needs it as an end point.
    ''' </summary>
    Private Sub BuildBoxes(ByVal diag As Diagram)
        Dim rootBox As ShapeNode = Nothing

        createRootBox(rootBox, diag)
        createBoxes(rootBox, diag)   'Build the forward and backward nodes.
    End Sub
    ''' <summary>
    ''' box is passed ByRef so BuildBoxes receives the node made here. The root sits in track 0 of
    ''' its year's lane, while citations go in track 1; the root also carries a red 2-unit border
    ''' and bold text.
    ''' </summary>
    Private Sub createRootBox(ByRef box As ShapeNode, ByVal diag As Diagram)

        box = diag.Factory.CreateShapeNode(0, 0, 200, 60)
        box.Shape = Shapes.Rectangle
        box.EnableStyledText = True
        box.PolygonalTextLayout = True
        ' Id holds a multi-line summary of the patent's fields rather than a short key. The legend
        ' nodes use the fixed Ids Legend and LegendRs.
        box.Id = "Memid: (" & rootPat.memid & ")" & vbCrLf & "Filed: (" _
                 & rootPat.filed & ")" & vbCrLf & "Docno: (" & rootPat.docno _
                 & ")" & vbCrLf & "CC: (" & rootPat.cc & ")" & vbCrLf & "KD: (" _
                 & rootPat.kd & ")" & vbCrLf & "Ass: (" & rootPat.ass & ")" _
                 & vbCrLf & "DocId: (" & rootPat.docid & ")" & vbCrLf _
                 & "Status: (" & rootPat.status & ")"
        box.Text = rootPat.cc & rootPat.docno & rootPat.kd
        ' The tooltip is taken before the bold tags and the title are added, so it shows only cc,
        ' docno and kd. Citation boxes take their tooltip after the title is added.
        box.ToolTip = box.Text
        box.Text = "<b>" & box.Text & "</b>"
        If showTitle Then
            If rootPat.title.Length <> 0 Then
                ' A title of exactly 60 characters is shown whole. From 61 characters on, only the
                ' first 59 are kept.
                If rootPat.title.Length > 60 Then
                    box.Text = box.Text & vbCrLf & rootPat.title.Substring(0, 59)
                Else
                    box.Text = box.Text & vbCrLf & rootPat.title
                End If
            End If
        End If

        ' Status 0, status 8 and any other value each pick one of three icons, the same icons that
        ' legend entries 7, 5 and 6 explain.
        If rootPat.status = 0 Then
            box.Image = My.Resources.noStat
        ElseIf rootPat.status = 8 Then
            box.Image = My.Resources.read
        Else
            box.Image = My.Resources.notRel
        End If
        box.ImageAlign = MindFusion.Drawing.ImageAlign.MiddleRight
        ' rs picks the gradient: 1 or 2 yellow, 3 or 4 lime green, 5 or 8 tomato, 6 white, 7 or 16
        ' light blue. Any other value leaves the factory's default brush. The same mapping is
        ' repeated in createBoxes and in the colours of BuildRsLegend, so a change must be made in
        ' all three places.
        If rootPat.rs = 1 Or rootPat.rs = 2 Then
            box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.Yellow, Color.White, 90)
        ElseIf rootPat.rs = 3 Or rootPat.rs = 4 Then
            box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.LimeGreen, Color.White, 90)
        ElseIf rootPat.rs = 5 Or rootPat.rs = 8 Then
            box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.Tomato, Color.White, 90)
        ElseIf rootPat.rs = 6 Then
            box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.White, Color.White, 90)
        ElseIf rootPat.rs = 7 Or rootPat.rs = 16 Then
            box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.LightBlue, Color.White, 90)
        End If
        box.Font = New Font("Arial", 16, GraphicsUnit.World)
        box.TextFormat = StringFormat.GenericDefault
        box.EnabledHandles = AdjustmentHandles.Move
        box.Pen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(Color.Red), 2)

        ' No lane is set when the year is missing from yearLst. CreateYearLst always adds the
        ' root's year, so a match exists once it has run.
        For i As Integer = 0 To yearLst.Count - 1
            If rootPat.filed.Year = yearLst(i) Then
                box.LayoutTraits.Item(MindFusion.Layout.SwimlaneLayoutTraits.Lane) = i
                box.LayoutTraits.Item(MindFusion.Layout.SwimlaneLayoutTraits.Track) = 0
            End If
        Next

        Dim pad As Thickness
        pad.Left = 4
        pad.Top = 4
        pad.Right = 4
        pad.Bottom = 4
        box.TextPadding = pad

        ' After fitting the text, the width is grown twice, by 10 and then by 15, so the root ends
        ' 25 units wider than its fitted text. This leaves room for the icon drawn at the middle
        ' right.
        box.ResizeToFitText()
        box.ResizeToFitText(FitSize.KeepShape)
        box.Resize(box.Bounds.Width + 10, box.Bounds.Height)

        Dim bound = box.GetBounds
        box.Resize(bound.Width + 15, bound.Height)

        ' Locked keeps the root from being moved in the view.
        box.Locked = True
        diag.Nodes.Add(box)

    End Sub
    ''' <summary>
    ''' Adds one node per citation that passes all five disable flags and links it to the root.
    ''' Forward citations get links from the root to the citation, and backward citations get links
    ''' from the citation to the root; setStyle later tells these apart as the root's outgoing and
    ''' incoming links.
    ''' </summary>
    Private Sub createBoxes(ByVal rootbox As ShapeNode, ByVal diag As Diagram)
        Dim box As ShapeNode

        For Each f As ForwardCitations In forwardCit
            If Not f.disableAssignee And Not f.disableCountry And Not f.disableStatus And Not f.disableYear And Not f.disableRs Then
                ' A failure while building one forward node is reported, and only that citation is
                ' skipped. The backward loop has no such guard, so an exception there leaves the
                ' method.
                Try
                    Dim pad As Thickness

                    box = diag.Factory.CreateShapeNode(0, 0, 200, 60)
                    box.Shape = Shapes.Rectangle
                    box.EnableStyledText = True
                    box.PolygonalTextLayout = True
                    box.Id = "Memid: (" & f.memid & ")" & vbCrLf & "Filed: (" & f.filed & ")" _
                         & vbCrLf & "Docno: (" & f.docno & ")" & vbCrLf _
                         & "CC: (" & f.cc & ")" & vbCrLf & "KD: (" & f.kd _
                         & ")" & vbCrLf & "Ass: (" & f.ass & ")" & vbCrLf _
                         & "DocId: (" & f.docId & ")" & vbCrLf & _
                         "Status: (" & f.status & ")"
                    box.Text = f.cc & f.docno & f.kd
                    If showTitle Then
                        If f.title.Length <> 0 Then
                            If f.title.Length > 60 Then
                                box.Text = box.Text & vbCrLf & f.title.Substring(0, 59)
                            Else
                                box.Text = box.Text & vbCrLf & f.title
                            End If
                        End If
                    End If
                    box.ToolTip = box.Text
                    If f.status = 0 Then
                        box.Image = My.Resources.noStat
                    ElseIf f.status = 8 Then
                        box.Image = My.Resources.read
                    Else
                        box.Image = My.Resources.notRel
                    End If
                    If f.rs = 1 Or f.rs = 2 Then
                        box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.Yellow, Color.White, 90)
                    ElseIf f.rs = 3 Or f.rs = 4 Then
                        box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.LimeGreen, Color.White, 90)
                    ElseIf f.rs = 5 Or f.rs = 8 Then
                        box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.Tomato, Color.White, 90)
                    ElseIf f.rs = 6 Then
                        box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.White, Color.White, 90)
                    ElseIf f.rs = 7 Or f.rs = 16 Then
                        box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.LightBlue, Color.White, 90)
                    End If

                    ' Only forward nodes set RotateText.
                    box.RotateText = True

                    box.ImageAlign = MindFusion.Drawing.ImageAlign.MiddleRight
                    ' Obstacle marks the node as one that link routing goes around.
                    box.Obstacle = True
                    box.Font = New Font("Arial", 13, GraphicsUnit.World)
                    box.TextFormat = StringFormat.GenericTypographic
                    box.EnabledHandles = AdjustmentHandles.Move

                    ' Citation boxes go in track 1 of their year's lane, beside the root in track
                    ' 0.
                    For i As Integer = 0 To yearLst.Count - 1
                        If f.filed.Year = yearLst(i) Then
                            box.LayoutTraits.Item(MindFusion.Layout.SwimlaneLayoutTraits.Lane) = i
                            box.LayoutTraits.Item(MindFusion.Layout.SwimlaneLayoutTraits.Track) = 1
                        End If
                    Next

                    pad.Left = 4
                    pad.Top = 4
                    pad.Right = 4
                    pad.Bottom = 4
                    box.TextPadding = pad

                    box.ResizeToFitText()
                    box.ResizeToFitText(FitSize.KeepShape)
                    ' The node is grown by 15 after fitting its text; the root is grown by 25.
                    box.Resize(box.Bounds.Width + 15, box.Bounds.Height)
                    diag.Nodes.Add(box)
                    ' The link runs from the root out to the citation, so it shows up in
                    ' root.OutgoingLinks.
                    BuildLink(rootbox, box, diag)
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
            End If
        Next

        ' Backward nodes copy the forward node setup, without RotateText and without the error
        ' guard. The root field is stored only after both loops have finished.
        For Each b As BackwardCitations In backwardCit
            If Not b.disableCountry And Not b.disableAssignee And Not b.disableStatus And Not b.disableYear And Not b.disableRs Then

                Dim pad As Thickness

                box = diag.Factory.CreateShapeNode(0, 0, 200, 60)
                box.Shape = Shapes.Rectangle
                box.EnableStyledText = True
                box.PolygonalTextLayout = True
                box.Id = "Memid: (" & b.memid & ")" & vbCrLf & "Filed: (" & b.filed & ")" _
                     & vbCrLf & "Docno: (" & b.docno & ")" & vbCrLf _
                     & "CC: (" & b.cc & ")" & vbCrLf & "KD: (" & b.kd _
                     & ")" & vbCrLf & "Ass: (" & b.ass & ")" & vbCrLf _
                     & "DocId: (" & b.docId & ")" & vbCrLf & _
                     "Status: (" & b.status & ")"
                box.Text = b.cc & b.docno & b.kd
                If showTitle Then
                    If b.title.Length <> 0 Then
                        If b.title.Length > 60 Then
                            box.Text = box.Text & vbCrLf & b.title.Substring(0, 59)
                        Else
                            box.Text = box.Text & vbCrLf & b.title
                        End If
                    End If
                End If
                box.ToolTip = box.Text
                If b.status = 0 Then
                    box.Image = My.Resources.noStat
                ElseIf b.status = 8 Then
                    box.Image = My.Resources.read
                Else
                    box.Image = My.Resources.notRel
                End If
                If b.rs = 1 Or b.rs = 2 Then
                    box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.Yellow, Color.White, 90)
                ElseIf b.rs = 3 Or b.rs = 4 Then
                    box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.LimeGreen, Color.White, 90)
                ElseIf b.rs = 5 Or b.rs = 8 Then
                    box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.Tomato, Color.White, 90)
                ElseIf b.rs = 6 Then
                    box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.White, Color.White, 90)
                ElseIf b.rs = 7 Or b.rs = 16 Then
                    box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.LightBlue, Color.White, 90)
                End If
                box.ImageAlign = MindFusion.Drawing.ImageAlign.MiddleRight
                box.Obstacle = True
                box.Font = New Font("Arial", 13, GraphicsUnit.World)
                box.TextFormat = StringFormat.GenericTypographic
                box.EnabledHandles = AdjustmentHandles.Move

                For i As Integer = 0 To yearLst.Count - 1
                    If b.filed.Year = yearLst(i) Then
                        box.LayoutTraits.Item(MindFusion.Layout.SwimlaneLayoutTraits.Lane) = i
                        box.LayoutTraits.Item(MindFusion.Layout.SwimlaneLayoutTraits.Track) = 1
                    End If
                Next

                pad.Left = 4
                pad.Top = 4
                pad.Right = 4
                pad.Bottom = 4
                box.TextPadding = pad

                box.ResizeToFitText()
                box.ResizeToFitText(FitSize.KeepShape)
                box.Resize(box.Bounds.Width + 15, box.Bounds.Height)
                diag.Nodes.Add(box)
                ' The link runs from the citation into the root, so it shows up in
                ' root.IncomingLinks.
                BuildLink(box, rootbox, diag)
            End If
        Next
        'Created to have acces in the setStyle to find all the links connected to the root and from there set the directions and color.
        root = rootbox
    End Sub
    ''' <summary>
    ''' Builds eight fixed legend nodes, 93 wide and 18 high, side by side from x = 5. Entry x
    ''' starts at 5 + 93 * x, so entry 7 starts at 656 and ends at 749. Entries 0 to 4 show the rs
    ''' colours and entries 5 to 7 show the status icons.
    ''' </summary>
    Private Sub BuildRsLegend(ByVal diag As Diagram)

        For x As Integer = 0 To 7
            Dim pad As Thickness
            Dim rsLegend As ShapeNode = diag.Factory.CreateShapeNode(5 + 93 * x, 5, 93, 18)

            rsLegend.Shape = Shapes.Rectangle
            rsLegend.EnableStyledText = True
            rsLegend.PolygonalTextLayout = True
            rsLegend.Id = "LegendRs"

            rsLegend.Font = New Font("Arial", 10, GraphicsUnit.World)
            rsLegend.TextFormat = StringFormat.GenericDefault

            ' Entry colours must match the rs brushes in createRootBox and createBoxes. Entries 5,
            ' 6 and 7 use the icons for status 8, any other status, and status 0.
            Select Case x
                Case 0
                    rsLegend.Text = GetLng(695) 'Null
                    rsLegend.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.White, Color.White, 90)
                Case 1
                    rsLegend.Text = GetLng(77) 'A
                    rsLegend.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.Yellow, Color.White, 90)
                Case 2
                    rsLegend.Text = GetLng(696) 'Y
                    rsLegend.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.LimeGreen, Color.White, 90)
                Case 3
                    rsLegend.Text = GetLng(697) 'X
                    rsLegend.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.Tomato, Color.White, 90)
                Case 4
                    rsLegend.Text = GetLng(698) 'L
                    rsLegend.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.LightBlue, Color.White, 90)
                Case 5
                    rsLegend.Text = GetLng(2414) '"No Action"
                    rsLegend.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.White, Color.White, 90)
                    rsLegend.Image = My.Resources.read
                    rsLegend.ImageAlign = MindFusion.Drawing.ImageAlign.MiddleRight
                Case 6
                    rsLegend.Text = GetLng(133) 'Not Relevant
                    rsLegend.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.White, Color.White, 90)
                    rsLegend.Image = My.Resources.notRel
                    rsLegend.ImageAlign = MindFusion.Drawing.ImageAlign.MiddleRight
                Case 7
                    rsLegend.Text = GetLng(2415) 'No Status
                    rsLegend.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.White, Color.White, 90)
                    rsLegend.Image = My.Resources.noStat
                    rsLegend.ImageAlign = MindFusion.Drawing.ImageAlign.MiddleRight
            End Select
            rsLegend.Locked = True
            ' IgnoreLayout keeps the swimlane layout from moving the legend off its fixed row at
            ' the top.
            rsLegend.IgnoreLayout = True

            pad.Left = 2
            pad.Top = 2
            pad.Right = 2
            pad.Bottom = 2
            rsLegend.TextPadding = pad

            diag.Nodes.Add(rsLegend)
        Next
    End Sub

    ''' <summary>
    ''' Creates a thin black link at alpha 50 with an opaque pointer head of size 14, a transparent
    ''' fill and a transparent shadow. setStyle replaces the brush and pen of every link that
    ''' touches the root.
    ''' </summary>
    Private Sub BuildLink(ByVal src As ShapeNode, ByVal dest As ShapeNode, ByVal diag As Diagram)
        Dim link As DiagramLink
        Dim tools As New Common

        link = diag.Factory.CreateDiagramLink(src, dest)
        link.ShadowBrush = New MindFusion.Drawing.SolidBrush(Color.FromArgb(0, Color.Black))
        link.Pen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(Color.FromArgb(50, Color.Black)), 1.1)
        link.Brush = New MindFusion.Drawing.SolidBrush(Color.FromArgb(0, Color.Black))
        link.HeadPen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(Color.FromArgb(255, Color.Black)), 0.1)
        link.HeadBrush = New MindFusion.Drawing.SolidBrush(Color.FromArgb(255, Color.Black))
        link.HeadShapeSize = 14
        link.HeadShape = ArrowHeads.PointerArrow

        link.ShadowOffsetX = 0
        link.ShadowOffsetY = 0
    End Sub
    ''' <summary>
    ''' Lays out the whole diagram as swimlanes, then reroutes every root link by hand and resizes
    ''' the diagram to fit its items. It must run after BuildBoxes, since it reads the root field
    ''' and the node bounds the layout has just set.
    ''' </summary>
    Public Sub setStyle(ByVal Diagram As Diagram)

        Dim swimLayput As New SwimlaneLayout
        ' Layout 1 arranges lanes vertically; any other value, including 0, arranges them
        ' horizontally.
        If Glob.treeLayout = 1 Then
            swimLayput.Orientation = Orientation.Vertical
        Else
            swimLayput.Orientation = Orientation.Horizontal
        End If

        swimLayput.NodeDistance = 80
        swimLayput.LaneDistance = 50
        ' A larger second margin value, 70 instead of 25, is used when assignee highlighting is
        ' on.
        If useAssFilter Then
            swimLayput.Margins = New SizeF(15, 70)
        Else : swimLayput.Margins = New SizeF(15, 25)
        End If

        swimLayput.CustomSortOrder = True

        ' Arrange must run before the routing below, which reads the final node bounds.
        swimLayput.Arrange(Diagram)
        If Glob.treeLayout = 1 Then
            ' Outgoing links are green with offset 15 and a channel line at 125, and incoming
            ' links are blue with offset 25 and a channel at 115, so the two groups run in
            ' separate parallel channels. Each route has six points: leave the origin's top
            ' centre, rise by the offset, turn to the channel line, run to the offset below the
            ' destination, turn to its centre and end on its bottom edge. Example: origin X 100,
            ' width 80, top 300 gives (140, 300), then (140, 285), then (125, 285).
            For Each link As DiagramLink In root.OutgoingLinks
                link.Brush = New MindFusion.Drawing.SolidBrush(Color.ForestGreen)
                link.Pen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(Color.ForestGreen), 2)
                Dim linkDist As Long = 15
                Dim rootCoord = link.Origin.Bounds
                Dim boxCoord = link.Destination.Bounds
                Dim middleLinks As Long = 125
                SetLinkPoints(link, New PointF(rootCoord.X + rootCoord.Width / 2, rootCoord.Top), _
                                    New PointF(rootCoord.X + rootCoord.Width / 2, rootCoord.Top - linkDist), _
                                    New PointF(middleLinks, rootCoord.Top - linkDist), _
                                    New PointF(middleLinks, boxCoord.Bottom + linkDist), _
                                    New PointF(boxCoord.X + boxCoord.Width / 2, boxCoord.Bottom + linkDist), _
                                    New PointF(boxCoord.X + boxCoord.Width / 2, boxCoord.Bottom))
            Next
            ' For incoming links, Origin is the citation and Destination is the root, so these
            ' routes start on the citation and end on the root's bottom edge.
            For Each link As DiagramLink In root.IncomingLinks
                link.Brush = New MindFusion.Drawing.SolidBrush(Color.Blue)
                link.Pen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(Color.Blue), 2)
                Dim linkDist As Long = 25
                Dim rootCoord = link.Origin.Bounds
                Dim boxCoord = link.Destination.Bounds
                Dim middleLinks As Long = 115
                SetLinkPoints(link, New PointF(rootCoord.X + rootCoord.Width / 2, rootCoord.Top), _
                                                  New PointF(rootCoord.X + rootCoord.Width / 2, rootCoord.Top - linkDist), _
                                                  New PointF(middleLinks, rootCoord.Top - linkDist), _
                                                  New PointF(middleLinks, boxCoord.Bottom + linkDist), _
                                                  New PointF(boxCoord.X + boxCoord.Width / 2, boxCoord.Bottom + linkDist), _
                                                  New PointF(boxCoord.X + boxCoord.Width / 2, boxCoord.Bottom))
            Next
        Else
            ' The horizontal form of the same routes: leave the origin's left middle, step left by
            ' the offset, run along y equal to the channel value, go to the offset right of the
            ' destination and end on its right edge.
            For Each link As DiagramLink In root.OutgoingLinks
                link.Brush = New MindFusion.Drawing.SolidBrush(Color.ForestGreen)
                link.Pen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(Color.ForestGreen), 2)
                Dim linkDist As Long = 15
                Dim rootCoord = link.Origin.Bounds
                Dim boxCoord = link.Destination.Bounds
                Dim middleLinks As Long = 125
                SetLinkPoints(link, New PointF(rootCoord.Left, rootCoord.Y + rootCoord.Height / 2), _
                                    New PointF(rootCoord.Left - linkDist, rootCoord.Y + rootCoord.Height / 2), _
                                    New PointF(rootCoord.Left - linkDist, middleLinks), _
                                    New PointF(boxCoord.Right + linkDist, middleLinks), _
                                    New PointF(boxCoord.Right + linkDist, boxCoord.Y + boxCoord.Height / 2), _
                                    New PointF(boxCoord.Right, boxCoord.Y + boxCoord.Height / 2))
            Next
            For Each link As DiagramLink In root.IncomingLinks
                link.Brush = New MindFusion.Drawing.SolidBrush(Color.Blue)
                link.Pen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(Color.Blue), 2)
                Dim linkDist As Long = 25
                Dim rootCoord = link.Origin.Bounds
                Dim boxCoord = link.Destination.Bounds
                Dim middleLinks As Long = 115
                SetLinkPoints(link, New PointF(rootCoord.Left, rootCoord.Y + rootCoord.Height / 2), _
                                    New PointF(rootCoord.Left - linkDist, rootCoord.Y + rootCoord.Height / 2), _
                                    New PointF(rootCoord.Left - linkDist, middleLinks), _
                                    New PointF(boxCoord.Right + linkDist, middleLinks), _
                                    New PointF(boxCoord.Right + linkDist, boxCoord.Y + boxCoord.Height / 2), _
                                     New PointF(boxCoord.Right, boxCoord.Y + boxCoord.Height / 2))
            Next
        End If

        ' Grows the diagram in every direction to fit the rerouted items, with a margin of 10.
        Diagram.AutoResize = AutoResize.AllDirections
        Diagram.ResizeToFitItems(10, False)
    End Sub
    ''' <summary>
    ''' Fixes a link to exactly the given points. AutoRoute is turned off first so the library does
    ''' not replace them, and the old control points are cleared before the new ones are added.
    ''' </summary>
    Private Sub SetLinkPoints(ByVal link As DiagramLink, ByVal ParamArray points() As PointF)
        link.AutoRoute = False
        link.ControlPoints.Clear()
        link.ControlPoints.AddRange(points)
        link.UpdateFromPoints(False, True)
    End Sub

    ''' <summary>
    ''' If a tab already exsist and a search for a new tree is made this function is calle to the draw the information in the tree.
    ''' </summary>
    ''' <param name="memid"></param>
    ''' <remarks></remarks>
    Public Sub CreateNewTab(ByVal memid As Long, ByVal frm As frmShwTree)
        ' Runs the same fetch-and-draw chain as the first-tab path of Build, without GetLayout,
        ' setEffects or any tab work; Build adds the tab after this returns. On a failed fetch it
        ' returns with the diagram cleared and leaves resStr for Build to test.
        lastActiveMemId = memid

        shwFrm = frm
        ClearAll()
        shwFrm.treeDiag.BackBrush = New MindFusion.Drawing.SolidBrush(Color.White)
        If Not GetServerData(memid) Then
            Exit Sub
        End If

        CreateRootPat()

        Dim xml As New Manager(resStr)

        CreateForwardCitations(xml)
        CreateBackwardCitations(xml)

        ' The requested memid replaces the one parsed from the reply.
        rootPat.memid = memid

        CreateYearLst(shwFrm.treeDiag)
        CreateAssLst(shwFrm.treeDiag)
        BuildBoxes(shwFrm.treeDiag)
        BuildRsLegend(shwFrm.treeDiag)
        setStyle(shwFrm.treeDiag)

        shwFrm.DiagramView1.ZoomToFit()

        'if magnify only zoom is allowed.
        shwFrm.DiagramView1.Behavior = MindFusion.Diagramming.Behavior.Magnify

    End Sub

    ''' <summary>
    ''' Fetches the actual information from the server when a tab is changed.
    ''' </summary>
    ''' <param name="memId"></param>
    ''' <remarks></remarks>
    Public Sub TabChanged(ByVal memId As Long)
        ' Redraws from rootPat, forwardCit and backwardCit as they stand. Nothing is fetched here,
        ' and yearLst and assigneeList are not rebuilt, so years already listed keep their lanes.
        lastActiveMemId = memId

        shwFrm.treeDiag.ClearAll()
        CreateYearLst(shwFrm.treeDiag)
        BuildBoxes(shwFrm.treeDiag)
        BuildRsLegend(shwFrm.treeDiag)
        ' Here the assignee legend and marks are added before setStyle. recreateDiagAfterFilters
        ' adds them after setStyle and calls setCount first.
        If useAssFilter = True Then
            Dim highlight As New assHighlighting(Me)
            highlight.createLegendNodes(shwFrm.treeDiag)
            highlight.markAllAssignees(shwFrm.treeDiag)
        End If

        setStyle(shwFrm.treeDiag)

        ' Applies the zoom and scroll held in the public fields. ZoomToFit is not used on this
        ' path.
        shwFrm.DiagramView1.ZoomFactor = zoomFactor
        shwFrm.DiagramView1.ScrollTo(scrollX, scrollY)
        'if magnify only zoom is allowed.
        shwFrm.DiagramView1.Behavior = MindFusion.Diagramming.Behavior.Magnify
    End Sub

    ''' <summary>
    ''' When the lists are sorted, changed or set to true/false the funciton is called from the filterfunctipons 
    ''' of the ShwTree form to refresh the tree with the filtered results.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub recreateDiagAfterFilters(ByVal diag As Diagram)
        ' Clearing yearLst lets years whose patents are now all filtered out lose their lanes.
        ' Example: hide the only citations of one year, and that lane and its legend node
        ' disappear.
        diag.ClearAll()

        yearLst.Clear()

        ' The rs legend is built before the boxes here. It ignores layout, so this order does not
        ' change any positions.
        CreateYearLst(diag)
        BuildRsLegend(diag)
        BuildBoxes(diag)
        setStyle(diag)

        ' Assignee marking runs after setStyle, so it works on the arranged nodes.
        If useAssFilter = True Then
            Dim highlight As New assHighlighting(Me)
            highlight.setCount(diag)
            highlight.markAllAssignees(diag)
            highlight.createLegendNodes(diag)
        End If
    End Sub

    Public Sub Disable()
        shwFrm.DisableAll()
    End Sub

    ''' <summary>
    ''' Returns the form when one is held and Nothing otherwise, which is the same as returning
    ''' shwFrm.
    ''' </summary>
    Public Function getStatus() As Object

        If shwFrm Is Nothing Then
            Return Nothing
        Else
            Return shwFrm
        End If

    End Function
#End Region

#Region "Changes which happens 'behind the scenes'"

    ''' <summary>
    ''' Every forward or backward citation whose docId equals the given docId gets the new status.
    ''' The diagram is then rebuilt through recreateDiagAfterFilters so the icons update.
    ''' rootPat.status is not changed here.
    ''' </summary>
    Public Sub changeStatus(ByVal docId As Integer, ByVal newStatus As Integer)

        For Each bac As BackwardCitations In backwardCit
            If bac.docId = docId Then
                bac.status = newStatus
            End If
        Next
        For Each fwd As ForwardCitations In forwardCit
            If fwd.docId = docId Then
                fwd.status = newStatus
            End If
        Next
        recreateDiagAfterFilters(shwFrm.treeDiag)

    End Sub
    ''' <summary>
    ''' Handles the form's PatChange event and raises it again unchanged as patChange for listeners
    ''' of this class.
    ''' </summary>
    Private Sub tree_patChange(ByVal docId As String, ByVal memid As Integer, _
                            ByVal cc As String, ByVal docno As String, _
                            ByVal kd As String, ByVal status As Integer) Handles shwFrm.PatChange

        RaiseEvent patChange(docId, memid, cc, docno, kd, status)

    End Sub
    ''' <summary>
    ''' Hide leaves the form undisposed, so the check in Build can reuse it later.
    ''' </summary>
    Public Sub Hide()
        If shwFrm IsNot Nothing Then
            shwFrm.Hide()
        End If
    End Sub
#End Region

End Class
