' Shows segments loaded from the server as a checkable tree and returns the user's choice as
' segment objects. CreateSgtList parses the server reply into two dictionaries, one keyed by id
' and one grouping children by parent id. ShowList and AddNode build the tree from these
' dictionaries, and each node's Name holds its segment id. Preselected ids given to SetList before
' the first Load are held until the tree exists. OK collects the checked nodes, drops any whose
' ancestor is also checked, and hides the form so the caller can read isOk and checkedNodes.
Imports Common
Imports Common.Data
Imports LngSelect

Public Class FormPublicSegments_Unused
    ''' <summary>
    ''' Filled only by OK, with TypeSgt objects for the topmost checked segments.
    ''' </summary>
    Public checkedNodes As ArrayList
    ''' <summary>
    ''' True only between an OK click and the next time the form becomes visible.
    ''' </summary>
    Public isOk As Boolean

    ''' <summary>
    ''' Children of each parent id, kept in the order the server reply lists them.
    ''' </summary>
    Private sgtParList As Dictionary(Of Integer, List(Of TypeSgt))
    ''' <summary>
    ''' A repeated id in the server reply makes Add throw while the list is built.
    ''' </summary>
    Private sgtList As Dictionary(Of Integer, TypeSgt)
    Private okDown As Boolean = False
    ''' <summary>
    ''' Load can run more than once, so this keeps the tree from being rebuilt after the first load.
    ''' </summary>
    Private initDone As Boolean = False
    Private setListAfterInit As Boolean = False
    Private idListToSet As ArrayList
    ''' <summary>
    ''' Setting Checked inside AfterCheck raises AfterCheck again, so this stops the nested events
    ''' from cascading a second time.
    ''' </summary>
    Private doNotCheck As Boolean = False

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.Text = LocalisationDb.GetLng(45)
        Translate()
    End Sub

    Private Sub frmPublicSegments_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = Icon.FromHandle(My.Resources.publicSegments.GetHicon())
        If Not initDone Then
            isOk = False
            okDown = False
            InitList()
            If setListAfterInit Then
                ' Applies a preset that SetList stored before the tree existed.
                DoSetList(idListToSet)
                setListAfterInit = False
            End If
        End If
        For Each nde As TreeNode In sgtTree.Nodes
            nde.Expand()
        Next
    End Sub

    Private Sub Translate()
        Me.btnCancel.Text = LocalisationDb.GetLng(24)
        Me.btnOk.Text = "OK"
        Me.btnRef.Text = LocalisationDb.GetLng(1457)
    End Sub

    ''' <summary>
    ''' CreateSgtList must run first because ShowList reads the dictionaries it fills.
    ''' </summary>
    Private Sub InitList()
        CreateSgtList()
        ShowList()
        initDone = True
    End Sub

    Public Sub SetList(ByVal inList As ArrayList)
        If initDone Then
            DoSetList(inList)
        Else
            'wait until initDone
            idListToSet = inList
            ' Only the last list passed before loading is kept.
            setListAfterInit = True
        End If
    End Sub

    Private Sub DoSetList(ByVal inList As ArrayList)
        CheckNodes(inList, Me.sgtTree.Nodes)
    End Sub

    ''' <summary>
    ''' Matches each node's Name, which is its segment id, against every id in the list. Setting
    ''' Checked raises AfterCheck, so all descendants get checked as well. Existing checks are never
    ''' cleared.
    ''' </summary>
    Private Sub CheckNodes(ByVal inList As ArrayList, ByVal nodes As TreeNodeCollection)
        For Each nde As TreeNode In nodes
            For Each id As Long In inList
                If nde.Name.Equals(id.ToString) Then
                    nde.Checked = True
                    ExpandAllParent(nde)
                End If
            Next
            If nde.Nodes.Count > 0 Then
                CheckNodes(inList, nde.Nodes)
            End If
        Next
    End Sub

    Private Sub ExpandAllParent(ByVal nde As TreeNode)
        If nde.Parent IsNot Nothing Then
            nde.Parent.Expand()
            ExpandAllParent(nde.Parent)
        End If
    End Sub

    ''' <summary>
    ''' Roots are segments whose parent id matches no loaded id. Each distinct root parent id is
    ''' expanded once. For example, with segments 1 and 2 under parent 0 and segment 3 under parent
    ''' 1, parent 0 is handled once: it adds 1 and 2, and recursion puts 3 under 1.
    ''' </summary>
    Private Sub ShowList()
        Dim lst As ArrayList = GetRootElements()
        Dim doneParIds As New List(Of Integer)
        For Each sgt As TypeSgt In lst
            If Not doneParIds.Contains(sgt.ParId) Then
                doneParIds.Add(sgt.ParId)
                AddNode(sgt.ParId, sgtTree.Nodes)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds every child of parId, labelled "text (family count)" and named by id, then recurses
    ''' into each new node's collection.
    ''' </summary>
    Private Sub AddNode(ByVal parId As Integer, ByVal ndeCol As TreeNodeCollection)
        Dim lst As List(Of TypeSgt) = Nothing
        sgtParList.TryGetValue(parId, lst)
        Dim ndeText As String
        Dim ndeName As String
        If lst IsNot Nothing Then
            For Each sgt As TypeSgt In lst
                ndeText = sgt.Text & " (" & sgt.FamCount.ToString & ")"
                ndeName = sgt.Id.ToString
                AddNode(sgt.Id, ndeCol.Add(ndeName, ndeText).Nodes)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Scans every pair of segments. isRoot ends false only when some segment's Id equals the
    ''' candidate's ParId.
    ''' </summary>
    Private Function GetRootElements() As ArrayList
        Dim isRoot As Boolean = False
        Dim rtnList As New ArrayList()
        For Each kvp As KeyValuePair(Of Integer, TypeSgt) In Me.sgtList
            Dim rootEle As TypeSgt = Me.sgtList(kvp.Key)
            For Each kvp2 As KeyValuePair(Of Integer, TypeSgt) In Me.sgtList
                Dim nextEle As TypeSgt = Me.sgtList(kvp2.Key)
                isRoot = True
                If nextEle.Id = rootEle.ParId Then
                    isRoot = False
                    Exit For
                End If
            Next
            If isRoot Then
                rtnList.Add(rootEle)
            End If
        Next
        Return rtnList
    End Function


    Private Sub CreateSgtList()
        ' ---------------------------------------------------------------
        ' Reads the sgt segments from the server
        ' and fills the segment lists.
        ' ---------------------------------------------------------------
        Dim strXML As String
        ' Both dictionaries are replaced on every call, so a refresh drops earlier data.
        strXML = GetXMLTreeFromSvr(-1, "")

        Dim xmlMngr As New XML.Manager()
        sgtParList = New Dictionary(Of Integer, List(Of TypeSgt))()
        sgtList = New Dictionary(Of Integer, TypeSgt)()

        xmlMngr.Source = strXML
        xmlMngr.SetTable("sgt")

        While xmlMngr.Next()
            Dim newSgt As New TypeSgt
            newSgt.Id = xmlMngr.ValInt("id")
            newSgt.ParId = xmlMngr.ValInt("parid")
            newSgt.Text = xmlMngr.Value("txt")
            newSgt.Dsc = xmlMngr.Value("dsc")
            newSgt.FamCount = xmlMngr.ValNum("famcnt")

            ' The children list for this parent is fetched or created, and this segment is
            ' appended to it.
            Dim lst As List(Of TypeSgt) = Nothing
            sgtParList.TryGetValue(newSgt.ParId, lst)
            If lst Is Nothing Then
                lst = New List(Of TypeSgt)()
            Else
                sgtParList.Remove(newSgt.ParId)
            End If
            lst.Add(newSgt)
            sgtParList.Add(newSgt.ParId, lst)

            sgtList.Add(newSgt.Id, newSgt)
        End While
    End Sub

    ''' <summary>
    ''' Sends a request with one empty "info" row to the server controller. It returns the reply
    ''' text, or an empty string when the call fails.
    ''' </summary>
    Public Function GetXMLTreeFromSvr(Optional ByVal usrid As Long = -1, Optional ByVal pw As String = "") As String
        ' ---------------------------------------------------------------
        ' Empty XML Object to request service 50
        ' ---------------------------------------------------------------
        Dim rtnString As String = ""
        Dim xmlMngr As New XML.Manager()
        xmlMngr.AddTable("info")
        xmlMngr.AddNew()
        If Not VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.SipServerController, xmlMngr.Source, rtnString, 0, False, False) Then rtnString = ""
        Return rtnString
    End Function


    ''' <summary>
    ''' Checking a node checks its whole subtree. Unchecking also unchecks its subtree and every
    ''' ancestor, so a checked node never has an unchecked descendant through this path.
    ''' </summary>
    Private Sub sgtTree_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles sgtTree.AfterCheck
        If Not doNotCheck Then
            doNotCheck = True
            CheckChildNodes(e.Node.Nodes, e.Node.Checked)
            If Not e.Node.Checked Then
                CheckParNodes(e.Node, False)
            End If
            doNotCheck = False
        End If
    End Sub

    Private Sub CheckParNodes(ByVal nde As TreeNode, ByVal isChecked As Boolean)
        Dim chkNde As TreeNode = nde
        While chkNde IsNot Nothing
            chkNde.Checked = isChecked
            chkNde = chkNde.Parent
        End While
    End Sub

    Private Sub CheckChildNodes(ByVal ndeCol As TreeNodeCollection, ByVal isChecked As Boolean)
        For Each nde As TreeNode In ndeCol
            nde.Checked = isChecked
            CheckChildNodes(nde.Nodes, isChecked)
        Next
    End Sub

    Private Sub sgtTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles sgtTree.AfterSelect
        ' Node names always come from segment ids, so the parse and lookup find the segment.
        Dim sgt As TypeSgt = Me.sgtList(Integer.Parse(e.Node.Name))
        Me.txtDsc.Text = sgt.Dsc

    End Sub

    Private Sub sgtTree_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles sgtTree.KeyDown
        If e.KeyCode = Keys.Space AndAlso Me.sgtTree.SelectedNode IsNot Nothing Then
            ' The key press is suppressed and the check toggled here instead, and the change then
            ' cascades through AfterCheck.
            e.SuppressKeyPress = True
            If Me.sgtTree.SelectedNode.Checked Then
                Me.sgtTree.SelectedNode.Checked = False
            Else
                Me.sgtTree.SelectedNode.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' For example, checking 1 also checks its child 3, so lst is {1, 3}. RemoveChildNodes(1) then
    ''' drops 3, and checkedNodes holds only segment 1.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim lst As List(Of Long) = New List(Of Long)
        Me.checkedNodes = New ArrayList()
        Me.GetCheckedSegments(Me.sgtTree.Nodes, lst)
        ' The loop runs over a copy because RemoveChildNodes changes lst.
        Dim ids As Long() = lst.ToArray()
        For Each id As Long In ids
            RemoveChildNodes(lst, CInt(id))
        Next
        For Each id As Integer In lst
            If Me.sgtList.ContainsKey(id) Then
                Me.checkedNodes.Add(Me.sgtList(id))
            End If
        Next
        Me.isOk = True
        Me.okDown = True
        Me.Hide()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.isOk = False
        Me.okDown = False
        Me.Hide()
    End Sub
    Private Sub frmPublicSegments_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' okDown is set only by OK, so any other close leaves the result rejected.
        If Not Me.okDown Then
            Me.isOk = False
        End If
        ' When the user closes it, closing is cancelled and the form is only hidden, so one instance and its loaded tree
        ' can be reused and the caller can still read isOk and checkedNodes afterwards.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Depth-first, so each checked parent is listed before its checked descendants.
    ''' </summary>
    Private Sub GetCheckedSegments(ByVal ndeCol As TreeNodeCollection, ByRef lst As List(Of Long))
        If Not ndeCol Is Nothing Then
            For Each nde As TreeNode In ndeCol
                If nde.Checked Then
                    lst.Add(CLng(nde.Name))
                End If
                GetCheckedSegments(nde.Nodes, lst)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Walks the data hierarchy rather than the tree nodes. It removes every descendant id of
    ''' parId, and ids not in lst are ignored.
    ''' </summary>
    Private Sub RemoveChildNodes(ByRef lst As List(Of Long), ByVal parId As Integer)
        Dim childList As List(Of TypeSgt) = Nothing
        If Me.sgtParList.ContainsKey(parId) Then
            childList = Me.sgtParList(parId)
            For Each sgt As TypeSgt In childList
                lst.Remove(sgt.Id)
                RemoveChildNodes(lst, sgt.Id)
            Next
        End If
    End Sub

    Private Sub btnRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRef.Click
        ' Reloading discards all current checks, and any earlier SetList preset is not applied
        ' again.
        sgtTree.Nodes.Clear()
        InitList()
        For Each nde As TreeNode In sgtTree.Nodes
            nde.Expand()
        Next
    End Sub

    Private Sub FormPublicSegments_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            ' Each showing starts unconfirmed until OK is clicked again.
            Me.isOk = False
        End If
    End Sub
End Class
