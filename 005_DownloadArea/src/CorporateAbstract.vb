''' <summary>
''' Holds a piece of text along with three numeric ids: the id of the creating user and two further
''' ids named MemId and FamId. Every property simply reads or writes its own backing field with no
''' validation, and the parameterless constructor leaves the text unset and each id at zero.
''' </summary>
Public Class CorporateAbstract
    Private m_text As String
    Private m_createUserId As Long
    Private m_memId As Long
    Private m_famId As Long

    Public Sub New()

    End Sub

    Public Property Text As String
        Get
            Return m_text
        End Get
        Set(ByVal value As String)
            m_text = value
        End Set
    End Property

    Public Property CreateUserId As Long
        Get
            Return m_createUserId
        End Get
        Set(ByVal value As Long)
            m_createUserId = value
        End Set
    End Property

    Public Property MemId As Long
        Get
            Return m_memId
        End Get
        Set(ByVal value As Long)
            m_memId = value
        End Set
    End Property

    Public Property FamId As Long
        Get
            Return m_famId
        End Get
        Set(ByVal value As Long)
            m_famId = value
        End Set
    End Property

End Class
