''' <summary>
''' Segment permissions as Long bit values from Read (1) up to Super (16).
''' </summary>
Public Enum SegmentPermissionType As Long
	None = 0
	Read = 1
	Assign = 2
	Write = 4
	Admin = 8
	Super = 16
End Enum
