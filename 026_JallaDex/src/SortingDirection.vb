''' <summary>
''' Sort order: ascending is -1, none is 0, descending is 1.
''' </summary>
Public Enum SortingDirection As SByte
    ascending = -1
    none = 0
    descending = 1
End Enum
