Imports System.Windows.Controls

Namespace AdvancedEvaluation
''' <summary>
''' Interaction logic for TextBoxField.xaml
''' </summary>
Public Class ControlTextBoxField
    Inherits UserControl
    ''' <summary>
    ''' InitializeComponent builds the elements declared in the XAML and must run before any of them
    ''' is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
End Namespace
