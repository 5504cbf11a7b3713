''' <summary>
''' Shares global instances, including the segment tree, and exposes localized strings looked up by
''' numeric id.
''' </summary>
Module GlobModule
    Public Glob As New GlobalDeclarations
    Public Glob4 As New GlobalDeclarations4
    Public WithEvents GlobSegmentTree As New SegmentTree
End Module


Public Class GlobalDeclarations4

    Default ReadOnly Property Language(ByVal id As Int64) As String
        Get
            Return LngSelect.LocalisationDb.GetLng(id)
        End Get
    End Property

End Class
