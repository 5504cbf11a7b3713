' Wraps the server-side segment-link table for the client. SegmentLink is a plain holder for one
' link row, and SegmentLinkEditor builds the XML requests, sends them to the database server and
' turns the replies into SegmentLink arrays. Every public editor call follows the same path:
' CheckUsrId, then StartXml to open a one-row "SegmentLink" request carrying the user id and
' action code, then a CreateXml* helper to add the call's own fields, then
' SimpleInterface.ExecuteProcess, then ParseXML or ParsePms on the reply. The shared Default
' instance starts with user id 0, so UserId must be set to a positive value before any request.
Imports System.Windows.Media
Imports VelneZa.Client
Imports Common.Data.XML

''' <summary>
''' Holds one link as read back from the server by ParseXML; the setters do no checks, so the length
''' limits that CreateSegmentLink enforces do not apply here.
''' </summary>
Public Class SegmentLink

    Private m_LinkId As Long
    Private m_Icon As Object ' an ImageSource; typed Object so the class also loads without WPF (Mono)
    Private m_Title As String
    Private m_docPath As String
    Private m_Description As String
    Private m_AddFrom As String
    Private m_AddAt As DateTime
    Private m_ChangedFrom As String
    Private m_ChangedAt As DateTime

    Public Property LinkId() As Long
        Get
            Return m_LinkId
        End Get
        Set(ByVal value As Long)
            m_LinkId = value
        End Set
    End Property

    ''' <summary>
    ''' ParseXML never assigns this, so it stays Nothing until a caller sets an image.
    ''' </summary>
    Public Property Icon() As System.Windows.Media.ImageSource
        Get
            Return m_Icon
        End Get
        Set(ByVal value As System.Windows.Media.ImageSource)
            m_Icon = value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return m_Title
        End Get
        Set(ByVal value As String)
            m_Title = value
        End Set
    End Property

    Public Property DocPath() As String
        Get
            Return m_docPath
        End Get
        Set(ByVal value As String)
            m_docPath = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property

    Public Property AddFrom() As String
        Get
            Return m_AddFrom
        End Get
        Set(ByVal value As String)
            m_AddFrom = value
        End Set
    End Property

    Public Property AddAt() As DateTime
        Get
            Return m_AddAt
        End Get
        Set(ByVal value As DateTime)
            m_AddAt = value
        End Set
    End Property

    Public Property ChangedFrom() As String
        Get
            Return m_ChangedFrom
        End Get
        Set(ByVal value As String)
            m_ChangedFrom = value
        End Set
    End Property

    Public Property ChangedAt() As DateTime
        Get
            Return m_ChangedAt
        End Get
        Set(ByVal value As DateTime)
            m_ChangedAt = value
        End Set
    End Property

End Class

Public Class SegmentLinkEditor

#Region "Fields"
    ''' <summary>
    ''' Each value is sent as its number in the request's "action" field (for example AddLink goes
    ''' out as "1"), so the numbers must keep matching what the server expects.
    ''' </summary>
    Protected Enum Action
        ViewLinksForDocument = 0
        AddLink = 1
        UpdateLink = 2
        DeleteLink = 3
        GetSgtPms = 4
    End Enum
    Private m_userId As Integer                    'User Id
    Private m_sgtTxt As String
#End Region

    Private Sub New(ByVal simpleItf As SimpleInterface, ByVal usrId As Integer)
        Me.m_userId = usrId
    End Sub

#Region "Singleton"
    Private Shared m_default As SegmentLinkEditor
    ''' <summary>
    ''' Standard user instance
    ''' </summary>
    Public Shared ReadOnly Property [Default]() As SegmentLinkEditor
        Get
            ' Built lazily with the parameterless constructor, so m_userId is 0 and every request
            ' method throws through CheckUsrId until UserId is given a positive value.
            If m_default Is Nothing Then
                m_default = New SegmentLinkEditor()
            End If
            Return m_default
        End Get
    End Property

    Private Sub New()

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The current UserId
    ''' </summary>
    ''' <remarks>This directly relates to the permissions of the created users.</remarks>
    Public Property UserId() As Integer
        Get
            Return Me.m_userId
        End Get
        Set(ByVal value As Integer)
            ' The value is stored before it is checked, so assigning 0 or a negative id leaves
            ' that id in place and then throws InvalidOperationException.
            Me.m_userId = value
            CheckUsrId()
        End Set
    End Property
#End Region

    ''' <summary>
    ''' create a new document segment link
    ''' </summary>
    ''' <param name="sgtId">The id of the selected document segment</param>
    ''' <param name="infos">The segmentlink informations. (title, link, info) </param>
    Public Function CreateSegmentLink(ByVal sgtId As Integer, ByVal infos() As String) As SegmentLink
        CheckUsrId()
        Dim res As SegmentLink()

        ' infos must hold exactly title, link target and info text in that order; any other length
        ' throws before anything is sent.
        If infos.Count = 3 Then

            ' In VB a string compared with Nothing also matches "", so null and empty entries skip
            ' the length check and are sent as they are.
            If Not infos(0) = Nothing AndAlso infos(0).Length > 1000 Then Throw New ArgumentException("title cannot be > 1000 B")
            If Not infos(1) = Nothing AndAlso infos(1).Length > 2000 Then Throw New ArgumentException("link-target cannot be > 2000 B")
            If Not infos(2) = Nothing AndAlso infos(2).Length > 8000 Then Throw New ArgumentException("info-target cannot be > 8000 B")

            Dim req As String = Me.CreateXmlAdd(Me.StartXml(Action.AddLink), sgtId, infos)
            Dim rsp As String = ""
            Dim errCode As Long = 0
            ' The error code and the return value of ExecuteProcess are not read; the outcome is
            ' judged only from the reply text.
            SimpleInterface.ExecuteProcess(ServerObject.Type.DataBaseSrv, req, rsp, errCode, False, False)
            res = Me.ParseXML(rsp)

            ' The server is expected to echo the new row back; zero rows (for example an invalid
            ' reply) or more than one row both give Nothing.
            If res.Count = 1 Then
                Return res(0)
            Else
                Return Nothing
            End If
        Else
            Throw New System.Exception("infos count must be three")
        End If

    End Function

    ''' <summary>
    ''' update a existing documentsegment link
    ''' </summary>
    ''' <param name="infos">The link informations (title, links, info)</param>
    ''' <param name="linkId">the Id of the link which you want to change</param>
    Public Function UpdateLink(ByVal infos() As String, ByVal linkId As Long) As SegmentLink
        CheckUsrId()
        Dim res As SegmentLink()
        Dim errCode As Long

        If infos.Count = 3 Then

            ' Sends title, docpath, info and linkid, and no sgtid, so the segment of an existing
            ' link stays as it is.
            Dim req As String = Me.CreateXmlUpdate(Me.StartXml(Action.UpdateLink), infos, linkId)
            Dim rsp As String = ""
            SimpleInterface.ExecuteProcess(ServerObject.Type.DataBaseSrv, req, rsp, errCode, False, False)
            res = Me.ParseXML(rsp)

            If res.Count = 1 Then
                Return res(0)
            Else
                Return Nothing
            End If
        Else
            Throw New System.Exception("infos count V be three")
        End If

    End Function

    ''' <summary>
    ''' delete a existing document segment link
    ''' </summary>
    ''' <param name="linkId">the Id of the link which own should be deleted</param>
    Public Sub DeleteLink(ByVal linkId As Long)
        CheckUsrId()
        ' The request carries only usrid, action and linkid, and the reply is not parsed.
        Dim req As String = CreateXmlDelete(Me.StartXml(Action.DeleteLink), linkId)
        Dim rsp As String = ""
        Dim errCode As Long
        SimpleInterface.ExecuteProcess(ServerObject.Type.DataBaseSrv, req, rsp, errCode, False, False)
    End Sub

    ''' <summary>
    ''' get the permissions for the segmentlink
    ''' </summary>
    ''' <param name="sgtId">segment id</param>
    Public Function GetSgtPms(ByVal sgtId As Integer) As Integer
        Me.CheckUsrId()
        ' Reuses the view builder because this request, like the link listing, needs only the
        ' segment id besides user and action.
        Dim req As String = Me.CreateXmlViewDocumentsAndPms(Me.StartXml(Action.GetSgtPms), sgtId)
        Dim rsp As String = ""
        Dim errCode As Long
        SimpleInterface.ExecuteProcess(ServerObject.Type.DataBaseSrv, req, rsp, errCode, False, False)
        Return Me.ParsePms(rsp)
    End Function

    ''' <summary>
    ''' get all document segment links for a documentsegment
    ''' </summary>
    ''' <param name="sgtId">the id which represent the segment in the table</param>
    ''' <returns>created document segment links as a array</returns>
    Public Function GetSegmentLinks(ByVal sgtId As Integer) As SegmentLink()
        CheckUsrId()
        Dim req As String = CreateXmlViewDocumentsAndPms(Me.StartXml(Action.ViewLinksForDocument), sgtId)
        Dim rsp As String = ""
        Dim errCode As Long
        SimpleInterface.ExecuteProcess(ServerObject.Type.DataBaseSrv, req, rsp, errCode, False, False)
        Return ParseXML(rsp)
    End Function

    ''' <summary>
    ''' parse the xml answer with the permissions
    ''' </summary>
    ''' <returns>the permission as int value</returns>
    Private Function ParsePms(ByVal xmlResult As String) As Integer
        ' Stays 0 when the reply is invalid or has no "segmentpermission" rows; with several rows
        ' the last row's value wins because each pass overwrites pms.
        Dim pms As Integer = 0
        Dim man As Manager = New Manager(xmlResult)
        If man.IsValid Then
            man.SetTable("segmentpermission")
            While man.Next
                pms = man.ValNum("pms")
            End While
        End If
        Return pms
    End Function

    ''' <summary>
    ''' parse the xml answer with the document segment links
    ''' </summary>
    ''' <returns>as result a list of document segment links</returns>
    Protected Function ParseXML(ByVal xmlResult As String) As SegmentLink()
        Dim result As New List(Of SegmentLink)
        Dim man As New Manager(xmlResult)
        If man.IsValid = True Then
            ' Reply columns map to properties as id→LinkId, title→Title, dest→DocPath,
            ' info→Description, crusr/crtme→AddFrom/AddAt, lmodusr/lmodtme→ChangedFrom/ChangedAt.
            man.SetTable("segmentlink")
            While man.Next = True
                Dim link As New SegmentLink()

                link.LinkId = man.ValNum("id")
                link.Title = man.ValStr("title")
                link.DocPath = man.ValStr("dest")
                link.Description = man.ValStr("info")
                link.AddFrom = man.ValStr("crusr")
                link.AddAt = man.ValDate("crtme")
                link.ChangedFrom = man.ValStr("lmodusr")
                link.ChangedAt = man.ValDate("lmodtme")

                result.Add(link)
            End While
        End If
        ' An invalid or empty reply gives an empty array, not Nothing, so callers can use Count
        ' directly.
        Return result.ToArray
    End Function

#Region "Xml Manager helper functions"

    ''' <summary>
    ''' Writes sgtid into the row StartXml opened and returns the whole document text.
    ''' </summary>
    Private Shared Function CreateXmlViewDocumentsAndPms(ByVal x As Manager, ByVal sgtId As Integer) As String
        x.ValStr("sgtid") = sgtId.ToString
        Return x.Source
    End Function

    Private Function CreateXmlAdd(ByVal x As Manager, ByVal sgtid As Integer, ByVal infos() As String) As String
        x.ValStr("sgtid") = sgtid.ToString
        x.ValStr("title") = infos(0)
        x.ValStr("docpath") = infos(1)
        x.ValStr("info") = infos(2)

        Return x.Source
    End Function

    Private Function CreateXmlDelete(ByVal x As Manager, ByVal linkId As Long)
        x.ValStr("linkid") = linkId.ToString
        Return x.Source
    End Function

    Private Function CreateXmlUpdate(ByVal x As Manager, _
                                   ByVal infos() As String, _
                                   ByVal linkId As Long) As String
        x.ValStr("title") = infos(0)
        x.ValStr("docpath") = infos(1)
        x.ValStr("info") = infos(2)
        x.ValStr("linkid") = linkId
        Return x.Source
    End Function

    ''' <summary>
    ''' Opens the "SegmentLink" table with a single row holding usrid and the action number; the
    ''' CreateXml* helpers then add their fields to this same row.
    ''' </summary>
    Private Function StartXml(ByVal act As Integer) As Manager
        Dim x As New Manager
        x.AddTable("SegmentLink")
        x.AddNew()
        x.ValStr("usrid") = Me.m_userId.ToString
        x.ValStr("action") = act.ToString
        Return x
    End Function

#End Region

    ''' <summary>
    ''' Zero and negative ids are both rejected, which covers the Default instance before UserId has
    ''' been set.
    ''' </summary>
    Protected Sub CheckUsrId()
        If Me.m_userId <= 0 Then Throw New InvalidOperationException("Invalid UserId " + Me.m_userId.ToString + " (UserId not set?)")
    End Sub

End Class
