' Drives a patent detail view without touching any control itself: each update or query (list
' contents, dates, images, full text, PDF state) is wrapped in an EventValue and raised through
' ViewEvent with an EventType, and a listener applies it. Start stores the selected patent, its
' family dictionary and the full-text holder, then a worker thread fills the view from values
' already at hand and starts the downloads. The meDataDownload and meTranslation handlers later
' replace the placeholders as results arrive. Family, current document id and full text are shared
' fields that all these paths read and write. Once Cancel sets meIsCancelled, the handlers and
' DoRaiseEvent stop, so no further events reach the view.
Imports INavOptions.Options
Imports VelneZa.PatDownload
Imports InavBasics.Threading
Imports LngSelect.ExtendedInterface


Public Class ViewHandler

#Region "Events"
    ''' <summary>
    ''' Every view update and query passes through this one event, and t tells the listener how to
    ''' read v. For GetText, GetControlText reads the text back out of v after raising, so the
    ''' listener writes its answer into v.
    ''' </summary>
    Public Event ViewEvent(ByVal sender As Object, ByVal v As EventValue, ByVal t As EventType)
#End Region

    ''' <summary>
    ''' Source of the bibliographic, family, comment, full-text and image downloads. WithEvents
    ''' binds its Ready events to the meDataDownload_ handlers below.
    ''' </summary>
    Private WithEvents meDataDownload As New DataDownload

    ''' <summary>
    ''' Sort column and direction reused when the family table is rebuilt after a complete download
    ''' or after the family arrives.
    ''' </summary>
    Public LastSortCol As Column = Column.Doc
    Public LastSortDirection As Windows.Forms.SortOrder = Windows.Forms.SortOrder.Ascending

    Private meImageCount As Integer = 0
    ''' <summary>
    ''' Set by StartDownloadImages: ready becomes True and in-progress False only after its
    ''' LoadImages call returns, whether or not that call failed.
    ''' </summary>
    Private meImageDownloadReady As Boolean = False
    Private meImageDownloadInProgress As Boolean = False
    ''' <summary>
    ''' Cleared at the top of Start and set only at the end of a THREAD_Start run that got past
    ''' MayHandle without an exception.
    ''' </summary>
    Private meInitDone As Boolean = False
    ''' <summary>
    ''' Keyed by DocId. This holds the very dictionary the caller passed to Start, so the Clear and
    ''' Add calls made here also change the caller's dictionary.
    ''' </summary>
    Private meFamily As Dictionary(Of Long, VelneZa.SipPatentMember) = Nothing
    Private meMemId As Integer = 0
    ''' <summary>
    ''' Key of the shown document in meFamily. The handlers use it to find the entry they update or
    ''' read.
    ''' </summary>
    Private meDocId As Integer = 0
    ''' <summary>
    ''' Gatekeeper consulted by THREAD_Start. When MayHandle declines, the whole fill-in is skipped.
    ''' </summary>
    Private meClickHandler As MultipleCallHandler = Nothing
    Private meViewParameter As ViewParameter = Nothing
    Private meFullText As FullTextInfo = Nothing
    ''' <summary>
    ''' Set by Cancel and never cleared in this class. Checked by the download handlers and by
    ''' DoRaiseEvent.
    ''' </summary>
    Private meIsCancelled As Boolean = False
    'use this list to keep track which image has already been asked. if user scroll back on mosaic, we have alreay the image loaded
    Private meReloadedPageList As New List(Of Integer)
    ''' <summary>
    ''' Replaced in SwitchPatent. Assigning a WithEvents field moves the GotTranslation binding to
    ''' the new instance, so results of the old one no longer arrive here.
    ''' </summary>
    Private WithEvents meTranslation As New Translation


    Private meID As Integer = 0
    ''' <summary>
    ''' inID is only stored and exposed through ID. SwitchPatent can overwrite it.
    ''' </summary>
    Public Sub New(ByVal inID As Integer)
        meID = inID
    End Sub
    Public ReadOnly Property ID As Integer
        Get
            Return meID
        End Get
    End Property
    Public ReadOnly Property MemId As Integer
        Get
            Return meMemId
        End Get
    End Property

    Public ReadOnly Property ViewParameter As ViewParameter
        Get
            Return meViewParameter
        End Get
    End Property

    ''' <summary>
    ''' Reruns Start on the stored state with bClearFam False. Because vp is the stored
    ''' ViewParameter itself, the family ids match, so the family table is rebuilt at once and kept
    ''' while the view is cleared.
    ''' </summary>
    Public Sub Refresh()
        Start(meViewParameter, meFullText, meFamily, meClickHandler, False)
    End Sub

    ''' <summary>
    ''' Moves to another member of the already loaded family. ID and the translation object change
    ''' in every case, but nothing else happens when inDocId is not a key of meFamily. The Integer
    ''' widens to the Long key for the lookup.
    ''' </summary>
    Public Sub SwitchPatent(ByVal inDocId As Integer, ByVal inMemId As Integer, ByVal newID As Integer)
        meID = newID
        meTranslation.Cancel()
        meTranslation = New Translation
        If meFamily.ContainsKey(inDocId) Then
            meDocId = inDocId
            meMemId = inMemId
            ' The patent is swapped inside the existing ViewParameter, so Start then compares the
            ' object with itself and treats the call as same-family.
            meViewParameter.Patent = meFamily(meDocId)
            meViewParameter.IsSameFam = True

            Start(meViewParameter, meFullText, meFamily, meClickHandler, False)
        End If
    End Sub
    Public Sub Start(ByVal vp As ViewParameter, ByVal inFullText As FullTextInfo, ByVal inFamily As Dictionary(Of Long, VelneZa.SipPatentMember), ByVal inClickHandler As MultipleCallHandler, ByVal bClearFam As Boolean)
        meInitDone = False
        Dim updateFamInfo As Boolean = False
        ' Same family as the current view: the family RTF is rebuilt immediately from the
        ' dictionary already held, using whatever meDocId held before this call (SwitchPatent has
        ' already set it to the new document). IsSameFam then makes Clear and InitFullText keep
        ' that text instead of showing Loading.
        If meViewParameter IsNot Nothing And vp IsNot Nothing Then
            If vp.Patent.FamId = meViewParameter.Patent.FamId Then
                Dim frt As New FamilyRTFTable
                Dim rtf$ = frt.CreateRTF(meDocId, meFamily, 10, Windows.Forms.SortOrder.Ascending)
                meFullText.SetText(rtf, FullTextType.Family)
                updateFamInfo = True
            End If
        End If
        meImageCount = 0
        meClickHandler = inClickHandler
        meViewParameter = vp
        ' Overwrites any IsSameFam the caller set. Only the family comparison above decides it.
        meViewParameter.IsSameFam = updateFamInfo
        meFullText = inFullText
        meDocId = vp.Patent.DocId
        meMemId = vp.Patent.MemId
        meFamily = inFamily
        ' With bClearFam the caller's dictionary is emptied. The current patent is then added, so
        ' handlers that index meFamily(meDocId) find an entry until FamilyReady replaces the
        ' contents.
        If bClearFam Then
            meFamily.Clear()
        End If
        If Not meFamily.ContainsKey(meDocId) Then
            meFamily.Add(meDocId, vp.Patent)
        End If
        ' The fill-in runs on a background thread so Start returns at once. The lambda captures vp
        ' rather than the field.
        Dim t As New Threading.Thread(Sub() THREAD_Start(vp))
        t.Name = "ViewhandlerStart"
        t.Start()

    End Sub

    Public ReadOnly Property InitDone As Boolean
        Get
            Return meInitDone
        End Get
    End Property

    ''' <summary>
    ''' Order matters here. The caret position in txtPatentInfo is read before Clear empties that
    ''' control and written back after LoadImages returns. Both accesses go through Invoke because
    ''' this code runs off the UI thread. When MayHandle declines, nothing is cleared or loaded and
    ''' InitDone stays False.
    ''' </summary>
    Private Sub THREAD_Start(ByVal vp As ViewParameter)
        Try
            If meClickHandler.MayHandle(500) Then
                Dim selStart% = 0
                If vp.IsSameFam Then
                    'get selection-position, because of MeGlob.Glob1.PatentView is only the same for same fam
                    MeGlob.Glob1.PatentView.txtPatentInfo.Invoke(New Windows.Forms.MethodInvoker(Sub() selStart = MeGlob.Glob1.PatentView.txtPatentInfo.SelectionStart))
                End If
                Clear(vp.IsSameFam)
                InitAvailableValues(vp)
                'start downloadble information
                If VelneZa.Tasks.TaskManager.ActiveTask IsNot Nothing Then LoadTaskInfo()
                LoadInfoFromServer(vp)
                LoadImages(vp.Patent)
                ' LoadImages runs synchronously on this thread, so the PDF check and the caret
                ' restore wait for the figure query to return.
                CheckPDFInfo(vp.Patent)
                If vp.IsSameFam Then
                    'restore position
                    MeGlob.Glob1.PatentView.txtPatentInfo.Invoke(New Windows.Forms.MethodInvoker(Sub() MeGlob.Glob1.PatentView.txtPatentInfo.SelectionStart = selStart))
                End If
                meInitDone = True
            End If
        Catch ex As Exception
            MsgBox("Error in THREAD_Start: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub LoadTaskInfo()
        ' A separate thread keeps the task-item lookup from delaying THREAD_Start.
        Dim t As New System.Threading.Thread(AddressOf TH_LoadTaskInfo)
        t.Name = "PatentView::ViewHandler::TH_LoadTaskInfo"
        t.Start()
    End Sub

    Private Sub TH_LoadTaskInfo()
        ' Task status
        If (VelneZa.User.Login.StartMode <> VelneZa.User.InavStartType.Regular) Then
            Dim taskItm = VelneZa.Tasks.Items.ItemManager.GetPatentUserTaskItem(VelneZa.Tasks.TaskManager.ActiveTask.Id, VelneZa.Projects.ProjectManager.ActiveProject.Id, meDocId)
            DoRaiseEvent(New SetTaskItemStatVal(taskItm), EventType.SetTaskItemStat)
        End If

    End Sub

    ''' <summary>
    ''' Uses the DocId of the current ViewParameter. The section flags travel with the request and
    ''' come back in GotTranslation to decide which sections are replaced.
    ''' </summary>
    Public Sub DownloadTranslation(ByVal targetLng$, getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean, doc As String)
        meTranslation.StartDownloadTranslation(meViewParameter.Patent.DocId, targetLng, getTitle, getAbst, getClm, getDsc, doc)
    End Sub
    ''' <summary>
    ''' On success, each requested and non-empty section replaces the text in meFullText. It is
    ''' tagged with MachineTranslation when the service flags that section as machine translated and
    ''' with an empty tag otherwise. The status event is raised even on failure, carrying ErrMsg and
    ''' Doc.
    ''' </summary>
    Private Sub meTranslation_GotTranslation(docTrans As VelneZa.DocumentTranslation, getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean) Handles meTranslation.GotTranslation
        If docTrans.Status Then
            Dim tMt$ = "", aMt$ = "", cMt$ = "", dMT$ = ""
            If docTrans.IsTitleMt Then tMt = MachineTranslation
            If docTrans.IsAbstractMt Then aMt = MachineTranslation
            If docTrans.IsClaimsMt Then cMt = MachineTranslation
            If docTrans.IsDescriptionMt Then dMT = MachineTranslation
            ' Each LF becomes CR, so a CRLF pair becomes two CRs: "a" & vbCrLf & "b" ends up as
            ' "a" & vbCr & vbCr & "b".
            docTrans.Title = docTrans.Title.Replace(vbLf, vbCr)
            docTrans.Abstract = docTrans.Abstract.Replace(vbLf, vbCr)
            docTrans.Claims = docTrans.Claims.Replace(vbLf, vbCr)
            docTrans.Description = docTrans.Description.Replace(vbLf, vbCr)
            If getTitle AndAlso docTrans.Title.Length > 0 Then meFullText.SetText(docTrans.Title, tMt, FullTextType.Title)
            If getAbst AndAlso docTrans.Abstract.Length > 0 Then meFullText.SetText(docTrans.Abstract, aMt, FullTextType.Abstract)
            If getClm AndAlso docTrans.Claims.Length > 0 Then meFullText.SetText(docTrans.Claims, cMt, FullTextType.Claims)
            If getDsc AndAlso docTrans.Description.Length > 0 Then meFullText.SetText(docTrans.Description, dMT, FullTextType.Description)

            SetFullText(meFullText)

        End If
        DoRaiseEvent(New SetTransStatusValue(docTrans.Status, docTrans.ErrMsg, docTrans.Doc), EventType.SetTransStatus)
    End Sub

#Region "Async image download"

    ''' <summary>
    ''' Resets the image controls and makes vp the current ViewParameter. Any image it already
    ''' carries is shown before the figure query starts.
    ''' </summary>
    Public Sub StartDownloadImages(ByVal vp As ViewParameter)
        ClearControl("picImage")
        ClearControl("prgImg")
        meViewParameter = vp
        If vp.Image IsNot Nothing Then
            SetImageObj(vp.Image, 0, -1, vp.IsImageVailable)
        End If

        meImageDownloadReady = False
        meImageCount = 0
        ' The flags are set before the thread starts, so a caller polling the properties never
        ' sees both False during the download.
        meImageDownloadInProgress = True
        Dim t As New System.Threading.Thread(Sub()
                                                 LoadImages(vp.Patent)
                                                 meImageDownloadInProgress = False
                                                 meImageDownloadReady = True
                                             End Sub)
        t.Start()
    End Sub
    ''' <summary>
    ''' On a background thread, a False result from PDFCreator.GetFileInfo raises SetPdfEnabled(3).
    ''' A True result or an exception leaves the value 1 that Clear raised.
    ''' </summary>
    Private Sub CheckPDFInfo(ByVal pat As VelneZa.SipPatentMember)
        Dim t As New Threading.Thread(Sub() Thread_CheckPDFInfo(pat))
        t.Start()
    End Sub
    Private Sub Thread_CheckPDFInfo(ByVal pat As VelneZa.SipPatentMember)
        Dim d() As Integer = Nothing
        Try
            If Not PDFCreator.GetFileInfo(pat.DocId, pat.CC, pat.DocNo, pat.KD, d) Then
                SetPdfEnabled(3)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Queries all figures of the document from the image server and raises the whole result as one
    ''' SetAllImages event. Errors go to the PatentView progress bar and a message box.
    ''' </summary>
    Private Sub LoadImages(ByVal pat As VelneZa.SipPatentMember)
        Try
            Dim oClient As VelneZa.PatDownload.PatentDownloadClient
            oClient = VelneZa.SimpleInterface.GetImageServer

            ' Get Figures
            Dim DocId As Integer = pat.DocId
            Dim res As VelneZa.PatDownload.AllFiguresQueryResult
            res = oClient.GetFigures(DocId)

            Dim e As New SetAllImagesValue(res)
            DoRaiseEvent(e, EventType.SetAllImages)

        Catch ex As Exception
            MeGlob.Glob1.PatentView.SetProgressBarOnError(ex.Message)
            MsgBox("Error in method LoadImages: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' The wait picture is shown only when vp has no usable image. The same condition is passed as
    ''' the last argument of DownloadComplete.
    ''' </summary>
    Private Sub LoadInfoFromServer(ByVal vp As ViewParameter)


        If Not vp.IsImageVailable Then
            SetImageObj(My.Resources.WaitPicture, 0, -1, False)
        End If

        meDataDownload.DownloadComplete(vp.Patent.DocId, vp.Patent.MemId, "", Not vp.IsImageVailable)

    End Sub

    Public Sub DownloadImage()
        ' Unlike the other download calls, this one takes the DocId from the ViewParameter and not
        ' from meDocId, which can differ after SwitchPatent.
        meDataDownload.DownloadImage(meViewParameter.Patent.DocId, meViewParameter.Patent.MemId)
    End Sub

    ''' <summary>
    ''' Each of these download requests is answered through the matching meDataDownload handler
    ''' below, not through a return value.
    ''' </summary>
    Public Sub LoadFamilyFromServer()
        meDataDownload.DownloadFamDocCmtAddFld(meDocId, meViewParameter.Patent.MemId)

    End Sub
    Public Sub LoadCommentFromServer()
        meDataDownload.DownloadComment(meDocId, meViewParameter.Patent.MemId)
    End Sub
    Public Sub LoadFullTextFromServer(ByVal ftLg$, ByVal loadAvailableLG As Boolean)
        meDataDownload.DownloadFullText(meDocId, meViewParameter.Patent.MemId, ftLg, loadAvailableLG)
    End Sub

    ''' <summary>
    ''' Fills the view from values already in vp, so something is visible before any download
    ''' answers. The download handlers overwrite these values later.
    ''' </summary>
    Private Sub InitAvailableValues(ByVal vp As ViewParameter)
        'set title, abstract
        InitFullText(vp)
        SetFullText(meFullText)

        If vp.Image IsNot Nothing Then SetImageObj(vp.Image, 0, -1, vp.IsImageVailable)
        'set read-not-rel
        SetMemStat(vp.Patent)
        'set docno and leagal state
        SetDocNo("LabelDocNo", vp.Patent)
        'set inventor
        SetListControl("lstInventor", vp.Patent.Inventor)
        SetListControl("lstApplicant", vp.Patent.Applicant)

        SetControlDateText("txtFiled", vp.Patent.Filed)

    End Sub

    ''' <summary>
    ''' Title and abstract come from vp. The other sections show a Loading placeholder until their
    ''' handler runs. The family text is kept for the same family because Start has already written
    ''' the rebuilt table.
    ''' </summary>
    Private Sub InitFullText(ByVal vp As ViewParameter)
        meFullText.SetText(vp.Title, FullTextType.Title)
        meFullText.SetText(vp.Abstract, FullTextType.Abstract)
        meFullText.SetText("Loading . . .", FullTextType.Claims)
        meFullText.SetText("Loading . . .", FullTextType.Description)
        meFullText.SetText("Loading . . .", FullTextType.Comment)
        If Not vp.IsSameFam Then
            meFullText.SetText("Loading . . .", FullTextType.Family)
        End If
    End Sub

#End Region


    ''' <summary>
    ''' excludeFamText is handed on to ClearFullText. The controls reset to "-", except btnFTLG,
    ''' which resets to "N/A", and txtPatentInfo, which is emptied. The PDF state is reset to 1.
    ''' </summary>
    Public Sub Clear(ByVal excludeFamText As Boolean)
        meFullText.ClearFullText(excludeFamText)
        SetPdfEnabled(1)
        ClearControl("pnlDocNoIco")
        ClearControl("LabelDocNo")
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
    ''' Raised only in Regular start mode.
    ''' </summary>
    Private Sub SetMemStat(ByVal p As VelneZa.SipPatentMember)
        If VelneZa.User.Login.StartMode = VelneZa.User.InavStartType.Regular Then
            Dim e As New MemStatValue
            e.IsRead = p.IsRead
            e.IsNotRel = p.IsNotRel
            DoRaiseEvent(e, EventType.MemStat)
        End If
    End Sub

    Public ReadOnly Property ImageDownloadReady As Boolean
        Get
            Return meImageDownloadReady
        End Get
    End Property

    Public ReadOnly Property ImageDownloadInProgress As Boolean
        Get
            Return meImageDownloadInProgress
        End Get
    End Property

    ''' <summary>
    ''' force True raises the family table even when its section is collapsed.
    ''' </summary>
    Private Sub meDataDownload_CompleteDownloadReady() Handles meDataDownload.CompleteDownloadReady
        Me.UpdateFamilyTable(LastSortCol, LastSortDirection, True)

    End Sub

    ''' <summary>
    ''' Builds the language choices: codes from all text types are upper-cased and deduplicated in
    ''' enumeration order. Id 1 is "Auto" and the codes follow from id 2. The requested language,
    ''' compared case-insensitively, is preselected, otherwise Auto. Example: lists ["en","de"] and
    ''' ["EN","fr"] with "de" requested give 1 Auto, 2 EN, 3 DE, 4 FR, with 3 selected.
    ''' </summary>
    Private Sub meDataDownload_FullTextLGReady(lgList As Dictionary(Of VelneZa.DocDataDownload.TextType, List(Of String)), requestedLng As String) Handles meDataDownload.FullTextLGReady
        If meIsCancelled Then Exit Sub
        Try
            Dim lngCodeLst As New List(Of String)
            Dim avLngLst As New Dictionary(Of Long, String)
            Dim defLngId As Long = 1
            For Each l As List(Of String) In lgList.Values
                For Each n As String In l
                    If Not lngCodeLst.Contains(n.ToUpper) Then lngCodeLst.Add(n.ToUpper)
                Next
            Next
            avLngLst.Add(1, "Auto")
            Dim counter As Integer = 1
            For Each lngDsp As String In lngCodeLst
                counter += 1
                If lngDsp.ToLower = requestedLng.ToLower Then defLngId = counter
                avLngLst.Add(counter, lngDsp)
            Next
            ClearControl("N/A", "btnFTLG")
            SetListControl("btnFTLG", avLngLst, defLngId)

        Catch ex As Exception
            MsgBox("Error in handler meDataDownload.FullTextLGReady: " + ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub
    'async load of family from server is ready.
    Private Sub meDataDownload_FamilyReady(patLst As System.Collections.Generic.Dictionary(Of Long, VelneZa.SipPatentMember), updateRtf As Boolean) Handles meDataDownload.FamilyReady
        If meIsCancelled Then Exit Sub
        Try
            ' The current document's legal status is saved before the dictionary is emptied and
            ' copied onto the incoming entry with the same DocId when it is above -1. When the
            ' document was not in the family, legalStat keeps the default value of LSType.
            Dim legalStat As VelneZa.LSType = Nothing


            Dim hasLink As Boolean = False
            'reset familly if needed
            If meFamily.ContainsKey(meDocId) Then
                legalStat = meFamily(meDocId).LegalStatus
            End If
            ' Clears the caller's dictionary in place and refills it from patLst. hasLink is True
            ' if any member has document links.
            meFamily.Clear()
            For Each p In patLst.Values
                If p.HasDocLinks Then hasLink = True
                If p.DocId = meDocId Then SetMemStat(p)
                If p.DocId = meDocId And legalStat > -1 Then
                    p.LegalStatus = legalStat
                End If
                meFamily.Add(p.DocId, p)
            Next

            DoRaiseEvent(New SetHasLinkVal(hasLink), EventType.SetHasLink)

            SetDocNoIco()
            ' Not forced, so the rebuilt table is shown only while the family section is expanded.
            If updateRtf Then Me.UpdateFamilyTable(LastSortCol, LastSortDirection)
        Catch ex As Exception
            MsgBox("Error in handler meDataDownload.FamilyReady: " + ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Walks every comment of every family member and looks its StatId up in that member's status
    ''' list. Comments with no matching status are skipped. It keeps the highest Value with its icon
    ''' and text, and ties keep the first. Example: values 2, 5, 5 give the first 5's icon. With no
    ''' match, the results are Long.MinValue, Nothing and "". On an exception the out values are
    ''' left untouched.
    ''' </summary>
    Private Sub GetMaxDocCmtVal(ByVal patLst As Generic.Dictionary(Of Long, VelneZa.SipPatentMember), ByRef outMaxVal As Long, ByRef outIco As Image, ByRef outText As String)
        Try
            Dim mVal As Long = Long.MinValue
            Dim mIco As Image = Nothing
            Dim mTxt As String = ""
            For Each p As VelneZa.SipPatentMember In patLst.Values
                For Each c As VelneZa.DocumentComment In p.DocCmtCmtList.Values
                    If p.DocCmtStatList.ContainsKey(c.StatId) Then
                        Dim d As VelneZa.DocCmtStatus = p.DocCmtStatList(c.StatId)
                        If d.Value > mVal Then
                            mVal = d.Value
                            mIco = d.Icon
                            mTxt = d.Text
                        End If
                    End If

                Next

            Next
            outMaxVal = mVal
            outText = mTxt
            outIco = mIco


        Catch ex As Exception
            MsgBox("Error in method GetMaxDocCmtVal: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' These overloads default to ascending order and no forcing.
    ''' </summary>
    Public Sub UpdateFamilyTable(ByVal sortId As Integer)
        UpdateFamilyTable(sortId, Windows.Forms.SortOrder.Ascending)
    End Sub
    Public Sub UpdateFamilyTable(ByVal sortId As Integer, ByVal order As Windows.Forms.SortOrder)
        UpdateFamilyTable(sortId, order, False)
    End Sub
    ''' <summary>
    ''' The RTF is always rebuilt into meFullText, but the view is told only when the family section
    ''' is expanded or force is set. Nothing happens before Start has supplied a family.
    ''' </summary>
    Public Sub UpdateFamilyTable(ByVal sortId As Integer, ByVal order As Windows.Forms.SortOrder, ByVal force As Boolean)
        Try
            If meFamily Is Nothing Then Exit Sub
            Dim frt As New FamilyRTFTable
            Dim rtf$ = frt.CreateRTF(meDocId, meFamily, sortId, order)
            meFullText.SetText(rtf, FullTextType.Family)
            If meFullText.GetExpanded(FullTextType.Family) Or force Then
                SetFullText(meFullText)
            End If
        Catch ex As Exception
            MsgBox("Error in method UpdateFamilyTable: " + ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub meDataDownload_ImageReady(ByVal imgChangeEventValue As ImageChangeValue) Handles meDataDownload.ImageReady
        If meIsCancelled Then Exit Sub
        ' The event's not-available flag is inverted into the availability argument of
        ' SetImageObj.
        SetImageObj(imgChangeEventValue.ImageObject, 0, -1, Not imgChangeEventValue.bIsPictureNotAvailable)
    End Sub
    Private Sub meDataDownload_AppInvIpcReady(ByVal appLst As System.Collections.Generic.Dictionary(Of Long, String), ByVal invLst As System.Collections.Generic.Dictionary(Of Long, String), ByVal ipcLst As System.Collections.Generic.Dictionary(Of Long, VelneZa.DocDataDownload.IPCValue.ClassificationValue)) Handles meDataDownload.AppInvIpcReady
        If Not meIsCancelled Then
            Try
                ' Each list is cleared and then refilled. IPC and CPC entries are sorted out by
                ' SetIPCCPCList.
                ClearControl("lstIpc")
                ClearControl("lstApplicant")
                ClearControl("lstInventor")
                SetListControl("lstApplicant", appLst)
                SetListControl("lstInventor", invLst)
                SetIPCCPCList(ipcLst)

            Catch ex As Exception
                MsgBox("Error in handler meDataDownload.AppInvIpcReady: " + ex.Message, MsgBoxStyle.Critical)
            End Try
        End If
    End Sub

    Private Sub meDataDownload_BiblioReady(c As VelneZa.DocDataDownload.BiblioValue) Handles meDataDownload.BiblioReady
        If Not meIsCancelled Then
            Try
                ' Updates the current document's family entry in place, so later family tables and
                ' doc-number events use the new dates and legal state. The result is ignored when
                ' meDocId is not in the family.
                If meFamily.ContainsKey(meDocId) Then
                    Dim p As VelneZa.SipPatentMember = meFamily(meDocId)

                    p.Filed = c.Filed
                    p.Published = c.Published
                    p.LegalStatus = c.LegalState
                    SetDocNo("LabelDocNo", p)
                    SetControlDateText("txtFiled", p.Filed)
                    SetControlDateText("txtPublished", p.Published)
                    SetOpposition(p.Opposition)

                End If
            Catch ex As Exception
                MsgBox("Error in handler meDataDownload.BiblioReady: " + ex.Message, MsgBoxStyle.Critical)
            End Try
        End If
    End Sub
    Private Sub meDataDownload_CommentReady(ByVal c As VelneZa.DocDataDownload.CommentValue, ByVal updateRtf As Boolean) Handles meDataDownload.CommentReady
        If Not meIsCancelled Then
            Try
                ' The comment is always stored. It is pushed to the view only when updateRtf is
                ' set and the comment section is expanded.
                meFullText.SetText(c.Comment, FullTextType.Comment)
                If updateRtf AndAlso meFullText.GetExpanded(FullTextType.Comment) Then SetFullText(meFullText)

            Catch ex As Exception
                MsgBox("Error in handler meDataDownload.CommentReady: " + ex.Message, MsgBoxStyle.Critical)
            End Try
        End If
    End Sub

    Private Sub meDataDownload_FullTextReady(titleValue As VelneZa.DocDataDownload.FullTextValue, abstractValue As VelneZa.DocDataDownload.FullTextValue, claimsValue As VelneZa.DocDataDownload.FullTextValue, descriptValue As VelneZa.DocDataDownload.FullTextValue, updateRtf As Boolean) Handles meDataDownload.FullTextReady
        If Not meIsCancelled Then
            Try
                Dim inTtl$ = ""
                Dim inTtlLg$ = ""
                Dim inAbs$ = ""
                Dim inAbsLg$ = ""
                Dim inClm$ = ""
                Dim inClmLg$ = ""
                Dim inDsc$ = ""
                Dim inDscLg$ = ""
                ' All four sections are blanked first, so a section whose value is Nothing ends
                ' empty instead of keeping the Loading placeholder.
                meFullText.SetText("", FullTextType.Title)
                meFullText.SetLG("", FullTextType.Title)
                meFullText.SetText("", FullTextType.Abstract)
                meFullText.SetLG("", FullTextType.Abstract)
                meFullText.SetText("", FullTextType.Claims)
                meFullText.SetLG("", FullTextType.Claims)
                meFullText.SetText("", FullTextType.Description)
                meFullText.SetLG("", FullTextType.Description)
                If titleValue IsNot Nothing Then
                    meFullText.SetText(titleValue.Text, FullTextType.Title)
                    meFullText.SetLG(titleValue.Lg, FullTextType.Title)
                    inTtl = titleValue.Text
                    inTtlLg = titleValue.Lg
                End If
                If abstractValue IsNot Nothing Then
                    ' Origin label: country, number and kind joined with spaces, trimmed and
                    ' upper-cased. It is emptied when it equals the current document's FullName
                    ' (case-sensitive), and MachineTranslation replaces it when IsMt. Example:
                    ' "ep", "1234567", "a1" give "EP 1234567 A1", which shows nothing if that is
                    ' FullName. All three empty give "".
                    Dim orgCI$ = (abstractValue.OrgCC + " " + abstractValue.OrgDocNO + " " + abstractValue.OrgKD).Trim.ToUpper
                    Dim currCI$ = IIf(meFamily(meDocId).FullName.Equals(orgCI), "", orgCI).ToString
                    If abstractValue.IsMt Then currCI = MachineTranslation
                    meFullText.SetText(abstractValue.Text, currCI, FullTextType.Abstract)
                    meFullText.SetLG(abstractValue.Lg, FullTextType.Abstract)
                    inAbs = abstractValue.Text
                    inAbsLg = abstractValue.Lg
                End If
                If claimsValue IsNot Nothing Then
                    Dim orgCI$ = (claimsValue.OrgCC + " " + claimsValue.OrgDocNO + " " + claimsValue.OrgKD).Trim.ToUpper
                    Dim currCI$ = IIf(meFamily(meDocId).FullName.Equals(orgCI), "", orgCI).ToString
                    If claimsValue.IsMt Then currCI = MachineTranslation
                    meFullText.SetText(claimsValue.Text, currCI, FullTextType.Claims)
                    meFullText.SetLG(claimsValue.Lg, FullTextType.Claims)
                    inClm = claimsValue.Text
                    inClmLg = claimsValue.Lg
                End If
                If descriptValue IsNot Nothing Then
                    Dim orgCI$ = (descriptValue.OrgCC + " " + descriptValue.OrgDocNO + " " + descriptValue.OrgKD).Trim.ToUpper
                    Dim currCI$ = IIf(meFamily(meDocId).FullName.Equals(orgCI), "", orgCI).ToString
                    If descriptValue.IsMt Then currCI = MachineTranslation
                    meFullText.SetText(descriptValue.Text, currCI, FullTextType.Description)
                    meFullText.SetLG(descriptValue.Lg, FullTextType.Description)
                    inDsc = descriptValue.Text
                    inDscLg = descriptValue.Lg
                End If
                ' Empty languages default to "EN" for the keyword component. It receives "" for
                ' any section that did not arrive.
                If String.IsNullOrEmpty(inTtlLg) Then
                    inTtlLg = "EN"
                End If
                If String.IsNullOrEmpty(inAbsLg) Then
                    inAbsLg = "EN"
                End If
                If String.IsNullOrEmpty(inClmLg) Then
                    inClmLg = "EN"
                End If
                If String.IsNullOrEmpty(inDscLg) Then
                    inDscLg = "EN"
                End If
                KeyWords.KeyWords_Itf.SetText(inTtlLg, inTtl, inAbsLg, inAbs, inClmLg, inClm, inDscLg, inDsc)

                If updateRtf Then SetFullText(meFullText)
            Catch ex As Exception
                MsgBox("Error in handler meDataDownload.FullTextReady: " + ex.Message, MsgBoxStyle.Critical)
            End Try
        End If


    End Sub

    ''' <summary>
    ''' mVal stays -1 only if GetMaxDocCmtVal failed. Otherwise it is the highest status value or
    ''' Long.MinValue, and both branches raise the same event.
    ''' </summary>
    Public Sub SetDocNoIco()
        Dim mVal As Long = -1
        Dim mIco As Image = Nothing
        Dim mTxt As String = ""
        Try
            GetMaxDocCmtVal(meFamily, mVal, mIco, mTxt)
            If mIco Is Nothing Then
                DoRaiseEvent(New DocNoIcoValue(mVal, mIco, mTxt), EventType.DocNoIco)
            Else

                DoRaiseEvent(New DocNoIcoValue(mVal, mIco, mTxt), EventType.DocNoIco)
            End If
        Catch ex As Exception
            MsgBox("Error in method SetDocNoIco: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub SetPdfEnabled(ByVal act As Integer)
        DoRaiseEvent(New SetPDFValue(act), EventType.SetPDFEnabled)
    End Sub

    Private Sub SetActImage(ByVal pos As Integer)
        DoRaiseEvent(New ImageChangeValue(pos), EventType.ActImage)
    End Sub
    Private Sub SetProg(ByVal val As Integer, ByVal max As Integer, ByVal isFailedOrCancelled As Boolean)
        DoRaiseEvent(New ProgressValue(val, max, isFailedOrCancelled), EventType.Progress)
    End Sub

    Private Sub SetImageAvailable(ByVal isAvailable As Boolean)
        DoRaiseEvent(New ImageAvailableValue(isAvailable), EventType.ImageAvailable)
    End Sub
    Private Sub SetImageAsync(ByVal img() As Byte, ByVal page As Integer, ByVal pageCount As Integer, ByVal bPictureNotAvailable As Boolean)
        ' The event is raised from a new thread, so the caller does not wait for the listener.
        Dim t As New System.Threading.Thread(Sub() SetImageByte(img, page, pageCount, bPictureNotAvailable))
        t.Start()
    End Sub

    Private Sub SetImageObj(ByVal img As Image, ByVal page As Integer, ByVal pageCount As Integer, ByVal bImageAvailable As Boolean)
        DoRaiseEvent(New ImageChangeValue(img, page, pageCount, bImageAvailable), EventType.SetImage)
    End Sub

    Private Sub SetImageByte(ByVal img() As Byte, ByVal page As Integer, ByVal pageCount As Integer, ByVal bPictureNotAvailable As Boolean)
        DoRaiseEvent(New ImageChangeValue(img, page, pageCount, bPictureNotAvailable), EventType.SetImage)
    End Sub

    Private Sub SetOpposition(ByVal oppDate As Date)
        Try
            ' A default Date converts to 0 and any date on or before the OLE Automation base date
            ' to at most 0, and these show "-". Past dates show the Elapsed text, and future dates
            ' show in red.
            If oppDate.ToOADate > 0 Then
                If oppDate < Date.Now Then
                    SetControlText("txtOpposition", LngSelect.ExtendedInterface.Elapsed)
                Else
                    SetControlDateText("txtOpposition", oppDate, Color.Red)
                End If
            Else
                SetControlText("txtOpposition", "-")
            End If

        Catch ex As Exception
            MsgBox("Error in method SetOpposition: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub SetFullText(ByVal inFullText As FullTextInfo)
        DoRaiseEvent(New FullTextChangeValue(inFullText), EventType.FullText)
    End Sub
    Private Sub SetDocNo(ByVal inControl As String, ByVal inPat As VelneZa.SipPatentMember)
        ' The status name is blanked when the status is NotSet. The event still carries the raw
        ' status and its colour.
        Dim stat$ = inPat.LegalStatusName
        If inPat.LegalStatus = VelneZa.LSType.NotSet Then stat = ""
        DoRaiseEvent(New DocNoValue(inControl, inPat.FullName, stat, inPat.LegalStatusColor, inPat.LegalStatus, inPat.DocId), EventType.DocNo)
    End Sub

    Private Sub SetIPCCPCList(ByVal lst As System.Collections.Generic.Dictionary(Of Long, VelneZa.DocDataDownload.IPCValue.ClassificationValue))
        Try
            Dim ipcList As New List(Of IPCSelect.IPCItem)
            Dim cpcList As New List(Of IPCSelect.IPCItem)
            Dim ids As New List(Of Integer)
            ' Keys are narrowed to Integer, and a key outside Integer range throws and is reported
            ' by the catch. All ids are resolved in one GetItemsById call.
            For Each l As Long In lst.Keys
                Dim id As Integer = CInt(l)

                ids.Add(id)
            Next
            Dim itms = IPCSelect.IPCList.GetItemsById(ids.ToArray)
            For Each l As Long In lst.Keys
                Dim id As Integer = CInt(l)
                Dim itm As IPCSelect.IPCItem = Nothing
                ' Ids unknown to the catalogue are dropped. An item goes into a list only when
                ' both the catalogue item and the downloaded classification carry that flag, so
                ' one item can land in both lists.
                If itms.TryGetValue(id, itm) Then

                    If (itm.Type And IPCSelect.IPCItemType.CPC) = IPCSelect.IPCItemType.CPC And (lst(id).Type And VelneZa.DocDataDownload.IPCValue.ClassificationType.CPC) = VelneZa.DocDataDownload.IPCValue.ClassificationType.CPC Then
                        cpcList.Add(itm)
                    End If
                    If (itm.Type And IPCSelect.IPCItemType.IPC) = IPCSelect.IPCItemType.IPC And (lst(id).Type And VelneZa.DocDataDownload.IPCValue.ClassificationType.IPC) = VelneZa.DocDataDownload.IPCValue.ClassificationType.IPC Then
                        ipcList.Add(itm)
                    End If
                End If
            Next
            SetIPCCPCItems(ipcList.ToArray, "lstIpc")
            SetIPCCPCItems(cpcList.ToArray, "lstCpc")

        Catch ex As Exception
            MsgBox("Error in method SetIPCCPCList: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub SetIPCCPCItems(ByVal itms() As IPCSelect.IPCItem, ByVal ctrlName As String)
        ' An empty list shows "-" instead of raising a list event.
        If itms.Length = 0 Then
            SetControlText(ctrlName, "-")
            Exit Sub
        End If

        Dim ipcLst As New Dictionary(Of Long, String)

        Dim sorter As New IPCSelect.IPCItemSorter
        Dim firstId As Long = 0
        sorter.SortIPCList(itms)
        ' Entries are keyed by item Id with the short name, and the first item after sorting is
        ' the preselection.
        For Each itm As IPCSelect.IPCItem In itms
            ipcLst.Add(itm.Id, itm.GetShortName)
            If firstId = 0 Then firstId = itm.Id
        Next
        If Not meIsCancelled Then SetListControl(ctrlName, ipcLst, firstId)
    End Sub
    ''' <summary>
    ''' Keeps the previous selection by text: the current text is read through a GetText event and
    ''' matched against the values. With no match, or an empty text, the first key is chosen.
    ''' Example: text "B" with {5:"A", 7:"B"} selects 7, while text "" selects 5.
    ''' </summary>
    Private Sub SetListControl(ByVal inControl As String, ByVal lst As Dictionary(Of Long, String))
        Try
            'old sel item
            Dim selId As Long = -1
            Dim selTxt$ = GetControlText(inControl)
            For Each itm As KeyValuePair(Of Long, String) In lst
                If selId = -1 Then selId = itm.Key
                If selTxt.Length <= 0 Then Exit For
                If selTxt.Equals(itm.Value) Then
                    selId = itm.Key
                    Exit For
                End If
            Next

            SetListControl(inControl, lst, selId)
        Catch ex As Exception
            MsgBox("Error in method SetListControl: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub SetListControl(ByVal inControl As String, ByVal lst As Dictionary(Of Long, String), ByVal selItm As Long)
        ' An empty list raises nothing, so the control keeps whatever it showed.
        If lst.Count > 0 Then
            Dim e As New ListAddValue(inControl, lst, selItm)
            DoRaiseEvent(e, EventType.List)
        End If
    End Sub

    Private Sub SetListControl(ByVal inControl As String, ByVal inText As String)
        Dim e As New ListAddValue(inControl)
        ' A single-text list uses the key -1.
        e.Add(-1, inText)
        DoRaiseEvent(e, EventType.List)
    End Sub
    ''' <summary>
    ''' Returns whatever Text holds after the synchronous event, so the answer depends on the
    ''' listener writing into ev. After Cancel no event is raised and the initial value comes back.
    ''' </summary>
    Private Function GetControlText(ByVal inControl As String) As String
        Dim ev As New TextChangeValue("", inControl)
        DoRaiseEvent(ev, EventType.GetText)
        Return ev.Text

    End Function
    Private Sub SetControlDateText(ByVal inControl As String, ByVal inDate As Date)
        SetControlDateText(inControl, inDate, Color.Black)
    End Sub

    Private Sub SetControlDateText(ByVal inControl As String, ByVal inDate As Date, ByVal inColor As Color)
        ' Dates are shown as four-digit year, month and day joined by hyphens.
        SetControlText(inControl, inDate.ToString("yyyy-MM-dd"), inColor)
    End Sub

    Private Sub SetControlText(ByVal inControl As String, ByVal inText As String)
        SetControlText(inControl, inText, Color.Black)
    End Sub

    Private Sub SetControlText(ByVal inControl As String, ByVal inText As String, ByVal inColor As Color)
        Dim e As New TextChangeValue(inText, inControl, inColor)
        DoRaiseEvent(e, EventType.TextChange)
    End Sub
    Private Sub ClearControl(ByVal inControl As String)
        ' Clearing without a text shows "-".
        ClearControl("-", inControl)
    End Sub
    Private Sub ClearControl(ByVal inText As String, ByVal inControl As String)
        DoRaiseEvent(New TextChangeValue(inText, inControl), EventType.Clear)
    End Sub

    Public Sub CancelAsync()
        ' Cancel runs on its own thread so the caller does not wait for the translation to stop.
        Dim t As New Threading.Thread(AddressOf Cancel)
        t.Start()
    End Sub

    Public Sub Cancel()
        ' The flag is set before the translation is cancelled, so later events stay suppressed
        ' even if that cancel throws.
        meIsCancelled = True
        Try
            meTranslation.Cancel()
        Catch ex As Exception
            MsgBox("Error in method ViewHandler.Cancel: " + ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' Every event passes through here. Listeners run synchronously on the raising thread, often a
    ''' worker thread started in this class, and their exceptions are caught and shown here.
    ''' </summary>
    Private Sub DoRaiseEvent(ByVal v As EventValue, ByVal t As EventType)
        Try
            If Not meIsCancelled Then
                RaiseEvent ViewEvent(Me, v, t)
            End If
        Catch ex As Exception
            MsgBox("Error in method ViewHandler.DoRaiseEvent: " + ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
End Class
