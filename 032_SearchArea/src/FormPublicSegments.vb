' Lets the user pick public segments from a tree loaded from the server, and hands the chosen
' segments back through checkedNodes and isOk. CreateSgtList parses the server XML into two
' hashtables: one by segment id and one grouping segments by parent id. ShowList and AddNode build
' the tree from those tables, using each segment id as its node Name. Ids passed to SetList before
' the form loads are stored and checked once the tree exists. On OK, checked descendants of a
' checked node are dropped, so checkedNodes holds only the topmost checked segments.
Imports VelneZa
Imports VelneZa.ServerObject
Imports Common.Controls
Imports LngSelect

Public Class FormPublicSegments
    Inherits Common.Forms.SipSimpleForm


    ''' <summary>
    ''' Filled only by btnOk_Click with TypeSgt objects. It is read by the caller after the form
    ''' hides.
    ''' </summary>
    Public checkedNodes As ArrayList
    Public isOk As Boolean
    ''' <summary>
    ''' Maps a parent id to an ArrayList of the TypeSgt children that carry it.
    ''' </summary>
    Private sgtParList As Hashtable
    ''' <summary>
    ''' Maps a segment id to its TypeSgt.
    ''' </summary>
    Private sgtList As Hashtable
    ''' <summary>
    ''' Records that the last hide came from OK, so FormClosing does not clear isOk.
    ''' </summary>
    Private okDown As Boolean = False
    Private initDone As Boolean = False
    Private setListAfterInit As Boolean = False
    Private idListToSet As ArrayList
    ''' <summary>
    ''' Re-entry guard for AfterCheck, because setting Checked inside the handler raises AfterCheck
    ''' again.
    ''' </summary>
    Private doNotCheck As Boolean = False

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        Me.Text = LngSelect.LocalisationDb.GetLng(45)
    End Sub

    Private Sub frmPublicSegments_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Icon = System.Drawing.Icon.FromHandle(My.Resources.publicSegments.GetHicon)

        ' Guards against building the tree twice; btnRef_Click is the only other path that
        ' rebuilds it.
        If Not initDone Then
            isOk = False
            okDown = False

            InitList()

            If setListAfterInit Then
                DoSetList(idListToSet)
                setListAfterInit = False
            End If
        End If

        For Each nde As TreeNode In sgtTree.Nodes
            nde.Expand()
        Next
    End Sub

    ''' <summary>
    ''' initDone must be set only after the tree exists, because SetList uses it to decide whether
    ''' nodes can be checked at once.
    ''' </summary>
    Private Sub InitList()
        CreateSgtList()
        ShowList()
        initDone = True
    End Sub

    ''' <summary>
    ''' Before the form loads there are no nodes to check, so the ids are kept and applied in the
    ''' Load handler.
    ''' </summary>
    Public Sub SetList(inList As ArrayList)
        If initDone Then
            DoSetList(inList)
        Else
            idListToSet = inList
            setListAfterInit = True
        End If
    End Sub

    Private Sub DoSetList(inList As ArrayList)
        CheckNodes(inList, sgtTree.Nodes)
    End Sub

    ''' <summary>
    ''' Walks the whole tree and checks every node whose Name equals one of the ids. Ancestors of
    ''' each match are expanded so the match is visible.
    ''' </summary>
    Private Sub CheckNodes(inList As ArrayList, nodes As TreeNodeCollection)
        Dim current As Long

        For Each nde As TreeNode In nodes
            For Each current In inList

                If nde.Name.Equals(current.ToString) Then
                    nde.Checked = True
                    ExpandAllParent(nde)
                End If
            Next

            If nde.Nodes.Count > 0 Then
                CheckNodes(inList, nde.Nodes)
            End If
        Next
    End Sub

    Private Sub ExpandAllParent(nde As TreeNode)
        If nde.Parent IsNot Nothing Then
            nde.Parent.Expand()
            ExpandAllParent(nde.Parent)
        End If
    End Sub

    ''' <summary>
    ''' Top-level nodes are found through the parent ids of the roots. Example: segments 1 (parent
    ''' 0), 2 (parent 0) and 3 (parent 1) give roots 1 and 2, a single AddNode(0) call, and 3 placed
    ''' under 1.
    ''' </summary>
    Private Sub ShowList()
        Dim rootList As ArrayList = GetRootElements()
        Dim sgt As TypeSgt
        Dim doneParIds As New ArrayList()

        For Each sgt In rootList
            ' Roots that share a parent id are added by one AddNode call, so each parent id is
            ' processed only once.
            If Not doneParIds.Contains(sgt.ParId) Then
                doneParIds.Add(sgt.ParId)
                AddNode(sgt.ParId, sgtTree.Nodes)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds each child of parId under ndeCol, then recurses with the new node's collection, so the
    ''' whole subtree is built depth-first.
    ''' </summary>
    Private Sub AddNode(parId As Long, ndeCol As TreeNodeCollection)
        Dim sgtList As ArrayList = Me.sgtParList(parId)
        Dim sgt As TypeSgt
        Dim key As String
        Dim txt As String

        If sgtList IsNot Nothing Then
            For Each sgt In sgtList
                txt = sgt.Text & " (" & sgt.FamCount.ToString() & ")"
                key = sgt.Id.ToString()
                AddNode(sgt.Id, ndeCol.Add(key, txt).Nodes)
            Next

        End If

    End Sub

    ''' <summary>
    ''' A segment counts as a root when no id in sgtList equals its ParId. This check compares every
    ''' pair of entries.
    ''' </summary>
    Private Function GetRootElements() As ArrayList
        Dim sgt As TypeSgt
        Dim rootList As TypeSgt
        Dim isRoot As Boolean = False
        Dim list As ArrayList = New ArrayList()
        Dim rootEntry As DictionaryEntry

        For Each rootEntry In Me.sgtList
            rootList = Me.sgtList.Item(rootEntry.Key)

            For Each sgtEntry As DictionaryEntry In Me.sgtList
                sgt = Me.sgtList.Item(sgtEntry.Key)
                isRoot = True

                If sgt.Id = rootList.ParId Then
                    isRoot = False
                    Exit For
                End If
            Next

            If isRoot Then list.Add(rootList)
        Next

        Return list
    End Function

    Private Sub CreateSgtList()
        Dim xmlList As String = GetXMLTreeFromSvr()
        Dim xInf As New Common.Data.XML.Manager()
        Dim sgt As TypeSgt
        Dim tmp As ArrayList

        Me.sgtParList = New Hashtable()
        Me.sgtList = New Hashtable()

        xInf.Source = xmlList
        xInf.SetTable("sgt")

        Do While Not xInf.EOF
            sgt = New TypeSgt()
            sgt.Id = xInf.ValNum("id")
            sgt.ParId = xInf.ValNum("parid")
            sgt.Text = xInf.Value("txt")
            sgt.Dsc = xInf.Value("dsc")
            sgt.FamCount = xInf.ValNum("famcnt")
            ' Hashtable.Add throws on an existing key, so a present list is removed and added back
            ' with the new child.
            tmp = Me.sgtParList.Item(sgt.ParId)

            If tmp Is Nothing Then
                tmp = New ArrayList()
            Else
                Me.sgtParList.Remove(sgt.ParId)
            End If

            tmp.Add(sgt)
            Me.sgtParList.Add(sgt.ParId, tmp)
            ' Each id may appear only once, because Hashtable.Add throws on a repeated key.
            Me.sgtList.Add(sgt.Id, sgt)
            xInf.MoveNext()
        Loop

    End Sub

    Public Function GetXMLTreeFromSvr(Optional usrid As Long = -1, Optional ByVal pw As String = "") As String
        Dim result As String = ""
        Dim inf As New Common.Data.XML.Manager
        Dim data As String = ""

        inf.AddTable("info")
        inf.AddField("usrid")
        inf.AddField("pw")
        inf.AddNew()

        ' With both defaults, the global user's id and password are sent instead.
        If usrid = -1 And pw = "" Then
            inf.ValNum("usrid") = MeGlob.Glob.User.Id
            inf.Value("pw") = MeGlob.Glob.User.PW
        Else
            inf.ValNum("usrid") = usrid
            inf.Value("pw") = pw
        End If

        ' An empty string is returned when the server call reports failure.
        If SimpleInterface.ExecuteProcess(ServerObject.Type.SipSgt, inf.Source, result) = False Then
            result = ""
        End If

        Return result
    End Function

    Private Sub sgtTree_AfterCheck(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles sgtTree.AfterCheck
        If Me.doNotCheck = False Then
            Me.doNotCheck = True
            CheckChildNodes(e.Node.Nodes, e.Node.Checked)

            ' Checking a node checks its subtree only. Unchecking also unchecks the node and every
            ' ancestor, so a parent never stays checked with an unchecked child.
            If e.Node.Checked = False Then
                CheckParNodes(e.Node, False)
            End If

            Me.doNotCheck = False
        End If

    End Sub

    Private Sub CheckParNodes(nde As TreeNode, isChecked As Boolean)
        Dim pnde As TreeNode

        pnde = nde

        Do While Not pnde Is Nothing
            pnde.Checked = isChecked
            pnde = pnde.Parent
        Loop

    End Sub

    Private Sub CheckChildNodes(ndeCol As TreeNodeCollection, isChecked As Boolean)
        For Each nde As TreeNode In ndeCol
            nde.Checked = isChecked
            CheckChildNodes(nde.Nodes, isChecked)
        Next

    End Sub

    Private Sub sgtTree_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles sgtTree.AfterSelect
        Dim sgt As TypeSgt

        sgt = Me.sgtList.Item(CLng(e.Node.Name))
        Me.txtDsc.Text = sgt.Dsc
    End Sub

    Private Sub sgtTree_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles sgtTree.KeyDown
        If e.KeyCode = Keys.Space AndAlso Not Me.sgtTree.SelectedNode Is Nothing Then
            ' Suppressing the key stops the tree from toggling the checkbox itself, which would
            ' undo the toggle made here.
            e.SuppressKeyPress = True
            If Me.sgtTree.SelectedNode.Checked Then
                Me.sgtTree.SelectedNode.Checked = False
            Else
                Me.sgtTree.SelectedNode.Checked = True
            End If
        End If

    End Sub

    Private Sub btnOk_Click(sender As Object, e As System.EventArgs) Handles btnOk.Click
        Dim lst As New List(Of Long)()
        Dim tmp As Long()

        Me.checkedNodes = New ArrayList()
        GetCheckedSegments(Me.sgtTree.Nodes, lst)
        ' The loop runs over an array copy because RemoveChildNodes removes items from lst.
        ' Example: checked ids {5, 7} with 7 a child of 5 leave {5}.
        tmp = lst.ToArray()

        For Each sgt As Long In tmp
            RemoveChildNodes(lst, sgt)
        Next

        For Each pSgt As Long In lst
            ' Ids missing from sgtList are skipped.
            If Me.sgtList.ContainsKey(pSgt) Then Me.checkedNodes.Add(Me.sgtList.Item(pSgt))
        Next

        isOk = True
        okDown = True
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        isOk = False
        okDown = False
        Me.Hide()
    End Sub

    Private Sub frmPublicSegments_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Any close that did not come through OK counts as cancel.
        If Not okDown Then
            isOk = False
        End If

        ' When the user closes it, closing is cancelled and the form is only hidden, so the caller
        ' can still read isOk and checkedNodes and show the same instance again.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Private Sub GetCheckedSegments(ndeCol As TreeNodeCollection, ByRef lst As Generic.List(Of Long))
        If ndeCol Is Nothing Then Exit Sub

        For Each nde As TreeNode In ndeCol
            If nde.Checked Then lst.Add(CLng(nde.Name))
            GetCheckedSegments(nde.Nodes, lst)
        Next

    End Sub

    ''' <summary>
    ''' Removes every descendant id of parId from lst, using sgtParList to find children at each
    ''' level.
    ''' </summary>
    Private Sub RemoveChildNodes(ByRef lst As Generic.List(Of Long), parId As Long)
        Dim cSgt As ArrayList = Nothing

        If Me.sgtParList.ContainsKey(parId) Then
            cSgt = Me.sgtParList.Item(parId)

            For Each sgt As TypeSgt In cSgt
                lst.Remove(sgt.Id)
                RemoveChildNodes(lst, sgt.Id)
            Next

        End If
    End Sub

    Private Sub btnRef_Click(sender As Object, e As EventArgs) Handles btnRef.Click
        ' Rebuilding from the server discards all current check marks.
        sgtTree.Nodes.Clear()
        InitList()
        For Each nde As TreeNode In sgtTree.Nodes
            nde.Expand()
        Next
    End Sub

    Private Sub FormPublicSegments_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        ' Each time the form is shown, the previous OK result is cleared, so isOk is True only if
        ' OK is pressed in this showing.
        If Me.Visible Then isOk = False
    End Sub
End Class
