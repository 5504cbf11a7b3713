' Modal dialog bound to the SearchCitationViewModel passed in; OK and Cancel set DialogResult to
' True or False, which closes a dialog opened with ShowDialog.
Partial Public Class FormSearchCitation
    Inherits System.Windows.Window

    Public Sub New(vm As SearchArea.SearchCitationViewModel)
        Call InitializeComponent()
        Me.DataContext = vm
        Me.Title = LngSelect.LocalisationDb.GetLng(2134)
    End Sub

    Private Sub Ok_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Me.DialogResult = True
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Me.DialogResult = False
    End Sub
End Class
