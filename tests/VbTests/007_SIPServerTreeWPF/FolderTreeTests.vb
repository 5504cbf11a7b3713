Imports VelneZa

''' <summary>
''' The folder tree of 007 against the running stand-in server, through 041's SegmentFunctions,
''' SegmentSelection, SegmentAssign and SegmentModel as 007's SegmentTree calls them (the WPF
''' windows themselves do not run under Mono).
''' </summary>
<Collection("SipServer")>
Public Class FolderTreeTests
    ''' <summary>
    ''' These are folder ids from the server's fixed data. Each role is shown by the assertions:
    ''' Network is the top network folder, Solar has full rights and Archive is read-only.
    ''' </summary>
    Private Const Network As Long = 100000010, Solar As Long = 100000011, Archive As Long = 100000015

    Public Sub New(ByVal fixture As SipServerFixture)
        Assert.True(SimpleInterface.InitServer(""))
        Assert.True(User.Login.Login("demo", "demo", Nothing, Nothing))
    End Sub

    ''' <summary>
    ''' Tests call this again after each change and compare the result with earlier snapshots. This
    ''' relies on each call reflecting the server's current state.
    ''' </summary>
    Private Shared Function Tree() As Dictionary(Of Long, SegmentModel)
        Return SegmentFunctions.SipServerSegmentList
    End Function

    ''' <summary>
    ''' AddServerSegment fills sgt through its ByRef argument. The entry is then returned from the
    ''' tree rather than sgt, so callers hold the listed model.
    ''' </summary>
    Private Shared Function AddFolder(ByVal parId As Long, ByVal name As String, ByVal memberBased As Boolean) As SegmentModel
        Dim sgt As SegmentModel = Nothing
        Assert.True(SegmentFunctions.AddServerSegment(parId, name, "", "", sgt, memberBased, 16))
        Assert.Equal(parId, sgt.ParId)
        Return Tree()(sgt.Id)
    End Function

    ''' <summary>
    ''' Rights are inherited from the parent unless a folder sets its own; the user sees the
    ''' network's folders and only his own my-folders.
    ''' </summary>
    <Fact>
    Public Sub TreeShowsTheUsersFoldersWithTheirRights()
        ' Logging in as a second user checks that only that user's own my-folder appears.
        ' Assert.Single requires exactly one.
        Assert.True(User.Login.Login("colleague", "colleague", Nothing, Nothing))
        Dim sgts = Tree()
        Assert.True(sgts(Network).IsTopNtwFolder)
        Assert.Equal(SegmentPermissionType.Write Or SegmentPermissionType.Admin Or SegmentPermissionType.Assign Or SegmentPermissionType.Read, sgts(Solar).Pms)
        Assert.Equal(SegmentPermissionType.Read, sgts(Archive).Pms)
        Assert.True(sgts(100000019).IsGarbageCollector)
        Assert.Single(sgts.Values, Function(s) s.IsTopMyFolder)
        Assert.True(sgts.ContainsKey(100000200))
    End Sub

    <Fact>
    Public Sub FolderIsAddedMovedCopiedRenamedAndDeleted()
        Dim clamps As SegmentModel = AddFolder(Solar, "Clamps", False)
        Dim frames As SegmentModel = AddFolder(Network, "Frames", False)

        ' This moves clamps from Solar under frames. The reverse move below must fail, since it
        ' would put frames inside its own child.
        Assert.True(clamps.MoveSegment(frames.Id, clamps.ParId, True))
        Assert.Equal(CLng(frames.Id), Tree()(clamps.Id).ParId)
        Assert.False(frames.MoveSegment(clamps.Id, Network, True))

        ' The copy of frames goes under Solar and takes its subfolder along. The next assertion
        ' finds exactly one Clamps under the copy.
        Dim copy As SegmentModel = SegmentFunctions.CopyServerSegment(frames.Id, Solar, False, frames)
        Assert.Equal(Solar, copy.ParId)
        Assert.Single(Tree().Values, Function(s) s.ParId = copy.Id AndAlso s.Name = "Clamps")

        Dim err As String = ""
        ' One call both renames the folder and sets its description. Any error text comes back in
        ' err.
        Assert.True(SegmentFunctions.SetSegmentDetails(frames.Id, False, True, False, False, False, False, "Frames and clamps", "", "Frame parts", 0, 0, 0, False, err))
        Assert.Equal("Frame parts", Tree()(frames.Id).Description)
        Assert.Equal("Frames and clamps", Tree()(frames.Id).Name)

        ' Deleting frames with True also removes clamps inside it. The copy under Solar stays, so
        ' it does not depend on the source.
        Assert.True(frames.DeleteServerSegment(True))
        Dim sgts = Tree()
        Assert.False(sgts.ContainsKey(frames.Id))
        Assert.False(sgts.ContainsKey(clamps.Id))
        Assert.True(sgts.ContainsKey(copy.Id))
    End Sub

    ''' <summary>
    ''' Assigned patents count in the folder and its parents; a de-assigned family leaves the
    ''' parents that no other subfolder gives it. A folder's patents become a result table (119).
    ''' </summary>
    <Fact>
    Public Sub PatentsAreAssignedAndOneDeassigned()
        ' The counts are traced from the before snapshot. If Solar has N patents, assigning 32 and
        ' 33 gives watch 2 and Solar N+2. De-assigning 6 then gives watch 1, Solar N+1 and Network
        ' its old count plus 1.
        Dim watch As SegmentModel = AddFolder(Solar, "Watch", False)
        Dim before = Tree()
        Dim res As String = ""
        Assert.True(watch.Assign(User.Login.ActiveUser.Id, {32, 33}, res))
        Dim sgts = Tree()
        Assert.Equal(2L, sgts(watch.Id).Count)
        Assert.Equal(before(Solar).Count + 2, sgts(Solar).Count)

        Assert.True(watch.DeAssign(User.Login.ActiveUser.Id, {6}, res))
        sgts = Tree()
        Assert.Equal(1L, sgts(watch.Id).Count)
        Assert.Equal(before(Solar).Count + 1, sgts(Solar).Count)
        Assert.Equal(before(Network).Count + 1, sgts(Network).Count)

        ' The request is an info table with one row naming the folder. The server turns that
        ' folder's patents into a result table.
        Dim req As New Common.Data.XML.Manager
        req.AddTable("info")
        req.AddNew()
        req.ValNum("sgtId") = watch.Id
        req.ValNum("action") = 2
        Dim tab As New Xml.XmlDocument
        tab.LoadXml(SimpleInterface.GetServerResponse(ServerObject.Type.CreateSvrTabFromSgt, req.Source))
        ' maxmem 1 matches the single patent left in watch after the de-assign.
        Assert.Equal("1", tab.SelectSingleNode("/Search/info/V/@maxmem").Value)
    End Sub

    ''' <summary>Member-based folders de-assign by member (155).</summary>
    <Fact>
    Public Sub MemberBasedFolderDeassignsMembers()
        ' The folder is member-based (True), so 11 and 12 are assigned as members. Removing 11
        ' leaves a count of 1.
        Dim list As SegmentModel = AddFolder(100000014, "Members", True)
        Dim res As String = ""
        Assert.True(list.Assign(User.Login.ActiveUser.Id, {11, 12}, res))
        Assert.True(list.DeAssign(User.Login.ActiveUser.Id, {11}, res))
        Assert.Equal(1L, Tree()(list.Id).Count)
    End Sub

    <Fact>
    Public Sub MailNotificationAndObserversAreReadBack()
        Dim sgt As SegmentModel = Tree()(Solar)
        sgt.EmailNotificationEnabled = True
        sgt.EmailNotificationInterval = NotifyInterval.Week
        ' The notification settings go to the server for the active user. They are then read back
        ' from a fresh tree entry, not from sgt.
        sgt.SetServerSegmentNotify(User.Login.ActiveUser.Id)

        Dim again As SegmentModel = Tree()(Solar)
        Dim permission As Boolean = True
        ' permission is passed by reference to GetServerSegmentNotify, which sets it.
        Assert.True(again.GetServerSegmentNotify(User.Login.ActiveUser.Id, permission))
        Assert.True(again.EmailNotificationEnabled)
        Assert.Equal(NotifyInterval.Week, again.EmailNotificationInterval)

        Dim filters As New Dictionary(Of Integer, String)
        ' GetFilterAndUser fills filters as well as returning the observing users.
        Dim users = again.GetFilterAndUser(filters, 0)
        Assert.True(users.Single(Function(u) u.Id = 2).FamObsActive)
        Assert.Equal("Granted only", filters(1))
    End Sub
End Class
