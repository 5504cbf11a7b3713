' Collects server requests in a list and sends them together as one multi-request call. Init must
' run first, because AddRequest and GetResponse otherwise throw SipNotInitializedException.
' AddRequest numbers each request from a running counter. GetResponse turns the list, sorted by
' id, into XML, sends it with SimpleInterface.ExecuteProcess and parses the reply into responses
' keyed by request key. The list is not emptied after sending, so a second call sends the earlier
' requests again unless Init has replaced the list.
Imports Common

Namespace RequestManager
Public Class RequestManager_Itf

	Private reqList As Generic.List(Of ServerRequest)

    Private initDone As Boolean = False
    Private requestAdded As Boolean = False

    ''' <summary>
    ''' Running id counter; the first request gets id 1. Init does not reset it, so ids keep rising
    ''' across batches.
    ''' </summary>
    Private cnt As Long = 0

	Public Sub New()

	End Sub

    Public Sub Init()
        reqList = New Generic.List(Of ServerRequest)
        initDone = True
    End Sub

    ''' <summary>
    ''' The caller's key is stored unchanged and comes back in the matching response, where it is
    ''' used to look that response up.
    ''' </summary>
    Public Sub AddRequest(procNo As Long, xmlReq As String, key As Long)
        CheckInitDone()
        Dim req As ServerRequest = New ServerRequest
        requestAdded = True
        cnt += 1
        req.id = cnt
        req.key = key
        req.xml = xmlReq
        req.procNo = procNo
        reqList.Add(req)
    End Sub

    ''' <summary>
    ''' outResponseList is set to Nothing first, so on failure the caller gets False and Nothing,
    ''' never a stale dictionary.
    ''' </summary>
    Public Function GetResponse(ByRef outResponseList As Generic.Dictionary(Of Integer, ServerResponse)) As Boolean
        CheckInitDone()
        Dim inXml As String = CreateXML()
        Dim outXml As String = ""
        Dim outLength As Long = 0
        outResponseList = Nothing
        If SimpleInterface.ExecuteProcess(ServerObject.Type.MULTI_REQ_SVR_OBJ, inXml, outXml, outLength, False, False) Then
            outResponseList = CreateResponseList(outXml)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Invalid XML or a missing ResponseList table gives an empty dictionary. A key that appears
    ''' twice makes Dictionary.Add throw.
    ''' </summary>
    Private Function CreateResponseList(ByVal inXmlStr As String) As Generic.Dictionary(Of Integer, ServerResponse)
        Dim respList As New Generic.Dictionary(Of Integer, ServerResponse)
        Dim xm As New Common.Data.XML.Manager(inXmlStr)
        Dim key As Integer = -1
        Dim resp As ServerResponse
        Dim retid As Long
        Dim response As String = ""
        If xm.IsValid Then
            If xm.SetTable("ResponseList") Then
                While xm.Next
                    resp = New ServerResponse()
                    key = xm.ValNum("key")
                    retid = xm.ValNum("retId")
                    response = xm.Value("response")
                    resp.key = key
                    resp.retId = retid
                    resp.xml = response

                    respList.Add(key, resp)
                End While
            End If
        End If
        Return respList
    End Function

    Private Function CreateXML() As String
        Dim xm As New Common.Data.XML.Manager
        ' Sorting by the id field sends requests in the order they were added. The loop below
        ' stops when Next returns Nothing.
        Dim sortedRequestList As New Common.Collections.SortedListOf(Of ServerRequest)(reqList.ToArray, "id", Common.Collections.SortedListOf.AttributeType.field)
        Dim req As ServerRequest = sortedRequestList.First

        xm.AddTable("Info")
        xm.AddNew()
        xm.AddTable("RequestList")

        While Not req Is Nothing
            xm.AddNew()
            xm.ValNum("id") = req.id
            xm.ValNum("key") = req.key
            xm.ValStr("xmlReq") = req.xml
            xm.ValNum("procNo") = req.procNo

            req = sortedRequestList.Next()
        End While

        Return xm.Source
    End Function

    Private Sub CheckInitDone()
        If Not initDone Then
            Throw New Common.Exceptions.SipNotInitializedException()
        End If
    End Sub

    Private Sub CheckRequestAdded()
        If Not requestAdded Then
            Throw New Common.Exceptions.SipInvalidDataException("No request added.")
        End If
    End Sub

End Class

Public Class ServerRequest
    Public id As Long
    Public procNo As Long
    Public key As Long
    Public xml As String
End Class

Public Class ServerResponse
	Public key As Long
	Public xml As String
	Public retId As Long
End Class
End Namespace
