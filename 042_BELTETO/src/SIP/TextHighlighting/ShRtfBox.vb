' Read-only rich text box that shows a SearchFormattedText model as highlighted RTF and keeps
' caret and vertical scroll in place whenever it replaces its content. ReformatIfRequired checks
' the model's NeedReformat and NeedResearch flags on each Application.Idle and on the shared
' IdlePerformed event. PerformIdleShared raises that event for all instances with a handle, and
' each instance marshals it to its own thread. Reformat then picks highlighted or plain RTF and
' applies it through SetRtfText. Selection changes rebuild the context menu from the selected
' word, text and synonyms, and a right-click outside the selection first selects the word under
' the pointer.
Option Strict On
Option Explicit On
Option Infer Off

Imports SIP.TextFormatting


Namespace SIP.TextHighlighting
    Public Class ShRtfBox
        Inherits System.Windows.Forms.RichTextBox

        ''' <summary>
        ''' Mirrors the Win32 POINT layout of two 32-bit integers so SendMessage can pass it by
        ''' reference as the lParam pointer of the scroll messages.
        ''' </summary>
        Public Structure POINT
            Dim x As Integer
            Dim y As Integer
        End Structure

        ''' <summary>
        ''' Declared with ByRef POINT so the marshaller passes the structure's address, which
        ''' EM_GETSCROLLPOS fills and EM_SETSCROLLPOS reads.
        ''' </summary>
        Public Declare Auto Function [SendMessage] Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByRef lParam As POINT) As Integer

        Public Const WM_USER As Integer = &H400
        Public Const EM_GETSCROLLPOS As Integer = (WM_USER + 221)
        Public Const EM_SETSCROLLPOS As Integer = (WM_USER + 222)

        ''' <summary>
        ''' Shared, so one PerformIdleShared call reaches every instance whose handle currently
        ''' exists.
        ''' </summary>
        Public Shared Event IdlePerformed()
        ''' <summary>
        ''' Holds the Application.Idle delegate and is non-Nothing exactly while both idle
        ''' subscriptions are in place. This keeps OnHandleCreated from subscribing twice and lets
        ''' OnHandleDestroyed remove the same delegate instance.
        ''' </summary>
        Protected m_eh As EventHandler

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            If m_eh Is Nothing Then
                m_eh = Sub(s, ev) ReformatIfRequired()
                ' Application.Idle fires on the control's own thread, so ReformatIfRequired is
                ' called directly here, while the shared event goes through BeginInvoke in
                ' InvokeReformatIfRequired.
                AddHandler Application.Idle, m_eh
                AddHandler IdlePerformed, AddressOf Me.InvokeReformatIfRequired
            End If
        End Sub
        Protected Overrides Sub OnHandleDestroyed(ByVal e As EventArgs)
            ' Unsubscribing before the handle goes away removes the instance from the shared
            ' event, whose delegate would otherwise keep it reachable.
            If Not m_eh Is Nothing Then
                RemoveHandler Application.Idle, m_eh
                RemoveHandler IdlePerformed, AddressOf Me.InvokeReformatIfRequired
                m_eh = Nothing
            End If
            MyBase.OnHandleDestroyed(e)
        End Sub

        Protected WithEvents m_text As SearchFormattedText
        ''' <summary>
        ''' True only while SetRtfText or SetText is replacing the content and restoring caret and
        ''' scroll.
        ''' </summary>
        Protected m_textChanging As Boolean

        Protected m_textFormattingEnabled As Boolean
        Protected m_textMenu As TextContextMenuStrip
        Protected m_highlightingEnabled As Boolean

        Public Event TextFormatted(ByVal sender As ShRtfBox, ByVal newRTF As String)
        Public Event SomethingChanged()
        Public Event HighlightingEnabledChanged()

        ''' <summary>
        ''' Mouse state recorded at MouseDown; m_hasSelection notes whether a selection existed
        ''' before the click.
        ''' </summary>
        Protected m_MouseIsDown As Boolean
        Protected m_hasSelection As Boolean

        Public Sub New()
            ' Read-only blocks keyboard edits, though keys still reach the KeyDown handler below.
            Me.ReadOnly = True
            EnableAutoDragDrop = True
            AllowDrop = True
            Padding = New System.Windows.Forms.Padding(15, 8, 15, 20)
            BackColor = Color.White
            ' Starts with the SearchFormattedTextWS variant, whereas assigning Nothing to
            ' FormattedText later substitutes a plain SearchFormattedText.
            m_text = New SearchFormattedTextWS
            m_textChanging = False
            m_highlightingEnabled = True
            m_textFormattingEnabled = True
            m_textMenu = New TextContextMenuStrip(Me)
            ContextMenuStrip = m_textMenu
        End Sub

        Public Property FormattedText() As SearchFormattedText
            Get
                Return m_text
            End Get
            Set(ByVal value As SearchFormattedText)
                ' Nothing is replaced by an empty model so m_text is not left Nothing, and either
                ' way the box is redrawn at once.
                If value Is Nothing Then
                    m_text = New SearchFormattedText
                Else
                    m_text = value
                End If
                Reformat()
            End Set
        End Property

        ''' <summary>
        ''' Builds highlighted RTF from the model and raises TextFormatted with it when both
        ''' highlighting and formatting are on, otherwise takes the model's converted RTF. Both
        ''' need-flags are cleared before display so the next idle check does not redo the work.
        ''' </summary>
        Public Sub Reformat()
            Dim newRTF As String

            Try
                If m_highlightingEnabled And m_textFormattingEnabled Then
                    newRTF = m_text.GetRtf()
                    RaiseEvent TextFormatted(Me, newRTF)
                Else
                    newRTF = m_text.GetConvertedRtf()
                End If
                m_text.NeedReformat = False
                m_text.NeedResearch = False
                SetRtfText(newRTF)
            Catch uo As NullReferenceException
                Common.Diagnostics.ErrorReporting.ReportError(uo)
                m_text.Reinit()
            End Try
        End Sub

        Public Sub EditSchema()
            m_text.HlSchema.ShowDialog(False)
        End Sub
        ''' <summary>
        ''' Falls back to Schema.Default when there is no model or the model has no schema.
        ''' </summary>
        Public Function GetCurrentSchema() As Schema
            If m_text Is Nothing OrElse m_text.HlSchema Is Nothing Then Return Schema.Default
            Return m_text.HlSchema
        End Function

        ''' <summary>
        ''' Replacing Rtf resets caret and scroll, so both are captured first and restored
        ''' afterwards, and the selection collapses to the old caret index. A failure reading
        ''' SelectionStart is reported and treated as position 0.
        ''' </summary>
        Protected Sub SetRtfText(ByVal newRtfCode As String)
            Dim cursorPos As Integer
            Dim scrollPos As Integer

            m_textChanging = True
            Try
                cursorPos = SelectionStart
            Catch uo As Exception
                Common.Diagnostics.ErrorReporting.ReportError(uo)
                cursorPos = 0
            End Try
            scrollPos = GetScrollPosition()
            Rtf = newRtfCode
            SelectionStart = cursorPos
            SetScrollPosition(scrollPos)
            m_textChanging = False
        End Sub
        ''' <summary>
        ''' Same save-and-restore as SetRtfText for plain text, written through MyBase.Text so the
        ''' overriding Text setter and its reformat are bypassed.
        ''' </summary>
        Protected Shadows Sub SetText(ByVal newText As String)
            Dim cursorPos As Integer
            Dim scrollPos As Integer

            m_textChanging = True
            cursorPos = SelectionStart
            scrollPos = GetScrollPosition()
            MyBase.Text = newText
            SelectionStart = cursorPos
            SetScrollPosition(scrollPos)
            m_textChanging = False
        End Sub


        ''' <summary>
        ''' Returns the vertical scroll offset reported by EM_GETSCROLLPOS. The message's return
        ''' value in x is ignored, and any exception yields 0.
        ''' </summary>
        Public Function GetScrollPosition() As Integer
            Dim pt As POINT = New POINT
            Dim x As Integer = 0

            Try
                x = SendMessage(Me.Handle, EM_GETSCROLLPOS, New IntPtr(0), pt)
            Catch uo As Exception
                Common.Diagnostics.ErrorReporting.ReportError(uo)
                Return 0
            End Try
            Return pt.y
        End Function
        ''' <summary>
        ''' Only the vertical offset is filled in; x stays 0, so the horizontal position is set to
        ''' the left edge.
        ''' </summary>
        Public Sub SetScrollPosition(ByVal newPos As Integer)
            Dim pt As POINT = New POINT
            pt.y = newPos

            Try
                SendMessage(Me.Handle, EM_SETSCROLLPOS, New IntPtr(0), pt)
            Catch uo As Exception
                Common.Diagnostics.ErrorReporting.ReportError(uo)
            End Try
        End Sub
        ''' <summary>
        ''' Places the caret at charIdx, then scrolls so its line is at the top. Client positions of
        ''' character 0 and of the line start shift equally with scrolling, so their difference is
        ''' the line's absolute offset: with character 0 at Y -120 and the line start at Y 180, the
        ''' scroll position becomes 300.
        ''' </summary>
        Public Sub ScrollToCharIdx(ByVal charIdx As Integer)
            Dim line As Integer
            Dim lineStart As System.Drawing.Point
            Dim c As System.Drawing.Point
            Dim needScroll As Integer

            Me.SelectionStart = charIdx
            SelectionLength = 0
            line = GetLineFromCharIndex(charIdx)
            ' Rebinds charIdx to the start of its line so the offset is measured to the line's top
            ' rather than to the character.
            charIdx = GetFirstCharIndexFromLine(line)
            lineStart = GetPositionFromCharIndex(0)
            c = GetPositionFromCharIndex(charIdx)

            needScroll = c.Y - lineStart.Y
            SetScrollPosition(needScroll)
        End Sub

        Private Sub m_rtf_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
            m_MouseIsDown = True
            m_hasSelection = SelectionLength > 0
            ' Right-clicking outside the current selection selects the word under the pointer, so
            ' the context menu rebuilt on selection change reflects that word.
            If e.Button = Windows.Forms.MouseButtons.Right AndAlso Not PositionIsInSelection(e.X, e.Y) Then
                SelectWordAtPosition(e.X, e.Y)
            End If
        End Sub
        ''' <summary>
        ''' The range check is inclusive at both ends, so with selection start 10 and length 5,
        ''' character indexes 10 through 15 count as inside.
        ''' </summary>
        Protected Function PositionIsInSelection(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim charIndex As Integer

            If SelectionLength <= 0 Then Return False
            charIndex = GetCharIndexFromPosition(New System.Drawing.Point(x, y))
            If charIndex < 0 Then
                Return False
            Else
                If SelectionStart > charIndex OrElse charIndex > SelectionStart + SelectionLength Then
                    Return False
                Else
                    Return True
                End If
            End If
        End Function
        ''' <summary>
        ''' Expands left and right from the character under the pointer while IsAlphaNumChar holds,
        ''' stopping on the first non-word character on each side, or at -1 and TextLength. In "ab
        ''' cd" a click on index 4 ends with startIdx 2 and endIdx 5, which selects start 3, length
        ''' 2. A non-word character under the pointer leaves both indexes equal, so nothing is
        ''' selected.
        ''' </summary>
        Protected Sub SelectWordAtPosition(ByVal x As Integer, ByVal y As Integer)
            Dim charIndex As Integer
            Dim startIdx As Integer
            Dim endIdx As Integer

            charIndex = GetCharIndexFromPosition(New System.Drawing.Point(x, y))
            ' Index 0 and negative results return without selecting, so a click resolving to the
            ' first character selects nothing.
            If charIndex <= 0 Then Exit Sub
            startIdx = charIndex
            endIdx = charIndex
            Do While startIdx >= 0 AndAlso IsAlphaNumChar(Me.Text(startIdx))
                startIdx -= 1
            Loop

            Do While endIdx < Me.TextLength AndAlso IsAlphaNumChar(Me.Text(endIdx))
                endIdx += 1
            Loop
            If endIdx - startIdx > 0 Then
                Me.SelectionStart = startIdx + 1
                SelectionLength = endIdx - startIdx - 1
            End If
        End Sub
        ''' <summary>
        ''' Word characters are those passing Char.IsLetterOrDigit plus the listed umlauts and sharp
        ''' s; underscores, hyphens and apostrophes end a word.
        ''' </summary>
        Protected Function IsAlphaNumChar(ByVal c As Char) As Boolean
            If Char.IsLetterOrDigit(c) OrElse c = "ä" OrElse c = "ö" OrElse c = "ü" OrElse c = "Ä" OrElse c = "Ö" OrElse c = "Ü" OrElse c = "ß" Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Only KeyCode is tested, so O with or without modifiers opens a non-modal synonym import
        ''' dialog for the current schema; the read-only box does not insert the letter.
        ''' </summary>
        Private Sub m_rtf_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
            Dim schema As Schema
            Dim dlg As SynonymImportDialog
            If e.KeyCode = Windows.Forms.Keys.O Then
                schema = GetCurrentSchema()
                dlg = New SynonymImportDialog(schema, Nothing)
                dlg.Show()
            End If
        End Sub

        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                ' Nothing clears the control directly without touching the model. Any other value
                ' goes into the model and is shown through Reformat, so the getter returns the
                ' displayed plain text, not necessarily the model's.
                If value Is Nothing Then
                    MyBase.Text = ""
                Else
                    m_text.Text = value
                    Reformat()
                End If
            End Set
        End Property
        ''' <summary>
        ''' Shows caller-supplied RTF as is. When highlighting and formatting are both on, the
        ''' resulting plain text is copied into the model, and the supplied formatting stays until a
        ''' later Reformat replaces it.
        ''' </summary>
        Public Sub SetRTF(ByVal inRTF As String)
            Me.Rtf = inRTF
            If m_highlightingEnabled And m_textFormattingEnabled Then
                m_text.Text = MyBase.Text
            End If
        End Sub


        Public Property TextFormattingEnabled() As Boolean
            Get
                Return m_textFormattingEnabled
            End Get
            Set(ByVal value As Boolean)
                ' True only when value differs from the current flag. Toggling alone redraws only
                ' if the model already flags a pending reformat or research.
                If value = Not m_textFormattingEnabled Then
                    m_textFormattingEnabled = value
                    ReformatIfRequired()
                End If
            End Set
        End Property
        Public Overridable Property HighlightingEnabled() As Boolean
            Get
                Return m_highlightingEnabled
            End Get
            Set(ByVal value As Boolean)
                Dim text As String
                ' Disabling strips formats and clears search results, while enabling re-runs the
                ' search. Either way the RTF is rebuilt with GetRtf and applied directly,
                ' bypassing Reformat, so the model's need-flags and TextFormatted are left
                ' untouched.
                If m_highlightingEnabled = Not value Then
                    m_highlightingEnabled = value
                    If Not m_highlightingEnabled Then
                        m_text.RemoveAllFormats()
                        m_text.ClearResults(False)
                    Else
                        m_text.Search()
                    End If
                    text = m_text.GetRtf()
                    SetRtfText(text)
                    RaiseEvent HighlightingEnabledChanged()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raises IdlePerformed for every subscribed instance, and each one queues its check on its
        ''' own UI thread.
        ''' </summary>
        Public Shared Sub PerformIdleShared()
            RaiseEvent IdlePerformed()
        End Sub

        Private Delegate Sub IdleHandler()
        ''' <summary>
        ''' BeginInvoke queues the check asynchronously on the control's thread, so the caller does
        ''' not wait. Without a handle nothing is queued.
        ''' </summary>
        Public Sub InvokeReformatIfRequired()
            If IsHandleCreated Then
                BeginInvoke(New IdleHandler(AddressOf INVOKE_PerformApplicationIdle))
            End If
        End Sub
        Public Sub INVOKE_PerformApplicationIdle()
            ReformatIfRequired()
        End Sub

        ''' <summary>
        ''' Acts only when the model flags a pending reformat or research, raising SomethingChanged
        ''' first. Reformat clears both flags, so repeated idle calls do nothing until the model
        ''' changes again.
        ''' </summary>
        Public Sub ReformatIfRequired()
            If m_text.NeedReformat OrElse m_text.NeedResearch Then
                RaiseEvent SomethingChanged()
                Reformat()
            End If
        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
            MyBase.OnMouseEnter(e)
        End Sub
        Protected Overrides Sub OnSelectionChanged(ByVal e As System.EventArgs)
            MyBase.OnSelectionChanged(e)
            ' Every selection change rebuilds the context menu for the new selection.
            SetContextMenu()
        End Sub

        ''' <summary>
        ''' Gives the menu the synonyms whose delimiters fall in the selection, the whole word
        ''' around it and the exact selected text, then builds the menu.
        ''' </summary>
        Public Sub SetContextMenu()
            Dim syns As Synonym()
            Dim word As String
            syns = GetSynonymsAtPos(SelectionStart, SelectionLength)
            m_textMenu.SetSelectedSynonyms(syns)
            word = GetWordAtIndex(SelectionStart, SelectionLength)
            m_textMenu.SetSelectedWord(word)
            m_textMenu.SetSelectedText(Me.Text.Substring(SelectionStart, SelectionLength))
            m_textMenu.CreateMenu()
        End Sub
        ''' <summary>
        ''' Collects synonyms from synonym-backed sections that end at or after posStart and have a
        ''' delimiter position within posStart..posEnd inclusive. The loop leaves at the first such
        ''' delimiter whose section starts after posEnd, so later delimiters are not examined.
        ''' Duplicates are filtered with List.Contains; Synonym does not override Equals, so this is
        ''' reference identity.
        ''' </summary>
        Protected Function GetSynonymsAtPos(ByVal posStart As Long, ByVal posLenght As Integer) As Synonym()
            Dim res As New List(Of Synonym)
            Dim delims As FormatSectionDelimiter()
            Dim posEnd As Long
            Dim synFrmt As FormatSectionFromSynonym

            delims = Me.m_text.GetDelimiter()
            posEnd = posStart + posLenght
            For Each delim As FormatSectionDelimiter In delims
                If delim.Section.End >= posStart Then
                    If posStart <= delim.Position AndAlso delim.Position <= posEnd Then
                        If TypeOf delim.Section Is FormatSectionFromSynonym Then
                            synFrmt = CType(delim.Section, FormatSectionFromSynonym)
                            If Not res.Contains(synFrmt.Synonym) Then
                                res.Add(synFrmt.Synonym)
                            End If
                        End If
                    End If
                    If delim.Section.Start > posEnd Then Exit For
                End If
            Next
            Return res.ToArray()
        End Function
        ''' <summary>
        ''' Widens start..start+len outwards to whole words with the same scans as
        ''' SelectWordAtPosition: in "hello world" with start 1 and len 2, startIdx runs to -1 and
        ''' endIdx to 5, returning "hello". Returns "" when either end reaches the text length, or
        ''' when an empty range sits on a non-word character.
        ''' </summary>
        Protected Function GetWordAtIndex(ByVal start As Integer, ByVal len As Integer) As String
            Dim startIdx As Integer
            Dim endIdx As Integer

            startIdx = start
            endIdx = start + len
            If startIdx >= Text.Length Then Return ""
            If endIdx >= Text.Length Then Return ""
            Do While startIdx >= 0 AndAlso IsAlphaNumChar(Me.Text(startIdx))
                startIdx -= 1
            Loop

            Do While endIdx < Me.TextLength AndAlso IsAlphaNumChar(Me.Text(endIdx))
                endIdx += 1
            Loop
            If endIdx - startIdx > 0 Then
                Return Me.Text.Substring(startIdx + 1, endIdx - startIdx - 1)
            Else
                Return ""
            End If
        End Function
    End Class
End Namespace
