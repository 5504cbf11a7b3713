' Loads the comment history for the given ids on a background thread and exposes it to a history
' window, sorted by LastModified. The constructor creates the collection before starting the
' thread, which then clears and fills it. Selecting a comment also refreshes SelectedCommentText,
' which is empty when nothing is selected.
Imports WPFCommon

Namespace CorporateAbstract
Public Class CorporateAbstractHistoryWindowViewModel
  Inherits BaseViewModel


  Private _selectedComment As CorporateAbstractViewModel
  Private _Comments As ThreadsafeObservableCollection(Of CorporateAbstractViewModel)

  Public Sub New(ByVal inMemId As Int64, ByVal inFamId As Int64)
	Comments = New ThreadsafeObservableCollection(Of CorporateAbstractViewModel)
	InitList_Async(inMemId, inFamId)
  End Sub

  Public Property Comments As ThreadsafeObservableCollection(Of CorporateAbstractViewModel)
	Get
	  Return _Comments
	End Get
	Set(value As ThreadsafeObservableCollection(Of CorporateAbstractViewModel))
	  _Comments = value
	End Set
  End Property

  Public Property SelectedComment() As CorporateAbstractViewModel
	Get
	  Return _selectedComment
	End Get
	Set(value As CorporateAbstractViewModel)
	  _selectedComment = value
	  ' Both names are raised so the text view updates together with the selection.
	  OnPropertiesChanged(New String() {"SelectedComment", "SelectedCommentText"})
	End Set
  End Property

  Public ReadOnly Property SelectedCommentText() As String
	Get
	  If _selectedComment Is Nothing Then Return ""
	  Return _selectedComment.Comment
	End Get
  End Property

  Private Sub InitList_Async(ByVal inMemId As Int64, ByVal inFamId As Int64)
	' The constructor returns at once and the list fills later, so it starts empty.
	Dim t As New Threading.Thread(Sub() InitList(inMemId, inFamId))
	t.Start()
  End Sub

  Private Sub InitList(ByVal inMemId As Int64, ByVal inFamId As Int64)
	Call Comments.Clear()

	Dim cmnts = VelneZa.ServerDocComment.GetCommentHistory(inMemId, inFamId)
	cmnts.Sort(New FamCommentSorter)

	For Each fc In cmnts
	  Call Comments.Add(New CorporateAbstractViewModel(fc))
	Next
  End Sub

  Private Class FamCommentSorter
	Inherits Comparer(Of VelneZa.FamilyComment)

	Public Overrides Function Compare(ByVal x As VelneZa.FamilyComment, ByVal y As VelneZa.FamilyComment) As Integer
	  ' Ascending order puts the earliest LastModified first.
	  Return x.LastModified.CompareTo(y.LastModified)
	End Function
  End Class

End Class
End Namespace
