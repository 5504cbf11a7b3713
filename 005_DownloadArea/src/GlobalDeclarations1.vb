' Holds the download area's shared state: the main overview form, the search, server and drag-drop
' managers, and the child windows, which are created on first use (patent view, big-figure viewer,
' comment history, result-set overview, link browser). Initialize builds the core objects and then
' runs InitOtherComponent on the overview form's thread. Events from the patent view, comment
' history, result-set overview and link browser are handled here and passed on to the other open
' windows so they stay in step. One ViewHandler, replaced with a new numbered one whenever the
' shown document is reloaded, drives loading for the patent view or the big-figure window.
' Read-status changes go to ServerMemStat and the overview form, and are then uploaded.
Imports VelneZa
Imports VelneZa.PatentDat
Imports VelneZa.Evaluation
Imports VelneZa.User
Imports VelneZa.DocAdditionalFieldData
Imports VelneZa.DocAdditionalFieldDefinition
Imports System.Diagnostics.Process
Imports SIPServerTreeWPF
Imports SearchArea
Imports IPCSelect
Imports DocumentLinkBrowser
Imports INavOptions

Public Class GlobalDeclarations1

    ''' <summary>
    ''' Created first in Initialize because its window handle is the target for InitOtherComponent;
    ''' most handlers below push status updates into it.
    ''' </summary>
    Public FormOverView As FormMainOverView

    ''' <summary>
    ''' Stays Nothing until the PatentView property is first read; PatentViewVisible reads this
    ''' field directly so that checking visibility never creates the form.
    ''' </summary>
    Private WithEvents m_PatentView As FormPatentView = Nothing
    Public WithEvents m_DocCommentHistoryView As FormAllCommentHistory = Nothing
    Public WithEvents m_FormResultSetOverview As SearchArea.FormResultSetOverview
    Public WithEvents m_DocLinkBrowser As FormDocumentLinkBrowser

    Public Search As SearchManager
    Public Server As ServerCommunicator
    Public DragDrop As DragDropManager
    Public NoPictureImage As Image

    Public PubSgtPool As ServerTree_Itf
    Public SemanticSrch As FormSemantikSearch

    Public FrmAnalyse As DownloadArea.Forms.FormAnalyse
    Public Analyse As ChartCreator.ChartCreator_Itf

    Public FrmExcelExport As FormExcelExport
    Public FrmWordExport As WordExport.FormWordExport

    ''' <summary>
    ''' Collects read-status changes per member ID; SetMemStat writes into it and then starts an
    ''' asynchronous upload.
    ''' </summary>
    Public WithEvents ServerMemStat As VelneZa.ServerMemStat = Nothing
    ''' <summary>
    ''' Inside this class the name Process resolves to this field, so the Process.UpdateSelPatent
    ''' call in the task-status handler goes through this instance.
    ''' </summary>
    Public Process As New Process()

    Public PdfImage As Image = CType(My.Resources.PDF_20.Clone(), Image)
    Public DocLnkImage As Image = CType(My.Resources.File_20.Clone(), Image)
    Public DocLnkImageLight As Image = CType(My.Resources.File_Light_20.Clone(), Image)

    ''' <summary>
    ''' Exposed read-only through FIRST_RES_CNT; nothing in this class changes it from 50.
    ''' </summary>
    Private firstResultCount As Long = 50
    ''' <summary>
    ''' Cache of status images keyed by LSType, filled on demand by GetLSImage and guarded by
    ''' mLsPicLock.
    ''' </summary>
    Private mLsImgLst As New Dictionary(Of LSType, Image)

    Private meServerOptions As ServerUserOptions = Nothing
    Private meOptions As INavOptions.ExtendedInterface = Nothing
    Private meFormBigFig As FormBigFigure = Nothing

    ''' <summary>
    ''' Serialises GetLSImage so that two callers cannot both miss the same key and both call Add,
    ''' which would throw on the duplicate key.
    ''' </summary>
    Private mLsPicLock As Object = New Object()

    ''' <summary>
    ''' Raised by one in CreateNewHandler before each new ViewHandler is built, so the first handler
    ''' gets 1, the next 2, and so on.
    ''' </summary>
    Public ViewHandlerID As Integer = 0
    Public ViewHandler As ViewHandler = Nothing

    ''' <summary>
    ''' Needs a logged-in user, because Login.ActiveUser.Id is read here. FormOverView must exist
    ''' before its handle is used, and Search must exist before InitOtherComponent calls
    ''' InitSearchObject.
    ''' </summary>
    Public Sub Initialize()
        FormOverView = New FormMainOverView()
        Server = New ServerCommunicator()
        Search = New SearchManager()
        DragDrop = New DragDropManager()
        Me.m_DocLinkBrowser = FormDocumentLinkBrowser.GetInstance(VelneZa.User.Login.ActiveUser.Id, ServerUserOptions.UserOptions)
        Me.ServerMemStat = New VelneZa.ServerMemStat()

        GlobalSearch.GlobalSearch_Itf.Instance.Init(VelneZa.User.Login.ActiveUser.Id)

        ' Control.Invoke needs a window handle, so the handle is forced before the call; Invoke
        ' then runs InitOtherComponent on the form's thread and waits for it to finish.
        FormOverView.CreateHandle()
        FormOverView.Invoke(Sub()
                                InitOtherComponent()
                            End Sub)

        ' Attaches to a shared event, so the history window opens whichever dialog instance raises
        ' it.
        AddHandler SearchArea.SearchAreaDialog.ShowSearchHistory, AddressOf ShowSearchHistory

    End Sub
    ''' <summary>
    ''' Search objects are initialised before the server tree is attached to them. ServerOptions is
    ''' set explicitly, and the link browser is fetched again with that value.
    ''' </summary>
    Private Sub InitOtherComponent()
        Search.InitSearchObject()
        PubSgtPool = SIPServerTreeWPF.ServerTree_Itf.Instance
        Search.SearchObject.ServerTreeList = PubSgtPool
        ServerOptions = ServerUserOptions.UserOptions
        Me.m_DocLinkBrowser = FormDocumentLinkBrowser.GetInstance(VelneZa.User.Login.ActiveUser.Id, ServerOptions)
    End Sub
    Public ReadOnly Property FIRST_RES_CNT() As Long
        Get
            Return firstResultCount
        End Get
    End Property
    ''' <summary>
    ''' Fills the cache lazily. The first call with GRANTED stores RS_Granted_20, and later calls
    ''' return that same stored object. NotSet and any unlisted value fall back to the NotSpecified
    ''' image, each under its own key.
    ''' </summary>
    Public Function GetLSImage(ByVal ls As LSType) As Image
        SyncLock mLsPicLock
            If Not mLsImgLst.ContainsKey(ls) Then
                Select Case ls
                    Case LSType.NotSpecified
                        mLsImgLst.Add(ls, My.Resources.RS_NotSpec_20)
                    Case LSType.GRANTED
                        mLsImgLst.Add(ls, My.Resources.RS_Granted_20)
                    Case LSType.PUBLISHED
                        mLsImgLst.Add(ls, My.Resources.RS_Published_20)
                    Case LSType.Utility
                        mLsImgLst.Add(ls, My.Resources.RS_Utility_20)
                    Case LSType.DEAD
                        mLsImgLst.Add(ls, My.Resources.RS_Dead_20)
                    Case LSType.NotSet
                        mLsImgLst.Add(ls, My.Resources.RS_NotSpec_20)
                    Case Else
                        mLsImgLst.Add(ls, My.Resources.RS_NotSpec_20)
                End Select
            End If
            Return mLsImgLst(ls)
        End SyncLock
    End Function
    ''' <summary>
    ''' Paints the image onto a new bitmap of the same width and height over a white background, so
    ''' transparent areas come out white. The Graphics object is disposed by Using; the returned
    ''' bitmap belongs to the caller.
    ''' </summary>
    Public Function CreateBmp(ByVal img As Image) As Image
        Dim bmp As New Bitmap(img.Width, img.Height)
        Using gr As Graphics = Graphics.FromImage(bmp)
            gr.Clear(Color.White)
            gr.DrawImage(img, 0, 0)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Falls back to ServerUserOptions.UserOptions whenever the field is Nothing, including after
    ''' Nothing has been assigned.
    ''' </summary>
    Public Property ServerOptions() As ServerUserOptions
        Get
            If meServerOptions Is Nothing Then
                meServerOptions = ServerUserOptions.UserOptions
            End If
            Return meServerOptions
        End Get
        Set(ByVal value As ServerUserOptions)
            meServerOptions = value
        End Set
    End Property

    ''' <summary>
    ''' Reading this property creates the form on first access, which also hooks its events through
    ''' the WithEvents field.
    ''' </summary>
    Public ReadOnly Property PatentView() As FormPatentView
        Get
            If m_PatentView Is Nothing Then
                m_PatentView = New FormPatentView()
            End If
            Return m_PatentView
        End Get
    End Property

    ''' <summary>
    ''' Takes the shared FormAllCommentHistory instance on first access; storing it in the
    ''' WithEvents field connects its AddFldChanged, FamCommentChanged and DocCmtStatChanged events
    ''' to the handlers below.
    ''' </summary>
    Public ReadOnly Property DocCommentHistoryView() As FormAllCommentHistory
        Get
            If m_DocCommentHistoryView Is Nothing Then
                m_DocCommentHistoryView = FormAllCommentHistory.Instance
            End If
            Return m_DocCommentHistoryView
        End Get
    End Property
    Public ReadOnly Property FormBigFig() As FormBigFigure
        Get
            If meFormBigFig Is Nothing Then
                meFormBigFig = New FormBigFigure()
            End If
            Return meFormBigFig
        End Get
    End Property
    ''' <summary>
    ''' Reports False when the form was never created, without creating it.
    ''' </summary>
    Public ReadOnly Property PatentViewVisible() As Boolean
        Get
            If m_PatentView Is Nothing Then
                Return False
            Else
                Return m_PatentView.Visible
            End If
        End Get
    End Property
    ''' <summary>
    ''' Closes only when the form is visible; a hidden form is left as it is.
    ''' </summary>
    Public Sub CloseFormView()
        If PatentViewVisible Then
            PatentView.Close()
        End If
    End Sub
    Public ReadOnly Property FormBigFigVisible() As Boolean
        Get
            If meFormBigFig Is Nothing Then
                Return False
            Else
                Return meFormBigFig.Visible
            End If
        End Get
    End Property
    Public Sub CloseBigFig()
        If FormBigFigVisible Then
            FormBigFig.Close()
        End If
    End Sub

    Public Sub CloseFormResultSetOverview()
        If Not m_FormResultSetOverview Is Nothing Then
            m_FormResultSetOverview.Close()

        End If
    End Sub
    ''' <summary>
    ''' Reading PatentView.Visible here creates the form if it does not exist yet. A visible form is
    ''' just brought to the front. Otherwise its handle is forced so that Invoke can show it, and
    ''' UpdateView then loads the current document into it.
    ''' </summary>
    Public Sub ShowPatView()
        If MeGlob.Glob1.PatentView.Visible Then
            PatentView.Invoke(Sub()
                                  PatentView.BringToFront()
                              End Sub)
            Return
        Else
            Glob1.PatentView.CreateHandle()
            Glob1.PatentView.Invoke(New MethodInvoker(Sub() Glob1.PatentView.Show()))
            UpdateView()
        End If
    End Sub
    ''' <summary>
    ''' Shows the viewer if needed, then loads the images of the given control starting at actPos.
    ''' </summary>
    Public Sub OpenBigFig(ByVal actPos As Integer, ByVal imgList As Common.Controls.MultipageImage)
        If Not MeGlob.Glob1.FormBigFigVisible Then
            FormBigFig.Show()
        End If
        FormBigFig.LoadImages_ByDoubleClick(imgList, actPos)
    End Sub
    ''' <summary>
    ''' If UpdateView finds a current ViewParameter, the ViewHandler takes over the image download.
    ''' Only when it returns False are the images for docid loaded on a separate thread.
    ''' </summary>
    Public Sub ShowBigFig(ByVal docid As Integer)
        FormBigFig.Show()
        Dim doThread As Boolean = Not UpdateView()
        If doThread Then
            Dim thrBig As New System.Threading.Thread(Sub() FormBigFig.LoadImages(docid))
            thrBig.Start()
        End If
    End Sub
    ''' <summary>
    ''' Makes sure a handler exists, then replays its current ViewParameter through UpdateView(vp).
    ''' Returns True only when such a parameter existed and was used.
    ''' </summary>
    Private Function UpdateView() As Boolean
        If Glob1.ViewHandler Is Nothing Then
            Glob1.CreateNewHandler()
        End If
        If Not Glob1.ViewHandler Is Nothing AndAlso Not Glob1.ViewHandler.ViewParameter Is Nothing Then
            UpdateView(Glob1.ViewHandler.ViewParameter)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Fills the open forms first, then restarts loading. The patent view takes precedence: it gets
    ''' a full Start, while the big-figure window alone gets only an image download. Convert.ToInt32
    ''' throws OverflowException for a DocId outside the Integer range.
    ''' </summary>
    Public Sub UpdateView(ByVal vp As ViewParameter)
        ' Offene forms füllen
        If Glob1.PatentViewVisible Then
            PatentView.UpdateView(vp)
        End If

        If Glob1.m_DocLinkBrowser.Visible Then
            Glob1.m_DocLinkBrowser.ShowLinks(Convert.ToInt32(vp.Patent.DocId))
        End If


        ' Ladeprozess starten
        If Glob1.PatentViewVisible Or Glob1.FormBigFigVisible Then
            CreateNewHandler()

        End If
        If Glob1.PatentViewVisible Then
            PatentView.SetSortOrderSettings()
            Glob1.ViewHandler.Start(vp, PatentView.FullText, PatentView.Family, PatentView.ClickHandler, True)
        ElseIf Glob1.FormBigFigVisible Then
            Glob1.ViewHandler.StartDownloadImages(vp)
        End If
    End Sub
    ''' <summary>
    ''' Both forms are detached before the old handler is cancelled and dropped. The new handler
    ''' gets the next ID, and the forms are attached to it. Reading PatentView and FormBigFig here
    ''' creates them if they do not exist yet. Any exception is shown in a message box and not
    ''' rethrown.
    ''' </summary>
    Private Sub CreateNewHandler()
        Try

            If Not Glob1.ViewHandler Is Nothing Then
                PatentView.RemoveHandlers()
                Glob1.FormBigFig.RemoveHandlers()
                Glob1.ViewHandler.CancelAsync()
                Glob1.ViewHandler = Nothing
            End If
            Glob1.ViewHandlerID += 1
            Glob1.ViewHandler = New ViewHandler(Glob1.ViewHandlerID)
            PatentView.AddHandlers()
            Glob1.FormBigFig.AddHandlers()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Copies a rotation made in one image control to the other visible ones. The sender is skipped
    ''' because it already shows the change, and False is passed to the copies.
    ''' </summary>
    Private Sub Image_RotationChanged(ByVal sender As Control, ByVal imgPos As Integer, ByVal rotation As RotateFlipType) Handles m_PatentView.ImageRotationChanged
        If FormBigFigVisible AndAlso Not sender Is FormBigFig.MultipageImage Then
            FormBigFig.MultipageImage.RotateImage(imgPos, rotation, False)
        End If
        If PatentViewVisible Then
            If Not sender Is PatentView.MultipageImage Then
                PatentView.MultipageImage.RotateImage(imgPos, rotation, False)
            End If
            If Not sender Is PatentView.MosaicView Then
                PatentView.MosaicView.RotateImage(imgPos, rotation)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as the rotation handler, but for the current image position.
    ''' </summary>
    Private Sub Image_PositionChanged(ByVal sender As Control, ByVal imgPos As Integer) Handles m_PatentView.ImagePositionChanged
        If FormBigFigVisible AndAlso Not sender Is FormBigFig.MultipageImage Then
            FormBigFig.MultipageImage.SetActImagePosition(imgPos, False)
        End If

        If PatentViewVisible Then
            If Not sender Is PatentView.MultipageImage Then
                PatentView.MultipageImage.SetActImagePosition(imgPos, False)
            End If
            If Not sender Is PatentView.MosaicView Then
                PatentView.MosaicView.SetActImagePosition(imgPos, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' After a task status change, the selected patent, the family table (if visible), and the
    ''' overview's task and comment columns are refreshed.
    ''' </summary>
    Private Sub SipPatentView_TaskItemStatChanged() Handles m_PatentView.TaskItemStatChanged
        Process.UpdateSelPatent()
        If PatentView.Visible Then
            PatentView.UpdateFamilyTable(True)
        End If
        FormOverView.UpdateTaskStat()
        FormOverView.UpdateDocCmt()
    End Sub

    ''' <summary>
    ''' An additional-field change from the comment history is sent to the overview and, if the
    ''' patent view is visible, to its family table and its field tab for docId.
    ''' </summary>
    Private Sub DocCmt_AddFldChanged(ByVal famId As Long, ByVal memId As Long, ByVal docId As Long,
                                             ByVal chngAddFldData As AdditionalFieldDataList) Handles m_DocCommentHistoryView.AddFldChanged
        FormOverView.SetAddFldValues(chngAddFldData)
        If PatentView.Visible Then
            PatentView.UpdateFamilyTable(True)
            PatentView.tabAddFld.LoadAddFieldValues(docId)
        End If
    End Sub
    ''' <summary>
    ''' The patent shown for the comment history is taken from the current ViewHandler's
    ''' ViewParameter, and the history is reloaded without being opened.
    ''' </summary>
    Private Sub PatentView_AddFldChanged(ByVal famId As Long, ByVal memId As Long, ByVal docId As Long,
                                             ByVal chngAddFldData As AdditionalFieldDataList) Handles m_PatentView.AddFldChanged
        FormOverView.SetAddFldValues(chngAddFldData)
        ' Doc Comment aktualisieren 
        Dim p As SipPatentMember = ViewHandler.ViewParameter.Patent
        If m_DocCommentHistoryView IsNot Nothing AndAlso m_DocCommentHistoryView.Visible Then
            ShowDocComment(p, True, False)
        End If
    End Sub

    Private Sub DocCmt_FamCommentChanged(ByVal famId As Long, ByVal memId As Long, ByVal newCmt As String) Handles m_DocCommentHistoryView.FamCommentChanged
        If PatentView.Visible Then
            PatentView.UpdateComment(newCmt)
        End If
    End Sub

    ''' <summary>
    ''' The patent view reports IDs as Integer; they widen to Long in OnDocCommentStatusChanged,
    ''' which the comment-history handler below also uses.
    ''' </summary>
    Private Sub PatentView_DocCommentStatusChanged(ByVal famId As Integer, ByVal memId As Integer, ByVal docId As Integer, ByVal cmtId As Integer,
                                                   ByVal s As VelneZa.Evaluation.Status.Model, ByVal FamMaxCmtStatus As VelneZa.Evaluation.Status.Model, isDelete As Boolean) Handles m_PatentView.DocCommentStatusChanged
        OnDocCommentStatusChanged(memId, s, FamMaxCmtStatus)
    End Sub
    Private Sub EvalDocCmt_DocCmtStatChanged(ByVal famId As Long, ByVal memId As Long, ByVal docId As Long, ByVal cmtId As Long, ByVal s As VelneZa.Evaluation.Status.Model, ByVal FamMaxCmtStatus As VelneZa.Evaluation.Status.Model, isDelete As Boolean) Handles m_DocCommentHistoryView.DocCmtStatChanged
        OnDocCommentStatusChanged(memId, s, FamMaxCmtStatus)
    End Sub

    ''' <summary>
    ''' Passes the member's new status and the family's highest comment status to the overview, then
    ''' refreshes the family table, task status and comment display.
    ''' </summary>
    Private Sub OnDocCommentStatusChanged(ByVal memId As Long, ByVal newDocStatus As VelneZa.Evaluation.Status.Model, ByVal FamMaxCmtStatus As VelneZa.Evaluation.Status.Model)
        FormOverView.OnAddOrChangedDocComment(memId, newDocStatus, FamMaxCmtStatus)
        If PatentView.Visible Then
            PatentView.UpdateFamilyTable(True)
        End If
        FormOverView.UpdateTaskStat()
        FormOverView.UpdateDocCmt()
    End Sub

    Public Sub ShowDocComment(ByVal actPat As VelneZa.SipPatentMember, ByVal doReload As Boolean, ByVal openIfClosed As Boolean)
        ShowDocComment(actPat.DocId, actPat.MemId, actPat.FamId, actPat.CC, actPat.DocNo, actPat.KD, doReload, openIfClosed)
    End Sub
    ''' <summary>
    ''' Does nothing unless AllowCommentFeature is on. openIfClosed opens the history window for the
    ''' active user; otherwise SetDocument only updates it, reloading when doReload is set. "Loading
    ''' . . . " is shown until data arrives.
    ''' </summary>
    Public Sub ShowDocComment(ByVal docId As Long, ByVal memId As Long, ByVal famId As Long, ByVal cc As String, ByVal docNo As String, ByVal kd As String, ByVal doReload As Boolean, ByVal openIfClosed As Boolean)
        If INavOptions.ExtendedInterface.AllowCommentFeature Then
            If openIfClosed Then
                DocCommentHistoryView.OpenCmtHistory(Nothing, cc, docNo, kd, "Loading . . . ", docId, memId, famId, VelneZa.User.Login.ActiveUser)
            Else
                DocCommentHistoryView.SetDocument(docId, memId, famId, cc, docNo, kd, "Loading . . . ", doReload)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps each button type to its action. For SgtAssign, the WPF assign window is owned by the
    ''' patent view's window handle so that it stays above that form. Read-status buttons do not
    ''' advance to the next patent.
    ''' </summary>
    Private Sub SipPatentView_ButtonClick(ByVal t As ButtonClickType, ByVal actPat As VelneZa.SipPatentMember) Handles m_PatentView.ButtonClick
        If t = ButtonClickType.DocComment Then
            ShowDocComment(actPat.DocId, actPat.MemId, actPat.FamId, actPat.CC, actPat.DocNo, actPat.KD, True, True)
        ElseIf t = ButtonClickType.SgtAssign Then
            Dim ass As SIPServerTreeWPF.FormSegmentAssign = FormOverView.ShowPublicSegmentsAssign(0, 0)
            If Not ass Is Nothing Then
                Dim helper As New System.Windows.Interop.WindowInteropHelper(ass)
                helper.Owner = PatentView.Handle
            End If
        ElseIf t = ButtonClickType.Forward Then
            SelectNextPatent()
        ElseIf t = ButtonClickType.Back Then
            SelectPrevPatent()
        ElseIf t = ButtonClickType.Read Then
            SetNewReadStatus(actPat.MemId, VelneZa.SipPatentMember.ReadStatus.read, False)
        ElseIf t = ButtonClickType.NotRel Then
            SetNewReadStatus(actPat.MemId, VelneZa.SipPatentMember.ReadStatus.NotRelevant, False)
        ElseIf t = ButtonClickType.UnRead Then
            SetNewReadStatus(actPat.MemId, VelneZa.SipPatentMember.ReadStatus.Unread, False)
        End If
    End Sub
    ''' <summary>
    ''' Uploads the server data right after the status change; when bSelectNext is set,
    ''' SelectNextPatent runs and uploads again before moving on.
    ''' </summary>
    Public Sub SetNewReadStatus(ByVal memId As Integer, ByVal newReadStat As VelneZa.SipPatentMember.ReadStatus, ByVal bSelectNext As Boolean)
        SetMemStat(memId, newReadStat)
        Server.UploadServerData()
        If bSelectNext Then
            SelectNextPatent()
        End If
    End Sub
    Public Sub SetMemStat(ByVal memId As Integer, ByVal stat As VelneZa.SipPatentMember.ReadStatus)
        SetMemStat(New Integer() {memId}, stat)
    End Sub
    ''' <summary>
    ''' Each ID is updated both in ServerMemStat and in the overview, and one asynchronous upload
    ''' follows the loop. An empty array still starts the upload.
    ''' </summary>
    Public Sub SetMemStat(ByVal memIds() As Integer, ByVal stat As VelneZa.SipPatentMember.ReadStatus)

        For Each memId As Integer In memIds
            ServerMemStat.SetMemStat(memId, stat)
            FormOverView.SetMemStat(memId, stat)
        Next

        MeGlob.Glob1.ServerMemStat.UploadAsync()

    End Sub


    ''' <summary>
    ''' Pending server data is uploaded before the selection moves, here and in SelectPrevPatent.
    ''' </summary>
    Public Sub SelectNextPatent()
        Server.UploadServerData()
        FormOverView.SelectNext()

    End Sub

    Public Sub SelectPrevPatent()
        MeGlob.Glob1.Server.UploadServerData()
        MeGlob.Glob1.FormOverView.SelectPrevious()
    End Sub

    ''' <summary>
    ''' Each visible viewer advances on its own; neither call depends on the other.
    ''' </summary>
    Public Sub SelectNextImage()
        If FormBigFigVisible Then
            FormBigFig.SelectNextImage()
        End If

        If PatentViewVisible Then
            PatentView.SelectNextImage()
        End If
    End Sub

    Public Sub SelectPrevImage()
        If FormBigFigVisible Then
            FormBigFig.SelectPrevImage()
        End If
        If PatentViewVisible Then
            PatentView.SelectPrevImage()
        End If
    End Sub

    ''' <summary>
    ''' Opens the search dialog first if it is hidden, so that the criteria are added to a visible
    ''' dialog. For IPC, the keys are looked up in one call and keys without a match are dropped;
    ''' for keys {5, 9} with only 9 found, one item is added. Errors are shown in a message box.
    ''' </summary>
    Private Sub SipPatentView_SearchButtonClick(ByVal t As ButtonClickType, ByVal lst As Dictionary(Of Integer, String)) Handles m_PatentView.SearchButtonClick
        If Not Search.SearchObject.Visible Then
            Search.OpenSearchDialog(False, Nothing, False)
        End If

        Try
            If t = ButtonClickType.SearchIPC Then
                Dim itemDict = IPCSelect.IPCList.GetItemsById(lst.Keys.ToArray())
                Dim items As New List(Of IPCSelect.IPCItem)
                Dim item As IPCItem = Nothing
                For Each key In lst.Keys
                    If itemDict.TryGetValue(key, item) Then
                        items.Add(item)
                    End If
                Next
                Search.SearchObject.AddIPCSearch(items.ToArray())
            ElseIf t = ButtonClickType.SearchAPP Then
                Search.SearchObject.AddAppSearch(lst, SBApplicant.AppSearchType.norm)
            ElseIf t = ButtonClickType.SearchINV Then
                Search.SearchObject.AddInvSearch(lst)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' On a patent change, the segment selection is cleared, segment references for the new
    ''' document are downloaded, and the comment history is refreshed without being opened.
    ''' </summary>
    Private Sub SipPatentView_PatentChange(ByVal p As SipPatentMember) Handles m_PatentView.PatentChange
        PubSgtPool.SetSegmentSelection(Nothing)
        Search.DownloadSgtRef(p.DocId, p.MemId)
        MeGlob.Glob1.ShowDocComment(p, True, False)
    End Sub

    ''' <summary>
    ''' A new form is made when none exists or the old one has been disposed. The full text of the
    ''' single document is downloaded synchronously in the selected language, and the keyword list
    ''' built from it is passed on with the member ID.
    ''' </summary>
    Friend Sub StartCleverSearch(ByVal docId As Integer, memId As Integer) Handles m_PatentView.StartCleverSearch
        If SemanticSrch Is Nothing Then
            SemanticSrch = New FormSemantikSearch
        End If
        If SemanticSrch.IsDisposed Then
            SemanticSrch = New FormSemantikSearch
        End If

        Dim fta(0) As Integer
        fta(0) = Convert.ToInt32(docId)
        Dim ftl As New VelneZa.DocDataDownload.FullTextLoader(fta, LngSelect.LocalisationDb.SelectedLng)
        ftl.Download()
        Dim wl() = KeyWords.KeyWords_Itf.GetWordLst(fta, ftl)
        Dim men() As Integer = {memId}
        SemanticSrch.BuildLst(wl, men)
        If SemanticSrch.Visible Then
            SemanticSrch.BringToFront()
        Else
            SemanticSrch.Show()
        End If
    End Sub

    ''' <summary>
    ''' A new form is made when none exists or the current one has no window handle; the search tab
    ''' ID and maximum result count are then passed to it.
    ''' </summary>
    Public Sub CreateNewResultSetForm()
        If m_FormResultSetOverview Is Nothing Then
            m_FormResultSetOverview = New SearchArea.FormResultSetOverview
        ElseIf m_FormResultSetOverview.IsHandleCreated = False Then
            m_FormResultSetOverview = New SearchArea.FormResultSetOverview
        End If
        m_FormResultSetOverview.SetGlobSearchParameters(Search.serverTabId, Search.resultMaxCount)
    End Sub


    ''' <summary>
    ''' The result set is loaded by its ID only, with an empty name. The overview is hidden only
    ''' when loading succeeds.
    ''' </summary>
    Public Sub ResultSetSelected(ByVal result As IxsaLix.Types.TypeResult) Handles m_FormResultSetOverview.ResultSelected
        Dim strTmp As String = ""
        If Search.LoadResultSet(New IxsaLix.Types.TypeResult(result.Id, ""), strTmp, True, 0, "") Then
            m_FormResultSetOverview.Hide()

        End If
    End Sub

    ''' <summary>
    ''' Refreshes the list after a removal by passing the current search parameters again.
    ''' </summary>
    Public Sub ResultSetRemoved() Handles m_FormResultSetOverview.ResultRemoved
        m_FormResultSetOverview.SetGlobSearchParameters(Search.serverTabId, Search.resultMaxCount)
    End Sub

    ''' <summary>
    ''' The link icon is on when the count is above zero, so a count of 0 turns it off.
    ''' </summary>
    Private Sub DocLinkBrowser_LinkListChanged(ByVal docId As Long, ByVal cnt As Integer) Handles m_DocLinkBrowser.LinkListChanged
        FormOverView.UpdateLinkIcon(docId, cnt > 0)
    End Sub

    ''' <summary>
    ''' The parent argument is ignored; the shared history window is shown.
    ''' </summary>
    Private Shared Sub ShowSearchHistory(parent As System.Windows.Forms.Control)
        SearchHistory.Instance.Show()
    End Sub

End Class
