Namespace SIP.TextFormatting

    ''' <summary>
    ''' A colour of a FormatStyle. Empty means "no colour": the text keeps the colour it has.
    ''' </summary>
    Public Class FormatColor
        Protected m_color As Color = Color.Empty

        Public Sub New()
        End Sub

        Public Sub New(ByVal c As Color)
            m_color = c
        End Sub

        Public Property WindowsColor() As Color
            Get
                Return m_color
            End Get
            Set(ByVal value As Color)
                m_color = value
            End Set
        End Property

        Public ReadOnly Property IsEmpty() As Boolean
            Get
                Return m_color.IsEmpty
            End Get
        End Property

        Public Function CloneColor() As FormatColor
            Return New FormatColor(m_color)
        End Function

        ''' <summary>
        ''' "#RRGGBB" as written to schema files; "" for no colour. A code that does not parse
        ''' gives no colour.
        ''' </summary>
        Public Property ColorCode() As String
            Get
                If m_color.IsEmpty Then Return ""
                Return String.Format("#{0:X2}{1:X2}{2:X2}", m_color.R, m_color.G, m_color.B)
            End Get
            Set(ByVal value As String)
                m_color = Color.Empty
                If String.IsNullOrEmpty(value) Then Return
                Try
                    m_color = ColorTranslator.FromHtml(value)
                Catch ex As Exception
                    m_color = Color.Empty
                End Try
            End Set
        End Property

        ''' <summary>
        ''' The colour number of the old list format: red + green * 256 + blue * 65536.
        ''' </summary>
        Public Property InavAsColorNumber() As Integer
            Get
                If m_color.IsEmpty Then Return 0
                Return ColorTranslator.ToOle(Color.FromArgb(m_color.R, m_color.G, m_color.B))
            End Get
            Set(ByVal value As Integer)
                m_color = ColorTranslator.FromOle(value)
            End Set
        End Property

        ''' <summary>
        ''' &amp;HRRGGBB, as Word export writes it in hex.
        ''' </summary>
        Public Function ToInt32() As Integer
            If m_color.IsEmpty Then Return 0
            Return m_color.ToArgb() And &HFFFFFF
        End Function
    End Class

End Namespace
