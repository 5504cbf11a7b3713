' Defines Link subclasses that each take a fresh key from LinkIndex.GetNew and carry one payload:
' a document id with flags, a bare document id, a sort column, an additional-field id, or a
' full-text section type. Also holds a view model wrapping a comment list and the window that
' binds to it.
Imports Common.Controls
Imports VelneZa.Application
Imports VelneZa.ImageService
Imports System.Collections.Generic
Imports VelneZa.Tasks
Imports VelneZa.Tasks.Items
Imports VelneZa.Tasks.Items.Model
Imports WPFCommon

Public Class DocIdLink
    Inherits Link

    ''' <summary>
    ''' The arguments come as IsLs then IsPdf, unlike the field order, so callers must pass them in
    ''' this order.
    ''' </summary>
    Sub New(ByVal inDocId As Integer, ByVal txt As String, ByVal inIsLs As Boolean, ByVal inIsPdf As Boolean, ByVal inIsDocLink As Boolean)
        MyBase.New(LinkIndex.GetNew, txt)
        mDocId = inDocId
        mIsPdf = inIsPdf
        mIsLs = inIsLs
        mIsDocLink = inIsDocLink
    End Sub
    Private mDocId As Integer = 0
    Public ReadOnly Property DocId() As Integer
        Get
            Return mDocId
        End Get
    End Property

    Private mIsLs As Boolean = False
    Public ReadOnly Property IsLs() As Boolean
        Get
            Return mIsLs
        End Get
    End Property

    Private mIsPdf As Boolean = False
    Public ReadOnly Property IsPdf() As Boolean
        Get
            Return mIsPdf
        End Get
    End Property

    Private mIsDocLink As Boolean = False
    Public ReadOnly Property IsDocLink() As Boolean
        Get
            Return mIsDocLink
        End Get
    End Property
End Class
Public Class MemStatLink
    Inherits Link

    Sub New(ByVal inDocId As Long)
        ' Has no display text, and unlike DocIdLink the id here is a Long.
        MyBase.New(LinkIndex.GetNew, "")
        mDocId = inDocId
    End Sub
    Private mDocId As Long = 0
    Public ReadOnly Property DocId() As Long
        Get
            Return mDocId
        End Get
    End Property

End Class
Public Class SortLink
    Inherits Link

    Sub New(ByVal sortId As Column, ByVal txt As String)
        ' Delegates with an empty tooltip.
        Me.New(sortId, txt, "")
    End Sub
    Sub New(ByVal sortId As Column, ByVal txt As String, ByVal inToolTip As String)
        MyBase.New(LinkIndex.GetNew, txt)
        Me.ToolTip = inToolTip
        mSortId = sortId
    End Sub
    ''' <summary>
    ''' Doc is only the field default; every constructor overwrites it.
    ''' </summary>
    Private mSortId As Column = Column.Doc
    Public ReadOnly Property Sort() As Column
        Get
            Return mSortId
        End Get
    End Property
End Class
Public Class AddFieldSortLink
    Inherits SortLink
    Public Property AddFieldId As Integer
    Public Sub New(fieldId As Integer, name As String)
        ' Sort is always Column.AddField here, so AddFieldId is what tells one added field's link
        ' from another.
        MyBase.New(Column.AddField, name)
        Me.AddFieldId = fieldId
    End Sub
End Class
Public Class SectionLink
    Inherits Link

    Sub New(ByVal t As FullTextType, ByVal txt As String)
        MyBase.New(LinkIndex.GetNew, txt)
        mType = t
    End Sub
    ''' <summary>
    ''' FullTextType.None is only the default; the constructor always replaces it.
    ''' </summary>
    Private mType As FullTextType = FullTextType.None
    Public ReadOnly Property Type() As FullTextType
        Get
            Return mType
        End Get
    End Property

End Class
Public Class TaskCommentHistoryViewModel
    Inherits BaseViewModel

    Private _comments As List(Of Comment)

    Public Sub New(inComments As List(Of Comment))
        ' Keeps the caller's list reference, so Comments returns that same instance and later
        ' changes to the list show through.
        _comments = inComments
    End Sub

    Public ReadOnly Property Comments As List(Of Comment)
        Get
            Return _comments
        End Get
    End Property

End Class
Partial Public Class TaskCommentHistoryWindow
    Inherits System.Windows.Window

    Public Sub New(inVM As TaskCommentHistoryViewModel)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Set after InitializeComponent so that the window's bindings resolve against the view
        ' model.
        DataContext = inVM
    End Sub

End Class
