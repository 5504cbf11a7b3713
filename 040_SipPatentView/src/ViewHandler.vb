' Drives a patent detail view without touching any control itself: data comes from download
' components and every display change goes out through the single ViewEvent, tagged with an
' EventType and keyed by control name. Start stores the patent, family dictionary and full-text
' holder, creates fresh image downloaders and hands off to a background thread that clears the
' view, shows values already in the ViewParameter, then requests server data and figures. Results
' come back through the WithEvents handlers of DataDownload, ImageDownload and Translation, which
' update meFullText and meFamily and raise further view events. Once Cancel sets meIsCancelled,
' most handlers return early and DoRaiseEvent suppresses every event, and nothing in the class
' clears the flag again. Reading a control's text also goes through the event, since
' GetControlText depends on the subscriber filling in the value object.
Imports System.Threading
Imports IxsaLix
Imports IxsaLix.Threading
Imports IxsaLix.Diagnostics
Imports VelneZa
Imports DocDataDownload
Imports INavOptions
Imports SipImageDownload

Public Class ViewHandler

    ''' <summary>
    ''' The only outlet to the view: v carries the payload and t tells the subscriber how to read
    ''' it. For GetText the subscriber is expected to write the control's text back into v before
    ''' the call returns.
    ''' </summary>
    Public Event ViewEvent(ByVal sender As Object, ByVal v As EventValue, ByVal t As EventType)

    ''' <summary>
    ''' Assigning a new instance to a WithEvents field detaches the Handles methods from the old
    ''' instance and attaches them to the new one, so events from a replaced downloader no longer
    ''' reach this class.
    ''' </summary>
    Private WithEvents meDataDownload As DataDownload = New DataDownload
    Private WithEvents meImageDownload As ImageDownload = Nothing
    Private WithEvents mePDFDownload As ImageDownload = Nothing

    ''' <summary>
    ''' Sort settings used when the family table is rebuilt after CompleteDownloadReady or
    ''' FamilyReady; nothing in this class writes them, so they keep whatever the caller sets.
    ''' </summary>
    Public LastSortCol As SipPatentView.Column = SipPatentView.Column.Doc
    Public LastSortDirection As SortOrder = Windows.Forms.SortOrder.Ascending

    ''' <summary>
    ''' Number of figure pages received for the current download; compared with GetFigureCount in
    ''' ImgDwnlad_PageLoaded to detect the last page, and reset to 0 by Start and
    ''' StartDownloadImages.
    ''' </summary>
    Private meImageCount As Integer = 0
    ''' <summary>
    ''' Set to False and True respectively when a figure download starts; ImgDwnlad_PageLoaded flips
    ''' them on the last page and ImgDwnlad_DocumentAbort on an abort.
    ''' </summary>
    Private meImageDownloadReady As Boolean = False
    Private meImageDownloadInProgress As Boolean = False
    ''' <summary>
    ''' False from Start until THREAD_Start has run every step; it stays False if that thread exits
    ''' early or throws.
    ''' </summary>
    Private meInitDone As Boolean = False

    ''' <summary>
    ''' Keyed by DocId. Start stores the caller's dictionary itself, so Clear, Add and the refill in
    ''' FamilyReady change the caller's dictionary as well.
    ''' </summary>
    Private meFamily As Dictionary(Of Long, SipPatentMember) = Nothing
    Private meMemId As Long = 0
    Private meDocId As Long = 0

    Private meClickHandler As MultipleCallHandler = Nothing

    Private meViewParameter As ViewParameter = Nothing
    Private meFullText As FullTextInfo = Nothing
    ''' <summary>
    ''' One-way flag: set only by Cancel and never reset in this class.
    ''' </summary>
    Private meIsCancelled As Boolean = False

    ''' <summary>
    ''' Real page positions already reloaded through ReloadBlackPage for the current patent.
    ''' </summary>
    Private meReloadedPageList As List(Of Integer) = New List(Of Integer)

    Private WithEvents meTranslation As Translation = New Translation
    Private meID As Integer = 0

    ''' <summary>
    ''' inID is only stored and exposed through ID; SwitchPatent replaces it.
    ''' </summary>
    Public Sub New(ByVal inID As Integer)
        meID = inID
    End Sub

    Public ReadOnly Property ID() As Integer
        Get
            Return meID
        End Get
    End Property

    Public ReadOnly Property MemId() As Integer
        Get

        End Get
    End Property

    Public ReadOnly Property ViewParameter() As ViewParameter
        Get
            Return meViewParameter
        End Get
    End Property

    ''' <summary>
    ''' Does nothing beyond updating the ID and replacing the translator when inDocId is not already
    ''' in the family. The old Translation is cancelled and replaced, so its late results no longer
    ''' reach meTranslation_GotTranslation. Start receives the stored ViewParameter as vp, so vp and
    ''' meViewParameter are the same object, the FamId test in Start always matches, and the family
    ''' text is rebuilt rather than reset; bClearFam False keeps the family dictionary.
    ''' </summary>
    Public Sub SwitchPatent(ByVal inDocId As Long, ByVal inMemId As Long, ByVal newID As Integer)
        meID = newID
        meTranslation.Cancel()
        meTranslation = New Translation
        If meFamily.ContainsKey(inDocId) Then
            meDocId = inDocId
            meMemId = inMemId
            meViewParameter.Patent = meFamily(meDocId)
            Start(meViewParameter, meFullText, meFamily, meClickHandler, False)
        End If
    End Sub

    Public Sub Start(ByVal vp As ViewParameter, ByVal inFullText As FullTextInfo, ByVal inFamily As Dictionary(Of Long, VelneZa.SipPatentMember), ByVal inClickHandler As MultipleCallHandler, ByVal bClearFam As Boolean)
        meInitDone = False
        Dim isSameFam As Boolean = False

        ' The family RTF is rebuilt from the family already held, so the family section can keep
        ' its content while the new document loads; IsSameFam then tells Clear and InitFullText
        ' not to reset it.
        If Not (meViewParameter Is Nothing Or vp Is Nothing) Then
            If vp.Patent.FamId = meViewParameter.Patent.FamId Then
                Dim meFamTable As New FamilyRTFTable
                Dim newRtfFam As String = meFamTable.CreateRTF(meDocId, meFamily, 10, Windows.Forms.SortOrder.Ascending)
                meFullText.SetText(newRtfFam, FullTextType.Family)
                isSameFam = True
            End If
        End If

        ' Counters, reload list and both downloaders are replaced before the worker thread starts,
        ' so page events from the previous patent's downloaders are no longer handled.
        meImageCount = 0
        meReloadedPageList.Clear()
        meImageDownload = New ImageDownload(vp.Patent.CC, vp.Patent.DocNo, vp.Patent.KD)
        mePDFDownload = New ImageDownload(vp.Patent.CC, vp.Patent.DocNo, vp.Patent.KD)
        meClickHandler = inClickHandler

        meViewParameter = vp
        meViewParameter.IsSameFam = isSameFam
        meFullText = inFullText
        meDocId = vp.Patent.DocId
        meMemId = vp.Patent.MemId
        meFamily = inFamily
        ' bClearFam empties the caller's dictionary; the current patent is then added if missing,
        ' so the later lookups meFamily(meDocId) in BiblioReady and FullTextReady can find it.
        If bClearFam Then meFamily.Clear()
        If Not meFamily.ContainsKey(meDocId) Then meFamily.Add(meDocId, vp.Patent)

        ' Start returns at once; the caller can watch InitDone to learn when the worker thread has
        ' finished all its steps.
        Dim thSrt As New Thread(AddressOf THREAD_Start)
        thSrt.Name = "ViewhandlerStart"
        thSrt.Start(vp)
    End Sub

#Region " Init QV "

    Public ReadOnly Property InitDone() As Boolean
        Get
            Return meInitDone
        End Get
    End Property

    ''' <summary>
    ''' Order matters: controls are cleared first, then filled with what vp already holds, and only
    ''' then are server data and figures requested, so earlier results are not wiped by the Clear.
    ''' When MayHandle(500) returns False the thread exits and meInitDone stays False.
    ''' </summary>
    Private Sub THREAD_Start(ByVal vp As ViewParameter)
        Try
            If Not meClickHandler.MayHandle(500) Then Exit Sub
            Clear(vp.IsSameFam)
            InitAvailableValues(vp)
            LoadInfoFromServer(vp)
            LoadImages(vp.Patent)
            LoadDocCmtStatus()
            meInitDone = True
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The result arrives asynchronously in meTranslation_GotTranslation, which applies only the
    ''' sections whose flags are set.
    ''' </summary>
    Public Sub DownloadTranslation(ByVal targetLng As String, ByVal getTitle As Boolean, ByVal getAbst As Boolean, ByVal getClm As Boolean, ByVal getDsc As Boolean, ByVal doc As String)
        meTranslation.StartDownloadTranslation(meViewParameter.Patent.DocId, targetLng, getTitle, getAbst, getClm, getDsc, doc)
    End Sub

    ''' <summary>
    ''' Sections are replaced only on success, only when requested and only when the translated text
    ''' is non-empty, so an empty translated part keeps the text shown before. Machine-translated
    ''' parts get the machine translation label. The status event is raised in every case, carrying
    ''' ErrMsg for failures.
    ''' </summary>
    Private Sub meTranslation_GotTranslation(ByVal docTrans As DocumentTranslation, ByVal getTitle As Boolean, ByVal getAbst As Boolean, ByVal getClm As Boolean, ByVal getDsc As Boolean) Handles meTranslation.GotTranslation
        If docTrans.Status = True Then
            Dim titleDesc As String = ""
            Dim abstDesc As String = ""
            Dim clmDesc As String = ""
            Dim descrDesc As String = ""
            If docTrans.IsTitleMt = True Then titleDesc = LngSelect.ExtendedInterface.MachineTranslation
            If docTrans.IsAbstractMt = True Then abstDesc = LngSelect.ExtendedInterface.MachineTranslation
            If docTrans.IsClaimsMt = True Then clmDesc = LngSelect.ExtendedInterface.MachineTranslation
            If docTrans.IsDescriptionMt = True Then descrDesc = LngSelect.ExtendedInterface.MachineTranslation
            ' Each line feed becomes a carriage return, so "a" CR LF "b" turns into "a" CR CR "b".
            docTrans.Title = docTrans.Title.Replace(Chr(10), Chr(13))
            docTrans.Abstract = docTrans.Abstract.Replace(Chr(10), Chr(13))
            docTrans.Claims = docTrans.Claims.Replace(Chr(10), Chr(13))
            docTrans.Description = docTrans.Description.Replace(Chr(10), Chr(13))

            If getTitle = True AndAlso docTrans.Title.Length > 0 Then meFullText.SetText(docTrans.Title, titleDesc, FullTextType.Title)
            If getAbst = True AndAlso docTrans.Abstract.Length > 0 Then meFullText.SetText(docTrans.Abstract, abstDesc, FullTextType.Abstract)
            If getClm = True AndAlso docTrans.Claims.Length > 0 Then meFullText.SetText(docTrans.Claims, clmDesc, FullTextType.Claims)
            If getDsc = True AndAlso docTrans.Description.Length > 0 Then meFullText.SetText(docTrans.Description, descrDesc, FullTextType.Description)

            SetFullText(meFullText)
        End If
        Me.DoRaiseEvent(New SetTransStatusValue(docTrans.Status, docTrans.ErrMsg, docTrans.Doc), EventType.SetTransStatus)
    End Sub

    ''' <summary>
    ''' Restarts the figure download for vp under the same lock as LoadImages. The preview image, if
    ''' any, is shown first as page 0 with page count -1, and a clone is passed so the ViewParameter
    ''' keeps its own image. The old downloader is cancelled before both downloaders are replaced.
    ''' </summary>
    Public Sub StartDownloadImages(ByVal vp As ViewParameter)
        SyncLock (Me)
            ClearControl("picImage")
            ClearControl("prgImg")
            meViewParameter = vp
            If Not vp.Image Is Nothing Then
                SetImageObj(DirectCast(vp.Image.Clone, Drawing.Image), 0, -1)
            End If
            If Not meImageDownload Is Nothing Then meImageDownload.Cancel()
            meImageDownloadReady = False
            meImageDownloadInProgress = True
            meImageCount = 0
            mePDFDownload = New ImageDownload(vp.Patent.CC, vp.Patent.DocNo, vp.Patent.KD)
            meImageDownload = New ImageDownload(vp.Patent.CC, vp.Patent.DocNo, vp.Patent.KD)
            meImageDownload.StartDownloadFigures()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Depends on Start having already created meImageDownload for this patent; the Cancel call
    ''' acts on that new instance.
    ''' </summary>
    Private Sub LoadImages(ByVal pat As SipPatentMember)
        SyncLock (Me)
            If Not meImageDownload Is Nothing Then meImageDownload.Cancel()
            meImageDownloadReady = False
            meImageDownloadInProgress = True
            meImageDownload.StartDownloadFigures()
        End SyncLock
    End Sub

#Region " Download Info from Server "

    ''' <summary>
    ''' Results come back only through the meDataDownload event handlers in the region below; the
    ''' last argument is True when the ViewParameter reports no image.
    ''' </summary>
    Private Sub LoadInfoFromServer(ByVal vp As ViewParameter)
        meDataDownload.DownloadComplete(vp.Patent.DocId, vp.Patent.MemId, "", Not vp.IsImageVailable)
    End Sub

    ''' <summary>
    ''' These three reloads use meDocId and the MemId of meViewParameter.Patent, so Start must have
    ''' run before any of them.
    ''' </summary>
    Public Sub LoadFamilyFromServer()
        meDataDownload.DownloadFamDocCmtAddFld(meDocId, meViewParameter.Patent.MemId)
    End Sub

    Public Sub LoadCommentFromServer()
        meDataDownload.DownloadComment(meDocId, meViewParameter.Patent.MemId)
    End Sub

    Public Sub LoadFullTextFromServer(ByVal ftLg As String, ByVal loadAvailableLG As Boolean)
        meDataDownload.DownloadFullText(meDocId, meViewParameter.Patent.MemId, ftLg, loadAvailableLG)
    End Sub

#End Region


    ''' <summary>
    ''' Fills the view from values already in the ViewParameter so the user sees something before
    ''' any server response; inventor and applicant are single strings here and go through the
    ''' one-entry list overload.
    ''' </summary>
    Private Sub InitAvailableValues(ByVal vp As ViewParameter)
        Me.InitFullText(vp)
        Me.SetFullText(meFullText)

        If Not vp.Image Is Nothing Then SetImageObj(DirectCast(vp.Image.Clone, Drawing.Image), 0, -1)

        SetMemStat(vp.Patent)
        SetDocNo("txtDocNo", vp.Patent)
        SetListControl("lstInventor", vp.Patent.Inventor)
        SetListControl("lstApplicant", vp.Patent.Applicant)
        SetControlDateText("txtFiled", vp.Patent.Filed)
    End Sub

    ''' <summary>
    ''' Sections not held in the ViewParameter get a "Loading . . ." placeholder; the family section
    ''' is left alone for the same family because Start has already put the rebuilt table there.
    ''' </summary>
    Private Sub InitFullText(ByVal vp As ViewParameter)
        meFullText.SetText(vp.Title, FullTextType.Title)
        meFullText.SetText(vp.Abstract, FullTextType.Abstract)
        meFullText.SetText("Loading . . .", FullTextType.Claims)
        meFullText.SetText("Loading . . .", FullTextType.Description)
        meFullText.SetText("Loading . . .", FullTextType.Comment)
        If vp.IsSameFam = False Then
            meFullText.SetText("Loading . . .", FullTextType.Family)
        End If
    End Sub

    ''' <summary>
    ''' Most controls are reset to "-" by ClearControl; btnFTLG gets "N/A" and txtPatentInfo an
    ''' empty text. excludeFamText is passed on so the family section can survive a switch within
    ''' the same family.
    ''' </summary>
    Public Sub Clear(ByVal excludeFamText As Boolean)
        meFullText.ClearFullText(excludeFamText)
        SetPdfEnabled(1)
        ClearControl("pnlDocNoIco")
        ClearControl("txtDocNo")
        ClearControl("N/A", "btnFTLG")
        ClearControl("txtFiled")
        ClearControl("txtPublished")
        ClearControl("txtOpposition")
        ClearControl("", "txtPatentInfo")
        ClearControl("lstIpc")
        ClearControl("lstCpc")
        ClearControl("lstApplicant")
        ClearControl("lstInventor")
        ClearControl("picImage")
        ClearControl("picMosaic")
        ClearControl("prgImg")
    End Sub

    ''' <summary>
    ''' Sends the read and not-relevant flags of the given member to the view.
    ''' </summary>
    Private Sub SetMemStat(ByVal p As SipPatentMember)
        Dim v As New MemStatValue
        v.IsRead = p.IsRead
        v.IsNotRel = p.IsNotRel
        Me.DoRaiseEvent(v, EventType.MemStat)
    End Sub

    ''' <summary>
    ''' The file name is the image directory plus CC, DocNo and KD joined without separators, so CC
    ''' "EP", DocNo "1234567" and KD "A1" give "EP1234567A1.pdf". Uses the PDF downloader created by
    ''' Start or StartDownloadImages.
    ''' </summary>
    Public Sub DownloadPdf(ByVal startPdf As Boolean)
        'downloading the PDF into a known temp file
        Dim tmpDir As New TempDirectory
        Dim imageFileName As String = tmpDir.ImageDirectory & "\" & meViewParameter.Patent.CC & meViewParameter.Patent.DocNo & meViewParameter.Patent.KD & ".pdf"
        mePDFDownload.StartDownloadPDF(imageFileName, startPdf)
    End Sub

    ''' <summary>
    ''' page is a display position. Position 0 is the preview slot used by SetImageObj and always
    ''' counts as done; other positions are mapped to their real page position before the reload
    ''' list is checked.
    ''' </summary>
    Public Function ReloadPageDone(ByVal page As Integer) As Boolean
        If page = 0 Then Return True
        Dim pl As SipImageDownload.PageList = meImageDownload.ImageInfo.GetFigurePages()
        Dim ppos As Integer = pl.GetFromPosition(page).RealPosition
        Return meReloadedPageList.Contains(ppos)
    End Function

    Public Sub ReloadBlackPage(ByVal page As Integer)
        If page = 0 Then Return
        Try
            ' The view counts pages by display position while the downloader works with real
            ' positions, so the page is translated before it is checked and reloaded.
            Dim pl As SipImageDownload.PageList = meImageDownload.ImageInfo.GetFigurePages()
            Dim ppos As Integer = pl.GetFromPosition(page).RealPosition

            ' Each real page is reloaded at most once per patent. meReloadedPageList is cleared
            ' by Start.
            If meReloadedPageList.Contains(ppos) = False Then
                meImageDownload.BlamePage(ppos)
                meImageDownload.StartDownloadPage(ppos)
                meReloadedPageList.Add(ppos)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The image area is marked available only when the document exists and has at least one figure
    ''' page.
    ''' </summary>
    Private Sub ImgDwnlad_DocumentAvailable(ByVal isAvailable As Boolean) Handles meImageDownload.DocumentAvailable
        If isAvailable Then
            SetPdfEnabled(2)
            If meImageDownload.ImageInfo.GetFigureCount > 0 Then
                SetImageAvailable(True)
            Else
                SetImageAvailable(False)
            End If
        Else
            SetPdfEnabled(3)
            SetImageAvailable(False)
        End If
    End Sub

    ''' <summary>
    ''' The progress is reset to 0 of 0 in both cases, flagged as failed only when the abort was not
    ''' a cancel; either way the download counts as finished.
    ''' </summary>
    Private Sub ImgDwnlad_DocumentAbort(ByVal isCancel As Boolean) Handles meImageDownload.DocumentAbort
        If isCancel Then
            SetProg(0, 0, False)
        Else
            SetProg(0, 0, True)
        End If
        meImageDownloadReady = True
        meImageDownloadInProgress = False
    End Sub

    ''' <summary>
    ''' page is a real position. Each event counts one page, and on the last expected page (for
    ''' example the 12th of 12) the download is marked ready. Every fifth page (5, 10, 15, ...)
    ''' pauses the raising thread for 200 ms. The cancel checks between steps stop the handler
    ''' before an image is sent, including after the pause.
    ''' </summary>
    Private Sub ImgDwnlad_PageLoaded(ByVal page As Integer, ByVal img() As Byte) Handles meImageDownload.PageLoaded

        If meIsCancelled = True Then Exit Sub
        meImageCount = meImageCount + 1
        SetProg(meImageCount, meImageDownload.ImageInfo.GetFigureCount(), False)
        If meIsCancelled = True Then Exit Sub
        If meImageCount Mod 5 = 0 Then Thread.Sleep(200)
        If meIsCancelled = True Then Exit Sub
        If meImageCount = meImageDownload.ImageInfo.GetFigureCount() Then
            meImageDownloadReady = True
            meImageDownloadInProgress = False
        End If
        ' Converts the real position back to the display position the view uses, then hands the
        ' bytes to a separate thread so this handler does not wait for the subscriber.
        Dim pl As PageList = meImageDownload.ImageInfo.GetFigurePages()
        Dim pos As Integer = pl.GetFromRealPosition(page).Position
        SetImageAsync(img, pos, meImageDownload.ImageInfo.GetFigureCount())
    End Sub

    Public ReadOnly Property ImageDownloadReady() As Boolean
        Get
            Return meImageDownloadReady
        End Get
    End Property

    Public ReadOnly Property ImageDownloadInProgress() As Boolean
        Get
            Return meImageDownloadInProgress
        End Get
    End Property


#Region " QV Events "

    ''' <summary>
    ''' force is True so the family table is pushed to the view even when its section is collapsed.
    ''' </summary>
    Private Sub meDataDownload_CompleteDownloadReady() Handles meDataDownload.CompleteDownloadReady
        Me.UpdateFamilyTable(LastSortCol, LastSortDirection, True)
    End Sub

    ''' <summary>
    ''' Merges the languages of all text types into one upper-case list without duplicates, in order
    ''' of first appearance, with "Auto" at key 1 and the languages from key 2. For lists
    ''' ["en","de"] and ["EN","fr"] with requestedLng "de" the entries are 1 Auto, 2 EN, 3 DE, 4 FR
    ''' and key 3 is selected; with no match key 1 stays selected.
    ''' </summary>
    Private Sub meDataDownload_FullTextLGReady(ByVal lgList As Dictionary(Of DocDataDownload.TextType, System.Collections.Generic.List(Of String)), ByVal requestedLng As String) Handles meDataDownload.FullTextLGReady
        If meIsCancelled Then Exit Sub
        Try
            Dim orgList As New List(Of String)
            Dim newLgDict As New Dictionary(Of Long, String)
            Dim idx As Long = 1
            For Each lst As List(Of String) In lgList.Values
                For Each itm As String In lst
                    If Not orgList.Contains(itm.ToUpper) Then
                        orgList.Add(itm.ToUpper)
                    End If
                Next
            Next

            newLgDict.Add(1, "Auto")
            Dim ctr As Integer = 1
            For Each org As String In orgList
                ctr = ctr + 1
                If org.ToLower = requestedLng.ToLower Then idx = ctr
                newLgDict.Add(ctr, org)
            Next

            ClearControl("N/A", "btnFTLG")
            SetListControl("btnFTLG", newLgDict, idx)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refills the shared dictionary in place with the downloaded members. If the current document
    ''' was present before, its old legal status is copied onto the new entry, so a status from
    ''' BiblioReady is not lost. The has-links flag is True when any member has document links, and
    ''' the document number icon is recomputed from the new family.
    ''' </summary>
    Private Sub meDataDownload_FamilyReady(ByVal patLst As Dictionary(Of Long, SipPatentMember), ByVal updateRtf As Boolean) Handles meDataDownload.FamilyReady
        If meIsCancelled Then Exit Sub
        Try
            Dim tmpLS As Long = -1
            Dim newHasLink As Boolean = False
            If meFamily.ContainsKey(meDocId) = True Then tmpLS = meFamily(meDocId).LegalStatus
            meFamily.Clear()
            For Each p As SipPatentMember In patLst.Values
                If p.HasDocLinks Then newHasLink = True
                If p.DocId = meDocId Then SetMemStat(p)
                If p.DocId = meDocId And tmpLS > -1 Then p.LegalStatus = CType(tmpLS, LSType)
                meFamily.Add(p.DocId, p)
            Next
            Me.DoRaiseEvent(New SetHasLinkVal(newHasLink), EventType.SetHasLink)
            SetDocNoIco()
            If updateRtf Then
                UpdateFamilyTable(LastSortCol, LastSortDirection)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the status of every comment of every member by StatId and keeps the one with the
    ''' highest Value; on a tie the first found wins. With no match the outputs are Long.MinValue,
    ''' Nothing and "". The outputs are assigned only at the end, so after an exception the caller
    ''' keeps its own defaults. A found icon is returned as a clone.
    ''' </summary>
    Private Sub GetMaxDocCmtVal(ByVal patLst As Dictionary(Of Long, SipPatentMember), ByRef outMaxVal As Long, ByRef outIco As Image, ByRef outText As String)
        Try
            Dim maxLs As Long = Long.MinValue
            Dim maxIco As Image = Nothing
            Dim maxText As String = ""

            For Each p As SipPatentMember In patLst.Values
                For Each cmt As DocumentComment In CType(p.DocCmtCmtList, Dictionary(Of Long, DocumentComment)).Values
                    If CType(p.DocCmtStatList, Dictionary(Of Long, DocCmtStatus)).ContainsKey(cmt.StatId) Then
                        Dim dcs As DocCmtStatus = CType(p.DocCmtStatList, Dictionary(Of Long, DocCmtStatus)).Item(cmt.StatId)
                        If dcs.Value > maxLs Then
                            maxLs = dcs.Value
                            maxIco = dcs.Icon
                            maxText = dcs.Text
                        End If
                    End If
                Next
            Next
            outMaxVal = maxLs
            outText = maxText
            If Not maxIco Is Nothing Then
                outIco = DirectCast(maxIco.Clone, Drawing.Image)
            Else
                outIco = maxIco
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Overloads default to ascending order and no forced refresh.
    ''' </summary>
    Public Sub UpdateFamilyTable(ByVal sortId As Integer)
        UpdateFamilyTable(sortId, Windows.Forms.SortOrder.Ascending)
    End Sub

    Public Sub UpdateFamilyTable(ByVal sortId As Integer, ByVal order As SortOrder)
        UpdateFamilyTable(sortId, order, False)
    End Sub

    ''' <summary>
    ''' The RTF is rebuilt on every call but pushed to the view only when the family section is
    ''' expanded or force is set; a collapsed section keeps the new text until the next full-text
    ''' push. Before Start has run, meFamily is Nothing and the call returns at once.
    ''' </summary>
    Public Sub UpdateFamilyTable(ByVal sortId As Integer, ByVal order As SortOrder, ByVal force As Boolean)
        Try
            If meFamily Is Nothing Then Exit Sub
            Dim meFamTable As New FamilyRTFTable

            Dim newRtfFam As String = meFamTable.CreateRTF(meDocId, meFamily, sortId, order)

            meFullText.SetText(newRtfFam, FullTextType.Family)
            If meFullText.GetExpanded(FullTextType.Family) Or force Then
                SetFullText(meFullText)
            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A server image takes the same preview slot as vp.Image: page 0 with page count -1.
    ''' </summary>
    Private Sub meDataDownload_ImageReady(ByVal img As System.Drawing.Image) Handles meDataDownload.ImageReady
        If meIsCancelled Then Exit Sub
        SetImageObj(img, 0, -1)
    End Sub

    ''' <summary>
    ''' The two-argument SetListControl keeps the entry whose text matches the current control text
    ''' selected where one exists.
    ''' </summary>
    Private Sub meDataDownload_AppInvIpcReady(ByVal appLst As Dictionary(Of Long, String), ByVal invLst As Dictionary(Of Long, String), ByVal ipcLst As Dictionary(Of Long, DocDataDownload.IPCValue.ClassificationValue)) Handles meDataDownload.AppInvIpcReady
        If meIsCancelled Then Exit Sub
        Try
            ClearControl("lstIpc")
            ClearControl("lstApplicant")
            ClearControl("lstInventor")
            SetListControl("lstApplicant", appLst)
            SetListControl("lstInventor", invLst)
            SetIPCCPCList(ipcLst)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Updates the family entry object itself, so later family tables and document number displays
    ''' use the new dates and legal status; nothing happens when the current document is not in the
    ''' family.
    ''' </summary>
    Private Sub meDataDownload_BiblioReady(ByVal c As DocDataDownload.BiblioValue) Handles meDataDownload.BiblioReady
        If meIsCancelled Then Exit Sub

        Try
            If meFamily.ContainsKey(meDocId) Then
                Dim clickedPat As VelneZa.SipPatentMember = meFamily(meDocId)
                clickedPat.Filed = c.Filed
                clickedPat.Published = c.Published
                clickedPat.LegalStatus = CType(c.LegalState, VelneZa.LSType)

                SetDocNo("txtDocNo", clickedPat)
                SetControlDateText("txtFiled", clickedPat.Filed)
                SetControlDateText("txtPublished", clickedPat.Published)
                SetOpposition(clickedPat.Opposition)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The comment is always stored; it reaches the view only when updateRtf is set and the comment
    ''' section is expanded.
    ''' </summary>
    Private Sub meDataDownload_CommentReady(ByVal c As DocDataDownload.CommentValue, ByVal updateRtf As Boolean) Handles meDataDownload.CommentReady
        If meIsCancelled Then Exit Sub
        Try
            meFullText.SetText(c.Comment, FullTextType.Comment)
            If updateRtf Then
                If meFullText.GetExpanded(FullTextType.Comment) Then
                    SetFullText(meFullText)
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' All four sections are emptied first, so a section missing from the result (Nothing) ends up
    ''' empty instead of keeping its "Loading . . ." placeholder. The label of each section is empty
    ''' when its source document equals the current patent's full name and otherwise names the
    ''' source, for example "us", "123", "b2" giving "US 123 B2"; a machine translation label
    ''' overrides both. If the current document is not in the family, Item throws and the remaining
    ''' sections stay empty.
    ''' </summary>
    Private Sub meDataDownload_FullTextReady(ByVal t As DocDataDownload.FullTextValue, ByVal a As DocDataDownload.FullTextValue, ByVal c As DocDataDownload.FullTextValue, ByVal d As DocDataDownload.FullTextValue, ByVal updateRtf As Boolean) Handles meDataDownload.FullTextReady
        If meIsCancelled Then Exit Sub

        Try
            Dim titleLng As String = "", titleText As String = ""
            Dim abstLng As String = "", abstText As String = ""
            Dim clmLng As String = "", clmText As String = ""
            Dim descrLng As String = "", descrText As String = ""

            Dim txtSrcPublDoc As String

            Dim fullNames As String

            meFullText.SetText("", FullTextType.Title)
            meFullText.SetLG("", FullTextType.Title)
            meFullText.SetText("", FullTextType.Abstract)
            meFullText.SetLG("", FullTextType.Abstract)
            meFullText.SetText("", FullTextType.Claims)
            meFullText.SetLG("", FullTextType.Claims)
            meFullText.SetText("", FullTextType.Description)
            meFullText.SetLG("", FullTextType.Description)
            If Not t Is Nothing Then
                meFullText.SetText(t.Text, FullTextType.Title)
                meFullText.SetLG(t.Lg, FullTextType.Title)
                titleText = t.Text
                titleLng = t.Lg
            End If
            If Not a Is Nothing Then
                txtSrcPublDoc = (a.OrgCC & " " & a.OrgDocNO & " " & a.OrgKD).Trim.ToUpper
                fullNames = CStr(IIf(meFamily.Item(meDocId).FullName.Equals(txtSrcPublDoc), "", txtSrcPublDoc))
                If a.IsMt = True Then fullNames = LngSelect.ExtendedInterface.MachineTranslation
                meFullText.SetText(a.Text, fullNames, FullTextType.Abstract)
                meFullText.SetLG(a.Lg, FullTextType.Abstract)
                abstText = a.Text
                abstLng = a.Lg
            End If
            If Not c Is Nothing Then
                txtSrcPublDoc = (c.OrgCC & " " & c.OrgDocNO & " " & c.OrgKD).Trim.ToUpper
                fullNames = CStr(IIf(meFamily.Item(meDocId).FullName.Equals(txtSrcPublDoc), "", txtSrcPublDoc))
                If c.IsMt = True Then fullNames = LngSelect.ExtendedInterface.MachineTranslation
                meFullText.SetText(c.Text, fullNames, FullTextType.Claims)
                meFullText.SetLG(c.Lg, FullTextType.Claims)
                clmText = c.Text
                clmLng = c.Lg
            End If
            If Not d Is Nothing Then
                txtSrcPublDoc = (d.OrgCC & " " & d.OrgDocNO & " " & d.OrgKD).Trim.ToUpper
                fullNames = CStr(IIf(meFamily.Item(meDocId).FullName.Equals(txtSrcPublDoc), "", txtSrcPublDoc))
                If d.IsMt = True Then fullNames = LngSelect.ExtendedInterface.MachineTranslation
                meFullText.SetText(d.Text, fullNames, FullTextType.Description)
                meFullText.SetLG(d.Lg, FullTextType.Description)
                descrText = d.Text
                descrLng = d.Lg
            End If
            ' Languages that are still missing fall back to "EN" before the texts go to
            ' KeyWords.Itf.
            If String.IsNullOrEmpty(titleLng) Then titleLng = "EN"
            If String.IsNullOrEmpty(abstLng) Then abstLng = "EN"
            If String.IsNullOrEmpty(clmLng) Then clmLng = "EN"
            If String.IsNullOrEmpty(descrLng) Then descrLng = "EN"

            KeyWords.Itf.SetText(titleLng, titleText, abstLng, abstText, clmLng, clmText, descrLng, descrText)

            If updateRtf Then
                SetFullText(meFullText)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Public Sub LoadDocCmtStatus()

    End Sub

    ''' <summary>
    ''' Starts from -1, Nothing and "", which GetMaxDocCmtVal leaves unchanged only after an
    ''' exception; with an empty family the value sent is Long.MinValue.
    ''' </summary>
    Private Sub SetDocNoIco()
        Dim v As Long = -1
        Dim o As Image = Nothing
        Dim t As String = ""
        Try
            GetMaxDocCmtVal(meFamily, v, o, t)
            If o Is Nothing Then
                Me.DoRaiseEvent(New DocNoIcoValue(v, o, t), EventType.DocNoIco)
            Else
                ' GetMaxDocCmtVal already returns a clone, so the status icon from the family list
                ' is not passed on; the clone is released once CreateBmp has copied it.
                Me.DoRaiseEvent(New DocNoIcoValue(v, GlobMain.Glob.CreateBmp(o), t), EventType.DocNoIco)
                o.Dispose()
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

#End Region

    Private Sub SetPdfEnabled(ByVal act As Integer)
        Me.DoRaiseEvent(New SetPDFValue(act), EventType.SetPDFEnabled)
    End Sub

    Private Sub SetActImage(ByVal pos As Integer)
        Me.DoRaiseEvent(New ImageChangeValue(pos), EventType.ActImage)
    End Sub

    ''' <summary>
    ''' isFailedOrCancelled is passed through unchanged to the progress value.
    ''' </summary>
    Private Sub SetProg(ByVal val As Integer, ByVal max As Integer, ByVal isFailedOrCancelled As Boolean)
        Me.DoRaiseEvent(New ProgressValue(val, max, isFailedOrCancelled), EventType.Progress)
    End Sub

    Private Sub SetImageAvailable(ByVal isAvailable As Boolean)
        Me.DoRaiseEvent(New ImageAvailableValue(isAvailable), EventType.ImageAvailable)
    End Sub

    ''' <summary>
    ''' Each call starts its own thread, so the SetImage events for several pages may reach the
    ''' subscriber in any order.
    ''' </summary>
    Private Sub SetImageAsync(ByVal img() As Byte, ByVal page As Long, ByVal pageCount As Long)
        Dim imgThread As New Thread(AddressOf TH_SetImageAsync)
        imgThread.Start(New Object() {img, page, pageCount})
    End Sub

    Private Sub TH_SetImageAsync(ByVal par() As Object)
        SetImageByte(DirectCast(par(0), Byte()), CType(par(1), Long), CType(par(2), Long))
    End Sub
    ''' <summary>
    ''' SetImageObj and SetImageByte raise the same event type, carrying either an Image or the raw
    ''' bytes.
    ''' </summary>
    Private Sub SetImageObj(ByVal img As Image, ByVal page As Long, ByVal pageCount As Long)
        Me.DoRaiseEvent(New ImageChangeValue(img, page, pageCount), EventType.SetImage)
    End Sub

    Private Sub SetImageByte(ByVal img() As Byte, ByVal page As Long, ByVal pageCount As Long)
        Me.DoRaiseEvent(New ImageChangeValue(img, page, pageCount), EventType.SetImage)
    End Sub

    ''' <summary>
    ''' The default DateTime converts to an OLE Automation date of 0, and dates before that base
    ''' date give negative values, so both show "-". Past dates show the elapsed text and later
    ''' dates are shown in red.
    ''' </summary>
    Private Sub SetOpposition(ByVal oppDate As DateTime)
        Try
            If oppDate.ToOADate > 0 Then
                If oppDate < Date.Now Then
                    SetControlText("txtOpposition", LngSelect.ExtendedInterface.Elapsed)
                Else
                    SetControlDateText("txtOpposition", oppDate, Drawing.Color.Red)
                End If
            Else
                SetControlText("txtOpposition", "-")
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub SetFullText(ByVal inFullText As FullTextInfo)
        Me.DoRaiseEvent(New FullTextChangeValue(inFullText), EventType.FullText)
    End Sub

    ''' <summary>
    ''' Sends the full name, legal status name, color, status and DocId of the member for the given
    ''' control.
    ''' </summary>
    Private Sub SetDocNo(ByVal inControl As String, ByVal inPat As VelneZa.SipPatentMember)
        Dim oppStat As String = inPat.LegalStatusName
        ' A legal status that is not set is shown without a name.
        If inPat.LegalStatus = LSType.NotSet Then oppStat = ""
        Me.DoRaiseEvent(New DocNoValue(inControl, inPat.FullName, oppStat, inPat.LegalStatusColor, inPat.LegalStatus, inPat.DocId), EventType.DocNo)
    End Sub

    ''' <summary>
    ''' Each key is looked up in the classification catalog; a key outside Integer range raises
    ''' OverflowException, which is reported below. An item goes to the CPC list when the catalog
    ''' marks it CPC and bit 2 of the downloaded type is set, and to the IPC list when the catalog
    ''' marks it IPC and bit 1 is set; type 3 with both catalog flags puts it in both. Keys missing
    ''' from the catalog are dropped.
    ''' </summary>
    Private Sub SetIPCCPCList(ByVal lst As Dictionary(Of Long, DocDataDownload.IPCValue.ClassificationValue))
        Try
            Dim list As New List(Of IPCSelect.IPCItem)
            Dim spList As New List(Of IPCSelect.IPCItem)

            Dim itms As New List(Of Integer)
            For Each itm As Long In lst.Keys
                itms.Add(CType(itm, Integer))
            Next
            Dim idList As Dictionary(Of Integer, IPCSelect.IPCItem) = IPCSelect.IPCList.GetItemsById(itms.ToArray)
            For Each itm As Long In lst.Keys
                Dim out As IPCSelect.IPCItem = Nothing
                If idList.TryGetValue(CInt(itm), out) Then
                    If ((out.Type And IPCSelect.IPCType.CPC) = IPCSelect.IPCType.CPC) And ((lst(itm).Type And 2) = 2) Then
                        spList.Add(out)
                    End If
                    If ((out.Type And IPCSelect.IPCType.IPC) = IPCSelect.IPCType.IPC) And ((lst(itm).Type And 1) = 1) Then
                        list.Add(out)
                    End If
                End If
            Next
            SetIPCCPCItems(list.ToArray, "lstIpc")
            SetIPCCPCItems(spList.ToArray, "lstCpc")

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' An empty array shows "-". Otherwise the items are sorted, shown by short name and the first
    ''' sorted item is selected.
    ''' </summary>
    Private Sub SetIPCCPCItems(ByVal itms() As IPCSelect.IPCItem, ByVal ctrlName As String)

        If itms.Length = 0 Then
            SetControlText(ctrlName, "-")
        Else
            Dim newIpc As New Dictionary(Of Long, String)
            Dim so As New IPCSelect.IPCItemSorter
            Dim idx As Long = 0
            so.SortIPCList(itms)
            For Each itm As IPCSelect.IPCItem In itms
                newIpc.Add(itm.Id, itm.GetShortName)
                If idx = 0 Then idx = itm.Id
            Next
            If meIsCancelled Then Exit Sub
            SetListControl(ctrlName, newIpc, idx)
        End If
    End Sub


    ''' <summary>
    ''' Chooses the entry to select: the first key by default, or the entry whose text equals the
    ''' control's current text. For a control showing "B" and entries 5 "A", 7 "B" key 7 is
    ''' selected; for an empty control key 5. With an empty lst the key stays -1 and the overload
    ''' below raises nothing.
    ''' </summary>
    Private Sub SetListControl(ByVal inControl As String, ByVal lst As Dictionary(Of Long, String))
        Try
            Dim insertKey As Long = -1
            Dim currentText As String = GetControlText(inControl)
            For Each v As KeyValuePair(Of Long, String) In lst
                If insertKey = -1 Then
                    insertKey = v.Key
                End If
                If currentText.Length > 0 Then
                    If currentText.Equals(v.Value) Then
                        insertKey = v.Key
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next
            SetListControl(inControl, lst, insertKey)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' An empty list raises nothing, so the control keeps what it showed before, such as the "-"
    ''' set by Clear.
    ''' </summary>
    Private Sub SetListControl(ByVal inControl As String, ByVal lst As Dictionary(Of Long, String), ByVal selItm As Long)
        If lst.Count > 0 Then
            Dim v As New ListAddValue(inControl, lst, selItm)
            Me.DoRaiseEvent(v, EventType.List)
        End If
    End Sub

    ''' <summary>
    ''' Shows one text as a single list entry under key -1.
    ''' </summary>
    Private Sub SetListControl(ByVal inControl As String, ByVal inText As String)
        Dim v As New ListAddValue(inControl)
        v.Add(-1, inText)
        Me.DoRaiseEvent(v, EventType.List)
    End Sub

    ''' <summary>
    ''' Returns whatever Text holds after the event, so the result depends on the subscriber filling
    ''' it in synchronously; after Cancel no event is raised.
    ''' </summary>
    Private Function GetControlText(ByVal inControl As String) As String
        Dim v As New TextChangeValue("", inControl)
        Me.DoRaiseEvent(v, EventType.GetText)
        Return v.Text
    End Function

    Private Sub SetControlDateText(ByVal inControl As String, ByVal inDate As Date)
        SetControlDateText(inControl, inDate, Drawing.Color.Black)
    End Sub

    ''' <summary>
    ''' Dates are written as a four-digit year, two-digit month and two-digit day separated by
    ''' dashes.
    ''' </summary>
    Private Sub SetControlDateText(ByVal inControl As String, ByVal inDate As Date, ByVal inColor As Drawing.Color)
        SetControlText(inControl, inDate.ToString("yyyy-MM-dd"), inColor)
    End Sub

    Private Sub SetControlText(ByVal inControl As String, ByVal inText As String)
        SetControlText(inControl, inText, Drawing.Color.Black)
    End Sub

    Private Sub SetControlText(ByVal inControl As String, ByVal inText As String, ByVal inColor As Drawing.Color)
        Dim v As New TextChangeValue(inText, inControl, inColor)
        Me.DoRaiseEvent(v, EventType.TextChange)
    End Sub

    ''' <summary>
    ''' Clearing without a text shows "-".
    ''' </summary>
    Private Sub ClearControl(ByVal inControl As String)
        ClearControl("-", inControl)
    End Sub

    Private Sub ClearControl(ByVal inText As String, ByVal inControl As String)
        Me.DoRaiseEvent(New TextChangeValue(inText, inControl), EventType.Clear)
    End Sub

    ''' <summary>
    ''' Runs Cancel on a new thread so the caller does not wait for the downloads to stop.
    ''' </summary>
    Public Sub CancelAsync()
        Dim thr As New Thread(AddressOf Cancel)
        thr.Start()
    End Sub

    ''' <summary>
    ''' The flag is set before the downloads are cancelled, so progress and abort events raised by
    ''' the cancellation are already suppressed by DoRaiseEvent.
    ''' </summary>
    Public Sub Cancel()
        meIsCancelled = True
        Try
            meTranslation.Cancel()
            If Not meImageDownload Is Nothing Then meImageDownload.Cancel()
            If Not mePDFDownload Is Nothing Then mePDFDownload.Cancel()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Subscriber exceptions are reported here and not passed on, so a failing view handler does
    ''' not break the download or worker threads that raise events.
    ''' </summary>
    Private Sub DoRaiseEvent(ByVal v As EventValue, ByVal t As EventType)
        Try
            If meIsCancelled Then Exit Sub
            RaiseEvent ViewEvent(Me, v, t)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

End Class
