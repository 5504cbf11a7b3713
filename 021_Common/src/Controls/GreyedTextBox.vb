' Adds a grey placeholder to a flat text box, shown in dim grey while the box is empty and removed
' once the user starts editing. Whether the placeholder is showing is tracked in one flag. The
' Text property reports an empty string whenever the inner box holds exactly the placeholder.
' Click, focus and text-change handlers switch between placeholder and real text. Designer
' initialization has to run BeginInit before EndInit. Until EndInit runs, or while initDone is
' cleared around edits made by the code itself, the text-change handler does nothing.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Controls
' A Grey text box with the same appearance and usage as a standard TextBox
Public Class GreyedTextBox
    Inherits SipFlatTextBox
    Implements System.ComponentModel.ISupportInitialize

    ''' <summary>
    ''' Placeholder string. Because the Text getter compares against it, a user who types exactly
    ''' this string gets an empty Text back.
    ''' </summary>
    Private mGreyedText As String = ""
    ''' <summary>
    ''' True only while the placeholder is displayed, so DisableGrayText knows whether the inner
    ''' text is placeholder that must be cleared.
    ''' </summary>
    Private mGreyedTextIsShown As Boolean = False
    ''' <summary>
    ''' Stays False until the first mouse click, so a focus gained by tabbing or on startup keeps
    ''' the placeholder visible.
    ''' </summary>
    Private firstClickDone As Boolean = False
    ''' <summary>
    ''' Gates the TextChanged handler; it is cleared while the code itself rewrites the text so
    ''' those writes are not treated as typing.
    ''' </summary>
    Private initDone As Boolean = False

    ' Constructor
    Public Sub New()
        MyBase.New()
        Multiline = True
        TextBox.ScrollBars = RichTextBoxScrollBars.None
    End Sub

    ' Text: property
    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always)> _
    Public Overloads Property Text() As String
        Get
            If Me.TextBox.Text = mGreyedText Then
                ' false black data, were are in fact empty
                Return ""
            Else
                Return Me.TextBox.Text
            End If
        End Get
        Set(ByVal Value As String)
            SetText(Value)
            ' Assigning an empty value puts the placeholder back, so the box never sits blank when
            ' a placeholder exists.
            If Value.Length = 0 Then
                EnableGreyedText()
            End If
        End Set
    End Property

    ' Greyedtext: property
    Public Property GreyedText() As String
        Get
            Return mGreyedText
        End Get
        Set(ByVal Value As String)
            ' The old placeholder is removed first, so the emptiness check below sees an empty box
            ' and not the old placeholder as real text.
            If mGreyedTextIsShown Then
                DisableGrayText()
            End If
            mGreyedText = Value
            If Me.Text.Length = 0 Then
                EnableGreyedText()
            End If
        End Set
    End Property

    ' Entry in the textbox
    Private Sub PatNoTextBox_Click(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles MyBase.Click

        ' the firstClickDone crap, is needed to avoid deleting the grey
        ' when accessing control for the first time (Focus with a click)
        firstClickDone = True

        DisableGrayText()
    End Sub


    ''' <summary>
    ''' Focus alone removes the placeholder only after the first click has happened.
    ''' </summary>
    Private Sub PatNoTextBox_GotFocus(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles MyBase.GotFocus
        If firstClickDone Then
            DisableGrayText()
        End If
    End Sub

    ' Gray the textfield
    Private Sub PatNoTextBox_LostFocus(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles MyBase.LostFocus
        ' When the box is left empty, the placeholder is restored with initDone off so the
        ' TextChanged handler ignores this write.
        If Me.Text.Length = 0 Then
            initDone = False
            If Not mGreyedTextIsShown Then
                EnableGreyedText()
            End If
            initDone = True
        End If
    End Sub

    ' Catch text changes => check if we are in control
    Private Sub PatNoTextBox_TextChanged(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles MyBase.TextChanged
        ' Typing while the placeholder shows puts the new characters next to it, e.g. placeholder
        ' "Name" and typing "J" at the caret gives "JName".
        If initDone Then
            If mGreyedTextIsShown Then
                initDone = False
                If mGreyedText.Length <> 0 Then
                    ' remove a possible duplicate char
                    Dim i As Integer = Text.IndexOf(mGreyedText)
                    If i > 0 Then
                        Dim s As String = Text.Substring(0, i)
                        DisableGrayText()
                        Text = s
                        SelectionStart = i
                    End If
                    initDone = True
                End If
            End If
        End If
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        initDone = False
    End Sub

    ''' <summary>
    ''' The placeholder is shown before initDone is set, so this first write does not reach the
    ''' TextChanged logic.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        EnableGreyedText()
        initDone = True
    End Sub

    ''' <summary>
    ''' Clears only text known to be placeholder and resets the colour to black for the user's
    ''' typing; the flag is reset in every case.
    ''' </summary>
    Private Sub DisableGrayText()
        If mGreyedTextIsShown Then
            SetText("", False)
            SelectionColor = Color.Black
        End If
        mGreyedTextIsShown = False
    End Sub

    ''' <summary>
    ''' Does nothing when no placeholder is set. Otherwise it selects all the text to colour it dim
    ''' grey, then collapses the selection to the start.
    ''' </summary>
    Public Sub EnableGreyedText()
        If mGreyedText.Length <> 0 Then
            SetText(mGreyedText, True)
            SelectionStart = 0
            SelectionLength = TextLength
            SelectionColor = Color.DimGray
            SelectionStart = 0
            SelectionLength = 0
            mGreyedTextIsShown = True
        End If
    End Sub


End Class

End Namespace
