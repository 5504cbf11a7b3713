' A WPF user control lists every network group returned by the manager as NetworkGroupViewModel
' items. It lets the host check groups, pick one selected group and filter the list by name.
' Checked ids go out through the CheckedGroupIds dependency property, and a newly assigned
' collection comes back in to reset each item's IsChecked. Selection runs both ways through
' SelectedGroup: the command and outside assignments both end in SetSelection, which leaves at
' most one item with IsSelected true. FilterText drives ApplyFilter, which hides groups that do
' not match and drops the selection if the selected group becomes hidden.
Imports System.Collections.ObjectModel
Imports WPFCommon
Imports System.ComponentModel
Imports System.Windows

Namespace NetworkGroups
''' <summary>
''' Interaction logic for NetworkGroupOverviewControl.xaml
''' </summary>
Public Class NetworkGroupOverviewControl

    ''' <summary>
    ''' Both commands receive the bound item as an Object, and the handlers cast it to
    ''' NetworkGroupViewModel, so the command parameter must be one.
    ''' </summary>
    Public Property SetCheckBoxCommand As RelayCommand2 = New RelayCommand2(AddressOf SetCheckBox)
    Public Property SetSelectionCommand As RelayCommand2 = New RelayCommand2(AddressOf SetSelection)

    Public Sub New()

        Me.InitializeComponent()

        ' In the designer the constructor stops here, so NetworkGroups stays Nothing and the
        ' manager is never queried.
        If DesignerProperties.GetIsInDesignMode(Me) Then Exit Sub

        ' The list is filled only here, from a single GetAllNetworkGroups call, with each model
        ' wrapped in a new view model whose IsChecked and IsSelected start false.
        Me.NetworkGroups = New ObservableCollection(Of NetworkGroupViewModel)

        Dim lNetworkGroups As List(Of VelneZa.NetworkGroups.Model) = VelneZa.NetworkGroups.Manager.GetAllNetworkGroups

        For Each lNetworkGroup As VelneZa.NetworkGroups.Model In lNetworkGroups
            Me.NetworkGroups.Add(New NetworkGroupViewModel(lNetworkGroup))
        Next
    End Sub

#Region "Dependecy Properties"
    Public Shared ReadOnly NetworkGroupsProperty As DependencyProperty = _
                DependencyProperty.Register("NetworkGroups", GetType(ObservableCollection(Of NetworkGroupViewModel)),
                                             GetType(NetworkGroupOverviewControl))
    Public Property NetworkGroups As ObservableCollection(Of NetworkGroupViewModel)
        Get
            Return CType(GetValue(NetworkGroupsProperty), ObservableCollection(Of NetworkGroupViewModel))
        End Get
        Set(value As ObservableCollection(Of NetworkGroupViewModel))
            SetValue(NetworkGroupsProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' AdjustCheckedGroupIds runs only when a different collection is assigned, not when ids are
    ''' added to or removed from the current one.
    ''' </summary>
    Public Shared ReadOnly CheckedGroupIdsProperty As DependencyProperty = _
        DependencyProperty.Register("CheckedGroupIds", GetType(ObservableCollection(Of Long)), _
                                    GetType(NetworkGroupOverviewControl), _
                                    New FrameworkPropertyMetadata(AddressOf AdjustCheckedGroupIds))

    Public Property CheckedGroupIds As ObservableCollection(Of Long)
        Get
            Return CType(GetValue(CheckedGroupIdsProperty), ObservableCollection(Of Long))
        End Get
        Set(value As ObservableCollection(Of Long))
            SetValue(CheckedGroupIdsProperty, value)
        End Set
    End Property

    Public Shared ReadOnly DisplayFilterProperty As DependencyProperty = _
        DependencyProperty.Register("DisplayFilter", GetType(Boolean), GetType(NetworkGroupOverviewControl))

    Public Property DisplayFilter As Boolean
        Get
            Return CBool(GetValue(DisplayFilterProperty))
        End Get
        Set(value As Boolean)
            SetValue(DisplayFilterProperty, value)
        End Set
    End Property

    Public Shared ReadOnly DisplayCheckBoxProperty As DependencyProperty = _
     DependencyProperty.Register("DisplayCheckBox", GetType(Boolean), GetType(NetworkGroupOverviewControl))

    Public Property DisplayCheckBox As Boolean
        Get
            Return CBool(GetValue(DisplayCheckBoxProperty))
        End Get
        Set(value As Boolean)
            SetValue(DisplayCheckBoxProperty, value)
        End Set
    End Property

    Public Shared ReadOnly DisplaySelectionProperty As DependencyProperty = _
     DependencyProperty.Register("DisplaySelection", GetType(Boolean), GetType(NetworkGroupOverviewControl))

    Public Property DisplaySelection As Boolean
        Get
            Return CBool(GetValue(DisplaySelectionProperty))
        End Get
        Set(value As Boolean)
            SetValue(DisplaySelectionProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' AdjustSelectedGroup routes outside assignments through SetSelection, so the items' highlight
    ''' flags follow this property.
    ''' </summary>
    Public Shared ReadOnly SelectedGroupProperty As DependencyProperty = _
        DependencyProperty.Register("SelectedGroup", GetType(NetworkGroupViewModel),
                                    GetType(NetworkGroupOverviewControl),
                                    New FrameworkPropertyMetadata(AddressOf AdjustSelectedGroup))

    Public Property SelectedGroup As NetworkGroupViewModel
        Get
            Return CType(GetValue(SelectedGroupProperty), NetworkGroupViewModel)
        End Get
        Set(value As NetworkGroupViewModel)
            SetValue(SelectedGroupProperty, value)
        End Set

    End Property


    Public Shared ReadOnly DisplayEditIconProperty As DependencyProperty = _
      DependencyProperty.Register("DisplayEditIcon", GetType(Boolean), GetType(NetworkGroupOverviewControl))

    Public Property DisplayEditIcon As Boolean
        Get
            Return CBool(GetValue(DisplayEditIconProperty))
        End Get
        Set(value As Boolean)
            SetValue(DisplayEditIconProperty, value)
        End Set
    End Property

    Public Shared ReadOnly DisplayDeleteIconProperty As DependencyProperty = _
     DependencyProperty.Register("DisplayDeleteIcon", GetType(Boolean), GetType(NetworkGroupOverviewControl))

    Public Property DisplayDeleteIcon As Boolean
        Get
            Return CBool(GetValue(DisplayDeleteIconProperty))
        End Get
        Set(value As Boolean)
            SetValue(DisplayDeleteIconProperty, value)
        End Set
    End Property


    Public Shared ReadOnly DisplayCreateGroupProperty As DependencyProperty = _
     DependencyProperty.Register("DisplayCreateGroup", GetType(Boolean), GetType(NetworkGroupOverviewControl))

    Public Property DisplayCreateGroup As Boolean
        Get
            Return CBool(GetValue(DisplayCreateGroupProperty))
        End Get
        Set(value As Boolean)
            SetValue(DisplayCreateGroupProperty, value)
        End Set
    End Property

#End Region

#Region "Öffentliche Properties"
    Private _filterText As String
    ''' <summary>
    ''' This is a plain CLR property, so every assignment, even of the same text, reruns ApplyFilter
    ''' over all groups.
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

    ''' <summary>
    ''' This getter maps DisplayFilter to Visible or Collapsed, and the other Visibility getters
    ''' below do the same for their own flags.
    ''' </summary>
    Public ReadOnly Property FilterVisibility As Visibility
        Get
            If Me.DisplayFilter Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    Public ReadOnly Property CheckBoxVisibility As Visibility
        Get
            If Me.DisplayCheckBox Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    Public ReadOnly Property EditIconVisibility As Visibility
        Get
            If Me.DisplayEditIcon Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    Public ReadOnly Property DeleteIconVisibility As Visibility
        Get
            If Me.DisplayDeleteIcon Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    Public ReadOnly Property CreateGroupVisibility As Visibility
        Get
            If Me.DisplayCreateGroup Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

#End Region

#Region "Private Methods"
    Private Sub SetCheckBox(group As Object)
        ' The missing collection is created first because assigning it fires
        ' AdjustCheckedGroupIds, which clears every IsChecked; if it came after the toggle, the
        ' new state would be wiped.
        If Me.CheckedGroupIds Is Nothing Then
            CheckedGroupIds = New ObservableCollection(Of Long)
        End If

        Dim lNetworkGroup As NetworkGroupViewModel = CType(group, NetworkGroupViewModel)
        ' After the toggle the id list is brought in line, with the Contains guards keeping each
        ' id at most once and skipping removal of an absent id.
        lNetworkGroup.IsChecked = Not lNetworkGroup.IsChecked

        If lNetworkGroup.IsChecked Then
            If Not Me.CheckedGroupIds.Contains(lNetworkGroup.Id) Then Me.CheckedGroupIds.Add(lNetworkGroup.Id)
        Else
            If Me.CheckedGroupIds.Contains(lNetworkGroup.Id) Then Me.CheckedGroupIds.Remove(lNetworkGroup.Id)
            
        End If
    End Sub

    Private Shared Sub AdjustSelectedGroup(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' WPF calls this only when the new value differs from the old one, so SetSelection
        ' assigning the same item back to SelectedGroup does not recurse.
        TryCast(source, NetworkGroupOverviewControl).SetSelection(e.NewValue)
    End Sub
    ''' <summary>
    ''' Checks retrieved group and set sider IsSelected Flag to true
    ''' </summary>
    ''' <param name="group">The group to be selected represented by an NetworkGroupViewModel</param>
    ''' <remarks>This method sets all groups IsSelected Flag to false then selects given group, then the set property SelectedGroup is set to given group.
    ''' In addition The Property SelectedGroup is also used in view To bind to Background Color</remarks>
    Private Sub SetSelection(group As Object)
        ' With DisplaySelection off, no item flags change, though an outside assignment has still
        ' stored its value in SelectedGroup.
        If Not DisplaySelection Then Exit Sub
        ' A Nothing group changes no flags; when ApplyFilter clears the selection, the hidden item
        ' was already deselected by its Visibility setter.
        If group Is Nothing Then Exit Sub

        Dim lNetworkGroup As NetworkGroupViewModel = CType(group, NetworkGroupViewModel)

        ' Every item is cleared first, so only the given group ends up selected.
        For Each lGroup In Me.NetworkGroups
            lGroup.IsSelected = False
        Next

        lNetworkGroup.IsSelected = True

        SelectedGroup = lNetworkGroup

    End Sub

    Private Shared Sub AdjustCheckedGroupIds(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' CType lets a Nothing value through, and UpdateCheckedGroupIds then only clears the
        ' flags.
        TryCast(source, NetworkGroupOverviewControl).UpdateCheckedGroupIds(CType(e.NewValue, ObservableCollection(Of Long)))
    End Sub

    Private Sub UpdateCheckedGroupIds(value As ObservableCollection(Of Long))
        ' Every item is reset before the ids are applied, so groups whose ids are absent end up
        ' unchecked.
        For Each lGroup In Me.NetworkGroups
            lGroup.IsChecked = False
        Next

        If value Is Nothing Then Exit Sub

        ' Each id is compared with every group's Id, so ids without a matching group are ignored
        ' and duplicates just set the same flag again; for example, ids {3, 7} over groups 3 and 5
        ' check only group 3.
        For Each selectedGroupId In value
            For Each lGroup In Me.NetworkGroups
                If lGroup.Id = selectedGroupId Then lGroup.IsChecked = True
            Next
        Next
    End Sub

    Private Sub ApplyFilter()
        ' Empty or Nothing text shows every group and leaves the selection as it is.
        If String.IsNullOrEmpty(Me.FilterText) Then
            For Each lGroup In Me.NetworkGroups
                lGroup.Visibility = Visibility.Visible
            Next

        Else
            For Each lgroup In Me.NetworkGroups
                ' The match is a case-insensitive substring test using ToLower, so the text "net"
                ' keeps "Main Network" visible and collapses "Office".
                If lgroup.Name.ToLower.Contains(Me.FilterText.ToLower) Then
                    lgroup.Visibility = Visibility.Visible
                Else
                    lgroup.Visibility = Visibility.Collapsed
                End If
            Next

            ' The Visibility setter already cleared the hidden item's IsSelected, and this step
            ' also empties SelectedGroup so the host sees no selection.
            If Me.SelectedGroup IsNot Nothing Then
                If Me.SelectedGroup.Visibility = Visibility.Collapsed Then
                    Me.SelectedGroup = Nothing
                End If
            End If
        End If

    End Sub

#End Region
End Class
End Namespace
