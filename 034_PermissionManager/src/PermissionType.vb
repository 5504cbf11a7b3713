''' <summary>
''' Holds a named permission mask and checks whether a permission value satisfies it, either by
''' ordered level or by bit containment.
''' </summary>
Public Class PermissionType
    Protected m_pmask As Integer
    Protected m_name As String
    Protected m_incrPms As Boolean

    Sub New(ByVal pmask As Integer, ByVal name As String, Optional ByVal pmsincr As Boolean = True)
        m_pmask = pmask
        m_name = name
        m_incrPms = pmsincr
    End Sub
    Property PMask() As Integer
        Get
            Return m_pmask
        End Get
        Set(ByVal value As Integer)
            m_pmask = value
        End Set
    End Property
    Property Name() As String
        Get
            Return m_name
        End Get
        Set(ByVal value As String)
            m_name = value
        End Set
    End Property
    Property IncrPms() As Boolean
        Get
            Return m_incrPms
        End Get
        Set(ByVal value As Boolean)
            m_incrPms = value
        End Set
    End Property

    Public Function HasPms(ByVal p As Integer) As Boolean
        ' With IncrPms set, any value at least the mask passes, so mask 4 accepts 8 although 8 And
        ' 4 is 0.
        If (m_incrPms AndAlso p >= m_pmask) Then Return True
        ' Otherwise every mask bit must be set in p: mask 4 with p 6 gives 6 And 4 = 4, true.
        Return ((p And m_pmask) = m_pmask)
    End Function

End Class
