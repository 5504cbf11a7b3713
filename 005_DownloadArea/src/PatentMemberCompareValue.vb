''' <summary>
''' Holds one comparable value (a string, integer, date or boolean) together with a sort order, and
''' each constructor sets exactly one type flag. CompareTo compares two instances only when both
''' carry the same kind of value and returns 0 for mixed kinds. The order itself is always
''' ascending; m_SortOrder is kept for callers and is not read by CompareTo.
''' </summary>
Public Class PatentMemberCompareValue

    Public Sub New(sV As String, so As SortOrder)

        _sVal = sV
        m_bIsString = True
        m_SortOrder = so
    End Sub

    Public Sub New(nV As Integer, so As SortOrder)

        _nVal = nV
        m_bIsInt = True
        m_SortOrder = so
    End Sub

    Public Sub New(dtV As DateTime, so As SortOrder)

        _dtVal = dtV
        m_bIsDate = True
        m_SortOrder = so
    End Sub

    Public Sub New(bV As Boolean, so As SortOrder)

        _bVal = bV
        m_bIsBool = True
        m_SortOrder = so
    End Sub

    Public Function CompareTo(a As PatentMemberCompareValue) As Integer

        If m_bIsString And a.m_bIsString Then
            ' An instance built from a Nothing string throws here, and passing Nothing as a throws
            ' in the flag checks above.
            Return _sVal.CompareTo(a._sVal)
        End If
        If m_bIsInt And a.m_bIsInt Then
            Return _nVal.CompareTo(a._nVal)
        End If
        If m_bIsDate And a.m_bIsDate Then
            Return _dtVal.CompareTo(a._dtVal)
        End If
        If m_bIsBool And a.m_bIsBool Then
            Return _bVal.CompareTo(a._bVal)
        End If

        Return 0
    End Function

    Private _sVal As String
    Private _nVal As Integer
    Private _dtVal As Date
    Private _bVal As Boolean

    Public m_SortOrder As SortOrder
    Public m_bIsString As Boolean = False
    Public m_bIsInt As Boolean = False
    Public m_bIsDate As Boolean = False
    Public m_bIsBool As Boolean = False
End Class
