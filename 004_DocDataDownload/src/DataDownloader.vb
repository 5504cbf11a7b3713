''' <summary>
''' Sends a request built from a set of documents to the server, then fills each Document's Values
''' dictionary from the XML reply. Download builds the request with XmlCreator and sends it through
''' VelneZa.SimpleInterface. It hands the reply to ParseDownloadResult, which visits each download
''' parameter in turn, looks up its table names via GetTabls and routes every row through
''' ParseResult to a parser for that parameter. The parsers pick target documents with GetDocLst,
''' which matches docId and the requested parameter flags, and store values with SetDownloadValue or
''' by growing an existing value. Biblio, DocumentLink, additional-field and document-comment
''' parsing update members inside Family values, so they only affect documents whose Family value
''' was built beforehand.
''' </summary>
Public Class DataDownloader

#Region "Download data"

    ''' <summary>
    ''' Overload that discards the raw reply and returns the same success flag as the ByRef
    ''' overload.
    ''' </summary>
    Public Shared Function Download(ByVal dd() As Document, ByVal inUsr As IxsaLix.Types.User, ByVal inLng As String, ByVal IgnoreSegmentSelection As Boolean) As Boolean
        Dim tmp As String = ""
        Return DataDownloader.Download(dd, inUsr, inLng, tmp, IgnoreSegmentSelection)
    End Function

    Public Shared Function Download(ByVal dd() As Document, ByVal inUsr As IxsaLix.Types.User, ByVal inLng As String, ByRef outXML As String, _
                                    ByVal IgnoreSegmentSelection As Boolean) As Boolean
        Dim retVal As Boolean = False
        Dim t As String
        Dim res As Boolean
        ' The request XML is built before Start is taken, so the measured download time covers
        ' only the server call.
        Dim xml As String = XmlCreator.Create(dd, inUsr, inLng, IgnoreSegmentSelection)
        Dim stopWatchDownload As TimeSpan
        Dim stopWatchParse As TimeSpan
        Dim Start As DateTime
        Dim msg As String = ""
        Dim usrId As Long = -1
        Start = Date.Now
        ' On failure whatever ExecuteProcess left in msg is still handed back through outXML, so
        ' callers can inspect it.
        res = VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.GetPatent, xml, msg, usrId)
        If res Then
            stopWatchDownload = Date.Now - Start
            Start = Date.Now
            Dim x As New IxsaLix.Data.XML.Manager(msg)
            ' Returns False when the reply is not valid XML or filling a parameter threw.
            retVal = DataDownloader.ParseDownloadResult(x, dd, inUsr.Id)
            stopWatchParse = Date.Now - Start
            outXML = msg
        Else
            outXML = msg
            retVal = False
        End If

        ' Reply length and both durations in milliseconds; when the call fails both TimeSpans keep
        ' their zero default. With "{0:0,0}" a length of 12345 prints as 12,345 (the separator
        ' depends on the current culture), and a value of 5 prints as 05 because the pattern has
        ' two digit placeholders.
        t = "Length: " & String.Format("{0:0,0}", msg.Length) _
            & "; Download: " & String.Format("{0:0,0}", stopWatchDownload.TotalMilliseconds) _
            & "; Parse: " & String.Format("{0:0,0}", stopWatchParse.TotalMilliseconds) _
            & Environment.NewLine
        msg = Nothing
        xml = Nothing
        Return retVal
    End Function

    ''' <summary>
    ''' Builds new Documents from XML that already holds the data. Each row of the Title, Abstract,
    ''' Claims, Description and Image tables becomes one Document that requests only that parameter,
    ''' so a docid found in three tables yields three Documents. The rows are then parsed into those
    ''' new Documents, and usrId is used for any comment or additional-field lookups. On invalid XML
    ''' the result is an empty array. A valid manager is cleared by the parse and cannot be read
    ''' again afterwards.
    ''' </summary>
    Public Shared Function ReadXml(ByVal x As IxsaLix.Data.XML.Manager, ByVal usrId As Long) As Document()
        Dim retVal As Document()
        Dim l As New List(Of Document)
        If x.IsValid Then
            If x.SetTable("Title") Then
                Do Until x.EOF
                    l.Add(New Document(x.ValNum("docid"), DownloadParameter.Title))
                    x.MoveNext()
                Loop
            End If
            If x.SetTable("Abstract") Then
                Do Until x.EOF
                    l.Add(New Document(x.ValNum("docid"), DownloadParameter.Abstract))
                    x.MoveNext()
                Loop
            End If
            If x.SetTable("Claims") Then
                Do Until x.EOF
                    l.Add(New Document(x.ValNum("docid"), DownloadParameter.Claims))
                    x.MoveNext()
                Loop
            End If
            If x.SetTable("Description") Then
                Do Until x.EOF
                    l.Add(New Document(x.ValNum("docid"), DownloadParameter.Description))
                    x.MoveNext()
                Loop
            End If
            If x.SetTable("Image") Then
                Do Until x.EOF
                    l.Add(New Document(x.ValNum("docid"), DownloadParameter.Image))
                    x.MoveNext()
                Loop
            End If
        End If
        retVal = l.ToArray
        DataDownloader.ParseDownloadResult(x, retVal, usrId)
        Return retVal
    End Function

#Region "Parse DocCmt directly"
    ''' <summary>
    ''' Parses document-comment XML outside a full download into documents that already carry a
    ''' Family value. Returns False when the XML is invalid, or reports the error and returns False
    ''' when parsing threw. When the internal proxy serves comment status, ParseDocCmt fetches the
    ''' data itself, and inXml is only checked for validity.
    ''' </summary>
    Public Shared Function ParseDocCmtResult(ByVal inXml As String, ByVal dd() As Document, ByVal inUsrId As Long) As Boolean
        Dim x As New IxsaLix.Data.XML.Manager(inXml)
        Dim retVal As Boolean = False
        If Not x.IsValid Then
            Return False
        End If
        Try
            ParseDocCmt(dd, x, inUsrId)
            retVal = True
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            retVal = False
        End Try
        x.Clear()
        x = Nothing
        Return retVal
    End Function


#End Region




    ''' <summary>
    ''' For each parameter whose table is present, either runs a special handler (Family, or
    ''' comments loaded internally) or parses every row. Missing or empty tables reset the parameter
    ''' through SetEmptyValues. The first exception stops the whole walk, leaving later parameters
    ''' unparsed, and the result is False. Clearing the manager at the end affects the caller's
    ''' object as well; an invalid manager is returned on early and left untouched.
    ''' </summary>
    Private Shared Function ParseDownloadResult(ByVal x As IxsaLix.Data.XML.Manager, ByRef dd() As Document, ByVal inUsrId As Long) As Boolean
        Dim p As DownloadParameter = DownloadParameter.Image
        Dim tabls() As String
        Dim tab As String
        Dim hasData As Boolean
        Dim useIntPrxCmt As Boolean
        Dim parsedAll As Boolean = True
        If Not x.IsValid Then
            Return False
        End If
        Try
            ' p doubles on each pass, so from a start value v the loop visits v, 2v, 4v and so on
            ' until passing 262144. Values between those powers are never reached. A visited value
            ' with no case in GetTabls gets an empty table list and is skipped.
            Do While p <= 262144
                tabls = DataDownloader.GetTabls(p)
                For Each tab In tabls
                    If x.SetTable(tab) Then
                        hasData = False
                        ' Reset for each table so that only the Comment parameter can switch to
                        ' the internal comment load.
                        useIntPrxCmt = False
                        If p = DownloadParameter.Comment Then
                            If VelneZa.SimpleInterface.UseInternProxy(VelneZa.ServerObject.Type.getCommentList) = True Then
                                useIntPrxCmt = True
                            End If
                        End If
                        ' The Family table triggers three parsers. ParseFamily consumes the
                        ' table's rows, then additional fields and document comments are attached
                        ' to the members just built. hasData stays False on this branch, so
                        ' SetEmptyValues also runs for Family afterwards.
                        If p = DownloadParameter.Family Then
                            ParseFamily(dd, x)
                            ParseAddFld(dd, x, inUsrId)
                            ParseDocCmt(dd, x, inUsrId)
                        ElseIf p = DownloadParameter.Comment And useIntPrxCmt Then
                            LoadCommentIntern(dd, inUsrId)
                            hasData = True
                        Else
                            Do Until x.EOF
                                hasData = True
                                ParseResult(dd, x, p, tab)
                                x.MoveNext()
                            Loop
                        End If
                        ' A table that exists but has no rows is treated like a missing one.
                        If Not hasData Then
                            SetEmptyValues(dd, p)
                        End If
                    Else
                        SetEmptyValues(dd, p)
                    End If
                Next
                p = p * 2
            Loop
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            parsedAll = False
        End Try
        x.Clear()
        x = Nothing
        Return parsedAll
    End Function

    ''' <summary>
    ''' Only full-text parameters and Comment are reset. p passes the first test when all its bits
    ''' lie inside the mask 30: for p = 4, 30 And 4 = 4 passes, while p = 1 and p = 32 both give 0
    ''' and fail. Other parameters keep whatever values the documents already had.
    ''' </summary>
    Private Shared Sub SetEmptyValues(ByVal dd() As Document, ByVal p As DownloadParameter)
        If (30 And p) = p Then
            ParseFullText(dd, Nothing, p, True)
        ElseIf p = DownloadParameter.Comment Then
            ParseComment(dd, Nothing, True)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches one table row to its parser, and parameters without a case here (DocCmtStat,
    ''' AddFldVal) are read but ignored. Segment and SegmentAssignment come from the same Segment
    ''' table but are stored under separate keys.
    ''' </summary>
    Private Shared Sub ParseResult(ByVal dd() As Document, ByVal x As IxsaLix.Data.XML.Manager, ByVal p As DownloadParameter, ByVal tab As String)
        Select Case p
            Case DownloadParameter.Image
                ParseImage(dd, x)

            Case DownloadParameter.Title
                ParseFullText(dd, x, p, False)

            Case DownloadParameter.Abstract
                ParseFullText(dd, x, p, False)

            Case DownloadParameter.Claims
                ParseFullText(dd, x, p, False)

            Case DownloadParameter.Description
                ParseFullText(dd, x, p, False)

            Case DownloadParameter.Applicant
                ParseAppInv(dd, x, p)

            Case DownloadParameter.Inventor
                ParseAppInv(dd, x, p)

            Case DownloadParameter.IPC
                ParseIPC(dd, x, tab)

            Case DownloadParameter.Biblio
                ParseBiblio(dd, x)

            Case DownloadParameter.Comment
                ParseComment(dd, x, False)

            Case DownloadParameter.Segment
                ParseSegment(dd, x, DownloadParameter.Segment)
            Case DownloadParameter.SegmentAssignment
                ParseSegment(dd, x, DownloadParameter.SegmentAssignment)
            Case DownloadParameter.FullTextLG
                ParseFullTextLG(dd, x, p)

            Case DownloadParameter.DocumentLink
                ParseDocumentLink(dd, x)
        End Select
    End Sub

    ''' <summary>
    ''' Flags the member with the row's docid in every document's Family value, without checking the
    ''' documents' requested flags. A docid that is in no family changes nothing.
    ''' </summary>
    Private Shared Sub ParseDocumentLink(ByVal dd() As Document, ByVal x As IxsaLix.Data.XML.Manager)
        Dim d As Document
        Dim f As FamilyValue
        Dim docid As Long
        For Each d In dd
            If d.Values.ContainsKey(DownloadParameter.Family) Then
                f = d.Values(DownloadParameter.Family)
                docid = x.ValNum("docid")
                If f.List.ContainsKey(docid) Then
                    f.List(docid).HasDocLinks = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Attaches additional-field definitions and per-document field data to every family member of
    ''' documents that requested AddFldVal. With the internal proxy the data is fetched for all
    ''' documents in dd; otherwise both lists are built from the reply XML. Each member gets the
    ''' same addFldList instance but only the data rows with its own DocId, so the work grows with
    ''' members times data rows.
    ''' </summary>
    Private Shared Sub ParseAddFld(ByVal dd() As Document, ByVal x As IxsaLix.Data.XML.Manager, ByVal inUsrId As Long)
        Dim afld As New VelneZa.InAdditionalField
        Dim DocData() As Document
        Dim addFldList As New VelneZa.AdditionalFieldList
        Dim addFldDataList As VelneZa.AdditionalFieldDataList = Nothing
        If VelneZa.SimpleInterface.UseInternProxy(VelneZa.ServerObject.Type.getAddFldVal) = True Then
            'use intern proxy
            Dim l As New List(Of Long)
            For Each d As Document In dd
                l.Add(d.DocId)
            Next

            addFldDataList = afld.GetFieldData(inUsrId, l.ToArray, 0, addFldList)
        Else
            'use server
            addFldDataList = afld.CreateFiledDataList(x)
            addFldList = VelneZa.InAdditionalField.CreateFieldList(x)
        End If

        ' -1 selects documents regardless of DocId; of those, only ones with the AddFldVal flag
        ' and an existing Family value are updated.
        DocData = GetDocLst(dd, -1, DownloadParameter.AddFldVal)
        Dim du As Document
        Dim f As FamilyValue
        Dim m As VelneZa.SipPatentMember
        Dim fld As VelneZa.AdditionalFieldData
        For Each du In DocData
            If du.Values.ContainsKey(DownloadParameter.Family) Then
                f = du.Values(DownloadParameter.Family)
                For Each m In f.List.Values
                    m.AddFldList = addFldList
                    For Each fld In addFldDataList
                        If m.DocId = fld.DocId Then
                            m.AddFldData.Add(fld)
                        End If
                    Next
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Attaches comment status definitions and comments to the family members of documents that
    ''' requested DocCmtStat. With the internal proxy for comment status, the data is fetched for
    ''' all documents in dd and x is not read. Comments are matched to members by DocId and keyed by
    ''' CmtId, so a comment a member already holds is skipped and repeated calls add no duplicates.
    ''' Every member is given the same status list instance.
    ''' </summary>
    Private Shared Sub ParseDocCmt(ByVal dd() As Document, ByVal x As IxsaLix.Data.XML.Manager, ByVal inUsrId As Long)
        Dim DocData() As Document
        Dim cmtList As VelneZa.DocCommentList
        Dim cmtStatList As VelneZa.DocCmtStatusList
        Dim cmtManager As IxsaLix.Data.XML.Manager = Nothing
        Dim xmlDoccmtRes As String
        Dim idList As List(Of Long)
        Dim d As Document
        If VelneZa.SimpleInterface.UseInternProxy(VelneZa.ServerObject.Type.getDocCmtStat) Then
            'use intern proxy
            idList = New List(Of Long)
            xmlDoccmtRes = ""
            For Each d In dd
                idList.Add(d.DocId)
            Next
            xmlDoccmtRes = VelneZa.ServerDocComment.GetCmtStatForPatentView(idList.ToArray, inUsrId)
            cmtManager = New IxsaLix.Data.XML.Manager(xmlDoccmtRes)
        Else
            'use server
            cmtManager = x
        End If

        cmtStatList = VelneZa.ServerDocComment.CreateCmtStatusListFromXML(cmtManager)
        cmtList = VelneZa.ServerDocComment.CreateCommentListFromXML(cmtManager)
        DocData = GetDocLst(dd, -1, DownloadParameter.DocCmtStat)
        Dim du As Document
        Dim f As FamilyValue
        Dim m As VelneZa.SipPatentMember
        Dim cmt As VelneZa.DocumentComment
        For Each du In DocData
            If du.Values.ContainsKey(DownloadParameter.Family) Then
                f = du.Values(DownloadParameter.Family)
                For Each m In f.List.Values
                    m.DocCmtStatList = cmtStatList
                    For Each cmt In cmtList.Values
                        If m.DocId = cmt.DocId Then
                            If m.DocCmtCmtList.ContainsKey(cmt.CmtId) = True Then
                                Continue For
                            End If
                            m.DocCmtCmtList.Add(cmt.CmtId, cmt)
                        End If
                    Next
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds the row's segment id, text and path to a SegmentValue created on first use for each
    ''' matching document. Values accumulate across rows instead of being replaced.
    ''' </summary>
    Private Shared Sub ParseSegment(ByVal dd() As Document, ByVal x As IxsaLix.Data.XML.Manager, ByVal p As DownloadParameter)
        Dim DocData() As Document
        DocData = GetDocLst(dd, x.ValNum("docId"), p)
        Dim du As Document
        Dim m As SegmentValue
        For Each du In DocData
            If Not du.Values.ContainsKey(p) Then
                du.Values.Add(p, New SegmentValue)
            End If
            m = du.Values(p)
            m.Add(x.ValNum("sgtId"))
            m.AddSgtInfo(x.ValNum("sgtId"), x.ValStr("sgtTxt"), x.ValStr("sgtPath"))
        Next
    End Sub

    ''' <summary>
    ''' With setEmpty, one CommentValue with an empty comment is stored on all documents requesting
    ''' Comment, and x is not read. Otherwise the row's comment goes to its document. Because
    ''' SetDownloadValue replaces, a document with several comment rows keeps only the last one
    ''' read.
    ''' </summary>
    Private Shared Sub ParseComment(ByVal dd() As Document, ByVal x As IxsaLix.Data.XML.Manager, ByVal setEmpty As Boolean)
        Dim c As New CommentValue
        If setEmpty Then
            c.Comment = ""
            SetDownloadValue(GetDocLst(dd, -1, DownloadParameter.Comment), c)
        Else
            c.DocId = x.ValNum("docId")
            c.MemId = x.ValNum("memId")
            c.FamId = x.ValNum("famId")
            c.Comment = x.ValStr("cmt")
            c.UsrId = x.ValNum("usrId")
            c.UsrName = x.ValStr("usrnme")
            c.EMail = x.ValStr("email")
            c.LMod = x.ValDate("lmod")
            SetDownloadValue(GetDocLst(dd, c.DocId, DownloadParameter.Comment), c)
        End If
    End Sub

    ''' <summary>
    ''' Stores the row's bibliographic data on the matching documents, replacing earlier values. It
    ''' then merges the row's priority data into the member with the same docId in each document
    ''' holding a Family value.
    ''' </summary>
    Private Shared Sub ParseBiblio(ByVal dd() As Document, ByVal x As IxsaLix.Data.XML.Manager)
        Dim d As New BiblioValue(x.ValDate("pubDat"), x.ValDate("filed"), x.ValDate("granted"), x.ValNum("rs"), _
                                 x.ValStr("priocc"), x.ValStr("priono"), _
                                 x.ValStr("priokd"), x.ValDate("priofiled"))

        d.AppCC = x.ValStr("appCC")
        d.AppDocNo = x.ValStr("appNo")
        d.AppKD = x.ValStr("appKD")
        d.FwdCit = x.ValNum("fwdCit")
        SetDownloadValue(GetDocLst(dd, x.ValNum("docId"), DownloadParameter.Biblio), d)
        Dim dds() As Document
        ' Documents are chosen by their Family flag and need an existing Family value, so Biblio
        ' rows parsed before the Family table change no member.
        dds = GetDocLst(dd, -1, DownloadParameter.Family)
        Dim du As Document
        Dim f As FamilyValue
        Dim m As VelneZa.SipPatentMember
        For Each du In dds
            If du.Values.ContainsKey(DownloadParameter.Family) Then
                f = du.Values(DownloadParameter.Family)
                If f.List.ContainsKey(x.ValNum("docId")) Then
                    m = f.List(x.ValNum("docId"))
                    ' An unset (default) date converts to 0, so the first row with a priority
                    ' filing date sets the priority. Later rows replace it only with an earlier
                    ' filing date; rows without one are skipped.
                    If x.ValDate("priofiled").ToOADate <> 0 AndAlso _
                       (m.PrioFiled.ToOADate = 0 Or _
                       m.PrioFiled > x.ValDate("priofiled")) Then
                        m.PrioFiled = x.ValDate("priofiled")
                        m.PrioCC = x.ValStr("Priocc")
                        m.PrioAppNo = x.ValStr("Priono")
                        m.PrioKD = x.ValStr("priokd")
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads every Family row at once, grouping members by famId and then docId; the first row for
    ''' a given pair wins. Each document that requested Family and whose DocId appears in a family
    ''' gets every member of that family added to its FamilyValue, which is created on first use.
    ''' The same member object is passed to each such document's value. The loop leaves the manager
    ''' at EOF before ParseAddFld and ParseDocCmt receive it.
    ''' </summary>
    Private Shared Sub ParseFamily(ByVal dd() As Document, ByVal x As IxsaLix.Data.XML.Manager)
        Dim famList As New Dictionary(Of Integer, Dictionary(Of Long, VelneZa.SipPatentMember))
        Dim child As VelneZa.SipPatentMember
        Do Until x.EOF
            child = New VelneZa.SipPatentMember(x.ValNum("memId"), x.ValNum("docId"), x.ValStr("cc"), x.ValStr("docNo"), x.ValStr("kd"))
            child.FamId = x.ValNum("famId")
            child.Filed = x.ValDate("filed")
            child.Published = x.ValDate("pubDat")
            child.LegalStatus = x.ValNum("rs")
            child.AppCC = x.ValStr("appcc")
            child.AppNo = x.ValStr("appno")
            child.AppKD = x.ValStr("appkd")
            child.Status = x.ValNum("memStat")
            If famList.ContainsKey(child.FamId) = False Then
                famList.Add(child.FamId, New Dictionary(Of Long, VelneZa.SipPatentMember))
            End If
            If famList.Item(child.FamId).ContainsKey(child.DocId) = False Then
                famList.Item(child.FamId).Add(child.DocId, child)
            End If
            x.MoveNext()
        Loop

        Dim docData() As Document = DataDownloader.GetDocLst(dd, -1, DownloadParameter.Family)
        Dim fam As Dictionary(Of Long, VelneZa.SipPatentMember)
        Dim d As Document
        Dim f As FamilyValue
        Dim m As VelneZa.SipPatentMember
        For Each fam In famList.Values
            For Each d In docData
                If fam.ContainsKey(d.DocId) Then
                    If Not d.Values.ContainsKey(DownloadParameter.Family) Then
                        d.Values.Add(DownloadParameter.Family, New FamilyValue())
                    End If
                    f = d.Values(DownloadParameter.Family)
                    For Each m In fam.Values
                        f.Add(m.DocId, m)
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The table name decides the classification type, compared case-insensitively. "ipc" is tested
    ''' first, so a name containing both would count as IPC, and a name containing neither adds no
    ''' code. Codes accumulate in one IPCValue per document.
    ''' </summary>
    Private Shared Sub ParseIPC(ByVal dd() As Document, ByVal x As IxsaLix.Data.XML.Manager, ByVal tab As String)
        Dim DocData() As Document
        DocData = GetDocLst(dd, x.ValNum("docId"), DownloadParameter.IPC)
        Dim du As Document
        Dim m As IPCValue
        For Each du In DocData
            If Not du.Values.ContainsKey(DownloadParameter.IPC) Then
                du.Values.Add(DownloadParameter.IPC, New IPCValue())
            End If
            m = du.Values(DownloadParameter.IPC)
            If tab.ToLower.Contains("ipc") Then
                m.Add(x.ValNum("itId"), IPCValue.ClassificationType.IPC)
            ElseIf tab.ToLower.Contains("cpc") Then
                m.Add(x.ValNum("itId"), IPCValue.ClassificationType.CPC)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Applicant rows read the auId and ass columns; any other parameter reads the inventor columns
    ''' iuId and inv. Entries accumulate in an AppInvValue created per document on first use.
    ''' </summary>
    Private Shared Sub ParseAppInv(ByVal dd() As Document, ByVal x As IxsaLix.Data.XML.Manager, ByVal p As DownloadParameter)
        Dim DocData() As Document
        Dim xId As String = ""
        Dim xName As String = ""
        If p = DownloadParameter.Applicant Then
            xId = "auId"
            xName = "ass"
        Else
            xId = "iuId"
            xName = "inv"
        End If
        DocData = GetDocLst(dd, x.ValNum("docId"), p)
        Dim du As Document
        Dim m As AppInvValue
        For Each du In DocData
            If Not du.Values.ContainsKey(p) Then
                du.Values.Add(p, New AppInvValue(p))
            End If
            m = du.Values(p)
            m.Add(x.ValNum(xId), x.ValStr(xName))
        Next
    End Sub

    ''' <summary>
    ''' With setEmpty, one empty FullTextValue is stored on all documents requesting p, and x is not
    ''' read. Otherwise the column is chosen from p, and the cleaned text replaces any earlier value
    ''' for that document.
    ''' </summary>
    Private Shared Sub ParseFullText(ByVal dd() As Document, ByVal x As IxsaLix.Data.XML.Manager, ByVal p As DownloadParameter, ByVal setEmpty As Boolean)
        Dim xmlText As String = ""
        Dim retVal As FullTextValue
        If setEmpty Then
            retVal = New FullTextValue("", p)
            SetDownloadValue(GetDocLst(dd, -1, p), retVal)
        Else
            Select Case p
                Case DownloadParameter.Title
                    xmlText = "title"
                Case DownloadParameter.Abstract
                    xmlText = "abst"
                Case DownloadParameter.Claims
                    xmlText = "clm"
                Case DownloadParameter.Description
                    xmlText = "dsc"
            End Select
            Dim text As String = x.Value(xmlText).Trim
            text = IxsaLix.Data.XML.EntityConverter.Convert(text, True)
            ' Bold tags become line breaks before RemoveXMLTags runs, otherwise they would be
            ' stripped with the rest. The match is exact, so "<B>" is not converted.
            text = text.Replace("<b>", Environment.NewLine)
            text = IxsaLix.Data.XML.EntityConverter.RemoveXMLTags(text)
            retVal = New FullTextValue(text, p)
            retVal.OrgCC = x.ValStr("orgCC")
            retVal.OrgDocNO = x.ValStr("orgDocNo")
            retVal.OrgKD = x.ValStr("orgKd")
            retVal.OrgLg = x.ValStr("orgLg")
            retVal.Lg = x.ValStr("lg")
            retVal.IsMt = x.ValBool("isMt")
            SetDownloadValue(GetDocLst(dd, x.ValNum("docId"), p), retVal)
        End If
    End Sub

    ''' <summary>
    ''' Records which languages exist for each text type. The row's t column is converted to
    ''' TextType and its lg is added once, so two rows with the same t and lg give a single entry.
    ''' </summary>
    Private Shared Sub ParseFullTextLG(ByVal dd() As Document, ByVal x As IxsaLix.Data.XML.Manager, ByVal p As DownloadParameter)
        Dim DocData() As Document
        DocData = GetDocLst(dd, x.ValNum("docId"), p)
        Dim du As Document
        Dim m As FullTextLGValue
        Dim t As TextType
        For Each du In DocData
            If Not du.Values.ContainsKey(DownloadParameter.FullTextLG) Then
                du.Values.Add(DownloadParameter.FullTextLG, New FullTextLGValue)
            End If
            m = du.Values(DownloadParameter.FullTextLG)
            t = x.ValNum("t")
            m.SetLg(t, x.ValStr("lg"))
        Next
    End Sub

    ''' <summary>
    ''' Decodes the Base64 image column and replaces any earlier image of the matching documents.
    ''' </summary>
    Private Shared Sub ParseImage(ByVal dd() As Document, ByVal x As IxsaLix.Data.XML.Manager)
        Dim img As System.Drawing.Image = IxsaLix.Imaging.Graphics.ImageFromBase64(x.ValStr("image"))
        Dim i As New ImageValue(img)
        SetDownloadValue(GetDocLst(dd, x.ValNum("docId"), DownloadParameter.Image), i)
    End Sub

    ''' <summary>
    ''' Fetches comments for all documents in dd through ServerFamComment and parses each row of the
    ''' reply's Comment table with ParseComment. When the reply has no such table, no comment, not
    ''' even an empty one, is set.
    ''' </summary>
    Private Shared Sub LoadCommentIntern(ByVal dd() As Document, ByVal usrId As Long)
        Dim docIds As New List(Of Long)
        Dim srv As New VelneZa.ServerFamComment
        Dim cmtIds As IxsaLix.Data.XML.Manager
        Dim msg As String
        For Each d As Document In dd
            docIds.Add(d.DocId)
        Next
        msg = srv.GetCommentList(CStr(usrId), docIds.ToArray)
        cmtIds = New IxsaLix.Data.XML.Manager(msg)
        If cmtIds.SetTable("Comment") Then
            Do Until cmtIds.EOF
                ParseComment(dd, cmtIds, False)
                cmtIds.MoveNext()
            Loop
        End If
    End Sub


    ''' <summary>
    ''' The same val instance is stored on every listed document under the key from its own
    ''' Parameter, replacing any existing entry.
    ''' </summary>
    Private Shared Sub SetDownloadValue(ByVal dd() As Document, ByVal val As DownloadValue)
        Dim d As Document
        For Each d In dd
            If d.Values.ContainsKey(val.Parameter) Then
                d.Values(val.Parameter) = val
            Else
                d.Values.Add(val.Parameter, val)
            End If
        Next
    End Sub

#End Region

#Region "Private functions"
    ''' <summary>
    ''' docId -1 matches any document. The flag test requires every bit of p in the document's
    ''' Parameter: Parameter 6 passes for p = 2 (6 And 2 = 2) but fails for p = 8 (6 And 8 = 0).
    ''' </summary>
    Private Shared Function GetDocLst(ByVal dd() As Document, ByVal docId As Long, ByVal p As DownloadParameter) As Document()
        Dim l As New List(Of Document)
        Dim d As Document
        For Each d In dd
            If (docId = -1 Or d.DocId = docId) AndAlso _
               (d.Parameter And p) = p Then
                l.Add(d)
            End If
        Next
        Return l.ToArray
    End Function

    ''' <summary>
    ''' Maps the four text types to their download parameter; any other TextType falls through and
    ''' returns the enum's default value.
    ''' </summary>
    Private Shared Function GetParFromTextType(ByVal t As TextType) As DownloadParameter
        Select Case t
            Case TextType.Title
                Return DownloadParameter.Title
            Case TextType.Abstract
                Return DownloadParameter.Abstract
            Case TextType.Claims
                Return DownloadParameter.Claims
            Case TextType.Description
                Return DownloadParameter.Description
        End Select
    End Function

    ''' <summary>
    ''' A parameter without a case returns an empty array, which makes ParseDownloadResult skip it.
    ''' IPC yields two tables, and both segment parameters read the same table.
    ''' </summary>
    Private Shared Function GetTabls(ByVal p As DownloadParameter) As String()
        Dim retVal() As String = {}
        Select Case p
            Case DownloadParameter.Image
                retVal = {"Image"}
            Case DownloadParameter.Title
                retVal = {"Title"}
            Case DownloadParameter.Abstract
                retVal = {"Abstract"}
            Case DownloadParameter.Claims
                retVal = {"Claims"}
            Case DownloadParameter.Description
                retVal = {"Description"}
            Case DownloadParameter.Applicant
                retVal = {"Applicant"}
            Case DownloadParameter.Inventor
                retVal = {"Inventor"}
            Case DownloadParameter.IPC
                retVal = {"IPC", "CPC"}
            Case DownloadParameter.Family
                retVal = {"Family"}
            Case DownloadParameter.Biblio
                retVal = {"Biblio"}
            Case DownloadParameter.Comment
                retVal = {"Comment"}
            Case DownloadParameter.Segment
                retVal = {"Segment"}
            Case DownloadParameter.SegmentAssignment
                retVal = {"Segment"}
            Case DownloadParameter.DocCmtStat
                retVal = {"DocCmtStat"}
            Case DownloadParameter.AddFldVal
                retVal = {"AddFldVal"}
            Case DownloadParameter.FullTextLG
                retVal = {"FullTextLG"}
            Case DownloadParameter.DocumentLink
                retVal = {"DocumentLink"}
        End Select
        Return retVal
    End Function

#End Region

End Class
