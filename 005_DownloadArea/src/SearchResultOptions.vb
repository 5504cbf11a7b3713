' Stores the user's column sort settings as text in the server user option "ColumnSortDirection"
' and rebuilds a sort-field list from it. GetList walks the stored entries in Pos order, copies
' their position and direction onto the matching default fields from the overview form, and then
' appends the default fields the stored text lacks; Upload serializes the list back and uploads
' the options. SortFieldCollection is a list of SortField with lookup by Idx or Key and a copy
' sorted by descending Pos.
Imports VelneZa
Imports Common.Collections

Public Class ServerSortOrder
  Public Shared Function GetList() As SortFieldCollection
    Dim colLst As New SortFieldCollection
    Dim tempColLst As SortFieldCollection = StringToList(VelneZa.ServerUserOptions.UserOptions.ValStr("ColumnSortDirection"))
    Dim tempDefList As SortFieldCollection = MeGlob.Glob1.FormOverView.GetSortFields
    Dim slTempColLst As New SortedListOf(Of SortField)(tempColLst.ToArray, "Pos", SortedListOf.AttributeType.field)

    Dim sortField As SortField = slTempColLst.First
    While Not sortField Is Nothing
      ' tempField is the object held in tempDefList, so Pos and Direction are set on that object;
      ' stored keys with no default field are dropped.
      Dim tempField As SortField = tempDefList.FromColKey(sortField.Key)
      If Not tempField Is Nothing Then
        tempField.Pos = sortField.Pos
        tempField.Direction = sortField.Direction
        colLst.Add(tempField)
      End If

      sortField = slTempColLst.Next
    End While

    ' Add all fields missing from temp list possibly if columns were added in newer version
    For Each defField As SortField In tempDefList
      If tempColLst.FromColKey(defField.Key) Is Nothing Then
        colLst.Add(defField)
      End If
    Next
    Return colLst
  End Function

  Public Shared Sub Upload(ByVal colLst As SortFieldCollection)
    CType(VelneZa.ServerUserOptions.UserOptions, ServerOptions).ValStr("ColumnSortDirection") = ListToString(colLst)
    VelneZa.ServerUserOptions.UserOptions.Upload()
  End Sub

  ''' <summary>
  ''' Each field becomes "key,pos,direction;" with the direction as its integer value, e.g. key 3 at
  ''' Pos 1 gives "3,1," plus that integer and ";". Idx and Text are not stored.
  ''' </summary>
  Private Shared Function ListToString(ByVal colLst As SortFieldCollection) As String
    Dim retStr As String = ""

    For Each sortField As SortField In colLst
      retStr &= sortField.Key.ToString & "," & sortField.Pos.ToString & "," & Convert.ToInt32(sortField.Direction).ToString & ";"
    Next
    Return retStr
  End Function

  ''' <summary>
  ''' Empty segments, such as the one after the final ";", are skipped. Any malformed entry throws,
  ''' and the Catch drops the entries parsed so far, so the result is either every entry or an empty
  ''' list.
  ''' </summary>
  Private Shared Function StringToList(ByVal str As String) As SortFieldCollection
    Dim colLst As New SortFieldCollection

    If str.Length > 0 Then
      Try
        Dim tmpLst As String() = str.Split(";")
        For Each tmpStr As String In tmpLst
          If tmpStr.Length > 0 Then
            Dim tmpField As String() = tmpStr.Split(",")
            Dim sortField As New SortField
            sortField.Key = Convert.ToInt32(tmpField(0))
            sortField.Pos = Convert.ToInt32(tmpField(1))
            sortField.Direction = CType(Integer.Parse(tmpField(2)), SortOrder)
            colLst.Add(sortField)
          End If
        Next
      Catch ex As Exception
        colLst = New SortFieldCollection
      End Try
    End If
    Return colLst
  End Function

End Class

Public Class SortFieldCollection
  Inherits List(Of SortField)

  Public Function FromColIdx(ByVal colIdx As Integer) As SortField
    For Each field As SortField In Me
      If field.Idx = colIdx Then
        Return field
      End If
    Next
    Return Nothing
  End Function

  Public Function FromColKey(ByVal colKey As Integer) As SortField
    For Each field As SortField In Me
      If field.Key = colKey Then
        Return field
      End If
    Next
    Return Nothing
  End Function

  Public Function GetSortedList() As SortField()
    ' Sorting works on this copied array, so the order of the collection itself stays unchanged.
    Dim tempList As SortField() = Me.ToArray.ToArray

    Array.Sort(tempList, New ColOrderSorter)

    Return tempList
  End Function

  Private Class ColOrderSorter
    Inherits System.Collections.Generic.Comparer(Of SortField)

    ''' <summary>
    ''' y is compared with x, so the order is descending: Pos 2 sorts before Pos 1, and equal Pos
    ''' values are ordered by descending Key.
    ''' </summary>
    Public Overloads Overrides Function Compare(ByVal x As SortField, ByVal y As SortField) As Integer
      Dim retNum As Integer

      retNum = y.Pos.CompareTo(x.Pos)
      If retNum = 0 Then
        retNum = y.Key.CompareTo(x.Key)
      End If
      Return retNum
    End Function
  End Class
End Class

Public Class SortField
  Public Idx As Integer = 0
  Public Key As Integer = 0
  Public Text As String = ""
  ''' <summary>
  ''' -1 is kept until a stored position is copied onto the field in GetList.
  ''' </summary>
  Public Pos As Integer = -1
  Public Direction As SortOrder = SortOrder.Ascending

  Public Sub New()
  End Sub

  Public Sub New(ByVal inIdx As Integer, ByVal inKey As Integer, ByVal inText As String)
    Idx = inIdx
    Key = inKey
    Text = inText
  End Sub

End Class
