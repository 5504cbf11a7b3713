' Drives the window that shows one evaluation for a task, id and document. The constructor starts
' a background load that builds the EvaluationViewModel, selects its first category, fills the
' history list and then notifies the bound properties. Until that load finishes, Categories is
' Nothing and saving is disabled. Commands save finally or temporarily, open the temporary values,
' switch to a history entry, or raise navigation events whose keys come from the user's shortcut
' options. A final save reloads everything and raises AdvancedEvalChangedEvent.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Input
Imports VelneZa.AdvancedEvaluation.Models
Imports WPFCommon

Namespace AdvancedEvaluation
  Public Class ShowEvaluationViewModel
    Inherits BaseViewModel

    Private _docId As Long
    Private _pId As Long
    Private _taskId As Long
    Private _eval As EvaluationViewModel
    ''' <summary>
    ''' Set once the temporary values have been opened, after which the open-temporary control stays
    ''' hidden for this view model.
    ''' </summary>
    Private _tempEvalIsOpen As Boolean = False
    Private _selectedCategory As CategoryViewModel = Nothing
    Private _historyEntries As ThreadsafeObservableCollection(Of HistoryEntryViewModel)

    Private _moveForewardKey As Key
    Private _moveBackwardKey As Key
    Private _moveForewardModifiers As ModifierKeys
    Private _moveBackwardModifiers As ModifierKeys

    Public Event AdvancedEvalChangedEvent()
    Public Event MoveForeward()
    Public Event MoveBackward()

    Public Sub New(ByVal taskId As Long, ByVal pId As Long, ByVal docId As Long)
      _taskId = taskId
      _pId = pId
      _docId = docId

      ' Skipped in the designer so that no server call is made there.
      If (Not IsInDesignMode) Then LoadInformation_Async()

      ' The next and previous shortcuts are read from the user's stored Shortcuts XML and split
      ' into a key and its modifiers for key bindings.
      Dim shortcutList = New Shortcuts.ShortcutList()
      shortcutList.FromXml(VelneZa.ServerUserOptions.UserOptions.ValClob("Shortcuts"))
      _moveForewardKey = GetInputKey(shortcutList.GetFromType(Shortcuts.ShortcutType.NEXT_PATENT).KeyData)
      _moveForewardModifiers = GetInputModifiers(shortcutList.GetFromType(Shortcuts.ShortcutType.NEXT_PATENT).KeyData)
      _moveBackwardKey = GetInputKey(shortcutList.GetFromType(Shortcuts.ShortcutType.PREV_PATENT).KeyData)
      _moveBackwardModifiers = GetInputModifiers(shortcutList.GetFromType(Shortcuts.ShortcutType.PREV_PATENT).KeyData)
    End Sub

#Region "Commands"
    Public Property SaveCommand As RelayCommand = New RelayCommand(Sub() Save(), Function() CanSave())
    Public Property SaveTemporaryCommand As RelayCommand = New RelayCommand(Sub() SaveTemporary())
    ''' <summary>
    ''' Does nothing while the evaluation has not been loaded yet.
    ''' </summary>
    Public Property OpenTemporaryEvalCommand As RelayCommand = New RelayCommand(Sub()
                                                                                  If (Not _eval Is Nothing) Then
                                                                                    _eval.OpenTemporary()
                                                                                    _tempEvalIsOpen = True

                                                                                    OnPropertyChanged("TemporaryEvalVisibility")
                                                                                  End If
                                                                                End Sub)
    Public Property ShowHistoryCommand As RelayCommand2 = New RelayCommand2(AddressOf ShowHistory)
    Public Property MoveBackwardCommand As RelayCommand2 = New RelayCommand2(Sub() DoMoveBackward())
    Public Property MoveForewardCommand As RelayCommand2 = New RelayCommand2(Sub() DoMoveForeward())

#End Region

#Region "Properties"
    Public ReadOnly Property Categories As ThreadsafeObservableCollection(Of CategoryViewModel)
      Get
        If (_eval IsNot Nothing) Then Return _eval.Categories

        Return Nothing
      End Get
    End Property

    Public ReadOnly Property TemporaryEvalVisibility As Visibility
      Get
        ' Visible only while a loaded evaluation has temporary values that have not yet been
        ' opened here.
        If (_tempEvalIsOpen) Then Return Visibility.Collapsed
        If (Not _eval Is Nothing) Then
          If (_eval.HasTemporaryEval) Then Return Visibility.Visible
          Return Visibility.Collapsed
        Else
          Return Visibility.Collapsed
        End If
      End Get
    End Property

    Public Property SelectedCategory As CategoryViewModel
      Get
        Return _selectedCategory
      End Get
      Set(ByVal value As CategoryViewModel)
        _selectedCategory = value
        OnPropertyChanged("SelectedCategory")
      End Set
    End Property

    Public Property CloseAction As Action

    Public ReadOnly Property HistoryEntries As ThreadsafeObservableCollection(Of HistoryEntryViewModel)
      Get
        Return _historyEntries
      End Get
    End Property

    Public ReadOnly Property MoveForewardKey As Key
      Get
        Return _moveForewardKey
      End Get
    End Property

    Public ReadOnly Property MoveBackwardKey As Key
      Get
        Return _moveBackwardKey
      End Get
    End Property

    Public ReadOnly Property MoveForewardModifiers As ModifierKeys
      Get
        Return _moveForewardModifiers
      End Get
    End Property

    Public ReadOnly Property MoveBackwardModifiers As ModifierKeys
      Get
        Return _moveBackwardModifiers
      End Get
    End Property

#End Region

#Region "Methods"
    Public Sub DoMoveForeward()
      RaiseEvent MoveForeward()
    End Sub

    Public Sub DoMoveBackward()
      RaiseEvent MoveBackward()
    End Sub

    Public Sub RefreshData()
      LoadInformation_Async()
    End Sub
#End Region

#Region "Privates"
    Private Sub LoadInformation_Async()
      ' Each call starts a new thread, and each thread replaces _eval and the history list when it
      ' completes.
      Dim loadThread = New System.Threading.Thread(Sub() LoadInformation()) With {.Name = "ShowEvaluationViewModel::LoadInformation_Async"}
      loadThread.Start()
    End Sub

    Private Sub LoadInformation()
      ' When the server returns Nothing, the previous evaluation and history are kept and nothing
      ' is notified.
      Dim eval = VelneZa.AdvancedEvaluation.Server.GetEvaluation(_pId, _taskId, _docId)
      If (Not eval Is Nothing) Then
        _eval = New EvaluationViewModel(eval, BaseFieldViewModel.Mode.Evaluation)

        If (_eval.Categories.Count > 0) Then SelectedCategory = _eval.Categories(0)

        ' The collection is replaced rather than cleared, so the HistoryEntries notification below
        ' is what hands the new collection to bindings.
        _historyEntries = New ThreadsafeObservableCollection(Of HistoryEntryViewModel)
        If (Not _eval.Model.HistoryEntries Is Nothing) Then
          For Each entry In _eval.Model.HistoryEntries
            HistoryEntries.Add(New HistoryEntryViewModel(entry))
          Next
        End If

        ' Raised on the load thread only after all fields are set, so bindings read the finished
        ' state.
        OnPropertiesChanged("Categories", "TemporaryEvalVisibility", "HistoryEntries")
      End If
    End Sub

    Private Sub SaveTemporary()
      If (_eval Is Nothing) Then Return
      ' True marks the save as temporary; no reload or change event follows it.
      _eval.SaveValues(_docId, _pId, _taskId, True)
    End Sub

    Private Sub Save()
      ' An evaluation with no changes is not saved, reloaded or announced.
      If (Not _eval.SomethingChanged) Then Return
      _eval.SaveValues(_docId, _pId, _taskId, False)
      ' The reload runs asynchronously, so the event below is raised before the reloaded data
      ' arrives.
      RefreshData()
      RaiseEvent AdvancedEvalChangedEvent()
    End Sub

    Private Function CanSave() As Boolean
      If (_eval IsNot Nothing) Then
        Return _eval.CanSave()
      End If
      Return False
    End Function

    Private Sub ShowHistory(history As Object)
      ' With unsaved changes the user must confirm, because the current edits are replaced.
      ' Answering No keeps the current evaluation.
      If (_eval.SomethingChanged) Then
        If (Common.Dialogs.SipDialog.Show("Achtung! Wollen Sie diesen Eintrag wirklich öffnen? Ihre aktuellen Änderungen gehen dadruch verloren!", "Achtung!", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.No) Then
          Return
        End If
      End If

      ' The command parameter must be a HistoryEntryViewModel. Only Categories is notified, so the
      ' history list and the temporary control keep their current state.
      Dim newEval = DirectCast(history, HistoryEntryViewModel).GetCompleteHistory(_docId)
      If (newEval IsNot Nothing) Then
        _eval = newEval

        If (_eval.Categories.Count > 0) Then SelectedCategory = _eval.Categories(0)

        OnPropertyChanged("Categories")
      End If
    End Sub
#End Region
  End Class
End Namespace
