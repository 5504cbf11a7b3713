Imports System.Collections.ObjectModel
Imports System.Windows
Imports VelneZa
Imports VelneZa.Projects

Namespace Projects
''' <summary>
''' One user group of a project: its users, network groups and folder permissions. The user and
''' network group choices are edited here and written to the model by Save.
''' </summary>
Public Class GroupViewModel
    Inherits WPFCommon.BaseViewModel

    Private Shared _lastNewGrpId As Long = 0

    Private ReadOnly _model As Group.Model
    Private ReadOnly _selectedUserIds As ObservableCollection(Of Long)
    Private ReadOnly _selectedNetworkGroupIds As ObservableCollection(Of Long)
    Private _selected As Boolean
    Private _visibility As Visibility = Visibility.Visible
    Private _isSgtPmsSimple As Boolean = True
    Private _sgtSimplePms As SegmentPermissionType = SegmentPermissionType.None

    Public Sub New(ByVal inModel As Group.Model)
        _model = inModel
        _selectedUserIds = New ObservableCollection(Of Long)(inModel.Users)
        _selectedNetworkGroupIds = New ObservableCollection(Of Long)(inModel.NetworkGroups)
        ' The folder permissions count as simple while every folder has the same one.
        Dim pmsKinds = (From p In inModel.SegmentPmsList Select p.Pms).Distinct.ToList
        _isSgtPmsSimple = pmsKinds.Count <= 1
        If pmsKinds.Count = 1 Then _sgtSimplePms = pmsKinds(0)
    End Sub

    ''' <summary>A group that is not on the server yet.</summary>
    Public Sub New(ByVal inId As Long, ByVal inName As String, ByVal inType As Group.GroupType)
        Me.New(New Group.Model(inId, inName, inType) With {.IsNew = True})
    End Sub

    ''' <summary>
    ''' Ids for new groups: -1, -2, ... so that they never meet a server id; the relation rows of a
    ''' request refer to a group by this id.
    ''' </summary>
    Public Shared Function GetNextGrpId() As Long
        _lastNewGrpId -= 1
        Return _lastNewGrpId
    End Function

    Public ReadOnly Property Model As Group.Model
        Get
            Return _model
        End Get
    End Property

    Public ReadOnly Property Id As Long
        Get
            Return _model.Id
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return _model.Name
        End Get
    End Property

    Public ReadOnly Property SelectedUserIds As ObservableCollection(Of Long)
        Get
            Return _selectedUserIds
        End Get
    End Property

    Public ReadOnly Property SelectedNetworkGroupIds As ObservableCollection(Of Long)
        Get
            Return _selectedNetworkGroupIds
        End Get
    End Property

    Public ReadOnly Property SegmentPmsList As List(Of SegmentPermission)
        Get
            Return _model.SegmentPmsList
        End Get
    End Property

    ''' <summary>Name of the shared column width of this group in the permission grid.</summary>
    Public ReadOnly Property SharedSizeGroupName As String
        Get
            Return "Group" & Id.ToString.Replace("-", "N")
        End Get
    End Property

    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal value As Boolean)
            _selected = value
            OnPropertyChanged("Selected")
        End Set
    End Property

    Public Property Visibility As Visibility
        Get
            Return _visibility
        End Get
        Set(ByVal value As Visibility)
            _visibility = value
            OnPropertyChanged("Visibility")
        End Set
    End Property

    ''' <summary>True while one permission (SgtSimplePms) holds for all the project's folders.</summary>
    Public Property IsSgtPmsSimple As Boolean
        Get
            Return _isSgtPmsSimple
        End Get
        Set(ByVal value As Boolean)
            _isSgtPmsSimple = value
            OnPropertyChanged("IsSgtPmsSimple")
        End Set
    End Property

    Public ReadOnly Property SgtSimplePms As SegmentPermissionType
        Get
            Return _sgtSimplePms
        End Get
    End Property

    ''' <summary>Gives the group one permission on each of the folders.</summary>
    Public Sub SetSgtSimplePms(ByVal folders As List(Of NetworkTree.FolderViewModel), ByVal pms As SegmentPermissionType)
        _sgtSimplePms = pms
        IsSgtPmsSimple = True
        If folders Is Nothing Then Return
        For Each f In folders
            Dim perm = SegmentPmsList.FirstOrDefault(Function(p) p.SgtId = f.Id)
            If perm Is Nothing Then
                SegmentPmsList.Add(New SegmentPermission(f.Id, Id, pms))
            Else
                perm.Pms = pms
            End If
        Next
    End Sub

    ''' <summary>Writes the chosen users and network groups into the model.</summary>
    Public Sub Save()
        _model.Users.Clear()
        _model.Users.AddRange(_selectedUserIds)
        _model.NetworkGroups.Clear()
        _model.NetworkGroups.AddRange(_selectedNetworkGroupIds)
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

''' <summary>
''' The administrators' group that a new project starts with; the user who creates the project is
''' its first member.
''' </summary>
Public Class AdminGroup
    Inherits GroupViewModel

    Public Sub New()
        MyBase.New(GetNextGrpId(), "Admin", Group.GroupType.Admin)
        If User.Login.ActiveUser IsNot Nothing Then SelectedUserIds.Add(User.Login.ActiveUser.Id)
    End Sub
End Class
End Namespace
