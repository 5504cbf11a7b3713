Imports VelneZa

''' <summary>
''' Sorts a given list of patents
''' </summary>
Public Class FamilySorter
    ''' <summary>
    ''' Sorts a patent list
    ''' </summary>
    ''' <param name="patLst">Patent List</param>
    ''' <param name="sortId"> Sort ID</param>
    ''' <param name="order">Sort order</param>
    ''' <returns>List of Sortetd patents</returns>
    Public Shared Function Sort(ByVal patLst As Dictionary(Of Long, SipPatentMember), ByVal sortId As Integer, ByVal order As Windows.Forms.SortOrder) As SipPatentMember()
        Dim list() As SipPatentMember = DictToArr(patLst)
        ' Array.Sort is not stable, so members with equal keys may appear in any order.
        Array.Sort(list, New PatentComparer(sortId, order))
        Return list
    End Function

    ''' <summary>
    ''' Converts List to array
    ''' </summary>
    Private Shared Function DictToArr(ByVal patLst As Dictionary(Of Long, SipPatentMember)) As SipPatentMember()
        ' The dictionary order does not matter, since the array is sorted right after.
        Dim lst As New List(Of SipPatentMember)
        For Each kvp As SipPatentMember In patLst.Values
            lst.Add(kvp)
        Next
        Return lst.ToArray
    End Function
End Class

''' <summary>
''' Compares two patents
''' </summary>
Public Class PatentComparer
    Implements IComparer(Of SipPatentMember)

    Private mSortId As Integer = 1
    Private mOrder As Windows.Forms.SortOrder = Windows.Forms.SortOrder.Ascending

    Sub New(ByVal sortId As Integer, ByVal order As Windows.Forms.SortOrder)
        mSortId = sortId
        mOrder = order
    End Sub

    ''' <summary>
    ''' Compares two patents based on the sort options
    ''' </summary>
    ''' <param name="x">Patent one</param>
    ''' <param name="y">Patent two</param>
    ''' <returns>integer</returns>
    Public Function Compare(ByVal x As SipPatentMember, ByVal y As SipPatentMember) As Integer Implements IComparer(Of SipPatentMember).Compare

        Dim ret As Integer
        Dim xp, yp As SipPatentMember

        If mOrder = Windows.Forms.SortOrder.Ascending Then
            xp = x
            yp = y
        Else
            ' Descending order is produced by swapping the operands instead of negating the
            ' result.
            xp = y
            yp = x
        End If


        If mSortId = Column.Doc Then
            ret = xp.FullName.CompareTo(yp.FullName)
        ElseIf mSortId = Column.AppNo Then
            ret = xp.AppNo.CompareTo(yp.AppNo)
        ElseIf mSortId = Column.LS Then
            ret = xp.LegalStatus.CompareTo(yp.LegalStatus)
        ElseIf mSortId = Column.Pub Then
            ret = xp.Published.CompareTo(yp.Published)
        ElseIf mSortId = Column.Filed Then
            ret = xp.Filed.CompareTo(yp.Filed)
        Else
            ' Any other sort id is taken as an additional field id. Values compare as text, so
            ' "10" sorts before "9", and a missing field counts as "".
            Dim x1 As String = GetPatAddFldVal(xp)
            Dim y1 As String = GetPatAddFldVal(yp)
            ret = x1.CompareTo(y1)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Gets the Value for a additional Field for a given documnet
    ''' </summary>
    ''' <param name="pat">Patent</param>
    ''' <returns>the value as String</returns>
    Private Function GetPatAddFldVal(ByVal pat As SipPatentMember) As String
        For Each addFld As AdditionalFieldData In pat.AddFldData
            If addFld.FldId = mSortId Then
                Return addFld.Value
            End If
        Next
        Return ""
    End Function
End Class
