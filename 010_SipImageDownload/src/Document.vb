Imports System.ServiceModel

''' <summary>
''' One patent document on the image server (IPatDownload at the options' PatDownloadURL, see
''' ServerOptions): its page layout and its page images, which are kept in the FileCache.
''' CheckAvailable registers the document on the server and must come before the other calls.
''' </summary>
Public Class Document
    Private mCC As String = ""
    Private mDocNo As String = ""
    Private mKD As String = ""
    Private mPatId As Long = -1
    Private mClient As IPatDownload = Nothing

    Public ImageInfo As New ImageInfo

    Public Sub New(ByVal inCC As String, ByVal inDocNo As String, ByVal inKD As String)
        mCC = inCC
        mDocNo = inDocNo
        mKD = inKD
    End Sub

    Public ReadOnly Property CC() As String
        Get
            Return mCC
        End Get
    End Property

    Public ReadOnly Property DocNo() As String
        Get
            Return mDocNo
        End Get
    End Property

    Public ReadOnly Property KD() As String
        Get
            Return mKD
        End Get
    End Property

    ''' <summary>
    ''' Reads the page layout from the server. False with an empty msg when the server does not know
    ''' the document; msg holds the reason for any other failure.
    ''' </summary>
    Public Function CheckAvailable(Optional ByRef msg As String = "") As Boolean
        msg = ""
        If Not ServerOptions.UseNewImageServer Then
            msg = "No image server set"
            Return False
        End If
        Try
            mClient = ChannelFactory(Of IPatDownload).CreateChannel(WCF.GetHTTPBinding(), New EndpointAddress(ServerOptions.PatDownloadURL))
            mPatId = mClient.CreatePatent(mCC, mDocNo, mKD)
            Dim cnt As Integer = 0
            Dim pages()() As Integer = Nothing
            If mClient.GetImageInfoPg(mPatId, cnt, pages, msg) AndAlso pages IsNot Nothing Then
                ImageInfo = New ImageInfo(cnt, pages)
                Return ImageInfo.Validate()
            End If
        Catch ex As Exception
            msg = ex.Message
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The images of the pages pgFrom to pgTo, from the cache when it holds them all; Nothing when
    ''' the server fails.
    ''' </summary>
    Public Function DownloadPages(ByVal pgFrom As Integer, ByVal pgTo As Integer) As Byte()()
        If FileCache.PagesAvailable(Me, pgFrom, pgTo) Then Return FileCache.GetPages(Me, pgFrom, pgTo)
        Try
            Dim img()() As Byte = Nothing
            mClient.GetImagePages(mPatId, pgFrom, pgTo, img)
            If img IsNot Nothing Then
                For i As Integer = 0 To img.Length - 1
                    If img(i) IsNot Nothing AndAlso img(i).Length > 0 Then FileCache.AddPage(Me, pgFrom + i, img(i))
                Next
            End If
            Return img
        Catch ex As Exception
            Common.Diagnostics.Log.Write("ImageDownload - " & ex.Message)
            Return Nothing
        End Try
    End Function

    Public Function DownloadPage(ByVal page As Integer, ByRef data As Byte()) As Boolean
        Dim img()() As Byte = DownloadPages(page, page)
        If img Is Nothing OrElse img.Length = 0 OrElse img(0) Is Nothing OrElse img(0).Length = 0 Then Return False
        data = img(0)
        Return True
    End Function

    Public Function DownloadImage(ByVal page As Integer, ByRef img As Image) As Boolean
        Dim data As Byte() = Nothing
        If Not DownloadPage(page, data) Then Return False
        img = Image.FromStream(New System.IO.MemoryStream(data))
        Return True
    End Function

    Public Function AllPagesComplete() As Boolean
        Return mClient.AllPagesComplete(mPatId)
    End Function

    Public Function AllFiguresComplete() As Boolean
        Return mClient.AllFiguresComplete(mPatId)
    End Function

    ''' <summary>
    ''' Drops a bad page from the cache and reports it to the server, which loads it again.
    ''' </summary>
    Public Sub BlamePage(ByVal page As Integer)
        FileCache.DeletePage(Me, page)
        If mClient IsNot Nothing Then mClient.BlamePage(mPatId, page)
    End Sub

    Public Sub CreatePDF(ByVal pdfPath As String)
        PDFCreator.CreatePdf(Me, pdfPath)
    End Sub

    Public Sub Close()
        Try
            If mClient IsNot Nothing AndAlso mPatId <> -1 Then mClient.ClosePatent(mPatId)
        Catch ex As Exception
            Common.Diagnostics.Log.Write("ImageDownload - " & ex.Message)
        End Try
    End Sub
End Class
