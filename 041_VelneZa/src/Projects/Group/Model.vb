' A user group inside a project: name, id, type, the user ids it holds directly, the network group
' ids it includes and its segment permissions. Projects.XML.Parser fills it from server rows, and
' Projects.XML.Creator serializes every one of these lists into create and modify requests.
Namespace Projects.Group
    Public Class Model
        Public Property Name As String = ""
        Public Property Id As Long = 0
        Public Property Type() As GroupType
        ''' <summary>
        ''' Sent as the "new" flag in modify requests, so the server can tell a group added on the
        ''' client from an existing one.
        ''' </summary>
        Public Property IsNew As Boolean = False
        ''' <summary>
        ''' Initialized inline, so it is never Nothing unless a caller assigns Nothing.
        ''' </summary>
        Public Property NetworkGroups() As New List(Of Long)

        Public Sub New(inId As Long, inName As String, inType As GroupType)
            Id = inId
            Name = inName
            Type = inType
            ' Created here so the parser can add users straight after construction.
            _users = New List(Of Long)
        End Sub

        Private _users As List(Of Long)
        Public ReadOnly Property Users() As List(Of Long)
            Get
                Return _users
            End Get
        End Property

        Private mSegmentPmsList As List(Of SegmentPermission) = Nothing
        Public ReadOnly Property SegmentPmsList As List(Of SegmentPermission)
            Get
                ' Lazy creation means the getter never returns Nothing, and the Creator loops over
                ' it without checking.
                If mSegmentPmsList Is Nothing Then
                    mSegmentPmsList = New List(Of SegmentPermission)
                End If
                Return mSegmentPmsList
            End Get
        End Property

    End Class
End Namespace
