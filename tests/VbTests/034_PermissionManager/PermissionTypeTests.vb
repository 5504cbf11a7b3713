Imports PermissionManager

Public Class PermissionTypeTests
    <Fact>
    Public Sub HasPmsChecksMaskBitsOrRankWhenIncremental()
        ' The test expects a PermissionType built with False to pass only when its mask bits are
        ' set: 6 (110) lies within 7 (111) but not within 8 (1000).
        Dim exact As New PermissionType(6, "write", False)
        Assert.True(exact.HasPms(7))
        Assert.False(exact.HasPms(8))
        ' Built without the flag, the type compares by rank instead, so the test expects 4 to pass
        ' at 8 and fail at 3.
        Dim ranked As New PermissionType(4, "read")
        Assert.True(ranked.HasPms(8))
        Assert.False(ranked.HasPms(3))
    End Sub
End Class
