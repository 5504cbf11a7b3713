' Word list window kept as one shared instance: Default builds a new window whenever none exists
' or the current one has no native handle. Search runs the view model's search on a separate
' thread. AddToSearch passes the selected words to listeners through the AddWordsToSearch event.
Imports System.Windows
Imports VelneZa

Partial Public Class FormWordList
    Inherits System.Windows.Window

    Public Event AddWordsToSearch(wrdList As List(Of String))

    Private Shared _default As FormWordList

    Public Shared ReadOnly Property [Default]() As FormWordList
        Get

            If _default Is Nothing Then
                _default = New FormWordList(New WordListViewModel())
            End If

            ' A window not yet shown also has a zero handle, so every call before the first Show
            ' builds a fresh instance; after Close the handle is gone and a new window replaces
            ' the closed one.
            Dim wnd As New System.Windows.Interop.WindowInteropHelper(_default)
            If wnd.Handle = IntPtr.Zero Then
                _default = New FormWordList(New WordListViewModel())
            End If

            Return _default
        End Get
    End Property

    Private Sub New(inDataContext As WordListViewModel)
        Call InitializeComponent()
        Me.DataContext = inDataContext
        'See: http://msdn.microsoft.com/en-us/library/21csk2f8.aspx
        System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(Me)
        Me.Title = LngSelect.LocalisationDb.GetLng(2292)
    End Sub

    Private Sub Search_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim vm As WordListViewModel = TryCast(Me.DataContext, WordListViewModel)
        If vm IsNot Nothing Then
            ' The search runs off the UI thread so the window stays responsive; THREAD_Search
            ' reports failures itself, because an unhandled exception on such a thread ends the
            ' process.
            Dim t As System.Threading.Thread = New System.Threading.Thread(Sub() THREAD_Search(vm))
            t.Start()
        End If
    End Sub

    Private Sub THREAD_Search(vm As WordListViewModel)
        Try
            vm.Search()
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub AddToSearch_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)

        Dim itemList As New List(Of String)

        Dim wrd As VelneZa.WordList.WordListType
        For Each wrd In Me.gridWords.SelectedItems()
            Call itemList.Add(wrd.Word)
        Next

        ' The event is raised even when nothing is selected; the window only closes when at least
        ' one word was passed on.
        RaiseEvent AddWordsToSearch(itemList)
        If itemList.Count > 0 Then
            Call Me.Close()
        End If
    End Sub
End Class
