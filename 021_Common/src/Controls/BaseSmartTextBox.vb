' Offers completions for the token before the caret, which is the text back to the nearest comma,
' semicolon or line break. Each KeyUp other than a stop key reads that token and starts a worker
' thread that asks the overridable GetDropDownItems for matches. A shared counter lets only the
' newest result reach ShowDropDown on the UI thread. Keys typed while the list has focus are
' turned back into text in the box. A click, comma, semicolon or space on an item replaces the
' token with the item's text through ItemClick.
Imports System.Windows.Forms

Imports Common.Controls
Imports Common.Diagnostics

Namespace Controls

''' <summary>
''' TextBox with smart DropDown-Assistance 
''' </summary>
''' <remarks>
''' </remarks>
Public Class BaseSmartTextBox
    Inherits SipFlatTextBox

    ''' <summary>
    ''' Built by CreateDropDownList; its events feed keys typed in the list back into this box.
    ''' </summary>
    Protected WithEvents dropDownList As DropDownListForSmartBox = Nothing

#Region "Inits"
    Public Sub New()
        MyBase.New()
        dropDownList = Me.CreateDropDownList

    End Sub

    ''' <summary>
    ''' Called from the constructor, so an override runs before the derived class's constructor body
    ''' and field initializers.
    ''' </summary>
    Protected Overridable Function CreateDropDownList() As DropDownListForSmartBox
        Return New DropDownListForSmartBox
    End Function

#End Region


#Region "DropDown-Events"


    ''' <summary>
    ''' Deletes the character before the caret, unless the caret is at 0. The base KeyInput ignores
    ''' Keys.Back, so only an override reacts to the last call.
    ''' </summary>
    Private Sub dropDownList_BackSpaceDown() Handles dropDownList.BackSpaceDown
        dropDownList.Hide()

        If MyBase.SelectionStart = 0 Then Exit Sub
        MyBase.SelectionStart -= 1
        MyBase.SelectionLength = 1
        MyBase.SelectedText = ""

        KeyInput(Keys.Back)
    End Sub
    Private Sub dropDownList_ItemClicked(ByVal sender As System.Object, ByVal srcCtrl As System.Windows.Forms.Control, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles dropDownList.ItemClicked
        Try
            ItemClick(e.ClickedItem)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Set Text from DropDown - Assistance
    ''' </summary>
    ''' <param name="itm"></param>
    ''' <remarks></remarks>
    Private Sub ItemClick(ByVal itm As ToolStripItem)
        ' Example: with Text "a, b" and the caret at 4, GetStringBefore sets insertStartPos to 2,
        ' the space after the comma, so " b" is replaced by " " plus the item, giving "a, banana".
        If (itm Is Nothing OrElse itm.Text Is Nothing) Then Exit Sub

        Dim insertStartPos As Integer = 0
        Dim insertEndPos As Integer = 0

        Dim separator As String = " "

        'Set SelectionStart & Length
        GetStringBefore(insertStartPos)
        insertEndPos = MyBase.SelectionStart


        MyBase.SelectionStart = insertStartPos
        MyBase.SelectionLength = insertEndPos - MyBase.SelectionStart

        ' No leading space is added at the start of the text or right after a CR or LF.
        If IsFirstInLine(insertStartPos) Then separator = ""


        MyBase.SelectedText = separator & Me.GetValidText(itm.Text, itm.Tag)
    End Sub
    ''' <summary>
    ''' trunc invalid User-Input
    ''' </summary>
    ''' <param name="inText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function GetValidText(ByVal inText As String, ByVal tag As Object) As String
        ' tag is the chosen item's Tag; the base returns inText unchanged.
        Return inText
    End Function
    Private Function IsFirstInLine(ByVal pos As Integer) As Boolean
        Dim w As Boolean = False

        If pos < 1 Then
            w = True
        Else
            Dim checkChar As Integer = Convert.ToInt32(CChar(Me.Text.Substring(pos - 1, 1)))

            If checkChar = 10 Or checkChar = 13 Then w = True
        End If

        Return w
    End Function
    ''' <summary>
    ''' Gives the text a key types. keyCode is ByRef and may be remapped, which changes what
    ''' IsStopKey later sees: Shift+comma, for example, becomes OemSemicolon and types ";".
    ''' OemSemicolon, Oemtilde and OemQuotes type nothing here; their codes 186, 192 and 222 become
    ''' umlauts in dropDownList_WndProcKeyDown.
    ''' </summary>
    Private Sub ConvertKeyInput(ByRef keyCode As Keys, ByRef keyString As String, ByVal shift As Boolean)
        Dim enteredChar = Convert.ToChar(keyCode)

        If keyCode = Keys.Oemcomma Then
            If shift Then
                keyString = Convert.ToChar(";")
                keyCode = Keys.OemSemicolon
            Else
                keyString = Convert.ToChar(",")
                keyCode = Keys.Oemcomma
            End If

            Exit Sub
        ElseIf keyCode = Keys.OemSemicolon Or keyCode = Keys.Oemtilde Or keyCode = Keys.OemQuotes Then
            keyString = ""
            Exit Sub

        ElseIf keyCode = Keys.NumPad0 Then
            keyString = "0"
            Exit Sub
        ElseIf keyCode = Keys.NumPad1 Then
            keyString = "1"
            Exit Sub
        ElseIf keyCode = Keys.NumPad2 Then
            keyString = "2"
            Exit Sub
        ElseIf keyCode = Keys.NumPad3 Then
            keyString = "3"
            Exit Sub
        ElseIf keyCode = Keys.NumPad4 Then
            keyString = "4"
            Exit Sub
        ElseIf keyCode = Keys.NumPad5 Then
            keyString = "5"
            Exit Sub
        ElseIf keyCode = Keys.NumPad6 Then
            keyString = "6"
            Exit Sub
        ElseIf keyCode = Keys.NumPad7 Then
            keyString = "7"
            Exit Sub
        ElseIf keyCode = Keys.NumPad8 Then
            keyString = "8"
            Exit Sub
        ElseIf keyCode = Keys.NumPad9 Then
            keyString = "9"
            Exit Sub
        End If

        ' Letter keys give the character of their code, so Keys.A (65) types "a", or "A" with
        ' Shift. Shifted digits other than 1, 2, 7, 8 and 9 stay digits.
        If shift Then
            keyString = Convert.ToString(enteredChar).ToUpper

            If keyString = "7" Then
                keyString = "/"
            ElseIf keyString = "8" Then
                keyString = "("
                keyCode = Keys.OemOpenBrackets
            ElseIf keyString = "9" Then
                keyString = ")"
                keyCode = Keys.OemCloseBrackets

            ElseIf keyString = "2" Then
                keyString = Chr(34)
                keyCode = Keys.OemQuotes
            ElseIf keyString = "1" Then
                keyString = "!"
            End If

        ElseIf keyCode = Keys.OemPeriod Then
            keyString = "."
        ElseIf keyCode = Keys.OemMinus Then
            keyString = "-"
        Else
            keyString = Convert.ToString(enteredChar).ToLower
        End If
    End Sub
#End Region
    

#Region "Basic-Events"
    ''' <summary>
    ''' Raw key messages reaching the list insert ü, ö or ä at the caret, then rerun this box's
    ''' KeyUp handling with that key.
    ''' </summary>
    Private Sub dropDownList_WndProcKeyDown(ByVal m As System.Windows.Forms.Message) Handles dropDownList.WndProcKeyDown
        Dim txt As String = ""

        If m.WParam = CType(186, System.IntPtr) Then
            txt = "ü"
        ElseIf m.WParam = CType(192, System.IntPtr) Then
            txt = "ö"
        ElseIf m.WParam = CType(222, System.IntPtr) Then
            txt = "ä"
        End If

        If txt.Length > 0 Then
            dropDownList.Hide()
            MyBase.SelectedText = txt

            Me.OnKeyUp(New KeyEventArgs(CType(m.WParam, System.Windows.Forms.Keys)))
        End If
    End Sub
    Private Sub dropDownList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dropDownList.KeyDown
        If e.KeyCode = Keys.OemQuotes Then Exit Sub


        controlDown = e.Control




        If e.KeyCode = Keys.Shift Or
            e.KeyCode = Keys.ShiftKey Or
            e.KeyCode = Keys.Alt Or
            e.KeyCode = Keys.Control Or
            e.KeyCode = Keys.ControlKey Then Exit Sub



        ' ShowDropDown highlights the first item, so comma, semicolon or space accepts it; the
        ' key's own character is still typed after the item.
        If (e.KeyCode = Keys.Oemcomma Or
            e.KeyCode = Keys.OemSemicolon Or
            e.KeyCode = Keys.Space) AndAlso
            dropDownList.Visible Then
            Dim lstItm As ToolStripItem = Nothing
            For Each itm As ToolStripItem In dropDownList.Items
                If itm.Selected Then
                    lstItm = itm
                    Exit For
                End If
            Next

            If Not lstItm Is Nothing Then
                ItemClick(lstItm)
            End If

        End If


        Dim k As Keys = e.KeyCode
        Dim txt As String = ""

        ConvertKeyInput(k, txt, e.Shift)

        dropDownList.Hide()
        MyBase.SelectedText = txt


        ' The new KeyEventArgs holds only the key code, so TextBox_KeyUp reads Shift and Control
        ' as false. Comma and semicolon stop there; other keys refresh the list.
        Me.OnKeyUp(New KeyEventArgs(e.KeyCode))

    End Sub
    Protected Sub TextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Dim k As Keys = e.KeyCode
        controlDown = e.Control

        Dim txt As String = ""

        ConvertKeyInput(k, txt, e.Shift)
        ' Stop keys end here, so separators, Enter, Escape and the arrow keys never open the list.
        If IsStopKey(k) Then Exit Sub
        KeyInput(k)

 
    End Sub
#End Region

#Region "DropDown"

    Protected controlDown As Boolean = False

    Protected Overridable Sub KeyInput(ByVal keyCode As Keys)
        KeyInput(keyCode, False)
    End Sub
    ''' <summary>
    ''' Backspace never opens the list. Otherwise the trimmed token goes to DropDown when it is
    ''' non-empty, or always when forceDrop is True.
    ''' </summary>
    Protected Overridable Sub KeyInput(ByVal keyCode As Keys, ByVal forceDrop As Boolean)
        If keyCode = Keys.Back Then Exit Sub


        Dim txt As String = Me.GetStringBefore

        If txt.Length > 0 Or forceDrop Then
            DropDown(txt)
        End If
    End Sub


    Private dropDownThread As Threading.Thread
    ''' <summary>
    ''' Each DropDown call bumps this value; a worker shows its items only if its number is still
    ''' the latest.
    ''' </summary>
    Private dropDownThreadIdx As Integer

    Private Class DropDownInfo
        Public Text As String
        Public IDX As Integer

        Public Sub New(ByVal t As String, ByVal i As Integer)
            Me.Text = t
            Me.IDX = i
        End Sub
    End Class

    Protected dropDownOffset As Integer = 0

    Protected Sub DropDown(ByVal inText As String)
        DropDown(inText, 0)
    End Sub
    ''' <summary>
    ''' Example: typing "b" then "a" starts workers 1 and 2. If worker 1 finishes after the counter
    ''' has reached 2, its items are dropped.
    ''' </summary>
    Protected Sub DropDown(ByVal inText As String, ByVal offsetY As Integer)
        dropDownThreadIdx += 1
        dropDownOffset = offsetY
        dropDownThread = New Threading.Thread(AddressOf ShowDropDownAsync)
        dropDownThread.Start(New DropDownInfo(inText, dropDownThreadIdx))
    End Sub
    ''' <summary>
    ''' GetDropDownItems, and so any override, runs on this worker thread; only the display is
    ''' marshalled to the UI thread with Invoke. Errors are reported, not shown.
    ''' </summary>
    Private Sub ShowDropDownAsync(ByVal i As DropDownInfo)
        Try
            Dim dropDownArg As ItemTemplate() = GetDropDownItems(i.Text)
            If i.IDX = dropDownThreadIdx Then
                If Me.InvokeRequired Then
                    Me.Invoke(New OneParameterHandler(AddressOf ShowDropDown), New Object() {dropDownArg})
                Else
                    ShowDropDown(dropDownArg)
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
    ''' A Nothing or empty array changes nothing. The list opens one font height plus dropDownOffset
    ''' below the caret's character position.
    ''' </summary>
    Protected Overridable Shadows Sub ShowDropDown(ByVal inItemList As ItemTemplate())
        If Not (inItemList Is Nothing OrElse inItemList.Length = 0) Then
            Dim toPoint As Point = Me.GetPositionFromCharIndex(MyBase.SelectionStart)
            toPoint.Y += Me.FontHeight + dropDownOffset

            'Refill List
            dropDownList.Items.Clear()

            For Each f In inItemList
                dropDownList.Items.Add(f.Text).Tag = f.Tag
            Next
            If dropDownList.Items.Count > 0 Then dropDownList.Items.Item(0).Select()

            dropDownList.Show(Me, toPoint)
        End If
    End Sub
    Protected Sub SortStringList(ByRef strList As String())
        Dim st As DateTime = DateTime.Now

        Tools.Text.Sorter.SortStringList(strList)

        Dim op As TimeSpan = DateTime.Now - st
    End Sub
    ''' <summary>
    ''' Makes one case-insensitive bubble-sort pass and returns True if any pair was swapped;
    ''' repeating until it returns False sorts the array. Example: {"b", "A", "c"} becomes {"A",
    ''' "b", "c"} and returns True.
    ''' </summary>
    Private Function SortStringOne(ByRef strList As String()) As Boolean
        Dim w As Boolean = False
        Dim temp As String = ""

        Dim w2 As Integer = 0
        For w2 = 0 To strList.Length - 2
            If String.Compare(strList(w2), strList(w2 + 1), True) = 1 Then
                temp = strList(w2 + 1)
                strList(w2 + 1) = strList(w2)
                strList(w2) = temp

                w = True
            End If
        Next

        Return w
    End Function

    ''' <summary>
    ''' Text is shown and inserted; Tag is copied to the menu item and handed to GetValidText.
    ''' </summary>
    Public Class ItemTemplate
        Implements IComparable(Of ItemTemplate)
        Public Text As String
        Public Tag As Object

        Public Sub New(ByVal s As String)
            Me.Text = s
        End Sub
        Public Sub New(ByVal s As String, ByVal t As Object)
            Me.Text = s
            Me.Tag = t
        End Sub


        Public Function CompareTo(ByVal other As ItemTemplate) As Integer Implements IComparable(Of ItemTemplate).CompareTo
            Return Me.Text.CompareTo(other.Text)
        End Function
    End Class

    Private Delegate Sub OneParameterHandler(ByVal par1 As Object)

#End Region

#Region "Textbox behaviors"
    ''' <summary>
    ''' Scans back from the caret to the nearest stop character. After the loop, i is that
    ''' character's index, or -1 if there is none, so i + 1 starts the token. Example: "apple,ba"
    ''' with the caret at 8 stops at index 5 and returns "ba" with sepPos 6. Empty text returns ""
    ''' and leaves sepPos unchanged.
    ''' </summary>
    Protected Overridable Function GetStringBefore(Optional ByRef sepPos As Integer = 0) As String
        Dim wSplit() As Char = Me.Text.ToCharArray
        Dim w As String = ""
        Dim i As Integer = 0

        For i = SelectionStart - 1 To 0 Step -1
            If IsStopChar(wSplit(i)) Then Exit For
        Next

        If Me.TextLength > 0 Then
            i += 1
            w = New String(wSplit, i, SelectionStart - i)
            sepPos = i
        End If

        Return w.Trim()
    End Function
    ''' <summary>
    ''' Comma (44), CR (13), LF (10) and semicolon (59) separate tokens.
    ''' </summary>
    Protected Overridable Function IsStopChar(ByVal c As Char) As Boolean
        Dim w As Boolean = False
        Dim a As Integer = Convert.ToInt32(c)

        If a = 44 Or a = 13 Or a = 10 Or a = 59 Then w = True

        Return w
    End Function
    Protected Overridable Function IsStopKey(ByVal k As Keys) As Boolean
        Dim w As Boolean = False

        If k = Keys.Oemcomma Or k = Keys.Enter Or k = Keys.OemSemicolon Or k = Keys.Escape Or _
            k = Keys.Up Or k = Keys.Down Or k = Keys.Right Or k = Keys.Left Then
            w = True
        End If

        Return w
    End Function
#End Region
End Class
End Namespace
