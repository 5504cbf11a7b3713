' Wraps an AnalyseEntry for display. Name and Count read through to the model. Use and Visibility
' are view-only state that raise change notifications; the applicant overview search filter sets
' Visibility.
Imports System.Windows
Imports VelneZa.Analyse
Imports WPFCommon

Namespace Analyse
Public Class AnalyseEntryViewModel
  Inherits BaseViewModel

  Private ReadOnly _model As AnalyseEntry
  Private _use As Boolean
  Private _visibility As Visibility

  Public Sub New(ByVal inModel As AnalyseEntry)
	_model = inModel
  End Sub

  Public ReadOnly Property Name() As String
	Get
	  Return _model.Name
	End Get
  End Property

  Public ReadOnly Property Count() As Int64
	Get
	  Return _model.Count
	End Get
  End Property

  Public Property Use() As Boolean
	Get
	  Return _use
	End Get
	Set(value As Boolean)
	  _use = value
	  OnPropertyChanged("Use")
	End Set
  End Property

  Public Property Visibility As Visibility
	Get
	  Return _visibility
	End Get
	Set(value As Visibility)
	  _visibility = value
	  OnPropertyChanged("Visibility")
	End Set
  End Property

End Class
End Namespace
