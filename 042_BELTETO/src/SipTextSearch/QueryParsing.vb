Namespace SipTextSearch

    ''' <summary>
    ''' Checks the syntax of a full-text query: words and "quoted phrases" joined by AND, OR, NOT,
    ''' NEAR or SPAN, in brackets, and near(...) / span(...) with comma-separated arguments.
    ''' Two terms side by side are allowed here.
    ''' </summary>
    Public Class QueryParsing

        ''' <summary>
        ''' FunctionOpen is near or span followed, after any blanks, by "(": one token that is both
        ''' the operator word and an opening bracket.
        ''' </summary>
        Private Enum TokenKind
            Term
            BinaryOp
            NotOp
            Open
            FunctionOpen
            Close
            Comma
        End Enum

        ''' <summary>
        ''' True if the query is well formed; otherwise errPos is the index of the fault in the
        ''' query and errDsc says what is wrong.
        ''' </summary>
        Public Function Parse(ByVal query As String, ByRef errPos As Integer, ByRef errDsc As String) As Boolean
            ' Reset first, so a well-formed query returns errPos -1 and an empty errDsc.
            errPos = -1
            errDsc = ""
            If query Is Nothing OrElse query.Trim().Length = 0 Then
                errPos = 0 : errDsc = "The query is empty."
                Return False
            End If

            ' One entry per unclosed bracket, innermost on top; the flag lets a comma check that
            ' it stands directly inside near(...) or span(...).
            Dim brackets As New Stack(Of KeyValuePair(Of Integer, Boolean)) ' position, is a function
            ' True at the start and after an operator, NOT, an opening bracket or a comma; a term
            ' clears it, and a second term after a term is accepted.
            Dim expectTerm As Boolean = True
            ' Start of the last token that left a term expected, reported if the query ends there.
            Dim lastOpPos As Integer = 0
            Dim i As Integer = 0
            While i < query.Length
                Dim c As Char = query(i)
                If Char.IsWhiteSpace(c) Then
                    i += 1
                    Continue While
                End If
                Dim start As Integer = i
                Dim kind As TokenKind
                If c = """"c Then
                    ' A phrase runs from this quote to the next one and counts as one term; two
                    ' quotes side by side give an empty phrase, which is refused.
                    Dim close As Integer = query.IndexOf(""""c, i + 1)
                    If close < 0 Then
                        errPos = i : errDsc = "The quotation mark is not closed."
                        Return False
                    End If
                    If close = i + 1 Then
                        errPos = i : errDsc = "The phrase is empty."
                        Return False
                    End If
                    kind = TokenKind.Term
                    i = close + 1
                ElseIf c = "("c Then
                    kind = TokenKind.Open
                    i += 1
                ElseIf c = ")"c Then
                    kind = TokenKind.Close
                    i += 1
                ElseIf c = ","c Then
                    kind = TokenKind.Comma
                    i += 1
                Else
                    ' A word ends at a blank, a bracket, a quote or a comma, so "a,b" is three
                    ' tokens.
                    While i < query.Length AndAlso Not Char.IsWhiteSpace(query(i)) AndAlso "()"",".IndexOf(query(i)) < 0
                        i += 1
                    End While
                    ' Lower-cased so that operators are found in any letter case.
                    Dim word As String = query.Substring(start, i - start).ToLowerInvariant()
                    Dim nextChar As Integer = i
                    While nextChar < query.Length AndAlso Char.IsWhiteSpace(query(nextChar))
                        nextChar += 1
                    End While
                    ' "near (a, b)" becomes FunctionOpen, and i then jumps past the "("; in "a
                    ' near b" no bracket follows, so near is a BinaryOp.
                    Dim isFunction As Boolean = (word = "near" OrElse word = "span") AndAlso nextChar < query.Length AndAlso query(nextChar) = "("c
                    If isFunction Then
                        kind = TokenKind.FunctionOpen
                        i = nextChar + 1
                    ElseIf word = "and" OrElse word = "or" OrElse word = "near" OrElse word = "span" Then
                        kind = TokenKind.BinaryOp
                    ElseIf word = "not" Then
                        kind = TokenKind.NotOp
                    Else
                        kind = TokenKind.Term
                    End If
                End If

                Select Case kind
                    Case TokenKind.Term
                        expectTerm = False
                    Case TokenKind.BinaryOp
                        If expectTerm Then
                            errPos = start : errDsc = "A term is missing before the operator."
                            Return False
                        End If
                        expectTerm = True
                        lastOpPos = start
                    Case TokenKind.NotOp
                        expectTerm = True
                        lastOpPos = start
                    Case TokenKind.Open, TokenKind.FunctionOpen
                        brackets.Push(New KeyValuePair(Of Integer, Boolean)(start, kind = TokenKind.FunctionOpen))
                        expectTerm = True
                        lastOpPos = start
                    ' A closing bracket needs an open one and a complete term before it, so "()"
                    ' and "(a AND)" fail here.
                    Case TokenKind.Close
                        If brackets.Count = 0 Then
                            errPos = start : errDsc = "There is no opening bracket for this bracket."
                            Return False
                        End If
                        If expectTerm Then
                            errPos = start : errDsc = "A term is missing before the bracket."
                            Return False
                        End If
                        brackets.Pop()
                    Case TokenKind.Comma
                        ' In "near(a, (b, c))" the second comma fails because the top bracket is a
                        ' plain one.
                        If brackets.Count = 0 OrElse Not brackets.Peek().Value OrElse expectTerm Then
                            errPos = start : errDsc = "A comma stands only between the arguments of near(...) or span(...)."
                            Return False
                        End If
                        expectTerm = True
                        lastOpPos = start
                End Select
            End While

            If brackets.Count > 0 Then
                ' With several brackets unclosed, the position reported is that of the innermost.
                errPos = brackets.Peek().Key : errDsc = "The bracket is not closed."
                Return False
            End If
            If expectTerm Then
                ' For "a AND" expectTerm is still true at the end, and errPos is 2, the start of
                ' AND.
                errPos = lastOpPos : errDsc = "A term is missing after the operator."
                Return False
            End If
            Return True
        End Function
    End Class

End Namespace
