''' <summary>
''' Segment kinds numbered 0 to 4, with Regular being zero.
''' </summary>
Public Enum SegmentType
   Regular = 0
   MyFolderTop = 1
   MyFolder = 2
   PrjFolderTop = 3
   PrjFolderChild = 4
End Enum
