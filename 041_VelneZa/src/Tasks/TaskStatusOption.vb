' Task status scope options stored as Long, numbered upward from AnyUser = 1.
Namespace Tasks
	Public Enum TaskStatusOption As Long
		AnyUser = 1
		AnyUserAllProject
		AllUser
	End Enum
End Namespace
