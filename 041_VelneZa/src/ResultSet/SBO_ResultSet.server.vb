' Lists, renames, deletes, saves and appends stored result sets on the server. Each request is an
' XML document built with Common.Data.XML.Manager and sent through SimpleInterface.ExecuteProcess.
' The reply string is parsed again with the same manager. Save and Append hand the request to a
' private helper that first refuses an empty search with a message box, then read ids and counts
' from the reply's result table. Remove asks the user to confirm before anything is sent.
Namespace ResultSet
''' <summary>
''' Holds one row of the rstresult table as read by GetResultSets, and resColKey is the dictionary
''' key for that row.
''' </summary>
Public Class TypeResultCol
    Public resColNme As String
    Public resColLModSvr As Date
    Public resColCnt As Long
    Public resColKey As String
    Public resColPerm As Long
    Public resColOwner As String
    Public resColObs As Boolean
End Class


Public Class Server
    ''' <summary>
    ''' Returns Nothing when the call fails or the reply is not valid XML. Otherwise the dictionary
    ''' is keyed by "N" plus the rstid text, so rstid 42 becomes key "N42". When two rows share an
    ''' rstid, only the first is kept.
    ''' </summary>
    Public Shared Function GetResultSets() As Dictionary(Of String, TypeResultCol)
        Dim msg As String = ""

        If (SimpleInterface.ExecuteProcess(ServerObject.Type.ResultHeaderList, "<SipRoot SipVersion=""1""><info TabVersion=""1""></info></SipRoot>", msg, 0, False, False)) Then
            Dim resulColHashTable As New Common.Data.XML.Manager(msg)
            If (Not resulColHashTable.IsValid) Then
                Return Nothing
            Else
                resulColHashTable.SetTable("rstresult")
                Dim resulColList As New Dictionary(Of String, TypeResultCol)
                While (resulColHashTable.Next)
                    Dim TempResultCol As New TypeResultCol
                    TempResultCol.resColKey = "N" & resulColHashTable.ValStr("rstid")
                    TempResultCol.resColNme = resulColHashTable.ValStr("nme")
                    TempResultCol.resColLModSvr = resulColHashTable.ValDate("lmodsvr")
                    TempResultCol.resColCnt = resulColHashTable.ValNum("cnt")
                    TempResultCol.resColPerm = resulColHashTable.ValNum("pms")
                    TempResultCol.resColOwner = resulColHashTable.ValStr("owner")
                    If Not resulColList.ContainsKey(TempResultCol.resColKey) Then
                        resulColList.Add(TempResultCol.resColKey, TempResultCol)
                    End If
                End While
                Return resulColList
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Sends the id and new name in one info row. Only the success flag of ExecuteProcess is
    ''' returned, and the reply text is not read.
    ''' </summary>
    Public Shared Function Rename(ByVal newName As String, ByVal resId As Long) As Boolean
        Dim x As New Common.Data.XML.Manager
        Dim msg As String = ""

        x.AddTable("info")
        x.AddNew()
        x.ValNum("rstid") = resId
        x.ValStr("nme") = newName

        Return SimpleInterface.ExecuteProcess(ServerObject.Type.ResultListRename, x.Source, msg, 0, False, False)
    End Function

    ''' <summary>
    ''' Answering No returns False without contacting the server. When the answer is Yes but key is
    ''' -1 or 0, no request is sent and the function ends with the default False.
    ''' </summary>
    Public Shared Function Remove(ByVal key As Long) As Boolean
        Dim x As New Common.Data.XML.Manager
        Dim resp As DialogResult

        resp = MessageBox.Show(LngSelect.My.Resources.strings.deleteResultlist, "", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If (resp = DialogResult.Yes) Then
            Dim msg As String = ""
            Dim xStr As String

            x.AddTable("info")
            x.AddNew()
            x.AddTable("rstlst")
            If (key <> -1 And key <> 0) Then
                x.AddNew()
                x.ValNum("resid") = key

                xStr = x.Source

                Return SimpleInterface.ExecuteProcess(ServerObject.Type.RemoveResulSet, xStr, msg, 0, False, False)
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' lMod is overwritten with the current local time in yyyy/MM/dd HH:mm:ss form and sent with
    ''' the request. On success, resId and srchAllCnt are replaced by rstid and rstcnt from the
    ''' first result row. A reply that is not valid XML is thrown with the reply as the exception
    ''' message.
    ''' </summary>
    Public Shared Function Save(ByRef resId As Long, ByVal replaceId As Long, ByVal usrId As Long, ByRef resNme As String, ByRef srchAllCnt As Long, ByRef lMod As String) As Boolean
        Dim x As New Common.Data.XML.Manager
        Dim resStr As String = ""

        lMod = Format(Now(), "yyyy/MM/dd HH:mm:ss")

        If ResultSetSave(resId, replaceId, usrId, resNme, resStr, lMod, srchAllCnt) Then
            x.Source = resStr
            If (Not x.IsValid()) Then
                Throw New Exception(resStr)
            End If

            x.SetTable("result")
            x.Next()
            resId = x.ValNum("rstid")
            srchAllCnt = x.ValNum("rstcnt")

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' An empty search blocks saving unless resId is -1. For example, srchAllCnt 0 with resId 5
    ''' shows a message and returns False, while srchAllCnt 0 with resId -1 is sent.
    ''' </summary>
    Private Shared Function ResultSetSave(ByVal resId As Long, ByVal replaceId As Long, ByVal usrId As Long, ByVal rstNme As String, ByRef resStr As String, ByVal lMod As String, ByVal srchAllCnt As Long) As Boolean
        Dim x As New Common.Data.XML.Manager

        If ((srchAllCnt = 0) And (resId <> -1)) Then
            MessageBox.Show("Last search does not match any entry.")
            Return False
        End If

        x.AddTable("info")
        x.AddNew()

        x.ValNum("rstid") = resId
        x.ValNum("replaceId") = replaceId
        x.ValNum("usrid") = usrId
        x.ValStr("rstnme") = rstNme
        x.ValStr("lmod") = lMod
        x.ValNum("rstcnt") = srchAllCnt
        x.ValBool("staticresult") = True

        Return SimpleInterface.ExecuteProcess(ServerObject.Type.ResultSetSave, x.Source, resStr, 0, False, False)
    End Function

    ''' <summary>
    ''' Returns True only when the reply has a result row whose cnt is above zero, and cnt is
    ''' written even when it is zero. ResultSetAppend does not put resXmlStr into the request; the
    ''' same local variable is parsed as the reply afterwards.
    ''' </summary>
    Public Shared Function Append(ByVal resId As Long, ByVal srcId As Long, ByVal usrId As Long, ByVal resXmlStr As String, ByVal srchAllCnt As Long, ByRef cnt As Long) As Boolean
        Dim x As New Common.Data.XML.Manager

        If ResultSetAppend(CStr(resId), CStr(srcId), usrId, resXmlStr, srchAllCnt) Then
            x.Source = resXmlStr
            If (Not x.IsValid()) Then
                Throw New Exception(resXmlStr)
            End If

            If ((x.SetTable("result")) And (x.Next())) Then
                cnt = x.ValNum("cnt")
                If (cnt > 0) Then
                    Return True
                End If
            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' Unlike ResultSetSave, any srchAllCnt of 0 is refused, whatever the ids are.
    ''' </summary>
    Private Shared Function ResultSetAppend(ByVal rstId As String, ByVal srcId As String, ByVal usrId As Long, ByRef resStr As String, srchAllCnt As Long) As Boolean
        Dim x As New Common.Data.XML.Manager

        If (srchAllCnt = 0) Then
            MessageBox.Show("Last search does not match any entry.")
            Return False
        End If

        x.AddTable("info")
        x.AddNew()
        x.ValStr("rstsrcid") = srcId
        x.ValStr("rsttarid") = rstId
        x.ValNum("usrid") = usrId
        x.ValNum("rstcnt") = srchAllCnt

        Return SimpleInterface.ExecuteProcess(ServerObject.Type.ResultSetAppend, x.Source, resStr, 0, False, False)
    End Function
End Class
End Namespace
