''' <summary>
''' Bit values with no zero member, so a default value names no interval.
''' </summary>
Public Enum NotifyInterval
   [Day] = 1
   [Week] = 2
   [Month] = 4
End Enum
