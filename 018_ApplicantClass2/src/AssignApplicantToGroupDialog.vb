Imports VelneZa
Imports RentaRia

''' <summary>
''' Manual applicant grouping. Left: the standardized applicants of a result with their original
''' applicants (children, loaded when a node is opened); right: the user's applicant groups. A new
''' group takes the applicants checked on the left, Assign adds them to the selected group, Remove
''' takes the checked applicants out of their groups and deletes the checked groups. The Shared
''' tree helpers fill any group tree from a UserAssGroupView (SelectUserAssGroupDialog uses them).
''' </summary>
Public Class AssignApplicantToGroupDialog
    Inherits Form

    Private ReadOnly m_userAss As UserAss
    Private ReadOnly m_groups As UserAssGroupView
    Private ReadOnly m_svrTabId As Long

    Private ReadOnly lblTerms As New Label With {.Dock = DockStyle.Top, .AutoSize = True}
    Private ReadOnly lblGroups As New Label With {.Dock = DockStyle.Top, .AutoSize = True}
    Private WithEvents termTree As New TreeViewExt With {.Dock = DockStyle.Fill, .CheckBoxes = True, .TreeViewNodeSorter = New AssNodeSorter}
    Private WithEvents groupTree As New TreeViewExt With {.Dock = DockStyle.Fill, .CheckBoxes = True, .HideSelection = False}
    Private WithEvents txtFilter As New TextBox With {.Dock = DockStyle.Top}
    Private WithEvents cmdCreate As New Button With {.AutoSize = True}
    Private WithEvents cmdRename As New Button With {.AutoSize = True}
    Private WithEvents cmdAssign As New Button With {.AutoSize = True}
    Private WithEvents cmdRemove As New Button With {.AutoSize = True}

    ''' <summary>
    ''' The dialog of the user for the result table svrTabId (none when 0); the caller shows it.
    ''' </summary>
    Public Shared Function OpenDialog(ByVal userId As Long, ByVal svrTabId As Long) As AssignApplicantToGroupDialog
        Return New AssignApplicantToGroupDialog(userId, svrTabId)
    End Function

    Public Sub New(ByVal userId As Long, ByVal svrTabId As Long)
        m_userAss = New UserAss With {.UserId = userId}
        m_groups = New UserAssGroupView(m_userAss)
        m_svrTabId = svrTabId

        Dim split As New SplitContainer With {.Dock = DockStyle.Fill}
        split.Panel1.Controls.AddRange(New Control() {termTree, lblTerms})
        split.Panel2.Controls.AddRange(New Control() {groupTree, txtFilter, lblGroups})
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        buttons.Controls.AddRange(New Control() {cmdCreate, cmdRename, cmdAssign, cmdRemove})
        Controls.AddRange(New Control() {split, buttons})
        Size = New Size(700, 520)
        Icon = My.Resources.appl
        Translate()
    End Sub

    Public Sub Translate()
        Text = LngSelect.My.Resources.strings.applicantGrouping
        lblTerms.Text = LngSelect.My.Resources.strings.applicant
        lblGroups.Text = LngSelect.My.Resources.strings.groupedApplicants
        cmdCreate.Text = LngSelect.My.Resources.strings.create
        cmdRename.Text = LngSelect.My.Resources.strings.rename
        cmdAssign.Text = LngSelect.My.Resources.strings.assign
        cmdRemove.Text = LngSelect.My.Resources.strings.remove
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        Refill(Nothing)
    End Sub

    ''' <summary>
    ''' Reads terms and groups again and selects the group with the id selectId (if any).
    ''' </summary>
    Private Sub Refill(ByVal selectId As Object)
        Try
            termTree.Nodes.Clear()
            If m_svrTabId > 0 Then
                For Each term As UserAss.SipStdTerm In If(m_userAss.GetResultTerms3(m_svrTabId), New UserAss.SipStdTerm() {})
                    Dim node As New TreeNodeExt With {.Key = term.AtId, .Tag = term,
                        .Text = String.Format("{0} ({1}/{2})", term.Name, term.GetResultFamCnt(), term.FamCnt)}
                    ' Terms with applicants in one of the user's groups are marked.
                    If term.IsRel Then node.ForeColor = Color.Blue
                    node.Nodes.Add(New TreeNode("..."))
                    termTree.Nodes.Add(node)
                Next
                termTree.Sort()
            End If
            m_groups.LoadAssGroups()
            Dim selectGroup As UserAss.UserAssGroup = Nothing
            If selectId IsNot Nothing Then
                selectGroup = m_groups.Groups.Select(Function(g) g.grp).FirstOrDefault(Function(g) g.ID = CLng(selectId))
            End If
            CloneTree(groupTree, m_groups, True, True, True, txtFilter.Text, True, selectGroup)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub termTree_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles termTree.BeforeExpand
        Dim term As UserAss.SipStdTerm = TryCast(e.Node.Tag, UserAss.SipStdTerm)
        ' Only the placeholder child (no tag) is replaced, once.
        If term Is Nothing OrElse e.Node.Nodes.Count <> 1 OrElse e.Node.Nodes(0).Tag IsNot Nothing Then Return
        Try
            e.Node.Nodes.Clear()
            For Each a As UserAss.Ass In term.GetApplicants()
                e.Node.Nodes.Add(NewAssNode(a, e.Node.Checked))
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub termTree_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles termTree.AfterCheck
        ' A term's check goes to its applicants; their own AfterCheck (Action Unknown) stops here.
        If e.Action = TreeViewAction.Unknown Then Return
        For Each child As TreeNode In e.Node.Nodes
            child.Checked = e.Node.Checked
        Next
    End Sub

    Private Sub txtFilter_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFilter.TextChanged
        Try
            CloneTree(groupTree, m_groups, True, True, True, txtFilter.Text, True, Nothing)
            txtFilter.BackColor = Color.White
        Catch ex As Exception
            txtFilter.BackColor = Color.Red
        End Try
    End Sub

    ''' <summary>
    ''' The applicants checked on the left: all of a checked term, else its checked children.
    ''' </summary>
    Private Function CheckedApplicants() As List(Of Long)
        Dim auids As New List(Of Long)
        For Each termNode As TreeNode In termTree.Nodes
            If termNode.Checked Then
                auids.AddRange(DirectCast(termNode.Tag, UserAss.SipStdTerm).GetApplicants().Select(Function(a) a.AuId))
            Else
                For Each child As TreeNode In termNode.Nodes
                    If child.Checked AndAlso TypeOf child.Tag Is UserAss.Ass Then auids.Add(DirectCast(child.Tag, UserAss.Ass).AuId)
                Next
            End If
        Next
        Return auids.Distinct().ToList()
    End Function

    ''' <summary>
    ''' The group of the selected node (or of the selected applicant's node); Nothing when none.
    ''' </summary>
    Private Function SelectedGroup() As UserAss.UserAssGroup
        Dim node As TreeNode = groupTree.SelectedNode
        If node IsNot Nothing AndAlso node.Parent IsNot Nothing Then node = node.Parent
        If node Is Nothing Then Return Nothing
        Return TryCast(node.Tag, UserAss.UserAssGroup)
    End Function

    Private Sub cmdCreate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCreate.Click
        Dim name As String = InputBox(LngSelect.My.Resources.strings.pleaseEnterName, Text).Trim()
        If name = "" Then Return
        Try
            Refill(m_userAss.CreateNew(name, 0, CheckedApplicants()))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cmdRename_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRename.Click
        Dim grp As UserAss.UserAssGroup = SelectedGroup()
        If grp Is Nothing Then Return
        Dim name As String = InputBox(LngSelect.My.Resources.strings.pleaseEnterANewName, Text, grp.Name).Trim()
        If name = "" OrElse name = grp.Name Then Return
        Try
            m_userAss.RenameGroup(grp.ID, name, If(grp.IsPublic, 1, 0))
            Refill(grp.ID)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cmdAssign_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAssign.Click
        Dim grp As UserAss.UserAssGroup = SelectedGroup()
        If grp Is Nothing Then Return
        Try
            Dim auids As List(Of Long) = CheckedApplicants()
            If auids.Count = 0 Then Return
            m_userAss.AddToGrp(grp.ID, auids)
            Refill(grp.ID)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRemove.Click
        Dim doomed As New List(Of UserAss.UserAssGroup)
        Dim removals As New Dictionary(Of Long, List(Of Long))
        For Each groupNode As TreeNode In groupTree.Nodes
            Dim grp As UserAss.UserAssGroup = TryCast(groupNode.Tag, UserAss.UserAssGroup)
            If grp Is Nothing Then Continue For
            If groupNode.Checked Then
                doomed.Add(grp)
                Continue For
            End If
            For Each child As TreeNode In groupNode.Nodes
                If child.Checked AndAlso TypeOf child.Tag Is UserAss.Ass Then
                    If Not removals.ContainsKey(grp.ID) Then removals(grp.ID) = New List(Of Long)
                    removals(grp.ID).Add(DirectCast(child.Tag, UserAss.Ass).AuId)
                End If
            Next
        Next
        If doomed.Count = 0 AndAlso removals.Count = 0 Then Return
        If doomed.Count > 0 AndAlso MsgBox(LngSelect.My.Resources.strings.areYouSure & vbCrLf & String.Join(vbCrLf, doomed.Select(Function(g) g.Name)), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Return
        Try
            For Each grp As UserAss.UserAssGroup In doomed
                m_userAss.DeleteAssGroup(grp.ID)
            Next
            For Each removal As KeyValuePair(Of Long, List(Of Long)) In removals
                m_userAss.RemoveAuidsFromGrp(removal.Key, removal.Value)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
        Refill(Nothing)
    End Sub

#Region "Group trees"

    Private Shared Function NewAssNode(ByVal a As UserAss.Ass, ByVal checked As Boolean) As TreeNodeExt
        Return New TreeNodeExt With {.Key = a.AuId, .Tag = a, .Text = a.Name, .Checked = checked}
    End Function

    ''' <summary>
    ''' All groups in the tree, their applicants below them when withApplicants.
    ''' </summary>
    Public Shared Sub CloneTreeAll(ByVal tree As TreeView, ByVal groups As UserAssGroupView, ByVal withApplicants As Boolean)
        CloneTree(tree, groups, False, False, True, "", withApplicants, Nothing)
    End Sub

    ''' <summary>
    ''' Fills the tree with one node per group (Tag the UserAss.UserAssGroup, Key its id). A group
    ''' matches when its name, or with matchApplicants one of its applicants, contains lookup, with
    ''' the wildcards of Like (a malformed pattern throws). Groups that don't match are left out
    ''' when hideUnmatched, else shown grey. keepChecks keeps the check marks of the groups, also of
    ''' those a filter left out meanwhile. withApplicants adds each group's applicants below it;
    ''' else LoadChilds adds them when asked. The node of selectGroup (by id) is selected.
    ''' </summary>
    Public Shared Sub CloneTree(ByVal tree As TreeView, ByVal groups As UserAssGroupView, ByVal keepChecks As Boolean, ByVal matchApplicants As Boolean,
                                ByVal hideUnmatched As Boolean, ByVal lookup As String, ByVal withApplicants As Boolean, ByVal selectGroup As UserAss.UserAssGroup)
        Dim pattern As String = "*" & If(lookup, "").Trim().ToLower() & "*"
        Dim checkedIds As HashSet(Of Long) = TryCast(tree.Tag, HashSet(Of Long))
        If checkedIds Is Nothing OrElse Not keepChecks Then checkedIds = New HashSet(Of Long)
        For Each node As TreeNode In tree.Nodes
            Dim grp As UserAss.UserAssGroup = TryCast(node.Tag, UserAss.UserAssGroup)
            If grp Is Nothing OrElse Not keepChecks Then Continue For
            If node.Checked Then checkedIds.Add(grp.ID) Else checkedIds.Remove(grp.ID)
        Next

        Dim nodes As New List(Of TreeNode)
        Dim selected As TreeNode = Nothing
        For Each item As UserAss.GroupAndAss In groups.Groups
            Dim matches As Boolean = item.grp.Name.ToLower() Like pattern
            If Not matches AndAlso matchApplicants Then matches = item.ass.Any(Function(a) a.Name.ToLower() Like pattern)
            If Not matches AndAlso hideUnmatched Then Continue For
            Dim node As New TreeNodeExt With {.Key = item.grp.ID, .Tag = item.grp, .Text = item.grp.Name, .Checked = checkedIds.Contains(item.grp.ID)}
            If Not matches Then node.ForeColor = Color.Gray
            If withApplicants Then
                For Each a As UserAss.Ass In item.ass
                    node.Nodes.Add(NewAssNode(a, node.Checked))
                Next
            End If
            If selectGroup IsNot Nothing AndAlso selectGroup.ID = item.grp.ID Then selected = node
            nodes.Add(node)
        Next

        tree.BeginUpdate()
        tree.Nodes.Clear()
        tree.Nodes.AddRange(nodes.ToArray())
        tree.EndUpdate()
        tree.Tag = checkedIds
        If selected IsNot Nothing Then tree.SelectedNode = selected
    End Sub

    ''' <summary>
    ''' Adds the applicants of a group node below it, once, checked like the group.
    ''' </summary>
    Public Shared Sub LoadChilds(ByVal node As TreeNode)
        Dim grp As UserAss.UserAssGroup = TryCast(node.Tag, UserAss.UserAssGroup)
        If grp Is Nothing OrElse node.Nodes.Count > 0 Then Return
        For Each a As UserAss.Ass In grp.GetAss()
            node.Nodes.Add(NewAssNode(a, node.Checked))
        Next
    End Sub

    ''' <summary>
    ''' Marks a checked node blue and gives its children its check state.
    ''' </summary>
    Public Shared Sub SetNodeMark(ByVal node As TreeNode, ByVal mark As Boolean)
        node.ForeColor = If(mark, Color.Blue, Color.Empty)
        For Each child As TreeNode In node.Nodes
            child.Checked = mark
        Next
    End Sub

#End Region

End Class
