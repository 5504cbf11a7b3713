' Task status kinds stored as Long, numbered upward from Edit = 1.
Namespace Tasks
	Public Enum TaskStatType As Long
		Edit = 1
		Regular
		Deadline
		DeadlineFinish
		Finish
		NotRelevant
		ResearchTask
	End Enum
End Namespace
