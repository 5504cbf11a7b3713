' Parses a classification key into an IPCItem by splitting it into up to 15 sections of letters or
' digits in a fixed order. First "/ " and runs of spaces are collapsed, and CutDescription drops
' trailing description words. A scan then fills the sections in order, each one checked against a
' ClassRule from GetRuleList. A separator, a change of character kind or an over-long run moves
' the scan to the next section. Nothing is returned when the key does not fit the rules.
Imports System.Convert
Public Class IPCStringParser
    ''' <summary>
    ''' Matched records that the section has accepted a character, which decides whether a change of
    ''' kind starts the next section or fails the parse.
    ''' </summary>
    Private Class ClassRule
        Public Property Matched As Boolean = False
        Private meMaxLength As Integer = 0
        Private meIsNumeric As Boolean = False

        Public Sub New(inIsNumeric As Boolean, inMaxLength As Integer)
            meMaxLength = inMaxLength
            meIsNumeric = inIsNumeric
        End Sub

        Public ReadOnly Property MaxLength() As Integer
            Get
                Return meMaxLength
            End Get
        End Property

        Public ReadOnly Property IsNumeric() As Boolean
            Get
                Return meIsNumeric
            End Get
        End Property
    End Class

    Public Function CreateItemFromKey(key As String) As IPCItem
        Dim sInput As String = key   ' Store the original input

        key = key.Replace("/ ", " ")  ' "/ " removing
        key = key.Replace("    ", " ")  ' 4 Blanks removing
        key = key.Replace("   ", " ")  ' 3 Blanks removing
        key = key.Replace("  ", " ")  ' and 2 Blanks..    
        key = CutDescription(key)     ' Cut the description

        ' The table is built fresh for each call, because Matched changes during parsing and has
        ' to start False.
        Dim rules As Dictionary(Of Integer, ClassRule) = GetRuleList()
        Dim newItem As New IPCItem
        Dim chars = key.ToCharArray()
        Dim secNr As Integer = 1
        Dim curRule As ClassRule = rules(secNr)
        Dim tmpSection As New List(Of Char)
        Dim cAdded As Boolean = False
        Dim parseFail As Boolean = False

        ' for_i_all_characters
        For i As Integer = 0 To chars.Length - 1
            If IsValidChar(chars(i)) Then
                ' Is Char turning into the other group character or is the same group
                If curRule.IsNumeric = IsNumeric(chars(i)) Then
                    curRule.Matched = True
                    tmpSection.Add(chars(i))
                    ' use char or not
                    If tmpSection.Count <= curRule.MaxLength Then
                        ' Runs for every accepted character, so the field always holds the run so
                        ' far.
                        SetItemClass(newItem, secNr, New String(tmpSection.ToArray))
                        cAdded = True
                    Else
                        cAdded = False
                        i -= 1
                    End If
                Else
                    ' separation
                    If curRule.Matched Then
                        cAdded = False
                        i -= 1
                    Else
                        cAdded = False
                        parseFail = True
                        Exit For
                    End If
                End If
            Else
                ' Spaces, slashes and other non-alphanumeric characters close the current section
                ' even if it matched nothing.
                cAdded = False
            End If

            If Not cAdded Then
                tmpSection.Clear()
                ' next
                secNr += 1
                If rules.ContainsKey(secNr) Then
                    curRule = rules(secNr)
                Else
                    Exit For
                End If
            End If
        Next
        If parseFail Then
            Return Nothing
        Else
            ' Only a key whose last character was accepted yields an item, so "A01B 1/" returns
            ' Nothing. The string fields are uppercased so that "a01b" parses the same as "A01B".
            If cAdded Then
                newItem.C1 = newItem.C1.ToUpper
                newItem.C3 = newItem.C3.ToUpper
                newItem.C5 = newItem.C5.ToUpper
                newItem.C6 = newItem.C6.ToUpper
                newItem.C8 = newItem.C8.ToUpper
                newItem.C10 = newItem.C10.ToUpper
                newItem.C12 = newItem.C12.ToUpper
                newItem.C14 = newItem.C14.ToUpper
                newItem.C15 = newItem.C15.ToUpper
                Return newItem
            Else
                Return Nothing
            End If
        End If
    End Function

    Private Sub SetItemClass(ByRef itm As IPCItem, c As Integer, val As String)
        Select Case c
            Case 1 : itm.C1 = val
            Case 2 : itm.C2 = ToInt32(val)
            Case 3 : itm.C3 = val
            Case 4 : itm.C4 = ToInt32(val)
            Case 5 : itm.C5 = val
            Case 6 : itm.C6 = val
            Case 7 : itm.C7 = ToInt32(val)
            Case 8 : itm.C8 = val
            Case 9 : itm.C9 = ToInt32(val)
            Case 10 : itm.C10 = val
            Case 11 : itm.C11 = ToInt32(val)
            Case 12 : itm.C12 = val
            Case 13 : itm.C13 = ToInt32(val)
            Case 14 : itm.C14 = val
            Case 15 : itm.C15 = val
        End Select
    End Sub

    ''' <summary>
    ''' Keeps the leading words up to the first one that IsWord treats as text: "A01B 1/00 Hand
    ''' tools" becomes "A01B 1/00". If the first word is text the result is empty, and if no word is
    ''' text the input comes back unchanged.
    ''' </summary>
    Private Function CutDescription(inText As String) As String
        Dim usedText As String = inText.Trim
        Dim cutTextAnz As Integer = -1
        Dim words() As String = usedText.Split(" ")
        Dim isTextPart As Boolean = False
        If words.Length > 0 Then
            For i As Integer = 0 To words.Length - 1
                If IsWord(words(i)) Then
                    isTextPart = True
                    Exit For
                Else
                    cutTextAnz = i
                End If
            Next
            If isTextPart Then
                Dim myList As String = ""
                For i As Integer = 0 To cutTextAnz
                    myList = myList & words(i) & " "
                Next
                Return myList.Trim
            Else
                Return inText
            End If
        Else
            Return inText
        End If
    End Function

    ''' <summary>
    ''' A word counts as text once two characters in a row are neither digits nor slashes, so "A01B"
    ''' is not text but "Hand" is.
    ''' </summary>
    Private Function IsWord(inWord As String) As Boolean
        Dim worderList As Char() = inWord.Trim.ToCharArray()
        Dim charCount As Integer = 0
        Dim foundWord As Boolean = False
        For i As Integer = 0 To worderList.Length - 1
            If IsNumeric(worderList(i)) Or worderList(i) = "/" Or worderList(i) = "\" Then
                charCount = 0
            Else
                charCount += 1
                If charCount > 1 Then
                    foundWord = True
                    Exit For
                End If
            End If
        Next
        Return foundWord
    End Function

    ''' <summary>
    ''' Only the ASCII digits 0 to 9 count. Inside this class, calls to IsNumeric use this method.
    ''' </summary>
    Private Function IsNumeric(c As Char) As Boolean
        Return ToInt32(c) >= 48 And ToInt32(c) <= 57
    End Function

    Private Function IsValidChar(c As Char) As Boolean
        Dim asc = ToInt32(c)
        ' Visual Basic ranks And above Or, so each range is tested as one pair.
        If asc >= 48 And asc <= 57 Or asc >= 65 And asc <= 90 Or asc >= 97 And asc <= 122 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Sections in key order, each with its kind and maximum length: letter, 2 digits, letter, 4
    ''' digits, 6 digits, letter, 3 digits, letter, 3 digits, letter, 2 digits, letter, 2 digits,
    ''' letter, letter.
    ''' </summary>
    Private Function GetRuleList() As Dictionary(Of Integer, ClassRule)
        Dim rules As New Dictionary(Of Integer, ClassRule)
        rules.Add(1, New ClassRule(False, 1))
        rules.Add(2, New ClassRule(True, 2))
        rules.Add(3, New ClassRule(False, 1))
        rules.Add(4, New ClassRule(True, 4))
        rules.Add(5, New ClassRule(True, 6))
        rules.Add(6, New ClassRule(False, 1))
        rules.Add(7, New ClassRule(True, 3))
        rules.Add(8, New ClassRule(False, 1))
        rules.Add(9, New ClassRule(True, 3))
        rules.Add(10, New ClassRule(False, 1))
        rules.Add(11, New ClassRule(True, 2))
        rules.Add(12, New ClassRule(False, 1))
        rules.Add(13, New ClassRule(True, 2))
        rules.Add(14, New ClassRule(False, 1))
        rules.Add(15, New ClassRule(False, 1))
        Return rules
    End Function

End Class
