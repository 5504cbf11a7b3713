Module Glob
Public svrConn As New Server 'Sollte dann auch von einem anderem Modul erreichbar sein
Public user As IxsaLix.Types.User 'Sollte dann auch von einem anderem Modul erreichbar sein
Public treeLayout, lastActiveMemId As Int64
''' <summary>
''' Holds one TreeBuilder per memId; Itf reuses an entry rather than adding a second one.
''' </summary>
Public DiagLst As New Dictionary(Of Int64, TreeBuilder) 'Speichert die aufgerufenen Tabs mit ihren Id' und ihren TreeBuilder
''' <summary>
''' Each value is a distinct power of two.
''' </summary>
Public Enum statusFilter
    read = 1
    notrel = 2
    unread = 4
    readunread = 8
    readnotrel = 16
    notrelunread = 32
    readnotrealunread = 64
End Enum
Public frm As New frmShwTree
Public ReadOnly Property Language(ByVal id As Integer) As String
    Get
        Return LngSelect.LocalisationDb.GetLng(id)
    End Get
End Property

End Module
