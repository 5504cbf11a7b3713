' Builds a request listing documents and the kinds of data wanted for each, sends it through
' SimpleInterface.ExecuteProcess, and spreads the returned XML tables over the Document objects'
' Values dictionaries. Each Document carries a DocId and a bit-flag Parameter, and GetDocLst picks
' the documents whose flags include a given parameter. Each Parse routine reads the current row of
' the XML manager and stores a DownloadValue subclass under that parameter. ParseDownloadResult
' steps through the parameters by doubling, maps each one to table names with GetTabls, and writes
' defaults through SetEmptyValues when a table is missing or empty. Biblio and DocumentLink rows
' only reach documents that already hold a FamilyValue, so their effect depends on Family having
' been parsed earlier in the same pass.
Imports Common
Imports SipLib.Patent
Imports System.Drawing.Imaging

Namespace DocDataDownload

  ''' <summary>
  ''' Stateless: every member is Shared, and all results go into the Document instances passed in.
  ''' </summary>
  Public Class DataDownloader
        ''' <summary>
        ''' Convenience overload; the raw response is written into a local and dropped.
        ''' </summary>
        Public Shared Function Download(ByVal dd() As Document, inLng As String, IgnoreSegmentSelection As Boolean) As Boolean
            Dim s = ""
            Return Download(dd, inLng, s, IgnoreSegmentSelection)
        End Function

        ''' <summary>
        ''' Produces two tables: one Info row carrying the language and the flag as text, then one
        ''' DocList row per document with its id and its Parameter flags as a number. An empty dd
        ''' yields a DocList table with no rows.
        ''' </summary>
        Private Shared Function XmlCreatorCreate(ByVal dd() As Document, ByVal inLng As String, IgnoreSegmentSelection As Boolean) As String
            Dim x = New Data.XML.Manager
            x.AddTable("Info")
            x.AddNew()
            x.ValStr("lng") = inLng
            x.ValStr("IgnoreSegmentSelection") = IgnoreSegmentSelection.ToString

            x.AddTable("DocList")
            For Each i In dd
                x.AddNew()
                x.ValNum("docId") = i.DocId
                x.ValNum("parameter") = i.Parameter
            Next
            Return x.ToString
        End Function

        ''' <summary>
        ''' The raw response goes into outXML on both branches, so callers can inspect the server
        ''' reply even when the call fails. The result is False when ExecuteProcess fails or when
        ''' ParseDownloadResult caught an exception.
        ''' </summary>
        Public Shared Function Download(ByVal dd() As Document, ByVal inLng As String, ByRef outXML As String, IgnoreSegmentSelection As Boolean) As Boolean
            Dim ret = False
            Dim x = XmlCreatorCreate(dd, inLng, IgnoreSegmentSelection)
            Dim r = ""
            Dim dcid As Long = -1
            Dim d = Date.Now
            If SimpleInterface.ExecuteProcess(ServerObject.Type.PN_DOC_DOWNLOAD_SEGMENTS, x, r, dcid, False, False) Then
                ' The manager built here is cleared by ParseDownloadResult before it returns.
                ret = ParseDownloadResult(New Common.Data.XML.Manager(r), dd)
                outXML = r
            Else
                outXML = r
                ret = False
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Rebuilds Documents from a saved response. Each row of the five text and image tables
        ''' becomes its own Document with a single flag, so a docid found in both Title and Abstract
        ''' gives two Documents. The full parse then runs over them, and GetDocLst's flag test keeps
        ''' each one to its own kind of data. An invalid manager gives an empty array.
        ''' </summary>
        Public Shared Function ReadXml(ByVal x As Data.XML.Manager) As Document()
            Dim list = New List(Of Document)
            If x.IsValid Then
                If x.SetTable("Title") Then
                    While x.Next
                        list.Add(New Document(x.ValNum("docid"), DownloadParameter.Title))
                    End While
                End If

                If x.SetTable("Abstract") Then
                    While x.Next
                        list.Add(New Document(x.ValNum("docid"), DownloadParameter.Abstract))
                    End While
                End If

                If x.SetTable("Claims") Then
                    While x.Next
                        list.Add(New Document(x.ValNum("docid"), DownloadParameter.Claims))
                    End While
                End If

                If x.SetTable("Description") Then
                    While x.Next
                        list.Add(New Document(x.ValNum("docid"), DownloadParameter.Description))
                    End While
                End If

                If x.SetTable("Image") Then
                    While x.Next
                        list.Add(New Document(x.ValNum("docid"), DownloadParameter.Image))
                    End While
                End If
            End If

            Dim d = list.ToArray
            ' ParseDownloadResult calls Clear on this same manager object, so the caller's x is
            ' cleared once this returns.
            ParseDownloadResult(x, d)
            Return d
        End Function

        ''' <summary>
        ''' Parses a standalone comment response. It returns False for invalid XML or for any
        ''' exception, which is reported instead of rethrown.
        ''' </summary>
        Public Shared Function ParseDocCmtResult(inXml As String, dd() As Document) As Boolean
            Dim xx = New Common.Data.XML.Manager(inXml)
            Dim ret = False
            If Not xx.IsValid Then Return False
            Try
                ParseDocCmt(dd, xx)
                ret = True
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
                ret = False
            End Try
            xx.Clear()
            xx = Nothing
            Return ret
        End Function

        ''' <summary>
        ''' Returns False right away for an invalid manager, without touching dd.
        ''' </summary>
        Private Shared Function ParseDownloadResult(ByVal x As Data.XML.Manager, ByRef dd() As Document) As Boolean
            ' Parsing starts at Image, and every later flag value visited is a power-of-two
            ' multiple of it.
            Dim actParameter = DownloadParameter.Image
            Dim parsedAll = True
            If Not x.IsValid Then Return False
            Try

                'Parse all elements
                While actParameter < 262145
                    ' One pass per flag value. IPC yields two table names, so both the IPC and CPC
                    ' tables feed the same parameter.
                    Dim tblNames = GetTabls(actParameter)
                    For Each tblname In tblNames
                        If x.SetTable(tblname) Then
                            ' setEmpty becomes True once at least one row was read. If it stays
                            ' False, the table held no rows and defaults are written just as for a
                            ' missing table.
                            Dim setEmpty = False

                            ' Family rows are consumed inside ParseFamily itself. ParseAddFld and
                            ' ParseDocCmt then build their lists from the same manager. Because
                            ' setEmpty is never set on this branch, SetEmptyValues(dd, Family)
                            ' still follows.
                            If actParameter = DownloadParameter.Family Then
                                'Family
                                ParseFamily(dd, x)

                                'add field
                                ParseAddFld(dd, x)

                                'comment stat
                                ParseDocCmt(dd, x)
                            Else
                                'all other properties
                                While x.Next
                                    setEmpty = True
                                    ' The table name is passed along so ParseIPC can tell IPC rows
                                    ' from CPC rows.
                                    ParseResult(dd, x, actParameter, tblname) 'single result
                                End While
                            End If

                            'no result
                            If Not setEmpty Then SetEmptyValues(dd, actParameter)
                        Else
                            'Not set
                            SetEmptyValues(dd, actParameter)
                        End If
                    Next
                    ' Doubling walks single flag values, for example 4, 8, 16, and stops once the
                    ' value reaches 262145.
                    actParameter = actParameter * 2
                End While

            Catch ex As Exception
                ' One failing row aborts the rest of the parse, including later parameters.
                Common.Diagnostics.ErrorReporting.ReportError(ex)
                parsedAll = False
            End Try
            x.Clear()
            x = Nothing
            ' Returns False when a parse step threw. The exception is reported, and documents parsed
            ' so far keep their values.
            Return parsedAll
        End Function

        ''' <summary>
        ''' Acts only for parameters whose bits all lie inside mask 30 or that equal Comment. For
        ''' example, p = 6 passes because 30 And 6 = 6, while p = 1 does not because 30 And 1 = 0.
        ''' Every other parameter gets no default value.
        ''' </summary>
        Private Shared Sub SetEmptyValues(ByVal dd() As Document, ByVal p As DownloadParameter)
            If (30 And p) = p Then
                ' One empty FullTextValue instance is shared by every document flagged for p, and
                ' it replaces any earlier value.
                ParseFullText(dd, Nothing, p, True)

            ElseIf p = DownloadParameter.Comment Then
                ParseComment(dd, Nothing, True)
            End If
        End Sub


        ''' <summary>
        ''' Dispatches a single row. Parameters without a Case here, such as DocCmtStat and
        ''' AddFldVal, have their rows read and then dropped.
        ''' </summary>
        Private Shared Sub ParseResult(ByVal dd() As Document, ByVal x As Data.XML.Manager, ByVal p As DownloadParameter, ByVal tab As String)
            Select Case p
                Case DownloadParameter.Image
                    ParseImage(dd, x)

                Case DownloadParameter.Title, DownloadParameter.Abstract, DownloadParameter.Claims, DownloadParameter.Description
                    ParseFullText(dd, x, p, False)

                Case DownloadParameter.Applicant, DownloadParameter.Inventor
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
        ''' Marks the family member whose DocId matches the row. This runs for every document with a
        ''' FamilyValue, whatever its flags. Members are shared objects, so one flag set is seen
        ''' from all documents of that family.
        ''' </summary>
        Private Shared Sub ParseDocumentLink(ByVal dd() As Document, ByVal x As Data.XML.Manager)
            For Each i In dd
                If i.Values.ContainsKey(DownloadParameter.Family) Then
                    Dim fam = CType(i.Values(DownloadParameter.Family), FamilyValue)
                    Dim key = x.ValNum("docid")
                    If fam.List.ContainsKey(key) Then
                        fam.List(key).HasDocLinks = True
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' The field list and the field data are each built once from the whole manager. Every
        ''' family member of every AddFldVal-flagged document receives the same list instance and
        ''' the data entries whose DocId matches its own.
        ''' </summary>
        Private Shared Sub ParseAddFld(ByVal dd() As Document, ByVal x As Data.XML.Manager)
            Dim afl As New AdditionalFieldList
            Dim afd As AdditionalFieldDataList = Nothing
            afd = InAdditionalField.CreateFiledDataList(x)
            afl = InAdditionalField.CreateFieldList(x)

            For Each d In GetDocLst(dd, -1, DownloadParameter.AddFldVal)
                If d.Values.ContainsKey(DownloadParameter.Family) Then
                    Dim fam = CType(d.Values(DownloadParameter.Family), FamilyValue)
                    For Each p In fam.List.Values
                        p.AddFldList = afl
                        For Each i In afd
                            If p.DocId = i.DocId Then
                                p.AddFldData.Add(i)
                            End If
                        Next
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' The status list instance is shared by all members. Comments are attached to the member
        ''' with the matching DocId and keyed by CmtId.
        ''' </summary>
        Private Shared Sub ParseDocCmt(ByVal dd() As Document, ByVal xx As Common.Data.XML.Manager)
            Dim DocCmtStatList As DocCmtStatusList
            Dim CmtList As DocCommentList
            DocCmtStatList = ServerDocComment.CreateCmtStatusListFromXML(xx)
            CmtList = ServerDocComment.CreateCommentListFromXML(xx)
            For Each d In GetDocLst(dd, -1, DownloadParameter.DocCmtStat)
                If d.Values.ContainsKey(DownloadParameter.Family) Then
                    Dim fam = CType(d.Values(DownloadParameter.Family), FamilyValue)
                    For Each p In fam.List.Values
                        p.DocCmtStatList = DocCmtStatList
                        For Each i In CmtList.Values
                            ' The CmtId check makes repeat visits harmless, whether the same
                            ' shared member is reached through several documents of one family or
                            ' ParseDocCmtResult runs again.
                            If p.DocId = i.DocId AndAlso Not p.DocCmtCmtList.ContainsKey(i.CmtId) Then
                                p.DocCmtCmtList.Add(i.CmtId, i)
                            End If
                        Next
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Segment and SegmentAssignment both read the "Segment" table, so one row feeds whichever
        ''' of the two flags each document carries, each in its own SegmentValue.
        ''' </summary>
        Private Shared Sub ParseSegment(ByVal dd() As Document, ByVal x As Data.XML.Manager, ByVal p As DownloadParameter)
            For Each d In GetDocLst(dd, x.ValNum("docId"), p)
                If Not d.Values.ContainsKey(p) Then d.Values.Add(p, New SegmentValue)
                Dim sp = CType(d.Values(p), SegmentValue)
                sp.Add(x.ValNum("sgtId"))
                sp.AddSgtInfo(x.ValNum("sgtId"), x.ValStr("sgtTxt"), x.ValStr("sgtPath"))
            Next
        End Sub

        ''' <summary>
        ''' With setEmpty, one blank CommentValue goes to every Comment-flagged document. Otherwise
        ''' the row is copied and stored on the matching document. SetDownloadValue overwrites, so
        ''' when several rows share a docId, the last one wins.
        ''' </summary>
        Private Shared Sub ParseComment(ByVal dd() As Document, ByVal x As Data.XML.Manager, ByVal setEmpty As Boolean)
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
        ''' The BiblioValue goes only to Biblio-flagged documents with this docId. The priority step
        ''' below then also updates the matching family member of every Family-flagged document.
        ''' </summary>
        Private Shared Sub ParseBiblio(ByVal dd() As Document, ByVal x As Data.XML.Manager)
            Dim bv = New BiblioValue(x.ValDate("pubDat"), x.ValDate("filed"), x.ValDate("granted"), x.ValNum("rs"), x.ValStr("priocc"), x.ValStr("priono"), x.ValStr("priokd"), x.ValDate("priofiled"))
            bv.AppCC = x.ValStr("appCC")
            bv.AppDocNo = x.ValStr("appNo")
            bv.AppKD = x.ValStr("appKD")
            bv.FwdCit = x.ValNum("fwdCit")
            SetDownloadValue(GetDocLst(dd, x.ValNum("docId"), DownloadParameter.Biblio), bv)

            ' Documents without a FamilyValue, for example when the Family table had no rows for
            ' them, are skipped silently.
            For Each d In GetDocLst(dd, -1, DownloadParameter.Family)
                If d.Values.ContainsKey(DownloadParameter.Family) Then
                    Dim fam = CType(d.Values(DownloadParameter.Family), FamilyValue)
                    If fam.List.ContainsKey(x.ValNum("docId")) Then
                        Dim pat = fam.List(x.ValNum("docId"))
                        ' ToOADate is 0 for an unset Date, so the first priority with a filing date is
                        ' taken; later rows only replace it with an earlier filing date. The
                        ' member object is shared by every document of the family, so the update
                        ' shows in all of them.
                        If x.ValDate("priofiled").ToOADate <> 0 AndAlso (pat.PrioFiled.ToOADate = 0 Or pat.PrioFiled > x.ValDate("priofiled")) Then
                            pat.PrioFiled = x.ValDate("priofiled")
                            pat.PrioCC = x.ValStr("Priocc")
                            pat.PrioAppNo = x.ValStr("Priono")
                            pat.PrioKD = x.ValStr("priokd")
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' First groups all rows by famId and then by docId; within a family, the first row seen
        ''' for a docId wins. Each Family-flagged document found in a group then receives the whole
        ''' group. Example: rows (fam 7, doc 1), (fam 7, doc 2) and (fam 9, doc 3) give doc 1 the
        ''' members {1, 2} and doc 3 the member {3}. The SipPatentMember objects are shared between
        ''' documents of the same family.
        ''' </summary>
        Private Shared Sub ParseFamily(ByVal dd() As Document, ByVal x As Data.XML.Manager)
            Dim act As SipPatentMember
            Dim family = New Dictionary(Of Integer, Dictionary(Of Long, SipPatentMember))

            While x.Next
                act = New SipPatentMember(x.ValNum("memId"), x.ValNum("docId"), x.ValStr("cc"), x.ValStr("docNo"), x.ValStr("kd"))
                act.FamId = x.ValNum("famId")
                act.Filed = x.ValDate("filed")
                act.Published = x.ValDate("pubDat")
                act.LegalStatus = x.ValNum("rs")
                act.AppCC = x.ValStr("appcc")
                act.AppNo = x.ValStr("appno")
                act.AppKD = x.ValStr("appkd")
                act.TaskStatId = x.ValNum("taskStat")
                act.ReadStat = x.ValNum("memStat")

                If Not family.ContainsKey(act.FamId) Then
                    family.Add(act.FamId, New Dictionary(Of Long, SipPatentMember))
                End If
                ' Duplicate rows for the same member in one family are ignored.
                If Not family(act.FamId).ContainsKey(act.DocId) Then family(act.FamId).Add(act.DocId, act)
            End While

            Dim docListFam = GetDocLst(dd, -1, DownloadParameter.Family)
            For Each members In family.Values
                For Each dc In docListFam
                    If members.ContainsKey(dc.DocId) Then
                        ' A FamilyValue left from an earlier parse is reused, and FamilyValue.Add
                        ' replaces members with the same DocId.
                        If Not dc.Values.ContainsKey(DownloadParameter.Family) Then dc.Values.Add(DownloadParameter.Family, New FamilyValue)
                        Dim fam = CType(dc.Values(DownloadParameter.Family), FamilyValue)
                        For Each p In members.Values
                            fam.Add(p.DocId, p)
                        Next
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' The table name decides the classification type. An id seen in both tables is kept once
        ''' with both bits set: IPC (1) Or CPC (2) gives Type 3.
        ''' </summary>
        Private Shared Sub ParseIPC(ByVal dd() As Document, ByVal x As Data.XML.Manager, tab As String)
            For Each d In GetDocLst(dd, x.ValNum("docId"), DownloadParameter.IPC)
                If Not d.Values.ContainsKey(DownloadParameter.IPC) Then d.Values.Add(DownloadParameter.IPC, New IPCValue)
                Dim ipc = CType(d.Values(DownloadParameter.IPC), IPCValue)
                If tab.ToLower.Contains("ipc") = True Then
                    ipc.Add(x.ValNum("itId"), IPCValue.ClassificationType.IPC)
                ElseIf tab.ToLower.Contains("cpc") = True Then
                    ipc.Add(x.ValNum("itId"), IPCValue.ClassificationType.CPC)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Column names are chosen by parameter, and any parameter other than Applicant reads the
        ''' inventor columns. Repeated ids keep the first text, because AppInvValue.Add ignores
        ''' duplicates.
        ''' </summary>
        Private Shared Sub ParseAppInv(ByVal dd() As Document, ByVal x As Data.XML.Manager, ByVal p As DownloadParameter)
            Dim id As String = ""
            Dim Value As String = ""
            If p = DownloadParameter.Applicant Then
                id = "auId"
                Value = "ass"
            Else
                id = "iuId"
                Value = "inv"
            End If
            For Each d In GetDocLst(dd, x.ValNum("docId"), p)
                If Not d.Values.ContainsKey(p) Then d.Values.Add(p, New AppInvValue(p))
                CType(d.Values(p), AppInvValue).Add(x.ValNum(id), x.ValStr(Value))
            Next
        End Sub

        ''' <summary>
        ''' In the setEmpty case x is unused and may be Nothing. Otherwise the column is chosen from
        ''' the four text parameters. Any other p leaves s empty, and x.Value then falls back to "".
        ''' </summary>
        Private Shared Sub ParseFullText(ByVal dd() As Document, ByVal x As Data.XML.Manager, ByVal p As DownloadParameter, ByVal setEmpty As Boolean)
            Dim ft As FullTextValue
            Dim s As String = ""
            If setEmpty Then
                ft = New FullTextValue("", p)
                SetDownloadValue(GetDocLst(dd, -1, p), ft)
            Else
                Select Case p
                    Case DownloadParameter.Title
                        s = "title"
                    Case DownloadParameter.Abstract
                        s = "abst"
                    Case DownloadParameter.Claims
                        s = "clm"
                    Case DownloadParameter.Description
                        s = "dsc"
                End Select
                Dim f As String = x.Value(s, "").Trim
                f = Common.Data.XML.EntityConverter.Convert(f, True)
                ' This runs after entity conversion and before tag removal, so a <b> marker
                ' present at this point turns into a line break instead of being stripped with the
                ' other tags.
                f = f.Replace("<b>", Environment.NewLine)

                'remove all other tags
                f = Common.Data.XML.EntityConverter.RemoveXMLTags(f)

                ft = New FullTextValue(f, p)
                ft.OrgCC = x.ValStr("orgCC", "")
                ft.OrgDocNO = x.ValStr("orgDocNo", "")
                ft.OrgKD = x.ValStr("orgKd", "")
                ft.OrgLg = x.ValStr("orgLg", "")
                ft.Lg = x.ValStr("lg")
                ft.IsMt = x.ValBool("isMt")
                ' Overwrites any earlier text for the same document and parameter, so the last row
                ' per docId wins.
                SetDownloadValue(GetDocLst(dd, x.ValNum("docId"), p), ft)
            End If
        End Sub

        ''' <summary>
        ''' Collects, for each text type given by the numeric column t, the distinct languages
        ''' reported for the document.
        ''' </summary>
        Private Shared Sub ParseFullTextLG(ByVal dd() As Document, ByVal x As Data.XML.Manager, ByVal p As DownloadParameter)
            For Each d In GetDocLst(dd, x.ValNum("docId"), p)
                If Not d.Values.ContainsKey(DownloadParameter.FullTextLG) Then d.Values.Add(DownloadParameter.FullTextLG, New FullTextLGValue)
                Dim ftLG = CType(d.Values(DownloadParameter.FullTextLG), FullTextLGValue)
                Dim ftType = CType(x.ValNum("t"), TextType)
                ftLG.SetLg(ftType, x.ValStr("lg"))
            Next
        End Sub

        ''' <summary>
        ''' Decodes the base64 image column and stores the resulting Drawing.Image for the matching
        ''' Image-flagged documents.
        ''' </summary>
        Private Shared Sub ParseImage(ByVal dd() As Document, ByVal x As Data.XML.Manager)
            Dim i = Common.Imaging.Graphics.ImageFromBase64(x.ValStr("image"))

            Dim data = New ImageValue(i)

            SetDownloadValue(GetDocLst(dd, x.ValNum("docId"), DownloadParameter.Image), data)
        End Sub

        ''' <summary>
        ''' Requests comments for the ids of all documents in one call, whatever their flags. Each
        ''' returned row then goes through ParseComment, which only reaches Comment-flagged
        ''' documents.
        ''' </summary>
        Private Shared Sub LoadCommentIntern(ByVal dd() As Document)
            Dim li As New List(Of Long)
            Dim b As New ServerFamComment
            For Each d In dd
                li.Add(d.DocId)
            Next

            Dim xml = b.GetCommentList(li.ToArray)
            Dim x = New Common.Data.XML.Manager(xml)
            If x.SetTable("Comment") Then
                While x.Next
                    ParseComment(dd, x, False)
                End While
            End If
        End Sub

        ''' <summary>
        ''' Stores the same instance on every document given. Changing that value later shows
        ''' through all of them. An existing entry under the value's Parameter is replaced.
        ''' </summary>
        Private Shared Sub SetDownloadValue(ByVal dd() As Document, ByVal val As DownloadValue)
            For Each i In dd
                If i.Values.ContainsKey(val.Parameter) Then
                    i.Values(val.Parameter) = val
                Else
                    i.Values.Add(val.Parameter, val)
                End If
            Next
        End Sub

        ''' <summary>
        ''' A docId of -1 matches every document. The flag test needs all bits of p: a document
        ''' flagged Title Or Abstract matches p = Title, since (flags And Title) = Title.
        ''' </summary>
        Private Shared Function GetDocLst(ByVal dd() As Document, ByVal docId As Long, ByVal p As DownloadParameter) As Document()
            Dim ret As New List(Of Document)
            For Each d In dd
                If docId = -1 Or d.DocId = docId Then
                    If (d.Parameter And p) = p Then
                        ret.Add(d)
                    End If
                End If
            Next
            Return ret.ToArray
        End Function


        ''' <summary>
        ''' Maps the four text kinds to their parameters and throws for any other TextType.
        ''' </summary>
        Private Shared Function GetParFromTextType(ByVal t As TextType) As DownloadParameter
            If t = TextType.Title Then
                Return DownloadParameter.Title
            ElseIf t = TextType.Abstract Then
                Return DownloadParameter.Abstract
            ElseIf t = TextType.Claims Then
                Return DownloadParameter.Claims
            ElseIf t = TextType.Description Then
                Return DownloadParameter.Description
            Else
                Throw New Exception("GetParFromTextType unknown type")
            End If
        End Function

        ''' <summary>
        ''' A parameter with no Case gets an empty array. ParseDownloadResult's inner loop then runs
        ''' zero times, so no defaults are written for it either.
        ''' </summary>
        Private Shared Function GetTabls(ByVal p As DownloadParameter) As String()
            Dim a = New String() {}
            Select Case p
                Case DownloadParameter.Image
                    a = New String() {"Image"}
                Case DownloadParameter.Title
                    a = New String() {"Title"}
                Case DownloadParameter.Abstract
                    a = New String() {"Abstract"}
                Case DownloadParameter.Claims
                    a = New String() {"Claims"}
                Case DownloadParameter.Description
                    a = New String() {"Description"}
                Case DownloadParameter.Applicant
                    a = New String() {"Applicant"}
                Case DownloadParameter.Inventor
                    a = New String() {"Inventor"}
                Case DownloadParameter.IPC
                    a = New String() {"IPC", "CPC"}
                Case DownloadParameter.Family
                    a = New String() {"Family"}
                Case DownloadParameter.Biblio
                    a = New String() {"Biblio"}
                Case DownloadParameter.Comment
                    a = New String() {"Comment"}
                Case DownloadParameter.Segment
                    a = New String() {"Segment"}
                Case DownloadParameter.SegmentAssignment
                    a = New String() {"Segment"}
                Case DownloadParameter.DocCmtStat
                    a = New String() {"DocCmtStat"}
                Case DownloadParameter.AddFldVal
                    a = New String() {"AddFldVal"}
                Case DownloadParameter.FullTextLG
                    a = New String() {"FullTextLG"}
                Case DownloadParameter.DocumentLink
                    a = New String() {"DocumentLink"}
            End Select
            Return a
        End Function


    End Class

    ''' <summary>
    ''' Pairs a request, the document id and the flags of the wanted data, with the results that the
    ''' parse routines store in Values under each parameter.
    ''' </summary>
    Public Class Document
        Public DocId As Integer = 0
        Public MemId As Integer = 0
        Public Parameter As DownloadParameter = DownloadParameter.None
        ''' <summary>
        ''' Holds at most one value per parameter. Later parses replace or extend the entries
        ''' already there.
        ''' </summary>
        Public Values As New Dictionary(Of DownloadParameter, DownloadValue)

        Public Sub New()
            'Empty
        End Sub

        ''' <summary>
        ''' MemId stays 0 for this overload.
        ''' </summary>
        Public Sub New(ByVal inDocId As Integer, ByVal inPar As DownloadParameter)
            SubNew(inDocId, 0, inPar)
        End Sub

        Public Sub New(ByVal inDocId As Integer, ByVal inMemId As Integer, ByVal inPar As DownloadParameter)
            SubNew(inDocId, inMemId, inPar)
        End Sub

        Private Sub SubNew(ByVal inDocId As Integer, ByVal inMemId As Integer, ByVal inPar As DownloadParameter)
            DocId = inDocId
            MemId = inMemId
            Parameter = inPar
        End Sub


        ''' <summary>
        ''' Reads the document's own member out of its parsed family. It returns "" until
        ''' ParseFamily has attached a FamilyValue containing this DocId.
        ''' </summary>
        Public Function GetDocNo() As String
            If Values.ContainsKey(DownloadParameter.Family) Then
                Dim fam = CType(Values(DownloadParameter.Family), FamilyValue)
                If fam.List.ContainsKey(DocId) Then
                    Return fam.List(DocId).FullName
                End If
            End If
            Return ""
        End Function

        ''' <summary>
        ''' CC, DocNo and KD use the same lookup as GetDocNo and give "" under the same conditions.
        ''' </summary>
        Public ReadOnly Property CC As String
            Get
                If Values.ContainsKey(DownloadParameter.Family) Then
                    Dim fam = CType(Values(DownloadParameter.Family), FamilyValue)
                    If fam.List.ContainsKey(DocId) Then
                        Return fam.List(DocId).CC
                    End If
                End If
                Return ""
            End Get
        End Property

        Public ReadOnly Property DocNo As String
            Get
                If Values.ContainsKey(DownloadParameter.Family) Then
                    Dim fam = CType(Values(DownloadParameter.Family), FamilyValue)
                    If fam.List.ContainsKey(DocId) Then
                        Return fam.List(DocId).DocNo
                    End If
                End If
                Return ""
            End Get
        End Property

        Public ReadOnly Property KD As String
            Get
                If Values.ContainsKey(DownloadParameter.Family) Then
                    Dim fam = CType(Values(DownloadParameter.Family), FamilyValue)
                    If fam.List.ContainsKey(DocId) Then
                        Return fam.List(DocId).KD
                    End If
                End If
                Return ""
            End Get
        End Property

    End Class


#Region " Datadownload download widget | "

    ''' <summary>
    ''' Base of all stored results. Parameter is the key that SetDownloadValue files the value
    ''' under, so each subclass sets it in its constructor.
    ''' </summary>
    Public Class DownloadValue
        Public Parameter As DownloadParameter = DownloadParameter.None
    End Class

    Public Class ImageValue : Inherits DownloadValue
        Public Image As Drawing.Image = Nothing
        Public Sub New(ByVal img As Drawing.Image)
            Image = img
            Parameter = DownloadParameter.Image
        End Sub
    End Class

    ''' <summary>
    ''' The Org fields and Lg come from optional columns that default to "".
    ''' </summary>
    Public Class FullTextValue : Inherits DownloadValue
        Public Text As String = ""
        Public OrgCC As String = ""
        Public OrgDocNO As String = ""
        Public OrgKD As String = ""
        Public OrgLg As String = ""
        Public Lg As String = ""
        Public IsMt As Boolean = False
        Public Sub New(ByVal inText As String, ByVal p As DownloadParameter)
            Text = inText
            Parameter = p
        End Sub
    End Class

    ''' <summary>
    ''' Maps each text type to its list of language codes, without repeats, in the order they were
    ''' first seen.
    ''' </summary>
    Public Class FullTextLGValue : Inherits DownloadValue
        Public LgList As New Dictionary(Of TextType, List(Of String))
        Public Sub New()
            Parameter = DownloadParameter.FullTextLG
        End Sub

        ''' <summary>
        ''' Creates the list for a text type on first use, and adds a language only when it is not
        ''' listed yet.
        ''' </summary>
        Public Sub SetLg(ByVal p As TextType, ByVal lg As String)
            If Not LgList.ContainsKey(p) Then LgList.Add(p, New List(Of String))
            If Not LgList(p).Contains(lg) Then LgList(p).Add(lg)
        End Sub

    End Class

    ''' <summary>
    ''' Maps person ids to names, and the first name per id is kept.
    ''' </summary>
    Public Class AppInvValue : Inherits DownloadValue
        Public List As New Dictionary(Of Long, String)

        Public Sub New(ByVal p As DownloadParameter)
            Parameter = p
        End Sub

        Public Sub Add(ByVal Id As Long, ByVal txt As String)
            If Not List.ContainsKey(Id) Then List.Add(Id, txt)
        End Sub
    End Class

    ''' <summary>
    ''' Keyed by classification id, so an id reported under both schemes stays as one entry with
    ''' combined type bits.
    ''' </summary>
    Public Class IPCValue : Inherits DownloadValue
        Public List As New Dictionary(Of Long, ClassificationValue)
        Public Sub New()
            Parameter = DownloadParameter.IPC
        End Sub

        Public Sub Add(ByVal id As Long, ByVal type As ClassificationType)
            If Not List.ContainsKey(id) Then
                List.Add(id, New ClassificationValue(id, type))
            Else
                List(id).AddType(type)
            End If
        End Sub

        Public Enum ClassificationType
            NOTSET = 0
            IPC = 1
            CPC = 2
        End Enum
        Public Class ClassificationValue
            Private _id As Long
            Private _type As ClassificationType

            Public ReadOnly Property Id As Long
                Get
                    Return _id
                End Get
            End Property

            Public ReadOnly Property Type As ClassificationType
                Get
                    Return _type
                End Get
            End Property

            Public Sub AddType(inType As ClassificationType)
                ' The type bits only accumulate; there is no way to clear one.
                _type = _type Or inType
            End Sub

            Public Sub New(inId As Long, inType As ClassificationType)
                _id = inId
                _type = inType
            End Sub
        End Class

    End Class


    ''' <summary>
    ''' Holds the family members of one document, keyed by member DocId. The SipPatentMember objects
    ''' may also sit in the FamilyValue of other documents from the same family.
    ''' </summary>
    Public Class FamilyValue : Inherits DownloadValue

        Public List As New Dictionary(Of Long, SipPatentMember)

        Public Sub New()
            Parameter = DownloadParameter.Family
        End Sub

        ''' <summary>
        ''' The key is taken from pat.DocId, and a member with an existing key replaces the old
        ''' entry.
        ''' </summary>
        Public Sub Add(ByVal docId As Long, ByVal pat As SipPatentMember)
            If List.ContainsKey(pat.DocId) Then
                List(pat.DocId) = pat
            Else
                List.Add(pat.DocId, pat)
            End If
        End Sub

        ''' <summary>
        ''' Returns the member ids in the dictionary's enumeration order.
        ''' </summary>
        Public Function GetDocIds() As Long()
            Dim li = New List(Of Long)
            For Each i In List.Values
                li.Add(i.DocId)
            Next
            Return li.ToArray
        End Function
    End Class

#End Region


End Namespace
