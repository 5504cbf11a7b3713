''' <summary>
''' Downloads a document's page images on background threads, reports each batch through events and
''' can build a PDF while a progress window shows status. ImageDownload passes the work to a
''' Document: checking availability, downloading page ranges, creating the PDF. DownloadPages cuts a
''' range into batches and checks the isCancelled flag, which the window handlers and Cancel set
''' from another thread. ImageInfo holds the page count and typed page sections in a
''' PageSectionList, which derives each section's End from the next section's Start or the page
''' count. GetPages expands sections into a PageList of Page objects numbered from 1, and
''' CreateNewSections rebuilds the sections from that list.
''' </summary>
Public Class ImageDownload
    ''' <summary>
    ''' All events are raised on the worker thread started by the Start methods, so handlers that
    ''' touch UI controls must marshal to the UI thread; PagesLoaded carries the whole requested
    ''' range of the DownloadPages call but only the current batch's images.
    ''' </summary>
    Public Event PagesLoaded(ByVal pgFrom As Integer, ByVal pgTo As Integer, ByVal img As Byte()())
    Public Event PageLoaded(ByVal page As Integer, ByVal img As Byte())
    Public Event DocumentAvailable(ByVal isAvailable As Boolean)
    Public Event DocumentAbort(ByVal isCancel As Boolean)
    ''' <summary>
    ''' These flags are written by the worker thread and read or set from the caller's thread;
    ''' isCancelled is polled by DownloadPages between and during batches.
    ''' </summary>
    Dim isCancelled As Boolean = False
    Dim isFailed As Boolean = False
    Dim isReady As Boolean = False

    Dim mImageLoader As Document = Nothing
    ''' <summary>
    ''' Set only when a progress window is requested; SetProgress and SetError do nothing while it
    ''' is Nothing.
    ''' </summary>
    Private WithEvents mWindow As FormPDFProgress = Nothing

    Public Sub New(ByVal inCC As String, ByVal inDocNo As String, ByVal inKD As String)
        mImageLoader = New Document(inCC, inDocNo, inKD)
    End Sub

    Public ReadOnly Property CC() As String
        Get
            Return mImageLoader.CC
        End Get
    End Property

    Public ReadOnly Property DocNo() As String
        Get
            Return mImageLoader.DocNo
        End Get
    End Property

    Public ReadOnly Property KD() As String
        Get
            Return mImageLoader.KD
        End Get
    End Property

    ''' <summary>
    ''' something went wrong
    ''' </summary>
    Public ReadOnly Property Failed() As Boolean
        Get
            Return isFailed
        End Get
    End Property

    ''' <summary>
    ''' pdf creation complete
    ''' </summary>
    Public ReadOnly Property Ready() As Boolean
        Get
            Return isReady
        End Get
    End Property

    Public ReadOnly Property ImageInfo() As ImageInfo
        Get
            Return mImageLoader.ImageInfo
        End Get
    End Property

    Public Sub BlamePage(ByVal page As Integer)
        mImageLoader.BlamePage(page)
    End Sub

    Public Sub StartDownloadPDF(ByVal pdfPath As String, ByVal openPdf As Boolean)
        StartDownloadPDF(pdfPath, openPdf, True)
    End Sub

    ''' <summary>
    ''' The window is created and shown on the calling thread before the worker starts; Thread.Start
    ''' takes a single object, so the path and open flag are packed into an array that DownloadPDF
    ''' unpacks by index 0 and 1.
    ''' </summary>
    Public Sub StartDownloadPDF(ByVal pdfPath As String, ByVal openPdf As Boolean, ByVal showProgressWindow As Boolean)
        If showProgressWindow Then
            mWindow = New FormPDFProgress
            mWindow.Show(mImageLoader.CC, mImageLoader.DocNo, mImageLoader.KD)
        End If

        Dim th As New System.Threading.Thread(AddressOf DownloadPDF)
        th.Start(New Object() {pdfPath, openPdf})
    End Sub

    Public Sub StartDownloadPage(ByVal page As Integer)
        Dim th As New System.Threading.Thread(AddressOf DownloadPage)
        th.Start(page)
    End Sub

    Public Sub StartDownloadFigures()
        Dim th As New System.Threading.Thread(AddressOf DownloadFigures)
        th.Start()
    End Sub

    ''' <summary>
    ''' Ready becomes True at the end on every path through this method, whether the PDF was built,
    ''' the download failed or the document had no pages; a zero page count leaves Failed False and
    ''' creates no PDF.
    ''' </summary>
    Private Sub DownloadPDF(ByVal par As Object())
        isCancelled = False
        Dim pdfPath As String = par(0)
        Dim openPDF As Boolean = par(1)
        Dim avFailMessage As String = ""
        isCancelled = False
        If mImageLoader.CheckAvailable(avFailMessage) Then
            RaiseEvent DocumentAvailable(True)
            If mImageLoader.ImageInfo.Count > 0 Then
                ' Fetches pages 1 to Count with the batch size from GetStep and uses Count as the
                ' progress maximum; the PDF is created only if every batch arrived without cancel
                ' or error.
                If DownloadPages(1, mImageLoader.ImageInfo.Count, GetStep(False), mImageLoader.ImageInfo.Count) Then
                    mImageLoader.CreatePDF(pdfPath)
                    If Not mWindow Is Nothing Then
                        mWindow.Hide(False)
                    End If
                    If openPDF Then
                        ExecuteFile(pdfPath)
                    End If
                Else
                    isFailed = True
                End If
            End If
        Else
            isFailed = True
            ' A non-blank message from CheckAvailable is shown as not available, an empty one as
            ' not found; the message text itself is not passed on.
            If avFailMessage.Trim.Length > 0 Then
                SetError("not available")
            Else
                SetError("Document not found")
            End If
            RaiseEvent DocumentAvailable(False)
        End If
        isReady = True
    End Sub

    ''' <summary>
    ''' Downloads each figure section in ascending start order and stops at the first section that
    ''' fails or is cancelled; unlike DownloadPDF it sets neither Failed nor Ready, and exceptions
    ''' are only reported.
    ''' </summary>
    Private Sub DownloadFigures()
        isCancelled = False
        Try
            Dim avFailMessage As String = ""
            isCancelled = False
            If mImageLoader.CheckAvailable(avFailMessage) Then
                RaiseEvent DocumentAvailable(True)
                If mImageLoader.ImageInfo.GetFigureCount > 0 Then
                    Dim figureSections() As PageSection = mImageLoader.ImageInfo.GetFigureSections
                    For Each sec As PageSection In figureSections
                        If Not DownloadPages(sec.Start, sec.End, GetStep(True), mImageLoader.ImageInfo.GetFigureCount) Then
                            Exit For
                        End If
                    Next
                End If
            Else
                If avFailMessage.Trim.Length > 0 Then
                    SetError("not available")
                Else
                    SetError("Document not found")
                End If
                RaiseEvent DocumentAvailable(False)
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A single page is one batch of size 1 with a progress maximum of 1.
    ''' </summary>
    Private Sub DownloadPage(ByVal page As Integer)
        isCancelled = False
        DownloadPages(page, page, 1, 1)
    End Sub

    ''' <summary>
    ''' Returns True only if every batch from pgStart to pgEnd arrived. For example pgStart 1, pgEnd
    ''' 23 and iStep 10 request 1–10, 11–20 and 21–23. pgPos moves on by the number of images
    ''' actually returned, so a short batch is continued from the next missing page.
    ''' </summary>
    Private Function DownloadPages(ByVal pgStart As Integer, ByVal pgEnd As Integer, ByVal iStep As Integer, ByVal totalCountToLoad As Integer) As Boolean
        Dim failMessage As String = ""

        Dim ret As Boolean = True
        Dim pgReportOffset As PageList

        pgReportOffset = ImageInfo.Sections.GetPages(PageType.None)
        Dim pgPos As Integer = pgStart
        While pgPos <= pgEnd
            ' ios is the last page of this batch, clamped so the final batch never asks past
            ' pgEnd.
            Dim ios As Integer = pgPos + iStep - 1
            If ios > pgEnd Then
                ios = pgEnd
            End If
            ' Cancellation is checked before each request, again after it returns and before each
            ' image, so a cancel stops at the next of these points.
            If isCancelled Then
                ret = False
                Exit While
            End If
            Dim img As Byte()() = mImageLoader.DownloadPages(pgPos, ios)

            ' A Nothing result counts as an error and raises DocumentAbort(False); user cancels
            ' raise DocumentAbort(True) from the window handlers instead.
            If img Is Nothing Then
                SetError("Unknown error")
                RaiseEvent DocumentAbort(False)
                ret = False
                Exit While
            End If

            Dim cnt As Integer = img.GetLength(0)
            If isCancelled Then
                ret = False
                Exit While
            End If
            For i As Integer = 0 To cnt - 1
                If isCancelled Then
                    ret = False
                    GoTo DownloadPagesXit
                End If
                If img(i) Is Nothing Then
                    SetError("Unknown error")
                    RaiseEvent DocumentAbort(False)
                    ret = False
                    GoTo DownloadPagesXit
                Else
                    ' Progress is reported with the batch's last page number, so every image in a
                    ' batch shows the same value.
                    SetProgress(ios, totalCountToLoad)
                    RaiseEvent PageLoaded(pgPos + i, img(i))
                End If
            Next

            RaiseEvent PagesLoaded(pgStart, pgEnd, img)
            pgPos += cnt
        End While
' Target for the GoTo in the inner loop, which must leave both loops at once.
DownloadPagesXit:
        Return ret
    End Function

    ''' <summary>
    ''' Batches are larger only once the loader reports every page or figure complete: a total of up
    ''' to 15 is fetched in one batch (for example 12 pages give one batch of 12), and more is
    ''' fetched 10 at a time (40 pages give four batches); otherwise pages are fetched one by one.
    ''' </summary>
    Private Function GetStep(ByVal figures As Boolean) As Integer
        Dim ret As Integer = 1
        Dim done As Boolean = False
        Dim totalCount As Integer = 0
        If figures Then
            done = mImageLoader.AllFiguresComplete
            totalCount = mImageLoader.ImageInfo.GetFigureCount
        Else
            done = mImageLoader.AllPagesComplete
            totalCount = mImageLoader.ImageInfo.Count
        End If
        If done Then
            If totalCount <= 15 Then
                ret = totalCount
            Else
                ret = 10
            End If
        Else
            Return 1 '- use static stepping for image info
        End If
        Return ret
    End Function

    Private Sub SetProgress(ByVal inVal As Integer, ByVal inMax As Integer)
        If mWindow Is Nothing Then Exit Sub
        If mWindow.IsVisble Then
            mWindow.SetProgress(inVal, inMax)
        End If
    End Sub

    ''' <summary>
    ''' Prefixes the message with CC, DocNo and KD joined by spaces and upper-cased, then a colon.
    ''' </summary>
    Private Sub SetError(ByVal msg As String)
        If mWindow Is Nothing Then Exit Sub
        If mWindow.IsVisble Then
            mWindow.SetError((mImageLoader.CC & " " & mImageLoader.DocNo & " " & mImageLoader.KD) _
            .ToUpper() & ": " & msg, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Process.Start opens the file with the application the system associates with it; a failure
    ''' is shown in the progress window instead of being thrown.
    ''' </summary>
    Private Sub ExecuteFile(ByVal filePath As String)
        Try
            System.Diagnostics.Process.Start(filePath)
        Catch ex As Exception
            SetError(ex.Message)
        End Try
    End Sub

    Private Sub mWindow_CancelDownload() Handles mWindow.CancelDownload
        isCancelled = True
        RaiseEvent DocumentAbort(True)
    End Sub

    ''' <summary>
    ''' Closing the window by any means counts as a user cancel, so a running download stops at its
    ''' next cancellation check.
    ''' </summary>
    Private Sub mWindow_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles mWindow.FormClosing
        isCancelled = True
        RaiseEvent DocumentAbort(True)
    End Sub


    ''' <summary>
    ''' Sets the flag and closes the loader, but raises no DocumentAbort event, unlike a cancel from
    ''' the window.
    ''' </summary>
    Public Sub Cancel()
        isCancelled = True
        mImageLoader.Close()
    End Sub
End Class

''' <summary>
''' Wraps a PageSectionList: Count is its PageCount, and each typed property reads the lowest start
''' of its type (-1 if none).
''' </summary>
Public Class ImageInfo
    Public Sections As New PageSectionList

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each inner array is read as start, end and type. Count is set first, while Sections is still
    ''' empty. List.Add keeps the given ends until CreateNewSections rebuilds the list into runs of
    ''' consecutive pages.
    ''' </summary>
    Public Sub New(ByVal cnt As Integer, ByVal pages As Integer()())
        Count = cnt
        Dim c As Integer = pages.GetLength(0)
        For i As Integer = 0 To c - 1
            Sections.Add(New PageSection(pages(i)(0), pages(i)(1), pages(i)(2)))
        Next
        Sections.CreateNewSections()
    End Sub

    ''' <summary>
    ''' Fails for a non-positive page count or any section starting after the last page; ends are
    ''' not checked.
    ''' </summary>
    Public Function Validate() As Boolean
        If Count <= 0 Then
            Return False
        End If

        For Each section In Sections
            If section.Start > Count Then
                Return False
            End If
        Next

        Return True
    End Function

    Public Property Count() As Integer
        Get
            Return Sections.PageCount
        End Get
        Set(ByVal value As Integer)
            Sections.PageCount = value
        End Set
    End Property

    ''' <summary>
    ''' Setting replaces every section of this type with one starting at value; a value of 0 or less
    ''' only removes them, after which the getter returns -1. The other typed properties below
    ''' follow the same pattern.
    ''' </summary>
    Public Property Report() As Integer
        Get
            Return Sections.GetStart(PageType.Report)
        End Get
        Set(ByVal value As Integer)
            Sections.DeleteSections(PageType.Report)
            Sections.AddSection(value, PageType.Report)
        End Set
    End Property

    Public Property Bib() As Integer
        Get
            Return Sections.GetStart(PageType.Bib)
        End Get
        Set(ByVal value As Integer)
            Sections.DeleteSections(PageType.Bib)
            Sections.AddSection(value, PageType.Bib)
        End Set
    End Property

    Public Property Abst() As Integer
        Get
            Return Sections.GetStart(PageType.Abst)
        End Get
        Set(ByVal value As Integer)
            Sections.DeleteSections(PageType.Abst)
            Sections.AddSection(value, PageType.Abst)
        End Set
    End Property

    Public Property Claims() As Integer
        Get
            Return Sections.GetStart(PageType.Claims)
        End Get
        Set(ByVal value As Integer)
            Sections.DeleteSections(PageType.Claims)
            Sections.AddSection(value, PageType.Claims)
        End Set
    End Property

    Public Property Desc() As Integer
        Get
            Return Sections.GetStart(PageType.Desc)
        End Get
        Set(ByVal value As Integer)
            Sections.DeleteSections(PageType.Desc)
            Sections.AddSection(value, PageType.Desc)
        End Set
    End Property

    Public Property Figure() As Integer
        Get
            Return Sections.GetStart(PageType.Figure)
        End Get
        Set(ByVal value As Integer)
            Sections.DeleteSections(PageType.Figure)
            Sections.AddSection(value, PageType.Figure)
        End Set
    End Property

    ''' <summary>
    ''' Starts are returned in ascending order because GetSections sorts by Start.
    ''' </summary>
    Public Function GetFigureSectionPosLst() As Integer()
        Dim secs() As PageSection = GetFigureSections()
        Dim ret As List(Of Integer) = New List(Of Integer)
        For Each s As PageSection In secs
            ret.Add(s.Start)
        Next
        Return ret.ToArray()
    End Function

    Public Function GetFigureSections() As PageSection()
        Return Sections.GetSections(PageType.Figure)
    End Function

    ''' <summary>
    ''' Counts distinct pages, so a page covered by two figure sections is counted once.
    ''' </summary>
    Public Function GetFigureCount() As Integer
        Return Sections.GetPageCount(PageType.Figure)
    End Function

    Public Function GetFigurePages() As PageList
        Return Sections.GetPages(PageType.Figure)
    End Function

End Class

Public Class PageSectionList
    Inherits List(Of PageSection)

    ''' <summary>
    ''' Last page of the document; the section that starts last ends here.
    ''' </summary>
    Private mPageCount As Integer = 0

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Changing the page count recomputes every section's End.
    ''' </summary>
    Public Property PageCount() As Integer
        Get
            Return mPageCount
        End Get
        Set(ByVal value As Integer)
            mPageCount = value
            UpdateEndOfSecions()
        End Set
    End Property

    Public Sub AddSections(ByVal posLst() As Integer, ByVal t As PageType)
        For Each p As Integer In posLst
            AddSection(p, t)
        Next
    End Sub

    ''' <summary>
    ''' Positions of 0 or less are ignored; otherwise the new section's End, and every other
    ''' section's End, is recomputed.
    ''' </summary>
    Public Sub AddSection(ByVal p As Integer, ByVal t As PageType)
        If p > 0 Then
            Add(New PageSection(p, t))
            UpdateEndOfSecions()
        End If
    End Sub

    Public Sub DeleteSections(ByVal t As PageType)
        Dim l As PageSection() = GetSections(t)
        For Each s As PageSection In l
            Remove(s)
        Next
        UpdateEndOfSecions()
    End Sub

    Public Function GetPageCount(ByVal t As PageType) As Integer
        Return GetPages(t).Count
    End Function

    Public Function GetSections(ByVal t As PageType) As PageSection()
        Return GetSectionList(t).ToArray
    End Function

    ''' <summary>
    ''' PageType.None matches every section; the result is a new list sorted by Start, so callers
    ''' can change it without touching this list.
    ''' </summary>
    Public Function GetSectionList(ByVal t As PageType) As List(Of PageSection)
        Dim ret As List(Of PageSection) = New List(Of PageSection)
        For Each s In Me
            If t = PageType.None Or s.Type = t Then
                ret.Add(s)
            End If
        Next
        Dim c As IComparer(Of PageSection) = New PageSectionSorter()
        ret.Sort(c)
        Return ret
    End Function

    ''' <summary>
    ''' Searches in list order, not by Start, and returns the first section whose inclusive range
    ''' holds pos, or Nothing.
    ''' </summary>
    Public Function GetSection(ByVal pos As Integer) As PageSection
        For Each s In Me
            If s.Contains(pos) Then
                Return s
            End If
        Next
        Return Nothing
    End Function

    Public Function GetStart(ByVal t As PageType) As Integer
        Dim tmp As PageSection() = GetSections(t)
        Dim ret As Integer = -1
        For Each s As PageSection In tmp
            If ret = -1 Then
                ret = s.Start
            ElseIf s.Start < ret Then
                ret = s.Start
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' For example Report 1..3 and Desc 3..5 give five pages, and real position 3 carries both
    ''' types. Pages are added in ascending real position, so Position ends up as the 1-based rank.
    ''' Sections with a Count of 0 add no pages.
    ''' </summary>
    Public Function GetPages(ByVal t As PageType) As PageList
        Dim sctList As List(Of PageSection) = GetSectionList(t)
        Dim ret As New PageList
        For i As Integer = 0 To sctList.Count - 1
            Dim sct As PageSection = sctList(i)
            For j As Integer = 1 To sct.Count
                Dim pRealPos As Integer = sct.Start + j - 1
                Dim pg As Page = ret.GetFromRealPosition(pRealPos)
                If pg Is Nothing Then
                    pg = New Page(0, pRealPos)
                    ret.Add(pg)
                End If
                If Not pg.Types.Contains(sct.Type) Then
                    pg.Types.Add(sct.Type)
                End If
            Next
        Next
        For i As Integer = 0 To ret.Count - 1
            ret(i).Position = i + 1
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Each End becomes one less than the nearest later Start, or PageCount if none follows; starts
    ''' 1, 5 and 9 with PageCount 12 give ends 4, 8 and 12.
    ''' </summary>
    Private Sub UpdateEndOfSecions()
        For Each section In Me
            section.End = GetNextStartPos(section.Start)
        Next
    End Sub

    ''' <summary>
    ''' The page list is built before Clear because it is derived from the current sections. Each
    ''' pass takes the first type of the first page that still has one and removes that type from
    ''' the following pages that have it, skipping pages with no types left. At the first page
    ''' without it, the pass records a section ending just before that page and starts again. Report
    ''' 1..2 and Desc 3..5 yield Report 1..2 on the first pass, Desc 3..5 on the second, and the
    ''' third pass finds nothing and ends the loop.
    ''' </summary>
    Public Sub CreateNewSections()
        Dim pgLst As PageList = GetPages(PageType.None)
        Dim done As Boolean = True
        Clear()
        While done
            Dim lastType As PageType = PageType.None
            Dim lastPage As Page = Nothing
            done = False
            ' Pages are taken in list order, which follows ascending real position.
            For i As Integer = 1 To pgLst.Count
                Dim pg As Page = pgLst(i - 1)
                If pg.Types.Count > 0 Then
                    If lastType = PageType.None Then
                        lastType = pg.Types(0)
                        lastPage = pg
                        pg.Types.Remove(lastType)
                    ElseIf pg.Types.Contains(lastType) Then
                        pg.Types.Remove(lastType)
                    Else
                        Me.Add(New PageSection(lastPage.RealPosition, pg.RealPosition - 1, lastType))
                        done = True
                        Exit For
                    End If
                End If
            Next
            ' A run still open when the scan reaches the end of the list is closed at the last
            ' page's real position.
            If lastType > 0 And Not done Then
                Me.Add(New PageSection(lastPage.RealPosition, pgLst(pgLst.Count - 1).RealPosition, lastType))
                done = True
            End If
        End While
    End Sub

    ''' <summary>
    ''' Sections starting at or before pos are ignored, so sections sharing a start do not cut each
    ''' other short; a section starting after PageCount gets an End below its Start and a Count of
    ''' 0.
    ''' </summary>
    Private Function GetNextStartPos(ByVal pos As Integer) As Integer
        Dim ret As Integer = PageCount
        For Each s In Me
            If s.Start <= ret And s.Start > pos Then
                ret = s.Start - 1
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Produces one {Start, End, Type} triple per section in list order, the same layout the
    ''' ImageInfo constructor reads.
    ''' </summary>
    Public Function GetIntArray() As Integer()()
        Dim ret(Count - 1)() As Integer
        Dim i As Integer = 0
        For Each s As PageSection In Me
            ret(i) = New Integer() {s.Start, s.End, s.Type}
            i += 1
        Next
        Return ret
    End Function
End Class

''' <summary>
''' Orders by Start only; List.Sort is not stable, so sections with equal starts keep no fixed
''' order.
''' </summary>
Public Class PageSectionSorter
    Inherits Comparer(Of PageSection)

    Public Sub New()
    End Sub

    Public Overrides Function Compare(ByVal x As PageSection, ByVal y As PageSection) As Integer
        Return x.Start.CompareTo(y.Start)
    End Function
End Class

''' <summary>
''' -1 marks an unset position; End is normally derived by PageSectionList rather than set directly.
''' </summary>
Public Class PageSection
    Public Start As Integer = -1
    Public [End] As Integer = -1
    Public Type As PageType = PageType.None

    Public Sub New()
    End Sub

    Public Sub New(ByVal inStart As Integer, ByVal inType As PageType)
        Start = inStart
        Type = inType
    End Sub

    Public Sub New(ByVal inStart As Integer, ByVal inEnd As Integer, ByVal inType As PageType)
        Start = inStart
        [End] = inEnd
        Type = inType
    End Sub

    ''' <summary>
    ''' The range is inclusive, so 3..5 counts 3 pages; unset, non-positive or inverted ranges count
    ''' 0.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            If [End] > 0 And Start > 0 And [End] >= Start Then
                Return [End] - Start + 1
            Else
                Return 0
            End If
        End Get
    End Property

    Public Function Contains(ByVal pos As Integer) As Boolean
        Return pos >= Start And pos <= [End]
    End Function
End Class

''' <summary>
''' Both lookups scan the list linearly and return Nothing when no page matches.
''' </summary>
Public Class PageList
    Inherits List(Of Page)

    Public Sub New()
    End Sub

    Public Function GetFromPosition(ByVal pos As Integer) As Page
        For Each p As Page In Me
            If p.Position = pos Then
                Return p
            End If
        Next
        Return Nothing
    End Function

    Public Function GetFromRealPosition(ByVal pos As Integer) As Page
        For Each p As Page In Me
            If p.RealPosition = pos Then
                Return p
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' A real position that is not in the list makes the lookup return Nothing, and reading
    ''' Position from it raises NullReferenceException; GetRealPosition behaves the same way.
    ''' </summary>
    Public Function GetPosition(ByVal realPos As Integer) As Integer
        Return GetFromRealPosition(realPos).Position
    End Function

    Public Function GetRealPosition(ByVal pos As Integer) As Integer
        Return GetFromPosition(pos).RealPosition
    End Function

End Class

''' <summary>
''' Position is the 1-based rank assigned by GetPages, RealPosition the page number in the document,
''' and Types the section types covering it; CreateNewSections empties Types as it builds sections.
''' </summary>
Public Class Page
    Public Position As Integer = -1
    Public RealPosition As Integer = -1
    Public Types As List(Of PageType) = New List(Of PageType)

    Public Sub New(ByVal inPos As Integer, ByVal inRealPos As Integer)
        Position = inPos
        RealPosition = inRealPos
    End Sub
End Class
