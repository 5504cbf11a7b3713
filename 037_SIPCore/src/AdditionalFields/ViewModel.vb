' ValueViewModel wraps one additional field's value for WPF binding. Setting FieldValue marks the
' value changed, notifies the parent IFieldValueChanged and narrows AutoCompleteItems to stored
' suggestions that start with the new value. SetStartValue and Reset write the backing field
' directly, so neither marks a change nor calls the parent. Suggestions come from the shared
' AutoComplete store, keyed by field id. ViewModel exposes the name and id of an AdditionalField
' model.
Imports Common
Imports WPFCommon

Namespace AdditionalFields
Public Class ValueViewModel
  Inherits BaseViewModel

  Private ReadOnly _fldId As Int32 = Nothing
  Private ReadOnly _fldHeader As String = ""
  Private _fldStartVal As String = ""
  Private _fldVal As String = ""
  Private _isValueChanged As Boolean = False
  Private _autoCompleteItems As ThreadsafeObservableCollection(Of String) = New ThreadsafeObservableCollection(Of String)
  Private _parent As IFieldValueChanged
  ''' <summary>
  ''' Bound delete command: removes the given suggestion from the store, then re-filters the list by
  ''' the current value.
  ''' </summary>
  Private _DeleteAutoCompleteItemCommand As RelayCommand2 = New RelayCommand2(AddressOf Me.DeleteAutoCompleteItem)

  Public Sub New(ByVal inId As Int32, ByVal inName As String, ByVal inParent As IFieldValueChanged)
	_fldId = inId
	_fldHeader = inName
	_parent = inParent
	' A new instance starts with every stored suggestion, unfiltered.
	UpdateAddFldAutoComplete(True)
  End Sub

  Public Sub New(ByVal inId As Int32, ByVal inName As String, ByVal inParent As IFieldValueChanged, val As String)
	Me.New(inId, inName, inParent)
	' Sets the value without going through FieldValue, so it is not flagged as changed and the
	' parent is not notified.
	_fldVal = val
  End Sub

  Public ReadOnly Property AutoCompleteItems As ThreadsafeObservableCollection(Of String)
	Get
	  Return _autoCompleteItems
	End Get
  End Property

  Public ReadOnly Property FieldId As Int32
	Get
	  Return _fldId
	End Get
  End Property

  Public ReadOnly Property FieldHeader As String
	Get
	  Return _fldHeader
	End Get
  End Property

  Public Property IsValueChanged As Boolean
	Get
	  Return _isValueChanged
	End Get
	Set(value As Boolean)
	  _isValueChanged = value
	End Set
  End Property

  Public Property DeleteAutoCompleteItemCommand As RelayCommand2
	Get
	  Return _DeleteAutoCompleteItemCommand
	End Get
	Set(value As RelayCommand2)
	  _DeleteAutoCompleteItemCommand = value
	End Set
  End Property

  Public Property FieldValue As String
	Get
	  Return _fldVal
	End Get
	Set(value As String)
	  _fldVal = value
	  _isValueChanged = True
	  _parent.ValueChanged(_fldId, _fldVal)
	  Call UpdateAddFldAutoComplete(False)
	  Call OnPropertyChanged("FieldValue")
	End Set
  End Property

  Public Sub AddAutoCompleteItems(val As String())
	AutoComplete.AddItems(_fldId, val)
  End Sub

  Private Sub UpdateAddFldAutoComplete(ByVal addAll As Boolean)
	Dim acItms() As String = AutoComplete.GetItemList(_fldId)
	Dim theList As New List(Of String)

	If addAll Then
	  For Each itm In acItms
		theList.Add(itm)
	  Next
	Else
	  For Each itm In acItms
		' Case-insensitive prefix match, and an empty value matches everything: a value of 'ab'
		' keeps 'Abc' but drops 'xab'.
		If itm.StartsWith(_fldVal, StringComparison.OrdinalIgnoreCase) Then
		  theList.Add(itm)
		End If
	  Next
	End If

	theList.Sort()

	' The collection is refilled in place rather than replaced, so bindings to it see the update.
	AutoCompleteItems.Clear()

	For Each itm In theList
	  AutoCompleteItems.Add(itm)
	Next

  End Sub

  Private Sub DeleteAutoCompleteItem(ByVal item As Object)
	Dim ac As String = DirectCast(item, String)
	AutoComplete.DeleteVal(_fldId, ac)
	UpdateAddFldAutoComplete(False)
  End Sub

  Public Sub SetStartValue(ByVal fldVal As String)
	_fldStartVal = fldVal
	_fldVal = fldVal
	OnPropertyChanged("FieldValue")
  End Sub

  ''' <summary>
  ''' Returns to the value set by SetStartValue (empty if it was never called) and clears the
  ''' changed flag; suggestions are not re-filtered.
  ''' </summary>
  Public Sub Reset()
	_fldVal = _fldStartVal
	_IsValueChanged = False
	OnPropertyChanged("FieldValue")
  End Sub


End Class

Public Class ViewModel
  Inherits BaseViewModel

  Private _model As VelneZa.AdditionalField

  Public Sub New(ByVal inModel As VelneZa.AdditionalField)
	Me._model = inModel
  End Sub

  Public ReadOnly Property Name() As String
	Get
	  Return _model.Name
	End Get
  End Property

  Public ReadOnly Property Id() As Int32
	Get
	  Return _model.Id
	End Get
  End Property

End Class
End Namespace
