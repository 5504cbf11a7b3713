Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' The folder selection and administration window: a click loads a folder, the context menu holds
''' the folder commands, a folder dragged onto another is moved there, and a dragged folder can be
''' dropped on the search area ("publicSegment"). F2 renames, Delete deletes.
''' </summary>
Partial Public Class FormSegmentSelection

    ''' <summary>
    ''' The folder under the last left-button press, which is the drag candidate. It is cleared once
    ''' a drag starts or the button is released, so each press starts at most one drag.
    ''' </summary>
    Private m_dragSgt As SegmentViewModel = Nothing
    Private m_startPoint As Point
    ''' <summary>
    ''' The name when the editor of a folder opened; empty while no rename is in progress.
    ''' </summary>
    Private m_saveTxt As String = ""

    Public Sub New(ByVal inDataContext As FormSegmentSelectionViewModel)
        InitializeComponent()
        Me.DataContext = inDataContext
    End Sub

    Private ReadOnly Property ViewModel As FormSegmentSelectionViewModel
        Get
            Return TryCast(DataContext, FormSegmentSelectionViewModel)
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the sender is not a FrameworkElement or is not bound to a folder; every
    ''' caller then does nothing.
    ''' </summary>
    Private Shared Function SegmentOf(sender As Object) As SegmentViewModel
        Dim element = TryCast(sender, FrameworkElement)
        If element Is Nothing Then Return Nothing
        Return TryCast(element.DataContext, SegmentViewModel)
    End Function

    Private Sub StackPanel_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        m_dragSgt = SegmentOf(sender)
        m_startPoint = e.GetPosition(Nothing)
    End Sub

    Private Sub StackPanel_PreviewMouseMove(sender As Object, e As MouseEventArgs)
        If e.LeftButton <> MouseButtonState.Pressed OrElse m_dragSgt Is Nothing Then Return
        Dim diff As Vector = m_startPoint - e.GetPosition(Nothing)
        ' Either axis alone can start the drag. If both thresholds were 4, a move of 3 across and
        ' 5 down would start it.
        If Math.Abs(diff.X) > SystemParameters.MinimumHorizontalDragDistance OrElse Math.Abs(diff.Y) > SystemParameters.MinimumVerticalDragDistance Then
            Dim dragData As New DataObject()
            ' The folder id under "publicSegment" is what StackPanel_Drop here and the search area
            ' read; the name travels alongside it.
            dragData.SetData("publicSegment", m_dragSgt.Id)
            dragData.SetData("publicSegmentName", m_dragSgt.SegmentModel.Name)
            ' Cleared before DoDragDrop, which blocks until the drop ends, so later moves with the
            ' button still down start no second drag.
            m_dragSgt = Nothing
            DragDrop.DoDragDrop(DirectCast(sender, DependencyObject), dragData, DragDropEffects.Move)
        End If
    End Sub

    Private Sub StackPanel_Drop(sender As Object, e As DragEventArgs)
        Dim target As SegmentViewModel = SegmentOf(sender)
        ' Drops on something other than a folder, or without a folder id, are ignored.
        If target Is Nothing OrElse Not e.Data.GetDataPresent("publicSegment") Then Return
        target.MoveSegment(CLng(e.Data.GetData("publicSegment")))
    End Sub

    Private Sub StackPanel_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        m_dragSgt = Nothing
        Dim sgt As SegmentViewModel = SegmentOf(sender)
        If sgt Is Nothing OrElse ViewModel Is Nothing Then Return
        ' A click inside the open name editor keeps editing.
        If sgt.SelectEditVisibility = Visibility.Visible Then Return
        ViewModel.SelectSegment(sgt)
    End Sub

    Private Sub TreeViewItemKeyDownHandler(sender As Object, e As KeyEventArgs)
        Dim item = TryCast(sender, TreeViewItem)
        ' KeyDown bubbles through the enclosing TreeViewItems; only the selected one acts, so a
        ' key press reaches one folder once.
        If item Is Nothing OrElse Not item.IsSelected Then Return
        Dim sgt = TryCast(item.DataContext, SegmentViewModel)
        If sgt Is Nothing Then Return
        If e.Key = Key.F2 Then
            e.Handled = True
            sgt.RenameFolder(False)
        ElseIf e.Key = Key.Delete AndAlso sgt.SelectEditVisibility <> Visibility.Visible Then
            e.Handled = True
            sgt.DeleteCommand.Execute(Nothing)
        End If
    End Sub

    Private Sub TextBox_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' Only the editor appearing matters. The name it shows then becomes the value Escape
        ' restores, and the caret goes to its end.
        If CBool(e.NewValue) = False Then Return
        Dim txtBox = TryCast(sender, TextBox)
        If txtBox Is Nothing Then Return
        m_saveTxt = txtBox.Text
        txtBox.Focus()
        txtBox.Select(txtBox.Text.Length, 0)
    End Sub

    ''' <summary>
    ''' Leaving the editor commits a changed, non-empty name; Escape restores the old one.
    ''' </summary>
    Private Sub EndRename(txtBox As TextBox, commit As Boolean)
        Dim sgt = TryCast(txtBox.DataContext, SegmentViewModel)
        If sgt Is Nothing Then Return
        ' SetNewName runs only during a rename, for a non-empty name that differs from the saved
        ' one. "Old" changed to "" or left as "Old" just closes the editor.
        If commit AndAlso m_saveTxt <> "" AndAlso txtBox.Text.Length <> 0 AndAlso txtBox.Text <> m_saveTxt Then
            sgt.SetNewName(txtBox.Text, m_saveTxt)
        ElseIf Not commit Then
            txtBox.Text = m_saveTxt
        End If
        ' With m_saveTxt empty, the LostFocus that follows when the editor collapses skips a
        ' second EndRename.
        m_saveTxt = ""
        sgt.SelectTextVisibility = Visibility.Visible
        sgt.SelectEditVisibility = Visibility.Collapsed
    End Sub

    Private Sub txtChg_LostFocus(sender As Object, e As RoutedEventArgs)
        Dim txtBox = TryCast(sender, TextBox)
        If txtBox IsNot Nothing AndAlso m_saveTxt <> "" Then EndRename(txtBox, True)
    End Sub

    Private Sub txtChg_KeyDown(sender As Object, e As KeyEventArgs)
        Dim txtBox = TryCast(sender, TextBox)
        If txtBox Is Nothing Then Return
        If e.Key = Key.Escape Then
            EndRename(txtBox, False)
            e.Handled = True
        ElseIf e.Key = Key.Enter OrElse e.Key = Key.Return Then
            EndRename(txtBox, True)
            e.Handled = True
        End If
    End Sub

End Class
