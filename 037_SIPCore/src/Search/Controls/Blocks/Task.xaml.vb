' Hosts the task search block and binds it to the view model it is given.
Imports System.Windows.Controls

Namespace Search.Controls.Blocks
Public Partial Class Task
	Inherits UserControl
	Public Sub New(viewModel As ViewModels.Blocks.Task)
		InitializeComponent()

		DataContext = viewModel
	End Sub
End Class
End Namespace
