Namespace SIP.TextFormatting

    ''' <summary>
    ''' How a section of text is shown. LineSpace and Height (font size in half points, as RTF
    ''' \fs) are -1 when the section leaves them as they are. Every change raises StyleChanged
    ''' while MayRaiseEvent is True.
    ''' </summary>
    Public Class FormatStyle
        ''' <summary>
        ''' Colours start as an empty FormatColor, which means the section keeps the colour the text
        ''' already has.
        ''' </summary>
        Protected m_foreColor As New FormatColor
        Protected m_backColor As New FormatColor
        Protected m_bold As Boolean
        Protected m_italic As Boolean
        Protected m_underlined As Boolean
        Protected m_strikeOut As Boolean
        ''' <summary>
        ''' The value -1 means the section leaves line spacing unchanged. Height follows the same
        ''' rule: 24 gives a 12 pt font, and -1 keeps the size.
        ''' </summary>
        Protected m_lineSpace As Integer = -1
        Protected m_height As Integer = -1

        Public Event StyleChanged()

        ''' <summary>
        ''' Set this to False to change several properties without raising an event for each one,
        ''' then set it back to True.
        ''' </summary>
        Public Property MayRaiseEvent As Boolean = True

        ''' <summary>
        ''' Every setter reports its change through this method, so MayRaiseEvent is the single
        ''' switch for the event.
        ''' </summary>
        Protected Sub OnStyleChanged()
            If MayRaiseEvent Then RaiseEvent StyleChanged()
        End Sub

        Public Property ForeColor() As FormatColor
            Get
                Return m_foreColor
            End Get
            Set(ByVal value As FormatColor)
                ' A Nothing value becomes an empty colour, so the getter never returns Nothing.
                ' Any assignment raises the event, even the same object.
                m_foreColor = If(value, New FormatColor)
                OnStyleChanged()
            End Set
        End Property

        Public Property BackColor() As FormatColor
            Get
                Return m_backColor
            End Get
            Set(ByVal value As FormatColor)
                m_backColor = If(value, New FormatColor)
                OnStyleChanged()
            End Set
        End Property

        Public Property Bold() As Boolean
            Get
                Return m_bold
            End Get
            Set(ByVal value As Boolean)
                ' The flag setters raise StyleChanged only when the value actually differs;
                ' assigning the current value does nothing.
                If m_bold <> value Then m_bold = value : OnStyleChanged()
            End Set
        End Property

        Public Property Italic() As Boolean
            Get
                Return m_italic
            End Get
            Set(ByVal value As Boolean)
                If m_italic <> value Then m_italic = value : OnStyleChanged()
            End Set
        End Property

        Public Property Underlined() As Boolean
            Get
                Return m_underlined
            End Get
            Set(ByVal value As Boolean)
                If m_underlined <> value Then m_underlined = value : OnStyleChanged()
            End Set
        End Property

        Public Property StrikeOut() As Boolean
            Get
                Return m_strikeOut
            End Get
            Set(ByVal value As Boolean)
                If m_strikeOut <> value Then m_strikeOut = value : OnStyleChanged()
            End Set
        End Property

        Public Property LineSpace() As Integer
            Get
                Return m_lineSpace
            End Get
            Set(ByVal value As Integer)
                ' LineSpace is stored as given, with no range check; assigning -1 returns it to
                ' "unchanged".
                If m_lineSpace <> value Then m_lineSpace = value : OnStyleChanged()
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return m_height
            End Get
            Set(ByVal value As Integer)
                ' Height also raises the event only on a real change, so setting 24 twice raises
                ' it once.
                If m_height <> value Then m_height = value : OnStyleChanged()
            End Set
        End Property
    End Class

End Namespace
