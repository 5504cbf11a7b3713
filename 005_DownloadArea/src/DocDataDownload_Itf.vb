Imports VelneZa.DocDataDownload

''' <summary>
''' Runs a document data download (VelneZa.DocDataDownload.DataDownloader) on a background thread
''' and reports the filled documents through DownloadReady; a failed call reports an empty array.
''' </summary>
Public Class DocDataDownload_Itf

    Public Event DownloadReady(dd() As VelneZa.DocDataDownload.Document, requestedLng As String)

    Public Sub DownloadAsync(doc As VelneZa.DocDataDownload.Document, ignoreSegmentSelection As Boolean)
        DownloadAsync(doc, "", ignoreSegmentSelection)
    End Sub

    Public Sub DownloadAsync(doc As VelneZa.DocDataDownload.Document, inLng As String, ignoreSegmentSelection As Boolean)
        Dim t As New Threading.Thread(Sub() Download(doc, inLng, ignoreSegmentSelection))
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub Download(doc As VelneZa.DocDataDownload.Document, inLng As String, ignoreSegmentSelection As Boolean)
        Dim dd() As VelneZa.DocDataDownload.Document = {doc}
        If Not DataDownloader.Download(dd, inLng, ignoreSegmentSelection) Then dd = New VelneZa.DocDataDownload.Document() {}
        RaiseEvent DownloadReady(dd, inLng)
    End Sub
End Class
