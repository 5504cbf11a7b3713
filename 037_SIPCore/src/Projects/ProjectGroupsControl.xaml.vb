' Shows a group list with selection, delete, add and a text filter. Any change to SelectedGroup
' goes through AdjustSelectedGroup to SetGroupSelected, which leaves only the new group with
' Selected true. The filter sets each group's Visibility and drops the selection if the selected
' group becomes hidden.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports VelneZa.Projects
Imports WPFCommon

Namespace Projects
Public Class ProjectGroupsControl
  Inherits UserControl

  Public Shared ReadOnly GroupsProperty As DependencyProperty = DependencyProperty.Register("Groups", GetType(ObservableCollection(Of GroupViewModel)), GetType(ProjectGroupsControl))

  ''' <summary>
  ''' The change callback runs for every new value of SelectedGroup, including Nothing.
  ''' </summary>
  Public Shared ReadOnly SelectedGroupProperty As DependencyProperty = DependencyProperty.Register("SelectedGroup", GetType(GroupViewModel), GetType(ProjectGroupsControl), New FrameworkPropertyMetadata(AddressOf AdjustSelectedGroup))

  ''' <summary>
  ''' The command parameter is the group to select.
  ''' </summary>
  Public Property SetGroupSelectedCommand As RelayCommand2 = New RelayCommand2(AddressOf SetGroupSelected)

  Public Property DeleteGroupCommand As RelayCommand2 = New RelayCommand2(AddressOf DeleteGroup)

  Public Property AddNewGroupCommand As RelayCommand = New RelayCommand(Sub() AddNewGroup())


  Sub New()
    ' Dieser Aufruf ist für Designer erforderlich.
    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
  End Sub

  Public Property Groups As ObservableCollection(Of GroupViewModel)
    Get
      Return GetValue(GroupsProperty)
    End Get
    Set(value As ObservableCollection(Of GroupViewModel))
      SetValue(GroupsProperty, value)
    End Set
  End Property

  Public Property SelectedGroup As GroupViewModel
    Get
      Return GetValue(SelectedGroupProperty)
    End Get
    Set(value As GroupViewModel)
      SetValue(SelectedGroupProperty, value)
    End Set
  End Property

  Private Shared Sub AdjustSelectedGroup(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
    TryCast(source, ProjectGroupsControl).SetGroupSelected(e.NewValue)

  End Sub


  ''' <summary>
  ''' Setting SelectedGroup again to the same value does not raise the change callback, so this does
  ''' not loop. A Nothing argument changes no Selected flag.
  ''' </summary>
  Private Sub SetGroupSelected(inGroup As Object)
    If inGroup IsNot Nothing Then
      Dim g = DirectCast(inGroup, GroupViewModel)

      For Each gr In Groups
        gr.Selected = False
      Next

      g.Selected = True

      Me.SelectedGroup = g
    End If
  End Sub

  Private Sub DeleteGroup(inGroup As Object)
    Dim g = DirectCast(inGroup, GroupViewModel)

    ' Clears the selection before removal; g keeps its own Selected flag because SetGroupSelected
    ' ignores Nothing.
    If Me.SelectedGroup Is g Then
      Me.SelectedGroup = Nothing
    End If

    Me.Groups.Remove(g)
  End Sub

  Private Sub AddNewGroup()
    ' InputBox returns an empty string on Cancel, so Cancel and an empty name both add nothing.
    Dim groupName = InputBox("Bitte Namen eingeben:", "Neue Gruppe")

    If groupName.Length > 0 Then
      Groups.Add(New GroupViewModel(GroupViewModel.GetNextGrpId(), groupName, 0))
    End If
  End Sub

  Private _filterText As String

  ''' <summary>
  ''' Every assignment reapplies the filter immediately.
  ''' </summary>
  Public Property FilterText As String
    Get
      Return _filterText
    End Get
    Set(value As String)
      _filterText = value
      ApplyFilter()
    End Set
  End Property


  Private Sub ApplyFilter()
    ' An empty filter shows all groups and keeps the selection.
    If String.IsNullOrEmpty(FilterText) Then
      For Each grp In Me.Groups
        grp.Visibility = Visibility.Visible
      Next
    Else
      For Each grp In Me.Groups
        ' Case-insensitive substring match; for example, "ad" matches both "Admins" and "Road".
        If grp.Name.ToLower.Contains(FilterText.ToLower) Then
          grp.Visibility = Visibility.Visible
        Else
          grp.Visibility = Visibility.Collapsed
        End If
      Next

      ' A hidden group is deselected so that no invisible group stays selected.
      If Me.SelectedGroup IsNot Nothing AndAlso Me.SelectedGroup.Visibility = Visibility.Collapsed Then
        Me.SelectedGroup.Selected = False
        Me.SelectedGroup = Nothing
      End If
    End If
  End Sub

End Class
End Namespace
