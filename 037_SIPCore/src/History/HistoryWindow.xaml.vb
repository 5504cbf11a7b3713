' Code-behind for a history list window. The constructor binds a HistoryWindowViewModel as
' DataContext, and the window reads that view model back for filtering, double-click and clearing
' the selection. Entries pass through the CollectionViewSource keyed "historyEntriesKey", whose
' Filter handler keeps the entries that match the active task, project or process, depending on
' the view model's Filter. UpdateView reapplies that filter and scrolls to the last row. Mouse
' press and move handlers start a drag from the grid once the pointer passes the system drag
' distance, and the window's bounds are loaded on Loaded and saved on Closing under the same key.
Imports System.Windows
Imports System.Windows.Input
Imports VelneZa.Tasks
Imports System.Windows.Data
Imports WPFCommon
Imports VelneZa.Projects
Imports VelneZa.Processes

Namespace History
    Public Class HistoryWindow
        ''' <summary>
        ''' Set by a left press on the grid and cleared when a drag starts, so each press starts at
        ''' most one drag.
        ''' </summary>
        Private _mouseDown As Boolean = False
        ''' <summary>
        ''' Press position in grid coordinates; the mouse-move handler measures the pointer's
        ''' distance from here.
        ''' </summary>
        Private _mouseDownPos As Point = New Point(0,0)
        Public Property MinWidthFromDataGridNameColum As Double

        Sub New(vm As HistoryWindowViewModel)

            ' Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()
            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

            Me.DataContext = vm
            Me.Icon = ImageConverter.ConvertImgToImageSource(My.Resources.Clock)
            
        End Sub

        ' load the initial size and location
        Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
            ' Empty rectangle handed to LoadStartRect; the values it holds afterwards become the
            ' window bounds below.
            Dim startRect = New System.Drawing.Rectangle(New System.Drawing.Point(0,0), New System.Drawing.Size(0,0))
            Dim max As Boolean = false

            ' Uses the key "HistoryWindow", the same key SavePosition writes, so the window
            ' reopens with the bounds it had when it was closed.
            RentaRia.WindowPosition.Instance.LoadStartRect("HistoryWindow", startRect, max)
            Me.Left = startRect.X
            Me.Top = startRect.Y
            Me.Width = startRect.Width
            Me.Height = startRect.Height

        End Sub


        Public Sub ScollToEnd()
            ' An empty list has nothing to scroll to, and indexing Count - 1 would fail.
            If lstHistory.Items.Count = 0 Then
                Return
            End If
            Dim lastItem = lstHistory.Items(lstHistory.Items.Count - 1)
            lstHistory.ScrollIntoView(lastItem)
        End Sub

        ' unselect the first history entry since no items in selection 'selection' are not allowed'
        ' - otherwise we got a CanDrag Exception ( within datagrid environment ) 
        Public Sub UnSelectFirstEntry()
            Dim x As HistoryWindowViewModel = TryCast(DataContext, HistoryWindowViewModel)
            x.SelectedEntry = Nothing
        End Sub

        ' Set a selection inside the history text box
        Public Sub SetResultCompareSelection(iStart As Integer, iEnd As Integer)
            ' check iStart range
            If iStart > -1 AndAlso iStart < txtResultCompare.Text.Length Then
                txtResultCompare.SelectionStart = iStart
                ' check iEnd range
                If iEnd < txtResultCompare.Text.Length Then
                    ' The length is the distance from start to end, so end is exclusive: start 3
                    ' and end 8 on a 20-character text select the 5 characters at positions 3 to
                    ' 7. If end reaches the text length, only SelectionStart is set.
                    txtResultCompare.SelectionLength = iEnd - iStart
                End If
            End If
        End Sub


#Region "Drag and Drop"

        Private Sub lstSrchHstr_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles lstHistory.PreviewMouseLeftButtonDown
            ' Taken relative to the grid, the same reference the move handler uses, so the two
            ' positions can be subtracted.
            _mouseDownPos = e.GetPosition(lstHistory)
            _mouseDown = True
        End Sub

        Private Sub lstHistory_Row_MouseMove(sender As Object, e As MouseEventArgs)

            If _mouseDown Then
                Dim aktPos = e.GetPosition(lstHistory)
                ' Convert.ToInt32 rounds the distances to whole numbers; a press at (10,10) and a
                ' move to (14.6,11) give difX 5 and difY 1.
                Dim difX As Integer = Convert.ToInt32(Math.Abs(aktPos.X - _mouseDownPos.X))
                Dim difY As Integer = Convert.ToInt32(Math.Abs(aktPos.Y - _mouseDownPos.Y))

                ' Movement on either axis alone is enough; with the numbers above and a horizontal
                ' minimum of 4, difX 5 exceeds it and the drag starts.
                If difX > SystemParameters.MinimumHorizontalDragDistance Or difY > SystemParameters.MinimumVerticalDragDistance Then
                    ' Cleared before starting, so further moves during the same press do not start
                    ' a second drag.
                    _mouseDown = False

                    ' No drag starts while no cell is current; the second argument to
                    ' DragDrop.Start is True only when the current cell's column is displayed
                    ' first.
                    If Not lstHistory.CurrentCell.Column Is Nothing Then
                        If lstHistory.CurrentCell.Column.DisplayIndex = 0 Then                          
                            DragDrop.Start(lstHistory, True)
                        Else
                            DragDrop.Start(lstHistory, False)
                        End If
                    End If
                End If
            End If
        End Sub

#End Region

        ' Control raises MouseDoubleClick even when a cell has handled the click (the grid's
        ' own selection), which a mouse binding on the grid would not see.
        Private Sub lstHistory_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lstHistory.MouseDoubleClick
            CType(DataContext, HistoryWindowViewModel).DoubleClickCommand.Execute(Nothing)
        End Sub
 
        ''' <summary>
        ''' Called for each entry whenever the view is built or refreshed. An entry is accepted only
        ''' when its id equals the id of the active task, project or process for the matching filter
        ''' type; any other filter value accepts every entry.
        ''' </summary>
        Private Sub historyEntries_Filter(sender As Object, e As FilterEventArgs)
            Dim hwvm = CType(DataContext, HistoryWindowViewModel)
            Dim histEntry As HistoryEntryViewModel = CType(e.Item, HistoryEntryViewModel)

            ' filter on item-selection
            If hwvm.Filter = HistoryWindowViewModel.FilterType.Task Then
                If histEntry.TaskId = TaskManager.ActiveTask.Id Then
                    e.Accepted = True
                Else
                    e.Accepted = False
                End If

            ElseIf hwvm.Filter = HistoryWindowViewModel.FilterType.Project Then
                If histEntry.PrjId = ProjectManager.ActiveProject.Id Then
                    e.Accepted = True
                Else
                    e.Accepted = False
                End If
            ElseIf hwvm.Filter = HistoryWindowViewModel.FilterType.Process Then
                If histEntry.ProcId = ProcessManager.ActiveProcess.Id Then
                    e.Accepted = True
                Else
                    e.Accepted = False
                End If
            Else
                e.Accepted = True
            End If


        End Sub

        ''' <summary>
        ''' Obtain a CollectionViewSource from the _Resources and update it's view
        ''' </summary>
        Public Sub UpdateView()
            ' The key must name a CollectionViewSource in this window's resources.
            Dim cvs As CollectionViewSource = DirectCast(Resources("historyEntriesKey"), CollectionViewSource)

            ' View stays Nothing until the source has a collection; in that case neither the
            ' refresh nor the scroll happens.
            If cvs.View IsNot Nothing Then
                ' refresh will trigger .Filter - see above
                cvs.View.Refresh()
                ' Scrolling after the refresh brings the last row of the newly filtered list into
                ' view.
                ScollToEnd()
            End If
        End Sub

        Private Sub AllColsBlock_SizeChanged(ByVal sender As System.Object, ByVal e As System.Windows.SizeChangedEventArgs)
            ' The property keeps the last reported width even when it is 0, but the second grid
            ' column's minimum width follows it only for nonzero widths.
            MinWidthFromDataGridNameColum = e.NewSize.Width
            Dim col = lstHistory.Columns(1)
            If MinWidthFromDataGridNameColum <> 0 Then
                col.MinWidth = MinWidthFromDataGridNameColum
            End If
        End Sub

        Private Sub SavePosition()
            ' Records whether the window is maximized; width, height, left and top are saved as
            ' the window currently reports them.
            Dim isMax As Boolean = (WindowState = System.Windows.WindowState.Maximized)
            RentaRia.WindowPosition.Instance.SaveWPF("HistoryWindow", Me.Width, Me.Height, Me.Left, Me.Top, isMax)
        End Sub
        
        Private Sub WindowClosing(sender As System.Object, e As System.ComponentModel.CancelEventArgs)
            SavePosition()
        End Sub

    End Class
End Namespace
