Imports VelneZa

''' <summary>The permissions of one object as 041's Permissions reads them into a PmsObject.</summary>
Public Class PermissionsTests
    <Fact>
    Public Sub NetworkPermissionIsTheOneOfTheAskedNetwork()
        Dim north As New Permissions.Network With {.ID = 1, .Name = "North"}
        Dim south As New Permissions.Network With {.ID = 2, .Name = "South"}
        Dim pms As New Permissions.PmsObject(7)
        ' ApplyPms takes three permission dictionaries keyed by id, and only the third, one
        ' permission per network, is filled here. GetNetworkPermission(2) returns south's 8, and
        ' network id 3 has no entry, so it gives 0.
        pms.ApplyPms(New Dictionary(Of Long, Permissions.Permission), New Dictionary(Of Long, Permissions.Permission),
                     New Dictionary(Of Long, Permissions.Permission) From {{1, pms.CreatePermission(north, 4)}, {2, pms.CreatePermission(south, 8)}})
        Assert.Equal(8L, pms.GetNetworkPermission(2))
        Assert.Equal(0L, pms.GetNetworkPermission(3))
    End Sub
End Class
