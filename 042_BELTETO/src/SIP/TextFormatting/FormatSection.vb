Namespace SIP.TextFormatting

    ''' <summary>
    ''' A range of text (Start, Lenght; End exclusive) shown in a style. Where sections overlap,
    ''' the one with the higher Priority is laid over the other.
    ''' </summary>
    Public Class FormatSection
        Protected m_start As Long
        Protected m_lenght As Integer
        Protected m_style As New FormatStyle
        Protected m_visible As Boolean = True
        Protected m_priority As Integer

        Public Overridable Property Start() As Long
            Get
                Return m_start
            End Get
            Set(ByVal value As Long)
                m_start = value
            End Set
        End Property

        Public Overridable Property Lenght() As Integer
            Get
                Return m_lenght
            End Get
            Set(ByVal value As Integer)
                m_lenght = value
            End Set
        End Property

        Public Overridable ReadOnly Property [End]() As Long
            Get
                Return m_start + m_lenght
            End Get
        End Property

        Public Overridable Property Style() As FormatStyle
            Get
                Return m_style
            End Get
            Set(ByVal value As FormatStyle)
                m_style = value
            End Set
        End Property

        Public Overridable Property Visible() As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                m_visible = value
            End Set
        End Property

        Public Overridable Property Priority() As Integer
            Get
                Return m_priority
            End Get
            Set(ByVal value As Integer)
                m_priority = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The start or the end of a section, at its position in the text.
    ''' </summary>
    Public Class FormatSectionDelimiter
        Public Sub New(ByVal section As FormatSection, ByVal position As Long, ByVal isStart As Boolean)
            Me.Section = section
            Me.Position = position
            Me.IsStart = isStart
        End Sub

        Public ReadOnly Property Section As FormatSection
        Public ReadOnly Property Position As Long
        Public ReadOnly Property IsStart As Boolean
    End Class

End Namespace
