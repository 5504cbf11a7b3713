' The window's view model holds the group picked in the window. It exposes that group's user id
' collection and a flag saying whether any group is selected.
Imports System.Collections.ObjectModel
Imports WPFCommon

Namespace NetworkGroups
Public Class NetworkGroupsWindowViewModel
    Inherits WPFCommon.BaseViewModel

#Region "Private Fields"
    Private _selectedGroup As NetworkGroupViewModel
#End Region

#Region "Properties"
   
    Public Property SelectedGroup As NetworkGroupViewModel
        Get
            Return _selectedGroup
        End Get
        Set(value As NetworkGroupViewModel)
            _selectedGroup = value
            ' CheckedUserIds and GroupIsSelected are derived from SelectedGroup, so their changes
            ' are raised along with it.
            MyBase.OnPropertiesChanged({"SelectedGroup", "CheckedUserIds", "GroupIsSelected"})
        End Set
    End Property

    Public ReadOnly Property CheckedUserIds As ObservableCollection(Of Long)
        Get
            If Me.SelectedGroup Is Nothing Then Return Nothing
            ' The getter returns the selected group's own collection, so edits bound to it change
            ' that group view model's ids directly.
            Return Me.SelectedGroup.CheckedUserIds
        End Get
    End Property

    Public ReadOnly Property GroupIsSelected As Boolean
        Get
            If Me.SelectedGroup IsNot Nothing Then Return True
            Return False
        End Get
    End Property

#End Region

End Class
End Namespace
