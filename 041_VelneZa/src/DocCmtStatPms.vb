''' <summary>
''' Comment status permission levels, with max aliasing write as the highest.
''' </summary>
Public Enum DocCmtStatPms
   notSet

   read

   add

   write
   max = write
End Enum
