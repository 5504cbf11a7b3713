' Code-behind for a dialog that binds a new CreateResearchTaskViewModel, takes its title from the
' localisation lookup, and closes with DialogResult False on cancel or True on OK.
Imports System.Windows

Namespace Tasks
    Public Class CreateResearchTaskWindow

        Public Sub New()
            InitializeComponent()
            DataContext = New CreateResearchTaskViewModel()
            Title = LngSelect.LocalisationDb.GetLng(7248L)

        End Sub

        Private Sub Cancel_Click(sender As Object, e As RoutedEventArgs)
            DialogResult = False
            Close()

        End Sub

        Private Sub Ok_Click(sender As Object, e As RoutedEventArgs)
            DialogResult = True
            Close()

        End Sub
    End Class
End Namespace
