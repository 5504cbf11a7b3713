' Module-wide state for the citation tree: the DiagLst builder cache keyed by member id, a server
' connection, the tree form, layout and last member id, plus localized text lookup.
Imports LngSelect

Module Glob7
    Public Enum statusFilter As Integer
        read = 1
        notrel = 2
        unread = 4
        readunread = 8
        readnotrel = 16
        notrelunread = 32
        readnotrealunread = 64
    End Enum

    Public DiagLst As New Dictionary(Of Long, TreeBuilder)
    Public svrConn As New VelneZa.Server
    Public frm As New frmShwTree      'shows the diagrams
    Public treeLayout As Long
    Public lastActiveMemId As Long

    Public ReadOnly Property Language(id As Integer) As String
        Get
            Return LocalisationDb.GetLng(id)
        End Get
    End Property
End Module
