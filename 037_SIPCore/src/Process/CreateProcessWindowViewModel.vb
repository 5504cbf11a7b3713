' A dialog view model supplies a process name, a list of selected user ids and an OK-enabled flag.
' It starts empty, or from an existing process whose name and admin ids are copied in.
Imports System.Collections.ObjectModel
Imports WPFCommon

Namespace Process
Public Class CreateProcessWindowViewModel
    Inherits BaseViewModel

#Region "Private Fields"
    Private _process As ProcessViewModel
    Private _name As String
    Private _selectedUserIds As ObservableCollection(Of Long)
#End Region

#Region "Construction"

    Public Sub New()
        _selectedUserIds = New ObservableCollection(Of Long)
    End Sub

    Public Sub New(inProcess As ProcessViewModel)
        ' Chaining to the parameterless constructor creates _selectedUserIds before the admin ids
        ' are copied into it, and the copy keeps dialog edits away from the process's
        ' AdminUserIds.
        Me.New()
        Me._process = inProcess
        Me._name = Me._process.Name
        For Each lUserId In Me._process.AdminUserIds
            Me._selectedUserIds.Add(lUserId)
        Next
    End Sub

#End Region

#Region "Properties"
    Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
            ' OkEnabled is derived from Name, so both are raised together.
            MyBase.OnPropertiesChanged({"Name", "OkEnabled"})
        End Set
    End Property

    ReadOnly Property SelectedUserIds As ObservableCollection(Of Long)
        Get
            Return _selectedUserIds
        End Get
    End Property

    ReadOnly Property OkEnabled As Boolean
        Get
            ' Any non-empty name enables OK, including one made only of spaces.
            Return (Not String.IsNullOrEmpty(Me.Name))
        End Get
    End Property

#End Region

End Class
End Namespace
