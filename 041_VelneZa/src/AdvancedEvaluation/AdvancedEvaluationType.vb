' Numbered choices for advanced evaluation items and their field input kinds.
Namespace AdvancedEvaluation
	Public Enum AdvancedEvaluationType
		EvalFormular = 1
		Category = 2
		Field = 3
		FieldType = 4
	End Enum

	Public Enum FieldTypes
		TextBox = 1
		Slider = 2
		CheckBox = 3
	End Enum
End Namespace
