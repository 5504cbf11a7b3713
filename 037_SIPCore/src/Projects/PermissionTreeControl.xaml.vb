' Builds a tree of folder rows from the server segment list on a background thread. Every change
' to the collections or dependency properties is marshalled to the UI thread with
' Dispatcher.Invoke. _folderViewModels indexes every row by Id and is shared by AddFolder,
' SetAvailableFolders and SetParentVisible. After building, folders missing from
' AvailableFolderIds are collapsed, while listed folders and all their ancestors stay visible.
' Each row reads GroupList at the moment it is created.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports VelneZa
Imports VelneZa.Projects
Namespace Projects
Partial Public Class PermissionTreeControl
  Inherits System.Windows.Controls.UserControl

  ''' <summary>
  ''' Registered as dependency properties so a parent view can bind FolderList, AvailableFolderIds
  ''' and GroupList.
  ''' </summary>
  Public Shared ReadOnly FolderListProperty As DependencyProperty = DependencyProperty.Register("FolderList", GetType(ObservableCollection(Of FolderPermissionViewModel)), GetType(PermissionTreeControl))
  Public Shared ReadOnly AvailableFolderIdsProperty As DependencyProperty = DependencyProperty.Register("AvailableFolderIds", GetType(Long()), GetType(PermissionTreeControl))

  Public Shared ReadOnly GroupListProperty As DependencyProperty = DependencyProperty.Register("GroupList", GetType(ObservableCollection(Of GroupViewModel)), GetType(PermissionTreeControl))


  ''' <summary>
  ''' Keyed by segment Id; filled only while loading, and used to find parents and to skip
  ''' duplicates.
  ''' </summary>
  Private _folderViewModels As New Dictionary(Of Long, FolderPermissionViewModel)

  Sub New()


    ' Dieser Aufruf ist für Designer erforderlich.
    InitializeComponent()

    ' In the designer, nothing is loaded.
    If DesignerProperties.GetIsInDesignMode(Me) = False Then
      LoadInformation_Async()
    End If

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
  End Sub

  Public Property FolderList As ObservableCollection(Of FolderPermissionViewModel)
    Get
      Return GetValue(FolderListProperty)
    End Get
    Set(value As ObservableCollection(Of FolderPermissionViewModel))
      SetValue(FolderListProperty, value)
    End Set
  End Property

  Public Property AvailableFolderIds As Long()
    Get
      Return GetValue(AvailableFolderIdsProperty)
    End Get
    Set(value As Long())
      SetValue(AvailableFolderIdsProperty, value)
    End Set
  End Property

  Public Property GroupList As ObservableCollection(Of GroupViewModel)
    Get
      Return GetValue(GroupListProperty)
    End Get
    Set(value As ObservableCollection(Of GroupViewModel))
      SetValue(GroupListProperty, value)
    End Set
  End Property

  Private Sub LoadInformation_Async()

    ' Runs on its own thread so the constructor returns without waiting for the segment list.
    Dim t As New Thread(AddressOf LoadInformation)
    t.Name = "TreeControl::LoadInformation_Async"
    t.Start()
  End Sub

  Private Sub LoadInformation()
    ' If the list is Nothing, nothing is loaded and FolderList stays unset.
    Dim s = SegmentFunctions.SipServerSegmentList
    Dim topLevelFolders As New Dictionary(Of Long, FolderPermissionViewModel)
    If s IsNot Nothing Then

      ' Dependency properties must be set on the UI thread; Invoke blocks the worker until this is
      ' done.
      Me.Dispatcher.Invoke(Sub() FolderList = New ObservableCollection(Of FolderPermissionViewModel)())

      For Each f In s.Values
        AddFolder(f, s, topLevelFolders)
      Next

      ' Roots are added to FolderList only after the whole tree has been linked.
      For Each f In topLevelFolders.Values
        Dispatcher.Invoke(Sub() Me.FolderList.Add(f))
      Next

      ' Runs on the UI thread because it reads the AvailableFolderIds dependency property.
      Me.Dispatcher.Invoke(Sub() SetAvailableFolders())

    End If
  End Sub


  ''' <summary>
  ''' Recursively builds a parent before its child. Example: segment B (Id 2, ParId 1) comes before
  ''' A (Id 1, ParId 0, where 0 is not in the list). B is created, A is built by recursion and
  ''' becomes a root, then B joins A.Children with Level = A.Level + 1. When A is met later, it is
  ''' skipped.
  ''' </summary>
  Private Sub AddFolder(f As SegmentModel, folders As Dictionary(Of Long, SegmentModel), topLevelFolders As Dictionary(Of Long, FolderPermissionViewModel))
    If Not _folderViewModels.ContainsKey(f.Id) Then

      ' Created through the dispatcher because the constructor reads GroupList, a dependency
      ' property.
      Me.Dispatcher.Invoke(Sub() _folderViewModels.Add(f.Id, New FolderPermissionViewModel(f, Me.GroupList)))

      If Not _folderViewModels.ContainsKey(f.ParId) Then
        If folders.ContainsKey(f.ParId) Then
          ' After this call, the parent and all its ancestors exist in the index.
          AddFolder(folders(f.ParId), folders, topLevelFolders) 'ElternOrdner
          _folderViewModels(f.ParId).Children.Add(_folderViewModels(f.Id))
          _folderViewModels(f.Id).Level = _folderViewModels(f.ParId).Level + 1
        Else
          ' A parent id that is absent from the segment list makes this folder a root.
          If Not topLevelFolders.ContainsKey(f.Id) Then
            topLevelFolders.Add(f.Id, _folderViewModels(f.Id))
          End If
        End If

      Else

        _folderViewModels(f.ParId).Children.Add(_folderViewModels(f.Id))
        _folderViewModels(f.Id).Level = _folderViewModels(f.ParId).Level + 1
      End If
    End If
  End Sub


  ''' <summary>
  ''' If AvailableFolderIds is Nothing, every row keeps its current visibility.
  ''' </summary>
  Private Sub SetAvailableFolders()
    If AvailableFolderIds IsNot Nothing Then


      ' Hides everything first, then reveals each listed folder and its ancestor chain.
      For Each fp In _folderViewModels.Values
        fp.Visible = Visibility.Collapsed
      Next

      For Each id In AvailableFolderIds
        If _folderViewModels.ContainsKey(id) Then
          ' Ids without a built row are ignored.
          _folderViewModels(id).Enabled = True
          _folderViewModels(id).Visible = Visibility.Visible
          Me.SetParentVisible(_folderViewModels(id))

        End If
      Next

    End If
  End Sub

  ''' <summary>
  ''' Walks up the ParentId chain until an id is not in the index.
  ''' </summary>
  Private Sub SetParentVisible(f As FolderPermissionViewModel)
    If _folderViewModels.ContainsKey(f.ParentId) Then
      _folderViewModels(f.ParentId).Visible = Visibility.Visible
      Me.SetParentVisible(_folderViewModels(f.ParentId))
    End If
  End Sub
End Class
End Namespace
