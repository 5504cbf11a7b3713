Namespace Global.VelneZa.DocDataDownload

    ''' <summary>
    ''' Title, abstract, claims and description of documents with their languages, from the server's
    ''' document data (DataDownloader) in the language asked for where the server has it.
    ''' LoadFulltext sets the properties to one document's texts.
    ''' </summary>
    Public Class FullTextLoader
        Private ReadOnly mDocIds() As Integer
        Private ReadOnly mLng As String
        Private ReadOnly mDocs As New Dictionary(Of Integer, Document)

        Public Property Title As String = ""
        Public Property TitleLng As String = ""
        Public Property Abstract As String = ""
        Public Property AbstactLng As String = ""
        Public Property Claim As String = ""
        Public Property ClaimLng As String = ""
        Public Property Description As String = ""
        Public Property DescriptionLng As String = ""

        Public Sub New(ByVal docIds() As Integer, ByVal lng As String)
            mDocIds = docIds
            mLng = lng
        End Sub

        ''' <summary>
        ''' Loads the texts of all documents in one server call; False when the call fails.
        ''' </summary>
        Public Function Download() As Boolean
            Return Download(mDocIds)
        End Function

        Private Function Download(ByVal docIds() As Integer) As Boolean
            Dim dd = docIds.Select(Function(id) New Document(id, DownloadParameter.FullText)).ToArray()
            If Not DataDownloader.Download(dd, mLng, True) Then Return False
            For Each d In dd
                mDocs(d.DocId) = d
            Next
            Return True
        End Function

        ''' <summary>
        ''' Sets the properties to the texts of the document, which is loaded first if Download did not.
        ''' </summary>
        Public Sub LoadFulltext(ByVal docId As Integer)
            If Not mDocs.ContainsKey(docId) AndAlso Not Download({docId}) Then Throw New Exception("Full text of document " & docId & " not loaded")
            Dim d = mDocs(docId)
            Title = Text(d, DownloadParameter.Title, TitleLng)
            Abstract = Text(d, DownloadParameter.Abstract, AbstactLng)
            Claim = Text(d, DownloadParameter.Claims, ClaimLng)
            Description = Text(d, DownloadParameter.Description, DescriptionLng)
        End Sub

        Private Shared Function Text(ByVal d As Document, ByVal p As DownloadParameter, ByRef lng As String) As String
            Dim v As FullTextValue = Nothing
            If d.Values.ContainsKey(p) Then v = TryCast(d.Values(p), FullTextValue)
            lng = If(v Is Nothing, "", v.Lg)
            Return If(v Is Nothing, "", v.Text)
        End Function
    End Class
End Namespace
