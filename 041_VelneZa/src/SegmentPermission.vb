''' <summary>
''' Plain data holder that pairs SgtId and GrpId with a SegmentPermissionType in Pms. ViewerPms is
''' set only by the four-argument constructor and otherwise keeps its default of 0.
''' </summary>
Public Class SegmentPermission
    Public SgtId As Long = 0
    Public GrpId As Long = 0
    Public Pms As SegmentPermissionType = SegmentPermissionType.None
    Public ViewerPms As Long = 0

    Public Sub New(inSgtId As Long, inGrpId As Long, inPms As SegmentPermissionType)
        SgtId = inSgtId
        GrpId = inGrpId
        Pms = inPms
    End Sub

    Public Sub New(inSgtId As Long, inGrpId As Long, inPms As SegmentPermissionType, inViewer As Long)
        SgtId = inSgtId
        GrpId = inGrpId
        Pms = inPms
        ViewerPms = inViewer
    End Sub

End Class
