''' <summary>
''' Holds a user's id, user name, pre-name, last name and mail address in protected fields that
''' subclasses can reach directly. Each value is exposed through a read/write property with no
''' validation or change notification. The parameterless constructor leaves the strings Nothing and
''' the id 0, so callers fill them through the properties, while the five-argument constructor sets
''' all fields at once.
''' </summary>
Public Class SipUser

    Protected m_userId As Int32
    Protected m_userName As String
    Protected m_userPreName As String
    Protected m_userLastName As String
    Protected m_usermail As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal usrId As Int32, ByVal userName As String, ByVal userPreName As String, ByVal userLastName As String, ByVal usermail As String)
        Me.m_userId = usrId
        Me.m_userName = userName
        Me.m_userPreName = userPreName
        Me.m_userLastName = userLastName
        Me.m_usermail = usermail
    End Sub
    Property ID() As Int32
        Set(ByVal value As Int32)
            Me.m_userId = value
        End Set
        Get
            Return Me.m_userId
        End Get
    End Property

    Property UserName() As String
        Set(ByVal value As String)
            Me.m_userName = value
        End Set
        Get
            Return Me.m_userName
        End Get
    End Property


    Property PreName() As String
        Set(ByVal value As String)
            Me.m_userPreName = value
        End Set
        Get
            Return Me.m_userPreName
        End Get
    End Property

    Property LastName() As String
        Set(ByVal value As String)
            Me.m_userLastName = value
        End Set
        Get
            Return Me.m_userLastName
        End Get
    End Property


    Property EMail() As String
        Set(ByVal value As String)
            Me.m_usermail = value
        End Set
        Get
            Return Me.m_usermail
        End Get
    End Property

End Class
