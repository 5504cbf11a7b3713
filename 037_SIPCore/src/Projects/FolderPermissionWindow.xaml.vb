' Dialog that holds a folder list and a group list and binds its own XAML to itself. It exposes
' the folders only as an id array, and the OK button just closes the window.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports SIP.Core.NetworkTree
Imports VelneZa.Projects

Namespace Projects
Public Class FolderPermissionWindow

  Private _availableFolders As List(Of FolderViewModel)
  Private _groups As ObservableCollection(Of GroupViewModel)

  Sub New(inAvailableFolders As List(Of FolderViewModel), inGroups As ObservableCollection(Of GroupViewModel))

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()


    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    _availableFolders = inAvailableFolders
    _groups = inGroups
    ' Set after the fields are filled, so the first binding read already sees both lists.
    Me.DataContext = Me
  End Sub

  ''' <summary>
  ''' Builds a new array on every read; a Nothing folder list yields an empty array, not Nothing.
  ''' </summary>
  Public ReadOnly Property AvailableFolderIds As Long()
    Get
      Dim ids = New List(Of Long)

      If _availableFolders IsNot Nothing Then
        For Each folder In _availableFolders
          ids.Add(folder.Id)
        Next
      End If

      Return ids.ToArray
    End Get
  End Property

  Public ReadOnly Property GroupList As ObservableCollection(Of GroupViewModel)
    Get
      Return _groups
    End Get
  End Property

  ''' <summary>
  ''' Closes the window without further processing.
  ''' </summary>
  Private Sub OK_Click(sender As Object, e As RoutedEventArgs)
    Me.Close()
  End Sub
End Class
End Namespace
