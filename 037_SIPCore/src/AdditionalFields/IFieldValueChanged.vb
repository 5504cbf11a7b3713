Namespace AdditionalFields
''' <summary>
''' Told by a ValueViewModel each time the user changes its value.
''' </summary>
Public Interface IFieldValueChanged
    Sub ValueChanged(ByVal fldId As Long, ByVal value As String)
End Interface
End Namespace
