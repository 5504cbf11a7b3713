Imports System.Collections.Generic

Namespace Tools
''' <summary>
''' Class to handle various operations with text
''' </summary>
''' <remarks></remarks>
Public Class Text

#Region " Enums "

    ''' <summary>
    ''' Identifies a search direction within a text
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SearchDirection
        forward = 1
        backward = 2
    End Enum

#End Region

#Region " Public Shared Functions "

    ''' <summary>
    ''' Split a string to an array of substrings
    ''' </summary>
    ''' <param name="inSeparator">Separator string to split at</param>
    ''' <param name="inText">Text to split</param>
    ''' <returns>array of substrings</returns>
    ''' <remarks></remarks>
    Public Shared Function Split(ByVal inSeparator As String, ByRef inText As String) As String()
        ' Splits at exact, case-sensitive matches of the whole separator. Empty pieces between
        ' adjacent separators are kept. A leading separator gives a first "". A trailing separator
        ' adds no final "". Example: Split("--", "a--b----c--") returns {"a","b","","c"}.
        Dim chText() As Char = inText.ToCharArray
        Dim idx As Integer
        Dim lastPos As Integer
        Dim sepLen As Integer
        Dim sepStartPos As Integer = 0
        Dim sepvalue As String = ""
        Dim result(0) As String
        lastPos = 0

        sepLen = inSeparator.Length
        sepStartPos = 0
        idx = 0

        ' Starts as a zero-length array, so empty text or text with no separator inside gives no
        ' or one element. The array grows by one slot per piece.
        ReDim result(-1)

        For i As Integer = 0 To chText.Length - sepLen
            sepvalue = New String(chText, i, sepLen)
            If sepvalue.Equals(inSeparator) Then
                sepStartPos = i
                ReDim Preserve result(idx)
                result(idx) = New String(chText, lastPos, sepStartPos - lastPos)
                lastPos = sepStartPos + sepLen
                idx += 1
                ' Skips past the matched separator, so overlapping matches are not split twice.
                ' Example: Split("aa", "aaa") returns {"","a"}.
                i += (sepLen - 1)
            End If
        Next
        ' The tail is added only when it is non-empty.
        If lastPos < chText.Length Then
            ReDim Preserve result(idx)
            result(idx) = New String(chText, lastPos, chText.Length - lastPos)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Convert a string of id's to array of long
    ''' </summary>
    ''' <param name="inString">string to convert</param>
    ''' <param name="inSeparator">separator character</param>
    ''' <returns>array of ids</returns>
    ''' <remarks></remarks>
    Public Shared Function IdListToLongArray(ByVal inString As String, ByVal inSeparator As String) As Integer()
        ' Nothing or "" gives an empty array. Only the first character of inSeparator is used.
        If String.IsNullOrEmpty(inString) Then
            Return New Integer() {}
        End If
        Return StringArrayToLongArray(inString.Split(CChar(inSeparator)))
    End Function

    ''' <summary>
    ''' Convert a string array of numbers to an array of longs
    ''' </summary>
    ''' <param name="valLstStr">List of values as string to convert</param>
    ''' <returns>Integer list</returns>
    ''' <remarks></remarks>
    Public Shared Function StringArrayToLongArray(ByVal valLstStr() As String) As Integer()
        ' The output always has the same length as the input, so positions stay aligned. Empty or
        ' non-numeric entries become 0.
        Dim result(-1) As Integer
        Dim stringVal As String

        If valLstStr.Length > 0 Then
            ReDim Preserve result(valLstStr.Length - 1)
            For i As Integer = 0 To valLstStr.Length - 1
                stringVal = valLstStr(i)
                If String.IsNullOrEmpty(stringVal) Then
                    result(i) = 0
                ElseIf IsNumeric(stringVal) Then
                    ' A value outside the Integer range throws OverflowException in CInt. It is
                    ' not caught here.
                    result(i) = CInt(Convert.ToInt64(stringVal))
                Else
                    result(i) = 0
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Convert a ArrayList to a String array
    ''' </summary>
    ''' <param name="inLst">List to be converted (items must have Implemented toString method!)</param>
    ''' <returns>String array as result</returns>
    ''' <remarks></remarks>
    Public Shared Function ArrayListToStringArray(ByVal inLst As ArrayList) As String()
        Dim i As Object
        Dim retLst As New List(Of String)

        ' A Nothing item throws NullReferenceException on ToString.
        For Each i In inLst
            retLst.Add(i.ToString())
        Next
        Return retLst.ToArray
    End Function

    ''' <summary>
    ''' Insert new line characters into text to fit into maximum width
    ''' </summary>
    ''' <param name="inText">Text to wrap</param>
    ''' <param name="inFont">Font to check text size</param>
    ''' <param name="maxWidth">Maximum width validate text size against</param>
    ''' <returns>Text with wrap characters</returns>
    ''' <remarks></remarks>
    Public Shared Function WrapText(ByVal inText As String, ByVal inFont As Font, ByVal maxWidth As Integer) As String
        ' Walks word by word. It measures the text from the current line start to the end of the
        ' current word. When that exceeds maxWidth, it records a break at the end of the previous
        ' word. A single word wider than maxWidth is never split.
        Dim inserList As New ArrayList
        Dim actStart As Integer
        Dim nextPos As Integer
        Dim lastPoint As Integer = 0
        Dim lastSpace As Integer = 0
        Dim lastLineBegin As Integer = 0
        Dim fitsInside As Boolean = True
        Dim strSize As Integer = 0

        Do While (fitsInside)
            ' nextPos is the start of the next word. lastPoint then becomes the separator that
            ' ends it, or the text length for the last word.
            nextPos = GetNextPos(inText, lastPoint, False)
            If nextPos > -1 Then
                lastPoint = GetNextPos(inText, nextPos, True)
                If lastPoint = -1 Then
                    lastPoint = inText.Length
                    fitsInside = False
                End If
                strSize = GetTextSize(inText.Substring(lastLineBegin, lastPoint - lastLineBegin), inFont).Width
                If strSize > maxWidth AndAlso lastSpace > lastLineBegin Then
                    ' The break index is the separator position, so the new line begins with that
                    ' separator, for example the space.
                    inserList.Add(lastSpace)
                    lastLineBegin = lastSpace
                End If
                lastSpace = lastPoint
            Else
                fitsInside = False
            End If
        Loop
        ' Inserts from the highest index down, so earlier insertions do not shift positions still
        ' to be used.
        For i As Integer = inserList.Count - 1 To 0 Step -1
            actStart = CInt(inserList(i))
            inText = inText.Insert(actStart, Environment.NewLine)
        Next
        Return inText
    End Function

    ''' <summary>
    ''' Test font to be displayable on a graphics context
    ''' </summary>
    ''' <param name="inText">Text to check</param>
    ''' <param name="inFont">Font to check</param>
    ''' <returns>Size of the text, if displayed in font</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTextSize(ByRef inText As String, ByVal inFont As Font) As Size
        ' Measures with a Graphics from a new Control on every call, so results follow that
        ' control's display resolution.
        Using c As Control = New Control
            Using g As Graphics = c.CreateGraphics()
                Return GetTextSize(g, inText, inFont)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Test font to be displayable on a graphics context
    ''' </summary>
    ''' <param name="g">Context to check</param>
    ''' <param name="inText">Text to check</param>
    ''' <param name="inFont">Font to check</param>
    ''' <returns>Size of the text, if displayed in font</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTextSize(ByVal g As Graphics, ByRef inText As String, ByVal inFont As Font) As Size
        Dim sSize As New Size(0, 0)
        Dim sizeF As SizeF
        sizeF = g.MeasureString(inText, inFont)
        ' CInt rounds to the nearest integer, with halves going to even: 10.5 becomes 10 and 11.5
        ' becomes 12.
        sSize = New Size(CInt(sizeF.Width), CInt(sizeF.Height))
        Return sSize
    End Function

    ''' <summary>
    ''' Get next word in text starting from position
    ''' </summary>
    ''' <param name="inText">Text to check</param>
    ''' <param name="inPos">Starting position</param>
    ''' <returns>Text of next word</returns>
    ''' <remarks></remarks>
    Public Shared Function GetNextWord(ByVal inText As String, ByVal inPos As Integer) As String
        Dim endPos As Integer
        Dim startPos As Integer
        Try
            ' The word starts after the first separator at or after inPos. If inPos is inside a
            ' word, the following word is returned, not that one.
            startPos = GetNextPos(inText, inPos, True, SearchDirection.forward)
            If startPos = -1 Then
                Return ""
            End If
            startPos += 1
            endPos = GetNextPos(inText, startPos, True, SearchDirection.forward)
            If endPos = -1 Then
                endPos = inText.Length
            End If
            Return inText.Substring(startPos, endPos - startPos)
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Retrieve a word e.g. for a double click event from a position
    ''' </summary>
    ''' <param name="inText">Text to check</param>
    ''' <param name="inPos">Position to check</param>
    ''' <returns>Text of the word</returns>
    ''' <remarks></remarks>
    Public Shared Function GetWordFromPosition(ByVal inText As String, ByVal inPos As Integer) As String
        Dim endPos As Integer
        Dim startPos As Integer

        Try
            ' Looks for the separator at or before inPos and the one at or after it. Example: "ab
            ' cd" with inPos 3 gives start 3, end 5, so the result is "cd". If inPos is on a
            ' separator or equals the text length, an exception is reported and "" is returned.
            startPos = GetNextPos(inText, inPos, True, SearchDirection.backward)
            endPos = GetNextPos(inText, inPos, True, SearchDirection.forward)
            startPos += 1
            If endPos = -1 Then
                endPos = inText.Length
            End If
            Return inText.Substring(startPos, endPos - startPos)
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the next position of possible separator character or non separator character if searchSep is false
    ''' </summary>
    ''' <param name="inText">Text to check</param>
    ''' <param name="startPos">Starting position</param>
    ''' <param name="searchSep">If true, then separator will be searched. Non separation characters if false</param>
    ''' <returns>position of next separator character or non separator, -1 not set</returns>
    ''' <remarks></remarks>
    Public Shared Function GetNextPos(ByRef inText As String, ByVal startPos As Integer, ByVal searchSep As Boolean) As Integer
        Return GetNextPos(inText, GetSeparatorArray, startPos, searchSep)
    End Function

    ''' <summary>
    ''' Returns the next position of possible separator character or non separator character if searchSep is false
    ''' </summary>
    ''' <param name="inText">Text to check</param>
    ''' <param name="inSepArr">Separator array (e.g with getSeparatorArray)</param>
    ''' <param name="startPos">Starting position</param>
    ''' <param name="searchSep">If true, then separator will be searched. Non separation characters if false</param>
    ''' <returns>position of next separator character or non separator, -1 not set</returns>
    ''' <remarks></remarks>
    Public Shared Function GetNextPos(ByRef inText As String, ByVal inSepArr As Char(), ByVal startPos As Integer, ByVal searchSep As Boolean) As Integer
        Return GetNextPos(inText, inSepArr, startPos, searchSep, SearchDirection.forward)
    End Function
    ''' <summary>
    ''' Returns the next position of possible separator character or non separator character if searchSep is false
    ''' </summary>
    ''' <param name="inText">Text to check</param>
    ''' <param name="startPos">Starting position</param>
    ''' <param name="searchSep">If true, then separator will be searched. Non separation characters if false</param>
    ''' <returns>position of next separator character or non separator, -1 not set</returns>
    ''' <remarks></remarks>
    Public Shared Function GetNextPos(ByRef inText As String, ByVal startPos As Integer, ByVal searchSep As Boolean, ByVal d As SearchDirection) As Integer
        Return GetNextPos(inText, GetSeparatorArray, startPos, searchSep, d)
    End Function

    ''' <summary>
    ''' Returns the next position of possible separator character or non separator character if searchSep is false
    ''' </summary>
    ''' <param name="inText">Text to check</param>
    ''' <param name="inSepArr">Separator array (e.g with getSeparatorArray)</param>
    ''' <param name="startPos">Starting position</param>
    ''' <param name="searchSep">If true, then separator will be searched. Non separation characters if false</param>
    ''' <returns>position of next separator character or non separator, -1 not set</returns>
    ''' <remarks></remarks>
    Public Shared Function GetNextPos(ByRef inText As String, ByVal inSepArr As Char(), ByVal startPos As Integer, ByVal searchSep As Boolean, ByVal d As SearchDirection) As Integer
        ' searchSep True finds the first separator and False finds the first non-separator. Both
        ' include startPos itself. Forward from at or beyond the end gives -1. Backward from an
        ' index outside the text throws IndexOutOfRangeException to the caller.
        Dim textArr() As Char = inText.ToCharArray
        Dim endPos As Integer = -1
        Dim endLoop As Integer = 0
        Dim incrLoop As Integer = 0
        If d = SearchDirection.forward Then
            endLoop = textArr.Length - 1
            incrLoop = 1
        ElseIf d = SearchDirection.backward Then
            endLoop = 0
            incrLoop = -1
        End If

        For i As Integer = startPos To endLoop Step incrLoop
            If searchSep = IsSep(textArr(i), inSepArr) Then
                endPos = i
                Exit For
            End If
        Next
        Return endPos
    End Function

    ''' <summary>
    ''' Check, wether a character is a separator character
    ''' </summary>
    ''' <param name="inC">Character to test</param>
    ''' <param name="inCArr">Array with separator characters to check</param>
    ''' <returns>True if is a separator</returns>
    ''' <remarks></remarks>
    Private Shared Function IsSep(ByVal inC As Char, ByVal inCArr() As Char) As Boolean
        Dim retVal As Boolean = False
        Dim testStr As String = inC.ToString
        For Each sepVal As Char In inCArr
            If sepVal.Equals(inC) Then
                retVal = True
                Exit For
            End If
        Next
        Return retVal
    End Function

    ''' <summary>
    ''' Returns the array of separator characters
    ''' </summary>
    ''' <returns>array of separator characters</returns>
    ''' <remarks></remarks>
    Private Shared Function GetSeparatorArray() As Char()
        ' Built anew on each call. Characters not listed, such as hyphens, apostrophes and
        ' brackets, count as part of a word.
        Dim retArr(9) As Char
        retArr(0) = CChar(":")
        retArr(1) = CChar(";")
        retArr(2) = CChar(".")
        retArr(3) = CChar(",")
        retArr(4) = CChar("!")
        retArr(5) = CChar("?")
        retArr(6) = CChar(" ")
        retArr(7) = CChar(vbTab)
        retArr(8) = CChar(vbLf)
        retArr(9) = CChar(vbCr)
        Return retArr
    End Function

    ''' <summary>
    ''' Get occurences of a string in a text
    ''' </summary>
    ''' <param name="inText">Text to search</param>
    ''' <param name="stringToSearch">String to search</param>
    ''' <returns>Count of occurences</returns>
    ''' <remarks></remarks>
    Public Shared Function GetOccurenceCount(ByRef inText As String, ByVal stringToSearch As String) As Integer
        Dim count As Integer = 0
        ' A Nothing inText throws inside the Try, is reported, and gives 0.
        Try
            Dim idx As Integer = 0
            Dim lastidx As Integer = 0
            Do While idx > -1
                idx = inText.IndexOf(stringToSearch, lastidx)
                If idx > -1 Then
                    count = count + 1
                    lastidx = idx + 1
                End If
            Loop
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
            count = 0
        End Try
        Return count
    End Function

    ''' <summary>
    ''' Checks whether a text contains uppercase only 
    ''' </summary>
    ''' <param name="txt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsCompletlyUppercase(ByVal txt As String) As Boolean

        ' An empty string returns True.
        For i As Long = 0 To (txt.Length - 1)

            Dim letter As String = txt.Substring(CInt(i), 1)

            ' A character fails only if it is already lowercase and has a distinct uppercase form.
            ' Digits, punctuation and uncased letters pass, so "ABC-12" is True and "ABc" is
            ' False. Casing follows the current culture.
            If letter.ToLower = letter Then
                If letter.ToLower <> letter.ToUpper Then
                    Return False
                End If
            End If
        Next

        Return True

    End Function

    ''' <summary>A count with group separators of the current culture, e.g. 12345 as "12,345".</summary>
    Public Shared Function FormatNum(ByVal num As Long) As String
        Return num.ToString("#,##0")
    End Function

#Region "Sorter"

    ''' <summary>
    ''' Sort a string array
    ''' </summary>
    ''' <remarks></remarks>
    Class Sorter
        Dim idxStartSort As Integer = 0
        Dim idxEndSort As Integer = 0

        ''' <summary>
        ''' Sort a string array (sort order is based on .Net sorting algorithm). Array is changed and sorted.
        ''' </summary>
        ''' <param name="strList">Array to sort</param>
        ''' <remarks></remarks>
        Public Shared Sub SortStringList(ByRef strList() As String)
            Dim s As New Sorter
            s.Sort(strList)
        End Sub

        ''' <summary>
        ''' Sort a string array (sort order is based on .Net sorting algorithm)
        ''' </summary>
        ''' <param name="strList">Array to sort</param>
        ''' <remarks></remarks>
        Sub Sort(ByRef strList() As String)
            ' Sorts in place with the default culture-sensitive string comparison. A Nothing array
            ' throws ArgumentNullException.
            Array.Sort(strList)
        End Sub

    End Class

#End Region

#Region "StringBuilder"

    ''' <summary>
    ''' Class to handle high performance strings. It still extends the memory without needing more than current size + textbuffersize of memory, which is not deallocated
    ''' </summary>
    ''' <remarks></remarks>
    Class StringBuilder

        ''' <summary>
        ''' Within Text, the name StringBuilder refers to this class rather than
        ''' System.Text.StringBuilder. The buffer only grows and is never shrunk.
        ''' </summary>
        Dim stringBuffer(-1) As Char
        Dim bufferStep As Long = 100000
        Dim actBufferPos As Long = 0

        ''' <summary>
        ''' Initialize buffer string buffer with 100,000
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            Init(100000)
        End Sub

        ''' <summary>
        ''' Initialize the character buffer to given size
        ''' </summary>
        ''' <param name="inBufferStep">Actual buffer size</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal inBufferStep As Long)
            Init(inBufferStep)
        End Sub

        ''' <summary>
        ''' Set the bufferStep to given size
        ''' </summary>
        ''' <param name="inBufferStep">Buffer extension size</param>
        ''' <remarks></remarks>
        Private Sub Init(ByVal inBufferStep As Long)
            bufferStep = inBufferStep
            ' Empties the buffer before the first extension, so capacity starts at exactly
            ' bufferStep.
            ReDim Preserve stringBuffer(-1)
            extendBuffer(bufferStep)
        End Sub

        ''' <summary>
        ''' Get current buffer data as string (including whitespaces)
        ''' </summary>
        ''' <returns>complete buffered data</returns>
        ''' <remarks></remarks>
        Public Overrides Function toString() As String
            ' Returns only the characters written so far, never the unused capacity.
            Return New String(stringBuffer, 0, CInt(actBufferPos))
        End Function

        ''' <summary>
        ''' Append a character array
        ''' </summary>
        ''' <param name="inString">Character to be appended</param>
        ''' <remarks></remarks>
        Public Sub Append(ByRef inString As String)
            Me.Append(inString.ToCharArray)
        End Sub

        ''' <summary>
        ''' Append a character array
        ''' </summary>
        ''' <param name="inChar">Character to be appended</param>
        ''' <remarks></remarks>
        Public Sub Append(ByRef inChar() As Char)
            ' Grows by bufferStep when that is enough, otherwise by exactly the appended length.
            ' Example with step 100000: buffer 100000 at position 99990, appending 20 chars grows
            ' it to 200000. Appending 150000 chars grows it to 250000.
            If actBufferPos + inChar.Length > stringBuffer.Length Then
                If stringBuffer.Length + bufferStep >= actBufferPos + inChar.Length Then
                    extendBuffer(bufferStep)
                Else
                    extendBuffer(inChar.Length)
                End If
            End If
            addCharacter(inChar)
        End Sub

        ''' <summary>
        ''' Append a character array to the buffer
        ''' </summary>
        ''' <param name="inChar">Character to append</param>
        ''' <remarks></remarks>
        Private Sub addCharacter(ByRef inChar() As Char)
            Array.Copy(inChar, 0, stringBuffer, actBufferPos, inChar.Length)
            actBufferPos = actBufferPos + inChar.Length
        End Sub

        ''' <summary>
        ''' Resize the character array
        ''' </summary>
        ''' <param name="extendSize">Increase buffer with extendSize</param>
        ''' <remarks></remarks>
        Private Sub extendBuffer(ByVal extendSize As Long)
            ' CInt caps capacity at the Integer range. A larger total throws OverflowException.
            ReDim Preserve stringBuffer(CInt(stringBuffer.Length + extendSize) - 1)
        End Sub

    End Class

#End Region

#End Region

End Class

Public Class UniqueKey

    Private meRandom As Random = Nothing
    Private intVal As Integer = 0

    Public Shared Function CreateKey() As Integer
        Return GlobMain.Glob2._UniqKey.GetNew()
    End Function

    Public Function GetNew() As Integer
        ' Returns values from -1 to Integer.MaxValue - 1, because the upper bound is exclusive.
        ' Values can repeat.
        Return Random.Next(-1, Integer.MaxValue)
    End Function

    Private ReadOnly Property Random() As Random
        Get
            If meRandom Is Nothing Then
                ' The seed is only the current millisecond (0–999). Instances created within the
                ' same millisecond produce identical sequences.
                meRandom = New Random(Date.Now.Millisecond)
            End If
            Return meRandom
        End Get
    End Property

End Class
End Namespace
