' Carries the data for RecordSet.ArrayInsert: one RSValueList per row, mapping each column name to
' an RSKeyValue that repeats the name and holds the value to write.
Namespace Data
    Partial Public Class Database
        <System.Runtime.InteropServices.ComVisible(False)> _
        Public Class RSValueList
            Inherits Dictionary(Of String, RSKeyValue)
        End Class

        Public Class RSKeyValue
            Public Key As String = ""
            Public Value As Object = Nothing

            Public Sub New(ByVal inKey As String, _
                           ByVal inVal As Object)
                Me.Key = inKey
                Me.Value = inVal
            End Sub
        End Class
    End Class
End Namespace
