' A button derived from SipSimpleButton that owns a SipContextMenu and opens it just below itself,
' first sizing every entry to the widest measured text. A click either opens the list or falls
' through to the base click, depending on the drop-down style. In split style, only the rightmost
' 16 pixels open the list. Choosing an entry goes through SelectItem, which copies the entry's
' text and image onto the button unless the text is fixed, stores the entry's Name as the key, and
' raises both selection events. Mouse movement tracks whether the pointer is over that arrow strip
' and repaints only when this changes.
Imports Common.Drawing
Imports System.Drawing
Imports System.Windows.Forms
Imports Common.Forms
Imports Common.Controls
Imports Common.Extensions

Namespace Controls
Public Class SipDropDownButton
    Inherits SipSimpleButton

#Region " Compontents "

    ''' <summary>
    ''' Raised by SelectItem together with ItemSelectedS, and only when doRaiseEvent is True.
    ''' </summary>
    Public Event ItemSelected(ByVal sender As Object, ByVal key As Integer)
    Public Event ItemSelectedS(ByVal sender As Object, ByVal key As String)
    ''' <summary>
    ''' Forwarded unchanged from the menu's own CheckClicked event.
    ''' </summary>
    Public Event CheckClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)

    Protected WithEvents dropDownList As SipContextMenu = New SipContextMenu

#End Region



#Region " Declarations "

    ''' <summary>
    ''' Height applied to every non-separator entry by ShowDropDownList; a change shows only the
    ''' next time the list opens.
    ''' </summary>
    Protected meItemHeight As Integer = 20
    ''' <summary>
    ''' When True, selecting or clearing leaves the button's Text and Image alone, but meKey and
    ''' both events still update.
    ''' </summary>
    Protected meFixedText As Boolean = False
    Protected meShowArrow As Boolean = False
    ''' <summary>
    ''' True while the pointer is right of Width - 16. MouseMove sets it, MouseLeave clears it, and
    ''' PaintButton reads it.
    ''' </summary>
    Protected mouseOverArrow As Boolean = False
    ''' <summary>
    ''' Name of the last selected entry; selecting Nothing does not clear it.
    ''' </summary>
    Protected meKey As String = ""
    Protected meDropDownStyle As SipDropDownButtonStyle = SipDropDownButtonStyle.DropDownButton

    Public Enum SipDropDownButtonStyle
        DropDownButton = 1
        SplitButton = 2
    End Enum

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        ButtonStyle = SipSimpleButtonStyle.normal
        Me.MinimumSize = New Size(20, 20)
        ' AutoSize is off so the width and height that ShowDropDownList assigns are kept; both
        ' margins start off, so GetMaxItemWidth adds no margin padding by default.
        dropDownList.AutoSize = False
        dropDownList.ShowCheckMargin = False
        dropDownList.ShowImageMargin = False
    End Sub

#End Region

#Region "Properties"
    Public ReadOnly Property SpecificItemCheckStyle() As Dictionary(Of System.Windows.Forms.ToolStripItem, SipContextMenu.CheckType)
        Get
            Return dropDownList.SpecificItemCheckStyle
        End Get
    End Property


    Public Property ItemHeight() As Integer
        Get
            Return meItemHeight
        End Get
        Set(ByVal Value As Integer)
            meItemHeight = Value
        End Set
    End Property

    Public Property DropDownStyle() As SipDropDownButtonStyle
        Get
            Return meDropDownStyle
        End Get
        Set(ByVal Value As SipDropDownButtonStyle)
            ' Repaints at once through a temporary Graphics instead of invalidating the control.
            meDropDownStyle = Value
            Using g As Graphics = Me.CreateGraphics
                PaintButton(g)
            End Using
        End Set
    End Property

    Public Property CheckStyle() As SipContextMenu.CheckType
        Get
            Return dropDownList.CheckStyle
        End Get
        Set(ByVal value As SipContextMenu.CheckType)
            dropDownList.CheckStyle = value
        End Set
    End Property


#End Region

#Region " Public Methods "
    Public Sub CloseDropDown()
        Try
            ' Errors are reported and swallowed, not thrown to the caller.
            If dropDownList.Visible Then dropDownList.Hide()
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Not calling the base means this control never raises DoubleClick; each click still reaches
    ''' OnClick.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
        'Do nothing.
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        ' A click inside the check rectangle of a check or toggle button only flips Checked; it
        ' neither opens the list nor runs the base click.
        If IsCheckClick() Then
            If Me.Checked Then
                Checked = False
            Else
                Checked = True
            End If
            Exit Sub
        End If
        ' Position is taken from the cursor at click time, because the event args carry no
        ' coordinates.
        Dim clickP As Point = Cursor.Position
        Dim localP As Point = Me.PointToClient(clickP)
        ' DropDownButton opens the list on any click when entries exist; with none it acts as a
        ' plain button.
        If meDropDownStyle = SipDropDownButtonStyle.DropDownButton Then
            If Me.Items.Count > 0 Then
                ShowDropDownList()
                Exit Sub
            Else
                MyBase.OnClick(e)
            End If
        Else
            ' Split example: with Width 100, clicks at X 85 to 99 open the list and X 84 or less
            ' run the base click.
            If localP.X > Me.Width - 16 Then
                ShowDropDownList()
            Else
                MyBase.OnClick(e)
            End If
        End If
    End Sub

    Private Function IsCheckClick() As Boolean
        Dim retVal As Boolean = False
        Try
            If Me.ButtonStyle = SipSimpleButtonStyle.[check] Or Me.ButtonStyle = SipSimpleButtonStyle.toggle Then
                ' An empty rectangle means no check box has been laid out, so the click is never a
                ' check click.
                If Not Me.meCheckRectangle.Equals(Rectangle.Empty) Then
                    Dim clickP As Point = Cursor.Position
                    Dim localP As Point = Me.PointToClient(clickP)
                    ' Both edges are inclusive: a rectangle at Left 4, Width 10 accepts X from 4
                    ' through 14.
                    If (localP.X >= Me.meCheckRectangle.Left And localP.X <= Me.meCheckRectangle.Left + Me.meCheckRectangle.Width) _
                        AndAlso (localP.Y >= Me.meCheckRectangle.Top And localP.Y <= Me.meCheckRectangle.Top + Me.meCheckRectangle.Height) Then
                        retVal = True
                    End If
                End If
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retVal = False
        End Try
        Return retVal
    End Function

    Public Sub PerformDropDown()
        ShowDropDownList()
    End Sub
#End Region

#Region "Protected Methods"
    Protected Sub ShowDropDownList()
        ' Starting from the button's width keeps the list at least as wide as the button. Example:
        ' a button 80 wide with entries measuring 60 and 120 gives all entries a width of 120.
        Dim maxWidth As Integer = Me.Width
        Dim tempW As Integer = 0
        Dim itm As ToolStripItem
        ' Reset before summing so that repeated openings do not keep growing the height.
        dropDownList.Height = 0
        For Each itm In dropDownList.Items
            tempW = GetMaxItemWidth(itm)
            If tempW > maxWidth Then
                maxWidth = tempW
            End If
        Next
        For Each itm In dropDownList.Items
            ' AutoSize off makes the assigned Height and Width stick; separators keep their own
            ' height.
            itm.AutoSize = False
            If Not TypeOf (itm) Is System.Windows.Forms.ToolStripSeparator Then
                itm.Height = meItemHeight
            End If
            itm.Width = maxWidth
            dropDownList.Height += itm.Height
        Next
        dropDownList.Width = maxWidth
        ' Three 20-pixel entries give 60 + 4 = 64. The list opens at the button's bottom-left
        ' corner in screen coordinates.
        dropDownList.Height += 4
        dropDownList.Show(Me.PointToScreen(New Point(0, Me.Height)))
    End Sub

    Protected Function GetMaxItemWidth(ByVal itm As ToolStripItem) As Integer
        ' Entries with no text return 0 and so never widen the list.
        If itm.Text Is Nothing Then Return 0
        ' Width is 17 plus 25 for each enabled margin plus the text width; text 50 wide with both
        ' margins gives 17 + 25 + 25 + 50 = 117.
        Dim pad As Integer = 17
        Dim size As New SizeF(10000, 40)
        Dim result As SizeF
        ' Measures with the owner's Graphics, so the entry must already belong to a ToolStrip.
        ' NoWrap in a 10000-wide box keeps the text on one line.
        Using g As Graphics = itm.Owner.CreateGraphics(), sf As New StringFormat(StringFormatFlags.NoWrap)
            result = g.MeasureString(itm.Text, itm.Font, size, sf, _
                    itm.Text.Length, 1)
        End Using
        If ShowImage Then pad += 25
        If ShowCheck Then pad += 25
        ' The Single width is added to an Integer, so the sum is rounded to a whole number.
        pad += result.Width
        Return pad
    End Function

#End Region

#Region "Public Methods"
    Public Property ShowImage() As Boolean
        Get
            Return dropDownList.ShowImageMargin
        End Get
        Set(ByVal Value As Boolean)
            ' Also decides whether SelectItem copies an entry's image to the button, and adds 25
            ' to every measured width.
            dropDownList.ShowImageMargin = Value
            Using g As Graphics = Me.CreateGraphics
                PaintButton(g)
            End Using
        End Set
    End Property

    Public Property ShowCheck() As Boolean
        Get
            Return dropDownList.ShowCheckMargin
        End Get
        Set(ByVal Value As Boolean)
            dropDownList.ShowCheckMargin = Value
            Using g As Graphics = Me.CreateGraphics
                PaintButton(g)
            End Using
        End Set
    End Property


    Public Property FixedText() As Boolean
        Get
            Return meFixedText
        End Get
        Set(ByVal Value As Boolean)
            meFixedText = Value
        End Set
    End Property

    Public Property ShowArrow() As Boolean
        Get
            Return meShowArrow
        End Get
        Set(ByVal Value As Boolean)
            meShowArrow = Value
            Using g As Graphics = Me.CreateGraphics
                PaintButton(g)
            End Using
        End Set
    End Property

    ''' <summary>
    ''' Appends a SipMenuTrackItem to the list and returns it typed as ToolStripMenuItem.
    ''' </summary>
    Public Function AddTrackItem() As ToolStripMenuItem
        Dim newTrackItem As New SipMenuTrackItem
        dropDownList.Items.Add(newTrackItem)
        Return newTrackItem
    End Function

    Public ReadOnly Property Items() As ToolStripItemCollection
        Get
            Return dropDownList.Items
        End Get
    End Property


    Public Property SelectedItem() As String
        Get
            ' Returns the button's Text, which under FixedText need not match any entry.
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            ' Clearing changes the Text only; no event is raised and meKey stays as it was.
            If Value Is Nothing Then
                If Not meFixedText Then Me.Text = ""
                Exit Property
            End If
            Dim itm As ToolStripItem
            For Each itm In dropDownList.Items
                ' Matches Text without regard to case or surrounding spaces. The first match wins,
                ' and no match leaves everything unchanged.
                If itm.Text.ToLower.Trim.Equals(Value.ToString.Trim.ToLower) Then
                    SelectItem(itm)
                    Exit Property
                End If
            Next
            Exit Property
        End Set
    End Property

    Public Property SelectedKey() As String
        Get
            Return meKey
        End Get
        Set(ByVal Value As String)
            ' Like SelectedItem, but it matches Name, and clearing also removes the Image.
            If Value Is Nothing Then
                If Not meFixedText Then
                    Me.Text = ""
                    Image = Nothing
                End If
                Exit Property
            End If
            Dim itm As ToolStripItem
            For Each itm In dropDownList.Items
                If itm.Name.ToLower.Trim.Equals(Value.ToString.Trim.ToLower) Then
                    SelectItem(itm)
                    Exit Property
                End If
            Next
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' ContainsKey compares Names the way SelectedKey does; HasItem below compares Text the way
    ''' SelectedItem does.
    ''' </summary>
    Public Function ContainsKey(ByVal inKey As String) As Boolean
        Dim itm As ToolStripItem
        For Each itm In dropDownList.Items
            If itm.Name.ToLower.Trim.Equals(inKey.ToString.Trim.ToLower) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub RemoveItem(ByVal val As String)
        Dim itm As ToolStripItem
        For Each itm In dropDownList.Items
            If itm.Text.ToLower.Trim.Equals(val.ToString.Trim.ToLower) Then
                ' Leaving right after Remove stops the For Each from going on over a changed
                ' collection; only the first match is removed.
                dropDownList.Items.Remove(itm)
                Exit Sub
            End If
        Next
    End Sub

    Public Function HasItem(ByVal val As String) As Boolean
        Dim itm As ToolStripItem
        For Each itm In dropDownList.Items
            If itm.Text.ToLower.Trim.Equals(val.ToString.Trim.ToLower) Then
                Return True
            End If
        Next
        Return False
    End Function

#End Region


    Private Sub dropDownList_CheckClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles dropDownList.CheckClicked
        RaiseEvent CheckClicked(sender, e)
    End Sub

    Private Sub dropDownList_ItemClicked(sender As Object, srcCtrl As System.Windows.Forms.Control, e As ToolStripItemClickedEventArgs) Handles dropDownList.ItemClicked
        ' Picking an entry in the list always raises both selection events.
        SelectItem(e.ClickedItem)
    End Sub

    Public Sub SelectItem(ByVal itm As ToolStripItem)
        ' Convenience overload that always raises the events.
        SelectItem(itm, True)
    End Sub

    Public Sub SelectItem(ByVal itm As ToolStripItem, ByVal doRaiseEvent As Boolean)
        ' Stays -1 for Nothing or a name that is not an Int32, and ItemSelected receives that -1.
        Dim itmKey As Long = -1
        Try
            If itm Is Nothing Then
                If Not meFixedText Then Image = Nothing
                If Not meFixedText Then Me.Text = ""
            Else
                ' The image is copied only while the image margin is shown; otherwise it is
                ' cleared.
                If dropDownList.ShowImageMargin Then
                    If Not meFixedText Then Image = itm.Image
                Else
                    If Not meFixedText Then Image = Nothing
                End If
                If Not meFixedText Then Me.Text = itm.Text
                ' A name that does not parse as an Int32, such as a fraction or a number beyond
                ' Int32, leaves the key at -1 while meKey and both events still follow.
                Dim intKey As Integer
                If Integer.TryParse(itm.Name, intKey) Then itmKey = intKey
                meKey = itm.Name
            End If
            ' Also raised for Nothing, so ItemSelected gets -1 and ItemSelectedS gets an empty
            ' string. Exceptions from handlers are reported and swallowed.
            If doRaiseEvent Then
                RaiseEvent ItemSelected(Me, itmKey)
                RaiseEvent ItemSelectedS(Me, If(itm Is Nothing, "", itm.Name))
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Draws the base button, then the arrow. Example: Width 100, Height 24 gives a triangle at
    ''' (88,10), (95,10), (91,14). The split divider lines at X 84 and 83 appear only in split style
    ''' while the pointer is over the arrow.
    ''' </summary>
    <DebuggerStepThrough()> _
    Protected Overrides Sub PaintButton(ByVal g As System.Drawing.Graphics, Optional ByVal calledFromPaint As Boolean = False)
        Try
            If g Is Nothing Then Exit Sub
            MyBase.PaintButton(g)
            Dim xL As Integer = Me.Width - 12
            Dim yL As Integer = Me.Height / 2 - 2
            Dim bullet As Point() = New Point(2) {}
            bullet(0) = New Point(xL, yL)
            bullet(1) = New Point(xL + 7, yL)
            bullet(2) = New Point(xL + 3, yL + 4)
            If meShowArrow Then
                g.FillPolygon(Brushes.Black, bullet)
                If mouseOverArrow And Me.DropDownStyle = SipDropDownButtonStyle.SplitButton Then
                    Using darkPen As New Pen(Color.FromArgb(132, 163, 187)), lightPen As New Pen(Color.FromArgb(170, 206, 225))
                        g.DrawLine(darkPen, Me.Width - 16, 1, Me.Width - 16, Me.Height - 2)
                        g.DrawLine(lightPen, Me.Width - 17, 1, Me.Width - 17, Me.Height - 2)
                    End Using
                End If
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Always repaints so that the divider highlight disappears.
    ''' </summary>
    Private Sub SipDropDownButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        mouseOverArrow = False
        Using g As Graphics = Me.CreateGraphics
            PaintButton(g)
        End Using
    End Sub

    ''' <summary>
    ''' Repaints only when the pointer crosses X = Width - 16. With Width 100, moving from X 80 to
    ''' 90 repaints once, and further moves to the right repaint nothing.
    ''' </summary>
    Private Sub SipDropDownButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Dim repaint As Boolean = False
        If e.X > Me.Width - 16 Then
            If Not mouseOverArrow Then
                repaint = True
            End If
            mouseOverArrow = True
        Else
            If mouseOverArrow Then
                repaint = True
            End If
            mouseOverArrow = False
        End If
        If repaint Then
            Using g As Graphics = GetGraphicsObject()
                PaintButton(g)
            End Using
        End If

    End Sub

End Class
End Namespace
