Namespace DocDataDownload

    ''' <summary>
    ''' The folders (segments) a document is in, with each folder's text and path.
    ''' </summary>
    Public Class SegmentValue : Inherits DownloadValue
        Public SgtList As New List(Of Long)
        Private SgtPath As New Dictionary(Of Long, String)

        Public Sub New()
            Parameter = DownloadParameter.Segment
        End Sub

        Public Sub Add(ByVal sgtId As Long)
            If Not SgtList.Contains(sgtId) Then SgtList.Add(sgtId)
        End Sub

        ''' <summary>
        ''' Keeps the path of the folder, or its text when the server sends no path.
        ''' </summary>
        Public Sub AddSgtInfo(ByVal sgtId As Long, ByVal txt As String, ByVal path As String)
            SgtPath(sgtId) = If(String.IsNullOrEmpty(path), txt, path)
        End Sub

        Public Function GetSgtPath(ByVal sgtId As Long) As String
            Return If(SgtPath.ContainsKey(sgtId), SgtPath(sgtId), "")
        End Function
    End Class

    ''' <summary>
    ''' The family comment of a document with its author and time.
    ''' </summary>
    Public Class CommentValue : Inherits DownloadValue
        Public DocId As Long
        Public MemId As Long
        Public FamId As Long
        Public Comment As String = ""
        Public UsrId As Long
        Public UsrName As String = ""
        Public EMail As String = ""
        Public LMod As DateTime

        Public Sub New()
            Parameter = DownloadParameter.Comment
        End Sub
    End Class

    ''' <summary>
    ''' The bibliographic dates, legal status, priority and application number of a document.
    ''' </summary>
    Public Class BiblioValue : Inherits DownloadValue
        Public Published As DateTime
        Public Filed As DateTime
        Public Granted As DateTime
        Public LegalState As LSType
        Public PrioCC As String = ""
        Public PrioAppNo As String = ""
        Public PrioKD As String = ""
        Public PrioFiled As DateTime
        Public AppCC As String = ""
        Public AppDocNo As String = ""
        Public AppKD As String = ""
        Public FwdCit As Long

        Public Sub New(ByVal inPublished As DateTime, ByVal inFiled As DateTime, ByVal inGranted As DateTime, ByVal inLegalState As Long,
                       ByVal inPrioCC As String, ByVal inPrioAppNo As String, ByVal inPrioKD As String, ByVal inPrioFiled As DateTime)
            Parameter = DownloadParameter.Biblio
            Published = inPublished
            Filed = inFiled
            Granted = inGranted
            LegalState = CType(inLegalState, LSType)
            PrioCC = inPrioCC
            PrioAppNo = inPrioAppNo
            PrioKD = inPrioKD
            PrioFiled = inPrioFiled
        End Sub
    End Class

End Namespace
