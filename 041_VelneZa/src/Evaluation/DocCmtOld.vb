' Counterpart of DocCmt that talks to the server object InDocComment and mostly uses the XMLOld
' builders and parsers. It keeps no status cache, so every call goes to the server. GetStatusList
' catches any exception and returns an empty array. AddDocCmt builds the returned comment locally
' from the new id instead of parsing a comment from the reply.
Imports System.Drawing

Namespace Evaluation
    Public Class DocCmtOld

        Private Sub New()
        End Sub
        ''' <summary>
        ''' Any failure in building, sending or parsing gives an empty array, so callers cannot tell
        ''' an error from an empty status list.
        ''' </summary>
        Shared Function GetStatusList() As Status.Model()
            Try
                Dim cmd As String = XMLOld.Creator.CreateGetStatusListXML()
                Return XMLOld.Parser.ParseStatusList(New Common.Data.XML.Manager(GetServerResponse(ServerObject.Type.InDocComment, cmd))).Values.ToArray
            Catch ex As Exception
                Return New Status.Model() {}
            End Try
        End Function
        Shared Function AddDocCmtStat(ByVal name As String, ByVal value As Int64, ByVal icon As Bitmap) As Status.Model
            Dim cmd As String = XMLOld.Creator.CreateAddStatusXML(name, value, icon)
            Dim newStats As Generic.Dictionary(Of Integer, Status.Model) = XMLOld.Parser.ParseStatusList(New Common.Data.XML.Manager(GetServerResponse(ServerObject.Type.InDocComment, cmd)))
            ' The reply is read as a status list, and anything other than exactly one entry counts
            ' as failure.
            If newStats.Count <> 1 Then
                Throw New Exception("Add status failed")
            End If
            Return newStats.Values.First
        End Function
        Shared Function GetComments(ByVal memId As Int64) As Generic.List(Of Model)
            Dim statList As Generic.Dictionary(Of Integer, Status.Model) = Nothing
            Return GetComments(memId, statList)
        End Function
        Shared Function GetComments(ByVal memId As Int64, ByRef statList As Generic.Dictionary(Of Integer, Status.Model)) As Generic.List(Of Model)
            Dim cmd As String = XMLOld.Creator.CreateGetCommentsXML(memId)
            Dim res As String = GetServerResponse(ServerObject.Type.InDocComment, cmd)
            Dim xmlMan As New Common.Data.XML.Manager(res)
            Return New Generic.List(Of Model)(XMLOld.Parser.ParseCommentList(xmlMan, statList).Values)
        End Function
        Shared Function AddDocCmt(ByVal docId As Int64, ByVal memId As Int64, ByVal status As Status.Model, ByVal cmt As String) As Model
            Dim cmd As String = XMLOld.Creator.CreateAddCommentXML(docId, memId, status.Id, cmt)
            ' A result of -1 from GetNewCmtId is treated as a failed add on the next line.
            Dim newCmtId As Int64 = XMLOld.Parser.GetNewCmtId(GetServerResponse(ServerObject.Type.InDocComment, cmd))
            If newCmtId = -1 Then Throw New Exception("Add comment failed")
            ' Every field except the id comes from the arguments. The creation stamp uses the
            ' local clock and User.Login.ActiveUser, not values read back from the server.
            Return New Model(newCmtId, cmt) With {.DocId = docId, .MemId = memId, .Status = status, .CreateStamp = New EditStamp(DateTime.Now, User.Login.ActiveUser)}
        End Function
        ''' <summary>
        ''' Manager.GetUserListForSearch calls this method in Regular start mode.
        ''' </summary>
        Shared Function GetAllUsrInGroup() As User.Model()
            Dim cmd As String = XML.Creator.CreateGetAllUserInActPrjXML()
            Return XMLOld.Parser.ParseUserList(GetServerResponse(ServerObject.Type.InDocComment, cmd))
        End Function

    End Class
End Namespace
