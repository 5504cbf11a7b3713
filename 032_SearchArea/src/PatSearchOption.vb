''' <summary>
''' An unset field of this type holds normal, because normal is 0.
''' </summary>
Public Enum PatSearchOption
    normal = 0
    patNo = 1
    appNo = 2
    all = 3
End Enum
