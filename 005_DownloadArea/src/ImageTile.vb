' Represents one patent member as a bindable WPF tile that holds its ids, title, read status,
' selection and width. The constructor copies ids, status and title out of a SearchResult. The
' view model that builds the tiles then sets m_CompareValue, so the list can be sorted through
' CompareTo. Status changes go through the ReadStatus setter, which raises change events for the
' status and its three visibility markers. Save pushes the status to the shared server status
' store and the overview form, then starts an asynchronous upload. The thumbnail is fetched from a
' shared download client each time bild is read.
Imports System.IO
Imports System.Windows
Imports System.Windows.Media.Imaging

Imports System.ComponentModel
Imports System.Windows.Ink
Imports SR = VelneZa
Imports VelneZa.PatDownload
Imports SearchArea
Public Class ImageTile
    Implements System.ComponentModel.INotifyPropertyChanged, IComparable

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private _ImageViewer As ImageViewerVM

    ''' <summary>
    ''' Shared by all tiles, so one download client is obtained when the type is first used, and
    ''' every thumbnail request goes through it.
    ''' </summary>
    Private Shared _imageServer As SR.PatDownload.PatentDownloadClient = SR.SimpleInterface.GetImageServer

    Private _docId As Integer
    Private _readStatus As SR.SipPatentMember.ReadStatus
    Private _title As String
    Private _TileWidth As Integer
    Private _memid As Integer
    ''' <summary>
    ''' The constructor leaves this unset; ImageViewerVM.CreateImages assigns it before sorting, and
    ''' CompareTo depends on it.
    ''' </summary>
    Public m_CompareValue As PatentMemberCompareValue

    Private _inSrollView As Boolean
    Private _ImageSrc As System.Windows.Media.ImageSource
    Private _selected As Boolean

    ''' <summary>
    ''' Both selection brushes use alpha 200 of 255, so the colour underneath shows through
    ''' slightly; every tile uses the same brush objects.
    ''' </summary>
    Public Shared SelectedBorderBrush As System.Windows.Media.Brush = New System.Windows.Media.SolidColorBrush(
        System.Windows.Media.Color.FromArgb(200, 244, 225, 155))
    Public Shared SelectedBackgroundBrush As System.Windows.Media.Brush = New System.Windows.Media.SolidColorBrush(
        System.Windows.Media.Color.FromArgb(200, 252, 254, 200))

    Public Property ImageViewer As ImageViewerVM
        Get
            Return _ImageViewer
        End Get
        Set(ByVal value As ImageViewerVM)
            _ImageViewer = value
        End Set
    End Property

    Private Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

    Public Property MemID As Integer
        Get
            Return _memid
        End Get
        Set(ByVal value As Integer)
            _memid = value
        End Set
    End Property

    Public Property ReadStatus As VelneZa.SipPatentMember.ReadStatus
        Get
            Return _readStatus
        End Get
        Set(ByVal value As VelneZa.SipPatentMember.ReadStatus)
            _readStatus = value
            ' Goes through NotifyStatusChanged so that bindings re-read the three visibility
            ' markers, which are derived from ReadStatus, together with the status.
            NotifyStatusChanged()
        End Set
    End Property
    ''' <summary>
    ''' Only raises events and changes no state; ImageViewerVM.RefreshStatus calls it on every tile
    ''' so bindings re-read the status and markers.
    ''' </summary>
    Friend Sub NotifyStatusChanged()
        NotifyPropertyChanged("ReadStatus")
        NotifyPropertyChanged("VisibilityRead")
        NotifyPropertyChanged("VisibilityNotRelevant")
        NotifyPropertyChanged("VisibilityUnread")
    End Sub
    Friend Sub NotifyTileSizeChanged()
        NotifyPropertyChanged("TileWidth")
    End Sub

    ''' <summary>
    ''' The setter stores the value without raising PropertyChanged, so a bound view picks up a new
    ''' width only after NotifyTileSizeChanged is called.
    ''' </summary>
    Public Property TileWidth As Integer
        Get
            Return _TileWidth
        End Get
        Set(ByVal value As Integer)
            _TileWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Gates the thumbnail fetch in bild: while it is False, bild returns the not-available image
    ''' without contacting the server.
    ''' </summary>
    Public Property IsInScrollView As Boolean
        Get
            Return _inSrollView
        End Get
        Set(ByVal value As Boolean)
            _inSrollView = value
        End Set
    End Property
    Public ReadOnly Property Title As String
        Get
            Return _title
        End Get
    End Property
    ''' <summary>
    ''' memId must be a key of result.MemberList, because the doc id and read status are read
    ''' through its indexer. The title comes from TitleList first, then from the member's own Title,
    ''' and otherwise is an empty string.
    ''' </summary>
    Public Sub New(ByVal memId As Integer, result As SearchResult, imageViewerRef As ImageViewerVM)
        _memid = memId
        _docId = result.MemberList(memId).DocId
        _readStatus = result.MemberList(memId).ReadStat
        Me.ImageViewer = imageViewerRef

        'collects the title if possible

        Dim strTit As String = ""
        If result.TitleList.TryGetValue(_memid, strTit) Then
            _title = strTit
        Else
            Dim patMem As PatentMember = Nothing
            If result.MemberList.TryGetValue(_memid, patMem) Then
                _title = patMem.Title
            Else
                _title = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each read asks the server for the first page of this document, so no image is kept between
    ''' reads; only the returned page whose DocId matches is decoded.
    ''' </summary>
    Public ReadOnly Property bild As System.Windows.Media.ImageSource
        Get
            Try
                If _inSrollView Then
                    For Each item In _imageServer.GetFirstPages(New Integer() {_docId}).Pages
                        If item.DocId = _docId Then
                            Using ms = New MemoryStream(item.ImageData)
                                Dim img = New System.Windows.Media.Imaging.BitmapImage
                                img.BeginInit()
                                ' OnLoad reads the whole stream during EndInit, so the Using block
                                ' can dispose the MemoryStream right after; Freeze makes the
                                ' bitmap immutable, so it can be used from other threads.
                                img.CacheOption = BitmapCacheOption.OnLoad
                                ' Only the width is fixed, so the decoded height follows the
                                ' page's aspect ratio and memory stays bounded whatever the stored
                                ' page size.
                                img.DecodePixelWidth = 400
                                img.StreamSource = ms
                                img.EndInit()
                                img.Freeze()
                                Return img
                            End Using
                        End If
                    Next
                End If
                ' Reached when the tile is outside the scroll view or when no returned page
                ' carries this DocId.
                Return ImageViewerVM.ImageNotAvailable

            Catch ex As Exception
                Return ImageViewerVM.ImageError
            End Try
        End Get
    End Property

    Public Property IsSelected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            _selected = value
            ' The two brush properties are derived from IsSelected, so they are announced together
            ' with it.
            NotifyPropertyChanged("IsSelected")
            NotifyPropertyChanged("BackgroundBrush")
            NotifyPropertyChanged("BorderBrush")
        End Set
    End Property

    ''' <summary>
    ''' Writes the current status to the server status store and to the overview form, then starts
    ''' an upload and returns without waiting for it.
    ''' </summary>
    Public Sub Save()
        glob1.ServerMemStat.SetMemStat(MemID, ReadStatus)
        glob1.FormOverView.SetMemStat(MemID, ReadStatus)
        glob1.ServerMemStat.UploadAsync()
    End Sub


    ''' <summary>
    ''' Cycles read to not relevant to unread. Any other status, unread included, goes to read.
    ''' </summary>
    Public Shared Function SwappedStatus(status As VelneZa.SipPatentMember.ReadStatus) As VelneZa.SipPatentMember.ReadStatus
        If status = VelneZa.SipPatentMember.ReadStatus.read Then
            Return VelneZa.SipPatentMember.ReadStatus.notrelevant
        ElseIf status = VelneZa.SipPatentMember.ReadStatus.notrelevant Then
            Return VelneZa.SipPatentMember.ReadStatus.unread
        Else
            Return VelneZa.SipPatentMember.ReadStatus.read
        End If
    End Function
    Public Sub SwapStatus()
        ' Goes through the ReadStatus setter so the change events fire; repeated calls step read
        ' to not relevant, then to unread, then back to read.
        ReadStatus = SwappedStatus(ReadStatus)
    End Sub

    Public ReadOnly Property VisibilityRead As Visibility
        Get
            If ReadStatus = VelneZa.SipPatentMember.ReadStatus.read Then
                Return Windows.Visibility.Visible
            Else
                Return Windows.Visibility.Collapsed
            End If
        End Get
    End Property
    Public ReadOnly Property VisibilityNotRelevant As Visibility
        Get
            If ReadStatus = VelneZa.SipPatentMember.ReadStatus.notrelevant Then
                Return Windows.Visibility.Visible
            Else
                Return Windows.Visibility.Collapsed
            End If
        End Get
    End Property
    ''' <summary>
    ''' Visible for every status except read and not relevant, so exactly one of the three markers is
    ''' visible.
    ''' </summary>
    Public ReadOnly Property VisibilityUnread As Visibility
        Get
            If (ReadStatus <> VelneZa.SipPatentMember.ReadStatus.notrelevant _
                    And ReadStatus <> VelneZa.SipPatentMember.ReadStatus.read) Then
                Return Windows.Visibility.Visible
            Else
                Return Windows.Visibility.Collapsed
            End If
        End Get
    End Property
    Private Property _isLoaded As Boolean = False
    ''' <summary>
    ''' Plain storage: setting it raises no change event.
    ''' </summary>
    Public Property IsLoaded As Boolean
        Get
            Return _isLoaded
        End Get
        Set(ByVal value As Boolean)
            _isLoaded = value
        End Set
    End Property
    ''' <summary>
    ''' White when not selected; changes together with IsSelected.
    ''' </summary>
    Public ReadOnly Property BackgroundBrush As System.Windows.Media.Brush
        Get
            If IsSelected Then Return SelectedBackgroundBrush Else Return System.Windows.Media.Brushes.White
        End Get
    End Property
    Public ReadOnly Property BorderBrush As System.Windows.Media.Brush
        Get
            If IsSelected Then Return SelectedBorderBrush Else Return System.Windows.SystemColors.ControlBrush
        End Get
    End Property

    ''' <summary>
    ''' a must be an ImageTile. The direction comes from this tile's m_SortOrder. 0 is returned
    ''' for tiles with equal compare values.
    ''' </summary>
    Public Function CompareTo(ByVal a As Object) As Integer Implements System.IComparable.CompareTo

        ' m_CompareValue does the actual comparison; this method only chooses the sign from the
        ' sort order.
        Dim itm As ImageTile = TryCast(a, ImageTile)
        If m_CompareValue.CompareTo(itm.m_CompareValue) = 0 Then Return 0
        ' Any sort order other than Ascending reverses the result. Example: when this tile's value
        ' compares greater, Ascending returns +1 and Descending returns -1, so List.Sort places
        ' the tile after or before the other one.
        If m_CompareValue.m_SortOrder = System.Windows.Forms.SortOrder.Ascending Then
            If m_CompareValue.CompareTo(itm.m_CompareValue) > 0 Then
                Return +1
            Else
                Return -1
            End If
        Else
            If m_CompareValue.CompareTo(itm.m_CompareValue) > 0 Then
                Return -1
            Else
                Return +1
            End If
        End If
    End Function
End Class
