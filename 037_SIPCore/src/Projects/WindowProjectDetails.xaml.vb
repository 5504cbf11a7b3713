Imports System.Windows
Imports System.Windows.Controls
Imports SIP.Core.NetworkTree

Namespace Projects
''' <summary>
''' Dialog for a new project (no model) or an edited one; the caller reads the entries from the
''' DataContext (ProjectDetailsViewModel) after ShowDialog returned True. The folders of the project
''' are chosen from the network's folders.
''' </summary>
Public Class WindowProjectDetails
    Private ReadOnly _availableFolders As New List(Of FolderViewModel)

    Public Sub New()
        Me.New(Nothing)
    End Sub

    Public Sub New(ByVal inProject As VelneZa.Projects.Model)
        Dim vm As New ProjectDetailsViewModel(inProject)
        Dim folders = VelneZa.SegmentFunctions.SipServerSegmentList
        If folders IsNot Nothing Then
            For Each f In folders.Values
                _availableFolders.Add(New FolderViewModel(f))
            Next
        End If
        Dim preselected = vm.PreSelectedFolderIds
        If preselected IsNot Nothing Then
            vm.SelectedFolders = _availableFolders.Where(Function(f) preselected.Contains(f.Id)).ToList
        End If
        DataContext = vm
        InitializeComponent()
        Me.Icon = WPFCommon.ImageConverter.ConvertImgToImageSource(My.Resources.gear)
        If vm.SelectedFolders IsNot Nothing Then
            For Each f In vm.SelectedFolders
                lstFolders.SelectedItems.Add(f)
            Next
        End If
    End Sub

    Public ReadOnly Property AvailableFolders As List(Of FolderViewModel)
        Get
            Return _availableFolders
        End Get
    End Property

    Private Sub Folders_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        DirectCast(DataContext, ProjectDetailsViewModel).SelectedFolders = lstFolders.SelectedItems.Cast(Of FolderViewModel).ToList
    End Sub

    Private Sub Ok_Click(sender As Object, e As RoutedEventArgs)
        ' The groups' choices go into their models before the caller reads Groups.
        DirectCast(DataContext, ProjectDetailsViewModel).Finish()
        DialogResult = True
    End Sub
End Class
End Namespace
