Imports System.Windows.Forms
Imports Common
Imports VelneZa
Imports KeyWords
Imports RentaRia

Public Class RowSorter
    ''' <summary>
    ''' Column keys in the order they were added; the last one is the primary sort key for
    ''' RowComparer.
    ''' </summary>
    Private mColOrder As List(Of Integer) = New List(Of Integer)
    ''' <summary>
    ''' A column with no entry reads as Ascending through GetSortOrder but as None through
    ''' GetSortDirection.
    ''' </summary>
    Private mSortOrder As Dictionary(Of Integer, SortOrder) = New Dictionary(Of Integer, SortOrder)

    Public Function GetColOrder() As Integer()

        Return mColOrder.ToArray
    End Function

    ''' <summary>
    ''' Always moves the column to the end, making it primary.
    ''' </summary>
    Sub AddSortCol2(ByVal colKey As Integer)
        If mColOrder.Contains(colKey) Then
            mColOrder.Remove(colKey)
        End If
        mColOrder.Add(colKey)
    End Sub

    ''' <summary>
    ''' Returns True, with no change, when the column is already primary; otherwise moves it to the
    ''' end and returns False. Example: with {1, 2}, AddSortCol(2) returns True, and AddSortCol(1)
    ''' gives {2, 1} and returns False.
    ''' </summary>
    Function AddSortCol(ByVal colKey As Integer) As Boolean
        If mColOrder.Count > 0 AndAlso mColOrder(mColOrder.Count - 1) = colKey Then
            Return True
        End If
        If mColOrder.Contains(colKey) Then
            mColOrder.Remove(colKey)
        End If
        mColOrder.Add(colKey)

        Return False
    End Function

    Public Function GetSortOrder(colKey As Integer) As SortOrder
        If mSortOrder.ContainsKey(colKey) Then
            Return mSortOrder(colKey)
        Else
            Return SortOrder.Ascending
        End If
    End Function

    Public Sub SwitchSortDirection(ByVal colKey As Integer)
        ' A column with no stored direction is treated as Descending before the toggle, so its
        ' first switch stores Ascending.
        Dim so As SortOrder = SortOrder.Descending
        If mSortOrder.ContainsKey(colKey) Then
            so = mSortOrder(colKey)
        End If
        If so = SortOrder.Ascending Then
            so = SortOrder.Descending
        Else
            so = SortOrder.Ascending
        End If
        If mSortOrder.ContainsKey(colKey) Then
            mSortOrder(colKey) = so
        Else
            mSortOrder.Add(colKey, so)
        End If
    End Sub

    Public Function GetSortDirection(ByVal colKey As Integer) As System.Windows.Forms.SortOrder
        Dim so As SortOrder = SortOrder.None
        If mSortOrder.ContainsKey(colKey) Then
            so = mSortOrder(colKey)
        End If

        Return so
    End Function

    Public Sub SetSortDirection(ByVal colKey As Integer, ByVal sortDir As SortOrder)
        If mSortOrder.ContainsKey(colKey) Then
            mSortOrder(colKey) = sortDir
        Else
            mSortOrder.Add(colKey, sortDir)
        End If
    End Sub
End Class
