Imports System.Windows.Forms

''' <summary>
''' Builds the XML parameters for saving and appending result sets and sends them through
''' VelneZa.SimpleInterface; the server reply comes back in resStr.
''' </summary>
Public Class ServerComm

    ' ******************************* public function ResultSetSave *********************************
    ' save the result within the server
    ' @returns: true if successful
    ' @params
    '   in: rstNme: name to store
    '   in/out: resStr: receives the XML answer of the server
    '   in: lMod: time of the last modification
    Public Function ResultSetSave(ByVal resId As Long, ByVal replaceId As Long, ByVal usrId As Long, ByVal rstNme As String, ByRef resStr As String, ByVal lMod As String, ByVal srchAllCnt As Long) As Boolean
        Dim xmlSend As New IxsaLix.Data.XML.Manager

        ' A zero count blocks saving unless resId is -1, so a save with resId -1 is still sent
        ' when the last search found nothing.
        If (srchAllCnt = 0) And (resId <> -1) Then
            MessageBox.Show("Last search does not match any entry.")
            Return False
        End If

        xmlSend.AddTable("info")
        xmlSend.AddField("svrtab")
        xmlSend.AddField("rstid")
        xmlSend.AddField("replaceId")
        xmlSend.AddField("usrid")
        xmlSend.AddField("rstnme")
        xmlSend.AddField("lmod")
        xmlSend.AddField("rstcnt")
        xmlSend.AddField("staticresult")

        xmlSend.AddNew()
        xmlSend.ValNum("rstid") = resId
        xmlSend.ValNum("replaceId") = replaceId
        xmlSend.ValNum("usrid") = usrId
        xmlSend.ValStr("rstnme") = rstNme
        xmlSend.ValStr("lmod") = lMod
        xmlSend.ValNum("rstcnt") = srchAllCnt
        ' staticresult is always sent as True.
        xmlSend.ValBool("staticresult") = True

        Return VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.resultSave, xmlSend.Source, resStr)

    End Function

    ' ******************************* public function ResultSetAppend *********************************
    ' adds the result within the server
    ' @returns: true if successful
    ' @params
    '   in: rstId, srcId: target and source result set
    '   in/out: resStr: receives the XML answer of the server
    '   in: lMod: time of the last modification
    '   in: srchAllCnt: available number of result rows to be appended
    Public Function ResultSetAppend(ByVal rstId As String, ByVal srcId As String, ByVal usrId As Long, ByRef resStr As String, ByVal lMod As String, ByVal srchAllCnt As Long) As Boolean

        Dim xmlSend As New IxsaLix.Data.XML.Manager

        ' Unlike ResultSetSave, a zero count blocks appending whatever the ids are.
        If (srchAllCnt = 0) Then
            MessageBox.Show("Last search does not match any entry.")
            Return False
        End If

        xmlSend.AddTable("info")
        xmlSend.AddField("rstsrcid")
        xmlSend.AddField("rsttarid")
        xmlSend.AddField("usrid")
        xmlSend.AddField("lmod")
        xmlSend.AddField("rstcnt")

        xmlSend.AddNew()

        ' rstId and srcId are String parameters, so the Long ids from ResultList.Append arrive as
        ' decimal text, e.g. 42 as "42", and are written with ValStr.
        xmlSend.ValStr("rstsrcid") = srcId
        xmlSend.ValStr("rsttarid") = rstId
        xmlSend.ValNum("usrid") = usrId
        xmlSend.ValStr("lmod") = lMod
        xmlSend.ValNum("rstcnt") = srchAllCnt

        Return VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.resultAppend, xmlSend.Source, resStr)

    End Function

End Class
