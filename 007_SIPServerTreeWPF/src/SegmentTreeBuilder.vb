Imports WPFCommon
Imports VelneZa
Imports VelneZa.Projects
Imports VelneZa.ServerUserOptions

Public Class SegmentTreeBuilder

    Private ReadOnly _sgtList As New List(Of SegmentModel)
    Private _sgtViewList As New Dictionary(Of Long, SegmentViewModel)

#Region "Ctor"
    ''' <summary>
    ''' Leerer Konstruktor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Erzeugt das ViewModel für die gesamte Segmentliste (alle Projekte, alle Ihrs-Segmente)
    ''' </summary>
    ''' <param name="inSgtLst">Segmentliste des Servers</param>
    ''' <remarks></remarks>
    Public Sub New(inSgtLst As Dictionary(Of Long, SegmentModel))

        _sgtList = New List(Of SegmentModel)

        For Each Sgt As SegmentModel In inSgtLst.Values
            _sgtList.Add(Sgt)
        Next

        'Create Segment-ViewModel
        CreateSgtViewModels()

    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property SgtList As List(Of SegmentModel)
        Get
            Return _sgtList
        End Get
    End Property

    ''' <summary>
    ''' This returns the internal dictionary itself, so callers share it.
    ''' </summary>
    Public ReadOnly Property SgtViewList As Dictionary(Of Long, SegmentViewModel)
        Get
            Return _sgtViewList
        End Get
    End Property

#End Region

#Region "Add View Model to SgtLst"

    ''' <summary>
    ''' Erzeugt aus der Segment-Liste des Servers die ViewModels für die SgtVw
    ''' </summary>
    ''' <remarks>Gesamter Tree: Network, Project, Own Segments</remarks>
    Public Function GetViewModelTree() As ThreadsafeObservableCollection(Of SegmentViewModel)
        Dim SegmentViewModelList As New ThreadsafeObservableCollection(Of SegmentViewModel)


        'Add Top Network
        AddNetworkViewModel(SegmentViewModelList)

        'Add Top Project
        If ProjectManager.ActiveProject IsNot Nothing Then
            AddProjectViewModel(SegmentViewModelList)
        End If

        'Add Top MyFolder!!
        AddMyFolderViewModel(SegmentViewModelList)

        'Sort
        For Each StTop As SegmentViewModel In SegmentViewModelList
            ' Only the children are sorted. The top level keeps the order network, project,
            ' MyFolder.
            SortSegments(StTop.SegmentList)
        Next

        'Expand the pars
        ExpandTop(SegmentViewModelList)

        'Expand the standard segment
        ExpandStdSgt(SegmentViewModelList)

        Return SegmentViewModelList
    End Function

    ''' <summary>
    ''' Erzeugt die View-Models
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateSgtViewModels()

        'Create view model
        _sgtViewList = New Dictionary(Of Long, SegmentViewModel)
        For Each SgtModel As SegmentModel In _sgtList
            Dim SegmentView As New SegmentViewModel
            SegmentView.FromSipServerSegment(SgtModel)
            ' Dictionary.Add throws if two segments share an Id.
            _sgtViewList.Add(SegmentView.Id, SegmentView)
        Next

        'Create network
        CreateNtwViewModelTree()

        'Create Project
        If ProjectManager.ActiveProject IsNot Nothing Then
            CreatePrjViewModelTree()
        End If

        'Create my folder
        CreateMyFldViewModelTree()

    End Sub

    #Region "ViewModel to SgtLst"

    ''' <summary>
    ''' Create the network
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateNtwViewModelTree()
        Dim NtwFolder As SegmentViewModel = GetTopNtwFolder()
        ' If there is no top network folder, no network segment is nested at all.
        Dim NtwSgtLst As Dictionary(Of Long, SegmentViewModel) = GetSegmentsFromType(SegmentType.Regular)

        If NtwFolder IsNot Nothing Then

            For Each NtwSgt As SegmentViewModel In NtwSgtLst.Values
                ' The top folder is skipped so it is not added to its own list. A network segment
                ' nests under its parent if that parent is also a network segment. Otherwise it
                ' hangs directly under the top folder.
                If NtwSgt.Id = NtwFolder.Id Then Continue For
                If NtwSgtLst.ContainsKey(NtwSgt.SegmentModel.ParId) Then
                    NtwSgtLst(NtwSgt.SegmentModel.ParId).SegmentList.Add(NtwSgt)
                Else
                    NtwFolder.SegmentList.Add(NtwSgt)
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Create the current project tree
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreatePrjViewModelTree()
        For Each PrjSgt As SegmentViewModel In _sgtViewList.Values
            ' `And` evaluates both sides. Every project folder of the active project is walked, so
            ' a nested project folder is reached twice: once here and once by recursion.
            If PrjSgt.SegmentModel.ProjectID = ProjectManager.ActiveProject.Id And _
               PrjSgt.SegmentModel.isProjectFolder Then
                AddChildSgt(PrjSgt)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Create my folder
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateMyFldViewModelTree()
        If GetTopMyFolder() IsNot Nothing Then AddChildSgt(GetTopMyFolder())
    End Sub

    #End Region

#End Region

#Region "ViewModel into the list"

    ''' <summary>
    ''' Add the network view model
    ''' </summary>
    ''' <param name="lst">List to add the segment view models</param>
    ''' <remarks></remarks>
    Public Sub AddNetworkViewModel(lst As ThreadsafeObservableCollection(Of SegmentViewModel))
        If GetTopNtwFolder() IsNot Nothing Then lst.Add(GetTopNtwFolder())
    End Sub

    ''' <summary>
    ''' Add the current project-view model
    ''' </summary>
    ''' <param name="lst">List to add the segment view models</param>
    ''' <remarks></remarks>
    Public Sub AddProjectViewModel(lst As ThreadsafeObservableCollection(Of SegmentViewModel))
        For Each PrjSgt As SegmentViewModel In _sgtViewList.Values
            If PrjSgt.SegmentModel.isTopProjectFolder(ProjectManager.ActiveProject.Id) Then

                lst.Add(PrjSgt)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Add th emy folder view model
    ''' </summary>
    ''' <param name="lst">List to add the segment view models</param>
    ''' <remarks></remarks>
    Public Sub AddMyFolderViewModel(lst As ThreadsafeObservableCollection(Of SegmentViewModel))
        If GetTopMyFolder() IsNot Nothing Then lst.Add(GetTopMyFolder())
    End Sub

    ''' <summary>
    ''' Add all children to this par
    ''' </summary>
    ''' <param name="sgt">Parent node</param>
    ''' <remarks></remarks>
    Private Sub AddChildSgt(sgt As SegmentViewModel)
        For Each Cld As SegmentViewModel In _sgtViewList.Values
            If Cld.SegmentModel.ParId = sgt.Id Then
                ' The Contains check stops a child from being added twice when its subtree is
                ' walked a second time. The recursion still descends, and a ParId cycle would
                ' never end.
                If Not sgt.SegmentList.Contains(Cld) Then
                    sgt.SegmentList.Add(Cld)
                End If
                AddChildSgt(Cld)
            End If
        Next
    End Sub
#End Region

#Region "Expand/Oper2Top"

    ''' <summary>
    ''' Modify the Exp and SltExp properties of the Par-Nodes
    ''' </summary>
    ''' <param name="lst">List of Nodes</param>
    ''' <remarks></remarks>
    Private Sub ExpandTop(lst As ThreadsafeObservableCollection(Of SegmentViewModel))
        For Each Node As SegmentViewModel In lst
            ' Top nodes with 15 or fewer children are expanded. Larger ones stay collapsed.
            If Not Node.SegmentList.Count > 15 Then
                Node.AssignExpanded = True
                Node.SelectExpanded = True
            End If
        Next
    End Sub

    Private Sub ExpandStdSgt(lst As ThreadsafeObservableCollection(Of SegmentViewModel))
        Dim StdSgtId As Long = UserOptions.DefaultPublicSegment

        For Each Node As SegmentViewModel In lst
            ' This is the same as Node.Id = StdSgtId. This loop compares the top nodes in lst; the
            ' line after it expands the ancestors of a default segment at any depth. The node itself
            ' is not expanded.
            If Not Node.Id <> StdSgtId Then ExpandAllPar(Node)
        Next
        If _sgtViewList.ContainsKey(StdSgtId) Then ExpandAllPar(_sgtViewList(StdSgtId))
    End Sub

    Private Sub ExpandAllPar(s As SegmentViewModel)
        Dim Parent As SegmentViewModel = GetParViewModel(s)

        ' This follows the ParId chain until a parent id is not in _sgtViewList. The chain must
        ' end, or this loop never stops.
        While Parent IsNot Nothing
            Parent.SelectExpanded = True
            Parent.AssignExpanded = True
            Parent = GetParViewModel(Parent)
        End While
    End Sub

    Private Function GetParViewModel(s As SegmentViewModel) As SegmentViewModel

        If _sgtViewList.ContainsKey(s.SegmentModel.ParId) Then
            Return _sgtViewList(s.SegmentModel.ParId)
        Else
            Return Nothing
        End If
    End Function

#End Region

#Region "Sort"

    ''' <summary>
    ''' Recursive sort
    ''' </summary>
    ''' <param name="lst">LIst to sort</param>
    ''' <remarks></remarks>
    Public Sub SortSegments(lst As ThreadsafeObservableCollection(Of SegmentViewModel))

        SortSegmentList(lst)

        For Each Sgt In lst
            SortSegments(Sgt.SegmentList)
        Next

    End Sub

    ''' <summary>
    ''' Additional function to sort Lists
    ''' </summary>
    ''' <param name="lst"></param>
    ''' <remarks></remarks>
    Private Sub SortSegmentList(lst As ThreadsafeObservableCollection(Of SegmentViewModel))
        Dim SortedLst As List(Of SegmentViewModel)

        ' The copy is needed because lst is cleared next. Order By compares names with the default
        ' string comparer and keeps the order of equal names.
        SortedLst = New List(Of SegmentViewModel)((From s As SegmentViewModel In lst Order By s.SegmentModel.Name).ToList)

        lst.Clear()

        For Each Sgt As SegmentViewModel In SortedLst
            lst.Add(Sgt)
        Next
    End Sub

#End Region

#Region "Get Sub Lists"

    ''' <summary>
    ''' Gibt alle Segmente zurück
    ''' </summary>
    ''' <returns>Alle SegmentViewModels als List</returns>
    ''' <remarks></remarks>
    Public Function GetAll() As List(Of SegmentViewModel)
        ' This is a new list, so adding to or removing from it leaves _sgtViewList unchanged.
        Return New List(Of SegmentViewModel)(_sgtViewList.Values.ToArray)
    End Function
    ''' <summary>
    ''' Gibt das SegmentViewModel, welches den Top-MyFolder enthält zurück
    ''' </summary>
    ''' <returns>Segment mit dem TopMyFolder, NOTHING, falls nicht gefunden oder keine Liste vorhanden</returns>
    ''' <remarks></remarks>
    Public Function GetTopMyFolder() As SegmentViewModel
        Dim ReturnSgt As SegmentViewModel = Nothing

        ' The first match in dictionary enumeration order wins. If several segments qualify, which
        ' one is returned is not defined.
        For Each s As SegmentViewModel In _sgtViewList.Values
            If s IsNot Nothing AndAlso s.SegmentModel.isTopMyFolder Then
                ReturnSgt = s
                Exit For
            End If
        Next
        Return ReturnSgt
    End Function

    ''' <summary>
    ''' Gibt das SegmentViewModel, welches den Top-Ntw-Ordner enthält zurück
    ''' </summary>
    ''' <returns>Segment mit dem Top-Ntw-Ordner, NOTHING, falls nicht gefunden oder keine Liste vorhanden</returns>
    ''' <remarks></remarks>
    Public Function GetTopNtwFolder() As SegmentViewModel
        Dim ReturnSgt As SegmentViewModel = Nothing

        For Each s As SegmentViewModel In _sgtViewList.Values
            If s IsNot Nothing AndAlso s.SegmentModel.isTopNtwFolder Then
                ReturnSgt = s
                Exit For
            End If
        Next
        Return ReturnSgt
    End Function

    ''' <summary>
    ''' Dient dem Korrigieren der Segmentknoten und gibt eine Liste mit zu ändernden Knoten zurück
    ''' </summary>
    ''' <param name="isAssign">True, wenn eine Zuordnung erfolgt, false, wenn Edit-Operation</param>
    ''' <remarks></remarks>
    Public Function CorrectNodes(isAssign As Boolean) As Dictionary(Of Long, SegmentModel)
        Dim RetDic As New Dictionary(Of Long, SegmentModel)
        Dim MinPms As Long = 0
        Dim SegLst As List(Of SegmentViewModel) = GetAll()
        Dim NtwTop, MyTop As SegmentViewModel


        ' An edit keeps segments with permission 0 or more. An assignment requires at least 1.
        If isAssign Then MinPms = 1

        ' Because And binds tighter than Or, the filter is (permission at least MinPms and not the
        ' top network folder) or the top MyFolder. During an assignment, a segment with only
        ' Assign permission is kept only if some descendant has at least Read.
        For Each Sgt In _sgtViewList.Values

            'Größer gleich Minspms, kein Ltwsegment, oder MyFolder -> ansonsten nicht speichern
            If Sgt.SegmentModel.pms >= MinPms And Not Sgt.SegmentModel.IsTopNtwFolder Or Sgt.SegmentModel.isTopMyFolder Then
                'Bei Assign: Nur, wenn Kind vorhanden
                If Not (Sgt.SegmentModel.Pms = SegmentPermissionType.Assign And isAssign) OrElse SegmentHasChild(SegLst, Sgt, SegmentPermissionType.Read) Then
                    ' Re-parenting later acts on these CloneServerSegment results, not on the view
                    ' models.
                    RetDic.Add(Sgt.Id, Sgt.CloneServerSegment)
                End If
            End If

        Next

        'Elternknoten anpassen -> oberste Ebene kann nicht angepasst werden
        NtwTop = GetTopNtwFolder()
        MyTop = GetTopMyFolder()

        ' Kept entries whose parent was filtered out are moved under the top network folder,
        ' except the top folders. Without a top network folder (see CreateNtwViewModelTree)
        ' they keep their parent.
        For Each Sgt In RetDic.Values
            If NtwTop IsNot Nothing AndAlso Not RetDic.ContainsKey(Sgt.ParId) AndAlso (Not Sgt.IsTopNtwFolder And Not Sgt.IsTopMyFolder And Not Sgt.IsTopProjectFolder) Then
                Sgt.SetNewParId(NtwTop.Id)
            End If
        Next

        'MyFolder entfernen
        If MyTop IsNot Nothing AndAlso RetDic.ContainsKey(MyTop.Id) Then RetDic.Remove(MyTop.Id)

        ' MyFolder is removed only after re-parenting, so its direct children keep their parent id
        ' pointing to it instead of moving to the network folder.
        Return RetDic
    End Function

    ''' <summary>
    ''' Ermittelt, ob ein Segment ein Kindelement besitzt
    ''' </summary>
    ''' <param name="svrSegLst">SIP-Server Segmentliste</param>
    ''' <param name="sgt">Segment, dessen Kinder zu ermitteln sind</param>
    ''' <param name="minPms">Mindestberechtigung des Kindelements</param>
    ''' <returns>True, wenn Kindelement vorhanden ist.</returns>
    ''' <remarks></remarks>
    Private Function SegmentHasChild(svrSegLst As List(Of SegmentViewModel), sgt As SegmentViewModel, minPms As Integer) As Boolean
        Dim RetVal As Boolean = False

        ' This is a depth-first search that returns True at the first descendant with at least
        ' minPms. Children below that level are searched further down.
        For Each NxtSgt As SegmentViewModel In svrSegLst
            If NxtSgt.SegmentModel.ParId = sgt.Id Then
                If NxtSgt.SegmentModel.Pms >= minPms Then
                    RetVal = True
                    Exit For
                End If
                'nach oben durchreichen
                RetVal = SegmentHasChild(svrSegLst, NxtSgt, minPms)
                If RetVal = True Then Exit For
            End If
        Next
        Return RetVal
    End Function

    ''' <summary>
    ''' Liefert alle Segmente eines Typs
    ''' </summary>
    ''' <param name="t">Typ der Segmente</param>
    ''' <returns>Liste mit Typ der Segmente</returns>
    ''' <remarks></remarks>
    Private Function GetSegmentsFromType(t As SegmentType) As Dictionary(Of Long, SegmentViewModel)
        Dim RetSgt As New Dictionary(Of Long, SegmentViewModel)

        For Each SegView As SegmentViewModel In _sgtViewList.Values
            If SegView.SegmentModel.Type = t Then
                RetSgt.Add(SegView.Id, SegView)
            End If
        Next

        Return RetSgt

    End Function


#End Region


End Class
