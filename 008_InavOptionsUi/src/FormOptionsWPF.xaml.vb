''' <summary>
''' The options window (main window, Extras, Options). It shows the OptionsViewModel it is made
''' with; OK and Cancel close it through the view model's ActionClose.
''' </summary>
Partial Public Class FormOptionsWPF

    Public Sub New(ByVal viewModel As OptionsViewModel)
        InitializeComponent()
        ' A PasswordBox can't be bound: the password is set before the DataContext, so that this
        ' does not count as a change.
        ProxyPwBox.Password = viewModel.ProxyPw
        viewModel.ActionClose = AddressOf Close
        DataContext = viewModel
    End Sub

    ''' <summary>
    ''' Whether the language was changed here (the main window translates its windows then).
    ''' </summary>
    Public ReadOnly Property ChangedLanguage As Boolean
        Get
            Return DirectCast(DataContext, OptionsViewModel).ChangedLanguage
        End Get
    End Property

    Private Sub ProxyPwBox_PasswordChanged(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles ProxyPwBox.PasswordChanged
        Dim viewModel As OptionsViewModel = TryCast(DataContext, OptionsViewModel)
        If viewModel IsNot Nothing Then viewModel.ProxyPw = ProxyPwBox.Password
    End Sub

End Class
