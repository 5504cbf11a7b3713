' Holds the address book's users and network groups in two shared dictionaries, filled either from
' the login reply or from a server request in Refresh. Both paths go through
' Parser.GetAllGroupsAndUser, which replaces the dictionaries whole through ByRef arguments rather
' than merging into them. The getters read whatever the last fill left, so one of the two fills
' must have run before they are used.
Namespace NetworkGroups
    Public Class Manager

        ''' <summary>
        ''' Keyed by user id; Nothing until InitOnLogin or Refresh runs.
        ''' </summary>
        Private Shared _users As Dictionary(Of Long, User.Model)
        Private Shared _networkGroups As Dictionary(Of Long, NetworkGroups.Model)

        Public Shared Sub Refresh()
            Dim result As String = ""
            SimpleInterface.ExecuteProcess(ServerObject.Type.AddressBook, NetworkGroups.XML.Creator.GetAllGroupsAndUser, result, 0, False, False)
            NetworkGroups.XML.Parser.GetAllGroupsAndUser(New Common.Data.XML.Manager(result), _users, _networkGroups)
        End Sub

        Public Shared Sub InitOnLogin(ByVal x As Common.Data.XML.Manager)
            NetworkGroups.XML.Parser.GetAllGroupsAndUser(x, _users, _networkGroups)
        End Sub

        ''' <summary>
        ''' Returns a new list, so changing the list doesn't change the cache; the User.Model
        ''' objects themselves are shared.
        ''' </summary>
        Public Shared Function GetAllUsers() As List(Of User.Model)
            Return New List(Of User.Model)(_users.Values)
        End Function

        Public Shared Function GetUser(ByVal userId As Long) As User.Model
            If _users.ContainsKey(userId) Then
                Return _users(userId)
            Else
                Return Nothing
            End If
        End Function

        Public Shared Function GetAllNetworkGroups() As List(Of NetworkGroups.Model)
            Return New List(Of NetworkGroups.Model)(_networkGroups.Values)
        End Function

        ''' <summary>
        ''' Unlike GetAllNetworkGroups, this hands out the cached dictionary itself.
        ''' </summary>
        Public Shared Function GetNetworkGroupDictionary() As Dictionary(Of Long, NetworkGroups.Model)
            Return _networkGroups
        End Function

        ''' <summary>
        ''' Gives the caller the cached dictionaries themselves, not copies. A later Refresh swaps
        ''' in new dictionaries, and these references keep pointing at the old data.
        ''' </summary>
        Public Shared Sub GetAllGroupsAndUser(ByRef users As Dictionary(Of Long, User.Model), _
                                              ByRef networkGroups As Dictionary(Of Long, NetworkGroups.Model))
            users = _users
            networkGroups = _networkGroups
        End Sub
    End Class

    Public Class Model
        Private ReadOnly _id As Long
        Private ReadOnly _name As String
        ''' <summary>
        ''' Member user ids, filled from the NetworkGroupRel rows; a repeated relation row adds the
        ''' same id twice.
        ''' </summary>
        Private _users As New List(Of Long)

        Public Sub New(ByVal inId As Long, ByVal inName As String)
            _id = inId
            _name = inName
        End Sub

        Public ReadOnly Property Id() As Long
            Get
                Return _id
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Users() As List(Of Long)
            Get
                Return _users
            End Get
        End Property
    End Class
End Namespace
Namespace NetworkGroups.XML
    Public Class Creator
        Public Shared Function GetAllGroupsAndUser() As String
            Dim x As New Common.Data.XML.Manager
            x.AddTable("info")
            x.AddNew()
            x.ValNum("action") = 1
            Return x.Source()
        End Function
    End Class

    Public Class Parser
        ''' <summary>
        ''' Reads three tables in order: users, then groups, then relations. Relations must come
        ''' last because each relation row looks up its group by id and throws if the group is
        ''' absent. A missing table leaves its part empty, and a repeated user or group id makes Add
        ''' throw.
        ''' </summary>
        Public Shared Sub GetAllGroupsAndUser(ByVal x As Common.Data.XML.Manager, _
                                              ByRef users As Dictionary(Of Long, User.Model), _
                                              ByRef groups As Dictionary(Of Long, NetworkGroups.Model))
            users = New Dictionary(Of Long, User.Model)
            groups = New Dictionary(Of Long, NetworkGroups.Model)
            If x.SetTable("Usr") Then
                While x.Next
                    users.Add(x.ValNum("usrid"), New User.Model(x.ValNum("usrid"), x.ValStr("usrnme")))
                    users(x.ValNum("usrid")).Email = x.ValStr("email")
                    users(x.ValNum("usrid")).PreName = x.ValStr("prenme")
                    users(x.ValNum("usrid")).SurName = x.ValStr("nme")
                End While
            End If

            If x.SetTable("NetworkGroups") Then
                While x.Next
                    groups.Add(x.ValNum("usrgrpid"), New Model(x.ValNum("usrgrpid"), x.ValStr("grpterm")))
                End While
            End If

            If x.SetTable("NetworkGroupRel") Then
                While x.Next
                    groups(x.ValNum("usrgrpid")).Users.Add(x.ValNum("usrid"))
                End While
            End If
        End Sub
    End Class
End Namespace
