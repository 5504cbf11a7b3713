' Wildcard filter that turns ?, % and * into word-character regex tokens. DoesMatch compiles the
' pattern on first use if Test was never called.
Imports System.Text.RegularExpressions
Public Class WcFilter
    Inherits Filter

    Protected m_regex As Regex

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function DoesMatch(ByVal str As String) As Boolean
        If m_regex Is Nothing Then Test()
        Dim m As Match = m_regex.Match(str)
        Return m.Success
    End Function

    Public Overrides Sub Test()
        If m_caseSensitive Then
            m_regex = New Regex(ReplaceWcToRegex(m_expression), RegexOptions.None)
        Else
            m_regex = New Regex(ReplaceWcToRegex(m_expression), RegexOptions.IgnoreCase)
        End If
    End Sub

    Public Function ReplaceWcToRegex(ByVal wc As String) As String
        ' "?" is replaced first because the "%" replacement adds a "?" that must survive. For
        ' example, "a%b*" becomes "a\w?b\w*", and the match is unanchored.
        Return wc.Replace("?", "\w").Replace("%", "\w?").Replace("*", "\w*")
    End Function

End Class
