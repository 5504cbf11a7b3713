''' <summary>
''' Segment notification intervals as bit values, with NotSet being zero.
''' </summary>
Public Enum SegmentNotifyInterval
	NotSet = 0
	[Day] = 1
	[Week] = 2
	[Month] = 4
End Enum
