' A dialog for finding SipStdTerm entries by name and handing a chosen set of them, or their
' applicants, to a search owner. Each tab holds a TreeListViewCtrl. _tlvc tracks the current one,
' and because its events are bound with Handles, reassigning it moves the search, double-click and
' selection handlers to that control. A search runs on a worker thread that marshals straight back
' to the UI thread. There it fills the tree with one node per term, holding its applicants and
' partner terms, then clears m_searchThread so the next search can start. btnAdd copies checked
' terms into BottomTLV and marks them blue in TopTLV. btnOk hands every bottom term, after
' MigrateInstant, to AddtoSipStdSearch, the original-names button hands their applicants to
' AddToOriginalSearch, and IsSipStd records which path closed the dialog.
Imports Common
Imports System.Threading

Public Class SelectSipStdDialog
    ''' <summary>
    ''' Set True by btnOk_Click and False by btnAddOrginalNamesToSearch_Click just before an OK
    ''' close, so the caller can tell which list was handed over; Cancel leaves it unchanged.
    ''' </summary>
    Public IsSipStd As Boolean
    ''' <summary>
    ''' Receiver of the final lists through AddtoSipStdSearch or AddToOriginalSearch; it is only set
    ''' through the write-only AddToSearch property.
    ''' </summary>
    Protected m_addToSearch As InavBasics.IAddApplicantToSearch
    ''' <summary>
    ''' Non-Nothing while a search is pending; StartSearch ignores new requests until AfterSearch,
    ''' or the error path in DoSearch, sets it back to Nothing.
    ''' </summary>
    Private m_searchThread As Thread
    ''' <summary>
    ''' Written by StartSearch before the thread starts and read by Thread_DoSearch, which takes no
    ''' parameter of its own.
    ''' </summary>
    Private _searchString As String = "" 'Property value to return in Main Thread
    Private m_toolTip As ToolTip

#Region "Methods"

    Public Sub New()
        InitializeComponent()
        ' Assigning _tlvc attaches its Handles-bound handlers to TopTLV, so searching,
        ' double-click and selection counting work on the initial control before any tab change.
        _tlvc = TopTLV
        TabControl1.TabPages(0).Text = "-"
        m_toolTip = New ToolTip()
        Translate()

        Me.Icon = My.Resources.appl
    End Sub


    Public WriteOnly Property AddToSearch() As InavBasics.IAddApplicantToSearch
        Set(ByVal value As InavBasics.IAddApplicantToSearch)
            m_addToSearch = value
        End Set
    End Property


    ''' <summary>
    ''' Sets the captions from the LngSelect resources; lblSelectedCount2 gets its text only from
    ''' RefreshCountNde.
    ''' </summary>
    Public Sub Translate()
        Me.Text = LngSelect.My.Resources.strings.selectSIPStandardApplicants 'SelectSipStdDialog liegt auf form
        lblFoundCount1.Text = LngSelect.My.Resources.strings.count & ":"
        lblFoundCount2.Text = LngSelect.My.Resources.strings.count & ":"
        lblSelectedCount1.Text = LngSelect.My.Resources.strings.selected & ":"
        LabelSelectAllOrNone1.Text = LngSelect.My.Resources.strings.selection
        LabelSelectAllOrNone2.Text = LngSelect.My.Resources.strings.selection
        btnSelAll1.Text = LngSelect.My.Resources.strings.selectAll
        btnSelAll2.Text = LngSelect.My.Resources.strings.selectAll
        btnAdd.Text = LngSelect.My.Resources.strings.add
        btnRemove.Text = LngSelect.My.Resources.strings.remove
        btnOk.Text = LngSelect.My.Resources.strings.addToSearch
        btnAddOrginalNamesToSearch.Text = LngSelect.My.Resources.strings.addOriginalNamesToSearch
        btnCancel.Text = LngSelect.My.Resources.strings.cancel

        btnSelAll1.InitializeTooltip(m_toolTip, "")
        btnSelAll2.InitializeTooltip(m_toolTip, "")
        btnAdd.InitializeTooltip(m_toolTip, "")
        btnRemove.InitializeTooltip(m_toolTip, "")
        btnOk.InitializeTooltip(m_toolTip, "")
        btnAddOrginalNamesToSearch.InitializeTooltip(m_toolTip, "")


    End Sub
    ''' <summary>
    ''' Initialize search, labels and labelSelected.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SelectSipStdDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        OnLayoutPerform()
    End Sub

    Private Sub SelectSipStdDialog_ResizeEnd(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ResizeEnd
        OnLayoutPerform()
    End Sub

    ''' <summary>
    ''' Sizes the top tab control and BottomTLV from the current container sizes; run on Load and
    ''' after each ResizeEnd so the two trees line up.
    ''' </summary>
    Private Sub OnLayoutPerform()
        ' Spalten oben breite mit Höhe aufteilen wie bottomtlv (links)
        TabControl1.Width = TopArea.Width - CInt(TopArea.ColumnStyles.Item(1).Width)
        TabControl1.Height = TopArea.Height - (2 * Me.DefaultMargin.Bottom) 'minus beider margins

        ' Leaves room below BottomTLV for the button row plus three top margins.
        BottomTLV.Height = (SplitContainer1.Panel2.Height - btnAddOrginalNamesToSearch.Height) - (3 * Me.DefaultMargin.Top)
        ' BottomTLV is placed one TopTLV width right of the tab control and gets the same width,
        ' so the two lists sit as matching columns.
        BottomTLV.Left = TabControl1.Left + TopTLV.Width
        BottomTLV.Width = TopTLV.Width
        BottomArea.Padding = New Padding(3) 'BottomArea muss left padding haben
    End Sub
    Private Sub SelectSipStdDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub

    ''' <summary>
    ''' Found1 counts top-level nodes of the selected tab's control through GetApplicantCount, while
    ''' Selected1 uses the checked nodes of _tlvc; the two bottom labels count BottomTLV's top-level
    ''' and checked nodes. Does nothing while _tlvc is Nothing.
    ''' </summary>
    Protected Sub RefreshCountNde()
        If _tlvc IsNot Nothing Then
            Dim cnt As Long = GetApplicantCount()
            Dim cntSel As Long = _tlvc.TreeView1.CheckedNodes(False).Count
            lblFoundCount1.Text = LngSelect.My.Resources.strings.count & ": " & cnt.ToString()


            lblSelectedCount1.Text = LngSelect.My.Resources.strings.selected & ": " & cntSel.ToString()
            lblSelectedCount2.Text = LngSelect.My.Resources.strings.selected & ": " & BottomTLV.CheckedNodes(False).Count.ToString()
            lblFoundCount2.Text = LngSelect.My.Resources.strings.count & ": " & BottomTLV.Nodes.Count.ToString()

        End If
    End Sub

    ''' <summary>
    ''' Replaces the bottom list with inList: each term becomes a checked node showing its padded
    ''' family count before the name, with its applicants as unchecked children. Unlike btnAdd_Click
    ''' it neither checks the children nor marks TopTLV or refreshes the counts.
    ''' </summary>
    Public Sub SetBottomList(ByVal inList As List(Of VelneZa.UserAss.SipStdTerm))
        BottomTLV.Nodes.Clear()

        For Each saTerm As VelneZa.UserAss.SipStdTerm In inList
            Dim sipStdNode As New RentaRia.TreeNodeExt
            sipStdNode.Key = saTerm.AtId
            sipStdNode.Tag = saTerm
            sipStdNode.Name = saTerm.Name
            sipStdNode.Checked = True
            Dim famCnt = saTerm.FamCnt.ToString
            sipStdNode.m_AdditionalInfo.Add(famCnt)
            MakePaddedNodeText(sipStdNode, famCnt, 10)
            BottomTLV.AddNode(BottomTLV.Nodes, sipStdNode, False)
            For Each ass As VelneZa.UserAss.Ass In saTerm.GetApplicants()
                Dim AssNode As New RentaRia.TreeNodeExt
                AssNode.Key = ass.AuId
                AssNode.Name = ass.Name
                AssNode.Tag = ass 'object
                AssNode.Text = ass.Name
                BottomTLV.AddNode(sipStdNode.Nodes, AssNode, False)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Resolves applicant ids to terms and shows them in the bottom list; an empty inList skips the
    ''' lookup and just clears BottomTLV.
    ''' </summary>
    Public Sub SetListAuid(ByVal inList As List(Of IxsaLix.Types.KeyNameType))
        Dim terms As List(Of VelneZa.UserAss.SipStdTerm) = New List(Of VelneZa.UserAss.SipStdTerm)

        If inList.Count > 0 Then
            Dim lAssList As List(Of Long) = New List(Of Long)()
            For Each knt As IxsaLix.Types.KeyNameType In inList
                ' CLng turns each KeyNameType Id into the Long list that GetAtTermsByAuId takes.
                lAssList.Add(CLng(knt.Id))
            Next

            Dim ass As New VelneZa.UserAss()
            terms.AddRange(ass.GetAtTermsByAuId(lAssList))
        End If
        SetBottomList(terms)
    End Sub

    ''' <summary>
    ''' Returns the term only when the node's Tag is a SipStdTerm. Applicant nodes (Tag Ass), region
    ''' nodes and the "No Applicants found" placeholder (no Tag) give Nothing, which is how the
    ''' callers skip them.
    ''' </summary>
    Private Function GetSipStdTermFromNode(ByVal nde As TreeNode) As VelneZa.UserAss.SipStdTerm
        Dim t As VelneZa.UserAss.SipStdTerm = Nothing
        If nde.Tag IsNot Nothing Then
            t = TryCast(nde.Tag, VelneZa.UserAss.SipStdTerm)
        End If
        Return t
    End Function

    ''' <summary>
    ''' Checked bottom terms as (AtId, Name) pairs; child nodes that come back from CheckedNodes are
    ''' dropped by GetSipStdTermFromNode.
    ''' </summary>
    Public Function GetList() As List(Of IxsaLix.Types.KeyNameType)
        Dim lst As List(Of IxsaLix.Types.KeyNameType) = New List(Of IxsaLix.Types.KeyNameType)()

        For Each topLvl As TreeNode In BottomTLV.CheckedNodes(False)
            Dim tTerm = GetSipStdTermFromNode(topLvl)
            If tTerm IsNot Nothing Then
                Dim knt As IxsaLix.Types.KeyNameType = New IxsaLix.Types.KeyNameType()
                knt.Id = tTerm.AtId
                knt.Name = tTerm.Name
                lst.Add(knt)
            End If
        Next

        Return lst
    End Function

    ''' <summary>
    ''' Das sip std kuckt in die BottomList
    ''' für die ass.
    ''' Dort ist es ein Andgate projektübergreifender .
    ''' Deshalb wird es in eine dict übertragen
    ''' </summary>
    ''' <returns>Liste mit den Assoziationen aus dem Bootom.</returns>
    ''' <remarks></remarks>
    Private Function GetAssDict() As Dictionary(Of Long, String)
        Dim lst As Dictionary(Of Long, String) = New Dictionary(Of Long, String)()
        ' Takes every top-level node, checked or not, so btnOk_Click hands over the whole bottom
        ' list. A repeated AtId is kept once.
        For Each topLvl As TreeNode In BottomTLV.Nodes
            Dim tTerm = GetSipStdTermFromNode(topLvl)
            If tTerm IsNot Nothing Then
                lst(tTerm.AtId) = tTerm.Name
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' This function is used to get the original applicant list
    ''' This means where the applicant-projects are added to the 
    ''' Search field
    ''' </summary>
    ''' <returns>
    ''' A List of KeyNameTypes [ASSID, ASSNAME]
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    Public Function GetListOriginal() As List(Of IxsaLix.Types.KeyNameType)
        'get Applicant ids
        Dim lst As List(Of IxsaLix.Types.KeyNameType) = New List(Of IxsaLix.Types.KeyNameType)()
        ' Unlike GetList, ignores check state and returns applicants, not terms; an applicant
        ' under two bottom terms appears twice.
        For Each topLvl As TreeNode In BottomTLV.Nodes
            Dim tTerm = GetSipStdTermFromNode(topLvl)
            If tTerm IsNot Nothing Then
                For Each tass In tTerm.GetApplicants
                    Dim knt As IxsaLix.Types.KeyNameType = New IxsaLix.Types.KeyNameType()
                    ' CInt throws OverflowException for an AuId outside the Int32 range.
                    knt.Id = CInt(tass.AuId)
                    knt.Name = tass.Name
                    lst.Add(knt)
                Next
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Get The Original Applicant Dict
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAssDictOriginal() As Dictionary(Of Integer, String)
        Dim lst As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)()
        ' Also ignores check state. An applicant that belongs to two groups in the list repeats
        ' its AuId and is kept once.
        For Each topLvl As TreeNode In BottomTLV.Nodes
            Dim tTerm = GetSipStdTermFromNode(topLvl)
            If tTerm IsNot Nothing Then
                For Each tass In tTerm.GetApplicants
                    lst(CInt(tass.AuId)) = tass.Name
                Next
            End If
        Next
        Return lst
    End Function

#End Region

#Region "Event handlers"

    ''' <summary>
    ''' Copies every checked term of the current tab's tree into BottomTLV, then clears the top
    ''' checks, re-marks TopTLV, sorts and recounts. A term already in the bottom list gets a second
    ''' node.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If _tlvc Is Nothing Then
            Return
        End If
        Try
            ' The For Each casts each checked node to TreeNodeExt, so the tree must hold only that
            ' node type.
            For Each nde As RentaRia.TreeNodeExt In _tlvc.TreeView1.CheckedNodes(False)

                Dim addIt As Boolean = False
                Dim tTerm As VelneZa.UserAss.SipStdTerm = Nothing
                ' Only term-tagged nodes are copied. Partner nodes qualify too, since AddSipStd
                ' tags them with the partner's SipStdTerm, while applicant and region nodes are
                ' skipped.
                If TypeOf nde.Tag Is VelneZa.UserAss.SipStdTerm Then
                    tTerm = DirectCast(nde.Tag, VelneZa.UserAss.SipStdTerm)
                    addIt = True
                ElseIf TypeOf nde.Tag Is VelneZa.UserAss.Ass Then
                Else
                    Dim assRef = TryCast(nde.Tag, VelneZa.UserAss.SipStdRef)
                End If

                If addIt Then
                    Dim sipStdNode As New RentaRia.TreeNodeExt
                    sipStdNode.Key = tTerm.AtId
                    sipStdNode.Name = tTerm.Name
                    sipStdNode.Tag = tTerm
                    sipStdNode.Checked = True
                    Dim famCnt = tTerm.FamCnt.ToString
                    sipStdNode.m_AdditionalInfo.Add(famCnt)
                    MakePaddedNodeText(sipStdNode, famCnt, 10)
                    BottomTLV.AddNode(BottomTLV.Nodes, sipStdNode, False)
                    For Each ass As VelneZa.UserAss.Ass In tTerm.GetApplicants()
                        Dim AssNode As New RentaRia.TreeNodeExt
                        AssNode.Key = ass.AuId
                        AssNode.Name = ass.Name
                        AssNode.Tag = ass 'object
                        AssNode.Text = ass.Name
                        ' Children are checked here, unlike in SetBottomList.
                        AssNode.Checked = True
                        BottomTLV.AddNode(sipStdNode.Nodes, AssNode, False)
                    Next
                End If
            Next
            ' Clearing the top checks makes the next Add start from an empty selection.
            _tlvc.TreeView1.CheckAll(False)

            'mark added Terms in TopTLV
            MarkAddedTerms()
            ' Assigning TreeNodeExtSorter after the nodes are in place orders the bottom list.
            BottomTLV.TreeViewNodeSorter = New RentaRia.TreeNodeExtSorter
            RefreshCountNde()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Clears every colour in TopTLV only, not in other tabs. It then paints blue each bottom term
    ''' together with the first TopTLV node that FindNodeByAtId finds for its AtId.
    ''' </summary>
    Private Sub MarkAddedTerms()
        'remove former marks
        UnmarkAll(TopTLV.TreeView1.Nodes)
        For Each nde As RentaRia.TreeNodeExt In BottomTLV.Nodes
            Dim tTerm = GetSipStdTermFromNode(nde)
            If tTerm IsNot Nothing Then
                Dim foundNode As RentaRia.TreeNodeExt = Nothing
                If FindNodeByAtId(TopTLV.TreeView1.Nodes, tTerm.AtId, foundNode) Then
                    foundNode.ForeColor = Color.Blue
                    nde.ForeColor = Color.Blue
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Searches depth-first: each node is tested before its children, and its subtree before its
    ''' next sibling, so the first hit in that order is returned through foundNode. A node matches
    ''' on a SipStdTerm tag's AtId or a SipStdRef tag's AssTerm.AtId; foundNode is left untouched
    ''' when nothing matches.
    ''' </summary>
    Private Function FindNodeByAtId(ByVal parentnodes As TreeNodeCollection, ByVal AtId As Integer, ByRef foundNode As RentaRia.TreeNodeExt) As Boolean
        Dim ret As Boolean = False
        For Each nde As RentaRia.TreeNodeExt In parentnodes
            Dim tTerm = TryCast(nde.Tag, VelneZa.UserAss.SipStdTerm)
            If tTerm Is Nothing Then
                Dim tref = TryCast(nde.Tag, VelneZa.UserAss.SipStdRef)
                If tref IsNot Nothing AndAlso tref.AssTerm.AtId = AtId Then
                    ret = True
                End If
            Else
                If tTerm.AtId = AtId Then
                    ret = True
                End If
            End If
            If ret Then
                foundNode = nde
                ret = True
                Exit For
            Else
                ' The recursive result becomes ret, so a miss in the subtree keeps it False for
                ' the next sibling.
                ret = FindNodeByAtId(nde.Nodes, AtId, foundNode)
                If ret Then Exit For
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' remove marks from all nodes including childnodes
    ''' </summary>
    ''' <param name="parentnodes"></param>
    ''' <remarks></remarks>
    Private Sub UnmarkAll(ByVal parentnodes As TreeNodeCollection)
        ' Resets each node to the ForeColor of _tlvc, the current tab's control, and recurses into
        ' its children.
        For Each nde As RentaRia.TreeNodeExt In parentnodes
            nde.ForeColor = _tlvc.ForeColor
            UnmarkAll(nde.Nodes)
        Next
    End Sub

    ''' <summary>
    ''' Removes selected Terms adds all Applicants restricted to partner
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        'remove selected Terms
        If _tlvc Is Nothing Then
            Return
        End If
        Try
            ' Works on checked bottom terms only.
            Dim bTerms = GetBottomSelection()
            For Each term As VelneZa.UserAss.SipStdTerm In bTerms
                term.RemoveRel(-1) 'remove all 
                'and the node below
                Dim nde As RentaRia.TreeNodeExt = Nothing
                ' Looks the node up by AtId, the Key it was given when created.
                If BottomTLV.FindNodeByKey(nde, term.AtId) Then
                    BottomTLV.Nodes.Remove(nde)
                End If

            Next

            'uncheck all
            _tlvc.TreeView1.CheckAll(False)

            'mark added Terms
            MarkAddedTerms()
            RefreshCountNde()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Collects the checked bottom terms in list order and returns them as an array for
    ''' btnRemove_Click.
    ''' </summary>
    Public Function GetBottomSelection() As VelneZa.UserAss.SipStdTerm()
        Dim lst As New List(Of VelneZa.UserAss.SipStdTerm)
        For Each nde As RentaRia.TreeNodeExt In BottomTLV.CheckedNodes(False)
            Dim tTerm = GetSipStdTermFromNode(nde)
            If tTerm IsNot Nothing Then
                lst.Add(tTerm)
            End If
        Next
        Return lst.ToArray
    End Function

    'select all bottomtlv
    Private isAllSelSelList As Boolean = False
    ''' <summary>
    ''' Toggle: the flag, not the tree's actual state, decides whether this click checks or unchecks
    ''' all, and the caption flips to match.
    ''' </summary>
    Private Sub btnSelAll2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelAll2.Click
        If isAllSelSelList = False Then
            BottomTLV.CheckAll(True)
            btnSelAll2.Text = LngSelect.LocalisationDb.GetLng(7010) 'Deselect All
            isAllSelSelList = True
        Else
            BottomTLV.CheckAll(False)
            btnSelAll2.Text = LngSelect.My.Resources.strings.selectAll
            isAllSelSelList = False
        End If

        RefreshCountNde()
    End Sub

    ''' <summary>
    ''' Counts are refreshed first, then the clicked node's check state is pushed down to its
    ''' children with CheckAll.
    ''' </summary>
    Private Sub BottomTLV_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles BottomTLV.AfterCheck
        RefreshCountNde()
        BottomTLV.CheckAll(e.Node.Nodes, e.Node.Checked)
    End Sub

    Private Sub Tabcontrol1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Reassigning _tlvc rebinds its Handles-bound events (search, double-click, selection) to
        ' the control on the newly selected tab; it becomes Nothing for a tab without one.
        _tlvc = GetTreeListCtrl(TabControl1.SelectedTab)

        RefreshCountNde()
    End Sub

    'select all toplist
    Private isAllSelFoundList As Boolean = False
    ''' <summary>
    ''' Only top-level nodes of the current tab are toggled; their children keep their state.
    ''' </summary>
    Private Sub btnSelAll1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelAll1.Click
        If _tlvc Is Nothing Then
            Return
        End If

        If isAllSelFoundList = False Then
            For Each nde As TreeNode In _tlvc.TreeView1.Nodes
                nde.Checked = True
            Next
            btnSelAll1.Text = LngSelect.LocalisationDb.GetLng(7010) 'Deselect All
            isAllSelFoundList = True
        Else
            For Each nde As TreeNode In _tlvc.TreeView1.Nodes
                nde.Checked = False
            Next
            btnSelAll1.Text = LngSelect.My.Resources.strings.selectAll
            isAllSelFoundList = False
        End If

        RefreshCountNde()
    End Sub

    ''' <summary>
    ''' Builds the OK list: bottom terms deduplicated by AtId, passed through MigrateInstant, then
    ''' copied into an Integer-keyed dictionary.
    ''' </summary>
    Private Function GetSipAssMigrated() As Dictionary(Of Integer, String)
        Dim list As Dictionary(Of Long, String) = GetAssDict()

        Dim tList As List(Of IxsaLix.Types.KeyNameType) = New List(Of IxsaLix.Types.KeyNameType)()
        For Each x As KeyValuePair(Of Long, String) In list
            tList.Add(New IxsaLix.Types.KeyNameType(x.Key, x.Value))
        Next
        tList = (New VelneZa.SipStd()).MigrateInstant(tList)

        ' Dictionary.Add throws ArgumentException if MigrateInstant returns an Id twice;
        ' btnOk_Click catches it, shows the message and keeps the dialog open.
        Dim newList As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)(tList.Count)
        For Each knt As IxsaLix.Types.KeyNameType In tList
            newList.Add(knt.Id, knt.Name)
        Next

        Return newList
    End Function

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            ' With no AddToSearch target set the dialog still closes with OK and IsSipStd True,
            ' handing nothing over.
            If m_addToSearch IsNot Nothing Then
                Dim list As Dictionary(Of Int32, String) = GetSipAssMigrated()

                ' An empty result shows a message and returns without closing, so the user can
                ' still add terms.
                If list.Count > 0 Then
                    m_addToSearch.AddtoSipStdSearch(list)
                Else
                    MsgBox(LngSelect.LocalisationDb.GetLng(4973), MsgBoxStyle.OkOnly) 'no applicants to add
                    Return
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Return
        End Try

        ' Reached only after a successful handover or with no receiver; errors and an empty list
        ' return above.
        IsSipStd = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Take the names of the originial applicants and add them to search.
    ''' I. E. for alternative names e.g.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnAddOrginalNamesToSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddOrginalNamesToSearch.Click
        ' Same flow as btnOk_Click, but it hands over the applicants' own ids and names from
        ' GetAssDictOriginal without migration.
        Try
            If m_addToSearch IsNot Nothing Then 'get long by dict
                Dim dictApplicants As Dictionary(Of Int32, String) = GetAssDictOriginal()

                If dictApplicants.Count > 0 Then
                    m_addToSearch.AddToOriginalSearch(dictApplicants)
                Else
                    MsgBox(LngSelect.LocalisationDb.GetLng(4973), MsgBoxStyle.OkOnly) ' "No Applicants to add"
                    Return
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Return
        End Try
        ' False tells the caller that original applicant names, not the term list, were handed
        ' over.
        IsSipStd = False
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without touching IsSipStd or the receiver.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub TabControl1_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabControl1.Selected
        RefreshCountNde()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            VelneZa.HelpLink.OpenHelp("G_Lnk_Help_ApplicantAutoGrp_")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Sub TopTLV_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tlvc.SelectionChanged
        RefreshCountNde()
    End Sub

    ''' <summary>
    ''' Opens the double-clicked term in a new tab. Nodes built by AddSipStd carry SipStdTerm tags,
    ''' partner nodes included, so they take the first branch; a SipStdRef tag is resolved to its
    ''' AssTerm.
    ''' </summary>
    Public Sub TreeNodeDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles _tlvc.TreeNodeDoubleClick
        If e.Node IsNot Nothing Then
            Dim selItem = DirectCast(e.Node, RentaRia.TreeNodeExt)
            If TypeOf selItem.Tag Is VelneZa.UserAss.SipStdTerm Then

                Dim aT = DirectCast(selItem.Tag, VelneZa.UserAss.SipStdTerm)
                ReferenceDoubleClick(aT)

            ElseIf TypeOf selItem.Tag Is VelneZa.UserAss.SipStdRef Then

                Dim aT = DirectCast(selItem.Tag, VelneZa.UserAss.SipStdRef)
                ReferenceDoubleClick(aT.AssTerm)

            End If
        End If
    End Sub

    ''' <summary>
    ''' AddPage makes the new tab current and points _tlvc at its control, so the clear and
    ''' AddSipStd act on the new, empty tree rather than the one double-clicked.
    ''' </summary>
    Private Sub ReferenceDoubleClick(ByVal t As VelneZa.UserAss.SipStdTerm)
        AddPage(t.Name)
        _tlvc.TreeView1.Nodes.Clear()
        AddSipStd(t, _tlvc)
        RefreshCountNde()
    End Sub

    ''' <summary>
    ''' Raised by the current control's search action; because of Handles it always follows _tlvc to
    ''' the selected tab's control.
    ''' </summary>
    Private Sub Find_Click() Handles _tlvc.SearchEvent
        Try
            StartSearch()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Trims only to test for blank input; the untrimmed text is searched and also sets the tab
    ''' caption.
    ''' </summary>
    Private Sub StartSearch()
        Dim searchText As String = _tlvc.TextBox1.Text
        If searchText.Trim.Length <= 0 Then Return
        Dim page As TabPage = Me.TabControl1.SelectedTab
        AdaptTabWidth(page, searchText)
        ' While a search is pending, another request is dropped rather than queued.
        If m_searchThread Is Nothing Then 'start new Search Thread
            m_searchThread = New Thread(AddressOf Thread_DoSearch)
            ' Set before Start so the worker reads this request's text.
            _searchString = searchText
            m_searchThread.Start()
        End If
    End Sub

    ''' <summary> "Thread Start-Op."
    '''  does actual search
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Thread_DoSearch()
        ' The worker thread only marshals the call: Invoke blocks it until DoSearch has run on the
        ' UI thread, so the search and every tree change happen on the thread that owns the
        ' controls.
        If TabControl1.InvokeRequired Then
            TabControl1.Invoke(New MethodInvoker(Sub()
                                                     DoSearch(_searchString) 'execute call in main thread
                                                 End Sub))
        Else
            DoSearch(_searchString)
        End If
    End Sub

    ''' <summary>
    ''' Uses _tlvc as it is when the marshalled call runs. On an exception AfterSearch is skipped,
    ''' so m_searchThread is cleared here instead to let the next search start.
    ''' </summary>
    Private Sub DoSearch(ByVal text As String)
        Try
            Cursor.Current = Cursors.WaitCursor
            ExecuteSearch(text, _tlvc)

            AfterSearch(_tlvc)

        Catch ex As Exception
            m_searchThread = Nothing
            MsgBox("Error in Function DoSearch:" & ex.Message, MsgBoxStyle.Critical)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Clears tlvc first, so each search replaces the previous results; each term returned by
    ''' Search becomes one top-level node.
    ''' </summary>
    Public Sub ExecuteSearch(ByVal srchExp As String, ByVal tlvc As RentaRia.TreeListViewCtrl)

        tlvc.TreeView1.Nodes.Clear()
        Dim Ass As New VelneZa.UserAss()
        Dim siterms As VelneZa.UserAss.SipStdTerm() = Ass.Search(srchExp, 0)

        For Each sipStd As VelneZa.UserAss.SipStdTerm In siterms
            AddSipStd(sipStd, tlvc)
        Next
    End Sub

    ''' <summary>
    ''' Builds one term node whose text is the padded family count before the name. It gets two
    ''' child regions: "Applicants", holding each applicant, and "Partner Applicants", holding each
    ''' partner term.
    ''' </summary>
    Public Sub AddSipStd(ByVal sipStd As VelneZa.UserAss.SipStdTerm, ByVal tlvc As RentaRia.TreeListViewCtrl)
        Dim sipStdNode As New RentaRia.TreeNodeExt
        sipStdNode.Key = sipStd.AtId
        sipStdNode.Name = sipStd.Name
        sipStdNode.Tag = sipStd
        sipStdNode.m_AdditionalInfo.Add(sipStd.FamCnt.ToString)
        Dim famCount As String = sipStd.FamCnt.ToString
        MakePaddedNodeText(sipStdNode, famCount, 10)

        tlvc.AddNode(tlvc.TreeView1.Nodes, sipStdNode)


        'sip region

        Dim sipAssRegion As New RentaRia.TreeNodeExt
        sipAssRegion.Name = "Applicants"
        sipAssRegion.Key = -1
        ' Both region nodes use Key -1, so UniqueKey combines AtId and region, e.g.
        ' "42_Applicants" and "42_Partner" for AtId 42.
        sipAssRegion.UniqueKey = String.Format("{0}_{1}", sipStd.AtId.ToString, "Applicants")
        sipAssRegion.Text = "Applicants"
        tlvc.AddNode(sipStdNode.Nodes, sipAssRegion)

        For Each ass As VelneZa.UserAss.Ass In sipStd.GetApplicants
            Dim AssNode As New RentaRia.TreeNodeExt
            AssNode.Key = ass.AuId
            AssNode.Name = ass.Name
            AssNode.Tag = ass 'object
            AssNode.Text = ass.Name
            tlvc.AddNode(sipAssRegion.Nodes, AssNode)
        Next

        'partner region
        Dim sipPartnerAssRegion As New RentaRia.TreeNodeExt
        sipPartnerAssRegion.Name = "Partner Applicants"
        sipPartnerAssRegion.Key = -1
        sipPartnerAssRegion.UniqueKey = String.Format("{0}_{1}", sipStd.AtId.ToString, "Partner")
        sipPartnerAssRegion.Text = "Partner Applicants"
        tlvc.AddNode(sipStdNode.Nodes, sipPartnerAssRegion)

        For Each sipStdRef As VelneZa.UserAss.SipStdRef In sipStd.GetPartnerApplicants()

            Dim sipNode As New RentaRia.TreeNodeExt
            sipNode.Key = sipStdRef.AssTerm.AtId
            sipNode.Name = sipStdRef.AssTerm.Name
            ' Tagging with the partner's own SipStdTerm lets btnAdd_Click copy it and lets
            ' FindNodeByAtId match it like a top-level term.
            sipNode.Tag = sipStdRef.AssTerm ' the SipStdTerm
            ' Shown as shared over total family count, e.g. SharedFamCnt 3 and FamCnt 12 give
            ' "3/12", padded against a width of 20.
            Dim famCnts As String = sipStdRef.SharedFamCnt.ToString & "/" & sipStdRef.AssTerm.FamCnt.ToString
            sipNode.m_AdditionalInfo.Add(famCnts)

            MakePaddedNodeText(sipNode, famCnts, 20)
            tlvc.AddNode(sipPartnerAssRegion.Nodes, sipNode)

        Next
    End Sub

    ''' <summary>
    ''' Builds the composite format "{0,pad} {1,10}": the negative alignment left-justifies the
    ''' count, then comes one space, then the name right-justified in 10 characters. For "42" with
    ''' padRight 10, pad is -8, so the count fills 8 characters. A count of 10 or more characters
    ''' gets pad -1, which adds no padding.
    ''' </summary>
    Private Sub MakePaddedNodeText(ByRef nde As RentaRia.TreeNodeExt, ByVal famCountInfo As String, ByVal padRight As Integer)
        Dim pad As Integer = -padRight + famCountInfo.Length
        If pad > -1 Then pad = -1
        Dim padString As String = "{0," & pad & "} {1,10}"
        nde.Text = String.Format(padString, famCountInfo, nde.Name)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after ExecuteSearch. It sets the sorter, refreshes the counts, resets
    ''' the select-all flag for the new results and frees m_searchThread for the next search.
    ''' </summary>
    Private Sub AfterSearch(ByVal tlvc As RentaRia.TreeListViewCtrl)

        tlvc.TreeView1.TreeViewNodeSorter = New RentaRia.TreeNodeExtSorter
        RefreshCountNde()
        'Reset the option.    
        isAllSelFoundList = False
        m_searchThread = Nothing

        ' The placeholder is added after RefreshCountNde, so the count label reads 0 at that
        ' moment; having no Tag, it is skipped by btnAdd_Click.
        If tlvc.TreeView1.Nodes.Count = 0 Then
            Dim tNde As New RentaRia.TreeNodeExt
            tNde.Key = 0
            tNde.Name = ""
            tNde.Text = "No Applicants found"
            tlvc.AddNode(tlvc.TreeView1.Nodes, tNde)
        End If
    End Sub

    ''' <summary>
    ''' Returns the first TreeListViewCtrl placed directly on the page, or Nothing for a missing
    ''' page or one without such a control.
    ''' </summary>
    Private Function GetTreeListCtrl(ByVal page As TabPage) As RentaRia.TreeListViewCtrl
        Dim tLvc As RentaRia.TreeListViewCtrl = Nothing
        If page Is Nothing Then Return tLvc
        For Each [cObj] As Object In page.Controls
            If TypeOf [cObj] Is RentaRia.TreeListViewCtrl Then
                tLvc = DirectCast([cObj], RentaRia.TreeListViewCtrl)
                Exit For
            End If
        Next
        Return tLvc
    End Function

    ''' <summary>
    ''' Counts top-level nodes of the selected tab's control; once the "No Applicants found"
    ''' placeholder is present it is counted as well.
    ''' </summary>
    Private Function GetApplicantCount() As Integer
        Dim tLvc As RentaRia.TreeListViewCtrl = GetTreeListCtrl(Me.TabControl1.SelectedTab)

        Dim count As Integer
        For Each item As TreeNode In tLvc.TreeView1.Nodes
            count += 1
        Next

        Return count
    End Function

#End Region

    Private Sub BtnPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPlus.Click
        AddPage("-")
    End Sub

    ''' <summary>
    ''' Adds a tab with its own docked TreeListViewCtrl, makes it current and puts strText into its
    ''' search box. The page name uses Count + 1, e.g. "TabPage3" when two tabs exist.
    ''' </summary>
    Private Sub AddPage(ByVal strText As String)
        Try
            Dim page As New TabPage
            Dim index As Integer = Me.TabControl1.TabPages.Count + 1
            page.Name = "TabPage" & CStr(index)
            AdaptTabWidth(page, strText)
            page.Padding = New Padding(3)
            Dim ctl As New RentaRia.TreeListViewCtrl
            ctl.Dock = DockStyle.Fill
            page.Controls.Add(ctl)
            Me.TabControl1.TabPages.Add(page)
            Me.TabControl1.SelectedTab = page 'Must perform select after Add
            ctl.TextBox1.Text = strText
            ' _tlvc ends on the new control whatever the selection handler set.
            _tlvc = ctl
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected tab; _tlvc is not reassigned here.
    ''' </summary>
    Private Sub BtnMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMinus.Click
        Try
            Dim page As TabPage = Me.TabControl1.SelectedTab
            Me.TabControl1.TabPages.Remove(page)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    ''' <summary>
    ''' The caption is cut to 15 characters, measured in the page font, reduced by 20 if it reaches
    ''' the form width and raised to at least 100. For example, a caption measuring 60 pixels gives
    ''' a width of 100.
    ''' </summary>
    Private Sub AdaptTabWidth(ByVal page As TabPage, ByVal tabcaption As String)
        If tabcaption.Length > 15 Then tabcaption = tabcaption.Substring(0, 15)
        Dim captionWidth As Integer = TextRenderer.MeasureText(tabcaption, page.Font).Width
        If captionWidth >= Me.Width Then captionWidth = captionWidth - 20
        If captionWidth < 100 Then captionWidth = 100
        page.Width = captionWidth
        page.Text = tabcaption

    End Sub

    ''' <summary>
    ''' Node.Bounds covers the label, so a click on the label or to its right toggles the check.
    ''' Clicks further left, on the checkbox or expand glyph, are left to the tree's own handling
    ''' and are not flipped twice.
    ''' </summary>
    Private Sub BottomTLV_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles BottomTLV.NodeMouseClick
        If e.X >= e.Node.Bounds.X Then
            e.Node.Checked = Not e.Node.Checked
        End If
    End Sub
End Class
