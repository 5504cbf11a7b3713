Imports System.ComponentModel
Imports System.Windows
Imports WPFCommon

Namespace Projects
    ''' <summary>
    ''' Lists all projects from ProjectManager in alphabetical order. In Selection mode, clicks
    ''' toggle projects in and out of SelectedProjects. The Display* flags show or hide the add,
    ''' edit/delete and enter buttons.
    ''' </summary>
    Public Class ProjectOverviewControl

        ''' <summary>
        ''' Display state: overview or selection
        ''' </summary>
        Public Enum ControlType
            OverView
            Selection
        End Enum

#Region "Properties"
        ''' <summary>
        ''' List of projects
        ''' </summary>
        Public Shared ReadOnly ProjectListProperty As DependencyProperty = DependencyProperty.Register(NameOf(
            ProjectList), GetType(Collections.ObjectModel.ObservableCollection(Of ProjectViewModel)),
                                                                         GetType(ProjectOverviewControl))

        Public Property ProjectList As Collections.ObjectModel.ObservableCollection(Of ProjectViewModel)
            Get
                ' GetValue returns Object. Returning it as the typed collection relies on VB's
                ' implicit narrowing conversion, which Option Strict On does not allow.
                Return Me.GetValue(ProjectListProperty)
            End Get
            Set(value As Collections.ObjectModel.ObservableCollection(Of ProjectViewModel))
                Me.SetValue(ProjectListProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Boolean indicating either display or hide edit and delete buttons
        ''' </summary>
        Public Shared ReadOnly DisplayEditDeleteProperty As DependencyProperty = DependencyProperty.Register(NameOf(DisplayEditDelete),
                                                                                                             GetType(Boolean),
                                                                                                             GetType(ProjectOverviewControl))

        Public Property DisplayEditDelete As Boolean
            Get
                Return Me.GetValue(DisplayEditDeleteProperty)
            End Get
            Set(value As Boolean)
                Me.SetValue(DisplayEditDeleteProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Boolean indicating either display or hide 'add' button
        ''' </summary>
        Public Shared ReadOnly DisplayAddNewProperty As DependencyProperty = DependencyProperty.Register(NameOf(DisplayAddNew),
                                                                                                         GetType(Boolean),
                                                                                                         GetType(ProjectOverviewControl))

        Public Property DisplayAddNew As Boolean
            Get
                Return Me.GetValue(DisplayAddNewProperty)
            End Get
            Set(value As Boolean)
                Me.SetValue(DisplayAddNewProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Boolean indicating either display or hide 'enter' button
        ''' </summary>
        Public Shared ReadOnly DisplayEnterProperty As DependencyProperty = DependencyProperty.Register(NameOf(DisplayEnter),
                                                                                                               GetType(Boolean),
                                                                                                               GetType(ProjectOverviewControl))

        Public Property DisplayEnter As Boolean
            Get
                Return Me.GetValue(DisplayEnterProperty)
            End Get
            Set(value As Boolean)
                Me.SetValue(DisplayEnterProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Flag indicating that the control is a selection control or not
        ''' </summary>
        Public Shared ReadOnly TypeProperty As DependencyProperty = DependencyProperty.Register(NameOf(Type),
                                                                                                GetType(ControlType),
                                                                                                GetType(ProjectOverviewControl))

        Public Property Type As ControlType
            Get
                Return Me.GetValue(TypeProperty)
            End Get
            Set(value As ControlType)
                Me.SetValue(TypeProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Observable collection of projects
        ''' If type is set as 'selectionControl', contains the selected projects
        ''' </summary>
        Public Shared ReadOnly SelectedProjectsProperty As DependencyProperty = DependencyProperty.Register(NameOf(SelectedProjects),
                                                                                                            GetType(Collections.ObjectModel.ObservableCollection(Of ProjectViewModel)),
                                                                                                            GetType(ProjectOverviewControl),
                                                                                                            New FrameworkPropertyMetadata(AddressOf AdjustSelectedProjects))

        Public Property SelectedProjects As Collections.ObjectModel.ObservableCollection(Of ProjectViewModel)
            Get
                Return Me.GetValue(SelectedProjectsProperty)
            End Get
            Set(value As Collections.ObjectModel.ObservableCollection(Of ProjectViewModel))
                Me.SetValue(SelectedProjectsProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' ProjectCommand used to execute a new command requesting a project as a paramater
        ''' </summary>
        Public Shared ReadOnly EnterWithProjectCommandProperty As DependencyProperty = DependencyProperty.Register(NameOf(EnterWithProjectCommand),
                                                                                                                   GetType(Input.ICommand),
                                                                                                                   GetType(ProjectOverviewControl))

        Public Property EnterWithProjectCommand As Input.ICommand
            Get
                Return GetValue(EnterWithProjectCommandProperty)
            End Get
            Set(value As Input.ICommand)
                SetValue(EnterWithProjectCommandProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Derived from Type with no change notification of its own, so a binding gets the value
        ''' Type has when the binding evaluates.
        ''' </summary>
        Public ReadOnly Property SelectVisibility As Visibility
            Get
                Return If(Type = ControlType.Selection, Visibility.Visible, Visibility.Collapsed)
            End Get
        End Property

        ''' <summary>
        ''' Boolean indicating either display or hide edit and delete buttons
        ''' </summary>
        Public ReadOnly Property EditDeleteVisibility As Visibility
            Get
                Return If(DisplayEditDelete, Visibility.Visible, Visibility.Collapsed)
            End Get
        End Property

        ''' <summary>
        ''' Boolean indicating either display or hide add new project button
        ''' </summary>
        Public ReadOnly Property AddNewVisibility As Visibility
            Get
                Return If(DisplayAddNew, Visibility.Visible, Visibility.Collapsed)
            End Get
        End Property

        ''' <summary>
        ''' Boolean indicating either display or hide enter project button
        ''' </summary>
        Public ReadOnly Property EnterVisibility As Visibility
            Get
                Return If(DisplayEnter, Visibility.Visible, Visibility.Collapsed)
            End Get
        End Property

#End Region

#Region "Commands"
        ''' <summary>
        ''' Delete project command
        ''' </summary>
        Public Property DeleteCommand As New RelayCommand2(AddressOf Delete)

        ''' <summary>
        ''' Add new project command
        ''' </summary>
        Public Property AddNewProjectCommand As New WPFCommon.RelayCommand(AddressOf AddNew)

        ''' <summary>
        ''' Select project command
        ''' </summary>
        Public Property SelectProjectCommand As New RelayCommand2(AddressOf SelectProject)

#End Region

        ''' <summary>
        ''' Initialisation, also initialise list of projects
        ''' </summary>
        Public Sub New()
            ' This call is required by the designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            If DesignerProperties.GetIsInDesignMode(Me) Then Return

            ' If the server returns no list, ProjectList stays Nothing and UpdateSelectedProjects
            ' does nothing.
            Dim projects = VelneZa.Projects.ProjectManager.GetProjectList
            If projects Is Nothing Then Return
            'Initisalisation of the list of projects
            ProjectList = New Collections.ObjectModel.ObservableCollection(Of ProjectViewModel)
            ' Projects arrive in the dictionary's order. They are sorted by name below.
            For Each prjmod In projects.Values
                ProjectList.Add(New ProjectViewModel(prjmod))
            Next

            'order by alpha
            ProjectList = New Collections.ObjectModel.ObservableCollection(Of ProjectViewModel)((From proj In ProjectList Order By proj.Name).ToList)
        End Sub

#Region "Command Methods"

        ''' <summary>
        ''' Add or remove selected project from the selection
        ''' </summary>
        ''' <param name="project">project clicked</param>
        Private Sub SelectProject(project As Object)
            ' Clicks are ignored in OverView mode.
            If Type <> ControlType.Selection Then Return
            'if no selected projects yet, instanciate it
            If SelectedProjects Is Nothing Then SelectedProjects = New Collections.ObjectModel.ObservableCollection(Of ProjectViewModel)
            ' A parameter of another type throws InvalidCastException. Nothing returns quietly.
            Dim projVm = CType(project, ProjectViewModel)
            If projVm Is Nothing Then Return
            ' The toggle comes after SelectedProjects is created, because assigning it runs
            ' UpdateSelectedProjects, which clears every IsSelected flag. ProjectViewModel
            ' compares by Id, so Contains and Remove also match another instance of the same
            ' project.
            projVm.IsSelected = Not projVm.IsSelected
            'check if already in the selection
            If SelectedProjects.Contains(projVm) Then
                'delete if already selected
                SelectedProjects.Remove(projVm)
            Else
                'add if not yet in selection
                SelectedProjects.Add(projVm)
            End If
        End Sub

        ''' <summary>
        ''' Delete selected project
        ''' </summary>
        ''' <remarks>Exceute a confirmation box for the user to confirm to delete the project</remarks>
        Private Sub Delete(project As Object)
            ' Non-ProjectViewModel parameters throw on the cast.
            Dim projectVm As ProjectViewModel = CType(project, ProjectViewModel)
            If projectVm Is Nothing Then Return
            ' %PROJECTNAME% in the resource text is replaced by the project name. The project is
            ' removed on the server first, then from the list. List removal matches by Id.
            ' Answering No leaves both unchanged.
            If MessageBox.Show(LngSelect.My.Resources.strings.project_confirmDelete.Replace("%PROJECTNAME%", projectVm.Name),
                               "",
                               MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                'delete from database
                VelneZa.Projects.ProjectManager.DeleteProject(projectVm.Model)
                'delete from list
                If ProjectList.Contains(projectVm) Then ProjectList.Remove(projectVm)
            End If
        End Sub

        ''' <summary>
        ''' Add new project
        ''' </summary>
        Private Sub AddNew()
            ' With no model, the details window creates a new project. Cancelling or closing the
            ' dialog adds nothing.
            Dim wnd = New WindowProjectDetails
            If Not wnd.ShowDialog.GetValueOrDefault Then Return
            Dim data = CType(wnd.DataContext, ProjectDetailsViewModel)
            ' The values are read from the dialog's view model after it has closed.
            Dim newPrj = VelneZa.Projects.ProjectManager.CreateNewProject(data.Name, data.Description, data.EvalShowOpt, data.Groups, data.SelectedFolderIds)
            ' If the server creates nothing, the list stays unchanged.
            If newPrj Is Nothing Then Return
            If ProjectList Is Nothing Then ProjectList = New Collections.ObjectModel.ObservableCollection(Of ProjectViewModel)
            ' The new project goes to the end of the list, not to its alphabetical position.
            ProjectList.Add(New ProjectViewModel(newPrj))
        End Sub

#End Region

#Region "Command Events"

        ''' <summary>
        ''' Checkt wether the selected projects counts as seleted in the overview 
        ''' </summary>
        Private Shared Sub AdjustSelectedProjects(source As System.Windows.DependencyObject, e As System.Windows.DependencyPropertyChangedEventArgs)
            ' Shared callback for SelectedProjects changes. It forwards the new collection to the
            ' control instance whose property changed.
            Call (TryCast(source, ProjectOverviewControl)).UpdateSelectedProjects(e.NewValue)
        End Sub

        ''' <summary>
        ''' Checkt wether the selected projects counts as seleted in the overview
        ''' </summary>
        ''' <param name="value"></param>
        Private Sub UpdateSelectedProjects(value As Collections.ObjectModel.ObservableCollection(Of ProjectViewModel))
            ' With no projects loaded there is nothing to mark.
            If ProjectList Is Nothing Then Return

            'Delesect every project
            For Each project In ProjectList
                ' Everything is cleared first, so projects that left the selection lose their
                ' mark.
                project.IsSelected = False
            Next

            If value Is Nothing Then Return
            'Select the ones from selection
            For Each project In value
                For Each proj In ProjectList
                    ' Matching is by Id, because the selection can hold different ProjectViewModel
                    ' instances for the same projects.
                    If project.Id = proj.Id Then proj.IsSelected = True
                Next
            Next
        End Sub

#End Region

    End Class
End Namespace
