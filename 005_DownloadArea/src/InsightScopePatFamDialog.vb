' Drives the patent-family InsightScope dialog. The options menu mirrors InsightScope display
' switches as checkmarks. These are read from InsightScope1 when the menu opens and written to
' InsightScope by each click handler. CreateInsightScopeTree builds the form's InsightScopeTree,
' configures its tree control, adds four top-level branches and wires the control's refresh and
' chart events.
Imports RentaRia.Migration
Imports InavOptionsUi
Imports DownloadArea.Common
Imports InavOptions
Imports SearchArea
Imports InavOptions.Win32
Imports InAVBasics

Imports System.Windows

Public Class InsightScopePatFamDialog

  Protected WithEvents InsightScopeTree As InsightScopeTree

#Region " VARIABLES"
  Private strCaption As String

  Private lngSearchID As String
  Private strXMLExport As String

  ' Frameheight for left pane
  Private intChartFrameHeight As Integer = 170

  Public FilterbarVisible As Boolean
  Public StatusBarVisible As Boolean
#End Region
#Region "#region mnu"
  ''' <summary>
  ''' Re-reads all seven switches each time the menu opens, so the checkmarks show current values
  ''' rather than the last clicks.
  ''' </summary>
  Private Sub MnuOptionen_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuOptionen.DropDownOpening

    appPublNumber.Checked = InsightScope1.ShowPubNumber
    appPriorNumber.Checked = InsightScope1.ShowPrio1Number
    priorYear.Checked = InsightScope1.ShowPrio1Year
    LenderNumber.Checked = InsightScope1.ShowApplicantName
    OriAppNumber.Checked = InsightScope1.ShowOriAppNo
    ' Inverted: a checked country filter means ShowAllCCs is False.
    ccFilterToolStripMenuItem.Checked = Not InsightScope1.ShowAllCCs
    TSMIStpFilterToolbar.Checked = InsightScope1.ShowFilterToolbar

  End Sub

  Private Sub appPubNumber_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles appPublNumber.Click
    ' Toggles the checkmark first, then stores its new state; the handlers below follow the same
    ' order.
    appPublNumber.Checked = Not appPublNumber.Checked
    InsightScope.ShowPubNumber = appPublNumber.Checked
  End Sub

  Private Sub appPriorNumber_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles appPriorNumber.Click
    appPriorNumber.Checked = Not appPriorNumber.Checked
    InsightScope.ShowPrio1Number = appPriorNumber.Checked
  End Sub

  Private Sub priorYear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles priorYear.Click
    priorYear.Checked = Not priorYear.Checked
    InsightScope.ShowPrio1Year = priorYear.Checked
  End Sub

  Private Sub LenderNumber_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LenderNumber.Click
    LenderNumber.Checked = Not LenderNumber.Checked
    InsightScope.ShowApplicantName = LenderNumber.Checked
  End Sub

  Private Sub OriAppNumber_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OriAppNumber.Click
    OriAppNumber.Checked = Not OriAppNumber.Checked
    InsightScope.ShowOriAppNo = OriAppNumber.Checked
  End Sub

  Private Sub ccFilterToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ccFilterToolStripMenuItem.Click
    ccFilterToolStripMenuItem.Checked = Not ccFilterToolStripMenuItem.Checked
    ' ShowAllCCs gets the inverse, so checking the filter turns ShowAllCCs off, and unchecking it
    ' shows all countries again.
    InsightScope.ShowAllCCs = Not ccFilterToolStripMenuItem.Checked
  End Sub

  Private Sub TSMIStpFilterToolbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSMIStpFilterToolbar.Click
    TSMIStpFilterToolbar.Checked = Not TSMIStpFilterToolbar.Checked
    InsightScope.ShowFilterToolbar = TSMIStpFilterToolbar.Checked
  End Sub
#End Region

  ' Select all entries of the tree and the table
  Private Sub TsbSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsbSelectAll.Click
    Me.InsightScope1.SelectAllEnties()
  End Sub

  Private Sub ShowMoreDetails_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                              Handles ShowMoreDetails.CheckedChanged

  End Sub

  Friend Overloads Sub CreateInsightScopeTree(ByVal inForm As DownLoadArea.InsightScopePatFamDialog)
    Dim InsightScopeTreeCtrl1 As InsightScopeTreeCtrl = inForm.InsightScopeTreeCtrl1

    ' Each call builds a fresh tree from the current result bunches and the form's charts,
    ' replacing any tree the form held.
    inForm.InsightScopeTree = New InsightScopeTree("InsightScope", InsightScope.lstResultBunches, inForm.CurrentCharts)
    inForm.InsightScopeTree.CreateTree()
    '
    ' InsightScopeTreeCtrl1
    '
    InsightScopeTreeCtrl1.AllowDrop = True
    InsightScopeTreeCtrl1.BackColor = System.Drawing.Color.LightGray
    ' The control is docked to the bottom at a fixed 2000 x 20 size, with result index 0 and
    ' drag-drop enabled. TreeHandler then links it to the new tree.
    InsightScopeTreeCtrl1.CurResultIndex = 0
    InsightScopeTreeCtrl1.Dock = System.Windows.Forms.DockStyle.Bottom
    InsightScopeTreeCtrl1.Location = New System.Drawing.Point(0, 0)
    InsightScopeTreeCtrl1.Name = "InsightScopeTreeCtrl1"
    InsightScopeTreeCtrl1.Size = New System.Drawing.Size(2000, 20)
    InsightScopeTreeCtrl1.TabIndex = 4
    InsightScopeTreeCtrl1.TreeHandler = inForm.InsightScopeTree

    ' The branches are added to inForm.InsightScopeTree in a fixed order: session, family cluster,
    ' LPN, classification. This is the tree created above.
    inForm.InsightScopeTree.TreeNodeRoot.Nodes.Add(InsightScope.CreateSessionBranch)
    inForm.InsightScopeTree.TreeNodeRoot.Nodes.Add(InsightScope.CreateFamilyClusterBranch)
    inForm.InsightScopeTree.TreeNodeRoot.Nodes.Add(InsightScope.CreateLPNBranch)
    inForm.InsightScopeTree.TreeNodeRoot.Nodes.Add(InsightScope.CreateClassificationBranch)

    ' Both handlers are methods of this instance, so a refreshTree event repopulates
    ' Me.InsightScopeTree. That is the new tree only when inForm is this form. Each call adds the
    ' handlers again, so calling twice on one control runs each handler twice per event.
    AddHandler InsightScopeTreeCtrl1.refreshTree, AddressOf PopulateInsightScopeTree
    AddHandler InsightScopeTreeCtrl1.showChart, AddressOf showChartBranch
  End Sub

  Friend Overloads Sub PopulateInsightScopeTree()
    ' Passes this form's current tree, so filling acts on whatever tree CreateInsightScopeTree
    ' last assigned to this form.
    InsightScope.PopulateInsightScopeTree(Me.InsightScopeTree) 'Me.popuate if also the display should change
  End Sub

End Class
