''' <summary>
''' Holds DocIdsLst as one module-wide array, which each new FamilyView_Itf replaces.
''' </summary>
Module Glob6
    Public DocIdsLst() As Integer
End Module
