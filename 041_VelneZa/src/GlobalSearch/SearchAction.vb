' Friend enumeration of global search actions, numbered upward from save = 1.
Namespace GlobalSearch
	Friend Enum SearchAction
		save = 1
		open
		rename
		modify
		delete
		setpms
		getusrpms
		openList
		openSingle
	End Enum
End Namespace
