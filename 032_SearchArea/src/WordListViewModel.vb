' Looks up a word list for a search phrase and exposes the results and a status line for binding.
' Search rejects an empty phrase with a dialog. Otherwise it fetches words from the server for the
' current user, sorts them by descending Count and swaps in the new list. A Nothing result leaves
' the previous list in place and reports a server error.
Imports WPFCommon
Imports VelneZa
Imports IxsaLix
Imports LngSelect


Public Class WordListViewModel : Inherits BaseViewModel

    ''' <summary>
    ''' Puts larger Count values first and treats equal counts as equal, and because List.Sort is
    ''' not stable, words with equal counts may come out in any order.
    ''' </summary>
    Private Class WordTypeComparer : Implements IComparer(Of WordList.WordListType)

        Public Function Compare(x As WordList.WordListType, y As WordList.WordListType) As Integer Implements IComparer(Of WordList.WordListType).Compare
            If x.Count > y.Count Then
                Return -1
            ElseIf y.Count > x.Count Then
                Return 1
            End If
            Return 0
        End Function
    End Class

    Private _wordList As New List(Of WordList.WordListType)
    ''' <summary>
    ''' Search replaces this list rather than changing its contents, which is why it raises WordList
    ''' explicitly afterwards.
    ''' </summary>
    Public ReadOnly Property WordList As List(Of WordList.WordListType)
        Get
            Return _wordList
        End Get
    End Property

    Private _searchPhrase As String
    Public Property SearchPhrase As String
        Get
            Return _searchPhrase
        End Get
        Set(value As String)
            _searchPhrase = value
            OnPropertyChanged("SearchPhrase")
        End Set
    End Property

    Private _status As String
    Public Property Status As String
        Get
            Return _status
        End Get
        Set(value As String)
            _status = value
            OnPropertyChanged("Status")
        End Set
    End Property

    Public Sub Search()
        ' Only Nothing or "" is rejected here, so a phrase made only of spaces still goes to the
        ' server.
        If String.IsNullOrEmpty(_searchPhrase) Then
            Common.Dialogs.SipDialog.Show(LocalisationDb.GetLng(2864L), "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Else
            Status = LocalisationDb.GetLng(2297L)
            Dim wordListClient As New VelneZa.WordList(MeGlob.Glob.User.Id)
            Dim countWords As Long
            ' countWords is assigned nowhere else in this method, and the status shows whatever
            ' value it holds after this call.
            Dim words As List(Of WordList.WordListType) = wordListClient.GetWordListFromSvr(_searchPhrase, countWords)
            If words IsNot Nothing Then
                words.Sort(New WordTypeComparer)
                _wordList = words
                OnPropertyChanged("WordList")
                Status = LocalisationDb.GetLng(2863L) & " " & countWords.ToString
            Else
                Status = "Server Error"
                Common.Dialogs.SipDialog.Show("Server Error", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End If
        End If

    End Sub

End Class
