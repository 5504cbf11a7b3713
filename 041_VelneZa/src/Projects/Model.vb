' Represents a project as the client sees it. It holds its id, name, description, creation time,
' owner, groups and the list of segment ids it covers. The full constructor is the one the XML
' parser uses; it creates empty group and segment lists for the parser to fill. The id-only
' constructor leaves those lists and the other fields unset. Modify sends the change to the server
' before touching local state. GetDistinctUsers merges each group's direct users with the users of
' its network groups, looked up through the network group manager.
Namespace Projects


    Public Class Model

#Region "Fields"
        Private _id As Long
        Private _name As String
        Private _description As String
        Private _crTime As Date
        Private _owner As User.Model
        Private _groups As List(Of Group.Model)
        ''' <summary>
        ''' Holds the ids that the parser reads from the "InpProjSgtRel" rows and that the Creator
        ''' sends as "folderId" values.
        ''' </summary>
        Private _segmentList As List(Of Long)
#End Region

#Region "Properties"
        Public ReadOnly Property Id As Long
            Get
                Return _id
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return _description
            End Get
        End Property

        Public ReadOnly Property CrTime As Date
            Get
                Return _crTime
            End Get
        End Property

        Public ReadOnly Property Owner As User.Model
            Get
                Return _owner
            End Get
        End Property

        Public ReadOnly Property Groups As List(Of Group.Model)
            Get
                Return _groups
            End Get
        End Property

        Public ReadOnly Property SegmentList As List(Of Long)
            Get
                Return _segmentList
            End Get
        End Property
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Leaves _groups and _segmentList as Nothing, so Groups, SegmentList and Modify can't be
        ''' used on an object built this way.
        ''' </summary>
        Public Sub New(ByVal inId As Long)
            _id = inId
        End Sub

        Public Sub New(ByVal inId As Long, ByVal inName As String, ByVal inDescription As String, _
                       ByVal inCrTime As Date, _
                       ByVal inOwner As User.Model)
            _id = inId
            _name = inName
            _description = inDescription
            _crTime = inCrTime
            _owner = inOwner
            _groups = New List(Of Group.Model)
            _segmentList = New List(Of Long)
        End Sub
#End Region

#Region "Methods"
        Public Overrides Function ToString() As String
            ' For example, a project named "Alpha" with id 12 prints as "Alpha (12)".
            Return _name & " (" & _id.ToString & ")"
        End Function

        ''' <summary>
        ''' The Creator call comes first because it compares inGroups against the current Groups to
        ''' find deleted groups; replacing Groups before it would make that difference empty.
        ''' </summary>
        Public Sub Modify(ByVal inName As String, ByVal inDescription As String, ByVal evalShowOpt As EvaluationShowOption, _
                          ByVal inGroups As List(Of Group.Model), ByVal segments As List(Of Long))
            GetServerResponse(ServerObject.Type.InpProject, XML.Creator.Modify(Me, inName, inDescription, evalShowOpt, inGroups, segments))
            ' The description is sent to the server, but only the name is stored locally, so
            ' Description keeps its old value until the project list is reloaded.
            _name = inName
            ' A Nothing list leaves the local list untouched; the copy before Clear keeps things
            ' working when the caller passes this project's own list.
            If Not inGroups Is Nothing Then
                Dim newGroups As New List(Of Group.Model)(inGroups)
                Groups.Clear()
                For Each _group In newGroups
                    Groups.Add(_group)
                Next
            End If
            If Not segments Is Nothing Then
                Dim newSegments As New List(Of Long)(segments)
                SegmentList.Clear()
                For Each segment In newSegments
                    SegmentList.Add(segment)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Gets a list of distinct user ids that are in a project
        ''' This is achived by joining the projects specific users and the users 
        ''' of network groups used by this project
        ''' </summary>
        Public ReadOnly Property GetDistinctUsers As List(Of Long)
            Get
                ' A List with Contains checks keeps first-seen order; for example, group users {1,
                ' 2} plus network group users {2, 3} give {1, 2, 3}.
                Dim disUsrId As New List(Of Long)
                If Not Me.Groups Is Nothing Then
                    For Each _group In Me.Groups
                        If Not _group.Users Is Nothing Then
                            For Each prjUsr In _group.Users
                                If disUsrId.Contains(prjUsr) = False Then
                                    disUsrId.Add(prjUsr)
                                End If
                            Next
                        End If
                        If Not _group.NetworkGroups Is Nothing Then
                            ' The network group dictionary is fetched again for each group that
                            ' has a network group list; ids missing from it are skipped.
                            Dim ngDic = NetworkGroups.Manager.GetNetworkGroupDictionary
                            If Not ngDic Is Nothing Then
                                For Each ng In _group.NetworkGroups
                                    If ngDic.ContainsKey(ng) AndAlso Not ngDic(ng).Users Is Nothing Then
                                        For Each usr In ngDic(ng).Users
                                            If disUsrId.Contains(usr) = False Then
                                                disUsrId.Add(usr)
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        End If
                    Next

                End If
                Return disUsrId
            End Get
        End Property
#End Region

    End Class


End Namespace
