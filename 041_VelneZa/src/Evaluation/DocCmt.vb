' Sends document-comment and comment-status requests to the server object InpDocCmt and turns the
' XML replies into models. Each method builds a request string with XML.Creator and passes it to
' GetServerResponse. Most replies are then wrapped in a Common.Data.XML.Manager and read by
' XML.Parser. The status list is cached in a shared dictionary on first use, and AddDocCmtStat
' loads that cache before it appends the new status. Comment reads and comment adds never touch
' that cache.
Imports System.Drawing

Namespace Evaluation
    Public Class DocCmt

        ''' <summary>
        ''' Shared cache of statuses keyed by Id. It is Nothing until the first GetStatusList call,
        ''' and nothing in this class resets it, so only additions made through AddDocCmtStat are
        ''' seen after the first load.
        ''' </summary>
        Private Shared _evaluationStatus As Generic.Dictionary(Of Integer, Status.Model)
        Private Sub New()
        End Sub
        Shared Function GetStatusList() As Generic.Dictionary(Of Integer, Status.Model)
            If _evaluationStatus Is Nothing Then
                ' Only the first call reaches the server. Later calls return the same dictionary
                ' instance, so a caller that changes the returned dictionary changes the cache.
                Dim xmlMan As New Common.Data.XML.Manager(GetServerResponse(ServerObject.Type.InpDocCmt, XML.Creator.CreateGetStatusListXML))
                _evaluationStatus = XML.Parser.ParseStatusList(xmlMan)
            End If
            Return _evaluationStatus
        End Function
        Shared Function AddDocCmtStat(ByVal name As String, ByVal value As Int64, ByVal icon As Bitmap) As Status.Model
            GetStatusList()
            Dim cmd As String = XML.Creator.CreateAddStatusXML(name, value, icon)
            Dim newStats As Generic.Dictionary(Of Integer, Status.Model) = XML.Parser.ParseStatusList(New Common.Data.XML.Manager(GetServerResponse(ServerObject.Type.InpDocCmt, cmd)))
            ' The reply is read with the same status-list parser. Exactly one entry means success;
            ' zero or several entries throw before the cache is changed.
            If newStats.Count <> 1 Then Throw New Exception("Add status failed")
            ' The cache was loaded through GetStatusList before the add. A duplicate Id makes
            ' Dictionary.Add throw.
            _evaluationStatus.Add(newStats.Values.First.Id, newStats.Values.First)
            Return newStats.Values.First
        End Function
        ''' <summary>
        ''' statList is passed ByRef straight to ParseCommentList, so whatever the parser assigns to
        ''' it reaches the caller. The result is a new list built from the parsed dictionary's
        ''' values.
        ''' </summary>
        Shared Function GetComments(ByVal memId As Int64, ByRef statList As Generic.Dictionary(Of Integer, Status.Model)) As Generic.List(Of Model)
            Dim cmd As String = XML.Creator.CreateGetCommentsXML(memId)
            Dim xmlMan As New Common.Data.XML.Manager(GetServerResponse(ServerObject.Type.InpDocCmt, cmd))
            Return New Generic.List(Of Model)(XML.Parser.ParseCommentList(xmlMan, statList).Values)
        End Function
        Shared Function AddDocCmt(ByVal docId As Int64, ByVal memId As Int64, ByVal status As Status.Model, ByVal cmt As String) As Model
            Dim statList As Generic.Dictionary(Of Integer, Status.Model) = Nothing
            Dim cmd As String = XML.Creator.CreateAddCommentXML(docId, memId, status.Id, cmt)
            ' statList starts as Nothing and is local, so any value the parser stores in it is
            ' dropped when this method returns.
            Dim newComms As Generic.Dictionary(Of Int64, Model) = XML.Parser.ParseCommentList(New Common.Data.XML.Manager(GetServerResponse(ServerObject.Type.InpDocCmt, cmd)), statList)
            ' Success means the reply holds exactly one comment. That comment is returned as
            ' parsed from the server's reply, not built from the arguments.
            If newComms.Count <> 1 Then Throw New Exception("Add comment failed")
            Return newComms.Values.First
        End Function
        ''' <summary>
        ''' Overload for callers that do not need the status list passed back from the parser.
        ''' </summary>
        Shared Function GetComments(ByVal memId As Int64) As Generic.List(Of Model)
            Dim statList As Generic.Dictionary(Of Integer, Status.Model) = Nothing
            Return GetComments(memId, statList)
        End Function
        ''' <summary>
        ''' Returns the raw reply string without parsing it, so the caller must read the XML itself.
        ''' </summary>
        Shared Function GetCommentsForResultXML(ByVal memIds As Integer()) As String
            Dim cmd As String = XML.Creator.CreateGetCommentsForResultXML(memIds)
            Return GetServerResponse(ServerObject.Type.InpDocCmt, cmd)
        End Function
        Shared Function GetAllUserInActPrj() As User.Model()
            Dim cmd As String = XML.Creator.CreateGetAllUserInActPrjXML()
            Return XML.Parser.ParseUserList(GetServerResponse(ServerObject.Type.InpDocCmt, cmd))
        End Function
        Shared Function GetDocCmtStatIcoList() As Byte()()
            Dim cmd As String = XML.Creator.CreateGetIcoListXML
            Return XML.Parser.ParseDocCmtStatIcoList(GetServerResponse(ServerObject.Type.InpDocCmt, cmd))
        End Function

    End Class
End Namespace
