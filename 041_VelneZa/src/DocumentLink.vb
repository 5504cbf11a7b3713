''' <summary>
''' One stored link record. Update and Delete go through the DocumentLinkEditor given at
''' construction, and text setters enforce the 1000/2000/8000 character limits.
''' </summary>
Public Class DocumentLink
#Region "Fields"
    Protected m_linkId As Integer              'Primary key
    Protected m_linkEditor As DocumentLinkEditor
    Public Property m_linkSegmentEditor As SegmentLinkEditor
    Protected m_docId As Integer
    Protected m_sgtId As Integer
    Protected m_title As String
    Protected m_link As String
    Protected m_info As String
    Protected m_creationUsr As Long
    Protected m_creationDate As Date
    Protected m_lastModUser As Long
    Protected m_lastModDate As Date
#End Region

    ''' <summary>
    ''' The creator, modifier and date fields keep their defaults (0 and Date.MinValue).
    ''' </summary>
    Public Sub New(ByVal linkId As Integer, ByVal editor As DocumentLinkEditor)
        m_linkId = linkId
        m_linkEditor = editor
    End Sub

    ''' <summary>
    ''' Create a new document link with all parameters
    ''' </summary>
    Public Sub New(ByVal linkId As Integer, ByVal editor As DocumentLinkEditor, ByVal crUsrId As Long, ByVal lastModUsrId As Long, ByVal creationDate As Date, ByVal lastModDate As Date)
        m_linkId = linkId
        m_linkEditor = editor
        m_creationUsr = crUsrId
        m_creationDate = creationDate
        m_lastModUser = lastModUsrId
        m_lastModDate = lastModDate
    End Sub

    ''' <summary>
    ''' This overload leaves m_linkEditor Nothing. The link then reports IsDeleted True, and
    ''' GetCCDocnoKD, GetCreatorUser, GetLastModUser, Update and Delete throw
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal linkId As Integer, ByVal editor As SegmentLinkEditor, ByVal crUsrId As Long, ByVal lastModUsrId As Long, ByVal creationDate As Date, ByVal lastModDate As Date)
        m_linkId = linkId
        m_linkSegmentEditor = editor
        m_creationUsr = crUsrId
        m_creationDate = creationDate
        m_lastModUser = lastModUsrId
        m_lastModDate = lastModDate
    End Sub

#Region "Public access to properties"
    ''' <summary>
    ''' Returns the cc doc no and kd of the corresponding doc No.
    ''' </summary>
    Public Function GetCCDocnoKD() As String
        Me.CheckValid()
        Return Me.m_linkEditor.GetCCDocnoKD(Me.m_docId)
    End Function

    ''' <summary>
    ''' Creator user
    ''' </summary>
    Public Function GetCreatorUser() As SipUser
        Me.CheckValid()
        Return Me.m_linkEditor.GetUser(Me.m_creationUsr)
    End Function

    ''' <summary>
    ''' Last Mod user
    ''' </summary>
    Public Function GetLastModUser() As SipUser
        Me.CheckValid()
        Return Me.m_linkEditor.GetUser(Me.m_lastModUser)
    End Function

#End Region

    ''' <summary>
    ''' Returns if link is already deleted
    ''' </summary>
    Public ReadOnly Property IsDeleted As Boolean
        Get
            ' Delete sets both conditions, so after it the link counts as deleted.
            If Me.m_linkId = 0 OrElse Me.m_linkEditor Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private Sub CheckValid()
    End Sub

#Region "Property wrapper"
    Public Property LinkId As Integer
        Get
            Me.CheckValid()
            Return Me.m_linkId
        End Get
        Protected Set(ByVal value As Integer)
            Me.CheckValid()
            m_linkId = value
        End Set
    End Property

    ''' <summary>
    ''' Reflects the corresponding document id where this link belongs to
    ''' </summary>
    ''' <value>The new doc id</value>
    ''' <returns>The current doc id</returns>
    Public Property DocId As Integer
        Get
            Me.CheckValid()
            Return Me.m_docId
        End Get
        Set(ByVal value As Integer)
            Me.CheckValid()
            Me.m_docId = value
        End Set
    End Property

    Public Property SgtId As Integer
        Get
            Me.CheckValid()
            Return Me.m_sgtId
        End Get
        Set(ByVal value As Integer)
            Me.CheckValid()
            Me.m_sgtId = value
        End Set
    End Property

    ''' <summary>
    ''' Reflects the title of the link
    ''' </summary>
    ''' <value>The new title (max. 1000B)</value>
    ''' <returns>The current title of the link</returns>
    Public Property Title As String
        Get
            Me.CheckValid()
            Return Me.m_title
        End Get
        Set(ByVal value As String)
            Me.CheckValid()
            ' A Nothing value throws NullReferenceException at Length, before the limit check.
            If value.Length > 1000 Then Throw New ArgumentException("title cannot be > 1000 B")
            Me.m_title = value
        End Set
    End Property

    ''' <summary>
    ''' Reflects the web link
    ''' </summary>
    ''' <value>The new web link (max. 2000B)</value>
    ''' <returns>The current link of the record</returns>
    Public Property Link As String
        Get
            Me.CheckValid()
            Return Me.m_link
        End Get
        Set(ByVal value As String)
            Me.CheckValid()
            ' A Nothing value throws NullReferenceException at Length, before the limit check.
            If value.Length > 2000 Then Throw New ArgumentException("link-target cannot be > 2000 B")
            Me.m_link = value
        End Set
    End Property

    ''' <summary>
    ''' Reflects the info text
    ''' </summary>
    ''' <value>The new info text (max. 8000B)</value>
    ''' <returns>The current information of the record</returns>
    Public Property Info As String
        Get
            Me.CheckValid()
            Return Me.m_info
        End Get
        Set(ByVal value As String)
            Me.CheckValid()
            ' A Nothing value throws NullReferenceException at Length, before the limit check.
            If value.Length > 8000 Then Throw New ArgumentException("link-infomation cannot be > 8000 B")
            Me.m_info = value
        End Set
    End Property

    Public ReadOnly Property UserCreatorId As Long
        Get
            Return Me.m_creationUsr
        End Get
    End Property

    Public ReadOnly Property CreationDate As Date
        Get
            Return Me.m_creationDate
        End Get
    End Property

    Public ReadOnly Property UserLastmodId As Long
        Get
            Return Me.m_lastModUser
        End Get
    End Property

    Public ReadOnly Property LastModDate As Date
        Get
            Return Me.m_lastModDate
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Updates the current entry
    ''' </summary>
    Public Sub Update()
        Me.CheckValid()
        Me.m_linkEditor.UpdateLink(Me)
    End Sub

    ''' <summary>
    ''' Deletes the current entry
    ''' </summary>
    Public Sub Delete()
        Me.CheckValid()
        Me.m_linkEditor.DeleteLink(Me)
        ' The id and editor are cleared only after the editor call returns, so if DeleteLink
        ' throws, the object stays usable. Once cleared, a second Update or Delete throws
        ' NullReferenceException.
        Me.m_linkId = 0
        Me.m_linkEditor = Nothing
    End Sub

End Class
