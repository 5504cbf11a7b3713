' Task actions as combinable Long bit flags, from Read (1) to EvaluateOptional (16).
Namespace Tasks
	<Flags()>
	Public Enum TaskActionType As Long
		Read = 1
		Evaluate = 2
		Assign = 4
		AdvanceEvaluate = 8
		EvaluateOptional = 16
	End Enum
End Namespace
