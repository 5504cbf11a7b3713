Imports DocDataDownload
Imports VelneZa
Imports System.Collections.Generic
Imports System.Drawing

''' <summary>
''' Wraps the asynchronous document download and turns each finished download into one event per
''' part that arrived.
''' </summary>
Public Class DataDownload
#Region "Events"
    ''' <summary>
    ''' Comment event
    ''' </summary>
    ''' <param name="c">object with doc id and comment</param>
    ''' <param name="updateRtf">set true if the comment should be displayed in the editor, when data is completely loaded</param>
    Public Event CommentReady(ByVal c As CommentValue, ByVal updateRtf As Boolean)
    Public Event BiblioReady(ByVal b As BiblioValue)
    ''' <summary>
    ''' fulltext is Ready
    ''' </summary>
    ''' <param name="t">title</param>
    ''' <param name="a">abstract</param>
    ''' <param name="c">claims</param>
    ''' <param name="d">description</param>
    ''' <param name="updateRtf">update the editor, if data download is completly done</param>
    Public Event FullTextReady(ByVal t As FullTextValue, ByVal a As FullTextValue, ByVal c As FullTextValue, ByVal d As FullTextValue, ByVal updateRtf As Boolean)
    ''' <summary>
    ''' application, inventor and ipc list is Ready
    ''' </summary>
    ''' <param name="appLst">application numbers</param>
    ''' <param name="invLst">inventors</param>
    ''' <param name="ipcLst">ipcs</param>
    Public Event AppInvIpcReady(ByVal appLst As Dictionary(Of Long, String), _
                                ByVal invLst As Dictionary(Of Long, String), _
                                ByVal ipcLst As Dictionary(Of Long, DocDataDownload.IPCValue.ClassificationValue))
    Public Event ImageReady(ByVal img As Image)
    ''' <summary>
    ''' list of family members is Ready
    ''' </summary>
    ''' <param name="patLst">family member list</param>
    ''' <param name="updateRtf">update the editor, if data download is completly done</param>
    Public Event FamilyReady(ByVal patLst As Dictionary(Of Long, SipPatentMember), ByVal updateRtf As Boolean)
    ''' <summary>
    ''' fulltext language versions
    ''' </summary>
    ''' <param name="lgList">all fulltext languages in the original, tranlated title, abstract, claims and description</param>
    ''' <param name="requestedLng">in this language, fulltext are firstly presented</param>
    Public Event FullTextLGReady(ByVal lgList As Dictionary(Of TextType, List(Of String)), ByVal requestedLng As String)
    ''' <summary>
    ''' complete download is finished
    ''' </summary>
    ''' <remarks>all information need not be downloads twice</remarks>
    Public Event CompleteDownloadReady()
#End Region

    ''' <summary>
    ''' WithEvents wires DownloadReady to meDataDownoad_DownloadReady.
    ''' </summary>
    Private WithEvents meDataDownoad As New Itf

#Region "Constructor/Destructor"
    Public Sub New()
        ' The downloader is initialised with the global user before any request can be made.
        meDataDownoad.Init(GlobMain.Glob.User)
    End Sub
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Downloads the fulltext data: claims, abstract, title and cermn description
    ''' </summary>
    ''' <param name="docId">document id of the patent, e.g. 85355161</param>
    ''' <param name="memId">family id, unique member id of the collection</param>
    ''' <param name="inLng">abstract, title and claims are translated in this lngauge</param>
    ''' <param name="withLG">in withLG all translated fulltext are downloaded as well</param>
    Public Sub DownloadFullText(ByVal docId As Long, ByVal memId As Long, ByVal inLng As String, ByVal withLG As Boolean)
        ' BaseData is part of every request below except the comment-only download.
        Dim param As DownloadParameter = DownloadParameter.BaseData Or DownloadParameter.TitleSel Or DownloadParameter.AbstractSel Or DownloadParameter.ClaimsSel Or DownloadParameter.DescriptionSel

        ' FulltextLg adds the list of available fulltext languages, reported by FullTextLGReady.
        If withLG Then param = param Or DownloadParameter.FulltextLg

        meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, param), inLng, True)
    End Sub

    ''' <summary>
    ''' Downloads the comment of the document with document, familiy id
    ''' </summary>
    ''' <param name="docId">document id of the patent, e.g. 85355161</param>
    ''' <param name="memId">family id, unique member id of the collection</param>
    Public Sub DownloadComment(ByVal docId As Long, ByVal memId As Long)
        meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, DownloadParameter.Comment), True)
    End Sub

    Public Sub DownloadBibAppInvIPCImgCmt(ByVal docId As Long, ByVal memId As Long)
        ' Combines biblio, applicants, inventors, IPCs, first-page image and comment in one
        ' request.
        Dim param As DownloadParameter = DownloadParameter.BaseData Or DownloadParameter.Bibliodata Or DownloadParameter.Application Or _
                                         DownloadParameter.Inventors Or DownloadParameter.IPCs Or DownloadParameter.Image Or _
                                         DownloadParameter.Comment

        meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, param), True)
    End Sub

    Public Sub DownloadFamDocCmtAddFld(ByVal docId As Long, ByVal memId As Long)
        ' Combines comment history, document links, additional field info and family members in
        ' one request.
        Dim param As DownloadParameter = DownloadParameter.BaseData Or _
                                         DownloadParameter.CommentHistory Or _
                                         DownloadParameter.DocLink Or _
                                         DownloadParameter.AddFieldInfo Or _
                                         DownloadParameter.FamilyMembers
        meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, param), True)
    End Sub

    ''' <summary>
    ''' Downloads the biblio data, application number, inventors, ipcs and the document comment
    ''' </summary>
    ''' <param name="docId">document id of the patent, e.g. 85355161</param>
    ''' <param name="memId">family id, unique member id of the collection</param>
    Public Sub DownloadRest(ByVal docId As Long, ByVal memId As Long)
        ' Like the biblio request but without the image, and adding family members, additional
        ' fields and comment history.
        Dim param As DownloadParameter = DownloadParameter.BaseData Or DownloadParameter.Bibliodata Or DownloadParameter.Application Or DownloadParameter.Inventors Or DownloadParameter.IPCs Or DownloadParameter.Comment Or _
                                         DownloadParameter.FamilyMembers Or DownloadParameter.AddFieldInfo Or DownloadParameter.CommentHistory

        meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, param), True)
    End Sub

    ''' <summary>
    ''' downloads the first page of the document
    ''' </summary>
    ''' <param name="docId">document id of the patent, e.g. 85355161</param>
    ''' <param name="memId">family id, unique member id of the collection</param>
    Public Sub DownloadImage(ByVal docId As Long, ByVal memId As Long)
        Dim param As DownloadParameter = DownloadParameter.BaseData Or DownloadParameter.Image

        meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, param), True)
    End Sub

    ''' <summary>
    ''' Downloads every content about the patent: baseData, image, title, abstract, claims, description in the spotfire language, bibilo related data
    ''' comments, ipcs, appinv and family members
    ''' </summary>
    ''' <param name="docId">document id of the patent, e.g. 85355161</param>
    ''' <param name="memId">family id, unique member id of the collection</param>
    ''' <param name="inLng">fulltext (title, abstract, claims, description) in this language for presentation</param>
    ''' <param name="bWithImage">image is downloaded as well? - not needed for presentation</param>
    Public Sub DownloadComplete(ByVal docId As Long, ByVal memId As Long, ByVal inLng As String, ByVal bWithImage As Boolean)
        Dim param As DownloadParameter = DownloadParameter.BaseData Or DownloadParameter.Bibliodata Or DownloadParameter.FulltextLg Or _
                                         DownloadParameter.TitleSel Or DownloadParameter.AbstractSel Or DownloadParameter.ClaimsSel Or _
                                         DownloadParameter.DescriptionSel Or DownloadParameter.Application Or DownloadParameter.Inventors Or _
                                         DownloadParameter.IPCs Or DownloadParameter.Comment Or DownloadParameter.AddFieldInfo Or _
                                         DownloadParameter.FamilyMembers Or DownloadParameter.CommentHistory Or DownloadParameter.DocLink

        ' The first-page image is optional here because presentation does not need it.
        If bWithImage Then param = param Or DownloadParameter.Image

        ' Only this request is marked as a complete download, which changes updateRtf in every
        ' part event and triggers CompleteDownloadReady.
        meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, param, True), inLng, True)
    End Sub
#End Region

#Region "Download Ready"
    Private Sub meDataDownoad_DownloadReady(ByVal dd() As Document, ByVal requestedLng As String) Handles meDataDownoad.DownloadReady
        ' Only the first returned document is parsed; an empty array raises no event. The cast
        ' holds because every request here passes a DownloadDocument to DownloadAsync.
        If dd.Length > 0 Then ParseDownload(CType(dd(0), DownloadDocument), requestedLng)
    End Sub

    Private Sub ParseDownload(ByVal d As DownloadDocument, ByVal requestedLng As String)
        ' Event order is fulltext, comment, applicants/inventors/IPCs, biblio, image, family, then
        ' language list; handlers may rely on earlier parts having arrived.
        CheckForFullText(d)
        CheckForComment(d)
        CheckForAppInvIpc(d)
        CheckForBiblio(d)
        CheckForImage(d)
        CheckForFamily(d)
        CheckForLG(d, requestedLng)
        ' Raised after all part events, so handlers already hold every part when they react to the
        ' end of a complete download.
        If d.CompleteDownload Then RaiseEvent CompleteDownloadReady()
    End Sub

    Private Sub CheckForLG(ByVal doc As DownloadDocument, ByVal requestedLng As String)
        Dim p As DownloadParameter = DownloadParameter.FulltextLg

        ' Both the requested flag and a returned value are required. VB's And does not
        ' short-circuit, so Values is read even when the flag is absent.
        If (doc.Parameter And p) = p And doc.Values.ContainsKey(p) Then
            Dim l As DocDataDownload.FullTextLGValue = doc.Values.Item(p)

            RaiseEvent FullTextLGReady(l.LgList, requestedLng)
        End If
    End Sub

    Private Sub CheckForFamily(ByVal doc As DownloadDocument)
        Dim p As DownloadParameter = DownloadParameter.FamilyMembers

        If (doc.Parameter And p) = p And doc.Values.ContainsKey(p) Then
            Dim f As DocDataDownload.FamilyValue = doc.Values.Item(p)

            ' updateRtf is true only for partial downloads; a complete download leaves the editor
            ' update until CompleteDownloadReady.
            RaiseEvent FamilyReady(f.List, Not doc.CompleteDownload)
        End If
    End Sub

    Private Sub CheckForImage(ByVal doc As DownloadDocument)
        Dim p As DownloadParameter = DownloadParameter.Image

        If (doc.Parameter And p) = p And doc.Values.ContainsKey(p) Then
            Dim i As DocDataDownload.ImageValue = doc.Values.Item(p)

            RaiseEvent ImageReady(i.Image)
        End If
    End Sub

    Private Sub CheckForBiblio(ByVal doc As DownloadDocument)
        Dim p As DownloadParameter = DownloadParameter.Bibliodata

        If (doc.Parameter And p) = p And doc.Values.ContainsKey(p) Then
            RaiseEvent BiblioReady(doc.Values.Item(p))
        End If
    End Sub

    Private Sub CheckForAppInvIpc(ByVal doc As DownloadDocument)
        ' Each flag is checked separately, so any subset of the three lists may be present.
        Dim pList() As DownloadParameter = New DownloadParameter() {DownloadParameter.Application, DownloadParameter.Inventors, DownloadParameter.IPCs}
        Dim apps As New Dictionary(Of Long, String)
        Dim invs As New Dictionary(Of Long, String)
        Dim ipcs As New Dictionary(Of Long, IPCValue.ClassificationValue)
        Dim found As Boolean = False

        For Each p As DownloadParameter In pList
            If (doc.Parameter And p) = p And doc.Values.ContainsKey(p) Then
                If p = DownloadParameter.Application Then
                    apps = CType(doc.Values.Item(p), AppInvValue).List
                ElseIf p = DownloadParameter.Inventors Then
                    invs = CType(doc.Values.Item(p), AppInvValue).List
                ElseIf p = DownloadParameter.IPCs Then
                    ipcs = CType(doc.Values.Item(p), IPCValue).List
                End If

                found = True
            End If
        Next

        ' Raised if at least one of the three lists arrived; lists not requested or not returned
        ' are passed as empty dictionaries, never Nothing.
        If found Then RaiseEvent AppInvIpcReady(apps, invs, ipcs)
    End Sub

    Private Sub CheckForComment(ByVal doc As DownloadDocument)
        Dim p As DownloadParameter = DownloadParameter.Comment

        ' Whenever a comment was requested an event is raised, even if none came back, so the
        ' editor is never left showing the previous document's comment.
        If (doc.Parameter And p) = p Then
            If doc.Values.ContainsKey(p) Then
                ' updateRtf is false during a complete download, as for the other parts.
                RaiseEvent CommentReady(doc.Values.Item(p), Not doc.CompleteDownload)
            Else
                ' An empty comment carrying the doc id stands in for a missing one.
                Dim c As New CommentValue

                c.DocId = doc.DocId
                c.Comment = ""
                RaiseEvent CommentReady(c, Not doc.CompleteDownload)
            End If
        End If
    End Sub

    Private Sub CheckForFullText(ByVal doc As DownloadDocument)
        Dim ctList() As DownloadParameter = New DownloadParameter() {DownloadParameter.TitleSel, DownloadParameter.AbstractSel, DownloadParameter.ClaimsSel, DownloadParameter.DescriptionSel}
        Dim found As Boolean = False
        Dim t As FullTextValue = Nothing
        Dim a As FullTextValue = Nothing
        Dim c As FullTextValue = Nothing
        Dim d As FullTextValue = Nothing

        For Each p As DownloadParameter In ctList
            If (doc.Parameter And p) = p And doc.Values.ContainsKey(p) Then
                Dim v As FullTextValue = doc.Values.Item(p)
                ' Built from the original country code, document number and kind code, trimmed and
                ' upper-cased, e.g. "EP 1234567 A1".
                Dim b As String = (v.OrgCC & " " & v.OrgDocNO & " " & v.OrgKD).Trim.ToUpper

                If p = DownloadParameter.TitleSel Then
                    t = v
                End If

                If p = DownloadParameter.AbstractSel Then
                    a = v
                End If

                If p = DownloadParameter.ClaimsSel Then
                    c = v
                End If

                If p = DownloadParameter.DescriptionSel Then
                    d = v
                End If

                found = True
            End If
        Next

        ' Parts not requested or not returned are passed as Nothing, so handlers must check each
        ' of t, a, c and d.
        If found Then RaiseEvent FullTextReady(t, a, c, d, Not doc.CompleteDownload)
    End Sub
#End Region

    ''' <summary>
    ''' Carries the complete-download flag through the asynchronous round trip, so the ready handler
    ''' knows how the request was made.
    ''' </summary>
    Private Class DownloadDocument
        Inherits Document
        Public CompleteDownload As Boolean = False

        Public Sub New(ByVal inDocId As Long, ByVal inMemId As Long, ByVal inPar As DownloadParameter)
            MyBase.New(inDocId, inMemId, inPar)
        End Sub

        Public Sub New(ByVal inDocId As Long, ByVal inMemId As Long, ByVal inPar As DownloadParameter, ByVal isCompleteDownload As Boolean)
            MyBase.New(inDocId, inMemId, inPar)
            CompleteDownload = isCompleteDownload
        End Sub
    End Class
End Class
