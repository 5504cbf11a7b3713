Imports System.Drawing
Imports System.Windows.Forms
Imports ApplicantClass2
Imports IxsaLix.Types
Imports VelneZa

''' <summary>
''' Applicant groups and normalised applicants against the stand-in server (processes 146, 136, 153).
''' </summary>
<Collection("SipServer")>
Public Class ApplicantGroupTests
    ''' <summary>
    ''' One UserAss per test instance, bound to the logged-in user's id; the tests that create
    ''' groups through it also delete them through it before they end.
    ''' </summary>
    Private ReadOnly userAss As UserAss

    ''' <summary>
    ''' xUnit builds a new instance for each test, so server init and the demo login must succeed
    ''' before the active user's id is read into userAss.
    ''' </summary>
    Public Sub New(ByVal fixture As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
        userAss = New UserAss With {.UserId = VelneZa.User.Login.ActiveUser.Id}
    End Sub

    ''' <summary>
    ''' LoadAssGroups runs on every call, so each view holds the groups as the server has them at
    ''' that moment, after any create or rename made earlier in the test.
    ''' </summary>
    Private Function LoadedView() As UserAssGroupView
        Dim view As New UserAssGroupView(userAss)
        view.LoadAssGroups()
        Return view
    End Function

    ''' <summary>
    ''' Only top-level nodes are searched. DirectCast throws if a top-level Tag is not a
    ''' UserAssGroup, SingleOrDefault throws if two nodes carry the same ID, and Nothing means the
    ''' group is absent or filtered out.
    ''' </summary>
    Private Shared Function GroupNode(ByVal tree As TreeView, ByVal id As Long) As TreeNode
        Return tree.Nodes.Cast(Of TreeNode)().SingleOrDefault(Function(n) DirectCast(n.Tag, UserAss.UserAssGroup).ID = id)
    End Function

    ''' <summary>
    ''' Texts of the direct children only, in the tree's current order.
    ''' </summary>
    Private Shared Function Texts(ByVal nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    ''' <summary>
    ''' Pre-order walk over all descendants, not the parent itself: each control is added before its
    ''' own children are searched.
    ''' </summary>
    Private Shared Function All(Of T As Control)(ByVal parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then found.Add(DirectCast(c, T))
            found.AddRange(All(Of T)(c))
        Next
        Return found
    End Function

    <Fact>
    Public Sub AGroupCreatedWithTwoApplicantsIsRenamedAndReadBack()
        ' Returns the new group's id, which the later steps and the cleanup use.
        Dim id As Long = userAss.CreateNew("Roof mounting", 0, New List(Of Long) From {3, 7})
        userAss.RenameGroup(id, "Roof systems", 0)
        Using tree As New TreeView
            ' The tree is cloned from a freshly loaded view, so the rename must already be stored
            ' for the new name to show.
            AssignApplicantToGroupDialog.CloneTreeAll(tree, LoadedView(), True)
            Assert.Equal("Roof systems", GroupNode(tree, id).Text)
            Assert.Equal({"Montage KG", "Dachbau GmbH"}, Texts(GroupNode(tree, id).Nodes))
        End Using
        ' Deletes the group so the next tests do not see it.
        userAss.DeleteAssGroup(id)
        Assert.DoesNotContain(userAss.GetGroupsAndAss(), Function(g) g.grp.ID = id)
    End Sub

    <Fact>
    Public Sub TheSearchsGroupsArePreselectedAndReturned()
        Using dlg As New SelectUserAssGroupDialog(CInt(VelneZa.User.Login.ActiveUser.Id))
            ' SetList preselects the one group; GetList must hand back exactly that key and name.
            dlg.SetList(New List(Of KeyNameType) From {New KeyNameType(1, "Competitors")})
            dlg.Show()
            Dim giveUp As Date = Date.Now.AddSeconds(20)
            ' Pumps messages until a TreeView exists anywhere in the dialog or 20 seconds pass;
            ' the assertion runs in either case.
            While Not All(Of TreeView)(dlg).Any() AndAlso Date.Now < giveUp
                Application.DoEvents()
            End While
            Assert.Equal({"1 Competitors"}, dlg.GetList().Select(Function(k) k.Id & " " & k.Name))
        End Using
    End Sub

    <Fact>
    Public Sub FilterHidesSearchGreysAndChecksOutliveTheFilter()
        Dim id As Long = userAss.CreateNew("Roof hooks", 0, New List(Of Long) From {3})
        Dim view As UserAssGroupView = LoadedView()
        Using tree As New TreeView With {.CheckBoxes = True}
            ' The full clone comes first, so a node exists to be checked before any filter is
            ' applied.
            AssignApplicantToGroupDialog.CloneTreeAll(tree, view, False)
            ' Set before filtering, so the later steps show that the check survives the group
            ' being hidden and shown again.
            GroupNode(tree, id).Checked = True
            ' "montage" is in an applicant's name only.
            AssignApplicantToGroupDialog.CloneTree(tree, view, True, True, True, "montage", False, Nothing)
            ' The new group matches through its applicant and stays, while group 1 has no match
            ' and is removed from the tree.
            Assert.NotNull(GroupNode(tree, id))
            Assert.Null(GroupNode(tree, 1))
            AssignApplicantToGroupDialog.CloneTree(tree, view, True, True, True, "compet", False, Nothing)
            ' A text that none of the new group's names contain hides it.
            Assert.Null(GroupNode(tree, id))
            AssignApplicantToGroupDialog.CloneTree(tree, view, True, True, False, "compet", False, Nothing)
            ' With the fifth argument False, the non-matching group stays but is drawn in gray,
            ' and the check set before the filters is still on.
            Assert.True(GroupNode(tree, id).Checked)
            Assert.Equal(Color.Gray, GroupNode(tree, id).ForeColor)
            ' The filter text is parsed as a regular expression; an unclosed bracket is an invalid
            ' pattern, and the ArgumentException reaches the caller.
            Assert.ThrowsAny(Of ArgumentException)(Sub() AssignApplicantToGroupDialog.CloneTree(tree, view, True, True, True, "[a", False, Nothing))
        End Using
        userAss.DeleteAssGroup(id)
    End Sub

    <Fact>
    Public Sub TheResultsApplicantsAreRankedAndAssignedToTheSelectedGroup()
        ' Opens the dialog for result 1 of the logged-in user.
        Using dlg As AssignApplicantToGroupDialog = AssignApplicantToGroupDialog.OpenDialog(VelneZa.User.Login.ActiveUser.Id, 1)
            dlg.Show()
            ' The layout is one SplitContainer, with terms in its first panel and groups in its
            ' second; Single throws if there are more.
            Dim split As SplitContainer = All(Of SplitContainer)(dlg).Single()
            Dim terms As TreeView = All(Of TreeView)(split.Panel1).Single()
            Dim groups As TreeView = All(Of TreeView)(split.Panel2).Single()
            ' Result 1 holds families 1 (SUNFIX and MONTAGE), 2 (MONTAGE) and 3 (RACK SYSTEMS, grouped).
            Assert.Equal("MONTAGE (2/2)", terms.Nodes(0).Text)
            ' Only the first term's place is fixed, so the remaining ones are sorted before
            ' comparing. Each text carries its counts in parentheses.
            Assert.Equal({"RACK SYSTEMS (1/1)", "SUNFIX (1/1)"}, Texts(terms.Nodes).Skip(1).OrderBy(Function(s) s))
            Dim sunfix As TreeNode = terms.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text.StartsWith("SUNFIX"))
            ' The term must not be blue before the assignment below.
            Assert.NotEqual(Color.Blue, sunfix.ForeColor)

            sunfix.Checked = True
            groups.SelectedNode = GroupNode(groups, 1)
            ' The button is found by its localised resource text, so this lookup follows the
            ' language LngSelect has loaded.
            All(Of Button)(dlg).Single(Function(b) b.Text = LngSelect.My.Resources.strings.assign).PerformClick()

            ' Group 1 now lists its existing applicant plus the two original names behind the
            ' checked term.
            Assert.Equal({"Rack Systems Corp", "Sunfix AG", "SUNFIX AKTIENGESELLSCHAFT"}, Texts(GroupNode(groups, 1).Nodes))
            ' After the assignment, the checked term is drawn in blue.
            Assert.Equal(Color.Blue, terms.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text.StartsWith("SUNFIX")).ForeColor)
        End Using
        ' Takes applicants 1 and 2 out of group 1 again, so group 1 is as it was before the test.
        userAss.RemoveAuidsFromGrp(1, New List(Of Long) From {1, 2})
    End Sub

    <Fact>
    Public Sub TermsSortedByNameFollowTheChosenDirection()
        Using dlg As AssignApplicantToGroupDialog = AssignApplicantToGroupDialog.OpenDialog(VelneZa.User.Login.ActiveUser.Id, 1)
            dlg.Show()
            Dim terms As TreeView = All(Of TreeView)(All(Of SplitContainer)(dlg).Single().Panel1).Single()
            ' The tree's own sorter: changing its mode and then calling Sort reorders the nodes in
            ' place.
            Dim sorter As AssNodeSorter = DirectCast(terms.TreeViewNodeSorter, AssNodeSorter)
            sorter.m_eSortMode = AssNodeSorter.ESortMode.eSortTerms_ByName_Desc
            terms.Sort()
            ' Descending by name puts the terms in reverse alphabetical order; ascending below
            ' restores the alphabetical order.
            Assert.Equal({"SUNFIX (1/1)", "RACK SYSTEMS (1/1)", "MONTAGE (2/2)"}, Texts(terms.Nodes))
            sorter.m_eSortMode = AssNodeSorter.ESortMode.eSortTerms_ByName_Asc
            terms.Sort()
            Assert.Equal({"MONTAGE (2/2)", "RACK SYSTEMS (1/1)", "SUNFIX (1/1)"}, Texts(terms.Nodes))
        End Using
    End Sub

    <Fact>
    Public Sub NormalisedApplicantsRoundTripThroughTheirTermsAndOriginalNames()
        Using dlg As New SelectSipStdDialog
            ' Applicant id 101 comes back as a term keyed 1. GetListOriginal lists the two
            ' original names keyed 1 and 2, and MigrateInstant maps the term back to id 101.
            dlg.SetListAuid(New List(Of KeyNameType) From {New KeyNameType(101, "SUNFIX")})
            Dim terms As List(Of KeyNameType) = dlg.GetList()
            Assert.Equal({"1 SUNFIX"}, terms.Select(Function(k) k.Id & " " & k.Name))
            Assert.Equal({"1 Sunfix AG", "2 SUNFIX AKTIENGESELLSCHAFT"}, dlg.GetListOriginal().Select(Function(k) k.Id & " " & k.Name))
            Assert.Equal({"101 SUNFIX"}, New SipStd().MigrateInstant(terms).Select(Function(k) k.Id & " " & k.Name))
        End Using
        ' Wildcard prefix search. Two terms match, in no fixed order, so the names are sorted
        ' before comparing.
        Dim found As UserAss.SipStdTerm() = userAss.Search("sun*", 0)
        Assert.Equal({"SUN POWER", "SUNFIX"}, found.Select(Function(t) t.Name).OrderBy(Function(s) s))
        ' SUNFIX shares family 1 with MONTAGE.
        Assert.Equal("MONTAGE 1", found.Single(Function(t) t.Name = "SUNFIX").GetPartnerApplicants().Select(Function(p) p.AssTerm.Name & " " & p.SharedFamCnt).Single())
    End Sub
End Class
