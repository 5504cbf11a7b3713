' One network group model is wrapped for the overview list, exposing its Id and Name along with UI
' state: checked, selected, shown or hidden, and a highlight brush. Setting Visibility to
' Collapsed also deselects the item. IsSelected raises the change for BackgroundBrush as well, so
' the highlight follows selection.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Media
Imports WPFCommon

Namespace NetworkGroups
Public Class NetworkGroupViewModel
    Inherits WPFCommon.BaseViewModel

#Region "Private Fields"
    Private _model As VelneZa.NetworkGroups.Model
    Private _isChecked As Boolean = False
    Private _isSelected As Boolean = False
    ''' <summary>
    ''' The field keeps the enum default, Visibility.Visible, so new items start shown.
    ''' </summary>
    Private _visibility As Visibility
    Private _checkedUserIds As ObservableCollection(Of Long)
#End Region

#Region "Construction"
    Public Sub New(model As VelneZa.NetworkGroups.Model)
        _model = model
        ' The user ids are copied into a new collection, so adding or removing ids here leaves the
        ' model's Users list unchanged.
        _checkedUserIds = New ObservableCollection(Of Long)
        For Each lUserId In _model.Users
            _checkedUserIds.Add(lUserId)
        Next
    End Sub

#End Region

#Region "Properties"
    Public Property IsChecked As Boolean
        Get
            Return _isChecked
        End Get
        Set(value As Boolean)
            _isChecked = value
            MyBase.OnPropertyChanged("IsChecked")
        End Set
    End Property

    Public Property IsSelected As Boolean
        Get
            Return _isSelected
        End Get
        Set(value As Boolean)
            _isSelected = value

            ' BackgroundBrush is derived from IsSelected, so both names are raised together.
            MyBase.OnPropertiesChanged({"IsSelected", "BackgroundBrush"})
        End Set
    End Property

    Public Property Visibility As Visibility
        Get
            Return _visibility
        End Get
        Set(value As Visibility)
            _visibility = value

            ' Hiding an item clears its selection, and showing it again does not restore that
            ' selection.
            If _visibility = visibility.Collapsed Then
                Me.IsSelected = False
            End If
            MyBase.OnPropertyChanged("Visibility")
        End Set
    End Property

    Public ReadOnly Property Name As String
        Get
            Return _model.Name
        End Get
    End Property

    Public ReadOnly Property CheckedUserIds As ObservableCollection(Of Long)
        Get
            Return _checkedUserIds
        End Get
    End Property

    Public ReadOnly Property Id As Long
        Get
            Return _model.Id
        End Get
    End Property

    Public ReadOnly Property BackgroundBrush As SolidColorBrush
        Get
            ' Selected items get LightBlue and all others Transparent.
            If Me.IsSelected Then
                Return Brushes.LightBlue
            Else
                Return Brushes.Transparent
            End If
        End Get
    End Property

#End Region

End Class
End Namespace
