' Group kinds stored as Long: Regular is zero and Admin is one.
Namespace Projects.Group
	Public Enum GroupType As Long
		Regular = 0
		Admin = 1
	End Enum
End Namespace
