''' <summary>
''' Holds shared state for the segment tree windows: the server connection, the current user, the
''' search area and localized text lookup.
''' </summary>
Public Class GlobalDeclarations

    Public NewServer As VelneZa.SegmentFunctions

    'UserName
    Public User As New IxsaLix.Types.User(-99, "<none>")

    'actually SearchFormulation
    Public SearchArea As Object = Nothing


    Public ReadOnly Property Language(ByVal id As Long) As String
        Get
            ' Each read queries the localisation database again; nothing is cached here.
            Return LngSelect.LocalisationDb.GetLng(id)
        End Get
    End Property

End Class
