Imports System.Collections.ObjectModel
Imports System.Windows
Imports VelneZa

Namespace NetworkTree
''' <summary>
''' One folder of the network tree around its SegmentModel: name, description, parent, level and the
''' sub folders a tree view shows below it.
''' </summary>
Public Class FolderViewModel
    Inherits WPFCommon.BaseViewModel

    ''' <summary>
    ''' Id, ParentId, Name and Text all read straight through this model, so they always show its
    ''' current values, but none of them raises a change notification.
    ''' </summary>
    Protected _model As SegmentModel
    ''' <summary>
    ''' Nothing in this class fills the list; whoever builds the tree adds the children, and a bound
    ''' tree view sees each add and remove.
    ''' </summary>
    Private ReadOnly _children As New ObservableCollection(Of FolderViewModel)
    Private _level As Integer = 0
    Private _visible As Visibility = Visibility.Visible

    ''' <summary>
    ''' inModel must not be Nothing, because every model-backed property dereferences it on each
    ''' read.
    ''' </summary>
    Public Sub New(ByVal inModel As SegmentModel)
        _model = inModel
    End Sub

    Public ReadOnly Property Model As SegmentModel
        Get
            Return _model
        End Get
    End Property

    Public ReadOnly Property Id As Long
        Get
            Return _model.Id
        End Get
    End Property

    Public ReadOnly Property ParentId As Long
        Get
            Return _model.ParId
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return _model.Name
        End Get
    End Property

    Public ReadOnly Property Text As String
        Get
            Return _model.Description
        End Get
    End Property

    Public ReadOnly Property Children As ObservableCollection(Of FolderViewModel)
        Get
            Return _children
        End Get
    End Property

    ''' <summary>
    ''' HasChildren is computed on each read, and no change is raised for it when Children changes.
    ''' </summary>
    Public ReadOnly Property HasChildren As Boolean
        Get
            Return _children.Count > 0
        End Get
    End Property

    ''' <summary>Depth in the tree: 0 for a top folder, its parent's level + 1 below.</summary>
    Public Property Level As Integer
        Get
            Return _level
        End Get
        Set(ByVal value As Integer)
            ' Only Level and Visible notify bindings, so these two are the values a view can
            ' restyle live.
            _level = value
            OnPropertyChanged("Level")
        End Set
    End Property

    Public Property Visible As Visibility
        Get
            Return _visible
        End Get
        Set(ByVal value As Visibility)
            _visible = value
            OnPropertyChanged("Visible")
        End Set
    End Property

    ''' <summary>
    ''' A control that shows the item without a template lists the folder by its name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
End Namespace
