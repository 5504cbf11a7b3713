' Matches strings against a regular expression. Test compiles the expression with or without
' IgnoreCase, and DoesMatch needs Test to have run first.
Imports System.Text.RegularExpressions
Public Class RegexFilter
    Inherits Filter
    Protected m_regex As Regex

    Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function DoesMatch(ByVal str As String) As Boolean
        ' Unanchored search, so "ab" matches "xaby".
        Dim m As Match = m_regex.Match(str)
        Return m.Success
    End Function

    Public Overrides Sub Test()
        If m_caseSensitive Then
            m_regex = New Regex(m_expression, RegexOptions.None)
        Else
            m_regex = New Regex(m_expression, RegexOptions.IgnoreCase)
        End If
    End Sub


End Class
