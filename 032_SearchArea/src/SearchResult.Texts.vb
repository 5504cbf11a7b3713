Imports VelneZa.DocDataDownload

''' <summary>
''' What the result list (005 SipResultList) shows beside the members: titles and abstracts,
''' family comments, task items and comment status, loaded for given members on request.
''' </summary>
Partial Public Class SearchResult
    Public TitleList As New Dictionary(Of Integer, String)
    Public AbstractList As New Dictionary(Of Integer, String)
    Public FamCmtList As New Dictionary(Of Integer, CommentValue)

    ''' <summary>
    ''' Downloads title and abstract and/or the family comment of the members (process
    ''' PN_DOC_DOWNLOAD_SEGMENTS); returns the number of members that got data.
    ''' </summary>
    Public Function DownloadAbst(ByVal memIds As List(Of Integer), ByVal withAbst As Boolean, ByVal withFamCmt As Boolean) As Integer
        Dim par As DownloadParameter = DownloadParameter.None
        If withAbst Then par = par Or DownloadParameter.Title Or DownloadParameter.Abstract
        If withFamCmt Then par = par Or DownloadParameter.Comment
        Dim docs As New List(Of Document)
        For Each memId In memIds
            If MemberList.ContainsKey(memId) Then docs.Add(New Document(MemberList(memId).DocId, memId, par))
        Next
        If docs.Count = 0 OrElse Not DataDownloader.Download(docs.ToArray, "", True) Then Return 0
        Dim n As Integer = 0
        For Each d In docs
            Dim v As DownloadValue = Nothing
            If d.Values.TryGetValue(DownloadParameter.Title, v) Then TitleList(d.MemId) = CType(v, FullTextValue).Text
            If d.Values.TryGetValue(DownloadParameter.Abstract, v) Then AbstractList(d.MemId) = CType(v, FullTextValue).Text
            If d.Values.TryGetValue(DownloadParameter.Comment, v) Then FamCmtList(d.MemId) = CType(v, CommentValue)
            If d.Values.Count > 0 Then n += 1
        Next
        Return n
    End Function

    ''' <summary>Sets the task item of each member from a reply of InpTaskItems (by document id).</summary>
    Public Sub InitTaskItems(ByVal x As Common.Data.XML.Manager)
        For Each item In VelneZa.Tasks.Items.XML.Parser.ParseUsrTaskItems(x)
            For Each m In MemberList.Values
                If m.DocId = item.DocId Then m.TaskItem = item
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sets each member's comment status to the highest status of its comments, and the
    ''' family's to the highest of its members, from a reply of InpDocCmt (action 6).
    ''' </summary>
    Public Sub InitDocComment(ByVal x As Common.Data.XML.Manager)
        Dim statList As Dictionary(Of Integer, VelneZa.Evaluation.Status.Model) = Nothing
        For Each cmt In VelneZa.Evaluation.XML.Parser.ParseCommentList(x, statList).Values
            Dim m As PatentMember = Nothing
            If Not MemberList.TryGetValue(CInt(cmt.MemId), m) OrElse cmt.Status Is Nothing Then Continue For
            If m.DocStatus Is Nothing OrElse m.DocStatus.Value < cmt.Status.Value Then m.DocStatus = cmt.Status
            Dim fam As PatentFamily = Nothing
            If PatentList.TryGetValue(m.FamId, fam) AndAlso (fam.FamMaxDocStatus Is Nothing OrElse fam.FamMaxDocStatus.Value < cmt.Status.Value) Then fam.FamMaxDocStatus = cmt.Status
        Next
    End Sub
End Class
