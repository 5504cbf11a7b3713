Namespace AdvancedEvaluation
''' <summary>
''' The holder of a field (a category, or the form being edited) that removes the field when the
''' user deletes it.
''' </summary>
Public Interface IFieldDeleted
    Sub DeleteField(ByVal field As BaseFieldViewModel)
End Interface
End Namespace
