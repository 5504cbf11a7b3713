''' <summary>
''' Typing suggestions of the additional-field block: the values already stored in the chosen
''' fields, each once, taken from SIP.Core's per-field value cache.
''' </summary>
Public Class AddFldAutoComplete

    Public Function GetItemList(ByVal fldIds() As Long) As String()
        Dim lst As New List(Of String)
        For Each id As Long In fldIds
            For Each s As String In SIP.Core.AdditionalFields.AutoComplete.GetItemList(id)
                If Not lst.Contains(s) Then lst.Add(s)
            Next
        Next
        Return lst.ToArray
    End Function
End Class
