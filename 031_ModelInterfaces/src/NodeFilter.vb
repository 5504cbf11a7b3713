Option Explicit On 
Option Strict On

Public Class AndFilter
    Inherits NodeFilter
    Public Filter1 As NodeFilter
    Public Filter2 As NodeFilter

    ''' <summary>
    ''' Both Filter1 and Filter2 must be set; Filter2 is asked only when Filter1 matches.
    ''' </summary>
    Public Overrides Function Match(ByVal chld As Node) As Boolean
        If Filter1.Match(chld) AndAlso Filter2.Match(chld) Then
            Return True
        End If
        Return False
    End Function
End Class

Public MustInherit Class NodeFilter
    Public MustOverride Function Match(ByVal chld As Node) As Boolean

End Class
'''' <summary>
'''' +14.05.2011
''''    Filters Nodes string filtering only uses Modelvaluescolumn m_colIDx 
'''' </summary>
Public Class StringNodeFilter
    Inherits NodeFilter
    'only values with index m_colIDx are searchrd for str 
    Protected m_colIDx As Integer
    'only this string is searched and the row is to be kept visible
    Protected m_filterString As String
    'the filter function matches only rows with Level <= m_maxLevel
    Protected m_maxLevel As Integer

    ''' <summary>
    ''' Initiialisiert den StringNodeFilter
    ''' </summary>
    ''' <param name="colIdx"></param>
    ''' <param name="filter"></param>
    ''' <param name="maxlevel"> if > NodeMatches allways(true) for rows with level > maxlevel</param>
    Public Sub New(ByVal colIdx As Integer, ByVal filter As String, ByVal maxlevel As Integer)
        m_colIDx = colIdx
        ' Lowered once here while the value is lowered on each call, which makes the test
        ' case-insensitive.
        m_filterString = filter.ToLower()
        m_maxLevel = maxlevel
    End Sub

    ''' <summary>
    ''' if chld matches filter return true, false s.u.
    ''' Compares the current value (m_colIDx) of nde (as string) with the StringNodeFilter.filterString
    ''' filterString can use wildcards like *, #, ? - example: Me.m_customerView.ApplyFilter(New StringNodeFilter(colKname, "*abc*", maxLevel))
    ''' </summary>
    ''' <param name="nde">Compared currently</param>
    ''' <returns>Returns true if filter matches</returns>
    ''' <remarks>StringNodeFilter.MaxLevel determines which nodes are being excluded({> StringNodeFilter.MaxLevel} should always be visible)</remarks>
    Public Overrides Function Match(ByVal nde As Node) As Boolean
        Dim svalues As String
        Dim result As Boolean

        ' Nodes deeper than m_maxLevel always match, so with maxlevel 0 only top-level nodes are
        ' tested.
        If nde.Level > m_maxLevel Then
            Return True
        End If
        svalues = Convert.ToString(nde.GetValue(m_colIDx))
        svalues = svalues.ToLower()

        ' Either a plain substring or a Like pattern (*, ?, #, brackets) may match. Example: "a?c"
        ' matches "abc" only through Like, and "*abc*" matches "xabcx" only through Like.
        result = svalues.Contains(m_filterString) OrElse svalues Like m_filterString

        'is filter found?
        If result Then
            Return True
        End If
        Return False

    End Function
End Class
