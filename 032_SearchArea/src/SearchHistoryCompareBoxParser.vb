''' <summary>
''' Parses text such as A and (B or RESULT("x")) into a tree of SearchOperator nodes over
''' ResultSearch leaves. One cursor, m_parsePos, walks m_text. ParseExpression reads one operand,
''' either a bracket group through ParseBracket or a whitespace-delimited token through
''' GetExpression. Parse and ParseBracket then fold operators left to right with no precedence, so
''' "A and B or C" becomes ((A AND B) OR C). Operators match without regard to case, and errors
''' raise ParseException with the offending character range.
''' </summary>
Public Class SearchHistoryCompareBoxParser
    Dim m_parsePos As Integer
    Dim m_maxParsePos As Integer
    Dim m_text As String

    Sub New(text As String)
        m_text = text
        m_parsePos = 0
        m_maxParsePos = m_text.Length
    End Sub


    Function ParseExpression() As SearchBase
        SkipWhiteSpace()
        ' IsBracketStart reads the current character with no range check, so this bound test must
        ' come first. At the end of the text, the error points at the last character.
        If m_parsePos < m_maxParsePos Then
            If IsBracketStart(False) Then
                Return ParseBracket()
            Else
                Dim tmp As String = GetExpression()
                Return ExpressionToSearch(tmp)
            End If
        Else
            Throw New ParseException("Expression expected", m_maxParsePos - 1, m_maxParsePos - 1)
        End If
    End Function

    Function Parse() As SearchBase
        Dim search As SearchBase = ParseExpression()
        SkipWhiteSpace()
        While m_parsePos < m_maxParsePos
            Dim op As SearchOperator = Nothing
            If ParseOperator(op) Then
                op.Search1 = search
                op.Search2 = ParseExpression()
                op.Transform()
                search = op
            Else
                ' Leftover text that does not start with an operator fails here. For example, the
                ' stray ")" in "A)" is reported at position 1.
                Throw New ParseException("Operator expected", m_parsePos, m_parsePos)
            End If
            SkipWhiteSpace()
        End While
        Return search
    End Function

    Function ParseBracket() As SearchBase
        Dim tmpBracketOpenPos As Integer

        tmpBracketOpenPos = m_parsePos
        If Not IsBracketStart(True) Then Throw New ParseException("Bracket was not opened correctly", m_parsePos, m_maxParsePos - 1)
        Dim search As SearchBase = ParseExpression()
        ' An operand followed straight by ")" closes the group here. With a space before the
        ' bracket this test fails, and the loop below handles it, because ParseOperator skips the
        ' whitespace before the else branch checks again.
        If IsBracketEnd(True) Then
            Return search
        End If
        While m_parsePos < m_maxParsePos
            Dim op As SearchOperator = Nothing
            If ParseOperator(op) Then
                op.Search1 = search
                op.Search2 = ParseExpression()
                op.Transform()
                search = op
            Else
                If IsBracketEnd(True) Then
                    Return search
                Else
                    Throw New ParseException("operator/bracketclose expected", m_parsePos, m_parsePos)
                End If
            End If
        End While
        ' Reached only when the text ends inside the group; the range runs from the opening
        ' bracket to the last character.
        Throw New ParseException("bracket was not closed correctly", tmpBracketOpenPos, m_maxParsePos - 1)
    End Function

    Function ParseOperator(ByRef op As SearchOperator) As Boolean
        SkipWhiteSpace()
        op = Nothing
        ' The length checks keep Substring inside the text, and the two-letter or is tried before
        ' the three-letter words.
        If m_parsePos + 2 <= m_maxParsePos Then
            If m_text.Substring(m_parsePos, 2).ToLower.Equals("or") Then
                m_parsePos += 2
                op = New SearchOperator()
                op.Type = SearchOperator.SearchOperatorType.oroperator
                Return True
            End If
        End If
        If m_parsePos + 3 <= m_maxParsePos Then
            If m_text.Substring(m_parsePos, 3).ToLower.Equals("and") Then
                m_parsePos += 3
                op = New SearchOperator
                op.Type = SearchOperator.SearchOperatorType.andoperator
                Return True
            ElseIf m_text.Substring(m_parsePos, 3).ToLower.Equals("not") Then
                m_parsePos += 3
                op = New SearchOperator
                op.Type = SearchOperator.SearchOperatorType.notoperator
                Return True
            ElseIf m_text.Substring(m_parsePos, 3).ToLower.Equals("xor") Then
                m_parsePos += 3
                op = New SearchOperator
                op.Type = SearchOperator.SearchOperatorType.xoroperator
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub SkipWhiteSpace()
        While (m_parsePos < m_maxParsePos AndAlso Char.IsWhiteSpace(m_text.Chars(m_parsePos)))
            m_parsePos += 1
        End While
    End Sub

    Private Function IsBracketStart(consume As Boolean) As Boolean
        If m_text.Chars(m_parsePos) = "(" Then
            If consume Then
                m_parsePos = m_parsePos + 1
            End If
            Return True
        End If
        Return False
    End Function

    Private Function IsBracketEnd(consume As Boolean) As Boolean
        If m_parsePos < m_maxParsePos AndAlso m_text.Chars(m_parsePos) = ")" Then
            If consume Then
                m_parsePos = m_parsePos + 1
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reads a token up to whitespace or an unmatched ")", keeping any whitespace and brackets
    ''' nested inside it. In A) it stops before the bracket, and RESULT("a b") is read whole because
    ''' the space lies at bracket level 1.
    ''' </summary>
    Private Function GetExpression() As String
        Dim posex As Integer = m_parsePos
        Dim tmpBracketLevel As Integer = 0
        While (m_parsePos < m_maxParsePos AndAlso (tmpBracketLevel > 0 Or Not Char.IsWhiteSpace(m_text.Chars(m_parsePos))))
            If m_text.Chars(m_parsePos) = ")" Then
                If tmpBracketLevel > 0 Then
                    tmpBracketLevel = tmpBracketLevel - 1
                Else
                    Exit While
                End If
            End If
            If m_text.Chars(m_parsePos) = "(" Then
                tmpBracketLevel = tmpBracketLevel + 1
            End If
            m_parsePos += 1
        End While
        ' A token still holding an open bracket when the text ends throws, reporting the range
        ' from the token start to the stop position.
        If tmpBracketLevel > 0 Then
            Throw New ParseException("bracket was not closed", posex, m_parsePos)
        End If
        Return m_text.Substring(posex, m_parsePos - posex)
    End Function

    Private Function ExpressionToSearch(expr As String) As SearchBase

        ' The RESULT prefix is case-sensitive and must be followed by a bracketed name, optionally
        ' in double quotes; otherwise a plain Exception is thrown. RESULT("a b") gives a public
        ' ResultSearch named a b, and any other token becomes a non-public result named by the
        ' token itself.
        If expr.StartsWith("RESULT") Then
            expr = expr.Substring(6)
            If expr.StartsWith("(") And expr.EndsWith(")") Then
                expr = expr.Substring(1, expr.Length - 2)
                If expr.StartsWith("""") And expr.EndsWith("""") Then
                    expr = expr.Substring(1, expr.Length - 2)
                End If
                Return New ResultSearch(expr, True)
            Else
                Throw New Exception("invalid expression: " & expr)
            End If
        Else
            Return New ResultSearch(expr, False)
        End If

    End Function

    ''' <summary>
    ''' Carries the start and end character positions of the failing text alongside the message.
    ''' </summary>
    Public Class ParseException
        Inherits Exception

        Sub New(message As String, posStart As Integer, posEnd As Integer)
            MyBase.New(message)
            Me.PositionStart = posStart
            Me.PositionEnd = posEnd
        End Sub
        Public Property PositionStart As Integer
        Public Property PositionEnd As Integer
    End Class
End Class
