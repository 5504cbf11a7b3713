Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Controls
''' <summary>
''' A RichTextBox in a flat frame: a one-pixel border in BorderColor, a white margin of
''' TextBoxWhiteBorder pixels and, for ScrollBars Vertical or Both, the marker scroll bar
''' SipFlatTextBoxScrollBar instead of the text box's own bar. Text parts can be registered as
''' links (Links); a click on one raises SipLinkClicked.
''' </summary>
''' <remarks>
''' Positions and scroll values are in pixels of the whole text, 0 at its top.
''' </remarks>
Public Class SipFlatTextBox
    Inherits UserControl

#Region "Classes"
    ''' <summary>
    ''' Vertical and Both use the marker scroll bar (Both also allows the text box's horizontal
    ''' bar); ScrollBar_Vertical and SimpleScrollBarVertical use the text box's own vertical bar.
    ''' </summary>
    Public Enum SipScrollBars
        None = 0
        Vertical = 2
        Both = 3
        ScrollBar_Vertical = 4
        SimpleScrollBarVertical = 4
    End Enum

    ''' <summary>
    ''' The link of Controls/Link.vb under the name SipFlatTextBox.Link. Links made by
    ''' ParseTextWithLinks are of this type.
    ''' </summary>
    Public Class Link
        Inherits Global.Common.Controls.Link

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(idx As Int64, txt As String)
            MyBase.New(idx, txt)
        End Sub

        Public Sub New(idx As Int64, txt As String, inUrl As String, inKey As String)
            MyBase.New(idx, txt, inUrl, inKey)
        End Sub
    End Class

    ''' <summary>
    ''' The list of Controls/LinkList.vb under the name SipFlatTextBox.LinkList.
    ''' </summary>
    Public Class LinkList
        Inherits Global.Common.Controls.LinkList
    End Class

    ''' <summary>
    ''' Every place where Text occurs in the box gets a line in Color on the scroll bar.
    ''' </summary>
    Public Class AddMarker
        Public Text As String = ""
        Public Color As Color = Color.Black

        Public Sub New(ByVal inText As String, ByVal inColor As Color)
            Text = inText
            Color = inColor
        End Sub
    End Class
#End Region

#Region "Member"
    Public WithEvents TextBox As RichTextBox = New RichTextBox
    Private WithEvents mScrollBar As New SipFlatTextBoxScrollBar
    Private mTextPanel As New Panel
    Private mToolTip As New ToolTip

    Private mLinks As New LinkList
    Private mAdditionalMarker As New List(Of AddMarker)

    Private mScrollBars As SipScrollBars = SipScrollBars.Vertical
    Private mBorderColor As Color = Color.Gray
    Private mDrawBorder As Boolean = True
    Private mTextBoxWhiteBorder As Long = 3
    Private mScrollEnabled As Boolean = True
    Private mAutomatikScrollManagment As Boolean = True
    Private mAutoUpdateLinks As Boolean = True
    Private mTextChangeEventActive As Boolean = True
    Private mSimpleSearchEnabled As Boolean = False
    Private mLastSearch As String = ""

    Private mBackColorEnabled As Color = Color.White
    Private mEnabledAdv As Boolean = True
    ' Set while this control moves the text itself, so the text box's scroll events do not move
    ' the thumb back.
    Private mInternalScroll As Boolean = False
    Private mShownToolTip As String = ""

    Public Event SipLinkClicked(ByVal l As Global.Common.Controls.Link)
    Public Event LinkClicked(ByVal sender As Object, ByVal e As LinkClickedEventArgs)
#End Region

#Region "Inits"
    Public Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.ResizeRedraw, True)

        mTextPanel.Dock = DockStyle.Fill
        mScrollBar.Dock = DockStyle.Right
        mScrollBar.Visible = False

        ' The Fill panel is added first, so the right-docked bar takes its edge first.
        Me.Controls.Add(mTextPanel)
        Me.Controls.Add(mScrollBar)

        InitTextBox(TextBox)
        Me.BackColor = Color.White
        Me.ContextMenuStrip = New StandardContextMenu(Me)
        ApplyFrame()
    End Sub

    ''' <summary>
    ''' Replaces the inner text box by a new instance of textBoxType (a RichTextBox type) showing
    ''' inText. With standardContextMenu the box gets this control's menu, otherwise it keeps its
    ''' own.
    ''' </summary>
    Public Sub Init(ByVal inText As String, ByVal textBoxType As Type, ByVal standardContextMenu As Boolean)
        Dim newBox As RichTextBox = CType(Activator.CreateInstance(textBoxType), RichTextBox)
        Dim oldBox As RichTextBox = TextBox

        newBox.Multiline = oldBox.Multiline
        newBox.DetectUrls = oldBox.DetectUrls
        newBox.HideSelection = oldBox.HideSelection

        mTextPanel.Controls.Remove(oldBox)
        TextBox = newBox
        InitTextBox(newBox)
        newBox.BackColor = Me.BackColor
        If standardContextMenu Then newBox.ContextMenuStrip = MyBase.ContextMenuStrip
        oldBox.Dispose()

        TextBox.Text = inText
    End Sub

    Private Sub InitTextBox(ByVal box As RichTextBox)
        box.BorderStyle = BorderStyle.None
        box.Dock = DockStyle.Fill
        box.Font = Me.Font
        mTextPanel.Controls.Add(box)
        ApplyScrollBars()
    End Sub
#End Region

#Region "Properties"
    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return TextBox.Text
        End Get
        Set(ByVal value As String)
            TextBox.Text = value
        End Set
    End Property

    Public Property Rtf() As String
        Get
            Return TextBox.Rtf
        End Get
        Set(ByVal value As String)
            TextBox.Rtf = value
        End Set
    End Property

    Public Property SelectedRtf() As String
        Get
            Return TextBox.SelectedRtf
        End Get
        Set(ByVal value As String)
            ' An empty value, or an RTF that holds no text, removes the selection; Mono's
            ' RichTextBox throws on both.
            If String.IsNullOrEmpty(value) Then
                TextBox.SelectedText = ""
            Else
                Try
                    TextBox.SelectedRtf = value
                Catch ex As NullReferenceException
                    ' Mono leaves its caret stale after the failed paste; selecting again mends it.
                    TextBox.Select(TextBox.SelectionStart, TextBox.SelectionLength)
                    TextBox.SelectedText = ""
                End Try
            End If
        End Set
    End Property

    Public Property SelectedText() As String
        Get
            Return TextBox.SelectedText
        End Get
        Set(ByVal value As String)
            TextBox.SelectedText = value
        End Set
    End Property

    Public Property SelectionStart() As Integer
        Get
            Return TextBox.SelectionStart
        End Get
        Set(ByVal value As Integer)
            TextBox.SelectionStart = value
        End Set
    End Property

    Public Property SelectionLength() As Integer
        Get
            Return TextBox.SelectionLength
        End Get
        Set(ByVal value As Integer)
            TextBox.SelectionLength = value
        End Set
    End Property

    Public Property SelectionColor() As Color
        Get
            Return TextBox.SelectionColor
        End Get
        Set(ByVal value As Color)
            TextBox.SelectionColor = value
        End Set
    End Property

    Public Property SelectionBackColor() As Color
        Get
            Return TextBox.SelectionBackColor
        End Get
        Set(ByVal value As Color)
            TextBox.SelectionBackColor = value
        End Set
    End Property

    Public Property SelectionFont() As Font
        Get
            Return TextBox.SelectionFont
        End Get
        Set(ByVal value As Font)
            TextBox.SelectionFont = value
        End Set
    End Property

    Public ReadOnly Property TextLength() As Integer
        Get
            Return TextBox.TextLength
        End Get
    End Property

    Public Property Multiline() As Boolean
        Get
            Return TextBox.Multiline
        End Get
        Set(ByVal value As Boolean)
            TextBox.Multiline = value
        End Set
    End Property

    Public Property [ReadOnly]() As Boolean
        Get
            Return TextBox.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            TextBox.ReadOnly = value
        End Set
    End Property

    Public Property DetectUrls() As Boolean
        Get
            Return TextBox.DetectUrls
        End Get
        Set(ByVal value As Boolean)
            TextBox.DetectUrls = value
        End Set
    End Property

    Public Property HideSelection() As Boolean
        Get
            Return TextBox.HideSelection
        End Get
        Set(ByVal value As Boolean)
            TextBox.HideSelection = value
        End Set
    End Property

    Public Property ZoomFactor() As Single
        Get
            Return TextBox.ZoomFactor
        End Get
        Set(ByVal value As Single)
            TextBox.ZoomFactor = value
        End Set
    End Property

    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value
            mTextPanel.BackColor = value
            TextBox.BackColor = value
        End Set
    End Property

    Public Overrides Property Cursor() As Cursor
        Get
            Return MyBase.Cursor
        End Get
        Set(ByVal value As Cursor)
            MyBase.Cursor = value
            TextBox.Cursor = value
        End Set
    End Property

    ''' <summary>
    ''' The menu of this control and of its text box, by default a StandardContextMenu.
    ''' </summary>
    Public Overrides Property ContextMenuStrip() As ContextMenuStrip
        Get
            Return MyBase.ContextMenuStrip
        End Get
        Set(ByVal value As ContextMenuStrip)
            MyBase.ContextMenuStrip = value
            TextBox.ContextMenuStrip = value
        End Set
    End Property

    Public Property BorderColor() As Color
        Get
            Return mBorderColor
        End Get
        Set(ByVal value As Color)
            mBorderColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property DrawBorder() As Boolean
        Get
            Return mDrawBorder
        End Get
        Set(ByVal value As Boolean)
            mDrawBorder = value
            ApplyFrame()
        End Set
    End Property

    ''' <summary>
    ''' Width in pixels of the blank margin around the text inside the border.
    ''' </summary>
    Public Property TextBoxWhiteBorder() As Long
        Get
            Return mTextBoxWhiteBorder
        End Get
        Set(ByVal value As Long)
            mTextBoxWhiteBorder = value
            ApplyFrame()
        End Set
    End Property

    Public Property ScrollBars() As SipScrollBars
        Get
            Return mScrollBars
        End Get
        Set(ByVal value As SipScrollBars)
            mScrollBars = value
            ApplyScrollBars()
        End Set
    End Property

    ''' <summary>
    ''' False keeps the text where it is: no scroll bar and no mouse-wheel scrolling.
    ''' </summary>
    Public Property ScrollEnabled() As Boolean
        Get
            Return mScrollEnabled
        End Get
        Set(ByVal value As Boolean)
            mScrollEnabled = value
            SetTrackBarVisible()
        End Set
    End Property

    ''' <summary>
    ''' True: the scroll bar follows every text change and resize by itself. False: the owner
    ''' calls SetScrollOptions, UpdateScrollbarAfterResize and UpdateScrollBarMarker.
    ''' </summary>
    Public Property AutomatikScrollManagment() As Boolean
        Get
            Return mAutomatikScrollManagment
        End Get
        Set(ByVal value As Boolean)
            mAutomatikScrollManagment = value
        End Set
    End Property

    ''' <summary>
    ''' True: the link positions are looked up again after every text change.
    ''' </summary>
    Public Property AutoUpdateLinks() As Boolean
        Get
            Return mAutoUpdateLinks
        End Get
        Set(ByVal value As Boolean)
            mAutoUpdateLinks = value
        End Set
    End Property

    ''' <summary>
    ''' False: changes of the text (also of its colours) raise no TextChanged.
    ''' </summary>
    Public Property TextChangeEventActive() As Boolean
        Get
            Return mTextChangeEventActive
        End Get
        Set(ByVal value As Boolean)
            mTextChangeEventActive = value
        End Set
    End Property

    ''' <summary>
    ''' True: Ctrl+F asks for a word and selects its next occurrence, F3 repeats the search.
    ''' </summary>
    Public Property SimpleSearchEnabled() As Boolean
        Get
            Return mSimpleSearchEnabled
        End Get
        Set(ByVal value As Boolean)
            mSimpleSearchEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Pixels between the top of the text and the top of the visible part.
    ''' </summary>
    Public Property ScrollPosition() As Integer
        Get
            If TextBox.TextLength = 0 Then Return 0
            Return Math.Max(0, -TextBox.GetPositionFromCharIndex(0).Y)
        End Get
        Set(ByVal value As Integer)
            If value <> Me.ScrollPosition Then ScrollTextTo(value)
            mScrollBar.Value = Math.Max(0, Math.Min(value, mScrollBar.Maximum))
        End Set
    End Property

    Public ReadOnly Property Links() As LinkList
        Get
            Return mLinks
        End Get
    End Property

    Public ReadOnly Property AdditionalMarker() As List(Of AddMarker)
        Get
            Return mAdditionalMarker
        End Get
    End Property
#End Region

#Region "Text"
    Public Sub SetText(ByVal inText As String)
        SetText(inText, True)
    End Sub

    ''' <summary>
    ''' Sets the text; with raiseTextChanged False no TextChanged is raised for it.
    ''' </summary>
    Public Sub SetText(ByVal inText As String, ByVal raiseTextChanged As Boolean)
        Dim active As Boolean = mTextChangeEventActive
        mTextChangeEventActive = active And raiseTextChanged
        Try
            TextBox.Text = inText
        Finally
            mTextChangeEventActive = active
        End Try
    End Sub

    ''' <summary>
    ''' Shows a text with link tags (see SipLinkParser) as RTF in this control's font size, and
    ''' replaces Links by its links, placed where their text is shown.
    ''' </summary>
    Public Sub ParseTextWithLinks(ByVal inText As String)
        Dim parsed() As Global.Common.Controls.Link = Nothing
        Dim newRtf As String = SipLinkParser.GetRTF(inText, CInt(Me.Font.SizeInPoints), parsed)

        mLinks.Clear()
        TextBox.Rtf = newRtf
        For Each l In parsed
            mLinks.Add(New Link(l.Index, l.Text, l.URL, l.Key))
        Next
        SetLinkPositions()
    End Sub

    ''' <summary>
    ''' Sets Start and End (one past the last character) of every link with a text to the first
    ''' place where the text occurs and no link found before it lies. Links without text keep
    ''' their positions.
    ''' </summary>
    Public Sub SetLinkPositions()
        Dim txt As String = TextBox.Text
        Dim placed As New List(Of Global.Common.Controls.Link)

        For Each l In mLinks.Values
            If Not String.IsNullOrEmpty(l.Text) Then
                Dim p As Integer = txt.IndexOf(l.Text, StringComparison.Ordinal)
                Dim taken As Boolean = True
                While p >= 0 AndAlso taken
                    taken = False
                    For Each pl In placed
                        If p < pl.End AndAlso p + l.Text.Length > pl.Start Then taken = True
                    Next
                    If taken Then p = txt.IndexOf(l.Text, p + 1, StringComparison.Ordinal)
                End While

                If p >= 0 Then
                    l.Start = p
                    l.End = p + l.Text.Length
                    placed.Add(l)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The link lying on the character at charIndex, or Nothing.
    ''' </summary>
    Public Function GetLinkAt(ByVal charIndex As Integer) As Global.Common.Controls.Link
        For Each l In mLinks.Values
            If charIndex >= l.Start AndAlso charIndex < l.End Then Return l
        Next
        Return Nothing
    End Function

    Public Sub Clear()
        TextBox.Clear()
    End Sub

    ''' <summary>
    ''' Removes links and additional markers.
    ''' </summary>
    Public Sub ClearAddInfos()
        mLinks.Clear()
        mAdditionalMarker.Clear()
    End Sub

    Public Sub Cut()
        TextBox.Cut()
    End Sub

    Public Sub Copy()
        TextBox.Copy()
    End Sub

    Public Sub Paste()
        TextBox.Paste()
    End Sub

    Public Sub Paste(ByVal clipFormat As DataFormats.Format)
        TextBox.Paste(clipFormat)
    End Sub

    Public Shadows Function Focus() As Boolean
        Return TextBox.Focus()
    End Function

    ''' <summary>
    ''' Position of a character in the coordinates of this control.
    ''' </summary>
    Public Function GetPositionFromCharIndex(ByVal index As Integer) As Point
        Dim p As Point = TextBox.GetPositionFromCharIndex(index)
        Return New Point(p.X + TextBox.Left + mTextPanel.Left, p.Y + TextBox.Top + mTextPanel.Top)
    End Function

    ''' <summary>
    ''' Disabled, the text is read-only on the back colour bg; enabled, it is editable again on
    ''' the back colour it had before.
    ''' </summary>
    Public Sub SetEnabledAdv(ByVal isEnabled As Boolean, ByVal bg As Color)
        If isEnabled Then
            If Not mEnabledAdv Then Me.BackColor = mBackColorEnabled
        Else
            If mEnabledAdv Then mBackColorEnabled = Me.BackColor
            Me.BackColor = bg
        End If
        mEnabledAdv = isEnabled
        TextBox.ReadOnly = Not isEnabled
    End Sub

    ''' <summary>
    ''' Resets the zoom to 100 %.
    ''' </summary>
    Public Sub SetZoomToZero()
        TextBox.ZoomFactor = 1.0F
    End Sub
#End Region

#Region "Scrolling"
    ''' <summary>
    ''' Sets the range of the scroll bar from the current text and size, and scrolls to
    ''' scrollPos. With refreshBar the markers and the bar's visibility are updated too.
    ''' </summary>
    Public Sub SetScrollOptions(ByVal scrollPos As Integer, ByVal refreshBar As Boolean)
        UpdateScrollRange()
        Me.ScrollPosition = scrollPos

        If refreshBar Then
            UpdateScrollBarMarker()
            SetTrackBarVisible()
        End If
    End Sub

    ''' <summary>
    ''' Fits range, thumb, markers and visibility of the scroll bar to the text as it is now,
    ''' without moving the text.
    ''' </summary>
    Public Sub UpdateScrollbarAfterResize()
        UpdateScrollRange()
        UpdateScrollBarMarker()
        SetTrackBarVisible()
    End Sub

    Private Sub UpdateScrollRange()
        Dim view As Integer = TextBox.ClientSize.Height
        Dim lineHeight As Integer = GetLineHeight()

        mScrollBar.WindowSize = view
        mScrollBar.Maximum = Math.Max(0, GetTextHeight() - view)
        mScrollBar.SmallChange = 3 * lineHeight
        mScrollBar.LargeChange = Math.Max(lineHeight, view - lineHeight)
        mScrollBar.Value = Math.Min(Me.ScrollPosition, mScrollBar.Maximum)
    End Sub

    ''' <summary>
    ''' The marker scroll bar shows for Vertical and Both while scrolling is enabled and the text
    ''' is higher than the box.
    ''' </summary>
    Public Sub SetTrackBarVisible()
        mScrollBar.Visible = mScrollEnabled AndAlso UsesMarkerBar() AndAlso mScrollBar.Maximum > 0
    End Sub

    ''' <summary>
    ''' Draws a line on the scroll bar for every place where the text of an AdditionalMarker
    ''' occurs, at the same height in the bar as the place has in the whole text.
    ''' </summary>
    Public Sub UpdateScrollBarMarker()
        mScrollBar.MarkerList.Clear()

        Dim textHeight As Integer = GetTextHeight()
        If textHeight > 0 Then
            Dim txt As String = TextBox.Text
            Dim top As Integer = TextBox.GetPositionFromCharIndex(0).Y
            For Each m In mAdditionalMarker
                If Not String.IsNullOrEmpty(m.Text) Then
                    Dim p As Integer = txt.IndexOf(m.Text, StringComparison.Ordinal)
                    While p >= 0
                        Dim y As Integer = CInt((TextBox.GetPositionFromCharIndex(p).Y - top) / textHeight * mScrollBar.ScrollPanelHeight)
                        mScrollBar.MarkerList(y) = m.Color
                        p = txt.IndexOf(m.Text, p + m.Text.Length, StringComparison.Ordinal)
                    End While
                End If
            Next
        End If

        mScrollBar.RefreshScrollPanel()
    End Sub

    Public Sub ClearMarker()
        mScrollBar.MarkerList.Clear()
        mScrollBar.RefreshScrollPanel()
    End Sub

    Private Function UsesMarkerBar() As Boolean
        Return mScrollBars = SipScrollBars.Vertical OrElse mScrollBars = SipScrollBars.Both
    End Function

    Private Function GetLineHeight() As Integer
        Return Math.Max(1, CInt(TextBox.Font.Height * TextBox.ZoomFactor))
    End Function

    ''' <summary>
    ''' Height in pixels of the whole text: from the top of the first to the bottom of the last
    ''' character.
    ''' </summary>
    Private Function GetTextHeight() As Integer
        If TextBox.TextLength = 0 Then Return 0
        Return TextBox.GetPositionFromCharIndex(TextBox.TextLength - 1).Y - TextBox.GetPositionFromCharIndex(0).Y + GetLineHeight()
    End Function

    ''' <summary>
    ''' Brings the first line that starts at or below pos to the top. RichTextBox has no scroll
    ''' call of its own, so the caret is moved to the end and then to that line, which scrolls it
    ''' to the top edge; the selection is lost.
    ''' </summary>
    Private Sub ScrollTextTo(ByVal pos As Integer)
        If TextBox.TextLength = 0 Then Exit Sub

        ' The tops only grow with the character index, so a binary search finds the character.
        Dim top As Integer = TextBox.GetPositionFromCharIndex(0).Y
        Dim lo As Integer = 0
        Dim hi As Integer = TextBox.TextLength - 1
        While lo < hi
            Dim mid As Integer = (lo + hi) \ 2
            If TextBox.GetPositionFromCharIndex(mid).Y - top >= pos Then
                hi = mid
            Else
                lo = mid + 1
            End If
        End While

        mInternalScroll = True
        Try
            TextBox.Select(TextBox.TextLength, 0)
            TextBox.ScrollToCaret()
            TextBox.Select(lo, 0)
            TextBox.ScrollToCaret()
        Finally
            mInternalScroll = False
        End Try
    End Sub

    Private Sub mScrollBar_ValueChanged(ByVal sender As SipScrollBar) Handles mScrollBar.ValueChanged
        ScrollTextTo(mScrollBar.Value)
    End Sub

    Private Sub TextBox_VScroll(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox.VScroll
        If Not mInternalScroll Then
            mScrollBar.Value = Math.Min(Me.ScrollPosition, mScrollBar.Maximum)
        End If
    End Sub

    Private Sub ApplyScrollBars()
        If mScrollBars = SipScrollBars.ScrollBar_Vertical Then
            TextBox.ScrollBars = RichTextBoxScrollBars.Vertical
        ElseIf mScrollBars = SipScrollBars.Both Then
            TextBox.ScrollBars = RichTextBoxScrollBars.Horizontal
        Else
            TextBox.ScrollBars = RichTextBoxScrollBars.None
        End If
        SetTrackBarVisible()
    End Sub
#End Region

#Region "Drawing"
    ''' <summary>
    ''' The border takes one pixel on each side, the blank margin TextBoxWhiteBorder pixels
    ''' around the text.
    ''' </summary>
    Private Sub ApplyFrame()
        Me.Padding = New Padding(If(mDrawBorder, 1, 0))
        mTextPanel.Padding = New Padding(CInt(Math.Max(0, mTextBoxWhiteBorder)))
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If mDrawBorder Then
            Using p As New Pen(mBorderColor)
                e.Graphics.DrawRectangle(p, 0, 0, Me.Width - 1, Me.Height - 1)
            End Using
        End If
    End Sub

    Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
        MyBase.OnFontChanged(e)
        TextBox.Font = Me.Font
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        If mAutomatikScrollManagment Then UpdateScrollbarAfterResize()
    End Sub
#End Region

#Region "TextBox-Events"
    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox.TextChanged
        If mAutoUpdateLinks AndAlso mLinks.Count > 0 Then SetLinkPositions()
        If mAutomatikScrollManagment Then UpdateScrollbarAfterResize()
        If mTextChangeEventActive Then Me.OnTextChanged(e)
    End Sub

    Private Sub TextBox_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TextBox.MouseUp
        If e.Button = MouseButtons.Left AndAlso TextBox.SelectionLength = 0 Then
            Dim l As Global.Common.Controls.Link = GetLinkAt(TextBox.GetCharIndexFromPosition(e.Location))
            If l IsNot Nothing Then RaiseEvent SipLinkClicked(l)
        End If
    End Sub

    ''' <summary>
    ''' Shows the ToolTip of the link under the mouse.
    ''' </summary>
    Private Sub TextBox_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TextBox.MouseMove
        Dim tip As String = ""
        If mLinks.Count > 0 Then
            Dim l As Global.Common.Controls.Link = GetLinkAt(TextBox.GetCharIndexFromPosition(e.Location))
            If l IsNot Nothing Then tip = l.ToolTip
        End If
        If tip <> mShownToolTip Then
            mShownToolTip = tip
            mToolTip.SetToolTip(TextBox, tip)
        End If
    End Sub

    Private Sub TextBox_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TextBox.MouseWheel
        If Not mScrollEnabled AndAlso TypeOf e Is HandledMouseEventArgs Then
            DirectCast(e, HandledMouseEventArgs).Handled = True
        End If
        Me.OnMouseWheel(e)
    End Sub

    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox.KeyDown
        If mSimpleSearchEnabled Then
            If e.KeyData = (Keys.Control Or Keys.F) Then
                Dim w As String = InputBox("Search for:", "Search", mLastSearch)
                If w.Length > 0 Then
                    mLastSearch = w
                    FindNext()
                End If
                e.SuppressKeyPress = True
            ElseIf e.KeyData = Keys.F3 AndAlso mLastSearch.Length > 0 Then
                FindNext()
            End If
        End If
        Me.OnKeyDown(e)
    End Sub

    ''' <summary>
    ''' Selects the next occurrence of the last search word after the selection, from the top
    ''' again when there is none below.
    ''' </summary>
    Private Sub FindNext()
        Dim p As Integer = -1
        If TextBox.SelectionStart + 1 < TextBox.TextLength Then
            p = TextBox.Find(mLastSearch, TextBox.SelectionStart + 1, RichTextBoxFinds.None)
        End If
        If p < 0 Then p = TextBox.Find(mLastSearch, 0, RichTextBoxFinds.None)
        If p >= 0 Then TextBox.ScrollToCaret()
    End Sub

    Private Sub TextBox_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox.KeyUp
        Me.OnKeyUp(e)
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox.KeyPress
        Me.OnKeyPress(e)
    End Sub

    Private Sub TextBox_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox.Click
        Me.OnClick(e)
    End Sub

    Private Sub TextBox_LinkClicked(ByVal sender As Object, ByVal e As LinkClickedEventArgs) Handles TextBox.LinkClicked
        RaiseEvent LinkClicked(Me, e)
    End Sub

    Private Sub TextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox.GotFocus
        Me.OnGotFocus(e)
    End Sub

    Private Sub TextBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox.LostFocus
        Me.OnLostFocus(e)
    End Sub

    ''' <summary>
    ''' Focus given to the frame goes on to the text box, whose GotFocus is then raised as this
    ''' control's.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        If TextBox.Focused Then
            MyBase.OnGotFocus(e)
        Else
            TextBox.Focus()
        End If
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        If Not TextBox.Focused Then MyBase.OnLostFocus(e)
    End Sub
#End Region

End Class
End Namespace
