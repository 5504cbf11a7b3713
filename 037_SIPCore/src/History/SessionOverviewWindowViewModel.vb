' View model for the session dialog. The constructor sets the title and text box state according
' to the mode and fills Sessions with SessionViewModel wrappers built from the History manager's
' sessions. The delete and rename commands change both the manager's session and the wrapper list,
' so the two stay in step. The button commands act on SelectedSession, while DeleteCommand acts on
' its command parameter. Rename asks before reusing a name that is already in the list.
Imports VelneZa.History
Imports Common.Forms
Imports WPFCommon

Namespace History
    Public Class SessionOverviewWindowViewModel
        Inherits BaseViewModel

        Sub New(bIsSaveMode As Boolean)
            _IsSaveMode = bIsSaveMode
            If bIsSaveMode Then
                Me.DialogContextTitle = LngSelect.My.Resources.strings.saveSession
                ' In save mode the text box starts with a default name that the user can
                ' overwrite.
                Me.TextboxVisibility = Windows.Visibility.Visible
                Me.TextboxText = "Neue Session"
            Else
                Me.DialogContextTitle = LngSelect.My.Resources.strings.openSession
                Me.TextboxVisibility = Windows.Visibility.Hidden
            End If
            ' get items
            _sessions = New ThreadsafeObservableCollection(Of SessionViewModel)()
            For Each itm As Session In Manager.Sessions.Values
                ' Skips a session only when it is both active and temporary; an active session
                ' that is not temporary is listed, and so is a temporary one that is not active.
                If Not itm.IsActive Or Not itm.IsTemp Then
                    _sessions.Add(New SessionViewModel(itm))
                End If
            Next
        End Sub

#Region "Public Properties"
        ''' <summary>
        ''' Fixed at construction; the window reads it to decide whether OK checks for an existing
        ''' name.
        ''' </summary>
        Private _IsSaveMode As Boolean
        Public ReadOnly Property IsSaveMode() As Boolean
            Get
                Return _IsSaveMode
            End Get
        End Property


        Private _dlgContextTitle As String
        ''' <summary>
        ''' The setter raises no change notification; the constructor sets the value before the
        ''' window binds to it.
        ''' </summary>
        Public Property DialogContextTitle() As String
            Get
                Return _dlgContextTitle
            End Get
            Set(ByVal value As String)
                _dlgContextTitle = value
            End Set
        End Property

        Private _TextboxVisibility As Windows.Visibility
        Public Property TextboxVisibility() As Windows.Visibility
            Get
                Return _TextboxVisibility
            End Get
            Set(ByVal value As Windows.Visibility)
                _TextboxVisibility = value
                OnPropertyChanged("TextboxVisibility")
            End Set
        End Property
        Private _selectedSession As SessionViewModel
        Private _TextboxText As String

        Public Property TextboxText() As String
            Get
                Return _TextboxText
            End Get
            Set(ByVal value As String)
                _TextboxText = value
                OnPropertyChanged("TextboxText")
            End Set
        End Property

        Public Property SelectedSession() As SessionViewModel
            Get
                Return _selectedSession
            End Get
            Set(ByVal value As SessionViewModel)
                _selectedSession = value
                OnPropertyChanged("SelectedSession")
            End Set
        End Property


        Private _sessions As ThreadsafeObservableCollection(Of SessionViewModel)
        Public ReadOnly Property Sessions As ThreadsafeObservableCollection(Of SessionViewModel)
            Get
                Return _sessions
            End Get
        End Property


        ''' <summary>
        ''' Delete
        ''' </summary>
        Public Property ButtonDeleteCommand() As RelayCommand = New RelayCommand(Sub() ButtonDelete())

        Private Sub ButtonDelete()
            ' Does nothing when no session is selected.
            If _selectedSession Is Nothing Then
                Return
            End If
            ' Removes the session from the manager first, then removes its wrapper from the bound
            ' list so the row disappears.
            Manager.DeleteSession(_selectedSession.Model)
            Sessions.Remove(SelectedSession)
        End Sub
        ''' <summary>
        ''' Delete - Commands are provided as Data  (for context-menus for Example)
        ''' </summary>
        Public Property DeleteCommand() As RelayCommand2 = New RelayCommand2(AddressOf Delete)
        Private Sub Delete(session As Object)
            ' The command parameter must be a SessionViewModel; DirectCast throws for any other
            ' non-null type.
            Manager.DeleteSession(DirectCast(session, SessionViewModel).Model)
            Sessions.Remove(DirectCast(session, SessionViewModel))
        End Sub
        ''' <summary>
        ''' Rename
        ''' </summary>
        Public Property ButtonRenameCommand() As RelayCommand = New RelayCommand(Sub() Rename())
        Private Sub Rename()
            If (_selectedSession Is Nothing) Then
                Return
            End If
            ' InputBox returns an empty string on Cancel, so the length check below also handles
            ' cancelling.
            Dim newName = InputBox("Bitte neuen Namen eingeben", "Sitzung umbenennen", _selectedSession.Name)
            If newName.Length > 0 Then
                ' A match can be the selected session itself, so keeping the old name also asks
                ' the question; answering No aborts the rename.
                If Not NameIsNotInList(newName) Then
                    Dim box = New DialogBox()
                    box.ShowYesNo(LngSelect.LocalisationDb.GetLng(2308))
                    If box.ClickedButton Is box.Buttons.No Then
                        Return
                    End If
                End If
                _selectedSession.Model.Rename(newName)
                ' The wrapper's Name reads through to the model, so raising its change
                ' notification is enough for the list to show the new name.
                _selectedSession.Refresh()
            End If
        End Sub
        ''' <summary>
        ''' Rename via Contextmenu - Commands are provided as Data  (for context-menus for Example)
        ''' </summary>
        Public Property RenameCommand() As RelayCommand = New RelayCommand(Sub() Rename())

#End Region

        ''' <summary>
        ''' Returns False at the first listed session whose trimmed, lower-cased name equals the
        ''' input's, so "Demo " matches "demo". It checks only the sessions in this list, not the
        ''' manager's full set.
        ''' </summary>
        Private Function NameIsNotInList(inName As String) As Boolean
            For Each itm As SessionViewModel In _sessions
                If inName.Trim().ToLower().Equals(itm.Name.Trim().ToLower()) Then
                    Return False
                End If
            Next
            Return True
        End Function
    End Class
End Namespace
