Imports VelneZa
Imports IxsaLix.Types

Public Class SelectUserAssGroupDialog
#Region "Variables"

    Public Delegate Sub AfterGroupsLoadedDelegate()
    Protected m_GroupBack As UserAssGroupView
    Protected WithEvents m_groupTree As RentaRia.TreeViewExt
    Protected m_groupsLoadError As System.Exception
    Private _IsSipStd As Boolean

    ' Avoid recursive calls at events
    Private _bAvoidNesting As Boolean = False

    Private m_SBApplicant_Groups As List(Of KeyNameType)

#End Region ' Variables

#Region "Property"

    Public Property IsSipStd() As Boolean
        Get
            Return _IsSipStd
        End Get
        Set(value As Boolean)
            _IsSipStd = value
        End Set
    End Property

    ''' <summary>
    ''' Opened from the search form: OK then adds the checked groups to the search and says so.
    ''' </summary>
    Public Sub IsFromSearch(ByVal fromSearch As Boolean)
        cmdOK.Text = If(fromSearch, LngSelect.My.Resources.strings.addToSearch, LngSelect.My.Resources.strings.ok)
    End Sub

#End Region

#Region "Initialization"
    Public Sub New(userid As Integer)

        ' Wichtig: Rufen Sie zur Initialisierung form. InitializeComponent() auf.
        InitializeComponent()
        ' Fügen Sie nach InitializeComponent() Initialisierungscode hinzu.

        Dim userAssign As New UserAss
        userAssign.UserId = userid

        Me.m_GroupBack = New UserAssGroupView(userAssign)

        ' start base dialog data retrieving; the window handle comes first, since the worker
        ' reports back through Invoke
        Me.CreateHandle()
        Dim loadThread As New Threading.Thread(AddressOf Me.LoadGroupsThread)
        loadThread.IsBackground = True
        loadThread.Start()


        Me.Icon = My.Resources.appl
        Translate()

    End Sub
#End Region

#Region "OK/Cancel"
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

#Region "Translte"
    Public Sub Translate()
        Me.Text = LngSelect.My.Resources.strings.selectGroupsFromManualApplicantGrouping
        Me.lblInfo.Text = LngSelect.My.Resources.strings.pleaseSelectOneOrMoreApplicantGroups

        lblSearchGrp.Text = LngSelect.My.Resources.strings.search
        Me.cmdCancel.Text = LngSelect.My.Resources.strings.cancel


    End Sub
#End Region
#Region "Tree"

    Public Sub LoadGroupsThread()
        Try
            m_GroupBack.LoadAssGroups()
            ' Controls must only be touched on the UI thread, so the result is marshalled there;
            ' Invoke blocks this worker until AfterGroupsLoaded returns.
            Me.Invoke(New AfterGroupsLoadedDelegate(AddressOf Me.AfterGroupsLoaded))
        Catch ex As Exception
            ' failed to load base data
            Me.m_groupsLoadError = ex
            ' The exception is stored first so that AfterGroupsLoadError can show its message
            ' after the switch to the UI thread.
            Me.Invoke(New AfterGroupsLoadedDelegate(AddressOf Me.AfterGroupsLoadError))
        End Try
    End Sub

    ''' <summary>
    ''' called when base data loaded in frontend thread
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AfterGroupsLoaded()
        Me.pbGroups.Visible = False
        ' The filter boxes stay disabled until now and on the error path, so their handlers never
        ' run without a tree.
        txtFilterGroups.Enabled = True
        txtSearchGroups.Enabled = True

        m_groupTree = New RentaRia.TreeViewExt()
        m_groupTree.Dock = DockStyle.Fill
        m_groupTree.CheckBoxes = True
        m_groupTree.AllowDrop = True


        ' The tree is filled before LoadList runs, because LoadList looks for groups among its
        ' nodes.
        AssignApplicantToGroupDialog.CloneTreeAll(m_groupTree, Me.m_GroupBack, False)


        ' Pre-checking only happens if SetList ran before loading finished; ids set later are
        ' never applied.
        If Not m_SBApplicant_Groups Is Nothing Then
            LoadList()
        End If


        lblGroupedApplicants.Text = LngSelect.My.Resources.strings.groupedApplicants
        panelAssGroups.Controls.Add(m_groupTree)
        m_groupTree.Sort()
    End Sub

    ''' <summary>
    ''' called when base data cannot be loaded
    ''' may called in frontend thread
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AfterGroupsLoadError()
        pbGroups.Visible = False

        Dim lbl As New Label
        lbl.Dock = DockStyle.Fill
        lbl.Text = "Error "

        If Not Me.m_groupsLoadError Is Nothing Then
            lbl.Text &= m_groupsLoadError.Message
        End If

        panelAssGroups.Controls.Add(lbl)
    End Sub

#Region "Filter"

    Private Sub txtFilterGroups_TextChanged(sender As Object, e As EventArgs) Handles txtFilterGroups.TextChanged
        HideUnmatchNodes_InGroups(txtFilterGroups.Text, False)
    End Sub
    Private Sub txtSearchGroups_TextChanged(sender As Object, e As EventArgs) Handles txtSearchGroups.TextChanged
        HideUnmatchNodes_InGroups(txtSearchGroups.Text, True)
    End Sub
    Private Sub txtSearchGroups_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSearchGroups.KeyDown
        If e.KeyCode = Keys.Enter Then
            HideUnmatchNodes_InGroups(txtSearchGroups.Text, True)
        End If
    End Sub
    Private Sub HideUnmatchNodes_InGroups(ByVal strLookup As String, bGreyed As Boolean)

        Try
            ' Filter and search share one call; the flag is negated, so filtering passes True and
            ' searching passes False. Any failure turns the search box red, even when it came from
            ' the filter box.
            AssignApplicantToGroupDialog.CloneTree(m_groupTree, Me.m_GroupBack, True, True, Not bGreyed, strLookup, False, Nothing)
            Me.txtSearchGroups.BackColor = System.Drawing.Color.White
        Catch ex As Exception
            Me.txtSearchGroups.BackColor = System.Drawing.Color.Red
        End Try
    End Sub

#End Region ' Filter

#Region "Check/Uncheck"
    Private Sub GroupTree_NodeMouseClick(sender As Object, e As Windows.Forms.TreeNodeMouseClickEventArgs) Handles m_groupTree.NodeMouseClick
        ' Add childs at the selected node, but only one level
        If e.Node.Nodes.Count = 0 AndAlso e.Node.Tag IsNot Nothing Then
            Try
                Dim oAss As UserAss.UserAssGroup
                oAss = TryCast(e.Node.Tag, UserAss.UserAssGroup)
                If oAss Is Nothing Then Exit Sub

                ' Suppresses AfterCheck while LoadChilds adds child nodes.
                _bAvoidNesting = True

                AssignApplicantToGroupDialog.LoadChilds(e.Node)

                _bAvoidNesting = False

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try
        End If
    End Sub

#Region "Events/Intelligent Check"


    Private Sub GroupTree_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles m_groupTree.AfterCheck


        ' SetNodeMark and LoadChilds can change check states, which would raise AfterCheck again;
        ' this flag stops that recursion.
        If _bAvoidNesting Then Exit Sub

        _bAvoidNesting = True

        Dim oAss As UserAss.UserAssGroup

        oAss = TryCast(e.Node.Tag, UserAss.UserAssGroup)

        ' This was forgetten in original version
        ' Problem: SelectedNode is always the last modified node and node in SelectedNode is not reflect the real check situation
        ' Situation: Node founds in SelectedNode is checked but the node in m_groupTree is not. => THATS MISMACH
        ' But normally, they have to be synced.
        ' So, this first check syncs SelectedNode to the real node which was modified, since CheckBoxes have focus. So they are
        ' active and at least the SelectedNodes is set here
        If e.Node IsNot m_groupTree.SelectedNode Then m_groupTree.SelectedNode = e.Node

        AssignApplicantToGroupDialog.SetNodeMark(e.Node, e.Node.Checked)

        ' True only when the TryCast above succeeded, so nodes without a group tag are not
        ' expanded.
        If TypeOf (oAss) Is UserAss.UserAssGroup Then
            ' Its a group, to make user adding easier, we will preload the subnodes - since user schould see, what he adds
            AssignApplicantToGroupDialog.LoadChilds(e.Node)
        End If

        _bAvoidNesting = False

    End Sub
#End Region ' Events/Intelligent Check

#End Region ' Check/Uncheck

#End Region ' Tree

#Region "Check for groups by Id"

    Public Sub SetList(idLst As List(Of KeyNameType))
        m_SBApplicant_Groups = New List(Of KeyNameType)
        ' The caller's list is kept as the same object, so changes the caller makes before loading
        ' finishes are seen by LoadList.
        m_SBApplicant_Groups = idLst
    End Sub


    Public Sub LoadList()
        Dim strNotFound As String = ""

        For Each c As KeyNameType In Me.m_SBApplicant_Groups
            Dim bFound As Boolean = False
            ' Only top-level nodes are matched; a group that exists only as a child counts as not
            ' found.
            For Each node As RentaRia.TreeNodeExt In m_groupTree.Nodes
                Dim grp As UserAss.UserAssGroup = TryCast(node.Tag, UserAss.UserAssGroup)

                If grp IsNot Nothing Then
                    If grp.ID = c.Id Then
                        node.Checked = True
                        bFound = True
                    End If
                End If
            Next

            If Not bFound Then
                If String.IsNullOrEmpty(strNotFound) Then
                    strNotFound &= "#" & c.Id.ToString
                Else
                    ' Example: if ids 7 and 9 are missing, the message reads "Group(s) not found:
                    ' # #7, #9".
                    strNotFound &= ", #" & c.Id.ToString
                End If
            End If
        Next

        If Not String.IsNullOrEmpty(strNotFound) Then
            MsgBox("Group(s) not found: # " & strNotFound, MsgBoxStyle.Information)
        End If
    End Sub


#End Region

#Region "Selected Items"

    ''' <summary>
    ''' Requires that loading has finished, because the tree does not exist before that or after a
    ''' load error. Only checked top-level nodes are returned; checked children are ignored.
    ''' </summary>
    Public Function GetList() As List(Of KeyNameType)

        Dim result As New List(Of KeyNameType)
        For Each node As RentaRia.TreeNodeExt In m_groupTree.Nodes
            If node.Checked Then
                Dim grp As UserAss.UserAssGroup = TryCast(node.Tag, UserAss.UserAssGroup)

                If grp IsNot Nothing Then
                    result.Add(New KeyNameType(grp.ID, grp.Name))
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Same top-level rule as GetList, but returns only the ids.
    ''' </summary>
    Public Function GetSelectedGroupIds() As List(Of Long)
        ' Retrieve current IDs, for later sure, those are in the current result
        Dim result As New List(Of Long)
        For Each node As RentaRia.TreeNodeExt In m_groupTree.Nodes
            If node.Checked Then
                Dim grp As UserAss.UserAssGroup = TryCast(node.Tag, UserAss.UserAssGroup)
                If grp IsNot Nothing Then
                    result.Add(grp.ID)
                End If
            End If
        Next
        Return result
    End Function

#End Region

#Region "Help"
    Public Sub ShowHelp()
        Try
            VelneZa.HelpLink.OpenHelp("G_Lnk_Help_SelectGroup_")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ShowHelp()
    End Sub

    ''' <summary>
    ''' Pressing F1 opens the same help page as the "?" button.
    ''' </summary>
    Private Sub SelectUserAssGroupDialog_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        ShowHelp()
    End Sub
#End Region ' Help

End Class
