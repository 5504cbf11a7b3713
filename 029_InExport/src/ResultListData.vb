' Builds a one-table DataSet of patent documents for a result-list export. Data is downloaded in
' batches while a progress window runs on its own thread. Download starts ShowWindow on one thread
' and waits until the window object exists. It then runs DownloadDocInfo on a second thread and
' joins it. DownloadDocInfo rebuilds the table's columns and sends documents through the
' downloader 20 at a time into AddRows, which writes one row per document and fills side
' dictionaries for images, full texts, patent members, counts and IPC items. The public lookups
' read these back afterwards by row index or DocId, finding columns by key through GetColIdx.
Imports LngSelect
Imports VelneZa.DocDataDownload
Imports VelneZa
Imports SipImageDownload
Imports IxsaLix
Imports FamilyView

''' <summary>
''' Table 0 is the only table used. Every column in it is a ResultListDataColumn carrying an integer
''' key, and GetColIdx depends on that cast.
''' </summary>
Public Class ResultListData
    Inherits DataSet
    ''' <summary>
    ''' Excel is 1, so Word follows as 2. The value is only stored and handed back through Type.
    ''' </summary>
    Public Enum ExportType
        Excel = 1
        Word
    End Enum
    ''' <summary>
    ''' Assigned on the ShowWindow thread and then used from the DownloadDocInfo thread for text,
    ''' progress, cancellation and closing.
    ''' </summary>
    Private mFormLoad As FormLoading = Nothing
    Protected m_userid As Integer
    Private mType As ExportType = ResultListData.ExportType.Excel
    ''' <summary>
    ''' The single shared placeholder. AddRows stores this same instance for every document without
    ''' a figure, while GetImageFromIndex hands out clones of it.
    ''' </summary>
    Private noPic As Image = My.Resources.NoPicture.Clone
    ''' <summary>
    ''' Keyed by DocId, then by FullText_Titel or FullText_Abstract. It holds the text exactly as
    ''' written into the row, including any appended original-document reference.
    ''' </summary>
    Private mFullTextList As New Dictionary(Of Long, Dictionary(Of DocDataDownload.DownloadParameter, String))
    ''' <summary>
    ''' Per-DocId tallies of applicants, inventors and IPC/CPC items added by AddRows. These three
    ''' tallies are not cleared at the start of a download.
    ''' </summary>
    Private mAppCnt As New Dictionary(Of Long, Long)
    Private mInvCnt As New Dictionary(Of Long, Long)
    Private mIpcCnt As New Dictionary(Of Long, Long)
    ''' <summary>
    ''' Keyed by row index (mRowCount at the time the row was built), not by DocId. GetIpcCount and
    ''' GetIpcItms therefore take a row position.
    ''' </summary>
    Private mIpcIdxList As New Dictionary(Of Long, Generic.List(Of IPCSelect.IPCItem))

    Private mPatentList As New Dictionary(Of Long, SipPatentMember)
    Private mImageList As New Dictionary(Of Long, Image)

    Private mAddFldList As New AdditionalFieldList

    Private mTHDownloadDocInfo As System.Threading.Thread = Nothing
    Private mTHDownloadImages As System.Threading.Thread = Nothing
    Private mTHShowWindow As System.Threading.Thread = Nothing
    ''' <summary>
    ''' Starts unsignalled. Download resets it before each run, and ShowWindow sets it once the
    ''' FormLoading object has been created or has failed to be created.
    ''' </summary>
    Private mFormReady As New System.Threading.ManualResetEvent(False)

    Private m_useLocalisedDateFormat As Boolean

    ''' <summary>
    ''' mType keeps its Excel default here.
    ''' </summary>
    Sub New(userid As Integer)
        m_userid = userid
    End Sub

    ''' <summary>
    ''' m_userid stays 0 with this constructor.
    ''' </summary>
    Sub New(inType As ExportType)
        mType = inType
    End Sub

    Public ReadOnly Property AddFldList() As AdditionalFieldList
        Get
            Return mAddFldList
        End Get
    End Property

    Public ReadOnly Property ImageList() As Dictionary(Of Long, Image)
        Get
            Return mImageList
        End Get
    End Property

    Public ReadOnly Property PatentList() As Dictionary(Of Long, SipPatentMember)
        Get
            Return mPatentList
        End Get
    End Property

    Public Property UseLocalisedDateFormat() As String
        Get
            Return m_useLocalisedDateFormat
        End Get
        Set(value As String)
            m_useLocalisedDateFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Blocks the caller until the download thread finishes, because of the Join below. An empty id
    ''' array does nothing, leaving the table and all lists from any earlier run untouched.
    ''' </summary>
    Public Sub Download(docIds() As Integer, Optional usr As IxsaLix.Types.User = Nothing)
        Try
            'use normal watching procedure
            If docIds.Length > 0 Then
                ' The window thread runs FormLoading.ShowWindow and stays on it, so the window
                ' lives outside the caller's thread.
                mTHShowWindow = New System.Threading.Thread(AddressOf ShowWindow)


                mTHDownloadDocInfo = New System.Threading.Thread(AddressOf DownloadDocInfo)

                mFormReady.Reset()
                mTHShowWindow.Start(docIds.Length)
                ' The download thread calls mFormLoad, which is only assigned inside ShowWindow on
                ' the other thread, so this wait lets the window object exist before the first
                ' batch reports progress. Removing it leaves that reference open to
                ' being Nothing.
                mFormReady.WaitOne()

                ' The ids and the user travel as an object array because a parameterized thread
                ' start takes one argument. DownloadDocInfo unpacks it by position: 0 is the ids,
                ' 1 is the user.
                mTHDownloadDocInfo.Start(New Object() {docIds, usr})
                mTHDownloadDocInfo.Join()

            End If
        Catch ex As Exception
            ' This Catch only sees exceptions raised on the calling thread while threads are
            ' created, started or joined. An exception inside DownloadDocInfo or ShowWindow is not
            ' routed here.
            mHasError = True
            MsgBox("GetResultListData failed: " & ex.Message)
        End Try
    End Sub

    Private mHasError As Boolean = False

    ''' <summary>
    ''' True once a download failed with a message to the user.
    ''' </summary>
    Public ReadOnly Property HasError() As Boolean
        Get
            Return mHasError
        End Get
    End Property

    ''' <summary>
    ''' Set sits in Finally so the waiting Download call is released even if the FormLoading
    ''' constructor throws. In that case mFormLoad stays Nothing and the next lines fail on this
    ''' thread only.
    ''' </summary>
    Private Sub ShowWindow(docCnt As Integer)
        Try
            mFormLoad = New FormLoading
        Finally
            mFormReady.Set()
        End Try
        ' The message is assembled from localised fragments 7106 and 7110 around the document
        ' count.
        mFormLoad.SetText(LocalisationDb.GetLng(7106) & " " & docCnt.ToString & " " & LocalisationDb.GetLng(7110))
        mFormLoad.ShowWindow()
    End Sub

    ''' <summary>
    ''' Downloads only Family_PatentList for the given ids. It then collects the family members
    ''' whose DocId is itself among the requested ids, skipping members the list already Contains.
    ''' For example, ids {5, 9} in one family give at most two members, not the whole family.
    ''' </summary>
    Private Function GetPatList(docIds() As Integer, usr As IxsaLix.Types.User) As SipPatentMember()
        Dim Docs As New Generic.List(Of DocDataDownload.Document)
        Dim nDk As New Generic.List(Of SipPatentMember)

        For Each did As Long In docIds
            Docs.Add(New DocDataDownload.Document(did, DocDataDownload.DownloadParameter.Family_PatentList))
        Next

        DocDataDownload.DataDownloader.Download(Docs.ToArray, "", True)

        For Each d As DocDataDownload.Document In Docs
            If d.Values.ContainsKey(DocDataDownload.DownloadParameter.Family_PatentList) Then
                Dim pDk As DocDataDownload.FamilyValue = d.Values.Item(DocDataDownload.DownloadParameter.Family_PatentList)
                For Each pd As SipPatentMember In pDk.List.Values
                    If docIds.Contains(pd.DocId) Then
                        If Not nDk.Contains(pd) Then
                            nDk.Add(pd)
                        End If
                    End If
                Next
            End If
        Next

        Return nDk.ToArray
    End Function

    ''' <summary>
    ''' Runs on the download thread. It rebuilds table 0, then downloads and adds rows batch by
    ''' batch, checking the window's Cancelled flag before and after each download and after each
    ''' AddRows.
    ''' </summary>
    Private Sub DownloadDocInfo(par As Object())
        Dim docIds() As Integer = par(0)
        Dim Docs As New Generic.List(Of DocDataDownload.Document)
        Dim Selection As DocDataDownload.DownloadParameter

        Dim MaxCnt As Long
        Dim Cnt As Long
        Dim tCnt As Long

        Dim usr As IxsaLix.Types.User = par(1)

        'Get Data
        Selection = 0

        ' The selection is built by adding each needed DownloadParameter once. Family_PatentList,
        ' AddFields and DocComments are always requested, because the document number, additional
        ' fields, comments and family column read them. The other parameters are added only when
        ' their column is shown.
        Selection = Selection + DocDataDownload.DownloadParameter.Family_PatentList

        Selection = Selection + DocDataDownload.DownloadParameter.AddFields

        Selection = Selection + DocDataDownload.DownloadParameter.DocComments


        If ShowColumn.showCol.ImgCol Then
            Selection = Selection + DocDataDownload.DownloadParameter.Image
        End If

        If ShowColumn.showCol.TitleCol Then
            Selection = Selection + DocDataDownload.DownloadParameter.FullText_Titel
        End If

        If ShowColumn.showCol.AbstCol Then
            Selection = Selection + DocDataDownload.DownloadParameter.FullText_Abstract
        End If

        ' AddRows tests this same set of columns before reading Biblio. The two conditions have to
        ' stay alike, or rows will look for Biblio that was never requested, or request it without
        ' using it.
        If ShowColumn.showCol.PubCol Or ShowColumn.showCol.FiledCol Or ShowColumn.showCol.LegalStatCol Or ShowColumn.showCol.Prio Or ShowColumn.showCol.PrioDate Or ShowColumn.showCol.Granted Or ShowColumn.showCol.AppYearNumber Or ShowColumn.showCol.OppCol Or ShowColumn.showCol.Citation Then
            Selection = Selection + DocDataDownload.DownloadParameter.Biblio
        End If

        If ShowColumn.showCol.AppCol Then
            Selection = Selection + DocDataDownload.DownloadParameter.Applicant
        End If
        If ShowColumn.showCol.InvCol Then
            Selection = Selection + DocDataDownload.DownloadParameter.Inventor
        End If

        ' One IPC request serves both the IPC and the CPC column. AddRows later splits the items
        ' by type flags.
        If ShowColumn.showCol.IpcCol Or ShowColumn.showCol.CpcCol Then
            Selection = Selection + DocDataDownload.DownloadParameter.IPC
        End If

        If ShowColumn.showCol.CorpAbstCol Then
            Selection = Selection + DocDataDownload.DownloadParameter.CorpAbstract
        End If
        If ShowColumn.showCol.SgtCol Then
            Selection = Selection + DocDataDownload.DownloadParameter.Segment
        End If

        MaxCnt = 20

        ' Number of batches, rounded up. For example, 45 ids give 45 \ 20 = 2, plus 1 for the
        ' remainder of 5, so 3 batches. Progress then reads about 33, 67 and 100.
        tCnt = (docIds.Count \ MaxCnt) + IIf((docIds.Count Mod MaxCnt) > 0, 1, 0)

        Cnt = 0



        ' The additional-field list is fetched again on every download. Its fields become columns
        ' keyed by their Id, so AddRows can write them via GetColIdx(fld.FldId).
        mAddFldList = InAdditionalField.GetFieldList()

        'Datenkopf
        mRowCount = 0
        ' Each download drops the last one's table, texts and row-keyed IPC lists and creates the
        ' table here, so item 0 is this download's; an empty id list never gets here and leaves
        ' Tables as it was. Column keys, not positions, are used everywhere else through GetColIdx.
        Tables.Clear()
        mFullTextList.Clear()
        mIpcIdxList.Clear()
        Tables.Add()
        ' The order of columns here is what the table shows. Lookups go by key, so inserting a
        ' column only needs a key that no other column uses; with a duplicate key, GetColIdx
        ' returns the earlier column.
        Tables.Item(0).Columns.Add(New ResultListDataColumn(100, "DocNo"))

        Tables.Item(0).Columns.Add(New ResultListDataColumn(200, "Images"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(300, "Title"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(400, "Abstract"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(500, "Filed"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(600, "Published"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(700, "Applicant"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(800, "Inventor"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(900, "Legal Status"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(1000, "IPC"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(2800, "CPC"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(1100, "Segment"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(2900, "Priority doc."))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(3000, "Priority"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(3100, "Citation"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(3200, "PDF-Link"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(3300, "Date of grant"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(3400, "Application number/date"))
        For Each addFld As AdditionalField In mAddFldList.Values
            Tables.Item(0).Columns.Add(New ResultListDataColumn(addFld.Id, addFld.Name))
        Next
        '// restliche Kommentare
        Tables.Item(0).Columns.Add(New ResultListDataColumn(1200, "corp. Abstract"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(1300, "corp. Abstract Author"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(1400, "corp. Abstract Date"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(1500, "last Document Comment"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(1501, "last Document Comment Status"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(1600, "Document Comment Author"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(1700, "Document Comment Date"))

        Tables.Item(0).Columns.Add(New ResultListDataColumn(1800, "last Family Comment"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(1801, "last Family Comment Status"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(1900, "Family Comment Author"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(2000, "Family Comment Date"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(2300, "highest value Comment"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(2400, "highest value Comment Status"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(2500, "value Comment Author"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(2600, "value Comment Date"))
        '// Ende (bitte nicht loeschen)
        Tables.Item(0).Columns.Add(New ResultListDataColumn(2100, "FamId"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(2200, "Patent Family"))
        Tables.Item(0).Columns.Add(New ResultListDataColumn(2700, "LegalStatLink"))
        '// Ende (bitte nicht loeschen)

        For Each docId As Long In docIds
            ' Documents collect in Docs until a full batch of MaxCnt is reached. The last partial
            ' batch is handled after the loop.
            Dim dur As Integer = 0

            Docs.Add(New DocDataDownload.Document(docId, Selection))
            If Docs.Count >= MaxCnt Then
                Cnt = Cnt + 1
                mFormLoad.SetText(LocalisationDb.GetLng(7106) & " " & docIds.Count.ToString & " " & LocalisationDb.GetLng(7107) & " " & Cnt.ToString & " " & LocalisationDb.GetLng(7108) & " " & tCnt.ToString & " " & LocalisationDb.GetLng(7109))
                ' Division with / is floating point here. Batch 1 of 3 gives 33.33 before
                ' SetProgress receives it.
                mFormLoad.SetProgress((Cnt / tCnt) * 100)

                If mFormLoad.Cancelled Then
                    ' Leaving here keeps the current batch in Docs. The block after the loop then
                    ' sees Docs.Count > 0, but skips both the download and AddRows because
                    ' Cancelled is still true.
                    Exit For
                End If
                Dim dt As DateTime = DateTime.Now


                DocDataDownload.DataDownloader.Download(Docs.ToArray, "", False)

                If mFormLoad.Cancelled Then
                    Exit For
                End If
                AddRows(Docs.ToArray)
                If mFormLoad.Cancelled Then
                    Exit For
                End If
                dur = CInt((DateTime.Now - dt).TotalMilliseconds)
                ' Cleared only after a completed batch, so the count check starts over for the
                ' next MaxCnt ids.
                Docs.Clear()
            End If

        Next

        ' Handles the remainder, e.g. the last 5 of 45 ids. It also advances the progress text
        ' once more after a cancellation, although nothing is downloaded then.
        If Docs.Count > 0 Then
            Cnt = Cnt + 1
            mFormLoad.SetText(LocalisationDb.GetLng(7106) & " " & docIds.Count.ToString & " " & LocalisationDb.GetLng(7107) & " " & Cnt.ToString & " " & LocalisationDb.GetLng(7108) & " " & tCnt.ToString & " " & LocalisationDb.GetLng(7109))
            mFormLoad.SetProgress((Cnt / tCnt) * 100)

            If Not mFormLoad.Cancelled Then
                DocDataDownload.DataDownloader.Download(Docs.ToArray, "", False)
            End If
            If Not mFormLoad.Cancelled Then
                AddRows(Docs.ToArray)
            End If
        End If

        ' Copied before closing, so Cancelled stays readable after the window is gone.
        mCancelled = mFormLoad.Cancelled

        mFormLoad.CloseWindow()
    End Sub

    ''' <summary>
    ''' Writes one new row per downloaded document into table 0, in the given order, and updates the
    ''' side dictionaries keyed by DocId and by row index. Each value is written only if its column
    ''' is shown and the downloaded document carries the matching parameter, so columns without data
    ''' stay empty.
    ''' </summary>
    Private Sub AddRows(dd() As DocDataDownload.Document)
        Dim arrLst As Generic.List(Of String) = Nothing

        Dim MaxPatFamCnt As Integer = ShowColumn.showCol.MaxPatFamCnt
        Dim sOpt As VelneZa.ServerOptions


        sOpt = New VelneZa.ServerOptions(-1, VelneZa.ServerObject.Type.Link)

        For Each d As DocDataDownload.Document In dd

            ' Entries are created once per DocId and then reused, so the title and abstract Add
            ' calls below assume each DocId is seen once per download; Dictionary.Add rejects a
            ' second entry with the same key.
            If Not mFullTextList.ContainsKey(d.DocId) Then
                mFullTextList.Add(d.DocId, New Dictionary(Of DocDataDownload.DownloadParameter, String))
            End If

            If Not mAppCnt.ContainsKey(d.DocId) Then
                mAppCnt.Add(d.DocId, 0)
            End If

            If Not mInvCnt.ContainsKey(d.DocId) Then
                mInvCnt.Add(d.DocId, 0)
            End If

            If Not mIpcCnt.ContainsKey(d.DocId) Then
                mIpcCnt.Add(d.DocId, 0)
            End If

            Dim drw As DataRow = Tables.Item(0).NewRow()

            ' The row's document number is the matching family member's FullName, or an empty
            ' string when the member is absent. GetPatFromIdx later uses this text to find the
            ' member again.
            drw.Item(GetColIdx(100)) = GetDocNo(d)

            'Get Images
            '----------
            If ShowColumn.showCol.ImgCol Then

                If d.Values.ContainsKey(DocDataDownload.DownloadParameter.Image) Then
                    Dim iv As DocDataDownload.ImageValue = d.Values.Item(DocDataDownload.DownloadParameter.Image)

                    ' A downloaded image replaces whatever was stored for this DocId before.
                    If mImageList.ContainsKey(d.DocId) Then
                        mImageList.Remove(d.DocId)
                    End If
                    mImageList.Add(d.DocId, iv.Image)
                Else
                    ' Without a downloaded image, the figure pages are fetched one by one. The
                    ' first thumbnail of 250 is kept for this DocId, and every later one is
                    ' disposed right away.
                    Dim sid As New SipImageDownload.Document(d.CC, d.DocNo, d.KD)
                    Dim infoText As String = ""
                    Dim leerBild As Boolean = True
                    If sid.CheckAvailable(infoText) Then
                        If sid.ImageInfo.GetFigureCount > 0 Then
                            Dim figures As SipImageDownload.PageList = sid.ImageInfo.GetFigurePages()

                            For Each figure As SipImageDownload.Page In figures
                                Dim tmpImg As Image = Nothing
                                If sid.DownloadImage(figure.RealPosition, tmpImg) Then
                                    Dim thmbImg As Image

                                    thmbImg = Common.Imaging.Graphics.CreateValidThumbnail(tmpImg, 250)

                                    If Not mImageList.ContainsKey(d.DocId) Then
                                        mImageList.Add(d.DocId, thmbImg)
                                    Else
                                        thmbImg.Dispose()
                                    End If
                                    ' The source is disposed only when the thumbnail is a
                                    ' different object, because the thumbnail helper can return
                                    ' the image it was given.
                                    If thmbImg IsNot tmpImg Then
                                        tmpImg.Dispose()
                                    End If
                                    leerBild = False
                                End If
                            Next
                        End If
                    End If

                    ' Set when no figure could be downloaded at all. The shared noPic instance is
                    ' stored, not a copy, so images taken from ImageList are shared and must not
                    ' be disposed by consumers.
                    If leerBild Then
                        If mImageList.ContainsKey(d.DocId) Then
                            mImageList.Remove(d.DocId)
                        End If
                        mImageList.Add(d.DocId, noPic)
                    End If

                End If
            End If

            If ShowColumn.showCol.TitleCol Then
                If d.Values.ContainsKey(DocDataDownload.DownloadParameter.FullText_Titel) Then
                    Dim bv As DocDataDownload.FullTextValue = d.Values.Item(DocDataDownload.DownloadParameter.FullText_Titel)
                    Dim title As String = ""
                    ' A non-empty original reference is appended in parentheses on a new line,
                    ' e.g. the text followed by "(CC NO KD)".
                    If Not bv.OrgDocNO = "" Then
                        title = bv.Text & vbCrLf & "(" & bv.OrgCC & " " & bv.OrgDocNO & " " & bv.OrgKD & ")"
                    Else
                        title = bv.Text
                    End If
                    drw.Item(GetColIdx(300)) = title
                    mFullTextList(d.DocId).Add(DocDataDownload.DownloadParameter.FullText_Titel, title)
                End If
            End If

            If ShowColumn.showCol.AbstCol Then
                If d.Values.ContainsKey(DocDataDownload.DownloadParameter.FullText_Abstract) Then
                    Dim bv As DocDataDownload.FullTextValue = d.Values.Item(DocDataDownload.DownloadParameter.FullText_Abstract)
                    Dim abst As String = ""
                    ' Unlike the title, the abstract gets the reference only when it comes from a
                    ' different document. If OrgDocNO equals the row's DocNo, the plain text is
                    ' used.
                    If Not (bv.OrgDocNO = d.DocNo) And Not bv.OrgDocNO = "" Then
                        abst = bv.Text & vbCrLf & "(" & bv.OrgCC & " " & bv.OrgDocNO & " " & bv.OrgKD & ")"
                    Else
                        abst = bv.Text
                    End If
                    drw.Item(GetColIdx(400)) = abst
                    mFullTextList(d.DocId).Add(DocDataDownload.DownloadParameter.FullText_Abstract, abst)
                End If

            End If


            If ShowColumn.showCol.PubCol Or ShowColumn.showCol.FiledCol Or ShowColumn.showCol.LegalStatCol Or ShowColumn.showCol.Prio Or ShowColumn.showCol.PrioDate Or ShowColumn.showCol.Granted Or ShowColumn.showCol.AppYearNumber Or ShowColumn.showCol.OppCol Or ShowColumn.showCol.Citation Then

                If d.Values.ContainsKey(DocDataDownload.DownloadParameter.Biblio) Then
                    Dim bv As DocDataDownload.BiblioValue = d.Values.Item(DocDataDownload.DownloadParameter.Biblio)

                    ' Both branches fill the same five columns. For a filing date of 4 March 2015,
                    ' the non-localised branch gives "2015.03.04", and the application column ends
                    ' in "/2015".
                    If m_useLocalisedDateFormat Then

                        'localised short date fromat
                        drw.Item(GetColIdx(500)) = bv.Filed.ToShortDateString
                        drw.Item(GetColIdx(600)) = bv.Published.ToShortDateString
                        drw.Item(GetColIdx(3000)) = bv.PrioFiled.ToShortDateString
                        drw.Item(GetColIdx(3300)) = bv.Granted.ToShortDateString

                        ' Application country, number and kind are joined with no spaces, then the
                        ' filing year is appended after a slash.
                        drw.Item(GetColIdx(3400)) = bv.AppCC & bv.AppDocNo & bv.AppKD & "/" & bv.Filed.Year

                    Else
                        'yyyy.MM.dd format
                        drw.Item(GetColIdx(500)) = bv.Filed.ToString("yyyy.MM.dd")
                        drw.Item(GetColIdx(600)) = bv.Published.ToString("yyyy.MM.dd")
                        drw.Item(GetColIdx(3000)) = bv.PrioFiled.ToString("yyyy.MM.dd")
                        drw.Item(GetColIdx(3300)) = bv.Granted.ToString("yyyy.MM.dd")

                        drw.Item(GetColIdx(3400)) = bv.AppCC & bv.AppDocNo & bv.AppKD & "/" & bv.Filed.ToString("yyyy")

                    End If

                    drw.Item(GetColIdx(2900)) = bv.PrioCC & " " & bv.PrioAppNo & " " & bv.PrioKD
                    drw.Item(GetColIdx(3100)) = bv.FwdCit


                    Dim lst As VelneZa.LSType = bv.LegalState
                    ' The legal state is written as the enum's ToString name.
                    drw.Item(GetColIdx(900)) = lst.ToString

                End If
            End If

            If ShowColumn.showCol.AppCol Then
                If d.Values.ContainsKey(DocDataDownload.DownloadParameter.Applicant) Then
                    Dim bv As DocDataDownload.AppInvValue = d.Values.Item(DocDataDownload.DownloadParameter.Applicant)
                    For Each appl As String In bv.List.Values
                        ' Counts every applicant, including the first one written on its own. The
                        ' next line joins entries with a comma and a line break, so A and B become
                        ' "A," and "B" on two lines.
                        mAppCnt(d.DocId) = mAppCnt(d.DocId) + 1
                        If drw.Item(GetColIdx(700)).ToString = "" Then
                            drw.Item(GetColIdx(700)) = appl
                        Else
                            drw.Item(GetColIdx(700)) = drw.Item(GetColIdx(700)).ToString & "," & Environment.NewLine & appl

                        End If
                    Next

                End If
            End If

            If ShowColumn.showCol.InvCol Then
                If d.Values.ContainsKey(DocDataDownload.DownloadParameter.Inventor) Then
                    Dim iv As DocDataDownload.AppInvValue = d.Values.Item(DocDataDownload.DownloadParameter.Inventor)
                    For Each inv As String In iv.List.Values
                        mInvCnt(d.DocId) = mInvCnt(d.DocId) + 1
                        If drw.Item(GetColIdx(800)).ToString = "" Then
                            drw.Item(GetColIdx(800)) = inv
                        Else
                            drw.Item(GetColIdx(800)) = drw.Item(GetColIdx(800)).ToString & "," & Environment.NewLine & inv
                        End If
                    Next
                End If
            End If

            If ShowColumn.showCol.CpcCol Or ShowColumn.showCol.IpcCol Then
                If d.Values.ContainsKey(DocDataDownload.DownloadParameter.IPC) Then
                    Dim iv As DocDataDownload.IPCValue = d.Values.Item(DocDataDownload.DownloadParameter.IPC)

                    ' Created even when none of the ids resolve, so GetIpcCount returns 0 for that
                    ' row rather than treating it as missing.
                    mIpcIdxList.Add(mRowCount, New Generic.List(Of IPCSelect.IPCItem))

                    Dim idList As New Generic.List(Of Integer)

                    For Each Node As Integer In iv.List.Keys
                        idList.Add(Node)
                    Next
                    ' All classification ids of this document are resolved in one call. Ids
                    ' missing from the result are skipped below without being counted.
                    Dim ipcList As Dictionary(Of Integer, IPCSelect.IPCItem) = IPCSelect.IPCList.GetItemsById(idList.ToArray)

                    For Each Node As Integer In iv.List.Keys
                        Dim IpcNd As IPCSelect.IPCItem = Nothing
                        If ipcList.TryGetValue(Node, IpcNd) Then
                            Dim ipcStr As String = IpcNd.GetKey(True)

                            mIpcIdxList(mRowCount).Add(IpcNd)
                            mIpcCnt(d.DocId) = mIpcCnt(d.DocId) + 1

                            ' An item goes into the IPC column only when both the catalogue item
                            ' type and this document's classification type carry the IPC flag. The
                            ' CPC test below is separate, so one item can appear in both columns,
                            ' one entry per line.
                            If (CInt(IpcNd.Type) And IPCSelect.IPCItemType.IPC) = IPCSelect.IPCItemType.IPC And (CInt(iv.List.Item(Node).Type) And DocDataDownload.IPCValue.ClassificationType.IPC) = DocDataDownload.IPCValue.ClassificationType.IPC Then
                                If drw.Item(GetColIdx(1000)).ToString = "" Then
                                    drw.Item(GetColIdx(1000)) = ipcStr
                                Else
                                    drw.Item(GetColIdx(1000)) = drw.Item(GetColIdx(1000)).ToString & Environment.NewLine & ipcStr
                                End If
                            End If

                            If (CInt(IpcNd.Type) And IPCSelect.IPCItemType.CPC) = IPCSelect.IPCItemType.CPC And (CInt(iv.List.Item(Node).Type) And DocDataDownload.IPCValue.ClassificationType.CPC) = DocDataDownload.IPCValue.ClassificationType.CPC Then

                                If drw.Item(GetColIdx(2800)).ToString = "" Then
                                    drw.Item(GetColIdx(2800)) = ipcStr
                                Else
                                    drw.Item(GetColIdx(2800)) = drw.Item(GetColIdx(2800)).ToString & Environment.NewLine & ipcStr
                                End If
                            End If
                        End If
                    Next

                End If
            End If

            If ShowColumn.showCol.SgtCol Then
                If d.Values.ContainsKey(DocDataDownload.DownloadParameter.Segment) Then
                    drw.Item(GetColIdx(1100)) = GetSortetSgtNmes(d)
                End If
            End If

            If d.Values.ContainsKey(DocDataDownload.DownloadParameter.Family_PatentList) Then
                Dim vd As DocDataDownload.FamilyValue = d.Values.Item(DocDataDownload.DownloadParameter.Family_PatentList)

                ' The loop only ever writes for the member whose DocId equals this document, so
                ' the effect is to copy that member's additional-field values. Each value lands in
                ' the column whose key equals the field's FldId.
                For pCnt As Integer = 0 To vd.List.Count - 1
                    If vd.List.ContainsKey(d.DocId) Then
                        Dim pd As VelneZa.SipPatentMember = vd.List.Item(vd.List.Keys(pCnt))

                        For Each fld As VelneZa.AdditionalFieldData In pd.AddFldData
                            If pd.DocId = d.DocId Then
                                drw.Item(GetColIdx(fld.FldId)) = fld.Value

                            End If
                        Next
                    End If
                Next
            End If

            'Komentare
            '-----------
            If ShowColumn.showCol.CorpAbstCol Then
                If d.Values.ContainsKey(DocDataDownload.DownloadParameter.CorpAbstract) Then
                    Dim abstCom As DocDataDownload.CommentValue = d.Values.Item(DocDataDownload.DownloadParameter.CorpAbstract)
                    If Not abstCom.Comment = "" Then
                        drw.Item(GetColIdx(1200)) = abstCom.Comment
                        drw.Item(GetColIdx(1300)) = abstCom.UsrName
                        drw.Item(GetColIdx(1400)) = abstCom.LMod.ToString("yyyy.MM.dd")
                    End If
                End If
            End If
            '1500 last Document Comment
            '1501 last Document Comment Status
            '1600 Document Comment Author
            '1700 Document Comment Date
            '2300 highest value Comment
            '2400 highest value Comment Status
            '2500 value Comment Author
            '2600 value Comment Date
            If d.Values.ContainsKey(DocDataDownload.DownloadParameter.Family_PatentList) Then

                Dim vd As DocDataDownload.FamilyValue = d.Values.Item(DocDataDownload.DownloadParameter.Family_PatentList)
                ' Placeholder comments with DocId -1 and DateTime(0) stand for "none found". Any
                ' real comment has a later CrDate and replaces them, and the DocId > -1 checks
                ' below leave the columns empty otherwise.
                Dim lastDocComm As VelneZa.DocumentComment = New VelneZa.DocumentComment(-1, -1, -1, -1, "", New DateTime(0), New VelneZa.User.Model(-99, ""), New DateTime(0), New VelneZa.User.Model(-99, ""))
                Dim lastDocCommStat As String = ""
                Dim lastFamComm As VelneZa.DocumentComment = New VelneZa.DocumentComment(-1, -1, -1, -1, "", New DateTime(0), New VelneZa.User.Model(-99, ""), New DateTime(0), New VelneZa.User.Model(-99, ""))
                Dim lastFamCommStat As String = ""
                Dim higVal As Long = 0

                Dim DocText As String = ""
                Dim lastVal As VelneZa.DocumentComment = New VelneZa.DocumentComment(-1, -1, -1, -1, "", New DateTime(0), New VelneZa.User.Model(-99, ""), New DateTime(0), New VelneZa.User.Model(-99, ""))
                Dim lastValStat As String = ""

                For Each mem As VelneZa.SipPatentMember In vd.List.Values

                    For Each com As VelneZa.DocumentComment In mem.DocCmtCmtList.Values
                        ' The family-wide latest comment is taken across every member of the
                        ' family, not only the row's own document.
                        If lastFamComm.CrDate < com.CrDate Then
                            lastFamComm = com
                            lastFamCommStat = mem.DocCmtStatList.Item(com.StatId).Text
                        End If
                        ' Takes a comment whose status value is strictly higher, or equally high
                        ' and newer. For example, values 2 (January), 5 (February) and 5 (March)
                        ' end on the March comment. A comment whose status value is 0 is never
                        ' chosen, because higVal starts at 0.
                        If higVal < mem.DocCmtStatList.Item(com.StatId).Value Or (higVal > 0 And higVal = mem.DocCmtStatList.Item(com.StatId).Value And lastVal.CrDate < com.CrDate) Then
                            lastVal = com
                            lastValStat = mem.DocCmtStatList.Item(com.StatId).Text
                            higVal = mem.DocCmtStatList.Item(com.StatId).Value
                        End If

                    Next
                    ' Only the row's own member sets FamId and competes for the latest document
                    ' comment.
                    If mem.DocId = d.DocId Then
                        drw.Item(GetColIdx(2100)) = mem.FamId

                        For Each fCom As VelneZa.DocumentComment In mem.DocCmtCmtList.Values
                            If lastDocComm.CrDate < fCom.CrDate Then
                                lastDocComm = fCom
                                lastDocCommStat = mem.DocCmtStatList.Item(fCom.StatId).Text
                            End If
                        Next
                    End If

                    ' Every family member adds one entry, optionally with its legal status. The
                    ' list is sorted and cut to MaxPatFamCnt lines further down.
                    DocText = mem.CC & " " & mem.DocNo & " " & mem.KD
                    If ShowColumn.showCol.FamLegalStatCol Then
                        DocText = DocText & " (" & mem.LegalStatus.ToString & ")"
                    End If

                    If arrLst Is Nothing Then
                        arrLst = New Generic.List(Of String)
                    End If

                    arrLst.Add(DocText)
                Next

                If lastDocComm.DocId > -1 Then
                    drw.Item(GetColIdx(1500)) = lastDocComm.Comment
                    drw.Item(GetColIdx(1501)) = lastDocCommStat
                    drw.Item(GetColIdx(1600)) = lastDocComm.CrUsr.Name
                    drw.Item(GetColIdx(1700)) = lastDocComm.CrDate.ToString("yyyy.MM.dd")
                End If

                If lastFamComm.DocId > -1 Then
                    drw.Item(GetColIdx(1800)) = lastFamComm.Comment
                    drw.Item(GetColIdx(1801)) = lastFamCommStat
                    drw.Item(GetColIdx(1900)) = lastFamComm.CrUsr.Name
                    drw.Item(GetColIdx(2000)) = lastFamComm.CrDate.ToString("yyyy.MM.dd")
                End If

                If lastVal.DocId > -1 Then
                    drw.Item(GetColIdx(2300)) = lastVal.Comment
                    drw.Item(GetColIdx(2400)) = lastValStat
                    drw.Item(GetColIdx(2500)) = lastVal.CrUsr.Name
                    drw.Item(GetColIdx(2600)) = lastVal.CrDate.ToString("yyyy.MM.dd")
                End If
            End If


            ' The legal-status link comes from a server-option template: {LG} becomes the selected
            ' language and {memid} becomes the member id. GetMemId gives 0 when the member is
            ' absent.
            Dim partUrl As String = sOpt.ValStr("G_Lnk_LegStatInfo").Replace("{LG}", LocalisationDb.SelectedLng).Replace("{memid}", GetMemId(d))

            drw.Item(GetColIdx(2700)) = partUrl
            ' The PDF link is built from the document's country, number and kind as query values.
            Dim partURL1 As String = "http://www.imageserver1.example/PDF.aspx?cc=" & d.CC & "&docno=" & d.DocNo & "&kd=" & d.KD


            drw.Item(GetColIdx(3200)) = partURL1

            'Patente(n) in Familie
            If Not mPatentList.ContainsKey(d.DocId) Then
                mPatentList.Add(d.DocId, GetPatent(d))
            End If
            If Not arrLst Is Nothing Then
                arrLst.Sort()

                drw.Item(GetColIdx(2200)) = GetSortedArrLst(arrLst, MaxPatFamCnt)

            End If

            Tables.Item(0).Rows.Add(drw)
            mRowCount = mRowCount + 1
            ' Reset so the next document starts its own family list instead of adding to this one.
            arrLst = Nothing
        Next

    End Sub

    Private Function GetDocNo(d As DocDataDownload.Document) As String
        If d.Values.ContainsKey(DocDataDownload.DownloadParameter.Family_PatentList) Then
            Dim vd As DocDataDownload.FamilyValue = d.Values.Item(DocDataDownload.DownloadParameter.Family_PatentList)
            If vd.List.ContainsKey(d.DocId) Then
                Return vd.List.Item(d.DocId).FullName
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' When no matching member exists, the function reaches its end without Return, and Visual
    ''' Basic then gives the Long default, 0.
    ''' </summary>
    Private Function GetMemId(d As DocDataDownload.Document) As Long
        If d.Values.ContainsKey(DocDataDownload.DownloadParameter.Family_PatentList) Then
            Dim vd As DocDataDownload.FamilyValue = d.Values.Item(DocDataDownload.DownloadParameter.Family_PatentList)
            If vd.List.ContainsKey(d.DocId) Then
                Return vd.List.Item(d.DocId).MemId
            End If
        End If
    End Function

    Private Function GetPatent(d As DocDataDownload.Document) As SipPatentMember
        If d.Values.ContainsKey(DocDataDownload.DownloadParameter.Family_PatentList) Then
            Dim vd As DocDataDownload.FamilyValue = d.Values.Item(DocDataDownload.DownloadParameter.Family_PatentList)
            If vd.List.ContainsKey(d.DocId) Then
                Return vd.List.Item(d.DocId)
            End If
        End If

        Return New SipPatentMember
    End Function

    ''' <summary>
    ''' Joins entries with a line break after each, stopping after maxCnt entries. For three entries
    ''' and maxCnt 2 the result is "a", "b", each followed by a new line. A maxCnt of 0 or less
    ''' never matches p, so all entries are kept.
    ''' </summary>
    Private Function GetSortedArrLst(arrLst As Generic.List(Of String), maxCnt As Integer) As String
        Dim ret As String = ""
        Dim p As Integer = 0
        For p = 0 To arrLst.Count - 1
            ret = ret & arrLst.Item(p) & Environment.NewLine
            If p = (maxCnt - 1) Then
                Exit For

            End If
        Next
        GetSortedArrLst = ret
    End Function

    ''' <summary>
    ''' Turns the document's segments into full paths, drops every path that is an ancestor of
    ''' another, sorts what remains with SgtComparer and joins one per line. For example, "A" and
    ''' "A\B" leave only "A\B".
    ''' </summary>
    Private Function GetSortetSgtNmes(d As DocDataDownload.Document) As String
        GetSortetSgtNmes = ""

        Dim v As DocDataDownload.SegmentValue = d.Values.Item(DocDataDownload.DownloadParameter.Segment)
        Dim sgtL As New Generic.List(Of String)

        Dim delSgtL As New Generic.List(Of String)

        For i As Integer = 0 To v.SgtList.Count - 1
            sgtL.Add(v.GetSgtPath(v.SgtList(i)))
        Next

        Try
            'Doppelte Obergruppen entfernen
            For Each Sgt As String In sgtL
                For Each Sgt1 As String In sgtL
                    ' InStr matches the parent path followed by a backslash anywhere in the longer
                    ' path, not only at its start.
                    If InStr(Sgt, Sgt1 & "\") > 0 Then
                        If Sgt.Length > Sgt1.Length Then
                            delSgtL.Add(Sgt1)
                        End If
                    End If
                Next
            Next

            For Each Sgt As String In delSgtL
                If sgtL.Contains(Sgt) Then
                    sgtL.Remove(Sgt)
                End If
            Next

        Catch ex As Exception


        End Try


        sgtL.Sort(New SgtComparer)

        ' The limit is the full segment count, so no path is cut off here.
        GetSortetSgtNmes = GetSortedArrLst(sgtL, v.SgtList.Count)


    End Function

    Public Function GetFullTextFromIdx(idx As Long, t As DocDataDownload.DownloadParameter) As String
        Dim pd As SipPatentMember = GetPatFromIdx(idx)
        ' Narrows the row index to the Integer that GetPatFromIdx expects, then looks up the
        ' stored text by the member's DocId. It yields an empty string when nothing was stored.
        GetFullTextFromIdx = GetFullText(pd.DocId, t)
    End Function

    Public Function GetFullText(docId As Long, t As DocDataDownload.DownloadParameter) As String
        GetFullText = ""

        If mFullTextList.ContainsKey(docId) AndAlso mFullTextList(docId).ContainsKey(t) Then
            GetFullText = mFullTextList(docId).Item(t)
        End If
    End Function

    Public Function GetPatFromIdx(idx As Integer) As SipPatentMember
        ' Finds the member by the document-number text in that row, not by position in PatentList.
        ' The search below compares FullName case-insensitively and returns a new empty member
        ' when nothing matches.
        Dim docNo As String = Tables.Item(0).Rows.Item(idx).Item(GetColIdx(100))
        GetPatFromIdx = GetPatFromDocNo(docNo)
    End Function

    Public Function GetPatFromDocNo(docNo As String) As SipPatentMember
        For Each m As SipPatentMember In PatentList.Values
            If m.FullName.ToLower.Equals(docNo.ToLower) Then
                GetPatFromDocNo = m
                Exit Function
            End If
        Next
        GetPatFromDocNo = New SipPatentMember()
    End Function

    ''' <summary>
    ''' Linear scan over the columns of table 0. An unknown key returns 0, which is the DocNo
    ''' column, rather than raising an error.
    ''' </summary>
    Public Function GetColIdx(key As Integer) As Integer
        GetColIdx = 0

        For i As Integer = 0 To Tables.Item(0).Columns.Count - 1
            Dim col As ResultListDataColumn = Tables.Item(0).Columns.Item(i)
            If col.Key = key Then
                Return i
            End If
        Next
    End Function

    Public Function GetImageFromIndex(idx As Integer) As Image
        Dim pd As SipPatentMember = GetPatFromIdx(idx)
        ' A positive DocId returns the stored image itself, while the fallback is a fresh clone of
        ' the placeholder.
        If pd.DocId > 0 Then
            Return ImageList.Item(pd.DocId)
        End If
        Return noPic.Clone
    End Function

    Public Function GetAppCount(idx As Integer) As Integer
        ' Looked up by DocId, so the row must map to a member whose DocId was counted in AddRows;
        ' Dictionary.Item raises an error for an absent key.
        Return mAppCnt.Item(GetPatFromIdx(idx).DocId)
    End Function


    Public Function GetInvCount(idx As Integer) As Integer
        Return mInvCnt.Item(GetPatFromIdx(idx).DocId)
    End Function

    Public Function GetIpcCount(idx As Integer) As Integer
        ' Keyed by row index. Rows without IPC data return 0 here and Nothing from GetIpcItms.
        If mIpcIdxList.ContainsKey(idx) Then
            Return mIpcIdxList.Item(idx).Count
        End If
        Return 0
    End Function

    Public Function GetIpcItms(idx As Integer) As IPCSelect.IPCItem()
        If mIpcIdxList.ContainsKey(idx) Then
            Return mIpcIdxList.Item(idx).ToArray
        End If
        Return Nothing
    End Function

    Private mCancelled As Boolean = False

    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return mCancelled
        End Get
    End Property

    ''' <summary>
    ''' Counts rows added in the current download. It is reset in DownloadDocInfo and doubles as the
    ''' next row's index for mIpcIdxList.
    ''' </summary>
    Private mRowCount As Long = 0

    Public ReadOnly Property RowCount() As Long
        Get
            Return mRowCount
        End Get
    End Property

    Public ReadOnly Property Type() As ExportType
        Get
            Return mType
        End Get
    End Property
End Class
