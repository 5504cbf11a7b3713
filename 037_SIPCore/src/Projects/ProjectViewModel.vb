' Wraps a project model for display in lists. Most properties read straight through to the model,
' while IsSelected, the task user ids and the task group list are kept only in this view model.
' The constructor builds a GroupViewModel for each of the model's groups and sorts them by name.
' The edit command opens the project details window on the model; if the user confirms, it writes
' the edited values back through Modify and raises change notifications for the displayed text.
' Equality is by project Id, so two view models over the same project match in list lookups such
' as Contains and Remove.
Imports System.Windows
Imports VelneZa.Projects
Imports WPFCommon

Namespace Projects
    Public Class ProjectViewModel
        Inherits WPFCommon.BaseViewModel
        ''' <summary>
        ''' All read-only properties below read this model directly, so they reflect its current
        ''' state without being copied.
        ''' </summary>
        Private _model As Model
        Private _isSelected As Boolean
        Private _taskSelectedUsers As Collections.ObjectModel.ObservableCollection(Of Long)
        Private _taskGroups As Collections.ObjectModel.ObservableCollection(Of GroupViewModel)
        Private _taskUseUserSetting As Boolean = True ' By default, no sgt => user setting is undernstood 

        Public Sub New(inModel As Model)
            Me._model = inModel
            _taskSelectedUsers = New Collections.ObjectModel.ObservableCollection(Of Long)
            'Init list
            _taskGroups = New Collections.ObjectModel.ObservableCollection(Of GroupViewModel)
            ' The list is filled unsorted in the field first and then replaced by a sorted copy,
            ' so groups "B", "A" end up as A, B.
            For Each group As VelneZa.Projects.Group.Model In Me._model.Groups
                TaskGroups.Add(New GroupViewModel(group))
            Next
            ' Assigning through the property raises a TaskGroups change notification during
            ' construction.
            TaskGroups = New Collections.ObjectModel.ObservableCollection(Of GroupViewModel)(From g In TaskGroups Order By g.Name)
        End Sub

#Region "Properties"

        Public ReadOnly Property Id As Long
            Get
                Return Me._model.Id
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return Me._model.Name
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return Me._model.Description
            End Get
        End Property

        Public ReadOnly Property CrTime As Date
            Get
                Return Me._model.CrTime
            End Get
        End Property

        Public ReadOnly Property Owner As VelneZa.User.Model
            Get
                Return Me._model.Owner
            End Get
        End Property

        Public ReadOnly Property Groups As List(Of VelneZa.Projects.Group.Model)
            Get
                Return Me._model.Groups
            End Get
        End Property

        Public ReadOnly Property SegmentList As List(Of Long)
            Get
                Return Me._model.SegmentList
            End Get
        End Property

        Public ReadOnly Property Model As Model
            Get
                Return Me._model
            End Get
        End Property

        Public ReadOnly Property InfoVisibility As Visibility
            Get
                ' Hides the info element when the description is empty or Nothing.
                Return If(String.IsNullOrEmpty(Description), Visibility.Collapsed, Visibility.Visible)
            End Get
        End Property
        ''' <summary>
        ''' Get or set if project is selected or not
        ''' </summary>
        Public Property IsSelected As Boolean
            Get
                Return Me._isSelected
            End Get
            Set(value As Boolean)
                Me._isSelected = value
                OnPropertyChanged("IsSelected")
            End Set
        End Property

        Public Property TaskSelectedUserIds As Collections.ObjectModel.ObservableCollection(Of Long)
            Get
                Return _taskSelectedUsers
            End Get
            Set(value As Collections.ObjectModel.ObservableCollection(Of Long))
                _taskSelectedUsers = value
                OnPropertyChanged(NameOf(TaskSelectedUserIds))
            End Set
        End Property

        Public Property TaskGroups As Collections.ObjectModel.ObservableCollection(Of GroupViewModel)
            Get
                Return _taskGroups
            End Get
            Set(value As Collections.ObjectModel.ObservableCollection(Of GroupViewModel))
                _taskGroups = value
                OnPropertyChanged(NameOf(TaskGroups))
            End Set
        End Property

#End Region

#Region "Commands"
        ''' <summary>
        ''' Call the edit window
        ''' </summary>
        Public Property EditCommand As New RelayCommand(AddressOf Edit)
#End Region

#Region "Command Methods"
        ''' <summary>
        ''' Edit command: call the edit window
        ''' </summary>
        Private Sub Edit()
            Dim wnd = New WindowProjectDetails(_model)
            ' If the dialog is cancelled or closed (a result of False or Nothing), the model is
            ' left untouched.
            If Not wnd.ShowDialog.GetValueOrDefault Then Return
            Dim data = CType(wnd.DataContext, ProjectDetailsViewModel)
            ' Passes the same five values that CreateNewProject receives when a project is added.
            _model.Modify(data.Name, data.Description, data.EvalShowOpt, data.Groups, data.SelectedFolderIds)
            ' Only the values shown from the model are re-raised; Groups and SegmentList are read
            ' live from the model on each access.
            Me.OnPropertyChanged("Name")
            Me.OnPropertyChanged("Description")
            Me.OnPropertyChanged("InfoVisibility")
        End Sub
#End Region

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim prjvm = TryCast(obj, ProjectViewModel)
            If prjvm Is Nothing Then Return False
            ' Compares only Id, so a view model built from a fresh model of the same project
            ' counts as equal.
            Return prjvm.Id = Me.Id
        End Function

    End Class
End Namespace
