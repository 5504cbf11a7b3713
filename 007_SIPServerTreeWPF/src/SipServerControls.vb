Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports SIPServerTreeWPF.SearchModule

Namespace Global.SipServerControls

    ''' <summary>
    ''' The list of saved searches of the search picker (FormSegmentSearch): name and last change;
    ''' the selected row is BinActualSearch.
    ''' </summary>
    Public Class SrchSegmentSearch
        Inherits UserControl

        ''' <summary>
        ''' Registered with a Nothing default and no change callback. The list's ItemsSource is
        ''' bound to it, so assigning a new List refreshes the rows. Adding items to the same List
        ''' instance shows nothing, because List(Of T) reports no changes.
        ''' </summary>
        Public Shared ReadOnly BinSearchListProperty As DependencyProperty =
            DependencyProperty.Register("BinSearchList", GetType(List(Of Search)), GetType(SrchSegmentSearch), New PropertyMetadata(Nothing))

        ''' <summary>
        ''' BindsTwoWayByDefault lets a host binding on BinActualSearch get the user's selection
        ''' back without stating Mode=TwoWay. Together with the list's TwoWay SelectedItem binding,
        ''' the selection flows in both directions.
        ''' </summary>
        Public Shared ReadOnly BinActualSearchProperty As DependencyProperty =
            DependencyProperty.Register("BinActualSearch", GetType(Search), GetType(SrchSegmentSearch),
                                        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))

        ''' <summary>
        ''' WPF bindings call GetValue and SetValue on the dependency property directly and skip
        ''' these wrappers. Logic added to the getters or setters would not run for bound changes.
        ''' </summary>
        Public Property BinSearchList As List(Of Search)
            Get
                Return DirectCast(GetValue(BinSearchListProperty), List(Of Search))
            End Get
            Set(value As List(Of Search))
                SetValue(BinSearchListProperty, value)
            End Set
        End Property

        Public Property BinActualSearch As Search
            Get
                Return DirectCast(GetValue(BinActualSearchProperty), Search)
            End Get
            Set(value As Search)
                SetValue(BinActualSearchProperty, value)
            End Set
        End Property

        Public Sub New()
            Dim view As New GridView()
            ' The grid columns read the Search properties SearchName and LModTme by name, so
            ' renaming either property empties its column without a compile error.
            view.Columns.Add(New GridViewColumn With {.Header = "Name", .DisplayMemberBinding = New Binding("SearchName"), .Width = 260})
            ' StringFormat "d" is the short date pattern, so only the date part of LModTme shows,
            ' not the time.
            view.Columns.Add(New GridViewColumn With {.Header = "Modified", .DisplayMemberBinding = New Binding("LModTme") With {.StringFormat = "d"}})
            Dim list As New ListView With {.View = view}
            ' Source = Me binds to this control's own properties instead of its DataContext. The
            ' host keeps its DataContext for binding BinSearchList and BinActualSearch from
            ' outside.
            list.SetBinding(ItemsControl.ItemsSourceProperty, New Binding("BinSearchList") With {.Source = Me})
            ' A click writes the row's Search into BinActualSearch. Setting BinActualSearch
            ' selects a row only if that very instance is in the list, because Search does not
            ' override Equals.
            list.SetBinding(Primitives.Selector.SelectedItemProperty, New Binding("BinActualSearch") With {.Source = Me, .Mode = BindingMode.TwoWay})
            Content = list
        End Sub
    End Class

    ''' <summary>
    ''' The OK and Cancel buttons of the search picker: OK runs the window's OkCommand, Cancel
    ''' closes the window.
    ''' </summary>
    Public Class CmdFilter
        Inherits UserControl

        Public Sub New()
            ' IsDefault makes Enter run the OK command anywhere in the window; IsCancel on the
            ' other button does the same for Escape.
            Dim ok As New Button With {.Content = "OK", .Width = 75, .Margin = New Thickness(0, 0, 4, 0), .IsDefault = True}
            ' The binding has no Source, so OkCommand is looked up on the inherited DataContext.
            ' The button does nothing if that context has no OkCommand.
            ok.SetBinding(Button.CommandProperty, New Binding("OkCommand"))
            Dim cancel As New Button With {.Content = "Cancel", .Width = 75, .IsCancel = True}
            ' Cancel closes the hosting window directly, without any command or view model call.
            AddHandler cancel.Click, Sub() Window.GetWindow(Me).Close()
            Dim panel As New StackPanel With {.Orientation = Orientation.Horizontal, .Margin = New Thickness(0, 6, 0, 0)}
            panel.Children.Add(ok)
            panel.Children.Add(cancel)
            Content = panel
        End Sub
    End Class

End Namespace
