' Whose evaluations to show, stored as Long with NotSet zero.
Namespace Projects
	Public Enum EvaluationShowOption As Long
		NotSet = 0
		OnlyMine = 1
		Project = 2
	End Enum
End Namespace
