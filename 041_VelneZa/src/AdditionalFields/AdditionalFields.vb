Namespace AdditionalFields

    Public Class AddFldPms
        Public FldId As Long = 0
        Public GrpId As Long = 0
        Public Pms As Long = 0

        Public Sub New(ByVal inFldId As Long, ByVal inGrpId As Long, ByVal inPms As Long)
            Me.FldId = inFldId
            Me.GrpId = inGrpId
            Me.Pms = inPms
        End Sub
    End Class

    Public Class AddFld
        Public Id As Long = 0
        Public Name As String = ""

        Public Sub New(ByVal inId As Long, ByVal inName As String)
            Me.Id = inId
            Me.Name = inName
        End Sub
    End Class

    Public Class AddFldData
        Public FldId As Long = 0
        Public DocId As Long = 0
        Public MemId As Long = 0
        ''' <summary>
        ''' Until the constructor overwrites them, these defaults mark an entry with no recorded
        ''' modifier: user id -99 named "&lt;NotSet&gt;", and a time of zero ticks, which is the
        ''' minimum Date value.
        ''' </summary>
        Public LModUser As New User.Model(-99, "<NotSet>")
        Public LModTime As New Date(0)

        Public Value As String = ""

        Public Sub New(ByVal inFldId As Long, ByVal inValue As String, ByVal inDocId As Long, ByVal inMemId As Long, ByVal inLModUser As User.Model, inLModTime As Date)
            Me.FldId = inFldId
            Me.Value = inValue
            Me.DocId = inDocId
            Me.MemId = inMemId
            Me.LModUser = inLModUser
            Me.LModTime = inLModTime
        End Sub
    End Class

    Public Class AddFldList
        Inherits Dictionary(Of Long, AddFld)

        ''' <summary>
        ''' Collects field names in the dictionary's enumeration order and drops the ids. Equal
        ''' names are kept twice, and an empty list gives a zero-length array.
        ''' </summary>
        Public Function ToStringArray() As String()
            Dim fields As New List(Of String)
            For Each fldItm In Values
                fields.Add(fldItm.Name)
            Next
            Return fields.ToArray
        End Function
    End Class

    Public Class AddFldDataList
        Inherits List(Of AddFldData)

        ''' <summary>
        ''' Removes only the first entry whose FldId matches, and nothing if none does. Leaving the
        ''' loop right after Remove keeps the enumerator from advancing over the changed list, which
        ''' List(Of T) would reject with InvalidOperationException.
        ''' </summary>
        Public Sub RemoveByFldId(ByVal fldId As Long)
            For Each item As AddFldData In Me
                If item.FldId = fldId Then
                    Me.Remove(item)
                    Exit For
                End If
            Next
        End Sub
    End Class
End Namespace
