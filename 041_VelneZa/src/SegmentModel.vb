' Holds one segment as a bindable model. Identity, parent, permission, type and last-modification
' data are set only through the constructors. Editable fields raise PropertyChanged so that a
' bound view refreshes. The server-facing methods pass this segment's Id to shared helpers, and
' Assign, DeAssign and MoveSegment then patch Count or ParId locally instead of reloading them.
' The shared DefaultSegment holds process-wide state that SelectedSgtId reads, and SegmentFilter
' is a plain id/name pair.
Imports VelneZa.User

Public Class SegmentModel
    Implements ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Shared by all instances and read by SelectedSgtId; it stays Nothing until some caller
    ''' assigns it.
    ''' </summary>
    Public Shared DefaultSegment As SegmentModel = Nothing
    Public Shared DefaultSegmentResult As String = Nothing

    Public Shared ReadOnly Property SelectedSgtId() As Int64
        Get
            ' With no default segment chosen the id falls back to 0, so callers get a number
            ' rather than a null reference.
            If DefaultSegment Is Nothing Then Return 0
            Return DefaultSegment.Id
        End Get
    End Property
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Only the setters and methods that call this notify bindings. ProjectID and the Count setter
    ''' do not, so Count changes reach a view only through UpdateSegment, Assign or DeAssign.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(name As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(name))
    End Sub

    Private _ProjectID As Int64 = 0
    Public Property ProjectID() As Int64
        Get
            Return _ProjectID
        End Get
        Set(ByVal value As Int64)
            _ProjectID = value
        End Set
    End Property

    Private _hasSegmentLink As Boolean = False
    Public Property HasSegmentLink() As Boolean
        Get
            Return _hasSegmentLink
        End Get
        Set(value As Boolean)
            _hasSegmentLink = value
            OnPropertyChanged("HasSegmentLink")
        End Set
    End Property

    ''' <summary>
    ''' The constructors take Int64 ids and narrow them when assigning to this Int32 field, so a
    ''' value above Int32.MaxValue raises OverflowException.
    ''' </summary>
    Private _id As Int32 = 0
    Public ReadOnly Property Id() As Int32
        Get
            Return _id
        End Get
    End Property
    Private _parId As Int64 = 0
    Public ReadOnly Property ParId() As Int64
        Get
            Return _parId
        End Get
    End Property
    Private _name As String = ""
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
            OnPropertyChanged("Name")
        End Set
    End Property
    ''' <summary>
    ''' Stored as Int64 but exposed as SegmentPermissionType. Any MyFolder or MyFolderTop segment
    ''' reports Super whatever was stored, so its Pms passes the Assign threshold checked in
    ''' DeleteServerSegment.
    ''' </summary>
    Private _pms As Int64 = SegmentPermissionType.None
    Public ReadOnly Property Pms() As SegmentPermissionType
        Get
            If Me.IsMyFolder Then Return SegmentPermissionType.Super
            Return _pms
        End Get
    End Property
    Private _type As SegmentType = SegmentType.Regular
    Public ReadOnly Property Type() As SegmentType
        Get
            Return _type
        End Get
    End Property
    Private _count As Int64 = 0
    Property Count() As Int64
        Get
            Return _count
        End Get
        Set(value As Int64)
            _count = value
        End Set
    End Property
    Private _isMemBased As Boolean = False
    Public ReadOnly Property IsMemBased() As Boolean
        Get
            Return _isMemBased
        End Get
    End Property
    Private _isGarbageCollector As Boolean = False
    Public ReadOnly Property IsGarbageCollector() As Boolean
        Get
            Return _isGarbageCollector
        End Get
    End Property
    Public ReadOnly Property IsTopNtwFolder() As Boolean
        Get
            ' True only for Regular segments whose ParId is exactly 100000001; a segment with that
            ' parent but type MyFolder gives False.
            Return (ParId = 100000001 And Type = SegmentType.Regular)
        End Get
    End Property
    Public ReadOnly Property IsTopMyFolder() As Boolean
        Get
            Return (Type = SegmentType.MyFolderTop)
        End Get
    End Property
    Public ReadOnly Property IsMyFolder() As Boolean
        Get
            Return (Type = SegmentType.MyFolderTop Or Type = SegmentType.MyFolder)
        End Get
    End Property
    Public ReadOnly Property IsTopProjectFolder() As Boolean
        Get
            Return Type = SegmentType.PrjFolderTop
        End Get
    End Property
    ''' <summary>
    ''' This overload also requires ProjectID to match; a PrjFolderTop with ProjectID 5 gives True
    ''' for 5 and False for 6.
    ''' </summary>
    Public ReadOnly Property IsTopProjectFolder(prjId As Int64) As Boolean
        Get
            Return IsTopProjectFolder And Me.ProjectID = prjId
        End Get
    End Property
    Public ReadOnly Property IsProjectFolder() As Boolean
        Get
            Return (Type = SegmentType.PrjFolderTop OrElse Type = SegmentType.PrjFolderChild)
        End Get
    End Property


    Private _isCriticalSearch As Boolean = False
    Public Property IsCriticalSearch() As Boolean
        Get
            Return _isCriticalSearch
        End Get
        Set(value As Boolean)
            _isCriticalSearch = value
            OnPropertyChanged("IsCriticalSearch")
        End Set
    End Property

    Private _description As String = ""
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
            OnPropertyChanged("Description")
        End Set
    End Property

    Private _emailNotificationInterval As NotifyInterval
    Public Property EmailNotificationInterval() As NotifyInterval
        Get
            Return _emailNotificationInterval
        End Get
        Set(ByVal value As NotifyInterval)
            _emailNotificationInterval = value
            OnPropertyChanged("EmailNotificationInterval")
        End Set
    End Property


    Private _emailNotificationEnabled As Boolean
    Public Property EmailNotificationEnabled() As Boolean
        Get
            Return _emailNotificationEnabled
        End Get
        Set(ByVal value As Boolean)
            _emailNotificationEnabled = value
            OnPropertyChanged("EmailNotificationEnabled")
        End Set
    End Property

    Private _filterId As Int64 = 0
    Public Property FilterId() As Int64
        Get
            Return _filterId
        End Get
        Set(value As Int64)
            _filterId = value
            OnPropertyChanged("FilterId")
        End Set
    End Property
    Private _lastModUserId As Int64 = 0
    Public ReadOnly Property LastModUserId() As Int64
        Get
            Return _lastModUserId
        End Get
    End Property
    Private _lastModTime As Date = New Date(0)
    Public ReadOnly Property LastModTime() As Date
        Get
            Return _lastModTime
        End Get
    End Property
    Public Comment As String = ""

    Public SearchId As Int64 = 0
    Public IsObservated As Boolean = False

    Public Sub New()
    End Sub
    Public Sub New(inId As Int64)
        _id = inId
    End Sub
    ''' <summary>
    ''' Type stays Regular in this overload and in the next one. Only the nine-argument constructor
    ''' sets the type and the last-modification data.
    ''' </summary>
    Public Sub New(inId As Int64, inParId As Int64, inPms As Int64, inCount As Int64)
        _id = inId
        _parId = inParId
        _pms = inPms
        _count = inCount
    End Sub
    Public Sub New(inId As Int64, inParId As Int64, inPms As Int64, inCount As Int64, inIsMemBased As Boolean, inIsGarbageCollector As Boolean)
        _id = inId
        _parId = inParId
        _pms = inPms
        _count = inCount
        _isMemBased = inIsMemBased
        _isGarbageCollector = inIsGarbageCollector
    End Sub

    Public Sub New(inId As Int64, inParId As Int64, inPms As Int64, inType As SegmentType, inCount As Int64, inIsMemBased As Boolean, inIsGarbageCollector As Boolean, inLastModUserId As Int64, inLastModTime As Date)
        _id = inId
        _parId = inParId
        _pms = inPms
        _type = inType
        _count = inCount
        _isMemBased = inIsMemBased
        _isGarbageCollector = inIsGarbageCollector
        _lastModUserId = inLastModUserId
        _lastModTime = inLastModTime
    End Sub

    ''' <summary>
    ''' Changes the parent locally without contacting the server, whereas MoveSegment contacts it
    ''' first. Neither raises PropertyChanged for ParId.
    ''' </summary>
    Public Sub SetNewParId(inParId As Int64)
        _parId = inParId
    End Sub

    ''' <summary>
    ''' Copies only Count from the other instance; the name, description and every other value of
    ''' inSgt are ignored.
    ''' </summary>
    Public Sub UpdateSegment(inSgt As SegmentModel)
        Me._count = inSgt.Count
        OnPropertyChanged("Count")
    End Sub

    Public Function HasSearch() As Boolean
        ' SearchId defaults to 0, so a segment counts as having a search only after a positive id
        ' is stored.
        Return Me.SearchId > 0
    End Function

    Public Function DeleteServerSegment(DeassignFromParents As Boolean) As Boolean
        ' Refuses deletion for the garbage-collector segment, for the top MyFolder segment, or for
        ' any permission at or below Assign. Because Pms returns Super for MyFolder segments,
        ' MyFolder children below the top always pass the permission part. The message is read
        ' from localisation entry 2849.
        If Me.IsGarbageCollector Or Me.IsTopMyFolder Or Me.Pms <= SegmentPermissionType.Assign Then Throw New Common.Exceptions.SipNoPermissionException(LngSelect.LocalisationDb.GetLng(2849))
        Return SegmentSelection.DeleteServerSegment(Me.Id, DeassignFromParents)
    End Function

    Public Sub SetServerSegmentNotify(usrId As Int64)
        ' Sends the current EmailNotificationEnabled and EmailNotificationInterval values, so set
        ' those properties before calling.
        SegmentSelection.SetSegmentNotify(usrId, Me.Id, Me.EmailNotificationEnabled, Me.EmailNotificationInterval)
    End Sub

    Public Function GetServerSegmentNotify(usrId As Int64, ByRef bNetworkPermission As Boolean) As Boolean
        ' The two notification properties are passed as arguments. If the callee declares those
        ' parameters ByRef, VB copies the returned values back through the setters, which then
        ' raise PropertyChanged.
        Return SegmentSelection.GetSegmentNotify(usrId, Me.Id, Me.EmailNotificationEnabled, Me.EmailNotificationInterval, bNetworkPermission)
    End Function

    Public Function Assign(ByVal usrId As Int64, mIds() As Int32, ByRef resStr As String) As Boolean
        ' Builds one row per member id, with this segment's Id in column 0 and the member id in
        ' column 1. For example, Id 7 and mIds {3, 9} give rows (7,3) and (7,9), and an empty mIds
        ' yields a zero-row array.
        Dim resIds(mIds.Length - 1, 1) As Int64
        For i As Int64 = 0 To mIds.Length - 1
            resIds(i, 0) = Me.Id
            resIds(i, 1) = mIds(i)
        Next
        If SegmentAssign.AssignMemIds(usrId, resIds, resStr) Then
            ' Count is raised by the number of ids sent rather than re-read, so Count 10 plus
            ' three ids becomes 13 whatever the server actually added.
            Me._count += mIds.Length
            OnPropertyChanged("Count")
            Return True
        End If
        Return False
    End Function
    Public Function DeAssign(ByVal usrId As Int64, ids() As Int32, ByRef resStr As String) As Boolean

        Dim b As Boolean
        ' The IsMemBased flag, fixed at construction, decides which helper removes the ids.
        If Me.IsMemBased Then
            b = SegmentAssign.DeAssignMemIdsFromMembasedSegment(usrId, Me.Id, ids, resStr)
        Else
            b = SegmentAssign.DeAssignMemIds(usrId, Me.Id, ids, resStr)
        End If
        If b Then
            ' Mirrors Assign: Count drops by ids.Length, so 13 minus two ids gives 11.
            Me._count -= ids.Length
            OnPropertyChanged("Count")
            Return True
        End If
        Return False
    End Function
    ' Neue Methode für die Segmentfilterung
    Public Function GetFilterAndUser(ByRef filterList As Dictionary(Of Int32, String), ByRef period As Int64) As User.Model()
        ' Passes this segment's Id and FilterId. filterList and period are ByRef, so the helper
        ' can fill them alongside the returned user array.
        Return ServerSegmentDetail.GetAllUsrAndFilter(Me.Id, filterList, Me.FilterId, period)
    End Function

    ' move segment
    Public Function MoveSegment(ByVal newParId As Int64, ByVal oldParId As Int64, bDeassign As Boolean) As Boolean
        ' Name, Description and Comment travel with the move request. _parId changes only after
        ' the server call succeeds, so a failed move leaves the local parent as it was.
        If SegmentSelection.MoveSegment(Me.Id, newParId, oldParId, Me.Name, Me.Description, Me.Comment, bDeassign) Then
            Me._parId = newParId
            Return True
        End If
        Return False
    End Function

End Class
''' <summary>
''' Plain id and name pair with no change notification.
''' </summary>
Public Class SegmentFilter
    Public ID As Int64 = 0
    Public Name As String = ""

    Public Sub New(inID As Int64, inName As String)
        ID = inID
        Name = inName
    End Sub
End Class
