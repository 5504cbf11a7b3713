''' <summary>
''' Client for the per-user result sets kept on the server; each call sends an XML parameter
''' document and reads an XML reply.
''' </summary>
Public Class ResultList


    ' ******************************* private property iCn
    ' keeps the connection reference to the server
    Private iCn As ServerComm


    ' ********************************* Public Sub New
    Public Sub New()

    End Sub


#Region "Service Interface"


    ' ********** Public Function Init
    ' fills resList with the result sets belonging to this user,
    ' either read from xmlStr or downloaded from the server if xmlStr is empty.
    ' returns false if no valid result set list could be read.
    Public Function Init(ByRef resList As Collection, ByVal usrId As Long, Optional ByVal xmlStr As String = "") As Boolean

        ' result datasets
        Dim xmlResults As New IxsaLix.Data.XML.Manager

        Dim resContent As TypeResultCol
        Dim strServer As String
        Dim retStr As String
        Dim xmlUser As New IxsaLix.Data.XML.Manager

        strServer = ""

        ' Init always creates a new ServerComm, so Save and Append only create one themselves when
        ' Init has not run.
        iCn = New ServerComm


        ' A non-empty xmlStr skips the server request, so strServer stays empty and the failure
        ' message below shows no server text.
        If Len(xmlStr) > 0 Then
            xmlResults.Source = xmlStr

        Else

            xmlResults.AddTable("info")
            xmlResults.AddField("usrId")
            xmlResults.AddNew()
            xmlResults.ValNum("usrId") = usrId
            retStr = xmlResults.Source

            ' A failed request shows a message but does not stop; the reply in strServer is still
            ' parsed, and the validity check below decides the result.
            If Not VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.resultsget, retStr, strServer) Then
                MsgBox("Downloading resultsets failed")
            End If

            xmlResults.Source = strServer

        End If

        ' An empty or malformed reply returns False here and leaves resList untouched, so the
        ' caller keeps its previous collection.
        If Not xmlResults.IsValid Then
            MsgBox("Downloading resultsets failed: " & strServer)
            Return False
        End If

        xmlResults.SetTable("rstresult")
        ' The collection is replaced only after the reply is valid; a valid reply without rows
        ' gives an empty collection and True.
        resList = New Collection

        Do While Not xmlResults.EOF

            resContent = New TypeResultCol


            ' Keys carry an "N" prefix, so rstid 42 is stored under "N42".
            resContent.resColKey = "N" & xmlResults.ValStr("rstid")
            resContent.resColNme = xmlResults.ValStr("nme")
            resContent.resColLMod = xmlResults.ValStr("lmod")
            resContent.resColLModSvr = xmlResults.ValStr("lmodsvr")
            resContent.resColCnt = xmlResults.ValNum("cnt")
            resContent.resColFName = xmlResults.ValStr("svrtab")
            resContent.resColPerm = xmlResults.ValNum("pms")
            resContent.resColOwner = xmlResults.ValStr("owner")

            If Len(xmlResults.ValStr("publishcount")) > 0 Then
                resContent.resColPublishCount = xmlResults.ValNum("publishcount")
                ' Publications count only for sets with pms 0; publishcount 3 with pms 1 gives
                ' False.
                resContent.resColHasPublications = IIf((resContent.resColPublishCount > 0) And (resContent.resColPerm = 0), True, False)
            Else
                resContent.resColPublishCount = 0
                resContent.resColHasPublications = False
            End If

            ' For duplicate rstid rows the first one is kept and later ones are skipped, instead
            ' of raising the duplicate-key error of Collection.Add.
            If Not resList.Contains(resContent.resColKey) Then
                resList.Add(resContent, resContent.resColKey)
            End If


            xmlResults.MoveNext()

        Loop

        Return True

    End Function

    ' ********** Private Function GetValidDateString
    ' converts a standard date as string into a databse conform date format string
    Private Function GetValidDateString(ByVal inStr As String) As String
        ' Input must match yyyyMMddHHmmss exactly, e.g. "20140309153000" becomes "2014-03-09
        ' 15:30:00"; any other input is reported and yields the fallback set below.
        Dim outStr As String
        Dim csvDate As Date

        outStr = "1899-01-01 01:01:01"
        Try
            csvDate = Date.ParseExact(inStr, "yyyyMMddHHmmss", Nothing)
            outStr = csvDate.ToString("yyyy-MM-dd HH:mm:ss")
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try

        Return outStr
    End Function


    ' ********** Public Function Save
    ' save the result to the server
    ' @returns: true if successful
    ' @params
    '   in: resId: ID to use -> resulting resId will be stored here
    '   in: replaceId: if > 0 the old resulset is deleted before the new one is added
    '   in: usrId: owner of the result set
    '   in: resNme: Name of the result set
    '   in/out: srchAllCnt: expected element count after storing; may cause visible error as value (coded) is not reliable
    '   out: lMod: time of the last modification
    Public Function Save(ByRef resId As Long, ByVal replaceId As Long, ByVal usrId As Long, ByRef resNme As String, ByRef srchAllCnt As Long, ByRef lMod As String) As Boolean

        Dim xmlResult As New IxsaLix.Data.XML.Manager
        Dim retStr As String
        retStr = ""

        If iCn Is Nothing Then
            iCn = New ServerComm
        End If

        ' Any lMod passed in is replaced by the local time, and the caller gets back the time that
        ' was sent.
        lMod = Format(Now, "yyyy/MM/dd HH:mm:ss")

        ' False also covers the zero-count check in ResultSetSave, where a message is shown and
        ' nothing is sent.
        If iCn.ResultSetSave(resId, replaceId, usrId, resNme, retStr, lMod, srchAllCnt) Then
            xmlResult.Source = retStr
            If Not xmlResult.IsValid Then
                ' A reply that is not valid XML raises an exception carrying the raw reply, unlike
                ' a failed request, which returns False.
                Throw New Exception(retStr)
            End If
            xmlResult.SetTable("result")
            ' resId and srchAllCnt take the server's values, so the caller gets the stored set's
            ' id and its actual count.
            resId = xmlResult.ValNum("rstid")
            srchAllCnt = xmlResult.ValNum("rstcnt")
            Return True
        Else
            Return False
        End If


    End Function

    ' ********** Public Function Append
    ' Add the result to the server
    ' @returns: true if successful
    ' @params
    '   in: resId: ID to use to attach
    '   in: srcId: ID to take content from
    '   in: usrId: owner of the result set
    '   in: resXmlStr: XML with additional data; is also receiver for new result list content
    '   in: srchAllCnt: available number of results in current result list
    '   out: cnt: number of added results
    '   in: lMod: time of the last modification; replaced by the current time
    Public Function Append(ByVal resId As Long, ByVal srcId As Long, ByVal usrId As Long, ByVal resXmlStr As String, ByVal srchAllCnt As Long, ByRef cnt As Long, ByVal lMod As String) As Boolean

        Dim xmlResults As New IxsaLix.Data.XML.Manager

        If iCn Is Nothing Then
            iCn = New ServerComm
        End If


        ' lMod is ByVal, so the local time set here is sent but does not reach the caller.
        lMod = Format(Now, "yyyy/MM/dd HH:mm:ss")
        'resXmlStr contains only ID - no content at all. It will be filled by this function 
        '*************************************************************

        If iCn.ResultSetAppend(resId, srcId, usrId, resXmlStr, lMod, srchAllCnt) Then

            ' resXmlStr is ByVal here, so the reply filled in by ResultSetAppend stays local and
            ' only cnt reaches the caller.
            xmlResults.Source = resXmlStr

            If Not xmlResults.IsValid Then
                Throw New Exception(resXmlStr)
            End If

            ' Without a "result" table no Return runs and the function ends with its default value
            ' False.
            If xmlResults.SetTable("result") Then

                cnt = xmlResults.ValNum("cnt")

                ' A successful request that added nothing is reported as False, the same as a
                ' failed request.
                If cnt > 0 Then
                    Return True
                Else
                    Return False
                End If
            End If

        Else
            Return False
        End If

    End Function

    ' ********** Public Function Remove
    ' Deletes a dataset only if current user is the owner
    Public Function Remove(ByVal key As Long, ByVal usrId As Long) As Boolean
        Dim xmlContentMan As New IxsaLix.Data.XML.Manager
        Dim ServerReturn As String
        Dim retStr As String
        Dim parForm As String

        ServerReturn = ""
        Remove = False

        'Prepare parameter XML for delete datasets for the new User
        '-info---------------------------------
        ' usrId
        '-parameter----------------------------
        ' datId
        xmlContentMan.AddTable("info")
        xmlContentMan.AddField("usrid")
        xmlContentMan.AddNew()
        xmlContentMan.ValNum("usrid") = usrId

        xmlContentMan.AddTable("rstlst")
        xmlContentMan.AddField("resid")

        ' Keys -1 and 0 send no request, and the result stays False.
        If key <> -1 And key <> 0 Then
            xmlContentMan.AddNew()
            xmlContentMan.ValNum("resid") = key
            parForm = xmlContentMan.Source

            ' The server reply is not read; True only means the request succeeded.
            If VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.results, parForm, ServerReturn) Then
                '*************************************************************
                Remove = True
            Else
                Remove = False
            End If


        End If

    End Function

    '******************** Public Function Rename **********************************
    Public Function Rename(ByVal NewString As String, ByVal resId As Long, ByVal usrId As Long) As Boolean

        '---------------------------------------------------------------------------
        ' @Function : Rename
        ' @Input Variable :
        '   NewString		    : New Content of edited field
        '   resid             : ID of dataset to be changed
        '   usrId             : user who renames the dataset
        ' @Behavior :
        '   Send a word to the server to rename dataset
        ' @Version history
        '   09.10.2014      changed to ResultList
        '--------------------------------------------------------------------------
        Dim xmlSend As New IxsaLix.Data.XML.Manager
        Dim strServer As String

        strServer = ""

        xmlSend.AddTable("info")
        xmlSend.AddField("rstid")
        xmlSend.AddField("nme")
        xmlSend.AddField("usrid")

        ' All three values go into a single info row; the reply in strServer is not read, so the
        ' result only reflects whether the request succeeded.
        xmlSend.AddNew()
        xmlSend.ValNum("rstid") = resId
        xmlSend.ValNum("usrid") = usrId
        xmlSend.ValStr("nme") = NewString

        If iCn Is Nothing Then
            iCn = New ServerComm
        End If
        'Execute the server function
        Rename = VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.resultSetRename, xmlSend.Source, strServer)

    End Function
#End Region

End Class
