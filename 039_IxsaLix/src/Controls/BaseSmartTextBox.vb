' Adds an autocomplete drop-down to a text box. On key-up, the fragment between the last comma,
' semicolon or line break and the caret is handed to DropDown. DropDown bumps a request counter
' and starts a worker thread, which calls GetDropDownItems. Only the newest request marshals back
' through Invoke to fill and show the list under the caret. Picking an item replaces the fragment,
' adding a leading space unless it starts a line. While the list has focus, its key events are
' turned into characters and written into the box so typing carries on.
Imports IxsaLix.Controls
Imports IxsaLix.Diagnostics
Imports IxsaLix.Tools.Text
Imports IxsaLix.Data.RTF

Namespace Controls
Public Class BaseSmartTextBox
    Inherits SipFlatTextBox


#Region "Classes"
    ''' <summary>
    ''' Signature used to marshal ShowDropDown, with the item array as its single argument, onto the
    ''' list's thread.
    ''' </summary>
    Private Delegate Sub OneParameterHandler(ByVal par1 As Object)

    ''' <summary>
    ''' One candidate entry: Text is what is listed and inserted, and Tag is copied to the
    ''' ToolStripItem and later passed to GetValidText.
    ''' </summary>
    Public Class ItemTemplate
        Implements IComparable(Of ItemTemplate)
        Public Text As String
        Public Tag As Object
        Public Sub New(ByVal s As String)
            Text = s
        End Sub
        Public Sub New(ByVal s As String, ByVal t As Object)
            Text = s
            Tag = t
        End Sub
        ''' <summary>
        ''' Orders by Text with culture-sensitive String.CompareTo; a Nothing Text on this instance
        ''' throws.
        ''' </summary>
        Public Function CompareTo(ByVal other As ItemTemplate) As Integer Implements System.IComparable(Of ItemTemplate).CompareTo
            Return Text.CompareTo(other.Text)
        End Function
    End Class

    ''' <summary>
    ''' Payload for the lookup thread: the fragment and the request number current when the lookup
    ''' was started.
    ''' </summary>
    Private Class DropDownInfo
        Public Text As String
        Public IDX As Integer
        Public Sub New(ByVal t As String, ByVal i As Integer)
            Text = t
            IDX = i
        End Sub
    End Class

#End Region

#Region "Member"
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach; filled in the constructor through
    ''' the overridable factory.
    ''' </summary>
    Protected WithEvents dropDownList As DropDownListForSmartBox = Nothing
    Private dropDownThread As Threading.Thread

    ''' <summary>
    ''' Incremented by every DropDown call; a lookup shows its result only if its number still
    ''' equals this value. For example, if requests 5 and 6 are started and 5 finishes last, 5
    ''' differs from 6 and is dropped.
    ''' </summary>
    Private dropDownThreadIdx As Integer

    Protected controlDown As Boolean = False
    ''' <summary>
    ''' Extra vertical pixels added below the caret line when the list is placed.
    ''' </summary>
    Protected dropDownOffset As Integer = 0
#End Region


    Public Sub New()
        dropDownList = CreateDropDownList()
    End Sub

    ''' <summary>
    ''' Called from the base constructor, so an override runs before the derived class's field
    ''' initializers and constructor body.
    ''' </summary>
    Protected Overridable Function CreateDropDownList() As DropDownListForSmartBox
        Return New DropDownListForSmartBox
    End Function

    ''' <summary>
    ''' Backspace while the list has focus: removes the character before the caret (nothing at
    ''' position 0). The base KeyInput ignores Back, so the call only matters to overrides.
    ''' </summary>
    Private Sub dropDownList_BackSpaceDown() Handles dropDownList.BackSpaceDown
        dropDownList.Hide()
        If SelectionStart <> 0 Then
            SelectionStart = SelectionStart - 1
            SelectionLength = 1
            SelectedText = ""
            KeyInput(Keys.Back)
        End If
    End Sub

    Private Sub dropDownList_ItemClicked(ByVal sender As Object, ByVal srcCtrl As Control, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles dropDownList.ItemClicked
        Try
            ItemClick(e.ClickedItem)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' GetStringBefore writes the fragment's start into idx1, and the span from there to the caret
    ''' is replaced. Example: "a, bo" with the caret at 5 stops at the comma (index 1), so " bo"
    ''' (2..4) becomes " " + item, giving "a, Bob".
    ''' </summary>
    Private Sub ItemClick(ByVal itm As ToolStripItem)
        If itm IsNot Nothing AndAlso itm.Text IsNot Nothing Then
            Dim idx1 As Integer = 0
            Dim idx2 As Integer = 0
            Dim sep As String = " "
            GetStringBefore(idx1)
            idx2 = SelectionStart
            SelectionStart = idx1
            SelectionLength = idx2 - SelectionStart
            If IsFirstInLine(idx1) Then
                sep = ""
            End If
            SelectedText = sep + GetValidText(itm.Text, itm.Tag)
        End If
    End Sub

    ''' <summary>
    ''' Hook to rewrite an item's text using its Tag before insertion; the base returns it
    ''' unchanged.
    ''' </summary>
    Protected Overridable Function GetValidText(ByVal inText As String, ByVal tag As Object) As String
        Return inText
    End Function

    ''' <summary>
    ''' True at the start of the text or when the preceding character is CR (13) or LF (10).
    ''' </summary>
    Private Function IsFirstInLine(ByVal pos As Integer) As Boolean
        Dim isFirst As Boolean = False
        If pos < 1 Then
            isFirst = True
        Else
            Dim c As Char = CChar(Text.Substring(pos - 1, 1))
            Dim i As Integer = Convert.ToInt32(c)
            If i = 10 Or i = 13 Then
                isFirst = True
            End If
        End If
        Return isFirst

    End Function

    ''' <summary>
    ''' Turns a key code into the text to insert and may rewrite keyCode. Letters and digits work by
    ''' casting the Keys value to a char, because those codes equal uppercase ASCII and digits.
    ''' Shift+comma becomes ";" with keyCode set to OemSemicolon, so IsStopKey still sees a stop
    ''' key.
    ''' </summary>
    Private Sub ConvertKeyInput(ByRef keyCode As Keys, ByRef keyString As String, ByVal shift As Boolean)
        Dim c As Char = Convert.ToChar(CInt(keyCode))
        If keyCode = Keys.Oemcomma Then
            If shift Then
                keyString = Convert.ToChar(";")
                keyCode = Keys.OemSemicolon
            Else
                keyString = Convert.ToChar(",")
                keyCode = Keys.Oemcomma
            End If
        ElseIf keyCode = Keys.OemSemicolon Or keyCode = Keys.Oemtilde Or keyCode = Keys.OemQuotes Then
            keyString = ""
        ElseIf keyCode = Keys.NumPad0 Then
            keyString = "0"
        ElseIf keyCode = Keys.NumPad1 Then
            keyString = "1"
        ElseIf keyCode = Keys.NumPad2 Then
            keyString = "2"
        ElseIf keyCode = Keys.NumPad3 Then
            keyString = "3"
        ElseIf keyCode = Keys.NumPad4 Then
            keyString = "4"
        ElseIf keyCode = Keys.NumPad5 Then
            keyString = "5"
        ElseIf keyCode = Keys.NumPad6 Then
            keyString = "6"
        ElseIf keyCode = Keys.NumPad7 Then
            keyString = "7"
        ElseIf keyCode = Keys.NumPad8 Then
            keyString = "8"
        ElseIf keyCode = Keys.NumPad9 Then
            keyString = "9"
        ElseIf shift Then
            keyString = Convert.ToString(c).ToUpper
            If keyString = "7" Then
                keyString = "/"
            End If
            If keyString = "8" Then
                keyString = "("
                keyCode = Keys.OemOpenBrackets
            End If
            If keyString = "9" Then
                keyString = ")"
                keyCode = Keys.OemCloseBrackets
            End If
            If keyString = "2" Then
                keyString = Chr(34)
                keyCode = Keys.OemQuotes
            End If
            If keyString = "1" Then
                keyString = "!"
            End If
        Else
            If keyCode = Keys.OemPeriod Then
                keyString = "."
            ElseIf keyCode = Keys.OemMinus Then
                keyString = "-"
            Else
                keyString = Convert.ToString(c).ToLower
            End If
        End If

    End Sub

    ''' <summary>
    ''' Raw key messages from the list for codes 186, 192 and 222 (Keys.OemSemicolon, Oemtilde,
    ''' OemQuotes) insert ü, ö or ä at the caret, then replay key-up so lookup continues.
    ''' </summary>
    Private Sub dropDownList_WndProcKeyDown(ByVal m As Message) Handles dropDownList.WndProcKeyDown
        Dim s As String = ""
        If m.WParam = New IntPtr(186) Then
            s = "ü"
        ElseIf m.WParam = New IntPtr(192) Then
            s = "ö"
        ElseIf m.WParam = New IntPtr(222) Then
            s = "ä"
        End If
        If s.Length > 0 Then
            dropDownList.Hide()
            SelectedText = s
            OnKeyUp(New Windows.Forms.KeyEventArgs(CType(CInt(m.WParam), Keys)))
        End If
    End Sub

    ''' <summary>
    ''' Key pressed while the list has focus. Ctrl state is recorded before lone modifier keys are
    ''' ignored. Comma, semicolon or space first accepts the selected item, and then the key's own
    ''' text is still written, e.g. "Bob,".
    ''' </summary>
    Private Sub dropDownList_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dropDownList.KeyDown

        ' OemQuotes is left entirely to WndProcKeyDown.
        If e.KeyCode = Keys.OemQuotes Then
            Exit Sub
        End If

        controlDown = e.Control

        If e.KeyCode = Keys.Shift Or e.KeyCode = Keys.ShiftKey Or e.KeyCode = Keys.Alt Or e.KeyCode = Keys.Control Or e.KeyCode = Keys.ControlKey Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Oemcomma Or e.KeyCode = Keys.OemSemicolon Or e.KeyCode = Keys.Space Then
            If dropDownList.Visible Then
                Dim selItm As ToolStripItem = Nothing
                ' ShowDropDown preselects item 0, so this usually finds it unless the user moved
                ' the selection.
                For Each itm As ToolStripItem In dropDownList.Items
                    If itm.Selected Then
                        selItm = itm
                        Exit For
                    End If
                Next
                If selItm IsNot Nothing Then
                    ItemClick(selItm)
                End If
            End If
        End If

        Dim keyCode As Keys = e.KeyCode
        Dim keyString As String = ""
        ConvertKeyInput(keyCode, keyString, e.Shift)

        dropDownList.Hide()
        SelectedText = keyString
        ' Replays key-up with the original code so the normal lookup runs on the new text.
        OnKeyUp(New Windows.Forms.KeyEventArgs(e.KeyCode))
    End Sub

    ''' <summary>
    ''' ConvertKeyInput is used here only for its rewritten keyCode, so shift+comma is tested as
    ''' OemSemicolon. Stop keys (comma, semicolon, Enter, Esc, arrows) start no lookup.
    ''' </summary>
    Protected Sub TextBox_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox.KeyUp
        Dim KeyCode As Keys = e.KeyCode
        Dim keyString As String = ""
        controlDown = e.Control
        ConvertKeyInput(KeyCode, keyString, e.Shift)
        If IsStopKey(KeyCode) Then
        Else
            KeyInput(KeyCode)
        End If
    End Sub

    Protected Overridable Sub KeyInput(ByVal keyCode As Keys)
        KeyInput(keyCode, False)
    End Sub

    ''' <summary>
    ''' Back never opens the list. Otherwise a non-empty fragment, or forceDrop, triggers a lookup;
    ''' forceDrop with an empty fragment passes "".
    ''' </summary>
    Protected Overridable Sub KeyInput(ByVal keyCode As Keys, ByVal forceDrop As Boolean)
        If keyCode <> Keys.Back Then
            Dim inText As String = GetStringBefore()
            If inText.Length > 0 Or forceDrop Then
                DropDown(inText)
            End If
        End If
    End Sub

    Protected Sub DropDown(ByVal inText As String)
        DropDown(inText, 0)
    End Sub

    Protected Sub DropDown(ByVal inText As String, ByVal offsetY As Integer)
        dropDownThreadIdx += 1  'immer um eins erhöhen
        Me.dropDownOffset = offsetY
        ' The list needs a window handle on this thread so the lookup thread can marshal back to it.
        If Not dropDownList.IsHandleCreated Then
            Dim h As IntPtr = dropDownList.Handle
        End If
        ' A new thread per request; earlier threads are not stopped, and their results are
        ' discarded by the counter check.
        Me.dropDownThread = New Threading.Thread(AddressOf ShowDropDownAsync)
        Me.dropDownThread.Start(New DropDownInfo(inText, dropDownThreadIdx))

    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so GetDropDownItems executes off the UI thread. Exceptions are
    ''' reported and nothing is shown.
    ''' </summary>
    Private Sub ShowDropDownAsync(ByVal i As DropDownInfo)
        Try
            Dim ddItems() As ItemTemplate = GetDropDownItems(i.Text)
            If i.IDX = dropDownThreadIdx Then
                If dropDownList.InvokeRequired Then
                    dropDownList.Invoke(New OneParameterHandler(AddressOf ShowDropDown), New Object() {ddItems})
                Else
                    ShowDropDown(ddItems)
                End If
            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    Protected Overridable Function GetDropDownItems(ByVal inText As String) As ItemTemplate()
        Return New ItemTemplate() {}
    End Function

    ''' <summary>
    ''' Shows nothing for Nothing or empty arrays. The list is placed at the caret's point plus
    ''' FontHeight plus dropDownOffset, e.g. caret y 40, font height 13, offset 0 gives y 53.
    ''' </summary>
    Protected Overridable Sub ShowDropDown(ByVal inItemList() As ItemTemplate)
        If inItemList IsNot Nothing AndAlso inItemList.Length > 0 Then
            Dim p As Point = Me.GetPositionFromCharIndex(Me.SelectionStart)
            p.Y += Me.FontHeight + dropDownOffset
            dropDownList.Items.Clear()
            For Each i As ItemTemplate In inItemList
                Dim itm As ToolStripItem = dropDownList.Items.Add(i.Text)
                itm.Tag = i.Tag
            Next

            If dropDownList.Items.Count > 0 Then
                dropDownList.Items(0).Select()
            End If
            dropDownList.Show(Me, p)
        End If
    End Sub

    ''' <summary>
    ''' Sorts in place through the shared Sorter; the array is passed ByRef so the reference may be
    ''' replaced.
    ''' </summary>
    Protected Sub SortStringList(ByRef strList() As String)
        Dim n As DateTime = DateTime.Now

        Sorter.SortStringList(strList)

        Dim dif As TimeSpan = DateTime.Now - n
    End Sub


    ''' <summary>
    ''' One case-insensitive bubble pass, swapping neighbours where Compare returns 1; returns
    ''' whether anything moved, so repeating until False sorts the array.
    ''' </summary>
    Private Function SortStringOne(ByRef strList() As String) As Boolean
        Dim chgd As Boolean = False
        Dim stemp As String = ""
        Dim x As Integer = 0
        Dim i As Integer = 0
        For i = 0 To strList.Length - 2
            x = String.Compare(strList(i), strList(i + 1), True)
            If x = 1 Then
                stemp = strList(i + 1)
                strList(i + 1) = strList(i)
                strList(i) = stemp
                chgd = True
            End If
        Next
        Return chgd
    End Function

    ''' <summary>
    ''' Scans left from the caret to the nearest stop character and returns the trimmed text after
    ''' it, with sepPos set to the untrimmed start. Example: "x;  ab" with the caret at 6 gives "ab"
    ''' and sepPos 2. With empty text, "" is returned and sepPos is untouched.
    ''' </summary>
    Protected Overridable Function GetStringBefore(Optional ByRef sepPos As Integer = 0) As String
        Dim chData() As Char = Text.ToCharArray
        Dim i As Integer = 0
        Dim retStr As String = ""

        i = 0
        i = SelectionStart - 1
        While i >= 0
            If IsStopChar(chData(i)) Then
                Exit While
            End If
            i -= 1
        End While
        If TextLength > 0 Then
            i = i + 1
            retStr = New String(chData, i, SelectionStart - i)
            sepPos = i
        End If

        Return retStr.Trim
    End Function

    ''' <summary>
    ''' Stop characters: comma (44), CR (13), LF (10), semicolon (59).
    ''' </summary>
    Protected Overridable Function IsStopChar(ByVal c As Char) As Boolean
        Dim isStop As Boolean = False
        Dim ic As Integer = Convert.ToInt32(c)
        If ic = 44 Or ic = 13 Or ic = 10 Or ic = 59 Then
            isStop = True
        End If
        Return isStop
    End Function

    Protected Overridable Function IsStopKey(ByVal k As Keys) As Boolean
        Dim isStop As Boolean = False
        If k = Keys.Oemcomma Or k = Keys.Enter Or k = Keys.OemSemicolon Or k = Keys.Escape Or k = Keys.Up Or k = Keys.Down Or k = Keys.Right Or k = Keys.Left Then
            isStop = True
        End If
        Return isStop
    End Function

End Class
End Namespace
