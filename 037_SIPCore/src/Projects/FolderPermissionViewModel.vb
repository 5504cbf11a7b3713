' Wraps one folder model as a row of the permission tree, with one FolderPermissionGroup per group
' it was given. A private expanded flag drives every expand, collapse and children visibility
' value the view binds to. ToggleExpandedCommand flips that flag and announces all three dependent
' properties, so the row's buttons and child list switch together.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports SIP.Core.NetworkTree
Imports VelneZa
Imports VelneZa.Projects
Imports WPFCommon
Namespace Projects
Public Class FolderPermissionViewModel
  Inherits FolderViewModel

  ''' <summary>
  ''' Starts false, so a new row shows its children collapsed.
  ''' </summary>
  Private _isExpanded As Boolean = False
  Private _enabled As Boolean = False

  ''' <summary>
  ''' Filled once in the constructor from the groups present at that moment.
  ''' </summary>
  Private _folderGroups As ThreadsafeObservableCollection(Of FolderPermissionGroup)
  Private _groups As ObservableCollection(Of GroupViewModel)

  Sub New(inModel As SegmentModel, inGroups As ObservableCollection(Of GroupViewModel))
    MyBase.New(inModel)
    Me._groups = inGroups
    _folderGroups = New ThreadsafeObservableCollection(Of FolderPermissionGroup)

    ' Each entry pairs this folder's model Id with one group.
    For Each g As GroupViewModel In inGroups
      _folderGroups.Add(New FolderPermissionGroup(Me._model.Id, g))
    Next


  End Sub

  ''' <summary>
  ''' Hidden rather than Collapsed for a childless folder, so the button still reserves its layout
  ''' space.
  ''' </summary>
  Public ReadOnly Property ExpandFolderVisibility As Visibility
    Get
      If Me.HasChildren = False Then
        Return Visibility.Hidden
      ElseIf _isExpanded = True Then
        Return Visibility.Collapsed
      Else
        Return Visibility.Visible
      End If
    End Get
  End Property

  ''' <summary>
  ''' Mirrors ExpandFolderVisibility, so at most one of the two buttons is visible at a time.
  ''' </summary>
  Public ReadOnly Property ReduceFolderVisibility As Visibility
    Get
      If Me.HasChildren = False Then
        Return Visibility.Collapsed
      ElseIf _isExpanded = True Then
        Return Visibility.Visible
      Else
        Return Visibility.Collapsed
      End If
    End Get
  End Property


  Public ReadOnly Property GroupList As ThreadsafeObservableCollection(Of FolderPermissionGroup)
    Get
      Return _folderGroups
    End Get
  End Property


  ''' <summary>
  ''' The left margin is minus ten per level; for example Level 3 gives Thickness(-30, 0, 0, 0), and
  ''' Level 0 or below gives zero.
  ''' </summary>
  Public ReadOnly Property GroupMargin As Thickness
    Get
      If Me.Level > 0 Then
        Return New Thickness(Me.Level * -10, 0, 0, 0)
      Else
        Return New Thickness(0, 0, 0, 0)
      End If
    End Get
  End Property

  ''' <summary>
  ''' Depends only on the expanded flag, not on HasChildren.
  ''' </summary>
  Public ReadOnly Property ChildrenVisibility As Visibility
    Get
      If _isExpanded = True Then
        Return Visibility.Visible
      Else
        Return Visibility.Collapsed
      End If
    End Get
  End Property

  Public Property Enabled As Boolean
    Get
      Return _enabled
    End Get
    Set(value As Boolean)
      _enabled = value
      MyBase.OnPropertiesChanged("Enabled")
    End Set
  End Property


  Public Property ToggleExpandedCommand As RelayCommand = New RelayCommand(Sub() ToggleExpanded())

  Private Sub ToggleExpanded()
    _isExpanded = Not _isExpanded

    ' All three visibilities derive from _isExpanded, so each must be announced or bound views
    ' keep their old values.
    MyBase.OnPropertiesChanged("ExpandFolderVisibility", "ReduceFolderVisibility", "ChildrenVisibility")
  End Sub

End Class
End Namespace
