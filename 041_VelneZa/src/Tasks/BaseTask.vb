' Holds the data every task shares: its kind, id, name, comment, creation and last-change stamps,
' and a set of status ids. The public members expose these values read-only. Only the status list
' grows after construction, through AddStatus. ResearchTask derives from this class and always
' passes TaskType.ResearchTask as the kind.
Namespace Tasks
Public Class BaseTask
    Public Enum TaskType
        Task = 1
        ResearchTask = 2
    End Enum

    Protected _type As TaskType
    Protected _id As Long
    Protected _name As String
    Protected _cmt As String
    Protected _status As System.Collections.Generic.List(Of Long)
    Protected _lastModified As DateTime
    Protected _lastModifiyUser As Long
    Protected _creation As DateTime
    Protected _creationUser As Long

    Public Sub New(inType As TaskType, inId As Long, inName As String, inLastModified As DateTime, inLastModifiyUser As Long, inCreation As DateTime, inCreationUser As Long, inCmt As String)

        _type = inType
        _id = inId
        _name = inName
        ' The status list always starts empty because the constructor takes no statuses, so
        ' callers fill it afterwards through AddStatus.
        _status = New System.Collections.Generic.List(Of Long)
        _lastModified = inLastModified
        _lastModifiyUser = inLastModifiyUser
        _creation = inCreation
        _creationUser = inCreationUser
        _cmt = inCmt

    End Sub

    ''' <summary>
    ''' Keeps the list free of duplicates with a linear Contains scan, so adding 5, 7 and 5 leaves
    ''' [5, 7].
    ''' </summary>
    Public Sub AddStatus(statusId As Long)
        If Not _status.Contains(statusId) Then
            _status.Add(statusId)
        End If

    End Sub


    Public ReadOnly Property Type As TaskType
        Get
            Return _type
        End Get
    End Property

    Public ReadOnly Property Id As Integer
        Get
            Return _id
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

    ''' <summary>
    ''' Returns the internal list itself, so an Add made through this property skips the duplicate
    ''' check that AddStatus makes.
    ''' </summary>
    Public ReadOnly Property Status As System.Collections.Generic.List(Of Long)
        Get
            Return _status
        End Get
    End Property

    Public ReadOnly Property LastModified As DateTime
        Get
            Return _lastModified
        End Get
    End Property

    Public ReadOnly Property LastModifiyUser As Long
        Get
            Return _lastModifiyUser
        End Get
    End Property

    Public ReadOnly Property Creation As DateTime
        Get
            Return _creation
        End Get
    End Property

    Public ReadOnly Property CreationUser As Long
        Get
            Return _creationUser
        End Get
    End Property

    Public ReadOnly Property Comment As String
        Get
            Return _cmt
        End Get
    End Property

End Class
End Namespace
