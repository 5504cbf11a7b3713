' Comment status permission levels stored as Long, with max aliasing write.
Namespace Evaluation.Status
	Public Enum DocCmtStatPmsType As Long
		none
		read
		[add]
		write
		max = write
	End Enum
End Namespace
