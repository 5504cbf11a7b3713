' Holds one comment text per memId and uploads changed entries to the server. Writes through Item
' or Add queue the memId in syncIdList. Upload sends the queued ids as one SipMemCmt request built
' by CreateSetRequest and clears the queue on success. SetFamMemId must map an id to a family
' before Upload, because unmapped ids are left out of the request.
Imports Common.Data.XML

Public Class ServerFamCmtList
    Inherits Dictionary(Of Long, String)

    Private syncIdList As New List(Of Long)
    Private famMemId As New Dictionary(Of Long, Long)

    Sub Upload()
        Dim responseCode As Long = 0
        Dim response As String = ""
        Dim success As Boolean

        ' Nothing is sent when no entry changed. On failure the queue is kept, so the next Upload
        ' resends it.
        If (syncIdList.Count > 0) Then
            success = SimpleInterface.ExecuteProcess(ServerObject.Type.SipMemCmt, CreateSetRequest(syncIdList.ToArray()), response, responseCode, False, False)
            If (success) Then ClearSyncList()
        End If

    End Sub

    Sub SetFamMemId(ByVal memId As Long, ByVal famId As Long)
        ' The first famId recorded for a memId wins, and later calls are ignored.
        If (Not famMemId.ContainsKey(memId)) Then
            famMemId.Add(memId, famId)
        End If
    End Sub

    Overloads Sub Add(ByVal memId As Long, ByVal cmt As String)
        ' Goes through the Item setter, so an existing key is overwritten instead of throwing as
        ' Dictionary.Add would, and the id is queued for upload.
        Me.Item(memId) = cmt
    End Sub

    Overloads Sub Add(ByVal memId As Long(), ByVal cmt As String)
        For Each dbid As Long In memId
            Me.Item(dbid) = cmt
        Next
    End Sub

    Default Public Overloads Property Item(ByVal memId As Long) As String
        Get
            ' Reading memId 0 creates an empty entry without queueing it; reading any other
            ' missing id throws.
            If (memId = 0) Then
                If (Not ContainsKey(memId)) Then
                    MyBase.Add(memId, "")
                End If
            End If
            If (ContainsKey(memId)) Then
                Return MyBase.Item(memId)
            Else
                Throw New KeyNotFoundException("Corporate abstract not found for MemId: " & memId.ToString)
            End If
        End Get
        Set(ByVal value As String)
            If (ContainsKey(memId)) Then
                MyBase.Item(memId) = value
            Else
                MyBase.Add(memId, value)
            End If
            AddIdToSyncList(memId)
        End Set
    End Property

    Private Sub AddIdToSyncList(ByVal memId As Long)
        If (Not syncIdList.Contains(memId)) Then syncIdList.Add(memId)
    End Sub
    Private Sub ClearSyncList()
        syncIdList.Clear()
    End Sub

    Private Function CreateSetRequest(ByVal memIds As Long()) As String
        Dim x As Manager = New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValBool("setnetcmt") = True
        x.AddTable("netcmt")
        For Each memid As Long In memIds
            ' Ids without a family mapping are skipped, yet a successful Upload still clears them
            ' from the queue.
            If (famMemId.ContainsKey(memid)) Then
                x.AddNew()
                x.ValStr("famId") = famMemId(memid)
                x.ValStr("netCmt") = Me.Item(memid)
                x.ValDate("LMod") = New DateTime(2100, 1, 1)
                x.ValStr("memid") = memid
            End If
        Next
        Return x.Source
    End Function


End Class
