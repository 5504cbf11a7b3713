' Code-behind for a window that shows a segment tree and turns mouse and keyboard input into
' view-model calls. Left press and mouse move share m_moveSgt and m_startPoint: the press records
' them, and the move starts a drag that carries the segment Id. The drop handler then either
' assigns member ids or moves that segment. Hovering shows a border and icon, a right click
' assigns or deassigns, and releasing the left button selects the segment. F2 opens inline rename
' through a text box whose starting text is kept in m_saveTxt until Enter, Escape or lost focus
' ends the edit. Closing hides the window instead of closing it, after saving its position.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports WPFControls
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports Microsoft.Win32
Imports System.ComponentModel
Imports INavOptions
Imports RentaRia
Imports Common.Diagnostics
Partial Public Class FormSegmentAssign


    ''' <summary>
    ''' Holds the segment under the last left press. A press on a non-segment leaves the earlier
    ''' value in place, so a later drag can still carry that earlier segment.
    ''' </summary>
    Private m_moveSgt As SegmentViewModel = Nothing
    ''' <summary>
    ''' Danach wird ermittelt, ob der Anfang des Vektors eine Bewegung ist, die als D&D ausgelöst werden sollte.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_startPoint As Point

    ''' <summary>
    ''' The handlers below cast this DataContext to FormSegmentAssignViewModel and do nothing if the
    ''' cast fails.
    ''' </summary>
    Public Sub New(ByVal inDataContext As FormSegmentAssignViewModel)
        InitializeComponent()
        Me.DataContext = inDataContext
    End Sub

    Public Sub treeView_DragOver(sender As Object, e As DragEventArgs)

        Dim stackPanel As StackPanel = TryCast(sender, StackPanel)
        If stackPanel Is Nothing Then
            Return
        End If

        Dim sgt As SegmentViewModel = TryCast(stackPanel.DataContext, SegmentViewModel)
        If sgt Is Nothing Then
            Return
        End If

        ' Green marks the drop target while dragging; DragLeave and Drop set it back to black.
        sgt.AssignForeColor = Brushes.Green

    End Sub

    Public Sub treeView_DragLeave(sender As Object, e As DragEventArgs)

        Dim stackPanel As StackPanel = TryCast(sender, StackPanel)
        If stackPanel Is Nothing Then
            Return
        End If

        Dim segVm As SegmentViewModel = TryCast(stackPanel.DataContext, SegmentViewModel)
        If segVm Is Nothing Then
            Return
        End If

        segVm.AssignForeColor = Brushes.Black

    End Sub


    Public Sub treeView_Drop(sender As Object, e As DragEventArgs)

        Dim stackPanel As StackPanel = TryCast(sender, StackPanel)
        If stackPanel Is Nothing Then
            Return
        End If

        Dim sgt As SegmentViewModel = TryCast(stackPanel.DataContext, SegmentViewModel)
        If sgt Is Nothing Then
            Return
        End If

        Dim singleVm As FormSegmentAssignViewModel = TryCast(DataContext, FormSegmentAssignViewModel)
        If singleVm Is Nothing Then
            Return
        End If

        ' Member ids are checked first, so when both formats are present the drop assigns members
        ' and no segment is moved.
        If e.Data.GetDataPresent("memIdList") Then
            singleVm.AssignMemidsDragDrop(e, sgt)
        ElseIf e.Data.GetDataPresent("publicSegment") Then
            ' This is the Id that PreviewMouseMove stored under this key.
            Dim segmentId As Long = CLng(e.Data.GetData("publicSegment"))
            sgt.MoveSegment(segmentId)
        End If

        ' A drop ends dragging over this panel, so the green from DragOver is reset here as well.
        sgt.AssignForeColor = Brushes.Black

    End Sub

    ''' <summary>
    ''' MouseLeftButtonDown: der DragDrop-Vorgang wird vorbereitet, indem die XY-Position erfasst wird.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StackPanel_PreviewMouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)

        Dim sgt As SegmentViewModel = Nothing
        Try
            Dim myStak As StackPanel = TryCast(sender, StackPanel)
            If myStak IsNot Nothing Then
                sgt = TryCast(myStak.DataContext, SegmentViewModel)
            End If

        Catch ex As Exception
            ' A failure is reported, and no segment is recorded for this press.
            ErrorReporting.ReportError(ex)
            sgt = Nothing
        End Try

        If sgt IsNot Nothing Then
            m_moveSgt = sgt
        End If
        ' Both this call and PreviewMouseMove pass Nothing, so the two positions share one
        ' reference frame and their difference is the real movement.
        m_startPoint = e.GetPosition(Nothing)

    End Sub

    ''' <summary>
    ''' MouseMove: nachdem in PreviewMouseLeftButtonDown die XY-Position erfasst wurde, bestimmen wir hier die Bewegungsdifferenz
    ''' und vergleichen sie mit dem Grenzwert, ob wir einen DragDrop-Vorgang machen wollen, der hier auch eingeleitet wird. 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StackPanel_PreviewMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim mousePos As Point = e.GetPosition(Nothing)
        ' Both the horizontal and the vertical offset are compared, so a move in either direction
        ' starts a drag operation.
        Dim diff As Vector = m_startPoint - mousePos

        ' Either axis alone is enough. If the horizontal minimum were 4, moving 3 px across and 5
        ' px down would still start a drag when the vertical minimum is below 5.
        If e.LeftButton = MouseButtonState.Pressed AndAlso (Math.Abs(diff.X) > SystemParameters.MinimumHorizontalDragDistance OrElse Math.Abs(diff.Y) > SystemParameters.MinimumVerticalDragDistance) Then
            ' Festlegen, dass die Drag-Aktion mit ausgewählten Elementen durchgeführt wird
            Dim stackPanel As StackPanel = TryCast(sender, StackPanel)
            If (stackPanel Is Nothing) OrElse (Not TypeOf stackPanel.DataContext Is SegmentViewModel) Then
                Return
            End If
            ' Walks up from the element actually hit, so the drag source is the nearest enclosing
            ' StackPanel, which may lie inside the sender.
            Dim stackItem As StackPanel = FindAnchestor(Of StackPanel)(DirectCast(e.OriginalSource, DependencyObject))
            If m_moveSgt IsNot Nothing Then
                ' Drag-drop-Operation initiieren
                Dim dragData As DataObject = New DataObject()
                dragData.SetData("publicSegment", m_moveSgt.Id) ' wird geprüft im Drop-Event-Handler
                dragData.SetData("publicSegmentName", m_moveSgt.SegmentModel.Name)
                ' DoDragDrop returns only when the drag ends, after any Drop handler has read the
                ' data.
                DragDrop.DoDragDrop(stackItem, dragData, DragDropEffects.Move)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks current itself before its visual parents, and returns Nothing once the root is passed
    ''' without a match.
    ''' </summary>
    Private Shared Function FindAnchestor(Of T As DependencyObject)(ByVal current As DependencyObject) As T
        Do
            If TypeOf current Is T Then
                Return DirectCast(current, T)
            End If
            current = VisualTreeHelper.GetParent(current)
        Loop While current IsNot Nothing
        Return Nothing
    End Function

    ''' <summary>
    ''' Enter: enabled das Setzen der Controls. 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StackPanel_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim stackPanel As StackPanel = TryCast(sender, StackPanel)
        If stackPanel Is Nothing Then Return

        Dim sgt As SegmentViewModel = TryCast(stackPanel.DataContext, SegmentViewModel)
        If sgt Is Nothing Then Return

        Dim singleVm As FormSegmentAssignViewModel = TryCast(DataContext, FormSegmentAssignViewModel)
        If singleVm Is Nothing Then Return

        ' Hover shows a border and the assign icon. The Control state is checked by exact match,
        ' so Ctrl+Shift does not count.
        sgt.AssignBorderBrush = Brushes.Black
        sgt.AssignIconVisiblity = Visibility.Visible

        If Keyboard.Modifiers = ModifierKeys.Control Then
            sgt.AssignControlPressed = True
            sgt.IconChanged()
        End If
    End Sub

    ''' <summary>
    ''' Leave: enabled das Setzen der Controls
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StackPanel_MouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim stackPanel As StackPanel = TryCast(sender, StackPanel)
        If stackPanel Is Nothing Then
            Return
        End If
        Dim sgt As SegmentViewModel = TryCast(stackPanel.DataContext, SegmentViewModel)
        If sgt Is Nothing Then
            Return
        End If
        Dim singleVm As FormSegmentAssignViewModel = TryCast(DataContext, FormSegmentAssignViewModel)
        If singleVm Is Nothing Then
            Return
        End If
        ' Resets everything MouseMove may have set, including the Control flag, and refreshes the
        ' icon.
        sgt.AssignBorderBrush = Brushes.Transparent
        sgt.AssignIconVisiblity = Visibility.Collapsed
        sgt.AssignControlPressed = False
        sgt.IconChanged()
    End Sub

    ''' <summary>
    ''' RightMouse: enabled das Assign oder De-Assign mit oder ohne Parents.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StackPanel_MouseRightButtonDown(ByVal sender As Object, e As MouseButtonEventArgs)

        Dim stackPanel As StackPanel = TryCast(sender, StackPanel)
        If stackPanel Is Nothing Then
            Return
        End If
        Dim sgt As SegmentViewModel = TryCast(stackPanel.DataContext, SegmentViewModel)
        If sgt Is Nothing Then
            Return
        End If
        Dim singleVm As FormSegmentAssignViewModel = TryCast(DataContext, FormSegmentAssignViewModel)
        If singleVm Is Nothing Then
            Return
        End If

        ' Holding only Control passes True, which selects the colored variant of the assign or
        ' deassign.
        Dim bAssignWithColored As Boolean = False
        If Keyboard.Modifiers = ModifierKeys.Control Then
            bAssignWithColored = True
        End If
        singleVm.AssignOrDeassignToSgt(sgt, bAssignWithColored)

    End Sub

    ''' <summary>
    ''' A right click on a folder assigns, so the tree's menu opens only beside the folders or by
    ''' keyboard, for the folder selected by a left click.
    ''' </summary>
    Private Sub StackPanel_ContextMenuOpening(sender As Object, e As ContextMenuEventArgs)
        e.Handled = True
    End Sub


    ''' <summary>
    ''' MouseUp: selectiert den gewählten Treeview Node.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StackPanel_PreviewMouseLeftButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)

        If e.LeftButton <> MouseButtonState.Released Then
            Return
        End If

        Dim singleVm As FormSegmentAssignViewModel = TryCast(DataContext, FormSegmentAssignViewModel)
        If singleVm Is Nothing Then
            Return
        End If

        Dim stackPanel As StackPanel = TryCast(sender, StackPanel)
        If stackPanel Is Nothing Then
            Return
        End If

        Dim sgt As SegmentViewModel = TryCast(stackPanel.DataContext, SegmentViewModel)
        If sgt Is Nothing Then
            Return
        End If

        ' While the rename box is shown, a click only edits text and does not change the
        ' selection.
        If sgt.AssignEditVisibility = Visibility.Visible Then
            Return
        End If

        singleVm.SetSelectedSegment(sgt)

    End Sub

    ''' <summary>
    ''' e.Handled is set before the casts, so F2 and Delete are consumed even when the item carries
    ''' no segment.
    ''' </summary>
    Private Sub TreeViewItemKeyDownHandler(sender As Object, e As KeyEventArgs)
        Dim formvm As FormSegmentAssignViewModel = TryCast(DataContext, FormSegmentAssignViewModel)
        Dim sgt As SegmentViewModel
        If e.Key = Key.F2 Then
            e.Handled = True
            Dim tvItem As TreeViewItem = TryCast(sender, TreeViewItem)
            If tvItem Is Nothing Then Return
            sgt = TryCast(tvItem.DataContext, SegmentViewModel)
            If sgt Is Nothing Then Return
            sgt.RenameFolder(True)
        ElseIf e.Key = Key.Delete Then
            e.Handled = True
            Dim tvItem As TreeViewItem = TryCast(sender, TreeViewItem)
            If tvItem Is Nothing Then Return
            sgt = TryCast(tvItem.DataContext, SegmentViewModel)
            If sgt Is Nothing Then Return
            sgt.DeleteCommand.Execute(Nothing)
        End If
    End Sub
    ''' <summary>
    ''' The name as it was before editing. An empty value means no edit is pending, which stops
    ''' LostFocus from renaming twice after Enter or Escape.
    ''' </summary>
    Private m_saveTxt As String = ""

    Private Sub TextBox_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' Only the edit box becoming visible matters; hiding it is ignored.
        If CBool(e.NewValue) = False Then Return
        Dim txtBox As TextBox = TryCast(sender, TextBox)
        If txtBox Is Nothing Then Return
        ' The text is saved before focus, so it holds the name before any typing, and the caret is
        ' placed after the last character.
        m_saveTxt = txtBox.Text
        txtBox.Focus()
        txtBox.Select(txtBox.Text.Length, 0)
    End Sub

    Private Sub txtChg_LostFocus(sender As Object, e As RoutedEventArgs)
        Dim txtBox As TextBox = TryCast(sender, TextBox)
        If txtBox Is Nothing Then Return
        Dim sgt As SegmentViewModel = TryCast(txtBox.DataContext, SegmentViewModel)
        If sgt Is Nothing Then Return
        ' Renames only if an edit is pending and the new text is non-empty and different; saved
        ' "A" and typed "B" call SetNewName("B", "A"), while an empty box keeps the old name.
        If m_saveTxt <> "" AndAlso txtBox.Text.Length <> 0 Then
            If m_saveTxt <> txtBox.Text Then sgt.SetNewName(txtBox.Text, m_saveTxt)
            m_saveTxt = ""
        End If
        ' The label is shown again whether or not a rename happened.
        sgt.AssignTextVisibility = Visibility.Visible
        sgt.AssignEditVisibility = Visibility.Collapsed
    End Sub

    Private Sub txtChg_KeyDown(sender As Object, e As KeyEventArgs)
        Dim txtBox As TextBox = TryCast(sender, TextBox)
        If txtBox Is Nothing Then Return


        ' Escape restores the old text and clears m_saveTxt, so the LostFocus that follows hiding
        ' the box makes no rename.
        If e.Key = Key.Escape Then
            txtBox.Text = m_saveTxt
            Dim segVM As SegmentViewModel = TryCast(txtBox.DataContext, SegmentViewModel)
            If segVM IsNot Nothing Then
                segVM.AssignTextVisibility = Visibility.Visible
                segVM.AssignEditVisibility = Visibility.Collapsed
            End If
            m_saveTxt = ""
            Return
        ElseIf e.Key = Key.Enter OrElse e.Key = Key.Return Then
            Dim sgt As SegmentViewModel = TryCast(txtBox.DataContext, SegmentViewModel)
            If sgt IsNot Nothing Then
                ' Unlike LostFocus, this path does not require a non-empty saved name before
                ' renaming.
                If txtBox.Text.Length <> 0 Then
                    If m_saveTxt <> txtBox.Text Then sgt.SetNewName(txtBox.Text, m_saveTxt)
                End If
                sgt.AssignTextVisibility = Visibility.Visible
                sgt.AssignEditVisibility = Visibility.Collapsed
            End If
            m_saveTxt = ""
            Return
        End If
    End Sub

    Private Sub SavePosition()

        ' The maximized state is stored along with the size and position.
        Dim isMax As Boolean = (Me.WindowState = System.Windows.WindowState.Maximized)
        ' Saved under the same key that Window_Loaded reads.
        WindowPosition.Instance.SaveWPF("FormSegmentAssign", Width, Height, Left, Top, isMax)

    End Sub

    Private Sub Window_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs)

        Dim locrect As New System.Drawing.Rectangle(New System.Drawing.Point(0, 0), New System.Drawing.Size(0, 0))
        Dim ismin As Boolean = False
        WindowPosition.Instance.LoadStartRect("FormSegmentAssign", locrect, ismin)

        ' An empty rectangle after loading falls back to 400 by 600 at the top left corner.
        If IsNothing(locrect) OrElse locrect.IsEmpty Then
            locrect.X = 0
            locrect.Y = 0
            locrect.Width = 400
            locrect.Height = 600
        End If

        Left = locrect.X
        Top = locrect.Y
        Width = locrect.Width
        Height = locrect.Height

    End Sub

    Private Sub Window_Closing(ByVal sender As Object, ByVal e As CancelEventArgs)

        ' Errors while saving are swallowed, so the window is still hidden.
        Try
            SavePosition()
        Catch ex As Exception
        End Try
        Hide()
        ' Cancelling the close and hiding the window keeps this instance and its DataContext
        ' alive, so it can be shown again.
        e.Cancel = True

    End Sub

End Class
