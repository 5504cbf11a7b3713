' Keeps the shared cache of projects the user can see, keyed by project id, along with the
' selected project. The cache is filled at login by InitOnLogin, or lazily by GetProjectList and
' GetProject with a server request. Create and delete go to the server first and then update the
' cache. SortedProjects, CreateNewProject and DeleteProject use the cache directly, so one of the
' loaders must have run before them.
Namespace Projects


    Public Class ProjectManager

        ''' <summary>
        ''' This variabel holds a pointer to the currently selected project.
        ''' </summary>
        Private Shared _activeProject As Model
        ''' <summary>
        ''' Read-only from outside; only SetActiveProject changes it, and InitOnLogin calls that
        ''' when exactly one project exists.
        ''' </summary>
        Public Shared ReadOnly Property ActiveProject() As Model
            Get
                Return _activeProject
            End Get
        End Property

#Region "Called from UI"
        '/// <summary>
        '/// Returns a list of Projects sorted by Name.
        '/// </summary>
        '/// 
        '/// <param name="mode">Sort mode</param>
        '/// 
        Private Class ProjectNameSorter
            Implements IComparer(Of Model)

            Public Function Compare(ByVal x As Model, ByVal y As Model) As Integer Implements System.Collections.Generic.IComparer(Of Model).Compare
                ' Uses String.CompareTo, which compares by the current culture; x.Name must not be
                ' Nothing or the call throws.
                Return x.Name.CompareTo(y.Name)
            End Function
        End Class
        ''' <summary>
        ''' Name is the only mode; any other value returns the projects in dictionary order.
        ''' </summary>
        Public Enum SortingMode
            Name
        End Enum
        Public Shared ReadOnly Property SortedProjects(ByVal mode As SortingMode) As List(Of Model)
            Get
                ' Sorting a new list leaves the shared dictionary unchanged, and callers can
                ' change the returned list freely.
                Dim projectList = New List(Of Model)(_projects.Values.ToArray)
                If mode = SortingMode.Name Then
                    projectList.Sort(New ProjectNameSorter)
                End If
                Return projectList
            End Get
        End Property

        '/// <summary>
        '/// Returns a Projects Dictionary with Key = ProjectId 
        '/// which contains every project the current user has access to.
        '/// </summary>
        Private Shared _projects As Dictionary(Of Long, Model) = Nothing
        ''' <summary>
        ''' The first call with an empty cache makes one server request; later calls return the same
        ''' dictionary instance.
        ''' </summary>
        Public Shared Function GetProjectList() As Dictionary(Of Long, Model)
            If _projects Is Nothing Then
                _projects = Projects.XML.Parser.ParseProjectXml(New Common.Data.XML.Manager( _
                    GetServerResponse(ServerObject.Type.InpProject, Projects.XML.Creator.GetProjectList)))
            End If
            Return _projects
        End Function

        '/// <summary>
        '/// Returns a reference to the project with a specified pid
        '/// </summary>
        '/// <param name="pid">Id of the requested project</param>
        '/// <returns>the project with the pid or throws an exception if the pid is unknown</returns>
        '/// <exception cref="Exception">throws an exception if the pid is unknown</exception>
        '/// 
        Public Shared Function GetProject(ByVal id As Long) As Model
            ' Loads the same way as GetProjectList, so asking for a project also fills the cache.
            If _projects Is Nothing Then
                _projects = Projects.XML.Parser.ParseProjectXml(New Common.Data.XML.Manager( _
                    GetServerResponse(ServerObject.Type.InpProject, Projects.XML.Creator.GetProjectList)))
            End If
            If _projects.ContainsKey(id) Then
                Return _projects(id)
            Else
                ' An id that is not in the list throws a plain Exception rather than returning
                ' Nothing.
                Throw New Exception("Unknown id in projectmangager: " & id.ToString)
            End If
        End Function
#End Region

#Region "Called from ModelManager"

        Public Shared Sub InitOnLogin(ByVal x As Common.Data.XML.Manager)
            _projects = Projects.XML.Parser.ParseProjectXml(x)
            ' Selects a project automatically only when exactly one exists; with zero or several,
            ' ActiveProject keeps its previous value.
            If _projects.Count = 1 Then
                ' Values(0) here is the LINQ ElementAt extension on the dictionary's value
                ' collection; with Count = 1 it is the only project.
                SetActiveProject(_projects.Values(0))
            End If
        End Sub

#End Region

#Region "Called from ProjectController"

        Public Shared Function CreateNewProject(ByVal name As String, _
                                                ByVal description As String, _
                                                ByVal evalShowOpt As EvaluationShowOption, _
                                                ByVal groups As List(Of Group.Model), _
                                                ByVal segmentList As List(Of Long)) As Model
            ' The create reply has the same shape as a project list and goes through the same
            ' parser.
            Dim result = Projects.XML.Parser.ParseProjectXml(New Common.Data.XML.Manager( _
                    GetServerResponse(ServerObject.Type.InpProject, Projects.XML.Creator.Create(name, description, evalShowOpt, groups, segmentList))))
            ' Exactly one parsed project counts as success; zero or more than one throws, and the
            ' cache is left unchanged.
            If result.Count <> 1 Then
                Throw New Exception("10002: Create project failed")
            Else
                Dim newProject As Model = result.First.Value
                ' Dictionary.Add throws if the cache already holds this id.
                _projects.Add(newProject.Id, newProject)
                Return newProject
            End If
        End Function

        Public Shared Sub SetActiveProject(ByVal project As Model)
            _activeProject = project
        End Sub

#End Region

        Public Shared Sub DeleteProject(ByVal project As Model)
            ' The server is asked first, and the cache entry is removed only if that call returns
            ' normally. ActiveProject is not cleared here, even when it is the deleted project.
            GetServerResponse(ServerObject.Type.InpProject, XML.Creator.Delete(project.Id))
            If _projects.ContainsKey(project.Id) Then
                _projects.Remove(project.Id)
            End If
        End Sub

    End Class


End Namespace
