''' <summary>
''' Collects one status value per id and sends all of them to the server in one XML request, either
''' on the calling thread or on a new one, then raises UploadDone. Download fetches the statuses for
''' a list of ids and returns the raw reply. SetMemStat and CreateSetXml lock the same dictionary,
''' so a request is not built while an entry is being written.
''' </summary>
Public Class ServerMemStat

    Private mStatList As New Dictionary(Of Long, Long)

    Public Event UploadDone()

    Public Sub UploadAsync()
        ' UploadDone is raised on this new thread, so its handlers run there and not on the
        ' caller's thread.
        Dim th As New System.Threading.Thread(AddressOf Upload)
        th.Start()
    End Sub

    Public Sub Upload()
        ' Nothing is sent and no event is raised when the list is empty. Entries are not removed
        ' after sending, so each upload repeats every stat set so far, and the event fires whether
        ' or not the call succeeded.
        If mStatList.Count > 0 Then
            Dim cmdNo As Integer = ServerObject.Type.SetMemstatList
            Dim inXml As String = CreateSetXml()
            Dim rc As String = ""
            Dim retId As Integer = 0
            VelneZa.SimpleInterface.ExecuteProcess(cmdNo, inXml, rc, retId, False, False)

            RaiseEvent UploadDone()
        End If
    End Sub

    Public Sub SetMemStat(ByVal memId As Long, ByVal stat As Long)

        SyncLock mStatList
            ' An existing id is overwritten, so only the latest stat per id is sent.
            If mStatList.ContainsKey(memId) Then
                mStatList.Item(memId) = stat
            Else
                mStatList.Add(memId, stat)
            End If
        End SyncLock
    End Sub

    Public Function Download(ByVal memIds() As Long) As String

        ' Nothing or an empty array returns "" without contacting the server.
        If memIds Is Nothing OrElse memIds.Length = 0 Then
            Return ""
        End If

        Dim cmdNo As ServerObject.Type = ServerObject.Type.InAdditionalField
        If memIds Is Nothing Then
            Return ""
        Else
            If memIds.Length = 0 Then
                Return ""
            End If
        End If

        Dim inXml As String = CreateRequestXml(memIds)
        Return SimpleInterface.GetServerResponse(cmdNo, inXml)
    End Function

    Private Function CreateRequestXml(ByVal memIds() As Long) As String
        Dim xmlMan As New Common.Data.XML.Manager
        xmlMan.AddTable("info")
        xmlMan.AddNew()
        xmlMan.ValNum("action") = 14

        xmlMan.AddTable("statList")
        ' One row per id; duplicate ids in the array produce duplicate rows.
        For Each memId As Long In memIds
            xmlMan.AddNew()
            xmlMan.ValNum("memId") = memId
        Next

        Return xmlMan.Source
    End Function

    Private Function CreateSetXml() As String

        Dim xmlMan As New Common.Data.XML.Manager
        SyncLock mStatList
            xmlMan.AddTable("info")
            xmlMan.AddNew()
            xmlMan.ValNum("action") = 13

            xmlMan.AddTable("statList")
            For Each mStat As KeyValuePair(Of Long, Long) In mStatList
                xmlMan.AddNew()
                xmlMan.ValNum("memId") = mStat.Key
                xmlMan.ValNum("stat") = mStat.Value
            Next
        End SyncLock

        Return xmlMan.Source
    End Function

End Class
