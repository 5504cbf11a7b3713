' Sends numbered process requests to a server over a new TCP connection per call and returns the
' numeric result and the reply text. Each request is four 4-byte integers followed by XML text and
' a zero character. The integers are the process number, sID, user id and tree id. The reply is a
' 4-byte return id and then text until the server closes. A successful login reply updates the
' user and tree ids, so later requests carry them.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Xml

Namespace MessageCompClient
Public Class TcpMessageComp
    Implements IMessageComp

    Private m_ip As String
    Private m_port As Integer

    ''' <summary>
    ''' User and tree ids start from the constructor (default -1) and are replaced by HandleLogin.
    ''' </summary>
    Private m_userID As Integer
    Private m_sID As Integer
    Private m_treeID As Integer
    Private m_encoding As Text.Encoding

    Sub New(ByVal ip As String, ByVal port As Integer, ByVal sid As Integer, Optional ByVal userid As Integer = -1, Optional ByVal treeid As Integer = -1)
        Me.m_ip = ip
        Me.m_port = port
        Me.m_sID = sid
        Me.m_userID = userid
        Me.m_treeID = treeid
        RequestReturnState = VelneZaConst.ReturnState.NOCALL
        ' UTF-16 little-endian without a byte order mark, used both for writing the request and
        ' for reading the reply.
        Me.m_encoding = New UnicodeEncoding(False, False, False)
    End Sub

    Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
        ' The SBOPortableLogin type is sent as process 181, which is also handled as a login
        ' below.
        If procNo = ServerObject.Type.SBOPortableLogin Then
            procNo = 181
        End If

        Using client As New TcpClient
        client.Connect(m_ip, m_port)
        If client.Connected = False Then
            Throw New Exception("not connected")
        Else
            Dim ns As NetworkStream = client.GetStream
            ns.Write(BitConverter.GetBytes(procNo), 0, 4)
            ns.Write(BitConverter.GetBytes(m_sID), 0, 4)
            ns.Write(BitConverter.GetBytes(m_userID), 0, 4)
            ns.Write(BitConverter.GetBytes(m_treeID), 0, 4)

            Dim sw As New StreamWriter(ns, m_encoding)
            sw.Write(inXML)
            ' The zero character ends the XML for the server; Flush sends the buffered text before
            ' the reply is read.
            sw.Write(ChrW(0))
            sw.Flush()

            Dim buf(4) As Byte
            Dim got As Integer = 0
            Dim n As Integer
            ' Read may return fewer bytes than asked, so it loops until four arrive; a return of 0
            ' means the server closed early.
            Do While got < 4
                n = ns.Read(buf, got, 4 - got)
                If n <= 0 Then Exit Do
                got += n
            Loop
            If got < 4 Then
                Throw New Exception("Connection lost")
            Else
                Dim sr As New StreamReader(ns, m_encoding)

                Dim r As New MessageCompResponse
                r.ReturnId = BitConverter.ToInt32(buf, 0)
                ' ReadToEnd blocks until the server closes the connection.
                r.ReturnStr = sr.ReadToEnd
                If IsLogin(procNo) OrElse procNo = 181 Then
                    HandleLogin(r)
                End If
                Return r
            End If
        End If
        End Using
    End Function

    Public Property UserId() As Integer Implements IMessageComp.UserId
        Get
            Return m_userID
        End Get
        Set(value As Integer)
            m_userID = value
        End Set
    End Property

    Public ReadOnly Property IP() As String
        Get
            Return m_ip
        End Get
    End Property

    Public ReadOnly Property Port() As Integer
        Get
            Return m_port
        End Get
    End Property

    ''' <summary>
    ''' A login is a process number whose remainder mod 200 is 4: 4, 204 and 404 count, 181 does
    ''' not.
    ''' </summary>
    Private Function IsLogin(ByVal procNo As Integer) As Boolean
        Dim tmp As Integer = procNo Mod 200
        If tmp = 4 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only a reply with ReturnId 0 is read, and XML that will not parse leaves it unchanged. Ids
    ''' come from usrid and treeid elements under Row, or else from attributes of V. A missing or
    ''' non-numeric id turns the reply into ReturnId -1 with an error text. A user id that parsed
    ''' before that failure stays set.
    ''' </summary>
    Private Sub HandleLogin(ByVal r As MessageCompResponse)
        If r IsNot Nothing Then
            If r.ReturnId = 0 Then
                Dim x As XmlDocument
                Try
                    x = New XmlDocument
                    ' Without a resolver, external DTDs and entities are not fetched.
                    x.XmlResolver = Nothing
                    x.LoadXml(r.ReturnStr)
                Catch e As Exception
                    Return
                End Try

                ' <RN><result><Row><usrid>9999</usrid><treeid>9999</treeid></Row></result></RN> needed
                Try
                    Dim node As XmlNode = x.SelectSingleNode("/RN/result/Row/usrid")
                    Dim nodetree As XmlNode = x.SelectSingleNode("/RN/result/Row/treeid")
                    If node IsNot Nothing Then
                        m_userID = Integer.Parse(node.InnerText)
                        m_treeID = Integer.Parse(nodetree.InnerText)
                    Else
                        node = x.SelectSingleNode("/RN/result/V")
                        m_userID = Integer.Parse(node.Attributes("usrid").Value)
                        m_treeID = Integer.Parse(node.Attributes("treeid").Value)
                    End If
                Catch e As Exception
                    r.ReturnId = -1
                    r.ReturnStr = "Cannot get userid or networkid from XML"
                End Try
            End If
        End If
    End Sub
    Public Property RequestReturnState As Integer Implements IMessageComp.RequestReturnState
End Class
End Namespace
