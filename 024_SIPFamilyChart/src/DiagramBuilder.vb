' Builds a patent family chart in a MindFusion diagram and shows it on a form. Build runs on the
' UI thread: it prepares the form, takes the layout style from an option or a dialog, then starts
' THREAD_BuildDiagramm on a worker thread. The worker fetches the family, makes one box per
' document priority with a link from that priority, refines and splits the links into direct and
' indirect sets, creates nodes and connections through FlowChartManager, adds a legend and
' arranges the layout. It then hands the final view changes back to the UI thread. _abortThread
' and _buildThread are shared between threads, and CheckAbortThread runs between steps so that an
' aborted or outdated worker stops early.
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.Layout
Imports MindFusion.Drawing
Imports System
Imports System.Threading
Imports MindFusion.Diagramming.WinForms
Imports VelneZa
Imports IxsaLix
Imports Common.Diagnostics
Imports Common.Tools
Imports LngSelect
Imports System.Windows.Forms


Public Class DiagramBuilder

    ''' <summary>
    ''' Declared WithEvents so the handlers near the end can forward the form's Refreseh, PatChange
    ''' and Rebuild events. Build reuses this form across calls and only replaces it when it is
    ''' missing or disposed.
    ''' </summary>
    Private WithEvents _formFamilyChart As FormFamilyChart
    ''' <summary>
    ''' DisableAll sets this flag. Build, EnableAll and the finishing current worker clear it.
    ''' CheckAbortThread reads it between build steps, and on true it clears the diagram and stops
    ''' the worker.
    ''' </summary>
    Private _abortThread As Boolean = False
    ''' <summary>
    ''' Holds the worker started by the latest Build. CheckAbortThread compares the calling thread
    ''' with it, so an older worker stops on its own without touching the new diagram.
    ''' </summary>
    Private _buildThread As Thread
    ''' <summary>
    ''' Bit mask read through FlagSet. In the shown code, bit 1 drops the status text and status
    ''' colour from document boxes, and bit 2 skips building indirect links.
    ''' </summary>
    Private _flags As Constants.E_flags
    ''' <summary>
    ''' Thin red outline given to every document box built in BuildBoxes. BuildLinks later turns the
    ''' outline of each link target gray, so only boxes without incoming links keep red, which
    ''' matches the red-outlined last legend entry.
    ''' </summary>
    Private _croot As MindFusion.Drawing.Pen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(System.Drawing.Color.Red), 0.3)
    ''' <summary>
    ''' Passed unchanged to FlowChartManager.BuildBox for every box created by BuildBoxes and
    ''' BuildLinks.
    ''' </summary>
    Private _sAnchorPattern As String

#Region "Public Functions"

    ''' <summary>
    ''' Returns as soon as the worker has started. The finished chart appears later, when the worker
    ''' invokes EVENT_EndThread on the form.
    ''' </summary>
    Public Sub Build(docId As Long, usr As User.Model)

        Dim style As Short
        ' Clears any abort left over from an earlier DisableAll; otherwise the new worker would
        ' stop at its first check.
        _abortThread = False
        ' A worker of an earlier Build stops at its next check, also while the style dialog is open.
        _buildThread = Nothing
        ' A user who closed the form leaves a disposed instance behind, so a new form is created
        ' in that case as well as on first use.
        If _formFamilyChart Is Nothing Then
            _formFamilyChart = New FormFamilyChart
        ElseIf _formFamilyChart.IsDisposed Then
            _formFamilyChart = New FormFamilyChart
        End If
        ' Clears the previous chart before Show, so that old boxes are never displayed while the
        ' new build runs.
        _formFamilyChart.famDiag.ClearAll()
        _formFamilyChart.famDiag.BackBrush = New MindFusion.Drawing.SolidBrush(System.Drawing.Color.White)
        _formFamilyChart.Show()
        ' An option value of 0 means the user is asked for a style. Any other value is used as the
        ' style directly: 1 gives the grid layout, 2 the horizontal layered layout, and anything
        ' else the vertical one.
        If INavOptions.SimpleInterface.Default.OptionNum("stndFamChartLayt") = 0 Then

            Using frmStyle As New FormChartStyle
                ' On cancel the form closes and no worker starts. _buildThread is still Nothing,
                ' so a worker from an earlier Build fails its next CheckAbortThread and stops.
                If frmStyle.ShowDialog() <> DialogResult.OK Then
                    _formFamilyChart.Close()
                    Exit Sub
                End If
                style = frmStyle.getDiagStyle
            End Using
        Else
            style = CShort(INavOptions.SimpleInterface.Default.OptionNum("stndFamChartLayt"))
        End If

        ' The loading indicator stays visible and the diagram view stays hidden until
        ' EVENT_EndThread swaps them.
        _formFamilyChart.hostLoading.Visible = True
        _formFamilyChart.lblLoading.Visible = True
        _formFamilyChart.famDiagView.Visible = False
        ' The lambda captures docId and style, because the worker's entry point takes no
        ' arguments.
        Dim tStarter As ThreadStart = Sub() THREAD_BuildDiagramm(docId, style)
        Dim newThread As New Thread(tStarter)
        ' _buildThread is assigned before Start. If the order were reversed, the new worker could
        ' run its first CheckAbortThread while _buildThread is still Nothing and take itself for
        ' an outdated worker.
        _buildThread = newThread
        newThread.Start()


    End Sub

    ''' <summary>
    ''' Worker-thread pipeline. Each stage's output feeds the next, with an abort check between
    ''' stages. Form and view properties are changed only through Invoke, but the layout code in
    ''' SetSpecificStyle works on the diagram directly from this thread.
    ''' </summary>
    Private Sub THREAD_BuildDiagramm(docId As Long, style As Short)

        Try
            Dim documents As New Dictionary(Of Long, Patent)
            Dim dicLinks As New Dictionary(Of String, BoxLink)
            Dim lstBoxes As New List(Of FDBox)

            ' Each requested part is read later. Bib gives application data, publication date and
            ' legal status. DocRel gives country, number and kind. Prio feeds the boxes, Prs feeds
            ' the procedural links, Title gives the box title, and RsDsgCc gives the designated
            ' countries of EP boxes.
            Dim args As List(Of Patent.InfoPar) = New List(Of Patent.InfoPar)
            args.Add(Patent.InfoPar.Bib)
            args.Add(Patent.InfoPar.DocRel)
            args.Add(Patent.InfoPar.Prio)
            args.Add(Patent.InfoPar.Prs)
            args.Add(Patent.InfoPar.Title)
            args.Add(Patent.InfoPar.RsDsgCc)

            documents = PatentList.Default.GetFamily(docId, args)
            If CheckAbortThread() Then Exit Sub

            ' Both collections are passed ByRef and replaced inside, so lstBoxes and dicLinks
            ' refer to the newly filled objects afterwards.
            ReadFamilyDiagramDataXML(lstBoxes, dicLinks, documents)
            If CheckAbortThread() Then Exit Sub

            PreparseDataXML(lstBoxes, dicLinks, documents)
            If CheckAbortThread() Then Exit Sub

            ' directLinks starts as the same dictionary as dicLinks. SplitLinks then replaces it
            ' through ByRef with a new direct set and fills indirectLinks, while dicLinks keeps
            ' the old set.
            Dim directLinks As Dictionary(Of String, BoxLink) = Nothing
            Dim indirectLinks As Dictionary(Of String, BoxLink) = Nothing
            directLinks = dicLinks
            SplitLinks(directLinks, indirectLinks)


            ' Created only after the data is prepared. Every node and connection below goes
            ' through this manager, which looks boxes up by id.
            Dim fcmng As New FlowChartManager(_formFamilyChart)

            If CheckAbortThread() Then Exit Sub
            ' Boxes are built before links, so that BuildLinks finds existing nodes by id and
            ' creates placeholder nodes only for ids that have no box.
            BuildBoxes(lstBoxes, fcmng, _sAnchorPattern)
            If CheckAbortThread() Then Exit Sub
            ' Type 1 is stamped on every direct link and type 2 on every indirect link.
            ' HideConnections receives 2, the same type number.
            BuildLinks(directLinks, fcmng, 1, _sAnchorPattern)
            If CheckAbortThread() Then Exit Sub
            If Not FlagSet(2) Then BuildLinks(indirectLinks, fcmng, 2, _sAnchorPattern)
            If CheckAbortThread() Then Exit Sub

            fcmng.HideConnections(2)

            If CheckAbortThread() Then Exit Sub
            CreateLegend()

            If CheckAbortThread() Then Exit Sub
            SetSpecificStyle(style)

            If CheckAbortThread() Then Exit Sub
            _formFamilyChart.Invoke(New MethodInvoker(AddressOf EVENT_EndThread))


        Catch ex As Exception
            ' Errors are reported, not rethrown. EVENT_EndThread is not reached in that case, so
            ' the loading indicator stays on the form.
            ErrorReporting.ReportError(ex)
        Finally
            ' Only the current build's worker clears the flag, so an outdated worker that finishes
            ' late cannot cancel an abort meant for the current one.
            If Thread.CurrentThread Is _buildThread Then _abortThread = False
        End Try
    End Sub

    ''' <summary>
    ''' Checks if the (sub)thread should be aborted.
    ''' </summary>
    ''' <returns>Returns true if (sub)thread should be aborted.</returns>
    Private Function CheckAbortThread() As Boolean
        ' On abort the diagram is emptied, through Invoke when called from a worker and directly
        ' on the UI thread. Every later check repeats the clear until the caller exits.
        If _abortThread Then
            If _formFamilyChart IsNot Nothing Then
                If _formFamilyChart.InvokeRequired Then
                    _formFamilyChart.Invoke(New MethodInvoker(AddressOf EVENT_ClearDiagramm))
                Else
                    _formFamilyChart.famDiag.ClearAll()
                End If
            End If
            Return True
        ElseIf _formFamilyChart IsNot Nothing AndAlso _formFamilyChart.InvokeRequired AndAlso Thread.CurrentThread IsNot _buildThread Then
            ' A worker from an earlier Build stops without touching the current diagram.
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "build Diagramm"

    ''' <summary>
    ''' Makes one FDBox for each priority of each document. A document with three priorities yields
    ''' three boxes, and one with none yields no box. Each box also gets a link whose source is
    ''' built from the priority's country, number and filing date and whose target is the box. A
    ''' link is skipped when both ends get the same id or when its UniqueId is already stored.
    ''' </summary>
    Private Sub ReadFamilyDiagramDataXML(ByRef boxes As List(Of FDBox), ByRef boxlinks As Dictionary(Of String, BoxLink), ByVal documents As Dictionary(Of Long, Patent))
        boxlinks = New Dictionary(Of String, BoxLink)
        boxes = New List(Of FDBox)
        For Each doc As Patent In documents.Values
            For Each prioMember As Patent.Prio.PrioValue In doc.PrioData.Prios
                Dim fdbox As New FDBox
                fdbox.mi.appcc = doc.BibliographicData.AppCc
                fdbox.mi.appno = doc.BibliographicData.AppNo
                fdbox.mi.appkd = doc.BibliographicData.AppKd
                fdbox.mi.filed = doc.BibliographicData.Filed
                ' When a document has several titles, the loop leaves the last one in the box.
                For Each t As Patent.Title.TitleValue In doc.TitleData.Titles
                    fdbox.mi.title = t.Title
                Next
                fdbox.docId = CStr(doc.DocId)
                fdbox.cc = doc.DocRelData.Cc
                fdbox.docno = doc.DocRelData.DocNo
                ' The kind shown is the kind of the latest published member of the same family
                ' member id, not necessarily this document's own kind.
                fdbox.kd = GetKdFromLastPublishedMember(doc.MemId, documents)
                fdbox.memid = CInt(doc.MemId)
                fdbox.rs = CInt(doc.BibliographicData.LegalStatus)
                fdbox.priocc = prioMember.PrioCc
                fdbox.priono = prioMember.PrioNo
                fdbox.priofiled = prioMember.PrioFiled
                fdbox.buildId()
                boxes.Add(fdbox)
                'get first links
                Dim firstLink As New BoxLink
                firstLink.toMi.CopyFrom(fdbox.mi)
                firstLink.toId = fdbox.id
                'original source
                firstLink.text = ""
                firstLink.fromMi.appcc = fdbox.priocc
                firstLink.fromMi.appno = fdbox.priono
                ' The priority country doubles as the display name, which the placeholder texts in
                ' BuildLinks put in bold.
                firstLink.fromMi.name = fdbox.priocc
                firstLink.fromMi.filed = fdbox.priofiled
                firstLink.buildFromid()
                If firstLink.fromId <> firstLink.toId And Not boxlinks.ContainsKey(firstLink.UniqueId) Then boxlinks.Add(firstLink.UniqueId, firstLink)
            Next

        Next

    End Sub

    ''' <summary>
    ''' Among the documents sharing memId, returns the kind code of the one with the latest
    ''' publication date. The first match seeds the value, and an equal later date does not replace
    ''' it because the comparison is strict. Example: members published on dates A &lt; B give B's
    ''' kind. If no document matches, the result is "".
    ''' </summary>
    Private Function GetKdFromLastPublishedMember(memId As Long, documents As Dictionary(Of Long, Patent)) As String
        Dim kd As String = ""
        Dim dat As Date = Nothing
        For Each doc As Patent In documents.Values
            If doc.MemId = memId Then
                ' A Date of Nothing is the minimum date, so this test marks that nothing has been
                ' picked yet.
                If dat = Nothing Then
                    dat = doc.BibliographicData.PubDat
                    kd = doc.DocRelData.Kd

                End If
                If doc.BibliographicData.PubDat > dat Then
                    dat = doc.BibliographicData.PubDat
                    kd = doc.DocRelData.Kd
                End If
            End If
        Next
        Return kd
    End Function

    ''' <summary>
    ''' The order matters. Procedural links and divisions are added first, then links to
    ''' translations, then designated countries on EP boxes. recheckNotPublished runs last so that
    ''' it also reattaches the sources of links added by the earlier steps.
    ''' </summary>
    Private Sub PreparseDataXML(ByRef oBoxes As List(Of FDBox), ByRef oLinks As Dictionary(Of String, BoxLink), ByVal documents As Dictionary(Of Long, Patent))

        addMultiAppLinksXML(oBoxes, oLinks, documents)
        addDivisionsXML(oBoxes, oLinks, documents)
        addTransLinksByAppNo(oBoxes, oLinks)
        AddAdditionalDataXML(oBoxes, documents)
        recheckNotPublished(oBoxes, oLinks)

    End Sub

    ''' <summary>
    ''' Builds a graph with one LinkObject per id and records every source of each target through
    ''' AddFrom. It then asks splitFroms to divide each target's sources into direct and indirect
    ''' ones, and creates fresh BoxLinks that carry over the text of the old link with the same
    ''' UniqueId. Finally, splitDoubleSided moves one side of each mutual pair into the indirect
    ''' set.
    ''' </summary>
    Private Sub SplitLinks(ByRef oLinks As Dictionary(Of String, BoxLink), ByRef oIndirect As Dictionary(Of String, BoxLink))
        Dim BLm As New Dictionary(Of String, LinkObject)
        oIndirect = New Dictionary(Of String, BoxLink)
        For Each bl As BoxLink In oLinks.Values
            ' Self-links are dropped here and again at the two loops below, so no link ever
            ' connects a box to itself.
            If bl.fromId <> bl.toId Then
                If Not BLm.ContainsKey(bl.toId) Then
                    Dim lo As New LinkObject
                    lo.id = bl.toId
                    lo.mi.CopyFrom(bl.toMi)
                    BLm.Add(bl.toId, lo)
                End If
                If Not BLm.ContainsKey(bl.fromId) Then
                    Dim lo As New LinkObject
                    lo.id = bl.fromId
                    lo.mi.CopyFrom(bl.fromMi)
                    BLm.Add(bl.fromId, lo)
                End If
                Dim l1 As LinkObject = BLm.Item(bl.toId)
                Dim l2 As LinkObject = BLm.Item(bl.fromId)
                l1.AddFrom(l2)
            End If
        Next
        Dim prvLinks As Dictionary(Of String, BoxLink)
        prvLinks = oLinks
        oLinks = New Dictionary(Of String, BoxLink)
        For Each lo As LinkObject In BLm.Values
            Dim defl As Dictionary(Of String, LinkObject) = Nothing
            Dim indirect As Dictionary(Of String, LinkObject) = Nothing
            lo.splitFroms(defl, indirect)
            ' When every source of a node was classed as indirect, they are used as direct sources
            ' instead, so such a node still has drawn incoming links.
            If defl.Count = 0 Then
                defl = indirect
                indirect = New Dictionary(Of String, LinkObject)
            End If
            For Each lo1 As LinkObject In defl.Values
                If lo1.id <> lo.id Then
                    Dim lin As New BoxLink
                    lin.fromId = lo1.id
                    lin.toId = lo.id
                    If prvLinks.ContainsKey(lin.UniqueId) Then lin.text = prvLinks.Item(lin.UniqueId).text
                    lin.toMi.CopyFrom(lo.mi)
                    lin.fromMi.CopyFrom(lo1.mi)
                    oLinks.Add(lin.UniqueId, lin)
                End If
            Next
            For Each lo2 As LinkObject In indirect.Values
                If lo2.id <> lo.id Then
                    Dim lin As New BoxLink
                    lin.fromId = lo2.id
                    lin.toId = lo.id
                    If prvLinks.ContainsKey(lin.UniqueId) Then lin.text = prvLinks.Item(lin.UniqueId).text
                    lin.toMi.CopyFrom(lo.mi)
                    lin.fromMi.CopyFrom(lo2.mi)
                    oIndirect.Add(lin.UniqueId, lin)
                End If
            Next
        Next

        splitDoubleSided(oLinks, oIndirect)

    End Sub

    ''' <summary>
    ''' dicIds records, for each box id, the publication numbers (country plus number) already shown
    ''' on that node. The first FDBox with a given id builds the node with its full text. A later
    ''' box with the same id but a different number is prefixed onto the existing text. A repeat of
    ''' the same number, such as another priority of the same document, is ignored.
    ''' </summary>
    Private Sub BuildBoxes(ByRef boxes As List(Of FDBox), fcmng As FlowChartManager, sAnchorPattern As String)
        Dim dicIds As New Dictionary(Of String, List(Of String))
        Dim substFont As New SubstituteFont
        For Each box As FDBox In boxes
            If CheckAbortThread() Then Exit Sub
            If Not dicIds.ContainsKey(box.id) Then dicIds.Add(box.id, New List(Of String))
            Dim sn As ShapeNode
            sn = fcmng.GetBox(box.id)
            Dim boxtext As String
            Dim FamilyExists As Boolean = False
            If sn Is Nothing Then
                ' Only the first character of the kind code is shown.
                boxtext = box.cc & box.docno & " " & Mid(box.kd, 1, 1)
                ' Each designated-country line is added only when its list is non-empty, so boxes
                ' without such data stay short.
                boxtext += IIf(Len(box.dsgcntrsgrnt) > 0, vbNewLine & "<b>Granted</b>: " & box.dsgcntrsgrnt, "")
                boxtext += IIf(Len(box.dsgcntrsdead) > 0, vbNewLine & "<b>Dead</b>: " & box.dsgcntrsdead, "")
                boxtext += IIf(Len(box.dsgcntrsNORS) > 0, vbNewLine & "<b>NA</b>: " & box.dsgcntrsNORS, "")
                boxtext += vbNewLine & "---- "

                ' Flag 1 removes the status label, but the "---- " separator above it stays.
                boxtext += IIf(FlagSet(1), "", GetTextForRs(box.rs))
                boxtext += vbNewLine
                boxtext += "AppNo: " & box.mi.appcc & " " & box.mi.appno
                boxtext += vbNewLine
                boxtext += "Filed: " & Format(box.mi.filed, "yyyy-MM-dd") & vbNewLine
                boxtext += "  " & TrimTitle(box.mi.title, 80)
                Dim lgb As LinearGradientBrush
                If FlagSet(1) Then
                    lgb = Nothing
                Else
                    lgb = GetBrsh(box.rs)
                End If
                ' WO boxes are always orange, whatever flag 1 or the status says, matching the
                ' orange legend entry.
                If box.cc = "WO" Then lgb = New LinearGradientBrush(System.Drawing.Color.Orange, System.Drawing.Color.White, 90)
                fcmng.BuildBox(box.id, boxtext, System.Drawing.StringFormat.GenericDefault, lgb, Nothing, _croot, Nothing, 0, sAnchorPattern, box.docId)
                dicIds(box.id).Add(box.cc & box.docno)
            Else
                If dicIds.ContainsKey(box.id) AndAlso dicIds(box.id).Contains(box.cc & box.docno) Then FamilyExists = True
                If Not FamilyExists Then
                    ' This compares the raw status, so only rs 4, not rs 3 (which GetStandardRs
                    ' also maps to 4), turns a merged node green with a gray outline.
                    If box.rs = 4 Then
                        sn.Brush = New LinearGradientBrush(System.Drawing.Color.LimeGreen, System.Drawing.Color.White, 90)
                        sn.Pen = New Pen(New SolidBrush(System.Drawing.Color.Gray), 0.3)
                    End If
                    sn.Text = box.cc & box.docno & " " & Mid(box.kd, 1, 1) & "; " & sn.Text
                    ' The merged node is resized so that the longer text still fits.
                    sn.ResizeToFitText(CType(2, MindFusion.Diagramming.FitSize))
                    dicIds(box.id).Add(box.cc & box.docno)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws each link through the manager. Endpoints without a box get a placeholder node: the
    ''' source shows name, "not published", application number and filing date, while the target
    ''' lacks the date. A link without a colour gets a random one that GoodColor accepts. A nonzero
    ''' typ overrides each link's own type.
    ''' </summary>
    Private Sub BuildLinks(links As Dictionary(Of String, BoxLink), fcmng As FlowChartManager, Optional typ As Long = 0, Optional sAnchorPattern As String = "")
        Dim lgb As LinearGradientBrush
        Dim c As New Color

        Dim source As ShapeNode
        Dim target As ShapeNode
        Dim SubstituteFont As New SubstituteFont
        lgb = Nothing

        Dim blnNewTyp As Boolean = If(typ = 0, False, True)
        ' Reseeds the VB random generator before any colours are drawn for this set of links.
        Randomize(1002)
        Dim sTxt As String
        For Each bl As BoxLink In links.Values
            If CheckAbortThread() Then Exit Sub
            source = fcmng.GetBox(bl.fromId)
            target = fcmng.GetBox(bl.toId)
            If source Is Nothing And bl.fromMi IsNot Nothing Then
                sTxt = "<b>" & bl.fromMi.name & " - " & GetTxt(1961) & "</b>" & vbNewLine & GetTxt(1962) & " " & bl.fromMi.appno & vbNewLine & GetTxt(1254) & " " & Format(bl.fromMi.filed, "yyyy-MM-dd")
                source = fcmng.BuildBox(bl.fromId, sTxt, System.Drawing.StringFormat.GenericDefault, lgb, Nothing, Nothing, Nothing, 0, sAnchorPattern, "")
            End If
            If target Is Nothing And bl.toMi IsNot Nothing Then
                sTxt = "<b>" & bl.toMi.name & " - " & GetTxt(1961) & "</b>" & vbNewLine & GetTxt(1962) & " " & bl.toMi.appno
                target = fcmng.BuildBox(bl.toId, sTxt, System.Drawing.StringFormat.GenericDefault, lgb, Nothing, Nothing, Nothing, 0, sAnchorPattern, "")
            End If
            If bl.c Is Nothing Then
                Do
                    ' Int(256 * Rnd()) lies in 0 to 255, because Rnd returns values below 1, so
                    ' CByte cannot overflow.
                    c.Red = CByte(Int((256 * Rnd()) + 0))
                    c.Green = CByte(Int((256 * Rnd()) + 0))
                    c.Blue = CByte(Int((256 * Rnd()) + 0))
                Loop Until GoodColor(c)
                bl.c = c
            End If
            If blnNewTyp Then bl.typ = typ
            bl.arrow = fcmng.BuildConnection(source, target, bl.text, bl.c, bl.typ)
            ' Marks every link target with a gray outline, replacing the red outline from
            ' BuildBoxes. Boxes that are never a target therefore stay red.
            fcmng.GetBox(bl.toId).Pen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(System.Drawing.Color.Gray), 0.3)
        Next
    End Sub

    ''' <summary>
    ''' True only when every bit of flag is set in _flags. Example: with _flags = 3, FlagSet(1) and
    ''' FlagSet(2) are both true; with _flags = 2, FlagSet(1) is false.
    ''' </summary>
    Private Function FlagSet(flag As Long) As Boolean
        If (_flags And flag) = flag Then FlagSet = True Else FlagSet = False
    End Function

    ''' <summary>
    ''' Adds seven fixed 80 by 20 legend nodes in a row at x = 5 + 80·i, y = 5. Their fills match
    ''' GetBrsh (white, yellow, lime green, tomato, light blue), then orange for WO boxes, then
    ''' white with the red outline of boxes that have no incoming link. The ids Legend0 to Legend6
    ''' are what ShowHideLegend looks up.
    ''' </summary>
    Private Sub CreateLegend()
        For i As Long = 0 To 6
            If CheckAbortThread() Then Exit Sub
            Dim legend As ShapeNode = New ShapeNode
            ' The node is created by the diagram's factory on the UI thread. The lambda writes it
            ' back into the local variable before Invoke returns.
            _formFamilyChart.Invoke(New MethodInvoker(Sub() legend = _formFamilyChart.famDiag.Factory.CreateShapeNode(5 + 80 * i, 5, 80, 20)))
            legend.Shape = Shapes.Rectangle
            legend.Resize(80, 20)
            Select Case i
                Case 0
                    legend.Text = LngSelect.LocalisationDb.GetLng(695)
                    legend.Brush = New LinearGradientBrush(System.Drawing.Color.White, System.Drawing.Color.White, 90)
                Case 1
                    legend.Text = LngSelect.LocalisationDb.GetLng(77)
                    legend.Brush = New LinearGradientBrush(System.Drawing.Color.Yellow, System.Drawing.Color.White, 90)
                Case 2
                    legend.Text = LngSelect.LocalisationDb.GetLng(696)
                    legend.Brush = New LinearGradientBrush(System.Drawing.Color.LimeGreen, System.Drawing.Color.White, 90)
                Case 3
                    legend.Text = LngSelect.LocalisationDb.GetLng(697)
                    legend.Brush = New LinearGradientBrush(System.Drawing.Color.Tomato, System.Drawing.Color.White, 90)
                Case 4
                    legend.Text = LngSelect.LocalisationDb.GetLng(698)
                    legend.Brush = New LinearGradientBrush(System.Drawing.Color.LightBlue, System.Drawing.Color.White, 90)
                Case 5
                    legend.Text = LngSelect.LocalisationDb.GetLng(1954)
                    legend.Brush = New LinearGradientBrush(System.Drawing.Color.Orange, System.Drawing.Color.White, 90)
                Case 6
                    legend.Text = LngSelect.LocalisationDb.GetLng(1955)
                    legend.Brush = New LinearGradientBrush(System.Drawing.Color.White, System.Drawing.Color.White, 90)
                    legend.Pen = New Pen(New LinearGradientBrush(System.Drawing.Color.Red, System.Drawing.Color.Red, 90))
            End Select
            legend.Font = New System.Drawing.Font("Arial", 8, System.Drawing.GraphicsUnit.World)
            ' Keeps the red pen set for entry 6 and gives the other entries a black pen when none
            ' is set.
            If legend.Pen Is Nothing Then legend.Pen = New Pen(New SolidBrush(System.Drawing.Color.Black))
            legend.Pen.Width = 0.7
            legend.Locked = True
            legend.Id = "Legend" & i
            ' IgnoreLayout keeps the legend out of the grid and layered arrangements. It also
            ' leaves the legend out of the layer statistics the layered layouts use for overlap
            ' correction.
            legend.IgnoreLayout = True
            _formFamilyChart.Invoke(New MethodInvoker(Sub() _formFamilyChart.famDiag.Nodes.Add(legend)))

        Next
    End Sub

#End Region

#Region "Preparse Data"

#Region "XML grant decision"

    ''' <summary>
    ''' For the family members of EP and WO boxes, each procedural entry coded REF, ENP or WWE
    ''' yields a link from that box to the application named by the entry's priority country and
    ''' number. Any reverse link is removed first, so the direction always runs from the EP or WO
    ''' box. The link is added only when a box with the target id exists.
    ''' </summary>
    Private Sub addMultiAppLinksXML(ByRef oBoxes As List(Of FDBox), ByRef oLinks As Dictionary(Of String, BoxLink), ByVal documents As Dictionary(Of Long, Patent))
        Dim sRP As String
        Dim sRA As String
        Dim bl As BoxLink
        Dim lstMemIds As New List(Of String)
        ' A member id repeats once per priority box, so a member can be processed several times.
        ' The ContainsKey checks keep that from adding duplicates.
        Dim oBoxesEP As Collection = getBoxesByCc(oBoxes, "EP,WO")
        For Each box As FDBox In oBoxesEP
            lstMemIds.Add(CStr(box.memid))
        Next
        If lstMemIds.Count < 1 Then Exit Sub
        For Each aktMemId As String In lstMemIds
            If CheckAbortThread() Then Exit Sub
            For Each doc As Patent In documents.Values
                If doc.MemId = CDbl(aktMemId) Then
                    For Each prs As Patent.Prs.PrsValue In doc.PrsData.Prss
                        If prs.PrsCode = "REF" Or prs.PrsCode = "ENP" Or prs.PrsCode = "WWE" Then
                            ' The member id comes from this same collection, so a box is always
                            ' found here.
                            Dim box As FDBox = getBoxByMemId(oBoxesEP, doc.MemId)
                            sRA = prs.PrioCc
                            sRP = prs.PrioDocNo
                            bl = New BoxLink
                            bl.toMi.appcc = sRA
                            bl.toMi.appno = sRP
                            bl.buildToId()
                            bl.fromId = box.id
                            If oLinks.ContainsKey(bl.reverseUniqueId) Then oLinks.Remove(bl.reverseUniqueId)
                            If bl.fromId <> bl.toId And Not oLinks.ContainsKey(bl.UniqueId) And getBoxById(oBoxes, bl.toId) IsNot Nothing Then oLinks.Add(bl.UniqueId, bl)
                        End If
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same pattern for DE boxes with procedural code AH. The link runs from the DE box to the
    ''' named application and is labelled "Division". Both the reverse link and any link with the
    ''' same id are replaced, so this text wins. No box check is made on the target, so BuildLinks
    ''' may draw a placeholder for it.
    ''' </summary>
    Private Sub addDivisionsXML(ByRef oBoxes As List(Of FDBox), ByRef oLinks As Dictionary(Of String, BoxLink), ByVal documents As Dictionary(Of Long, Patent))
        Dim sparr As String
        Dim saPC As String
        Dim blDesc As BoxLink
        Dim lstMemIds As New List(Of String)
        Dim oBoxesEP As Collection = getBoxesByCc(oBoxes, "DE")
        For Each box As FDBox In oBoxesEP
            lstMemIds.Add(CStr(box.memid))
        Next
        If lstMemIds.Count < 1 Then Exit Sub
        For Each aktMemId As String In lstMemIds
            If CheckAbortThread() Then Exit Sub
            For Each doc As Patent In documents.Values
                If doc.MemId = CDbl(aktMemId) Then
                    For Each prs As Patent.Prs.PrsValue In doc.PrsData.Prss
                        If prs.PrsCode = "AH" Then
                            Dim box As FDBox = getBoxByMemId(oBoxesEP, doc.MemId)
                            saPC = prs.PrioCc
                            sparr = prs.PrioDocNo
                            ' A missing or one-character country in the procedural entry falls
                            ' back to the DE box's own country.
                            If Len(saPC) < 2 Then saPC = box.cc
                            blDesc = New BoxLink
                            blDesc.toMi.appcc = saPC
                            blDesc.toMi.appno = sparr
                            blDesc.buildToId()
                            blDesc.fromId = box.id
                            blDesc.text = "Division"
                            If oLinks.ContainsKey(blDesc.reverseUniqueId) Then oLinks.Remove(blDesc.reverseUniqueId)
                            If oLinks.ContainsKey(blDesc.UniqueId) Then oLinks.Remove(blDesc.UniqueId)
                            If blDesc.fromId <> blDesc.toId Then oLinks.Add(blDesc.UniqueId, blDesc)
                        End If
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Boxes whose application kind starts with "T" get a link from every EP or WO box with the
    ''' same application number. The source id is built from that EP or WO box's application data,
    ''' not taken from its box id.
    ''' </summary>
    Private Sub addTransLinksByAppNo(ByRef oBoxes As List(Of FDBox), ByRef oLinks As Dictionary(Of String, BoxLink))
        Dim oBoxesEP As Collection = getBoxesByCc(oBoxes, "EP,WO")
        Dim bl As BoxLink
        If oBoxesEP.Count = 0 Then Exit Sub
        For Each box As FDBox In oBoxes
            If Left(box.mi.appkd, 1) = "T" Then
                For Each boxEP As FDBox In oBoxesEP
                    If box.mi.appno = boxEP.mi.appno Then
                        bl = New BoxLink
                        bl.toId = box.id
                        bl.fromMi.CopyFrom(boxEP.mi)
                        bl.buildFromid()
                        If bl.fromId <> bl.toId And Not oLinks.ContainsKey(bl.UniqueId) Then oLinks.Add(bl.UniqueId, bl)
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Groups EP boxes by member id. Then, for every designated-country entry of a document with
    ''' that member id, it adds a DesignatedCountry to each of those boxes unless an equal one is
    ''' already present, keeping each list sorted after each addition.
    ''' </summary>
    Private Sub AddAdditionalDataXML(ByRef boxes As List(Of FDBox), ByVal documents As Dictionary(Of Long, Patent))
        Dim dicFBoxes As New Dictionary(Of Long, List(Of FDBox))
        Dim oBoxesEPActuallyUsed As New Collection
        Dim oBoxesEP As Collection = getBoxesByCc(boxes, "EP")
        For Each fd As FDBox In oBoxesEP
            If Not dicFBoxes.ContainsKey(fd.memid) Then dicFBoxes.Add(fd.memid, New List(Of FDBox))
            dicFBoxes(fd.memid).Add(fd)
        Next
        If dicFBoxes.Count <= 0 Then Exit Sub
        For Each doc As Patent In documents.Values
            If CheckAbortThread() Then Exit Sub
            For Each rsc As Patent.RsDsgCc.RsDsgCcValue In doc.RsDsgCcData.RsDsgCcs
                If dicFBoxes.ContainsKey(doc.MemId) Then
                    For Each fdbox As FDBox In dicFBoxes(doc.MemId)
                        Dim dsgCntr As New DesignatedCountry(rsc.Cc, rsc.Rs)
                        If Not fdbox.dsgcntrs.Contains(dsgCntr) Then fdbox.dsgcntrs.Add(dsgCntr)
                        fdbox.dsgcntrs.Sort()
                    Next
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' For links whose source id matches no box, it compares application numbers after stripping
    ''' leading zeros and prefixing the country. On the first box whose normalised number matches
    ''' but whose raw number differs, the source is rebound to that box. Example: US 0012345 and a
    ''' box with US 12345 both give US12345, so the link attaches to that box instead of a
    ''' placeholder.
    ''' </summary>
    Private Sub recheckNotPublished(ByRef oBoxes As List(Of FDBox), ByRef oLinks As Dictionary(Of String, BoxLink))
        For Each bl As BoxLink In oLinks.Values
            If Not OBoxesListContainsId(bl.fromId, oBoxes) Then
                Dim appNo As String = bl.fromMi.appno
                While appNo.StartsWith("0")
                    appNo = appNo.Substring(1)
                End While
                appNo = bl.fromMi.appcc & appNo
                Dim appSuccess As Boolean = False
                For Each box As FDBox In oBoxes
                    If Not appSuccess Then
                        Dim baseappNo As String = box.mi.appno
                        While baseappNo.StartsWith("0")
                            baseappNo = baseappNo.Substring(1)
                        End While
                        baseappNo = box.mi.appcc & baseappNo
                        If appNo = baseappNo And box.mi.appno <> bl.fromMi.appno Then
                            appSuccess = True
                            ' The dictionary key keeps the link's earlier UniqueId. That is
                            ' harmless because SplitLinks rebuilds all keys from fromId and toId.
                            bl.fromMi.CopyFrom(box.mi)
                            bl.buildFromid()
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    Private Function OBoxesListContainsId(id As String, lst As List(Of FDBox)) As Boolean
        For Each box As FDBox In lst
            If box.id = id Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Finds mutual pairs A→B and B→A and records each pair once, the partner going into
    ''' dicBlsUsedElements. It then keeps only the link running from the earlier-filed end to the
    ''' later-filed end as direct and moves the other into oIndirect. With equal filing dates, both
    ''' links stay direct.
    ''' </summary>
    Private Sub splitDoubleSided(ByRef oLinks As Dictionary(Of String, BoxLink), ByRef oIndirect As Dictionary(Of String, BoxLink))
        Dim dicBlsDoubleSided As New Dictionary(Of String, BoxLink)
        Dim dicBlsUsedElements As New Dictionary(Of String, BoxLink)
        For Each bl As BoxLink In oLinks.Values
            If oLinks.ContainsKey(bl.reverseUniqueId) Then
                If Not dicBlsUsedElements.ContainsKey(bl.UniqueId) Then
                    dicBlsDoubleSided.Add(bl.UniqueId, bl)
                    dicBlsUsedElements.Add(bl.reverseUniqueId, oLinks.Item(bl.reverseUniqueId))
                End If
            End If
        Next
        For Each bl As BoxLink In dicBlsDoubleSided.Values
            Dim blrev As BoxLink = dicBlsUsedElements(bl.reverseUniqueId)
            ' Example: bl runs from X to Y and Y was filed later, so the reverse Y→X becomes
            ' indirect and X→Y stays direct.
            If bl.toMi.filed > bl.fromMi.filed Then
                oIndirect.Add(blrev.UniqueId, blrev)
                oLinks.Remove(blrev.UniqueId)
            ElseIf bl.toMi.filed < bl.fromMi.filed Then
                oIndirect.Add(bl.UniqueId, bl)
                oLinks.Remove(bl.UniqueId)
            End If
        Next

    End Sub

#End Region

#End Region

#Region "Useful minor Functions for diagramm-build"

    ''' <summary>
    ''' Label by standardised status: raw 1 or 2 gives published, 3 or 4 granted, 5 dead, 7 utility,
    ''' and 6 or any unmapped value no label.
    ''' </summary>
    Private Function GetTextForRs(rs As Long) As String
        Select Case GetStandardRs(rs)
            Case 0 : Return ""
            Case 2 : Return "<b>published</b>"
            Case 4 : Return "<b>granted</b>"
            Case 8 : Return "<b>dead</b>"
            Case 16 : Return "<b>utility</b>"
            Case Else : Return ""
        End Select
    End Function

    Private Function TrimTitle(tit As String, l As Long) As String
        ' Cuts to l characters and adds "..." only when the title is more than 3 characters
        ' longer. Example with l = 80: 82 characters are cut to 80 without dots, and 90 characters
        ' give 80 plus "...".
        Dim t As String = Left(tit, l) & IIf(Len(tit) > l + 3, "...", "")
        ' Anything from the first "$" on is dropped, including the dots added above.
        If InStr(1, t, "$") > 0 Then
            t = Left(t, InStr(1, t, "$") - 1)
        End If
        ' A title that is entirely uppercase is lowercased, according to
        ' Common.Tools.Text.IsCompletlyUppercase.
        If Common.Tools.Text.IsCompletlyUppercase(t) Then
            t = t.ToLower()
        End If
        Return t
    End Function

    ''' <summary>
    ''' Fill by standardised status, the same mapping as GetTextForRs. The white and lime green
    ''' fills are partly transparent (alpha 150). Other values give Nothing, which BuildBox receives
    ''' as is.
    ''' </summary>
    Private Function GetBrsh(rs As Long) As MindFusion.Drawing.Brush
        Dim b As MindFusion.Drawing.Brush = Nothing
        Select Case GetStandardRs(rs)
            Case 0 : b = New LinearGradientBrush(System.Drawing.Color.FromArgb(150, System.Drawing.Color.White), System.Drawing.Color.FromArgb(150, System.Drawing.Color.White), 90)
            Case 2 : b = New LinearGradientBrush(System.Drawing.Color.Yellow, System.Drawing.Color.White, 90)
            Case 4 : b = New LinearGradientBrush(System.Drawing.Color.FromArgb(150, System.Drawing.Color.LimeGreen), System.Drawing.Color.FromArgb(150, System.Drawing.Color.White), 90)
            Case 8 : b = New LinearGradientBrush(System.Drawing.Color.Tomato, System.Drawing.Color.White, 90)
            Case 16 : b = New LinearGradientBrush(System.Drawing.Color.LightBlue, System.Drawing.Color.White, 90)
        End Select
        Return b
    End Function

    ''' <summary>
    ''' The last colour GoodColor accepted. It persists across links and builds of this instance, so
    ''' each new colour is compared only with the one accepted just before it.
    ''' </summary>
    Private defaultColor As Color

    ''' <summary>
    ''' Rejects a candidate whose summed component distance from the previous accepted colour is
    ''' below 50, or whose Brigthness lies outside 30 to 170. Example: previous (100,100,100)
    ''' against candidate (120,110,105) gives 20+10+5 = 35, which is rejected. An accepted colour
    ''' becomes the new reference.
    ''' </summary>
    Private Function GoodColor(c As Color) As Boolean
        If defaultColor IsNot Nothing Then
            Dim diff As Long = Math.Abs(CLng(defaultColor.Red) - CLng(c.Red)) + Math.Abs(CLng(defaultColor.Green) - CLng(c.Green)) + Math.Abs(CLng(defaultColor.Blue) - CLng(c.Blue))
            If diff < 50 Then
                Return False
            End If
        End If
        If c.Brigthness > 170 Or c.Brigthness < 30 Then
            Return False
        Else
            If defaultColor Is Nothing Then defaultColor = New Color
            defaultColor.SetValue(c.Red, c.Green, c.Blue)
            Return True
        End If
    End Function

    Private Function getBoxesByCc(ByRef oBoxes As List(Of FDBox), sCcCsv As String) As Collection
        Dim ord As New Collection
        ' Wrapping the list in commas makes each code match only as a whole entry. Example:
        ' "EP,WO" becomes ",EP,WO,", which contains ",WO," but would not match a longer code
        ' containing WO.
        sCcCsv = "," & sCcCsv & ","
        For Each box As FDBox In oBoxes
            If InStr(1, sCcCsv, "," & box.cc & ",") > 0 Then
                ord.Add(box)
            End If
        Next
        getBoxesByCc = ord
    End Function

    Private Function getBoxByMemId(ByRef oBoxes As Collection, lMemId As Long) As FDBox
        Dim box As FDBox
        Dim ord As New Collection
        For Each box In oBoxes
            ' Returns the first box with that member id, or Nothing.
            If box.memid = lMemId Then getBoxByMemId = box : Exit Function
        Next
        getBoxByMemId = Nothing
    End Function

    Private Function getBoxById(ByRef oBoxes As List(Of FDBox), sId As String) As FDBox
        For Each box As FDBox In oBoxes
            If box.id = sId Then getBoxById = box : Exit Function
        Next
        getBoxById = Nothing
    End Function

    ''' <summary>
    ''' Maps raw status codes onto the values the label and brush tables use: 1 or 2 to 2, 3 or 4 to
    ''' 4, 5 to 8, 6 to 0 and 7 to 16. Any other value passes through unchanged, for example 9 stays
    ''' 9 and so gets no label and no brush.
    ''' </summary>
    Private Function GetStandardRs(rs As Long) As Long
        GetStandardRs = rs
        If rs = 1 Or rs = 2 Then GetStandardRs = 2
        If rs = 3 Or rs = 4 Then GetStandardRs = 4
        If rs = 5 Then GetStandardRs = 8
        If rs = 6 Then GetStandardRs = 0
        If rs = 7 Then GetStandardRs = 16
    End Function

#End Region

#Region "visual layout"

    ''' <summary>
    ''' Runs off the UI thread, from the build worker or from FormDiag_Rebuild. Style 1 gives the
    ''' grid, 2 the horizontal layered layout, and any other value the vertical one. Errors are
    ''' reported and swallowed, and the final resize goes to the UI thread.
    ''' </summary>
    Private Sub SetSpecificStyle(style As Short)
        Try
            If style = 1 Then
                ' 1 = Standard (Grid)
                SetGridLayout()
            ElseIf style = 2 Then
                ' 2 = Layered (Horizontal)
                SetLayout_Layered_Horizontal()
            Else
                ' 3 = Layered (Vertical)
                SetLayout_Layered_Vertical()
            End If
            MakeEverythingAllRight(style)
            _formFamilyChart.Invoke(New MethodInvoker(AddressOf EVENT_SetScrollBarsAndAutoResize))
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every link to a polyline, replacing the cascading shape the layered layouts just set.
    ''' Auto routing is off only for the grid style. Anchor points are then reassigned for the new
    ''' shape.
    ''' </summary>
    Private Sub MakeEverythingAllRight(style As Short)
        For Each lk As DiagramLink In _formFamilyChart.famDiag.Links
            lk.Shape = LinkShape.Polyline
            If style = 1 Then
                lk.AutoRoute = False
            Else
                lk.AutoRoute = True
            End If
            lk.ReassignAnchorPoints()
        Next
    End Sub

    Private Sub SetGridLayout()
        Dim grd As New GridLayout
        grd.GridSize = 180
        grd.RandomSeed = 10
        grd.Iterations = 2500
        grd.SplitGraph = False
        grd.Margins = New System.Drawing.SizeF(15, 30)
        ' The second Arrange starts from the positions the first one left.
        grd.Arrange(_formFamilyChart.famDiag)
        grd.Arrange(_formFamilyChart.famDiag)
        For Each n As ShapeNode In _formFamilyChart.famDiag.Nodes
            ' Clearing the anchor pattern lets ReassignAnchorPoints attach links anywhere on the
            ' node.
            n.AnchorPattern = Nothing
            n.ReassignAnchorPoints()
        Next
        For Each l As DiagramLink In _formFamilyChart.famDiag.Links
            l.Shape = LinkShape.Polyline
        Next
    End Sub

    Private Sub SetLayout_Layered_Vertical()
        Dim layerLayout As New LayeredLayout
        layerLayout.Orientation = MindFusion.Diagramming.Layout.Orientation.Vertical
        layerLayout.NodeDistance = 20
        layerLayout.LayerDistance = 35
        layerLayout.SplitLayers = False
        ' Node sizes are ignored while spacing nodes, so wide boxes can overlap. The loop below
        ' corrects that within each layer.
        layerLayout.IgnoreNodeSize = True
        layerLayout.Margins = New System.Drawing.SizeF(15, 30)
        layerLayout.Arrange(_formFamilyChart.famDiag)

        For Each lk As DiagramLink In _formFamilyChart.famDiag.Links
            lk.Shape = LinkShape.Cascading
        Next

        For Each n As ShapeNode In _formFamilyChart.famDiag.Nodes
            n.AnchorPattern = AnchorPattern.TopInBottomOut
            n.ReassignAnchorPoints()
        Next

        Dim layers As New Dictionary(Of Integer, List(Of DiagramNode))
        Dim layer As Integer
        For Each n As DiagramNode In _formFamilyChart.famDiag.Nodes
            ' Nodes missing from the layout statistics, such as the legend, are skipped.
            If Not layerLayout.Statistics.NodeLayerIndices.ContainsKey(n) Then
                Continue For
            End If
            layer = layerLayout.Statistics.NodeLayerIndices.Item(n)
            If Not layers.ContainsKey(layer) Then layers(layer) = New List(Of DiagramNode)()
            layers(layer).Add(n)
        Next
        ' Sorts each layer by left edge and walks it from left to right. Each node that touches or
        ' overlaps its left neighbour moves to 5 units past that neighbour's right edge. Example:
        ' a neighbour ending at 150 and a node starting at 140 puts the node at 155. Because the
        ' walk uses updated bounds, the shifts cascade along the layer.
        For Each lst As List(Of DiagramNode) In layers.Values
            lst.Sort(AddressOf compareNodesX)
            Dim i As Integer
            For i = 1 To lst.Count - 1
                Dim n1 As DiagramNode = lst(i)
                Dim n2 As DiagramNode = lst(i - 1)
                If n1.Bounds.Left <= n2.Bounds.Right Then
                    n1.Move(n2.Bounds.Right + 5, n1.Bounds.Y)
                End If
            Next

        Next

    End Sub

    ''' <summary>
    ''' Mirror of the vertical layout with rows and columns swapped: links enter left and leave
    ''' right, and overlap in a layer is resolved along Y.
    ''' </summary>
    Private Sub SetLayout_Layered_Horizontal()
        Dim layerLayout As New LayeredLayout
        layerLayout.Orientation = MindFusion.Diagramming.Layout.Orientation.Horizontal
        layerLayout.NodeDistance = 20
        layerLayout.LayerDistance = 35
        layerLayout.IgnoreNodeSize = True
        layerLayout.SplitLayers = False
        layerLayout.Margins = New System.Drawing.SizeF(15, 30)
        layerLayout.Arrange(_formFamilyChart.famDiag)

        For Each lk As DiagramLink In _formFamilyChart.famDiag.Links
            lk.Shape = LinkShape.Cascading
        Next

        For Each n As ShapeNode In _formFamilyChart.famDiag.Nodes
            n.AnchorPattern = AnchorPattern.LeftInRightOut
            n.ReassignAnchorPoints()
        Next

        Dim layers As New Dictionary(Of Integer, List(Of DiagramNode))
        Dim layer As Integer
        For Each n As DiagramNode In _formFamilyChart.famDiag.Nodes
            If Not layerLayout.Statistics.NodeLayerIndices.ContainsKey(n) Then
                Continue For
            End If
            layer = layerLayout.Statistics.NodeLayerIndices.Item(n)
            If Not layers.ContainsKey(layer) Then layers(layer) = New List(Of DiagramNode)()
            layers.Item(layer).Add(n)
        Next
        For Each lst As List(Of DiagramNode) In layers.Values
            lst.Sort(AddressOf compareNodesY)
            Dim i As Integer
            For i = 1 To lst.Count - 1
                Dim n1 As DiagramNode = lst(i)
                Dim n2 As DiagramNode = lst(i - 1)
                ' Example: a neighbour ending at y 80 and a node starting at 75 moves the node to
                ' y 85. Later nodes in the same layer are checked against this new position.
                If n1.Bounds.Top <= n2.Bounds.Bottom Then
                    n1.Move(n1.Bounds.X, n2.Bounds.Bottom + 5)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Makes incoming links polylines unconditionally. Outgoing links change only when their Tag
    ''' equals lTag, or every one when lTag is 0 or below. The node loop starts at index 1, so the
    ''' first node in the collection is not visited.
    ''' </summary>
    Public Sub resetArrowStyle(lTag As Long, diagramm As Diagram)
        Dim link As DiagramLink
        Dim box As ShapeNode
        Dim FChartManager As New FlowChartManager(_formFamilyChart)
        Dim i As Long, l As Long
        For i = 1 To diagramm.Nodes.Count - 1
            box = diagramm.Nodes.Item(i)
            For l = 0 To box.IncomingLinks.Count - 1
                link = box.IncomingLinks(l)
                If Not link.Shape = LinkShape.Polyline Then
                    If lTag > 0 Then
                        link.Shape = LinkShape.Polyline
                    Else
                        link.Shape = LinkShape.Polyline
                    End If
                End If
            Next
            For l = 0 To box.OutgoingLinks.Count - 1
                link = box.OutgoingLinks(l)
                If Not link.Shape = LinkShape.Polyline Then
                    If lTag > 0 Then
                        If link.Tag = lTag Then
                            link.Shape = LinkShape.Polyline
                        End If
                    Else
                        link.Shape = LinkShape.Polyline
                    End If
                End If
            Next
        Next
    End Sub

    Private Function GetBoxByIndex(i As Long, diagramm As Diagram) As ShapeNode
        GetBoxByIndex = diagramm.FindNode(i)
    End Function

    ''' <summary>
    ''' Shows or hides the legend nodes by their ids. Ids without a node, such as after an aborted
    ''' build, are skipped.
    ''' </summary>
    Public Sub ShowHideLegend(diag As Diagram, show As Boolean)
        If show Then
            For i = 0 To 6
                If diag.FindNodeById("Legend" & i) Is Nothing Then Continue For
                diag.FindNodeById("Legend" & i).Visible = True
            Next
        Else
            For i = 0 To 6
                If diag.FindNodeById("Legend" & i) Is Nothing Then Continue For
                diag.FindNodeById("Legend" & i).Visible = False
            Next

        End If

    End Sub


#End Region

#Region "Events"

#Region "Thread"

    ''' <summary>
    ''' Re-raised from the form's Refreseh event through frmDiag_Refresh.
    ''' </summary>
    Public Delegate Sub RefreshEventHandler()
    Public Event Refresh As RefreshEventHandler

    ''' <summary>
    ''' Re-raised from the form's PatChange event with the document id the form passes.
    ''' </summary>
    Public Delegate Sub PatentChangedEventHandler(docId As String)
    Public Event PatentChanged As PatentChangedEventHandler

#End Region

#Region "Buttons etc."

    Private Sub frmDiag_Refresh() Handles _formFamilyChart.Refreseh
        RaiseEvent Refresh()
    End Sub

    Private Sub frmDiag_PatChange(docId As String) Handles _formFamilyChart.PatChange
        RaiseEvent PatentChanged(docId)
    End Sub

    ''' <summary>
    ''' Reapplies only the layout on a new thread. That thread is not stored in _buildThread, and
    ''' SetSpecificStyle makes no abort checks.
    ''' </summary>
    Private Sub FormDiag_Rebuild(style As Short) Handles _formFamilyChart.Rebuild
        Dim tStarter As ThreadStart = Sub() SetSpecificStyle(style)
        Dim newThread As New Thread(tStarter)
        newThread.Start()
    End Sub

    Public Sub EnableAll()
        _abortThread = False
        If _formFamilyChart IsNot Nothing Then _formFamilyChart.enableAll()
    End Sub

    ''' <summary>
    ''' A running worker sees the flag at its next CheckAbortThread, clears the diagram and stops.
    ''' </summary>
    Public Sub DisableAll()
        _abortThread = True
        If _formFamilyChart IsNot Nothing Then _formFamilyChart.disableAll()
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Local text table for the placeholder boxes in BuildLinks. Any unknown id comes back as its
    ''' number, for example GetTxt(5) returns "5". The legend uses LngSelect.LocalisationDb instead.
    ''' </summary>
    Private Function GetTxt(id As Long) As String

        Select Case id
            Case 77
                Return "published"
            Case 695
                Return "not specified"
            Case 696
                Return "granted"
            Case 697
                Return "dead"
            Case 698
                Return "utility"
            Case 1954
                Return "PCT"
            Case 1955
                Return "No Priority"
            Case 1961
                Return "not published"
            Case 1962
                Return "AppNo:"
            Case 1254
                Return "Filed:"
            Case Else
                Return id.ToString
        End Select

    End Function

#Region "Event:Threadcallback"

    ''' <summary>
    ''' Invoked on the UI thread as the worker's last step. It fits the chart into view, shows the
    ''' diagram and hides the loading indicator that Build turned on.
    ''' </summary>
    Private Sub EVENT_EndThread()
        _formFamilyChart.famDiagView.ZoomToFit()
        _formFamilyChart.famDiagView.Behavior = CType(8, MindFusion.Diagramming.Behavior)
        _formFamilyChart.famDiagView.ShowScrollbars = True
        _formFamilyChart.famDiagView.Visible = True
        _formFamilyChart.hostLoading.Visible = False
        _formFamilyChart.lblLoading.Visible = False
    End Sub

    ''' <summary>
    ''' UI-thread form of the clear that CheckAbortThread needs when called from a worker.
    ''' </summary>
    Private Sub EVENT_ClearDiagramm()
        _formFamilyChart.famDiag.ClearAll()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after each layout. It lets the diagram grow in all directions and fits
    ''' its bounds to the items with a margin of 10.
    ''' </summary>
    Private Sub EVENT_SetScrollBarsAndAutoResize()
        _formFamilyChart.famDiag.AutoResize = MindFusion.Diagramming.AutoResize.AllDirections
        _formFamilyChart.famDiag.ResizeToFitItems(10, False)
    End Sub

    ''' <summary>
    ''' Comparison used by List.Sort to order a layer by left edge before the overlap pass.
    ''' </summary>
    Private Shared Function compareNodesX(n1 As DiagramNode, n2 As DiagramNode) As Integer
        Return n1.Bounds.X.CompareTo(n2.Bounds.X)
    End Function

    ''' <summary>
    ''' Comparison used by List.Sort to order a layer by top edge in the horizontal layout.
    ''' </summary>
    Private Shared Function compareNodesY(n1 As DiagramNode, n2 As DiagramNode) As Integer
        Return n1.Bounds.Y.CompareTo(n2.Bounds.Y)
    End Function

#End Region

End Class
