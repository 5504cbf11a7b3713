' Asks the server which user id belongs to a session string. CreateServerXML builds a one-row Info
' table holding the given user id and session string, ExecuteProcess sends it as
' InGetUseridBySession, and ReadPubKey takes UsrId from the reply's Info table. GetUserId returns
' 0 when the call reports failure, when the reply is not valid XML, or when the reply has no Info
' table.
Imports VelneZa.SimpleInterface
Imports Common.Data.XML

Public Class GetUseridBySessnStr

    Public Function GetUserId(inUsrId As Long, sessnStr As String) As Long
        Dim respXMLstr As String = ""
        Dim serverXML As String = CreateServerXML(inUsrId, sessnStr)
        ' A False result from ExecuteProcess stops here, before any parsing of the reply.
        If Not ExecuteProcess(ServerObject.Type.InGetUseridBySession, serverXML, respXMLstr) Then
            Return 0
        End If
        Return ReadPubKey(respXMLstr)
    End Function

    Private Function CreateServerXML(inUsrId As Long, sessnStr As String) As String
        Dim serverXML As String = ""
        Dim data As Common.Data.XML.Manager = New Common.Data.XML.Manager
        ' Both fields are declared on the table before AddNew, so the new row has the slots that
        ' the two value assignments below fill.
        data.AddTable(VelneZa.TableNames.XMLTBL_Info)
        data.AddField(VelneZa.FieldNames.Info.UsrId)
        data.AddField(VelneZa.FieldNames.Info.SessnStr)
        data.AddNew
        data.ValNum(VelneZa.FieldNames.Info.UsrId) = inUsrId
        data.ValStr(VelneZa.FieldNames.Info.SessnStr) = sessnStr
        serverXML = data.Source
        Return serverXML
    End Function

    ''' <summary>
    ''' Reads the UsrId field of the reply's Info table, not a key. The early returns hand back the
    ''' initial 0.
    ''' </summary>
    Private Function ReadPubKey(resStr As String) As Long
        Dim userId As Long = 0
        Dim data As Common.Data.XML.Manager = New Common.Data.XML.Manager (resStr)
        If Not data.IsValid Then
            Return userId
        End if
        If Not data.SetTable(VelneZa.TableNames.XMLTBL_Info) Then
            Return userId
        End If
        userId = data.ValNum(VelneZa.FieldNames.Info.UsrId)
    return userId
    End Function

End Class
