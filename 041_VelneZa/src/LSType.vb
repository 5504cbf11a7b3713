''' <summary>
''' Legal status kinds as bit values, with NotSet being zero.
''' </summary>
Public Enum LSType
	NotSet = 0
	NotSpecified = 1
   Published = 2
   Granted = 4
   Dead = 8
	Utility = 16
End Enum
