''' <summary>
''' License levels as distinct single-bit values: 1, 4, 16 and 1024.
''' </summary>
Public Enum LicenseType
    Low = 1
    Standard = 4
    Professional = 16
    Portable = 1024
End Enum
