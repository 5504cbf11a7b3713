' Wraps server calls for document links behind one shared instance. Each command checks the user
' id, builds a one-row request with CreateXML, sends it through SimpleInterface.ExecuteProcess as
' a DocumentLinkVirtual process, and turns the reply into DocumentLink objects with ParseXML.
' GetDocumentLinks also runs ParseDetails on the same reply, which refills the document-number and
' user caches that GetCCDocnoKD and GetUser read later. UserId must be set to a positive value
' before any command that calls CheckUsrId, because m_userId starts at zero.
Imports Common

Public Class DocumentLinkEditor

#Region "Singleton Implementation"
    ''' <summary>
    ''' Created lazily on the first read of Default, and the constructors are private, so callers
    ''' reach the editor only through this shared instance.
    ''' </summary>
    Private Shared m_default As DocumentLinkEditor
    Public Shared ReadOnly Property [Default]() As DocumentLinkEditor
        Get
            If m_default Is Nothing Then
                m_default = New DocumentLinkEditor
            End If
            Return m_default
        End Get
    End Property
#End Region

    Private Sub New(ByVal simpleItf As SimpleInterface, ByVal usrId As Integer)
        m_userId = usrId
        m_docNoDict = New Dictionary(Of Integer, String)()
    End Sub
    ''' <summary>
    ''' Used by Default; it creates both caches, so GetCCDocnoKD and GetUser work before any links
    ''' have been fetched.
    ''' </summary>
    Private Sub New()
        m_docNoDict = New Dictionary(Of Integer, String)()
        m_userDict = New Dictionary(Of Long, SipUser)
    End Sub

    Public Property UserId() As Integer
        Get
            Return m_userId
        End Get
        Set(ByVal value As Integer)
            ' The value is stored before CheckUsrId runs, so assigning zero or a negative id
            ' throws InvalidOperationException but still leaves that id in place, and later
            ' commands then throw as well.
            m_userId = value
            CheckUsrId()
        End Set
    End Property

#Region "Commands"
    ''' <summary>
    ''' ParseDetails runs first and throws on an invalid reply, so ParseXML is only reached with
    ''' valid XML; it also replaces the caches with the reply's docIdinfo and user tables.
    ''' </summary>
    Public Function GetDocumentLinks(ByVal docId As Integer) As DocumentLink()
        CheckUsrId()
        ' Make XML and request data
        Dim xml As String = CreateXML(m_userId, Action.ViewLinksForDocument, docId:=docId)
        Dim ret As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.DocumentLinkVirtual, xml, ret, 0, False, False)
        ParseDetails(ret)
        Return ParseXML(ret)
    End Function
    Public Function GetSegmentLinks(ByVal sgtId As Integer) As DocumentLink
        CheckUsrId()
        Return Nothing
    End Function
    Public Function CreateDocumentLink(ByVal docid As Integer, ByVal title As String, ByVal href As String, ByVal info As String) As DocumentLink
        CheckUsrId()
        ' The limits compare String.Length, the character count, and are checked before any
        ' request is built; a Nothing argument fails here with a NullReferenceException.
        If title.Length > 1000 Then
            Throw New ArgumentException("title cannot be > 1000 B")
        End If
        If href.Length > 2000 Then
            Throw New ArgumentException("link-target cannot be > 2000 B")
        End If
        If info.Length > 8000 Then
            Throw New ArgumentException("info cannot be > 8000 B")
        End If
        Dim xml As String = CreateXML(m_userId, Action.AddLink, docId:=docid, title:=title, href:=href, info:=info)
        Dim ret As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.DocumentLinkVirtual, xml, ret, 0, False, False)
        Dim redLst As DocumentLink() = ParseXML(ret)
        ' The reply must hold exactly the one new link; an empty reply, invalid XML (which
        ' ParseXML turns into no rows) or several rows all end in the generic exception.
        If redLst.Length = 1 Then
            Return redLst(0)
        Else
            Throw New Exception("An Unknown Error occoured while creating a document link.")
        End If
    End Function
    Public Function UpdateLink(ByVal link As DocumentLink) As DocumentLink()
        CheckUsrId()
        ' LinkId goes in positionally as linkId; DocId is passed too, but CreateXML writes docid
        ' only for ViewLinksForDocument and AddLink, so this request carries linkid, title, href
        ' and info.
        Dim xml As String = CreateXML(m_userId, Action.UpdateLink, link.LinkId, docId:=link.DocId, title:=link.Title, href:=link.Link, info:=link.Info)
        Dim ret As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.DocumentLinkVirtual, xml, ret, 0, False, False)
        ' Returns every link row in the reply, possibly none, and does not touch the caches.
        Return ParseXML(ret)
    End Function
    Public Sub DeleteLink(ByVal link As DocumentLink)
        CheckUsrId()
        Dim xml As String = CreateXML(m_userId, Action.DeleteLink, link.LinkId)
        Dim ret As String = ""
        ' The reply is not read, so a failed delete is not reported to the caller.
        SimpleInterface.ExecuteProcess(ServerObject.Type.DocumentLinkVirtual, xml, ret, 0, False, False)
    End Sub
    ''' <summary>
    ''' Served only from the cache that ParseDetails fills; an unseen id is stored with an empty
    ''' string, so later calls keep returning it until the next GetDocumentLinks rebuilds the cache.
    ''' </summary>
    Public Function GetCCDocnoKD(ByVal docId As Integer) As String
        If m_docNoDict.ContainsKey(docId) = True Then
            Return m_docNoDict.Item(docId)
        Else
            If m_docNoDict.ContainsKey(docId) = False Then
                m_docNoDict.Add(docId, "")
            End If
            Return m_docNoDict.Item(docId)
        End If
    End Function
    ''' <summary>
    ''' An id missing from the cache gets a placeholder SipUser named " Unknown User ", which stays
    ''' cached until ParseDetails rebuilds the dictionary.
    ''' </summary>
    Public Function GetUser(ByVal usrid As Long) As SipUser

        If m_userDict.ContainsKey(usrid) = True Then
            Return m_userDict.Item(usrid)
        Else
            If m_userDict.ContainsKey(usrid) = False Then
                Dim usrn As New SipUser
                usrn.ID = usrid
                usrn.UserName = " Unknown User "
                m_userDict.Add(usrid, usrn)
            End If
            Return m_userDict.Item(usrid)
        End If
    End Function
#End Region

    ' Try to retrieve additional information about the data, which is not returned with the standard xml results
    Protected Sub ParseDetails(ByVal xml As String)
        Dim x As New Data.XML.Manager(xml)
        If x.IsValid = True Then
            ' Each cache is replaced only when its table is present in the reply; otherwise the
            ' previous contents stay.
            If x.SetTable("docIdinfo") = True Then
                m_docNoDict = New Dictionary(Of Integer, String)()
                While x.Next() = True
                    Dim curId As Integer = CInt(x.ValNum("docid"))
                    ' Three parts joined by single spaces, so cc "A", docno "12" and kd "B" give
                    ' "A 12 B"; empty parts still leave their spaces.
                    Dim docno As String = x.ValStr("cc") & " " & x.ValStr("docno") & " " & x.ValStr("kd")
                    ' Dictionary.Add throws ArgumentException if the reply lists the same docid
                    ' twice, and the user loop below does the same for a repeated usrid.
                    m_docNoDict.Add(curId, docno)
                End While
            End If
            If x.SetTable("user") = True Then
                m_userDict = New Dictionary(Of Long, SipUser)()
                While x.Next() = True
                    Dim usr As New SipUser
                    usr.ID = x.ValNum("usrid")
                    usr.UserName = x.ValStr("usrnme")
                    usr.PreName = x.ValStr("prenme")
                    usr.LastName = x.ValStr("nme")
                    usr.EMail = x.ValStr("email")
                    m_userDict.Add(usr.ID, usr)
                End While
            End If
        Else
            Throw New Exception("Server returned invalid xml: " & xml)
        End If
    End Sub

#Region "Xml Handling"
    ''' <summary>
    ''' The numeric value of each member is what CreateXML sends as the action field.
    ''' </summary>
    Protected Enum Action
        GetLinkDetails = 0
        ViewAllLinks = 1
        ViewLinksForDocument = 2
        AddLink = 3
        UpdateLink = 4
        DeleteLink = 5
        ViewLinksForFamily = 6
    End Enum
    ''' <summary>
    ''' Builds one row in an "info" table with usrid and action, then adds only the fields the
    ''' action needs; for example, DeleteLink with linkId 42 yields usrid, action "5" and linkid
    ''' "42", and the -1 docId default is never written.
    ''' </summary>
    Protected Shared Function CreateXML(ByVal usrId As Integer, ByVal act As Action, Optional ByVal linkId As Integer = -1, Optional ByVal docId As Integer = -1, Optional ByVal title As String = "", Optional ByVal href As String = "", Optional ByVal info As String = "") As String
        Dim xm As New Data.XML.Manager
        xm.AddTable("info")
        xm.AddNew()
        xm.ValStr("usrid") = usrId.ToString
        xm.ValStr("action") = CInt(act).ToString

        If act = Action.ViewLinksForDocument Or act = Action.AddLink Then
            xm.ValStr("docid") = docId.ToString
        End If
        If act = Action.AddLink Or act = Action.UpdateLink Then
            xm.ValStr("title") = title
            xm.ValStr("href") = href
            xm.ValStr("info") = info
        End If
        If act = Action.DeleteLink Or act = Action.UpdateLink Then
            xm.ValStr("linkid") = linkId.ToString
        End If
        Return xm.Source
    End Function

    ' Can be used to parse the result from Create or GetLinks
    Protected Function ParseXML(ByVal xmlResult As String) As DocumentLink()
        Dim retLst As New List(Of DocumentLink)
        Dim xm As New Data.XML.Manager(xmlResult)
        If xm.IsValid = True Then
            xm.SetTable("DocumentLink")
            While xm.Next() = True
                Dim linkid As Integer = xm.ValNum("id")
                Dim docid As Integer = xm.ValNum("docid")
                Dim crUsr As Long = xm.ValNum("crusr")
                Dim lModUsr As Long = xm.ValNum("lmodusr")
                Dim crTme As Date = xm.ValDate("crtme")
                Dim lModTme As Date = xm.ValDate("lmodtme")

                Dim tmp As New DocumentLink(linkid, Me, crUsr, lModUsr, crTme, lModTme)
                tmp.DocId = docid
                tmp.Title = xm.ValStr("title")
                tmp.Link = xm.ValStr("dest")
                tmp.Info = xm.ValStr("info")
                retLst.Add(tmp)
            End While
        End If
        Return retLst.ToArray
    End Function

    ''' <summary>
    ''' Called first by the commands, so an unset id (0, the field default) fails before any request
    ''' is sent.
    ''' </summary>
    Protected Sub CheckUsrId()
        If m_userId <= 0 Then
            Throw New InvalidOperationException("Invalid UserId " & m_userId.ToString & " (UserId not set?)")
        End If
    End Sub

    Protected m_userId As Integer
    Protected m_docNoDict As Dictionary(Of Integer, String)
    Protected m_userDict As Dictionary(Of Long, SipUser)
#End Region

End Class
