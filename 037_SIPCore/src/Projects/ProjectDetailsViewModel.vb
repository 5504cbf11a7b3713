' Holds the editable state of the project details window: name, description, evaluation display
' option, the project's groups and the chosen folders. The constructor copies name and description
' from the model, if there is one. It then starts a background thread that builds the group list
' and selects the first group, so GroupList and SelectedGroup fill in only after the constructor
' returns. SelectedGroup drives several read-only properties (user ids, network group ids, segment
' permission choice), and these are re-raised whenever it changes. After the dialog closes,
' callers read Name, Description, EvalShowOpt, Groups and SelectedFolderIds, while Finish saves
' each group and clears the selection.
Imports System.Threading
Imports VelneZa.Projects

Namespace Projects
    Public Class ProjectDetailsViewModel
        Inherits WPFCommon.BaseViewModel
        ''' <summary>
        ''' Nothing when a new project is being created; in that case PreSelectedFolderIds is
        ''' Nothing and the loader offers a single AdminGroup.
        ''' </summary>
        Private ReadOnly _project As Model = Nothing
        ''' <summary>
        ''' The loader thread replaces this collection with a new one rather than filling it in
        ''' place, so views must rebind when the GroupList change notification arrives.
        ''' </summary>
        Private _groupList As Collections.ObjectModel.ObservableCollection(Of GroupViewModel)
        Private _name As String = ""
        Private _description As String = ""
        Private _selectedGroup As GroupViewModel
        ''' <summary>
        ''' Source of the simple segment-permission choices; SelectedSgtSimplePms maps the selected
        ''' group's setting onto one item of this list.
        ''' </summary>
        Private ReadOnly _sgtSimplePmsList As SegmentSimplePmsList
        ''' <summary>
        ''' Folders chosen in the network tree; Nothing until set, in which case SelectedFolderIds
        ''' returns an empty list.
        ''' </summary>
        Private _selectedFolders As List(Of NetworkTree.FolderViewModel)
        Private _evalShowOpt As EvaluationShowOption

        Public Sub New()
            Me.New(Nothing)
        End Sub

        Public Sub New(ByVal inProject As Model)
            _project = inProject
            _groupList = New ObjectModel.ObservableCollection(Of GroupViewModel)
            _sgtSimplePmsList = New SegmentSimplePmsList
            If _project IsNot Nothing Then
                _name = _project.Name
                _description = _project.Description
            End If
            ' Called last, because the loader reads _project, which must already be set.
            ' Loading runs on another thread, so GroupList and SelectedGroup can still be empty or
            ' Nothing right after construction.
            Call LoadInformationsAsync()
        End Sub

        ''' <summary>
        ''' Project Name
        ''' </summary>
        Public Property Name As String
            Get
                Return Me._name
            End Get
            Set(ByVal value As String)
                Me._name = value
                ' ProjectNameIsEntered is also raised because it is computed from Name.
                OnPropertiesChanged("Name", "ProjectNameIsEntered")
            End Set
        End Property

        ''' <summary>
        ''' Project Description
        ''' </summary>
        Public Property Description As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
                OnPropertyChanged(NameOf(Description))
            End Set
        End Property

        ''' <summary>
        ''' List of groups
        ''' </summary>
        Public ReadOnly Property GroupList As Collections.ObjectModel.ObservableCollection(Of GroupViewModel)
            Get
                Return _groupList
            End Get
        End Property

        ''' <summary>
        ''' version 1.11.1
        ''' </summary>
        Public Property EvalShowOpt As EvaluationShowOption
            Get
                Return _evalShowOpt
            End Get
            Set(ByVal value As EvaluationShowOption)
                _evalShowOpt = value
                OnPropertyChanged("EvalShowOpt")
            End Set
        End Property

        ''' <summary>
        ''' Selected group
        ''' </summary>
        Public Property SelectedGroup As GroupViewModel
            Get
                Return Me._selectedGroup
            End Get
            Set(ByVal value As GroupViewModel)
                Me._selectedGroup = value
                ' Each of these properties reads through SelectedGroup, so all of them are
                ' re-raised when the group changes.
                OnPropertiesChanged("SelectedUserIds", "NetworkGroups", "SomeGroupSelected", "SelectedNetworkGroupIds")
            End Set
        End Property

        Public ReadOnly Property SelectedUserIds As Collections.ObjectModel.ObservableCollection(Of Long)
            Get
                ' Nothing while no group is selected, for example right after construction before
                ' the loader has finished.
                Return If(SelectedGroup Is Nothing, Nothing, SelectedGroup.SelectedUserIds)
            End Get
        End Property

        Public ReadOnly Property SelectedNetworkGroupIds As Collections.ObjectModel.ObservableCollection(Of Long)
            Get
                Return If(SelectedGroup Is Nothing, Nothing, SelectedGroup.SelectedNetworkGroupIds)
            End Get
        End Property

        Public ReadOnly Property SgtSimplePmsList As WPFCommon.ThreadsafeObservableCollection(Of SegmentSimplePms)
            Get
                Return _sgtSimplePmsList
            End Get
        End Property

        Public Property SelectedSgtSimplePms As SegmentSimplePms
            Get
                ' There are three cases. With no group, the result is Nothing. A group in simple
                ' mode gives the list item that matches its stored permission type. Any other
                ' group gives the details item.
                If SelectedGroup Is Nothing Then
                    Return Nothing
                ElseIf SelectedGroup.IsSgtPmsSimple Then
                    Return _sgtSimplePmsList.GetFromType(SelectedGroup.SgtSimplePms)
                Else
                    Return _sgtSimplePmsList.GetDetailsItem
                End If
            End Get
            Set(ByVal value As SegmentSimplePms)
                'if the value is the medium item, we let it as it is
                If TypeOf value Is SgtDetailsPmsItem Then Return
                If SelectedGroup Is Nothing Then Return
                ' Applies the chosen permission type to the selected group for the currently
                ' selected folders.
                Call SelectedGroup.SetSgtSimplePms(SelectedFolders, value.Type)
            End Set
        End Property

        Public ReadOnly Property Groups As List(Of Group.Model)
            Get
                Dim res As List(Of Group.Model)
                With GroupList
                    ' Maps each group view model to its model, keeping the name order set by the
                    ' loader.
                    res = (From model In .Select(Function(g) g.Model) Select model).ToList
                End With
                Return res
            End Get
        End Property

        Public ReadOnly Property SomeGroupSelected As Boolean
            Get
                Return Me._selectedGroup IsNot Nothing
            End Get
        End Property

        Public Property SelectedFolders As List(Of NetworkTree.FolderViewModel)
            Get
                Return _selectedFolders
            End Get
            Set(ByVal value As List(Of NetworkTree.FolderViewModel))
                _selectedFolders = value
                OnPropertyChanged(NameOf(SelectedFolders))
            End Set
        End Property

        Public ReadOnly Property PreSelectedFolderIds As Long()
            Get
                ' The project's stored segment ids, used to preselect folders; Nothing for a new
                ' project.
                Return If(_project IsNot Nothing, _project.SegmentList.ToArray, Nothing)
            End Get
        End Property

        Public ReadOnly Property SelectedFolderIds As List(Of Long)
            Get
                Dim res = New List(Of Long)
                If SelectedFolders Is Nothing Then Return res
                ' Ids come out in the same order as SelectedFolders.
                res.AddRange(From folder In SelectedFolders Select folder.Id)
                Return res
            End Get
        End Property

        Public ReadOnly Property ProjectNameIsEntered As Boolean
            Get
                Return Not String.IsNullOrEmpty(Name)
            End Get
        End Property

#Region "Command"
        ''' <summary>
        ''' Segmentation details command
        ''' </summary>
        Public Property SgtPmsDetailsCommand As New WPFCommon.RelayCommand(AddressOf SgtPmsDetails)
#End Region

#Region "Command Methods"
        ''' <summary>
        ''' Starts thread calling LoadInformations method
        ''' </summary>
        Private Sub LoadInformationsAsync()
            ' A plain thread, not the UI dispatcher, so LoadInformations raises its change
            ' notifications and sets SelectedGroup from this thread.
            Dim thread As New Thread(AddressOf LoadInformations)
            thread.Name = "LoadInformations"
            thread.Start()
        End Sub

        ''' <summary>
        ''' Loads informations for the project
        ''' </summary>
        Private Sub LoadInformations()
            Dim loaded As New List(Of GroupViewModel)
            'groups
            If _project Is Nothing Then
                ' A new project is offered only an AdminGroup.
                loaded.Add(New AdminGroup)
            Else
                For Each grp As Group.Model In _project.Groups
                    loaded.Add(New GroupViewModel(grp))
                Next
            End If
            ' Sorts by Name: groups "Sales" and "Admin" come out as Admin then Sales, so the
            ' GroupList(0) chosen below is the alphabetically first group.
            _groupList = New ObjectModel.ObservableCollection(Of GroupViewModel)((From group In loaded Order By group.Name).ToList)
            OnPropertyChanged(NameOf(GroupList))

            'select first group
            If GroupList.Count > 0 Then
                ' Going through the property, not the field, raises the dependent notifications.
                SelectedGroup = GroupList(0)
            End If
        End Sub

        ''' <summary>
        ''' Open FolderPermissionWindow to allow the user to setup sgt pms details
        ''' </summary>
        Private Sub SgtPmsDetails()
            If SelectedGroup Is Nothing Then Return
            ' Takes the group out of simple mode first, so the SelectedSgtSimplePms getter then
            ' returns the details item.
            SelectedGroup.IsSgtPmsSimple = False
            SelectedSgtSimplePms = _sgtSimplePmsList.GetDetailsItem
            Dim win As New FolderPermissionWindow(SelectedFolders, GroupList)
            win.ShowDialog()
            ' The window receives the group list, so the displayed choice is re-raised once the
            ' modal dialog has closed.
            OnPropertyChanged(NameOf(SelectedSgtSimplePms))
        End Sub

        ''' <summary>
        ''' Save all choices made for each groups
        ''' </summary>
        Public Sub Finish()
            ' Saves every group, including the ones not currently selected; clearing the selection
            ' afterwards makes SomeGroupSelected False and the id lists Nothing.
            For Each ggvm In GroupList
                ggvm.Save()
            Next
            SelectedGroup = Nothing
        End Sub
#End Region
    End Class
End Namespace
