' Checks a full-text search expression for two plain words that follow each other with no and, not
' or or between them, and reports where they are. CheckOperator lowercases a copy and has
' ReplaceFunctions overwrite each quoted phrase and each near(...) or span(...) call with a
' placeholder of the same length. The placeholder has no separator characters, so each one counts
' as a single word and positions still match the original text. FindFunctionEnd finds the closing
' quote or bracket for these replacements. The word scan runs only when TextMustContainOp finds a
' bracket or a spaced operator.
Imports IxsaLix.Tools
Imports Common.Diagnostics

Public Class FullTextOperatorChecker

    ''' <summary>
    ''' Returns False at the first pair of adjacent non-operator terms, setting outStart to the end
    ''' of the first term, outEnd to the start of the second, and outClipping to the original text
    ''' that spans both. On True the out parameters are left untouched. Example: if the terms of
    ''' (cat dog) are found as cat at 1 to 4 and dog at 5 to 8, then outStart is 4, outEnd is 5 and
    ''' outClipping is cat dog.
    ''' </summary>
    Public Shared Function CheckOperator(orgText As String, ByRef outClipping As String, ByRef outStart As Integer, ByRef outEnd As Integer) As Boolean
        Dim tempText As String
        Dim isOK As Boolean = True
        ' True while the previous term was a plain word; an operator clears it, so a second plain
        ' word in a row is the error case.
        Dim opFound As Boolean = False
        Dim lastPos As Integer = 0
        Dim actualPos As Integer = 0
        Dim newPos As Integer = 0
        Dim startClipping As Integer = 0
        Dim actualTerm As String = ""
        Dim specialChars As Char()

        ' Term separators: brackets, punctuation, space, tab, line feed and carriage return.
        specialChars = {"(", ")", ":", ";", ".", ",", "!", " ", Convert.ToChar(9), Convert.ToChar(10), Convert.ToChar(13)}

        tempText = orgText.ToLower

        Try
            tempText = tempText.ToLower

            ' Must run before the scan: placeholders keep the length of what they replace, so
            ' positions found in tempText also index orgText for the clipping.
            Call ReplaceFunctions(tempText)

            ' Without a bracket or a spaced and, not or or, the text is accepted unscanned, e.g.
            ' cat dog returns True.
            If TextMustContainOp(tempText) Then
                Do
                    ' The first GetNextPos result is taken as the start of the next term and the
                    ' second as its end; -1 for the start ends the scan, and -1 for the end means
                    ' the term runs to the end of the text.
                    newPos = Common.Tools.Text.GetNextPos(tempText, specialChars, actualPos, False, Common.Tools.Text.SearchDirection.Forward)
                    If newPos = -1 Then Exit Do
                    actualPos = Common.Tools.Text.GetNextPos(tempText, specialChars, newPos, True, Common.Tools.Text.SearchDirection.Forward)

                    If actualPos = -1 Then
                        actualPos = tempText.Length
                    End If

                    actualTerm = tempText.Substring(newPos, actualPos - newPos)
                    If actualTerm.Trim.Length > 0 Then
                        If IsOp(actualTerm) Then
                            opFound = False
                        Else
                            If opFound Then
                                outStart = lastPos
                                outEnd = newPos
                                outClipping = orgText.Substring(startClipping, actualPos - startClipping)

                                isOK = False
                                Exit Do
                            Else
                                opFound = True
                            End If
                        End If
                    End If

                    ' lastPos keeps the end and startClipping the start of the term just read, for
                    ' use in the report on the next term.
                    lastPos = actualPos
                    startClipping = newPos

                Loop
            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            ' Any exception is reported and the text is then accepted.
            isOK = True
        End Try

        Return isOK
    End Function

    Private Shared Function TextMustContainOp(inText As String) As Boolean
        Dim specailOps() As String
        Dim found As Boolean
        Dim s As String

        ' Operators count here only with a space on both sides of the trimmed text, so a lone
        ' operator at the very start or end is not matched.
        specailOps = {"(", ")", " and ", " not ", " or "}

        found = False

        inText = inText.Trim.ToLower

        For Each s In specailOps
            If inText.Contains(s) Then
                found = True
                Exit For
            End If
        Next

        Return found
    End Function

    Private Shared Function IsOp(inWord As String) As Boolean
        Dim ops() As String
        Dim found As Boolean
        Dim s As String

        ops = {"and", "not", "or"}

        found = False

        For Each s In ops
            ' Case-insensitive and ignoring surrounding whitespace.
            If s.Trim.ToLower.Equals(inWord.Trim.ToLower) Then
                found = True
                Exit For
            End If
        Next

        Return found
    End Function

    Private Shared Sub ReplaceFunctions(ByRef inText As String)
        Dim potLength As String
        Dim potStart As Integer
        Dim potEnd As Integer
        Dim potLengthInt As Integer
        Dim replaceMentText As String

        potStart = 0
        potEnd = 0
        potLengthInt = 0
        replaceMentText = ""

        'Ersätt alla möjliga fulltexter med <quote3##############>
        'allt inom "" ska bytas ut
        potLength = 0
        ' Quotes do not nest: the next quote closes the open one. The placeholder is cut to the
        ' span's length, e.g. the 9-char quoted abc def becomes <quote1#> and the 4-char quoted
        ' ab becomes <quo.
        While inText.Contains(Convert.ToChar(34))
            potLength = potLength + 1
            ' If FindFunctionEnd finds no closing quote, it leaves this preset value, so an
            ' unclosed quote is replaced through to the end of the text.
            potEnd = inText.Length - 1
            Call FindFunctionEnd(inText, Convert.ToChar(34), Convert.ToChar(34), 0, potStart, potEnd)

            potEnd = potEnd + 1
            potLengthInt = potEnd - 1 - potStart
            replaceMentText = ("<quote" & potLength.ToString & StrDup(Math.Max(potLengthInt - 7, 0), "#") & ">").Substring(0, potEnd - potStart)

            ' The placeholder holds no quote character, so each pass removes at least one quote
            ' and the loop ends.
            inText = inText.Substring(0, potStart) & replaceMentText & inText.Substring(potEnd)
        End While

        ' The search is for the exact text, so each spelling with zero to five spaces before the
        ' bracket needs its own call; quotes are already replaced, so near or span inside a phrase
        ' is not touched.
        Call ReplaceSingleFunction(inText, "near(", "near", "(", ")")
        Call ReplaceSingleFunction(inText, "near (", "near", "(", ")")
        Call ReplaceSingleFunction(inText, "near  (", "near", "(", ")")
        Call ReplaceSingleFunction(inText, "near   (", "near", "(", ")")
        Call ReplaceSingleFunction(inText, "near    (", "near", "(", ")")
        Call ReplaceSingleFunction(inText, "near     (", "near", "(", ")")


        Call ReplaceSingleFunction(inText, "span(", "span", "(", ")")
        Call ReplaceSingleFunction(inText, "span (", "span", "(", ")")
        Call ReplaceSingleFunction(inText, "span  (", "span", "(", ")")
        Call ReplaceSingleFunction(inText, "span   (", "span", "(", ")")
        Call ReplaceSingleFunction(inText, "span    (", "span", "(", ")")
        Call ReplaceSingleFunction(inText, "span     (", "span", "(", ")")


    End Sub

    Private Shared Sub ReplaceSingleFunction(ByRef inText As String, whileCondition As String, replaceMentText As String, sStart As String, sEnd As String)
        Dim potLength As String
        Dim potStart As Integer
        Dim potEnd As Integer
        Dim potLengthInt As Integer
        Dim replaceMentRowText As String

        potStart = 0
        potEnd = 0
        potLengthInt = 0
        replaceMentRowText = ""

        'Ersätt alla möjliga near och span med <near3##############> eller <span3##############>

        potLength = 0
        ' whileCondition2 is the name and spaces without the bracket. The search starts at the
        ' bracket, and potStart is then moved back by this length so the name is covered too.
        Dim whileCondition2 As String = whileCondition.Substring(0, whileCondition.Length - 1)
        Try
            While inText.Contains(whileCondition)
                potLength = potLength + 1
                Call FindFunctionEnd(inText, sStart, sEnd, inText.IndexOf(whileCondition) + whileCondition2.Length, potStart, potEnd)

                potEnd = potEnd + 1
                potStart = potStart - whileCondition2.Length
                potLengthInt = potEnd - 1 - potStart
                ' The # count makes the placeholder as long as the replaced text: near(a b) is 9
                ' chars, potLengthInt is 8, giving <near1##>. A call of 6 chars or fewer, such as
                ' near(), gives StrDup a negative count; the error is reported and the rest of the
                ' occurrences stay unreplaced.
                replaceMentRowText = "<" & replaceMentText & potLength.ToString & StrDup(potLengthInt - ("<" & replaceMentText & ">").Length, "#") & ">"

                inText = inText.Substring(0, potStart) & replaceMentRowText & inText.Substring(potEnd)
            End While
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets outStart to the first functionStart character at or after startPos and outEnd to the
    ''' character that brings the depth back to zero; outEnd keeps its passed-in value when the span
    ''' never closes.
    ''' </summary>
    Private Shared Sub FindFunctionEnd(inText As String, functionStart As String, functionEnd As String, startPos As Long, ByRef outStart As Integer, ByRef outEnd As Integer)
        Dim potLength As Integer
        Dim potFirstChar As Char
        Dim potLastChar As Char
        Dim actDepth As Integer
        Dim parentedChar() As Char
        Dim parentedComplete As Boolean

        'Parantesen ska balanseras och det räknas lite extra

        actDepth = 0
        potLength = 0
        potFirstChar = functionStart.Substring(0, 1)
        potLastChar = functionEnd.Substring(0, 1)
        parentedChar = inText.ToLower.ToCharArray
        parentedComplete = False
        outStart = -1

        For i = startPos To parentedChar.Length - 1
            If parentedChar(i).Equals(potFirstChar) Then
                If outStart = -1 Then
                    outStart = i
                End If

                If potFirstChar.Equals(potLastChar) Then 'if start char and end char are teh same, only the first found is considered. The end char doesent matter.
                    ' With the same character at both ends, depth toggles between 0 and 1, so the
                    ' second quote always closes the first.
                    If actDepth Mod 2 = 1 Then
                        actDepth = actDepth - 1
                    Else
                        actDepth = actDepth + 1
                    End If
                Else
                    actDepth = actDepth + 1  'Antalet lika många  ["], inte nödvändigtvis []
                End If
                ' Keeps the loop from stopping at depth zero before any opening character has been
                ' seen.
                parentedComplete = True
            ElseIf parentedChar(i).Equals(potLastChar) Then
                actDepth = actDepth - 1
            End If
            If parentedComplete AndAlso actDepth = 0 Then
                outEnd = i
                Exit For
            End If
        Next

    End Sub

End Class
