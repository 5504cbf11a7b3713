' Holds one process's id, name, tasks keyed by task id and admin user ids. It keeps that state in
' step with the server. Edit sends the change first and only then updates the local name and admin
' list, so a call that throws leaves the object unchanged. Delete hands the object to
' ProcessManager, which makes the server call and drops the entry from the shared process cache.
Namespace Processes


    Public Class Model
#Region "Fields"
        Private _id As Long
        Private _name As String
        ''' <summary>
        ''' Created empty by the constructor; the XML parser fills it with the tasks whose ProcessId
        ''' matches this process.
        ''' </summary>
        Private _Tasks As Dictionary(Of Long, Tasks.Task)
        ''' <summary>
        ''' Initialized inline, unlike Tasks, so admin ids can be added right after construction, as
        ''' the parser does.
        ''' </summary>
        Private _AdminUserIds As New List(Of Long)
#End Region

#Region "Auto Properties"
        Public Property Tasks() As Dictionary(Of Long, Tasks.Task)
            Get
                Return _Tasks
            End Get
            Set(ByVal value As Dictionary(Of Long, Tasks.Task))
                _Tasks = value
            End Set
        End Property

        Public Property AdminUserIds() As List(Of Long)
            Get
                Return _AdminUserIds
            End Get
            Set(ByVal value As List(Of Long))
                _AdminUserIds = value
            End Set
        End Property
#End Region

#Region "Read-Only Properties"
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
#End Region


        Public Sub New(ByVal inId As Long, ByVal inName As String)
            _id = inId
            _name = inName
            Tasks = New Dictionary(Of Long, Tasks.Task)
        End Sub

        ''' <summary>
        ''' The whole admin list is replaced, not merged: the server gets the complete new set and
        ''' the local list is rebuilt from it.
        ''' </summary>
        Public Sub Edit(ByVal inName As String, ByVal inAdminUserIds As List(Of Long))
            GetServerResponse(ServerObject.Type.InpProcess, XML.Creator.EditProcess(Id, inName, inAdminUserIds))

            _name = inName
            ' Copied before Clear because a caller may pass this object's own AdminUserIds list;
            ' clearing first would empty the source and leave no admins.
            Dim newIds As New List(Of Long)(inAdminUserIds)
            AdminUserIds.Clear()
            For Each adminId In newIds
                AdminUserIds.Add(adminId)
            Next
        End Sub

        Public Sub Delete()
            ' The caller's reference stays usable after this, but the process is gone from the
            ' server and from ProcessManager's dictionary.
            ProcessManager.DeleteProcess(Me)
        End Sub

    End Class

End Namespace
