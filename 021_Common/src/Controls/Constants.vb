' Maps a color scheme, a mouse state and a button half to a pair of gradient colors. GetColor
' picks the shared instance of one Style subclass for the scheme, takes its FirstHalf or
' SecondHalf ButtonHalf, and copies that state's two colors into a new ButtonColor. Each Style
' subclass fills its halves in its constructor and is reached through a shared Default instance
' that is created on first use, so every caller reads the same objects. Menu holds two separate
' shared colors that GetColor does not read.
Imports System.ComponentModel
Imports System.Drawing
Namespace Controls
Public Class Constants
#Region "Enums"
    ''' <summary>
    ''' GetColor has no branch for none, so a request with none comes back with both colors still
    ''' Transparent.
    ''' </summary>
    Public Enum MouseState
        none = 0
        normal = 1
        hover = 2
        down = 3
    End Enum

#End Region


#Region "Classes"
    Public Class Colors

        ''' <summary>
        ''' Worked example: (blue, hover, False) takes BlueStyle.Default.SecondHalf and returns
        ''' Color1 = (190, 230, 253) and Color2 = (169, 219, 246). Each call builds a new
        ''' ButtonColor, and Color is a structure, so changing the returned pair does not alter the
        ''' style it came from.
        ''' </summary>
        Public Shared Function GetColor(ByVal clrStyle As ColorStyle, ByVal mState As MouseState, ByVal isFirstHalft As Boolean) As Colors.ButtonColor
            Dim sty As Style
            Dim halfColor As Colors.ButtonHalf
            Dim result As New Colors.ButtonColor
            If clrStyle = ColorStyle.blue Then
                sty = BlueStyle.Default
            ElseIf clrStyle = ColorStyle.red Then
                sty = RedStyle.Default
            ElseIf clrStyle = ColorStyle.green Then
                sty = GreenStyle.Default
            ElseIf clrStyle = ColorStyle.progressGray Then
                sty = ProgressGrayStyle.Default
            ElseIf clrStyle = ColorStyle.progressDimGray Then
                sty = ProgressDimGrayStyle.Default
            Else
                ' This branch runs for any value outside the five ColorStyle members. That
                ' includes 0, the default of an unset ColorStyle, because the enum starts at 1.
                Throw New Exception("Style not defined")
            End If
            If isFirstHalft = True Then
                halfColor = sty.FirstHalf
            Else
                halfColor = sty.SecondHalf
            End If
            ' A state with no branch here, such as none, leaves the Transparent values that
            ' ButtonColor starts with. The two progress styles set only the down pair, so normal
            ' or hover returns their unset fields, which hold Color's default value, Color.Empty.
            If mState = Constants.MouseState.down Then
                result.Color1 = halfColor.MDOWN1
                result.Color2 = halfColor.MDOWN2
            ElseIf mState = Constants.MouseState.hover Then
                result.Color1 = halfColor.MHOVER1
                result.Color2 = halfColor.MHOVER2
            ElseIf mState = Constants.MouseState.normal Then
                result.Color1 = halfColor.MNORM1
                result.Color2 = halfColor.MNORM2
            End If

            Return result
        End Function

#Region "Sub classes"
        ''' <summary>
        ''' The halves are created by field initializers. These run in this base class before a
        ''' subclass constructor body, so subclasses can assign into them directly.
        ''' </summary>
        Public MustInherit Class Style
            Public FirstHalf As New ButtonHalf
            Public SecondHalf As New ButtonHalf
        End Class

        Public Class Menu
            ''' <summary>
            ''' This is the same value as BlueStyle's SecondHalf.MHOVER1.
            ''' </summary>
            Public Shared MHOVER As Color = Color.FromArgb(190, 230, 253)
            Public Shared MDOWN As Color = Color.FromArgb(175, 222, 248)
        End Class

        ''' <summary>
        ''' Holds a start and an end color (1 and 2) for each of the normal, hover and down states
        ''' of one half of a button.
        ''' </summary>
        Public Class ButtonHalf
            Public MNORM1 As Color
            Public MNORM2 As Color

            Public MHOVER1 As Color
            Public MHOVER2 As Color

            Public MDOWN1 As Color
            Public MDOWN2 As Color
        End Class

        Public Class BlueStyle
            Inherits Style
            Private Shared m_style As BlueStyle

            ''' <summary>
            ''' The instance is created on the first read and then returned every time. Its fields
            ''' are public and writable, so a change made through Default is seen by every later
            ''' GetColor call for blue.
            ''' </summary>
            Public Shared ReadOnly Property [Default]() As BlueStyle
                Get
                    If m_style Is Nothing Then m_style = New BlueStyle()
                    Return m_style
                End Get
            End Property
            ''' <summary>
            ''' In every state the first half gets lighter shades than the second, e.g. normal
            ''' 242/235 against 221/209.
            ''' </summary>
            Public Sub New()
                FirstHalf.MNORM1 = Color.FromArgb(242, 242, 242)
                FirstHalf.MNORM2 = Color.FromArgb(235, 235, 235)

                FirstHalf.MHOVER1 = Color.FromArgb(232, 246, 253)
                FirstHalf.MHOVER2 = Color.FromArgb(217, 240, 252)

                FirstHalf.MDOWN1 = Color.FromArgb(229, 244, 252)
                FirstHalf.MDOWN2 = Color.FromArgb(196, 229, 246)

                SecondHalf.MNORM1 = Color.FromArgb(221, 221, 221)
                SecondHalf.MNORM2 = Color.FromArgb(209, 209, 209)

                SecondHalf.MHOVER1 = Color.FromArgb(190, 230, 253)
                SecondHalf.MHOVER2 = Color.FromArgb(169, 219, 246)

                SecondHalf.MDOWN1 = Color.FromArgb(152, 213, 239)
                SecondHalf.MDOWN2 = Color.FromArgb(104, 179, 219)


            End Sub
        End Class

        Public Class RedStyle
            Inherits Style
            Private Shared m_style As RedStyle
            Public Shared ReadOnly Property [Default]() As RedStyle
                Get
                    If m_style Is Nothing Then m_style = New RedStyle()
                    Return m_style
                End Get
            End Property

            Public Sub New()
                ' The normal pairs match the blue and green styles, so the schemes differ only
                ' under hover and down.
                FirstHalf.MNORM1 = Color.FromArgb(242, 242, 242)
                FirstHalf.MNORM2 = Color.FromArgb(235, 235, 235)

                FirstHalf.MHOVER1 = Color.FromArgb(255, 210, 217)
                FirstHalf.MHOVER2 = Color.FromArgb(255, 187, 198)

                FirstHalf.MDOWN1 = Color.FromArgb(255, 210, 207)
                FirstHalf.MDOWN2 = Color.FromArgb(255, 177, 178)

                SecondHalf.MNORM1 = Color.FromArgb(221, 221, 221)
                SecondHalf.MNORM2 = Color.FromArgb(209, 209, 209)

                SecondHalf.MHOVER1 = Color.FromArgb(255, 163, 108)
                SecondHalf.MHOVER2 = Color.FromArgb(255, 136, 96)

                SecondHalf.MDOWN1 = Color.FromArgb(255, 145, 88)
                SecondHalf.MDOWN2 = Color.FromArgb(255, 97, 71)

            End Sub
        End Class

        Public Class GreenStyle
            Inherits Style
            Private Shared m_style As GreenStyle
            Public Shared ReadOnly Property [Default]() As GreenStyle
                Get
                    If m_style Is Nothing Then m_style = New GreenStyle()
                    Return m_style
                End Get
            End Property


            Public Sub New()
                FirstHalf.MNORM1 = Color.FromArgb(242, 242, 242)
                FirstHalf.MNORM2 = Color.FromArgb(235, 235, 235)

                FirstHalf.MHOVER1 = Color.FromArgb(215, 255, 215)
                FirstHalf.MHOVER2 = Color.FromArgb(176, 245, 192)

                FirstHalf.MDOWN1 = Color.FromArgb(205, 255, 205)
                FirstHalf.MDOWN2 = Color.FromArgb(156, 238, 172)


                SecondHalf.MNORM1 = Color.FromArgb(221, 221, 221)
                SecondHalf.MNORM2 = Color.FromArgb(209, 209, 209)

                SecondHalf.MHOVER1 = Color.FromArgb(100, 241, 43)
                SecondHalf.MHOVER2 = Color.FromArgb(74, 232, 93)

                SecondHalf.MDOWN1 = Color.FromArgb(0, 211, 40)
                SecondHalf.MDOWN2 = Color.FromArgb(74, 232, 93)


            End Sub
        End Class

        Public Class ProgressGrayStyle
            Inherits Style
            Private Shared m_style As ProgressGrayStyle
            Public Shared ReadOnly Property [Default]() As ProgressGrayStyle
                Get
                    If m_style Is Nothing Then m_style = New ProgressGrayStyle()
                    Return m_style
                End Get
            End Property

            ''' <summary>
            ''' Only the down colors are set, so a caller has to ask for MouseState.down to get
            ''' colors from this style that are not Color.Empty.
            ''' </summary>
            Public Sub New()


                FirstHalf.MDOWN1 = Color.FromArgb(252, 252, 252)
                FirstHalf.MDOWN2 = Color.FromArgb(218, 218, 218)


                SecondHalf.MDOWN1 = Color.FromArgb(201, 201, 201)
                SecondHalf.MDOWN2 = Color.FromArgb(213, 213, 213)

            End Sub
        End Class

        Public Class ProgressDimGrayStyle
            Inherits Style
            Private Shared m_style As ProgressDimGrayStyle
            Public Shared ReadOnly Property [Default]() As ProgressDimGrayStyle
                Get
                    If m_style Is Nothing Then m_style = New ProgressDimGrayStyle()
                    Return m_style
                End Get
            End Property

            ''' <summary>
            ''' This follows the same pattern as ProgressGrayStyle with every channel 30 lower, e.g.
            ''' 252 becomes 222 and 201 becomes 171.
            ''' </summary>
            Public Sub New()


                FirstHalf.MDOWN1 = Color.FromArgb(222, 222, 222)
                FirstHalf.MDOWN2 = Color.FromArgb(188, 188, 188)


                SecondHalf.MDOWN1 = Color.FromArgb(171, 171, 171)
                SecondHalf.MDOWN2 = Color.FromArgb(183, 183, 183)

            End Sub
        End Class

        Public Class ButtonColor
            Public Color1 As Color = Color.Transparent
            Public Color2 As Color = Color.Transparent
        End Class

#End Region

        Public Enum ColorStyle
            blue = 1
            red = 2
            green = 3
            progressGray = 4
            progressDimGray = 5
        End Enum

    End Class

#End Region

End Class

End Namespace
