''' <summary>
''' Bit values; UserDefault (zero) names no interval, Instant (also Minutes) mails every change.
''' </summary>
Public Enum NotifyInterval
   UserDefault = 0
   [Day] = 1
   [Week] = 2
   [Month] = 4
   Instant = 8
   Minutes = Instant
End Enum
