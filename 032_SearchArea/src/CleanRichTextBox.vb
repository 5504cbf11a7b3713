' Intercepts Ctrl+V, Ctrl+X and Ctrl+C through a key-input helper and maps each combination to a
' shortcut value. The shortcut is then run on the control's own thread. Paste converts any RTF on
' the clipboard to plain text through a temporary RichTextBox. It writes that text back to the
' clipboard and only then pastes, so the base control receives unformatted text.
Imports System.Windows.Forms
Imports Common.Forms
Imports Common.Diagnostics

''' <summary>
''' A modified Richtextbox which strips (all) formatting of a pasted text.
''' </summary>
Public Class CleanRichTextBox

    Inherits Common.Controls.SipFlatTextBox

    Private WithEvents keyInput As SipFormKeyInput


    Public Sub New()

        keyInput = New SipFormKeyInput(Me)

        keyInput.AddKeyCombination(Keys.Control Or Keys.V)
        keyInput.AddKeyCombination(Keys.Control Or Keys.X)
        keyInput.AddKeyCombination(Keys.Control Or Keys.C)

        MyBase.DetectUrls = False

    End Sub

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        ' Do nothing
    End Sub


    ''' <summary>
    ''' V is tested before C and C before X. If no letter matches, sc stays 0, which matches no
    ''' shortcut, so ShortCutPressed does nothing.
    ''' </summary>
    Private Sub keyInput_KeyCombinataionPressed(k As Keys) Handles keyInput.KeyCombinationPressed

        If (k And Keys.Control) = Keys.Control Then
            Dim sc As ShortCut = 0
            If (k And Keys.V) = Keys.V Then
                sc = ShortCut.PASTE
            ElseIf (k And Keys.C) = Keys.C Then
                sc = ShortCut.COPY
            ElseIf (k And Keys.X) = Keys.X Then
                sc = ShortCut.CUT
            End If

            Dim p As MethodInvoker = Sub()
                                         ShortCutPressed(sc)
                                     End Sub
            ' The helper may raise its event off the UI thread, so the call is marshalled through
            ' Invoke in that case.
            If Me.InvokeRequired Then
                Invoke(p)
            Else
                p()
            End If


        End If
    End Sub

    Private Enum ShortCut
        COPY = 1
        CUT = 2
        PASTE = 4
    End Enum

    Private Sub ShortCutPressed(sc As ShortCut)

        If sc = ShortCut.PASTE Then
            PasteCleanText()

        ElseIf sc = ShortCut.CUT Then
            Cut()

        ElseIf sc = ShortCut.COPY Then
            Copy()

        End If

    End Sub

    Private Sub PasteCleanText()

        Dim s As String = ""

        Try
            ' Loading the RTF into a hidden RichTextBox and reading its Text property drops all
            ' formatting. Plain clipboard text is used as is.
            If Clipboard.ContainsText(TextDataFormat.Rtf) Then

                Using rtf As New RichTextBox()
                    rtf.Rtf = Clipboard.GetText(TextDataFormat.Rtf)

                    s = rtf.Text
                End Using
            ElseIf Clipboard.ContainsText Then
                ' Just a backup.
                s = Clipboard.GetText
            End If

            ' The user's clipboard contents are replaced by the plain text. If nothing usable was
            ' found, the clipboard is left empty and the paste inserts nothing.
            Clipboard.Clear()

            If Not String.IsNullOrEmpty(s) Then
                Clipboard.SetText(s, TextDataFormat.UnicodeText)
            End If

            Paste(GetDataFormat)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Function GetDataFormat() As DataFormats.Format
        Return New DataFormats.Format(DataFormats.Text, 0)
    End Function
End Class
