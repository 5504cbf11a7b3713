' View model for the applicant overview. Setting SearchPhrase first makes every entry visible. If
' the phrase is non-empty, it then collapses entries whose names do not contain it
' case-insensitively, so 'an' keeps 'Hannah' and hides 'Bob'.
Imports System.Windows
Imports WPFCommon
Imports VelneZa.Analyse

Namespace Analyse.Applicant
Public Class ApplicantOverviewViewModel
  Inherits BaseViewModel


  Private _searchPhrase As String

  Public Sub New()

  End Sub

  Public ReadOnly Property Applicants() As ThreadsafeObservableCollection(Of AnalyseEntryViewModel)
	Get
	  Return Nothing
	End Get
  End Property

  Public Property SearchPhrase() As String
	Get
	  Return _searchPhrase
	End Get
	Set(value As String)
	  _searchPhrase = value
	  ApplyFilter()
	  OnPropertyChanged("SearchPhrase")
	End Set
  End Property

  Private Sub ApplyFilter()
	For Each vm In Applicants
	  vm.Visibility = Visibility.Visible
	Next

	If Not String.IsNullOrEmpty(SearchPhrase) Then
	  For Each vm In Applicants

		If vm.Name.ToLower().Contains(SearchPhrase.ToLower()) Then
		  vm.Visibility = Visibility.Visible
		Else
		  vm.Visibility = Visibility.Collapsed
		End If

	  Next
	End If

  End Sub

End Class
End Namespace
