' Shows citation trees in tabs, one tab per member id, with a single diagram view (DiagramView1)
' and diagram (treeDiag) that move into whichever tab is selected. Per-tree state is a TreeBuilder
' kept in Glob.DiagLst, keyed by the member id text that also serves as each tab's Name. Before
' the view leaves a tree, its zoom and scroll are saved into the entry for Glob.lastActiveMemId. A
' right click on a node opens that node's tree in a new tab, and a double click raises PatChange.
' The filter, layout and title buttons change the current TreeBuilder and then rebuild treeDiag
' from it, while export and print render treeDiag to a bitmap.
Imports MindFusion
Imports Common.Diagnostics
Imports VelneZa
Imports LngSelect
Imports System.Drawing.Printing
Imports System.Windows.Forms
Public Class frmShwTree
    ''' <summary>
    ''' True keeps the view in DoNothing behaviour. btnLock flips it, and DisableAll and EnableAll
    ''' read it to pick the matching lock image.
    ''' </summary>
    Private locked As Boolean = True
    ''' <summary>
    ''' Set just before a new tab is selected, so the SelectedIndexChanged handler skips its work
    ''' once. That handler always resets it to False.
    ''' </summary>
    Private doNothing As Boolean = False 'stops the generation of tab after a tree has been displayed

    ''' <summary>
    ''' Raised on a node double click, with every field parsed out of the clicked node's Id.
    ''' </summary>
    Public Event PatChange(ByVal docId As String, ByVal memid As Integer, _
                           ByVal CC As String, ByVal docno As String, _
                           ByVal kd As String, ByVal status As Integer)

    ''' <summary>
    ''' Written by every constructor, so it refers to the most recently created window.
    ''' </summary>
    Private Shared _instance As frmShwTree

    ''' <summary>
    ''' The tree window last made, while it is not closed; Nothing before the first. The main
    ''' window hides and shows it with its own.
    ''' </summary>
    Public Shared ReadOnly Property FormfrmShwTreeInstance As frmShwTree
        Get
            ' A disposed window is reported as Nothing, so callers never get a closed form.
            If _instance Is Nothing OrElse _instance.IsDisposed Then Return Nothing
            Return _instance
        End Get
    End Property

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' A window created later replaces this one as the shared instance.
        _instance = Me
    End Sub

    Private Sub frmShwTree_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnHelp.Text = "?"
        btnHelp.Font = New Font(btnHelp.Font, FontStyle.Bold)
        btnHelp.ForeColor = Color.Blue
        btnHelp.ToolTip = LngSelect.LocalisationDb.GetLng(2511)
        btnHelp.ButtonStyle = Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
    End Sub

    '----------------------------------------------------------
    '--------Event function when a Node is clicked-------------
    '----------------------------------------------------------
    Private Sub treeDiag_NodeClicked(ByVal sender As Object, ByVal e As MindFusion.Diagramming.NodeEventArgs) Handles treeDiag.NodeClicked
        Dim com As New Common
        If e.MouseButton = Windows.Forms.MouseButtons.Right Then
            Dim DiagTemp As LngSelect.LocalisedControls.TabPage
            ' Saves the current view into the tree being left, so returning to its tab can restore
            ' the view. This expects Glob.lastActiveMemId to already have an entry.
            Glob.DiagLst(Glob.lastActiveMemId).zoomFactor = DiagramView1.ZoomFactor
            Glob.DiagLst(Glob.lastActiveMemId).scrollX = DiagramView1.ScrollX
            Glob.DiagLst(Glob.lastActiveMemId).scrollY = DiagramView1.ScrollY
            Dim tree As New TreeBuilder
            ' The member id comes from the node's Id. Each id gets one tree. Right-clicking a node
            ' whose id is already open only selects its existing tab.
            If Not Glob.DiagLst.ContainsKey(com.boxIdParser(e.Node.Id, "Memid")) Then
                Glob.DiagLst.Add(com.boxIdParser(e.Node.Id, "Memid"), tree)
                ' tree.rootPat is read straight after this call, so CreateNewTab must have filled
                ' it.
                tree.CreateNewTab(com.boxIdParser(e.Node.Id, "Memid"), Me)
                ' The caption joins CC, docno and kd with no separator. For example, "EP",
                ' "123456" and "A1" give "EP123456A1".
                DiagTemp = New LngSelect.LocalisedControls.TabPage(tree.rootPat.cc + tree.rootPat.docno + tree.rootPat.kd)
                ' A control has one parent, so adding the shared view here takes it out of the tab
                ' it was in.
                DiagTemp.Controls.Add(DiagramView1)
                DiagTemp.BackColor = System.Drawing.Color.White
                ' The tab handler, filter, layout and title handlers look up Glob.DiagLst by this
                ' name, so it must equal the dictionary key.
                DiagTemp.Name = tree.rootPat.memid.ToString
                TabCtrl.TabPages.Add(DiagTemp)
                ' CreateNewTab has already prepared this tree, and the zoom was saved above. The
                ' handler's save and TabChanged call must not run for this selection.
                doNothing = True
                TabCtrl.SelectedTab = DiagTemp
                btnTitle.Checked = tree.showTitle
            Else
                For Each tp As LngSelect.LocalisedControls.TabPage In TabCtrl.TabPages
                    ' If several tabs carry the same name, each match is selected in turn, and the
                    ' last one stays selected.
                    If tp.Name = com.boxIdParser(e.Node.Id, "Memid") Then
                        TabCtrl.SelectedTab = tp
                    End If
                Next
            End If
        End If
    End Sub

    '----------------------------------------------------------
    '--------Event function when a different tab is chosen-----
    '----------------------------------------------------------
    Private Sub tabCtrl_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabCtrl.SelectedIndexChanged
        Dim tree As TreeBuilder = Nothing
        If doNothing = False Then

            ' Checked with ContainsKey because the entry of the tree being left may already be
            ' removed when its last tab closed.
            If Glob.DiagLst.ContainsKey(Glob.lastActiveMemId) Then
                Glob.DiagLst(Glob.lastActiveMemId).zoomFactor = DiagramView1.ZoomFactor
                Glob.DiagLst(Glob.lastActiveMemId).scrollX = DiagramView1.ScrollX
                Glob.DiagLst(Glob.lastActiveMemId).scrollY = DiagramView1.ScrollY
            End If
            ' A tab with an empty Name has no tree entry and is left as it is.
            If Not TabCtrl.SelectedTab.Name = "" Then
                ' Every other tab name must be a key in Glob.DiagLst, or this lookup throws.
                tree = Glob.DiagLst(TabCtrl.SelectedTab.Name)

                tree.TabChanged(TabCtrl.SelectedTab.Name)
                TabCtrl.SelectedTab.Controls.Add(DiagramView1)
                btnTitle.Checked = tree.showTitle
            End If
        End If
        ' Reset outside the If, so one doNothing = True suppresses exactly one tab change.
        doNothing = False
    End Sub

    '----------------------------------------------------------
    '--------Event function for the zoom function--------------
    '----------------------------------------------------------
    Private Sub frmShwTree_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' The wheel zooms only while Ctrl is held. A positive Delta zooms in, and zero or negative
        ' zooms out.
        If My.Computer.Keyboard.CtrlKeyDown Then
            If e.Delta > 0 Then
                DiagramView1.ZoomIn()
            Else
                DiagramView1.ZoomOut()
            End If
        End If
    End Sub
    '----------------------------------------------------------
    '--------Event function when zooming in--------------------
    '----------------------------------------------------------
    Private Sub btnZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomIn.Click
        DiagramView1.ZoomIn()
    End Sub
    '----------------------------------------------------------
    '--------Event function when zooming out-------------------
    '----------------------------------------------------------
    Private Sub btnZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomOut.Click
        DiagramView1.ZoomOut()
    End Sub

    '----------------------------------------------------------
    '--------------------Event click when fit button clicked-----------
    '----------------------------------------------------------
    Private Sub btnFit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFit.Click
        DiagramView1.ZoomToFit()
    End Sub

    '----------------------------------------------------------
    '--------------------Event click when lock button clicked-----------
    '----------------------------------------------------------
    Private Sub btnLock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLock.Click
        ' Unlocked uses LinkShapes, so the user can draw links between nodes. Locked uses
        ' DoNothing, so mouse edits are ignored. The images set here match the ones DisableAll and
        ' EnableAll choose.
        If locked Then
            locked = False
            DiagramView1.Behavior = MindFusion.Diagramming.Behavior.LinkShapes
            btnLock.Image = My.Resources.unlocked
            btnLock.Text = LngSelect.LocalisationDb.GetLng(1948)
        Else
            locked = True
            DiagramView1.Behavior = MindFusion.Diagramming.Behavior.DoNothing
            btnLock.Image = My.Resources.locked2
            btnLock.Text = LngSelect.LocalisationDb.GetLng(1944)
        End If
    End Sub

    '----------------------------------------------------------
    '--------Event function when a Node is double clicked------
    '----------------------------------------------------------
    Private Sub treeDiag_NodeDoubleClicked(ByVal sender As Object, ByVal e As MindFusion.Diagramming.NodeEventArgs) Handles treeDiag.NodeDoubleClicked
        Dim com As New Common
        ' Legend nodes carry no patent fields in their Id, so double-clicking them does nothing.
        If e.Node.Id <> "Legend" And e.Node.Id <> "LegendAss" And e.Node.Id <> "LegendAssTop10" And e.Node.Id <> "LegendRs" Then
            RaiseEvent PatChange(com.boxIdParser(e.Node.Id, "DocId"), com.boxIdParser(e.Node.Id, "Memid"), _
                                 com.boxIdParser(e.Node.Id, "CC"), com.boxIdParser(e.Node.Id, "Docno"), _
                                 com.boxIdParser(e.Node.Id, "KD"), _
                                 com.boxIdParser(e.Node.Id, "Status"))

        End If
    End Sub

    '-----------------------------------------------------------------------------------------------
    '------Event if the mouse is moving(if the cursor is on an element, the fitting of the text will be checked---------
    '-----------------------------------------------------------------------------------------------
    Private Sub DiagramView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DiagramView1.MouseMove
        Dim diagramPoint As System.Drawing.Point
        Dim com As New Common
        diagramPoint.X = e.X
        diagramPoint.Y = e.Y
        Dim position As System.Drawing.PointF = DiagramView1.ClientToDoc(diagramPoint)
        ' The mouse position is turned into document coordinates so it can be hit-tested against
        ' diagram items.
        Dim item As MindFusion.Diagramming.DiagramItem = treeDiag.GetItemAt(position, False)
        Dim shNd As MindFusion.Diagramming.ShapeNode
        ' Every move first resets every non-legend node to pen width 1 and a text-fitted width.
        ' This way a highlight lasts only while the pointer stays on the assignee legend.
        For Each shNd In treeDiag.Nodes
            If shNd.Id <> "Legend" And shNd.Id <> "LegendAss" And shNd.Id <> "LegendAssTop10" And shNd.Id <> "LegendRs" Then
                ' KeepHeight changes only the width, so rows keep their layout while long text
                ' still fits.
                shNd.ResizeToFitText(MindFusion.Diagramming.FitSize.KeepHeight)
                If shNd.Pen IsNot Nothing Then
                    ' The pen is changed and then assigned back, so the node takes the new width.
                    Dim t As MindFusion.Drawing.Pen = shNd.Pen
                    t.Width = 1
                    shNd.Pen = t
                End If
            End If
        Next


        If item IsNot Nothing Then
            If item.Id = "LegendAss" Then
                ' The legend's tooltip holds the assignee value. It is compared with the "Ass"
                ' field parsed from each node's Id.
                Dim ass As String = item.ToolTip
                For Each shNd In treeDiag.Nodes

                    If shNd.Id <> "Legend" And shNd.Id <> "LegendAss" And shNd.Id <> "LegendAssTop10" And shNd.Id <> "LegendRs" Then
                        Dim shndAss As String = com.boxIdParser(shNd.Id, "Ass")
                        If shndAss = ass Then
                            If shNd.Pen Is Nothing Then
                                ' Nodes without a pen get a new black pen of width 3, so they are
                                ' highlighted like the rest.
                                shNd.Pen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(Color.Black), 3)
                            Else
                                Dim t As MindFusion.Drawing.Pen
                                t = shNd.Pen
                                t.Width = 3
                                shNd.Pen = t
                            End If
                            ' Resized again after the pen is widened, so the text still fits the
                            ' box.
                            shNd.ResizeToFitText(MindFusion.Diagramming.FitSize.KeepHeight)
                        End If
                    End If
                Next
            End If
        End If

    End Sub

    '----------------------------------------------------------
    '--------Event click when switch layer    button clicked-----------
    '----------------------------------------------------------
    Private Sub btnSwtchLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSwtchLayer.Click
        Dim frm As New frmSelectLayout
        ' Whichever way the dialog closes, the style of the current tree is reapplied below.
        frm.ShowDialog()
        Dim tree As TreeBuilder = Nothing

        ' An empty name or "tab1" (in any case) has no tree entry, so no style is applied.
        If Not String.IsNullOrEmpty(TabCtrl.SelectedTab.Name) And (Not TabCtrl.SelectedTab.Name.ToLower = "tab1") Then

            tree = Glob.DiagLst(TabCtrl.SelectedTab.Name)

        End If

        If tree IsNot Nothing Then

            tree.setStyle(treeDiag)
        End If

    End Sub

    '----------------------------------------------------------
    '--------Event click when filter button clicked------------
    '----------------------------------------------------------
    Private Sub btnFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilter.Click
        Dim disabler As NodeDisabler
        Dim frm As New frmFilters
        Dim highlighter As assHighlighting
        Dim tree As TreeBuilder = Nothing
        ' The filter dialog reads and writes the filter settings on this TreeBuilder. If the
        ' dialog is cancelled, nothing below runs.
        tree = Glob.DiagLst(TabCtrl.SelectedTab.Name)
        frm.setTreeBuilder(tree)
        frm.Init()
        frm.ShowDialog()
        If frm.DialogResult <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        disabler = New NodeDisabler(tree)
        highlighter = New assHighlighting(tree)
        ' Every category is re-enabled first, so the new filters start from a full tree instead of
        ' stacking on earlier ones.
        disabler.enableAllCountrys()
        disabler.enableAllStati()
        disabler.enableAllYears()
        disabler.EnableAllRs()
        disabler.enableAllAssignees()

        If tree.useCCFilter Then
            disabler.disableByCountrys()
        End If

        If tree.useStatusFilter Then
            ' 1, 2 and 4 each keep one status: 1 keeps the read nodes, 2 the not-relevant ones and
            ' 4 the unread ones. 16, 8 and 32 each hide one status: 16 hides unread, 8 hides
            ' not-relevant and 32 hides read. Any other value leaves every status enabled.
            If tree.statusFilterVal = 1 Then
                disabler.disableNotRel()
                disabler.disableUnread()
            ElseIf tree.statusFilterVal = 2 Then
                disabler.disableRead()
                disabler.disableUnread()
            ElseIf tree.statusFilterVal = 4 Then
                disabler.disableRead()
                disabler.disableNotRel()
            ElseIf tree.statusFilterVal = 16 Then
                disabler.disableUnread()
            ElseIf tree.statusFilterVal = 8 Then
                disabler.disableNotRel()
            ElseIf tree.statusFilterVal = 32 Then
                disabler.disableRead()
            End If
        End If

        If tree.useYearFilter Then
            ' The start year and the end year are applied as separate passes.
            disabler.disableByStartYear(tree.yearFilterStart)
            disabler.disableByEndYear(tree.yearFilterEnd)
        End If

        If tree.useRsFilter Then
            ' Each legal-status flag is applied independently, so any combination can be hidden at
            ' once.
            If tree.disableDead Then
                disabler.disableDead()
            End If
            If tree.disableGranted Then
                disabler.disableGranted()
            End If
            If tree.disablePublished Then
                disabler.disablePublished()
            End If
            If tree.disableNotSpecified Then
                disabler.disableNotSpecified()
            End If
            If tree.disableUtility Then
                disabler.disableUtility()
            End If
        End If

        If tree.useAssFilter Then
            disabler.disableByAss()
        End If

        ' The diagram is rebuilt from the tree with the disabled nodes, and then zoomed to show
        ' all of it.
        tree.recreateDiagAfterFilters(treeDiag)
        DiagramView1.ZoomToFit()
    End Sub

    '----------------------------------------------------------
    '--------Method to disable all Elements--------------------
    '----------------------------------------------------------
    Public Sub DisableAll()
        ' The grey lock image is chosen from the lock state, so EnableAll can later restore the
        ' matching coloured one.
        If locked Then
            btnLock.Image = My.Resources.locked2Gray
        Else
            btnLock.Image = My.Resources.unlockedGray
        End If
        btnZoomIn.Image = My.Resources.ZoomPlusGray2
        btnZoomOut.Image = My.Resources.ZoomMinusGray
        btnFit.Image = My.Resources.FitGray

        btnLock.Enabled = False
        ' Only the lock, layout, filter and zoom buttons are disabled. Title, export, print and
        ' help stay as they were.
        btnSwtchLayer.Enabled = False
        btnFilter.Enabled = False
        btnZoomIn.Enabled = False
        btnZoomOut.Enabled = False
        btnFit.Enabled = False

        ' Clears the shared diagram, so no tree stays visible while the window is disabled.
        treeDiag.ClearAll()
    End Sub

    '----------------------------------------------------------
    '--------Method to enable all Elements---------------------
    '----------------------------------------------------------
    Public Sub EnableAll()
        If locked Then
            btnLock.Image = My.Resources.locked2
        Else
            btnLock.Image = My.Resources.unlocked
        End If
        btnZoomIn.Image = My.Resources.ZoomPlus2
        btnZoomOut.Image = My.Resources.ZoomMinus
        btnFit.Image = My.Resources.Fit

        btnLock.Enabled = True
        btnSwtchLayer.Enabled = True
        btnFilter.Enabled = True
        btnZoomIn.Enabled = True
        btnZoomOut.Enabled = True
        btnFit.Enabled = True


    End Sub

    '----------------------------------------------------------
    '--------Event when closing a tab---------------------
    '----------------------------------------------------------
    Private Sub TabCtrl_TabClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabCtrl.TabClosing
        ' Closing the only remaining tab closes the whole window.
        If TabCtrl.TabPages.Count = 1 Then
            Me.Close()
        ElseIf TabCtrl.TabPages.Cast(Of TabPage)().Count(Function(tp) tp.Name = e.TabPage.Name) = 1 Then
            ' A tree opened twice has two tabs on one entry; the entry goes with its last tab.
            Glob.DiagLst.Remove(e.TabPage.Name)
        End If
    End Sub

    '-----------------------------------------------------------------------------------------------------------------
    '-----------------Event when clicking the title button-----------------------
    '-----------------------------------------------------------------------------------------------------------------
    Private Sub btnTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTitle.Click
        Dim tree As TreeBuilder = Nothing
        ' Tabs without a tree entry, such as an unnamed tab, ignore the button.
        If Not Glob.DiagLst.ContainsKey(TabCtrl.SelectedTab.Name) Then
            Exit Sub
        End If
        tree = Glob.DiagLst(TabCtrl.SelectedTab.Name)
        ' The checked state is stored on the tree, so switching back to this tab restores the
        ' button. The diagram is rebuilt with the same method the filters use, so filters stay
        ' applied.
        If btnTitle.Checked Then
            tree.showTitle = True
        Else
            tree.showTitle = False
        End If
        tree.recreateDiagAfterFilters(treeDiag)
    End Sub

    '----------------------------------------------------------
    '--------Event function when the citation tree should be exported as a JPG picture-------------
    '----------------------------------------------------------
    Private Sub sipBtnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipBtnExport.Click
        ' An exception before the image exists shows the size message; a later one shows its own.
        Dim bm As Bitmap = Nothing
        Try
            SaveFileDialog1.FileName = "CitationTree"
            ' The filter offers only .jpg files, and the bitmap is saved as JPEG whatever name is
            ' typed.
            SaveFileDialog1.Filter = "JPEG Files (*.jpg)|*.jpg"
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim Filestr As String = SaveFileDialog1.FileName
                ' CreateImage renders the whole diagram at once. If that fails, bm is still
                ' Nothing, and the catch shows the size message.
                bm = treeDiag.CreateImage()
                bm.Save(Filestr, System.Drawing.Imaging.ImageFormat.Jpeg)

            End If
        Catch ex As Exception
            If bm Is Nothing Then
                MsgBox("The Citation tree is too big to be exported!")
            Else
                ErrorReporting.ReportError(ex)
                MsgBox(ex.Message)
            End If
        Finally
            ' Runs on success, on failure and on cancel, so the bitmap never outlives the click.
            If bm IsNot Nothing Then
                bm.Dispose()
            End If
        End Try

    End Sub

    '----------------------------------------------------------
    '--------Event function when the citation tree should be printed-------------
    '----------------------------------------------------------
    Private Sub sipBtnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipBtnPrint.Click
        Dim printDialog As New PrintDialog()

        ' Set on every print, so the tree always prints landscape.
        PrintDocument1.DefaultPageSettings.Landscape = True


        PrintDocument1.DocumentName = "CitationTree"
        printDialog.Document = PrintDocument1

        If printDialog.ShowDialog() = DialogResult.OK Then
            PrintDocument1.Print()
        End If
    End Sub

    ''' <summary>
    ''' Prints the whole diagram on one page. The bitmap is shrunk to fit inside the printable width
    ''' plus 200 and the printable height minus 450, and both sides are divided by the same factor
    ''' so the shape is kept.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Dim graphics As Graphics = e.Graphics
        Dim bm As Bitmap = treeDiag.CreateImage
        Dim newWidth As Integer = 0
        Dim newHeight As Integer = 0
        Dim rWf As Double = 0
        Dim rHf As Double = 0
        Dim rf As Double = 0


        If bm.Width > e.PageSettings.PrintableArea.Width + 200 Then
            newWidth = e.PageSettings.PrintableArea.Width + 200

        Else
            newWidth = bm.Width
        End If
        If bm.Height > e.PageSettings.PrintableArea.Height - 450 Then
            newHeight = e.PageSettings.PrintableArea.Height - 450
        Else
            newHeight = bm.Height
        End If

        ' The ratios stay 0 when a side already fits. Only the larger ratio is used below.
        If newHeight < bm.Height Then
            rHf = bm.Height / newHeight
        End If
        If newWidth < bm.Width Then
            rWf = bm.Width / newWidth
        End If
        If rHf > 0 Or rWf > 0 Then
            If rHf > rWf Then
                rf = rHf
            Else
                rf = rWf
            End If
        End If
        ' For example, a 2000x1000 bitmap on a 1069x826 printable area gives limits of 1269 and
        ' 376. The ratios are 1.58 and 2.66, so rf is 2.66 and the image becomes 752x376.
        ' Assigning the Double results to Integer rounds them.
        If rf > 0 Then
            newWidth = bm.Width / rf
            newHeight = bm.Height / rf
        End If

        ' Drawn at offset 50,50 in page units.
        graphics.DrawImage(bm, 50, 50, newWidth, newHeight)
        bm.Dispose()
        graphics.Dispose()
        ' Always one page: a large tree is shrunk rather than split across pages.
        e.HasMorePages = False
    End Sub
    '----------------------------------------------------------
    '--------Event click when help button is clicked-----------
    '----------------------------------------------------------
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click, Me.HelpRequested
        ' Also handles HelpRequested, so F1 opens the same help.
        Try
            Dim sUopts As ServerUserOptions = ServerUserOptions.UserOptions


            ' The target comes from a server option whose key ends with the selected language in
            ' upper case, so "de" reads "G_Lnk_Help_CitationTree_DE". Process.Start opens it with
            ' the shell. Any failure is reported and shown.
            System.Diagnostics.Process.Start( _
                 sUopts.ValStr("G_Lnk_Help_CitationTree_" & LngSelect.LocalisationDb.SelectedLng.ToUpper))
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
