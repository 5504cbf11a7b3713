''' <summary>
''' An unset field of this type holds normal, because normal is 0 (also named none and Nothing).
''' </summary>
Public Enum PatSearchOption
    normal = 0
    none = normal
    [Nothing] = normal
    patNo = 1
    appNo = 2
    all = 3
End Enum
