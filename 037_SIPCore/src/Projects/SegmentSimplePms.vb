Imports VelneZa

Namespace Projects
''' <summary>
''' One choice of the simple folder permission of a group: one permission for all the project's
''' folders.
''' </summary>
Public Class SegmentSimplePms
    Public ReadOnly Property Type As SegmentPermissionType
    Public ReadOnly Property Text As String

    Public Sub New(ByVal inType As SegmentPermissionType, ByVal inText As String)
        Type = inType
        Text = inText
    End Sub

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class

''' <summary>
''' The choice that stands for permissions set per folder (FolderPermissionWindow).
''' </summary>
Public Class SgtDetailsPmsItem
    Inherits SegmentSimplePms

    Public Sub New()
        MyBase.New(SegmentPermissionType.None, "Details...")
    End Sub
End Class

''' <summary>
''' The simple permissions a group can get, then the details item.
''' </summary>
Public Class SegmentSimplePmsList
    Inherits WPFCommon.ThreadsafeObservableCollection(Of SegmentSimplePms)

    Private ReadOnly _details As New SgtDetailsPmsItem

    Public Sub New()
        Add(New SegmentSimplePms(SegmentPermissionType.None, "None"))
        Add(New SegmentSimplePms(SegmentPermissionType.Read, "Read"))
        Add(New SegmentSimplePms(SegmentPermissionType.Assign, "Assign"))
        Add(New SegmentSimplePms(SegmentPermissionType.Write, "Write"))
        Add(New SegmentSimplePms(SegmentPermissionType.Admin, "Admin"))
        Add(_details)
    End Sub

    Public Function GetFromType(ByVal type As SegmentPermissionType) As SegmentSimplePms
        Return Me.FirstOrDefault(Function(p) Not TypeOf p Is SgtDetailsPmsItem AndAlso p.Type = type)
    End Function

    Public Function GetDetailsItem() As SegmentSimplePms
        Return _details
    End Function
End Class
End Namespace
