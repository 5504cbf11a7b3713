Imports System.Text
Imports System.Text.RegularExpressions

Namespace SipTextSearch

    ''' <summary>
    ''' Finds a search term in a text. A term is a regular expression or a search word: * stands
    ''' for any letters, ? for one, and a blank for any white space, so a phrase also matches across
    ''' a line break.
    ''' </summary>
    Public Class TextRegexSearcher

        Public Shared Function IsValidRegex(ByVal expression As String, ByRef errMsg As String) As Boolean
            Try
                Dim r As New Regex(expression)
                errMsg = ""
                Return True
            Catch ex As ArgumentException
                errMsg = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' All matches of the term; none for an empty term or an invalid regular expression.
        ''' </summary>
        Public Shared Function Search(ByVal text As String, ByVal expr As ISearchExpr, ByVal isRegex As Boolean) As MatchCollection
            Dim pattern As String
            If isRegex Then
                pattern = expr.Expression
            Else
                pattern = WordPattern(expr.Expression)
            End If
            If String.IsNullOrEmpty(pattern) OrElse String.IsNullOrEmpty(text) Then Return Regex.Matches("", "(?!)")
            If expr.MarkWholeWord Then pattern = "(?<!\w)(?:" & pattern & ")(?!\w)"
            Dim options As RegexOptions = RegexOptions.CultureInvariant
            If Not expr.CaseSensitive Then options = options Or RegexOptions.IgnoreCase
            Try
                Return Regex.Matches(text, pattern, options)
            Catch ex As ArgumentException
                Return Regex.Matches("", "(?!)")
            End Try
        End Function

        Private Shared Function WordPattern(ByVal expression As String) As String
            If expression Is Nothing Then Return ""
            Dim sb As New StringBuilder
            Dim inBlank As Boolean = False
            For Each c As Char In expression.Trim()
                If Char.IsWhiteSpace(c) Then
                    If Not inBlank Then sb.Append("\s+")
                    inBlank = True
                    Continue For
                End If
                inBlank = False
                Select Case c
                    Case "*"c : sb.Append("\w*")
                    Case "?"c : sb.Append("\w")
                    Case Else : sb.Append(Regex.Escape(c.ToString()))
                End Select
            Next
            ' A term of wildcards alone would mark every word.
            If sb.ToString().Replace("\w*", "").Length = 0 Then Return ""
            Return sb.ToString()
        End Function
    End Class

End Namespace
