' Client start modes, numbered 1 to 6 starting from Regular.
Namespace User
Public Enum InavStartType
	Regular = 1
   Project = 2
   TaskProject = 3
	Process = 4
	SuperAdmin = 5
	ResearchTask = 6
End Enum
End Namespace
