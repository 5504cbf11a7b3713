' Code-behind for a session dialog that runs in save mode or open mode, as chosen by the
' constructor flag and passed on to its SessionOverviewWindowViewModel. In save mode, OK checks
' the typed name against every session held by the History manager and asks before replacing one.
' Both buttons end the dialog through DialogResult. Selecting a list row in save mode copies that
' session's name into the text box.
Imports System.Windows
Imports System.Windows.Controls

Namespace History
    Public Class SessionOverviewWindow
        Sub New(bIsSaveMode As Boolean)
            InitializeComponent()
            DataContext = New SessionOverviewWindowViewModel(bIsSaveMode)
            Icon = WPFCommon.ImageConverter.ConvertImgToImageSource(My.Resources.FolderOpenSession)
        End Sub

        Private Sub Ok_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            Dim viewModel = DirectCast(DataContext, SessionOverviewWindowViewModel)
            If viewModel.IsSaveMode Then
                Dim newName = viewModel.TextboxText
                If NameAlreadyExists(newName) Then
                    ' Answering No returns without setting DialogResult, so the dialog stays open
                    ' for another name.
                    If MessageBox.Show(LngSelect.My.Resources.strings.nameAlreadyExistsWantToReplace, LngSelect.My.Resources.strings.nameAlreadyExists, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = System.Windows.MessageBoxResult.No Then
                        Return
                    End If
                End If
            End If

            DialogResult = True
            Close()
        End Sub

        Private Function NameAlreadyExists(inName As String) As Boolean
            For Each itm In VelneZa.History.Manager.Sessions.Values
                ' The comparison ignores case and surrounding spaces, so " Alpha " matches
                ' "alpha". It checks every session in the manager, not only the ones shown in the
                ' list.
                If inName.Trim().ToLower().Equals(itm.Name.Trim().ToLower()) Then
                    Return True
                End If
            Next
            Return False
        End Function

        Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            DialogResult = False
            Me.Close()
        End Sub

        Private Sub OnSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
            Dim viewModel = DirectCast(DataContext, SessionOverviewWindowViewModel)
            ' A visible text box marks save mode; picking an existing session fills in its name,
            ' which then triggers the replace question on OK.
            If viewModel.TextboxVisibility = Visibility.Visible AndAlso viewModel.SelectedSession IsNot Nothing Then
                viewModel.TextboxText = viewModel.SelectedSession.Name
            End If
        End Sub

    End Class
End Namespace
