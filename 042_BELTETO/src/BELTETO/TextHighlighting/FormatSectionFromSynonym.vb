' Presents one found match of a Synonym as a FormatSection. Priority, Style and Visible are read
' from and written to the synonym, so changing the section changes the synonym itself. Only the
' match position, start and length, is stored in this object.
Imports SIP.TextFormatting

Namespace BELTETO.TextHighlighting
Public Class FormatSectionFromSynonym
    Inherits FormatSection

    ''' <summary>
    ''' Both the constructor and the Synonym setter reject Nothing, so the delegating properties can
    ''' use m_Synonym without checks.
    ''' </summary>
    Public Sub New(ByVal syn As Synonym)
        If syn Is Nothing Then
            Throw New ArgumentException("")
        End If
        m_Synonym = syn
    End Sub


    Protected m_foundStart As Integer
    Public Property FoundStart As Integer
        Get
            Return m_foundStart
        End Get
        Set(ByVal value As Integer)
            m_foundStart = value
        End Set
    End Property

    Protected m_foundLenght As Integer
    Public Property FoundLenght As Integer
        Get
            Return m_foundLenght
        End Get
        Set(ByVal value As Integer)
            m_foundLenght = value
        End Set
    End Property

    ''' <summary>
    ''' The end is exclusive: a match starting at 10 with length 5 gives 15, the first position
    ''' after it.
    ''' </summary>
    Public ReadOnly Property FoundEnd As Integer
        Get
            Return m_foundStart + m_foundLenght
        End Get
    End Property

    Protected m_Synonym As Synonym
    ''' <summary>
    ''' Gets or sets the Synonym
    ''' </summary>
    Public Property Synonym As Synonym
        Get
            Return m_Synonym
        End Get
        Set(ByVal value As Synonym)
            If value Is Nothing Then
                Throw New ArgumentException("")
            End If
            m_Synonym = value
        End Set
    End Property

    Public Overrides Property Priority() As Integer
        Get
            Return m_Synonym.Priority
        End Get
        Set(ByVal value As Integer)
            m_Synonym.Priority = value
        End Set
    End Property

    Public Overrides Property Visible() As Boolean
        Get
            ' Shown only when the synonym is visible and its group, if it has one, is visible too.
            Return m_Synonym.Visible AndAlso (m_Synonym.Group Is Nothing OrElse m_Synonym.Group.Visible)
        End Get
        Set(ByVal value As Boolean)
            ' Showing a section also makes its group visible, while hiding it hides only the
            ' synonym and leaves the group unchanged.
            If value Then
                If m_Synonym.Group IsNot Nothing Then
                    m_Synonym.Group.Visible = True
                End If
                m_Synonym.Visible = True
            Else
                m_Synonym.Visible = False
            End If
        End Set
    End Property

    Public Overrides Property Style() As FormatStyle
        Get
            Return m_Synonym.Style
        End Get
        Set(ByVal value As FormatStyle)
            m_Synonym.Style = value
        End Set
    End Property

    Public Overrides Property Start() As Long
        Get
            ' The getter copies the found start and length into the inherited m_start and
            ' m_lenght, so base-class code reading those fields sees the current match.
            m_start = m_foundStart
            m_lenght = m_foundLenght
            Return m_start
        End Get
        Set(ByVal value As Long)
            m_foundStart = value
        End Set
    End Property

    ''' <summary>
    ''' Length and End use the same found fields as FoundLenght and FoundEnd, so both pairs of
    ''' properties always agree.
    ''' </summary>
    Public Overrides Property Lenght() As Integer
        Get
            Return m_foundLenght
        End Get
        Set(ByVal value As Integer)
            m_foundLenght = value
        End Set
    End Property

    Public Overrides ReadOnly Property [End]() As Long
        Get
            Return m_foundStart + m_foundLenght
        End Get
    End Property
End Class
End Namespace
