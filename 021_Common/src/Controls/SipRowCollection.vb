Namespace Controls

  ''' <summary>
  ''' The keyed rows of a SipExtendedView. The collection keeps the key lookup and raises RowAdd,
  ''' RowInsert, RowRemove and RowsClear; the grid does the work on its own rows in its handlers.
  ''' Indices, Count and the enumeration follow the grid's rows, so they are in display order.
  ''' </summary>
  Public Class SipRowCollection
    Implements IEnumerable

    Public Event RowAdd(row As SipViewRow)
    Public Event RowInsert(pos As Long, row As SipViewRow)
    Public Event RowRemove(row As SipViewRow)
    Public Event RowsClear()

    Private meOwner As SipExtendedView
    Private meKeyList As New Dictionary(Of Long, SipViewRow)
    Private meSubTextControlType As Type = GetType(System.Windows.Forms.RichTextBox)
    Private meSubTextMultiline As Boolean = False

    Public Sub New(owner As SipExtendedView)
      meOwner = owner
    End Sub

    ''' <summary>
    ''' Adds a row built by the caller under the given key, which also becomes row.Key. A key
    ''' already in the list throws ArgumentException and adds nothing.
    ''' </summary>
    Public Function Add(key As Long, row As SipViewRow) As SipViewRow
      meKeyList.Add(key, row)
      row.Key = key
      row.meCollection = Me
      row.Height = meOwner.RowTemplate.Height
      RaiseEvent RowAdd(row)
      Return row
    End Function

    ''' <summary>
    ''' Builds a row of the grid's row type with one cell per column, filled from values in
    ''' column order. The values are copied, so the caller may reuse the array.
    ''' </summary>
    Public Function Add(key As Long, ParamArray values() As Object) As SipViewRow
      Return Add(key, CreateRow(values))
    End Function

    ''' <summary>
    ''' Like Add(key, values), and the row's Tag is set to tag.
    ''' </summary>
    Public Function Add(key As Long, values() As Object, tag As Object) As SipViewRow
      Dim row As SipViewRow = CreateRow(values)
      row.Tag = tag
      Return Add(key, row)
    End Function

    Public Sub Insert(pos As Long, key As Long, row As SipViewRow)
      meKeyList.Add(key, row)
      row.Key = key
      row.meCollection = Me
      row.Height = meOwner.RowTemplate.Height
      RaiseEvent RowInsert(pos, row)
    End Sub

    Private Function CreateRow(values() As Object) As SipViewRow
      Dim row As SipViewRow = CType(Activator.CreateInstance(meOwner.RowTemplate.GetType()), SipViewRow)
      row.CreateCells(meOwner, values)
      Return row
    End Function

    ''' <summary>
    ''' An unknown key removes nothing.
    ''' </summary>
    Public Sub Remove(key As Long)
      Dim row As SipViewRow = Nothing
      If meKeyList.TryGetValue(key, row) Then Remove(row)
    End Sub

    Public Sub Remove(row As SipViewRow)
      If row IsNot Nothing Then
        Dim found As SipViewRow = Nothing
        If meKeyList.TryGetValue(row.Key, found) AndAlso found Is row Then meKeyList.Remove(row.Key)
      End If
      RaiseEvent RowRemove(row)
    End Sub

    Public Sub Clear()
      RaiseEvent RowsClear()
      meKeyList.Clear()
    End Sub

    ''' <summary>
    ''' Called by SipViewRow.Key when the key of a listed row changes. An entry under the new key
    ''' is replaced.
    ''' </summary>
    Friend Sub ChangeKey(row As SipViewRow, oldKey As Long)
      Dim found As SipViewRow = Nothing
      If meKeyList.TryGetValue(oldKey, found) AndAlso found Is row Then
        meKeyList.Remove(oldKey)
        meKeyList.Item(row.Key) = row
      End If
    End Sub

    Public ReadOnly Property Count As Integer
      Get
        Return meOwner.RowsOrg.Count
      End Get
    End Property

    Public Function ContainsKey(key As Long) As Boolean
      Return meKeyList.ContainsKey(key)
    End Function

    ''' <summary>
    ''' The row with this key, or Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(key As Long) As SipViewRow
      Get
        Dim row As SipViewRow = Nothing
        meKeyList.TryGetValue(key, row)
        Return row
      End Get
    End Property

    ''' <summary>
    ''' The row at this display index of the grid.
    ''' </summary>
    Public ReadOnly Property ItemByIndex(index As Integer) As SipViewRow
      Get
        Return CType(meOwner.RowsOrg.Item(index), SipViewRow)
      End Get
    End Property

    ''' <summary>
    ''' The row whose sub-text panel holds the control, directly or deeper; Nothing if none.
    ''' </summary>
    Public Function GetParentRow(ctrl As System.Windows.Forms.Control) As SipViewRow
      Do While ctrl IsNot Nothing
        If TypeOf ctrl Is SipRowSubTextPanel Then Return CType(ctrl, SipRowSubTextPanel).Row
        ctrl = ctrl.Parent
      Loop
      Return Nothing
    End Function

    ''' <summary>
    ''' Type of the sub-text controls built from now on; must derive from RichTextBox and have a
    ''' public parameterless constructor.
    ''' </summary>
    Public Sub SetSubTextControlType(inType As Type)
      meSubTextControlType = inType
    End Sub

    Friend ReadOnly Property SubTextControlType As Type
      Get
        Return meSubTextControlType
      End Get
    End Property

    ''' <summary>
    ''' Applies to the sub-text controls already built as well as to later ones.
    ''' </summary>
    Public Property SubTextMultiline As Boolean
      Get
        Return meSubTextMultiline
      End Get
      Set(value As Boolean)
        meSubTextMultiline = value
        For Each row As SipViewRow In meKeyList.Values
          If row.IsSubTextControlCreated Then row.SubTextControl.Multiline = value
        Next
      End Set
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return CType(meOwner.RowsOrg, IEnumerable).GetEnumerator()
    End Function

  End Class

End Namespace
