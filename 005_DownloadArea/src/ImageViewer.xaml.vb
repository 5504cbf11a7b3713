' Shows search results as a list of image tiles bound to an ImageViewerVM, and forwards the list
' operations the rest of the program calls (refresh, sort, select, load more, messages) to that
' view model. Clicks and context-menu commands change the read status and selection of tiles, then
' push the new status either to an open patent view or to the global store and refresh the
' overview progress. A scroll handler records which tiles lie in the visible area and refreshes
' the image binding of each tile that has just come into view. Cross-thread message calls are
' moved onto the UI thread before they touch the view model.
Imports System.Windows.Controls
Imports VelneZa
Imports iNavOptions.iNavInst

Public Class ImageViewer
  Inherits UserControl

  ''' <summary>
  ''' Read once in the constructor from the user options; it gates opening or selecting a patent on
  ''' double-click and image click, so a later change of the option is not seen by an existing
  ''' control.
  ''' </summary>
  Dim m_bEnablePatentView As Boolean

  ''' <summary>
  ''' The data source of the binding expression.
  ''' </summary>
  Private _DataContextVM As ImageViewerVM
  Public Property DataContextVM() As ImageViewerVM
    Get
      Return _DataContextVM
    End Get
    Set(ByVal value As ImageViewerVM)
      _DataContextVM = value
    End Set
  End Property

  ''' <summary>
  ''' The view model is built once and set as DataContext so the XAML bindings resolve against it;
  ''' setting DataContextVM later does not change DataContext.
  ''' </summary>
  Public Sub New()
    Me.InitializeComponent()

    Me.DataContextVM = New ImageViewerVM
    Me.DataContext = Me.DataContextVM

    m_bEnablePatentView = INavOptions.InavUserIni.Instance.EnablePatentView

  End Sub

  ''' <summary>
  ''' When the patent view is visible and shows this same member, the status goes through that
  ''' view's OnAdvanceReadStatus; in every other case it is written through the global
  ''' SetNewReadStatus.
  ''' </summary>
  Private Sub PropagateReadStat(ByVal selectedImage As ImageTile)
    Dim memId As Integer = selectedImage.MemID
    Dim readStatus As SipPatentMember.ReadStatus = selectedImage.ReadStatus

    If MeGlob.Glob1.PatentView.Visible And MeGlob.Glob1.PatentView.MemId.Equals(memId) Then
      MeGlob.Glob1.PatentView.OnAdvanceReadStatus(readStatus)
    Else
      MeGlob.Glob1.SetNewReadStatus(memId, readStatus, False)
    End If
  End Sub

  ''' <summary>
  ''' Toggles the tile's selection, lets the tile's ImageViewer adjust statuses for it, and then
  ''' sends the tile's resulting status on. Any exception ends in a message box, so none escapes
  ''' into WPF event routing.
  ''' </summary>
  Private Sub ListViewItem_PreviewMouseLeftButtonDown(senderObj As Object, e As System.Windows.RoutedEventArgs)
    Try
      Dim selectedImage As ImageTile = CType(CType(senderObj, System.Windows.FrameworkElement).DataContext, ImageTile)
      selectedImage.IsSelected = Not selectedImage.IsSelected
      selectedImage.ImageViewer.SwapStatusBefore(selectedImage)
      PropagateReadStat(selectedImage)
      MeGlob.Glob1.FormOverView.UpdateProgressStatus(Me.DataContextVM.Images.Count)
    Catch ex As Exception
      System.Windows.MessageBox.Show("Error in ListViewItem_PreviewMouseLeftButtonDown: " & ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' The three menu handlers differ only in the status passed: each applies it to the marked tiles,
  ''' propagates the clicked tile's status, refreshes progress and then clears every selection.
  ''' </summary>
  Private Sub MenuItem_SetNotRel_Click(sender As Object, e As System.Windows.RoutedEventArgs)
    Try
      Dim selectedImage As ImageTile = CType(CType(sender, System.Windows.FrameworkElement).DataContext, ImageTile)
      selectedImage.ImageViewer.SetMarkedPatentsAsNotRelevant(VelneZa.SipPatentMember.ReadStatus.NotRelevant)
      PropagateReadStat(selectedImage)
      MeGlob.Glob1.FormOverView.UpdateProgressStatus(Me.DataContextVM.Images.Count)
      selectedImage.ImageViewer.SetAllSelected(False)
    Catch ex As Exception
      System.Windows.MessageBox.Show("Error in MenuItem_SetNotRel_Click: " & ex.Message)
    End Try
  End Sub

  Private Sub MenuItem_SetRead_Click(sender As Object, e As System.Windows.RoutedEventArgs)
    Try
      Dim selectedImage As ImageTile = CType(CType(sender, System.Windows.FrameworkElement).DataContext, ImageTile)
      selectedImage.ImageViewer.SetMarkedPatentsAsNotRelevant(VelneZa.SipPatentMember.ReadStatus.Read)
      PropagateReadStat(selectedImage)
      MeGlob.Glob1.FormOverView.UpdateProgressStatus(Me.DataContextVM.Images.Count)
      selectedImage.ImageViewer.SetAllSelected(False)
    Catch ex As Exception
      System.Windows.MessageBox.Show("Error in MenuItem_SetRead_Click: " & ex.Message)
    End Try
  End Sub

  Private Sub MenuItem_SetNotRead_Click(sender As Object, e As System.Windows.RoutedEventArgs)
    Try
      Dim selectedImage As ImageTile = CType(CType(sender, System.Windows.FrameworkElement).DataContext, ImageTile)
      selectedImage.ImageViewer.SetMarkedPatentsAsNotRelevant(VelneZa.SipPatentMember.ReadStatus.Unread)
      PropagateReadStat(selectedImage)
      MeGlob.Glob1.FormOverView.UpdateProgressStatus(Me.DataContextVM.Images.Count)
      selectedImage.ImageViewer.SetAllSelected(False)
    Catch ex As Exception
      System.Windows.MessageBox.Show("Error in MenuItem_SetNotRead_Click: " & ex.Message)
    End Try
  End Sub


  Public Sub Abort()

  End Sub

  Friend Function GetSelMemIds() As Integer()
    Return Me.DataContextVM.GetSelectedMemIds
  End Function

  Friend Sub Clear()
    Me.DataContextVM.Images.Clear()
  End Sub

  Friend Sub InitView()

  End Sub

  Friend Function GetMemIds() As Integer()
    Return Me.DataContextVM.GetMemIds
  End Function

  Friend Sub RunSearchMore(ByVal eSearchMoreIndex As SearchManager.EnumSearchMoreIndex)
    Me.DataContextVM.LoadMore(eSearchMoreIndex)
  End Sub

  Friend Function GetSelDocIds() As Integer()
    Return Me.DataContextVM.GetSelDocIdsInt
  End Function

  Friend Sub SelectNext()
    Me.DataContextVM.SelectNext()
  End Sub

  ''' <summary>
  ''' Update, SetOnePerFam, FilterUpdateList, ReShowList and PerformSort all rebuild the tiles
  ''' through CreateImages.
  ''' </summary>
  Friend Sub Update()
    Me.DataContextVM.CreateImages()
  End Sub

  Friend Sub EnlargeImages()
    Me.DataContextVM.ImagesVergroessern()
  End Sub

  Friend Sub DownsizeImages()
    Me.DataContextVM.ImagesVerkleinern()
  End Sub

  Friend Sub StartDownloadData(ByVal opt As SipResultList.DownloadMemberDataOptions)

  End Sub

  Friend Sub ShowResult(ByVal searchResult As SearchArea.SearchResult, ByVal clearList As Boolean)
    Me.DataContextVM.ShowResult(searchResult, clearList)
  End Sub

  Friend Sub UpdateView()

  End Sub

  ''' <summary>
  ''' Returns the same array as GetSelDocIds.
  ''' </summary>
  Friend Function GetSelDocIdsInt() As Integer()
    Return Me.DataContextVM.GetSelDocIdsInt
  End Function

  Friend Sub ShowWaitMessage()
    ' Called from worker threads too: Invoke runs the same method synchronously on the UI thread,
    ' and the Return keeps the property from also being set from the calling thread.
    If Not Me.Dispatcher.CheckAccess() Then
      Me.Dispatcher.Invoke(Sub() Me.ShowWaitMessage())
      Return
    End If
    Me.DataContextVM.Message = "Loading ..."
  End Sub

  Friend Sub ShowErrorMessage(ByVal message As String)
    If Not Me.Dispatcher.CheckAccess() Then
      Me.Dispatcher.Invoke(Sub() Me.ShowErrorMessage(message))
      Return
    End If
    Me.DataContextVM.Message = message
  End Sub

  Friend Sub SetOnePerFam(ByVal newCheckstate As Boolean)
    Me.DataContextVM.CreateImages()
  End Sub

  Friend Sub SelectPrevious()
    Me.DataContextVM.SelectPrevious()
  End Sub

  Dim _IsResultAvailable As Boolean
  Public Property IsResultAvailable As Boolean
    Get
      Return _IsResultAvailable
    End Get
    Set(value As Boolean)
      _IsResultAvailable = value
    End Set
  End Property

  ''' <summary>
  ''' The tile count is also the figure the click handlers pass to UpdateProgressStatus.
  ''' </summary>
  Public ReadOnly Property PatentCount As Integer
    Get
      Return Me.DataContextVM.Images.Count
    End Get
  End Property

  Friend Sub FilterUpdateList()
    Me.DataContextVM.CreateImages()
  End Sub

  Friend Sub RefreshStatus()
    Me.DataContextVM.RefreshStatus()
  End Sub

  Friend Sub ShowEmptyMessage()
    Me.DataContextVM.ShowEmptyMessage()
  End Sub

  Friend Function GetSelFamIds() As Integer()
    Dim pm As SearchArea.PatentMember = Nothing
    ' pm is filled by TryGetValue in the Where clause and read in Select for the same element, so
    ' members missing from MemberList are dropped; Distinct then merges members of one family,
    ' e.g. selected members 10 and 11 of family 5 give just {5}.
    Return (From memId In GetSelMemIds() Where Me.DataContextVM.Result.MemberList.TryGetValue(memId, pm) Select pm.FamId).Distinct.ToArray
  End Function

  Friend Sub ReShowList()
    Me.DataContextVM.CreateImages()
  End Sub

  ''' <summary>
  ''' The tiles inside the visible part of the list.
  ''' </summary>
  Friend Function GetVisibleMemIds() As Integer()
    ' Depends on the IsInScrollView flags last set by lstTiles_ScrollChanged.
    Return (From img In Me.DataContextVM.Images Where img.IsInScrollView Select img.MemID).ToArray
  End Function

  Friend Function GetReadMemIds() As Integer()
    Return (From img In Me.DataContextVM.Images Where img.ReadStatus = SipPatentMember.ReadStatus.read Select img.MemID).ToArray
  End Function

  ''' <summary>
  ''' Tiles keep the order of the result; sorting rebuilds them.
  ''' </summary>
  Friend Sub PerformSort()
    Me.DataContextVM.CreateImages()
  End Sub

  ''' <summary>
  ''' Tiles show no comment status, task status or status columns; they only redraw their marks.
  ''' </summary>
  Friend Sub UpdateDocCmt()
    RefreshStatus()
  End Sub

  Friend Sub UpdateTaskStat()
    RefreshStatus()
  End Sub

  Friend Sub SetMemStatColVisible(ByVal v As Boolean)
    RefreshStatus()
  End Sub

  Friend Sub InitTaskStatColumns()
    RefreshStatus()
  End Sub

  ''' <summary>
  ''' Takes the first tile with that id; when none matches, nothing scrolls.
  ''' </summary>
  Friend Sub ScrollToRowByKey(ByVal memId As Long)
    Dim img = Me.DataContextVM.Images.FirstOrDefault(Function(t) t.MemID = memId)
    If img IsNot Nothing Then lstTiles.ScrollIntoView(img)
  End Sub

  Friend Sub SelectRowByKey(ByVal memId As Long)
    ' Clears the selection of every other tile, so afterwards only tiles carrying memId are
    ' selected.
    For Each img In Me.DataContextVM.Images
      img.IsSelected = (img.MemID = memId)
    Next
    ScrollToRowByKey(memId)
  End Sub

  ''' <summary>
  ''' Shows the first selected tile in the patent view.
  ''' </summary>
  Friend Sub ShowPatentData()
    Dim img = Me.DataContextVM.Images.FirstOrDefault(Function(t) t.IsSelected)
    If img IsNot Nothing Then Me.DataContextVM.SelectPatent(img)
  End Sub

  Private Sub ListBox_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
    If m_bEnablePatentView Then
      ' OriginalSource is the element actually clicked. Only an element whose DataContext is an
      ' ImageTile opens a patent.
      Dim clickedElement As System.Windows.FrameworkElement = TryCast(e.OriginalSource, System.Windows.FrameworkElement)
      Dim selectedImage As ImageTile = If(clickedElement Is Nothing, Nothing, TryCast(clickedElement.DataContext, ImageTile))
      If selectedImage IsNot Nothing Then Me.DataContextVM.OpenPatent(selectedImage)
    End If
  End Sub

  ''' <summary>
  ''' Marks the tiles that lie in the visible part of the list, so only they fetch their page
  ''' (bild). A tile that comes into view reads bild again, as bild raises no change of its own.
  ''' </summary>
  Private Sub lstTiles_ScrollChanged(sender As Object, e As ScrollChangedEventArgs)
    ' Returns while the list has not yet generated its WrapPanel.
    Dim panel = FindChild(Of WrapPanel)(lstTiles)
    If panel Is Nothing Then Return
    ' The visible area in the list's own coordinates; each tile's bounds are mapped into the same
    ' space below before the overlap test.
    Dim view As New System.Windows.Rect(0, 0, lstTiles.ActualWidth, lstTiles.ActualHeight)
    For Each item As System.Windows.FrameworkElement In panel.Children
      Dim tile = TryCast(item.DataContext, ImageTile)
      If tile Is Nothing Then Continue For
      ' IsVisible excludes collapsed or hidden tiles even when their bounds overlap the visible
      ' area.
      Dim inView = item.IsVisible AndAlso
        view.IntersectsWith(item.TransformToAncestor(lstTiles).TransformBounds(New System.Windows.Rect(item.RenderSize)))
      ' Only a change from outside to inside the visible area triggers the refresh, so tiles
      ' already visible are not refetched on every scroll step.
      Dim cameIntoView = inView AndAlso Not tile.IsInScrollView
      tile.IsInScrollView = inView
      If cameIntoView Then FindChild(Of Image)(item)?.GetBindingExpression(Image.SourceProperty)?.UpdateTarget()
    Next
  End Sub

  ''' <summary>
  ''' Depth-first search: each child is tested before its own subtree and before the next sibling,
  ''' so the first match in that order is returned, or Nothing when the subtree holds no T.
  ''' </summary>
  Private Shared Function FindChild(Of T As System.Windows.DependencyObject)(parent As System.Windows.DependencyObject) As T
    For i = 0 To System.Windows.Media.VisualTreeHelper.GetChildrenCount(parent) - 1
      Dim child = System.Windows.Media.VisualTreeHelper.GetChild(parent, i)
      Dim found = If(TryCast(child, T), FindChild(Of T)(child))
      If found IsNot Nothing Then Return found
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Unlike the double-click, this takes the tile from the clicked element and only selects the
  ''' patent.
  ''' </summary>
  Private Sub Image_Click(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
    If m_bEnablePatentView Then
      Dim selectedImage As ImageTile = CType(CType(e.OriginalSource, System.Windows.FrameworkElement).DataContext, ImageTile)
      Me.DataContextVM.SelectPatent(selectedImage)
    End If
  End Sub

End Class
