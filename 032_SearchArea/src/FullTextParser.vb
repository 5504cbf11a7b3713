' Collects the words and quoted phrases of every full-text condition in a search object, including
' those in sub-searches, as one comma-separated string. GetFullTextTerms picks fields whose
' condition type is ft or ftfp. ParseSearchStr splits their text with GetNextWord and drops
' operators, numbers and empty words.
Imports IxsaLix.Types.Search
Imports SearchObject = IxsaLix.Types.Search.[Object]

Public Class FullTextParser

    Public Shared Function GetFullTextTerms(sObj As SearchObject) As String

        Dim result As String = ""
        For Each field As Field In sObj.fields.Values

            If field.isSubSearch Then
                result += "," + GetFullTextTerms(field.subSearchObj)
            Else
                If ContFinal.GetTypeFromXML(field.xmlCond) = "ft" Or ContFinal.GetTypeFromXML(field.xmlCond) = "ftfp" Then
                    Dim ftSearchStr As String = SBPhrase.GetTextFromXML(field.xmlCond)
                    Dim ftArguments() As String = ParseSearchStr(ftSearchStr)
                    result += "," + String.Join(", ", ftArguments)
                End If
            End If

        Next

        ' Each part is appended with a leading comma; trimming removes the one before the first
        ' part.
        Return result.Trim(","c)
    End Function

    Private Shared Function ParseSearchStr(SearchStr As String) As String()
        Dim ResultArray As New List(Of String)

        Dim tempStrA As String = ""

        'Reset Variables
        Dim tempNum As Int64 = 0
        Dim position As Integer = 0

        'Remove brackets for easier handling
        SearchStr = SearchStr.Replace("(", " ")
        SearchStr = SearchStr.Replace(")", " ")
        SearchStr = SearchStr.Replace(",", " ")
        SearchStr = SearchStr.Replace(Convert.ToChar(13), " ")
        SearchStr = SearchStr.Replace(Convert.ToChar(10), " ")

        ' process seachstr and store words in array.
        Do Until position = SearchStr.Length
            GetNextWord(SearchStr, position, tempStrA, position)
            ' A failed parse sets tempNum to 0, so this test drops only words that parse to a
            ' non-zero number; 0 itself is dropped by the last clause. Example: cat near 5
            ' followed by the quoted phrase red car gives cat and red car.
            Int64.TryParse(tempStrA, tempNum)
            If tempNum = 0 And tempStrA.ToLower <> "and" And tempStrA.ToLower <> "or" And tempStrA.ToLower <> "near" And tempStrA.ToLower <> "span" And tempStrA.ToLower <> "" And tempStrA.ToLower <> "not" And tempStrA <> "0" Then
                ResultArray.Add(tempStrA)
            End If
        Loop

        Return ResultArray.ToArray
    End Function

    ''' <summary>
    ''' Reads one word at actualPosition: either a quoted phrase without its quotes, ending after
    ''' the closing quote, or the text up to the next space. A space at actualPosition gives an
    ''' empty word and steps one character on, and the caller discards the empty word.
    ''' </summary>
    Private Shared Sub GetNextWord(SearchStr As String, actualPosition As Integer, ByRef Word As String, ByRef newPosition As Integer)
        Dim tempChar As String = SearchStr.Substring(actualPosition, 1)

        'Quotefound, find the next quote
        If tempChar = Chr(34) Then

            newPosition = SearchStr.IndexOf(Chr(34), actualPosition + 1)
            Word = SearchStr.Substring(actualPosition + 1, newPosition - actualPosition - 1)
            newPosition = newPosition + 1
        Else

            newPosition = SearchStr.IndexOf(" ", actualPosition)

            If newPosition <> -1 Then
                Word = SearchStr.Substring(actualPosition, newPosition - actualPosition)
                If Word = "" Then
                    newPosition = newPosition + 1
                End If
            Else
                Word = SearchStr.Substring(actualPosition, SearchStr.Length - actualPosition)
                newPosition = SearchStr.Length
            End If

        End If

    End Sub

End Class
