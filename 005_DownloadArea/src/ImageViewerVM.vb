' Holds the state behind the tile view: the current search result, the bound collection of
' ImageTile objects, a message that can replace the list, and the tile width. ShowResult stores a
' result and calls CreateImages. CreateImages rebuilds the collection from the result's patent
' families, filters and sorts the tiles, and reports the count to the overview form. Selection,
' paging and status commands then work on that collection in its sorted order, using the stored
' result's member list to reach doc ids and patent details. Status changes are written to the
' shared server status store, whose UploadDone event clears the upload flag.
Imports System.ComponentModel
Imports System.Windows
Imports SearchArea
Imports System.Collections.ObjectModel
Imports SR = VelneZa
Public Class ImageViewerVM
    Implements INotifyPropertyChanged


    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub


    Private _images As ObservableCollection(Of ImageTile)
    Private m_result As SearchResult
    ''' <summary>
    ''' Set by ShowResult and Nothing after a failed result; GetMemIds, GetSelDocIdsInt, LoadMore
    ''' and the select and open methods read m_result directly.
    ''' </summary>
    Friend ReadOnly Property Result As SearchResult
        Get
            Return m_result
        End Get
    End Property
    ''' <summary>
    ''' ImageTile.bild returns the ImageNotAvailable and ImageError images from these shared fields.
    ''' </summary>
    Public Shared Property ImageLoading As System.Windows.Media.ImageSource
    Public Shared ImageNotAvailable As System.Windows.Media.ImageSource
    Public Shared ImageError As System.Windows.Media.ImageSource
    Private IsInUploadAsync As Boolean = False
    Public Sub New()
        ' Hooks the shared server status store so that its UploadDone event reaches this instance.
        servermemstat = glob1.ServerMemStat
    End Sub

    ''' <summary>
    ''' An empty successful result is turned into the empty message only when clearList is True.
    ''' Otherwise it still goes through CreateImages, which leaves an empty list and clears the
    ''' message. A failed result drops the stored result and shows its Info text, but the current
    ''' tiles stay in place.
    ''' </summary>
    Public Sub ShowResult(ByVal result As SearchResult, clearList As Boolean)
        If result.Success Then
            m_result = result
            If m_result.PatentList.Count = 0 Then
                If clearList Then
                    glob1.Search.ClearResult()
                    ShowEmptyMessage()
                    Exit Sub
                End If
            End If
            CreateImages()
            Message = Nothing
        Else
            m_result = Nothing
            ShowErrorMessage(result.Info)
        End If
    End Sub
    Public Sub CreateImages()
        Dim oPatList As Dictionary(Of Integer, PatentFamily).ValueCollection
        Dim Images As ObservableCollection(Of ImageTile)
        Dim ss As SetToTopList = Nothing

        ' With the one-per-family option, ss picks a single member from each family; otherwise
        ' every member of the family gets a tile.
        If glob1.FormOverView.OptionEnabled(FormMainOverView.ResultListViewOptions.onePerFam) Then
            ss = New SetToTopList
        End If
        Dim oMemGrp As List(Of Integer) = New List(Of Integer)
        Dim oTileList As List(Of ImageTile) = New List(Of ImageTile)
        ' The existing collection is cleared and refilled rather than replaced, so a view bound to
        ' Images keeps the same object; clearing comes before the Nothing check, so a missing
        ' result gives an empty list.
        Images = Me.Images
        Images.Clear()

        If Not m_result Is Nothing Then

            oPatList = m_result.PatentList.Values()
            For Each pf As PatentFamily In oPatList
                oMemGrp.Clear()
                If (Not ss Is Nothing) Then
                    oMemGrp.Add(ss.Member(pf.PatentMembers).MemId)
                Else
                    For Each ms As PatentMember In pf.Values
                        oMemGrp.Add(ms.MemId)
                    Next
                End If

                For Each memID As Integer In oMemGrp
                    Dim mem As PatentMember = Nothing
                    ' Members that are missing from MemberList or rejected by the overview form's
                    ' filter get no tile.
                    If m_result.MemberList.TryGetValue(memID, mem) Then
                        If glob1.FormOverView.PatentMatchesFilter(mem) Then
                            ' New tiles start unselected, so every rebuild drops the previous
                            ' selection.
                            Dim p As ImageTile = New ImageTile(memID, m_result, Me)
                            p.m_CompareValue = glob1.FormOverView.ctrlDwnldLst.GetPatentMemberCompareValue(mem)
                            oTileList.Add(p)
                        End If
                    End If
                Next

            Next
            ' Sorting uses ImageTile.CompareTo, which needs the m_CompareValue set above; tiles
            ' are added to Images only after the sort.
            oTileList.Sort()

            For Each pic In oTileList
                Images.Add(pic)
            Next
        End If
        ' The overview form receives the number of tiles actually shown, after filtering.
        glob1.FormOverView.UpdateProgressStatus(Me.Images.Count)

    End Sub

    Private Sub ShowErrorMessage(ByVal info As String)
        Me.Message = info
    End Sub

    Friend Sub ShowEmptyMessage()
        Me.Message = "No patents found"
    End Sub

    Public Property Images As ObservableCollection(Of ImageTile)
        Get
            If _images Is Nothing Then _images = New ObservableCollection(Of ImageTile)
            Return _images
        End Get
        Private Set(ByVal value As ObservableCollection(Of ImageTile))
            _images = value
            NotifyPropertyChanged("Images")
        End Set
    End Property

    ''' <summary>
    ''' Moves the selection one tile forward. The first loop stops at the first selected tile and
    ''' clears it, the next tile is selected and shown, and the remaining tiles are cleared.
    ''' Example: with five tiles and tiles 1 and 3 selected, only tile 2 ends up selected. With
    ''' nothing selected, the first loop exhausts the enumerator and nothing gets selected; with the
    ''' last tile selected, the selection becomes empty.
    ''' </summary>
    Friend Sub SelectNext()
        Dim enumImg As IEnumerator(Of ImageTile) = Me.Images.GetEnumerator
        While enumImg.MoveNext
            If enumImg.Current.IsSelected Then
                enumImg.Current.IsSelected = False
                Exit While
            End If
        End While
        If enumImg.MoveNext Then
            enumImg.Current.IsSelected = True
            SelectPatent(enumImg.Current)
        End If
        While enumImg.MoveNext
            enumImg.Current.IsSelected = False
        End While
    End Sub
    ''' <summary>
    ''' Returns every member id of the stored result, including members that have no tile.
    ''' </summary>
    Friend Function GetMemIds() As Integer()
        Return m_result.MemberList.Keys.ToArray
    End Function

    ''' <summary>
    ''' Widens tiles by cTileSizingStep while the width is below cMaxTileDimension; from the default
    ''' 200, 80 steps reach 1000.
    ''' </summary>
    Public Sub ImagesVergroessern()
        If Me.ImageWidth < cMaxTileDimension Then
            Me.ImageWidth += cTileSizingStep
            RefreshTileSize()
        End If
    End Sub

    ''' <summary>
    ''' Copies ImageWidth into each tile's TileWidth.
    ''' </summary>
    Friend Sub RefreshTileSize()
        For Each pic In Me.Images
            pic.TileWidth = Me.ImageWidth
        Next
    End Sub
    ''' <summary>
    ''' Narrows tiles by the same step while the width is above cMinTileDimension; from 200, ten
    ''' steps reach 100.
    ''' </summary>
    Public Sub ImagesVerkleinern()
        If Me.ImageWidth > cMinTileDimension Then
            Me.ImageWidth -= cTileSizingStep
            RefreshTileSize()
        End If
    End Sub
    ''' <summary>
    ''' Asks the stored result to load the number of extra patents mapped to the given index, then
    ''' rebuilds all tiles, so the list is re-sorted and the selection is cleared.
    ''' </summary>
    Friend Sub LoadMore(eSearchMoreIndex As SearchManager.EnumSearchMoreIndex)
        Dim nHowMany As Integer = SearchManager.HowManyMorePatents(eSearchMoreIndex)
        m_result.LoadMore(nHowMany)
        CreateImages()
    End Sub

#Region "Page Up/Down"
    ''' <summary>
    ''' True when at least one tile is selected; on an exception it shows a message box and returns
    ''' False through the property name.
    ''' </summary>
    Public ReadOnly Property AnyPatentSelected As Boolean
        Get
            Try
                Return (From x In Me.Images Where x.IsSelected).FirstOrDefault IsNot Nothing
            Catch ex As Exception
                System.Windows.MessageBox.Show("Error in property AnyPatentSelected: " + ex.Message)
                AnyPatentSelected = False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Declared WithEvents so the UploadDone handler follows whichever object is assigned, both in
    ''' the constructor and before each upload.
    ''' </summary>
    Private WithEvents servermemstat As VelneZa.ServerMemStat
    Public Sub servermemstat_UploadDone() Handles servermemstat.UploadDone
        UploadIsInProcess = False
    End Sub
    Public UploadIsInProcess As Boolean = False

    ''' <summary>
    ''' Applies status to every selected tile and to the server status store, then starts one upload
    ''' for the whole batch. Before that, it polls every 100 milliseconds on the calling thread
    ''' until the UploadDone handler clears UploadIsInProcess; the flag is set again just before the
    ''' new upload starts.
    ''' </summary>
    Sub SetMarkedPatentsAsNotRelevant(status As VelneZa.SipPatentMember.ReadStatus)
        Dim bild As ImageTile
        Dim SrvMmStat As VelneZa.ServerMemStat

        SrvMmStat = glob1.ServerMemStat
        While UploadIsInProcess
            System.Threading.Thread.Sleep(100)
        End While
        For Each bild In (From x In Me.Images Where x.IsSelected)
            ' The tile setter raises the status events, so the markers update at once.
            bild.ReadStatus = status

            glob1.ServerMemStat.SetMemStat(bild.MemID, status)
        Next
        servermemstat = glob1.ServerMemStat
        UploadIsInProcess = True
        servermemstat.UploadAsync()
    End Sub

    ''' <summary>
    ''' Returns the doc ids of the selected tiles in list order; each tile's member id must still be
    ''' a key of the stored result's MemberList, because its indexer is used.
    ''' </summary>
    Friend Function GetSelDocIdsInt() As Integer()
        Dim lSelDocNums As New List(Of Integer)
        Dim nMemId As Integer
        Dim nDocId As Integer
        Dim imgTile As ImageTile

        For Each imgTile In Me.Images
            If imgTile.IsSelected Then
                nMemId = imgTile.MemID
                nDocId = Me.m_result.MemberList(nMemId).DocId
                lSelDocNums.Add(nDocId)
            End If
        Next
        Return lSelDocNums.ToArray
    End Function

    ''' <summary>
    ''' Moves the selection one tile back; imgPrev trails the enumerator, so when the loop stops at
    ''' the first selected tile it holds the tile before it. Example: with tiles 0 to 4 and tile 2
    ''' selected, tile 1 becomes selected. With tile 0 selected, imgPrev stays Nothing and the
    ''' selection becomes empty. With no tile selected, imgPrev ends at the last tile, which then
    ''' gets selected.
    ''' </summary>
    Friend Sub SelectPrevious()
        Dim enumImg As IEnumerator(Of ImageTile) = Me.Images.GetEnumerator
        Dim imgPrev As ImageTile = Nothing
        ' unselect until: pat found
        While enumImg.MoveNext
            If enumImg.Current.IsSelected Then
                enumImg.Current.IsSelected = False
                Exit While
            End If
            imgPrev = enumImg.Current
        End While
        If imgPrev IsNot Nothing Then
            imgPrev.IsSelected = True
            SelectPatent(imgPrev)
        End If
        While enumImg.MoveNext
            enumImg.Current.IsSelected = False
        End While
    End Sub
    ''' <summary>
    ''' Member ids of the selected tiles, in display order.
    ''' </summary>
    Public Function GetSelectedMemIds() As Integer()
        Dim memIDs As New List(Of Integer)
        For Each img In Me.Images
            If img.IsSelected Then
                memIDs.Add(img.MemID)
            End If
        Next
        Return memIDs.ToArray
    End Function

#End Region
    ''' <summary>
    ''' Raises the status events on every tile without changing any status, so bindings re-read
    ''' ReadStatus and the visibility markers.
    ''' </summary>
    Friend Sub RefreshStatus()
        ' Er liest aus der immer aktuellen server-mem-stat.
        ' Ich kann meine Status-Änderung als gelesen markieren.
        For Each img In Me.Images
            img.NotifyStatusChanged()
        Next
    End Sub

    ''' <summary>
    ''' Sets or clears the selection on every tile, then reports the tile count to the overview
    ''' form.
    ''' </summary>
    Public Sub SetAllSelected(mark As Boolean)
        For Each img In Me.Images
            img.IsSelected = mark
        Next
        glob1.FormOverView.UpdateProgressStatus(Me.Images.Count)
    End Sub

    ''' <summary>
    ''' Advances the status of bild. When bild becomes read, the unread tiles between the nearest
    ''' earlier read tile and bild are marked not relevant.
    ''' </summary>
    Public Sub SwapStatusBefore(bild As ImageTile)
        Dim oNextUnread As ImageTile
        Dim nIndex As Integer

        ' SwappedStatus yields read only when bild is neither read nor not relevant.
        If ImageTile.SwappedStatus(bild.ReadStatus) <> SR.SipPatentMember.ReadStatus.read Then
            ' Toggle current status only
            bild.SwapStatus()
            bild.Save()
        Else
            ' Walks the tiles at or before bild, from bild backwards, for the first one marked
            ' read. bild itself is not read in this branch, so any hit lies before it; oNextUnread
            ' holds that read tile, or Nothing when none exists.
            oNextUnread = (From x In (From y In Me.Images Where Me.Images.IndexOf(bild) >= Me.Images.IndexOf(y)).Reverse Where x.ReadStatus = SR.SipPatentMember.ReadStatus.read).FirstOrDefault
            nIndex = Me.Images.IndexOf(bild)
            Dim oSelection As IEnumerable(Of ImageTile)
            ' Example: statuses read, unread, unread, bild at index 3 give nLast = 0. Tiles 1 and
            ' 2 become not relevant, and tile 0 stays read. Only tiles whose status is exactly unread are
            ' picked.
            If oNextUnread Is Nothing Then
                ' With no earlier read tile, every unread tile before bild is picked.
                oSelection = From x In Me.Images Where x.ReadStatus = VelneZa.SipPatentMember.ReadStatus.unread And nIndex > Me.Images.IndexOf(x)
            Else
                Dim nLast = Me.Images.IndexOf(oNextUnread)
                oSelection = From x In Me.Images Where x.ReadStatus = VelneZa.SipPatentMember.ReadStatus.unread _
                       And (nIndex > Me.Images.IndexOf(x) _
                       And nLast < Me.Images.IndexOf(x))

            End If

            ' oSelection is a deferred query, but its index bound already excludes bild, so
            ' changing bild's status first does not change which tiles are picked.
            bild.SwapStatus()
            bild.Save()

            ' ToList takes the whole set before any status changes; each picked tile is saved on
            ' its own, so each Save starts its own upload.
            For Each other In oSelection.ToList()

                other.ReadStatus = VelneZa.SipPatentMember.ReadStatus.notrelevant
                other.Save()
            Next

        End If

    End Sub


    ''' <summary>
    ''' Converts a GDI+ bitmap to a WPF bitmap source through a GDI bitmap handle; the handle from
    ''' GetHbitmap is released in the Finally block whether or not the conversion throws.
    ''' </summary>
    Public Shared Function ConvertBitmap(source As System.Drawing.Bitmap) As System.Windows.Media.Imaging.BitmapSource
        Dim hBitmap As IntPtr = source.GetHbitmap()
        Try
            Return System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(hBitmap, IntPtr.Zero, Int32Rect.Empty, System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions())
        Finally
            DeleteObject(hBitmap)
        End Try
    End Function

    ''' <summary>
    ''' Native GDI call that ConvertBitmap uses to free the handle it created.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("gdi32.dll")>
    Private Shared Function DeleteObject(hObject As IntPtr) As Boolean
    End Function


#Region "Properties Sichtbarkeit"
    Private m_message As String
    ''' <summary>
    ''' Any non-empty message hides the tile list and shows the message, while Nothing or an empty
    ''' string shows the list; the setter announces both visibility properties because they are
    ''' derived from it.
    ''' </summary>
    Public Property Message As String
        Get
            Return m_message
        End Get
        Set(value As String)
            m_message = value
            NotifyPropertyChanged("Message")
            NotifyPropertyChanged("MessageVisibility")
            NotifyPropertyChanged("ListVisibility")
        End Set
    End Property

    Public ReadOnly Property MessageVisibility As Visibility
        Get
            If String.IsNullOrEmpty(m_message) Then
                MessageVisibility = Visibility.Collapsed
            Else
                MessageVisibility = Visibility.Visible
            End If
        End Get
    End Property
    Public ReadOnly Property ListVisibility As Visibility
        Get
            If String.IsNullOrEmpty(m_message) Then
                ListVisibility = Visibility.Visible
            Else
                ' Hidden keeps the list's layout space, whereas the message uses Collapsed and
                ' takes no space when it is not shown.
                ListVisibility = Visibility.Hidden
            End If
        End Get
    End Property
#End Region

#Region "Image-Width (tiles)"
    ''' <summary>
    ''' Tiles start at width 200, inside the 100 to 1000 range that the resize methods keep.
    ''' </summary>
    Private Property _imageWidth As Integer = 200
    Public Property ImageWidth As Integer
        Get
            Return _imageWidth
        End Get
        Set(ByVal value As Integer)
            _imageWidth = value
            NotifyPropertyChanged("ImageWidth")
        End Set
    End Property
#End Region

#Region "select or open patent"
    ''' <summary>
    ''' Passes the member's details to the search component for display; members missing from the
    ''' stored result or flagged IsIncorrect are ignored.
    ''' </summary>
    Friend Sub SelectPatent(patentImage As ImageTile)
        Dim nMemID As Integer = patentImage.MemID
        Dim pm As PatentMember = Nothing
        If m_result.MemberList.TryGetValue(nMemID, pm) Then
            If Not pm.IsIncorrect Then
                glob1.Search.ResultList_PatentSelected(nMemID, pm.DocId, pm.Title, pm.Abstract, pm.Applicant _
                                  , pm.Inventor, pm.Filed, pm.CC, pm.DocNo, pm.KD, Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works like SelectPatent but shows the patent view first; any exception is reported in a
    ''' message box instead of propagating.
    ''' </summary>
    Friend Sub OpenPatent(patentImage As ImageTile)
        Try
            Dim nMemID As Integer = patentImage.MemID
            Dim pm As PatentMember = Nothing
            If m_result.MemberList.TryGetValue(nMemID, pm) Then
                If Not pm.IsIncorrect Then
                    glob1.ShowPatView()
                    glob1.Search.ResultList_PatentSelected(nMemID, pm.DocId, pm.Title, pm.Abstract, pm.Applicant _
                                               , pm.Inventor, pm.Filed, pm.CC, pm.DocNo, pm.KD, Nothing)
                End If
            End If
        Catch ex As Exception
            System.Windows.MessageBox.Show("Error in method OpenPatent: " + ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Exposed through LimitTilesCount for binding; IsTilesCountLimited always reports True.
    ''' </summary>
    Public Const nLimitTilesCount As Integer = 5550
    Public ReadOnly Property LimitTilesCount As Integer
        Get
            Return nLimitTilesCount
        End Get
    End Property

    Public ReadOnly Property IsTilesCountLimited As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Bounds and step size used by ImagesVergroessern and ImagesVerkleinern.
    ''' </summary>
    Public Const cMaxTileDimension As Integer = 1000
    Public Const cMinTileDimension As Integer = 100

    Public Const cTileSizingStep As Integer = 10
    Public ReadOnly Property MaxSizingSteps As Integer
        Get
            Return cMinTileDimension
        End Get
    End Property


End Class
