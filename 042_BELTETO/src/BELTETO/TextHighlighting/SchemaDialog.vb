Imports System.IO
Imports Common.Forms
Imports TF = SIP.TextFormatting

Namespace BELTETO.TextHighlighting

    ''' <summary>
    ''' Editor of a highlighting schema: its groups with their synonyms in a tree (the check box
    ''' shows or hides one), editing, deleting, moving by drag and drop, opening and saving schema
    ''' files, import of schema files and of the old list format, export to that format.
    ''' </summary>
    Public Class SchemaDialog
        Inherits SipSimpleForm

        ''' <summary>
        ''' WithEvents lets the Handles clause of m_schema_Changed receive the schema's synonym and
        ''' group events; setting this field to Nothing in OnFormClosed also detaches that handler.
        ''' </summary>
        Protected WithEvents m_schema As Schema
        Protected m_isClosed As Boolean
        ''' <summary>
        ''' True while BuildTree fills the tree, so m_tree_AfterCheck ignores the Checked values set
        ''' there instead of writing them back to the groups and synonyms.
        ''' </summary>
        Protected m_building As Boolean
        ''' <summary>
        ''' Set once a rebuild is queued with BeginInvoke; changes arriving before it runs are
        ''' dropped, because that one rebuild reads the whole schema.
        ''' </summary>
        Protected m_rebuildPending As Boolean
        ''' <summary>
        ''' Top-level nodes carry a SynonymGroup in Tag and their child nodes a Synonym; the
        ''' commands and drag handlers below tell them apart by that type.
        ''' </summary>
        Protected WithEvents m_tree As New TreeView
        Protected m_tools As New FlowLayoutPanel

        Public Sub New(ByVal schema As Schema)
            m_schema = schema
            Name = "SchemaDialog"
            Text = GetLng(2431) & " - " & schema.Name
            Size = New Size(420, 520)
            ShowInTaskbar = False
            m_tree.Dock = DockStyle.Fill
            m_tree.CheckBoxes = True
            m_tree.HideSelection = False
            m_tree.AllowDrop = True
            m_tools.Dock = DockStyle.Top
            m_tools.AutoSize = True
            AddButton(GetLng(2465), AddressOf NewGroup_Click)
            AddButton(GetLng(2459), AddressOf NewSynonym_Click)
            AddButton("Edit", AddressOf Edit_Click)
            AddButton("Delete", AddressOf Delete_Click)
            AddButton("Open...", AddressOf Open_Click)
            AddButton("Save as...", AddressOf SaveAs_Click)
            AddButton("Import...", AddressOf Import_Click)
            AddButton("Export...", AddressOf Export_Click)
            ' The tree is added before the tools panel; WinForms docks the later-added panel
            ' first, so it takes the top and the tree fills the rest.
            Controls.Add(m_tree)
            Controls.Add(m_tools)
            ' Adding or removing a group arrives through these list events, not through the
            ' Handles clause, so they are attached by hand here and detached in OnFormClosed.
            AddHandler CType(m_schema, UO.IUserObjectList(Of SynonymGroup)).ItemAdded, AddressOf SchemaChanged
            AddHandler CType(m_schema, UO.IUserObjectList(Of SynonymGroup)).ItemRemoved, AddressOf SchemaChanged
            ' The window handle does not exist yet at this point, so SchemaChanged would build at
            ' once anyway; the tree is filled directly.
            BuildTree()
        End Sub

        Private Sub AddButton(ByVal caption As String, ByVal onClick As EventHandler)
            Dim btn As New Button With {.Text = caption, .AutoSize = True}
            AddHandler btn.Click, onClick
            m_tools.Controls.Add(btn)
        End Sub

        ''' <summary>
        ''' True once the dialog was closed; Schema.ShowDialog then makes a new one.
        ''' </summary>
        Public ReadOnly Property IsClosed() As Boolean
            Get
                Return m_isClosed
            End Get
        End Property

        ''' <summary>
        ''' Detaching both list handlers stops the schema from calling into a closed dialog; with
        ''' m_schema cleared, a BuildTree still queued by BeginInvoke returns at once.
        ''' </summary>
        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            m_isClosed = True
            RemoveHandler CType(m_schema, UO.IUserObjectList(Of SynonymGroup)).ItemAdded, AddressOf SchemaChanged
            RemoveHandler CType(m_schema, UO.IUserObjectList(Of SynonymGroup)).ItemRemoved, AddressOf SchemaChanged
            m_schema = Nothing
            MyBase.OnFormClosed(e)
        End Sub

#Region " Tree "

        Protected Sub BuildTree()
            ' Cleared first, so a change that comes in after this rebuild starts queues a new one
            ' instead of being lost.
            m_rebuildPending = False
            If m_schema Is Nothing Then Return
            m_building = True
            ' The selection is kept by object, not by node: the Tag is remembered and the node
            ' that carries the same object is selected again; if that object is gone, nothing
            ' stays selected.
            Dim selected As Object = If(m_tree.SelectedNode Is Nothing, Nothing, m_tree.SelectedNode.Tag)
            m_tree.BeginUpdate()
            m_tree.Nodes.Clear()
            For Each grp As SynonymGroup In m_schema.GetAllItems()
                Dim gn As TreeNode = m_tree.Nodes.Add(grp.Name)
                gn.Tag = grp
                gn.Checked = grp.Visible
                gn.ForeColor = grp.Style.ForeColor.WindowsColor
                gn.BackColor = grp.Style.BackColor.WindowsColor
                ' A group's colours and bold style are copied onto its node, so the tree previews
                ' how that group's matches will be highlighted.
                If grp.Style.Bold Then gn.NodeFont = New Font(m_tree.Font, FontStyle.Bold)
                For Each syn As Synonym In grp.GetAllItems()
                    Dim sn As TreeNode = gn.Nodes.Add(syn.Expression)
                    sn.Tag = syn
                    sn.Checked = syn.Visible
                    If syn Is selected Then m_tree.SelectedNode = sn
                Next
                If grp Is selected Then m_tree.SelectedNode = gn
            Next
            m_tree.ExpandAll()
            m_tree.EndUpdate()
            m_building = False
        End Sub

        ''' <summary>
        ''' Many changes come at once (a whole group, a load): the tree is built again once.
        ''' </summary>
        Protected Sub SchemaChanged(ByVal item As Object)
            ' A rebuild is already queued and will read the current schema, so this change needs
            ' no further work.
            If m_rebuildPending Then Return
            ' BeginInvoke needs a window handle; before the handle exists, for example during
            ' construction, the tree is built synchronously.
            If IsHandleCreated Then
                m_rebuildPending = True
                BeginInvoke(New MethodInvoker(AddressOf BuildTree))
            Else
                BuildTree()
            End If
        End Sub

        Private Sub m_schema_Changed(ByVal item As Object) Handles m_schema.SynonymAdded, m_schema.SynonymRemoved, m_schema.SynonymExpressionChanged,
            m_schema.SynonymVisibleChanged, m_schema.SynonymGroupNameChanged, m_schema.SynonymGroupStyleChanged, m_schema.SynonymGroupVisibleChanged
            SchemaChanged(item)
        End Sub

        ''' <summary>
        ''' A check box click sets Visible on the group or synonym in the node's Tag; any other Tag
        ''' is ignored.
        ''' </summary>
        Private Sub m_tree_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles m_tree.AfterCheck
            If m_building Then Return
            If TypeOf e.Node.Tag Is SynonymGroup Then
                CType(e.Node.Tag, SynonymGroup).Visible = e.Node.Checked
            ElseIf TypeOf e.Node.Tag Is Synonym Then
                CType(e.Node.Tag, Synonym).Visible = e.Node.Checked
            End If
        End Sub

        Private Sub m_tree_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles m_tree.NodeMouseDoubleClick
            ' Edit_Click works on SelectedNode, so the double-clicked node is made the selection
            ' first.
            m_tree.SelectedNode = e.Node
            Edit_Click(Me, EventArgs.Empty)
        End Sub

        Private Sub m_tree_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles m_tree.ItemDrag
            Dim node As TreeNode = CType(e.Item, TreeNode)
            Dim handler As UO.DragHandler
            ' Only groups and synonyms are in the tree, so any node that is not a group is dragged
            ' as a synonym.
            If TypeOf node.Tag Is SynonymGroup Then
                handler = New SynonymGroupDragHandler
            Else
                handler = New SynonymDragHandler
            End If
            handler.AddItem(node.Tag)
            handler.DoDragDrop(m_tree)
        End Sub

        ''' <summary>
        ''' A drop on a group goes to that group (or to the group of a synonym); anywhere else to
        ''' the schema.
        ''' </summary>
        Protected Function GetDropTarget(ByVal x As Integer, ByVal y As Integer) As UO.IUserDropTarget
            ' Drag coordinates are screen coordinates, hence PointToClient; for example, a drop on
            ' a synonym of group G moves to its parent node and returns G, and a drop on empty
            ' space returns a drop handler for the whole schema.
            Dim node As TreeNode = m_tree.GetNodeAt(m_tree.PointToClient(New Point(x, y)))
            If node IsNot Nothing AndAlso TypeOf node.Tag Is Synonym Then node = node.Parent
            If node IsNot Nothing AndAlso TypeOf node.Tag Is SynonymGroup Then Return CType(node.Tag, SynonymGroup)
            Return New SynonymGroupDropHandler(m_schema)
        End Function

        Private Sub m_tree_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles m_tree.DragOver
            Dim effect As DragDropEffects = DragDropEffects.None
            ' DragOver and DragDrop ask the same target with False and True respectively, so the
            ' effect shown while dragging is decided the same way as on the drop; effect starts at
            ' None and stays so when the target refuses the data.
            GetDropTarget(e.X, e.Y).HandleDrop(False, e.Data, e.KeyState, effect)
            e.Effect = effect
        End Sub

        Private Sub m_tree_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles m_tree.DragDrop
            Dim effect As DragDropEffects = DragDropEffects.None
            GetDropTarget(e.X, e.Y).HandleDrop(True, e.Data, e.KeyState, effect)
            e.Effect = effect
        End Sub

#End Region

#Region " Commands "

        ''' <summary>
        ''' Gives the group to add into: a selected synonym yields its group, a selected group
        ''' itself, no selection Nothing.
        ''' </summary>
        Protected Function SelectedGroup() As SynonymGroup
            Dim node As TreeNode = m_tree.SelectedNode
            If node Is Nothing Then Return Nothing
            If TypeOf node.Tag Is Synonym Then Return CType(node.Tag, Synonym).Group
            Return TryCast(node.Tag, SynonymGroup)
        End Function

        Private Sub NewGroup_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' The new group is already in the schema while its dialog is open; Cancel takes it out
            ' again by clearing its Schema.
            Dim grp As SynonymGroup = m_schema.CreateNewItem()
            If grp.ShowDialog(True) = DialogResult.Cancel Then grp.Schema = Nothing
        End Sub

        Private Sub NewSynonym_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim grp As SynonymGroup = SelectedGroup()
            ' With nothing selected no synonym is created.
            If grp IsNot Nothing Then grp.CreateNewItem()
        End Sub

        Private Sub Edit_Click(ByVal sender As Object, ByVal e As EventArgs)
            If m_tree.SelectedNode Is Nothing Then Return
            Dim obj As UO.IUserObject = TryCast(m_tree.SelectedNode.Tag, UO.IUserObject)
            If obj IsNot Nothing Then obj.ShowDialog(True)
        End Sub

        ''' <summary>
        ''' Deleting clears the owner link, a synonym's Group or a group's Schema; the tree is not
        ''' changed here but rebuilt from the schema's change events.
        ''' </summary>
        Private Sub Delete_Click(ByVal sender As Object, ByVal e As EventArgs)
            If m_tree.SelectedNode Is Nothing Then Return
            If TypeOf m_tree.SelectedNode.Tag Is Synonym Then
                CType(m_tree.SelectedNode.Tag, Synonym).Group = Nothing
            ElseIf TypeOf m_tree.SelectedNode.Tag Is SynonymGroup Then
                CType(m_tree.SelectedNode.Tag, SynonymGroup).Schema = Nothing
            End If
        End Sub

        ''' <summary>
        ''' The opened schema becomes the default and gets its own dialog in place of this one.
        ''' </summary>
        Private Sub Open_Click(ByVal sender As Object, ByVal e As EventArgs)
            Using dlg As New OpenFileDialog
                dlg.Filter = "Highlighting schema (*.inavhl)|*.inavhl"
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                Schema.LoadSchema(dlg.FileName)
            End Using
            ' The owner is read before Close so the dialog of the newly loaded default schema
            ' opens over the same window.
            Dim owner As IWin32Window = Me.Owner
            Close()
            Schema.Default.ShowDialog(False, owner)
        End Sub

        Private Sub SaveAs_Click(ByVal sender As Object, ByVal e As EventArgs)
            Using dlg As New SaveFileDialog
                dlg.Filter = "Highlighting schema (*.inavhl)|*.inavhl"
                ' The schema's current file name is proposed, and Save is passed True together
                ' with the chosen name.
                dlg.FileName = m_schema.FileName
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                m_schema.Save(dlg.FileName, True)
            End Using
            ' For the default schema, SetDefaultSchema is called with it again once the file is
            ' saved under the chosen name.
            If m_schema.IsDefault Then Schema.SetDefaultSchema(m_schema)
        End Sub

        ''' <summary>
        ''' The groups of a schema file or of a file in the old list format join this schema.
        ''' </summary>
        Private Sub Import_Click(ByVal sender As Object, ByVal e As EventArgs)
            Using dlg As New OpenFileDialog
                dlg.Filter = "Highlighting schema (*.inavhl)|*.inavhl|Old synonym list (*.inavas)|*.inavas"
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                Try
                    ' The extension is compared in lower case, so ".INAVAS" also counts as the old
                    ' list format; every other file is merged as a schema file.
                    If Path.GetExtension(dlg.FileName).ToLower() = ".inavas" Then
                        Dim imported As Schema = Schema.ImportInavas(dlg.FileName)
                        If imported Is Nothing Then Return
                        For Each grp As SynonymGroup In imported.GetAllItems()
                            ' Each imported group is moved over by setting its Schema; the many
                            ' ItemAdded events this raises lead to a single queued rebuild through
                            ' m_rebuildPending.
                            grp.Schema = m_schema
                        Next
                    Else
                        m_schema.Merge(False, "", dlg.FileName)
                    End If
                Catch ex As Exception
                    ' A failed import is reported and the dialog stays open; groups moved before
                    ' the failure remain in this schema.
                    Common.Diagnostics.ErrorReporting.ReportError(ex)
                End Try
            End Using
        End Sub

        Private Sub Export_Click(ByVal sender As Object, ByVal e As EventArgs)
            Using dlg As New SaveFileDialog
                dlg.Filter = "Old synonym list (*.inavas)|*.inavas"
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                ' The export writes the whole schema of this dialog to the chosen file in the old
                ' list format.
                m_schema.ExportInavas(dlg.FileName)
            End Using
        End Sub

#End Region

    End Class

End Namespace
