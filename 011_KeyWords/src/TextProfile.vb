Imports System.Text.RegularExpressions

''' <summary>
''' A word of a text profile with its count and its share of all counted words (Score, in percent).
''' </summary>
Public Class Word
    Public Word As String = ""
    Public WordCount As Integer = 0
    Public Score As Double = 0
End Class

''' <summary>
''' Collects the words of texts. The section tag of ProcessText is 0 for free text and 1 to 4 for
''' title, abstract, claims and description.
''' </summary>
Public Class TextProfileCreator
    Private ReadOnly mWords As New List(Of KeyValuePair(Of String, Integer))

    Public Sub ProcessText(ByVal lng As String, ByVal text As String, ByVal section As Integer)
        If String.IsNullOrEmpty(text) Then Return
        For Each m As Match In Regex.Matches(text, "[\p{L}\p{N}]+(?:[-'][\p{L}\p{N}]+)*")
            mWords.Add(New KeyValuePair(Of String, Integer)(m.Value, section))
        Next
    End Sub

    ''' <summary>
    ''' Counts the collected words: stop words (German and English) left out when withoutStopWords,
    ''' case kept when caseSensitive (else lower case), pure numbers counted only when withNumbers.
    ''' </summary>
    Public Function GetTextprofile(ByVal withoutStopWords As Boolean, ByVal caseSensitive As Boolean, ByVal withNumbers As Boolean) As TextProfile
        Dim profile As New TextProfile
        For Each w In mWords
            Dim key As String = If(caseSensitive, w.Key, w.Key.ToLower)
            If withoutStopWords AndAlso cSearchConverter.StoppWordList.IsStpWrd(w.Key.ToLower) Then Continue For
            If Not withNumbers AndAlso Regex.IsMatch(w.Key, "^[\p{N}\-']+$") Then Continue For
            profile.Add(key, w.Value)
        Next
        Return profile
    End Function
End Class

Public Class TextProfile
    Private ReadOnly mWords As New Dictionary(Of String, KeyValuePair)
    Private mTotal As Integer = 0

    Public Class KeyValuePair
        Inherits Word
        ''' <summary>Count per section tag (0 free text, 1 title, 2 abstract, 3 claims, 4 description).</summary>
        Public SectionCount(4) As Integer
    End Class

    Public ReadOnly Property Total As Integer
        Get
            Return mTotal
        End Get
    End Property

    Friend Sub Add(ByVal word As String, ByVal section As Integer)
        Dim kv As KeyValuePair = Nothing
        If Not mWords.TryGetValue(word, kv) Then
            kv = New KeyValuePair With {.Word = word}
            mWords.Add(word, kv)
        End If
        kv.WordCount += 1
        If section >= 0 AndAlso section <= 4 Then kv.SectionCount(section) += 1
        mTotal += 1
    End Sub

    ''' <summary>
    ''' The count most frequent words, most frequent first (equal counts in alphabetical order); all
    ''' words when count is -1.
    ''' </summary>
    Public Function GetTop(ByVal count As Integer) As KeyValuePair()
        Dim sorted = mWords.Values.OrderByDescending(Function(k) k.WordCount).ThenBy(Function(k) k.Word, StringComparer.Ordinal)
        Dim ret = If(count < 0, sorted.ToArray(), sorted.Take(count).ToArray())
        For Each kv In ret
            kv.Score = Math.Round(100.0 * kv.WordCount / mTotal, 2)
        Next
        Return ret
    End Function
End Class
