' A tabbed container panel: a header strip of SipTabHeaderButton controls sits above a body panel
' that holds one content panel per tab, paired with its button by sharing the same Name key in
' mContentList. Activating a button shows its content panel and hides the others, while closing
' one removes both halves and falls back to the most recently activated remaining tab, tracked in
' mTabHistory. A trailing plus button creates new auto-named tabs. Whenever the summed button
' widths exceed the header width, a back/forward navigation panel appears and SetTabVisible hides
' or reveals buttons one at a time.
Namespace Controls
Public Class SipTabControl
    Inherits System.Windows.Forms.Panel
    Public Event TabActivated(ByVal tab As SipTabHeaderButton)
    Public Event TabAdded(ByVal tab As SipTabHeaderButton)
    Public Event TabClosing(ByVal tab As SipTabHeaderButton, ByRef cancel As Boolean)
    Public Event TabClosed(ByVal tab As SipTabHeaderButton)

#Region "privates"
    ''' <summary>
    ''' Back and forward buttons live in mNavigatePanel, which stays hidden until
    ''' CheckTabHeaderWidth detects overflow.
    ''' </summary>
    Private WithEvents mBtnBack As New SipToolStripButtonControl
    Private WithEvents mBtnFrw As New SipToolStripButtonControl
    Private mNavigatePanel As New Panel
    Private mHeaderPanel As New Panel
    Private mBodyPanel As New Panel
    ''' <summary>
    ''' Ordered from least to most recently activated, so the last entry is the fallback when the
    ''' active tab closes; the plus button is never stored.
    ''' </summary>
    Private mTabHistory As New List(Of SipTabHeaderButton)
    ''' <summary>
    ''' Maps each tab's Name to its content panel; the plus button has no entry, so TabCount counts
    ''' real tabs only.
    ''' </summary>
    Private mContentList As New Dictionary(Of String, Control)
    Private mActContent As Control = Nothing
    Private mActTab As SipTabHeaderButton = Nothing
    Private mTabCloseIcon As Image = My.Resources.Close_13
    Private mPlusButton As SipTabHeaderButton = Nothing
    ''' <summary>
    ''' Only ever incremented, so successive plus-button tabs get distinct names tab_1, tab_2 and so
    ''' on.
    ''' </summary>
    Private mTabIndex As Integer = 0
#End Region 'privates

    Public Sub New()
        mHeaderPanel.Height = 24
        mHeaderPanel.Dock = DockStyle.Top
        mHeaderPanel.BackColor = Color.Transparent
        mBodyPanel.Dock = DockStyle.Fill
        mBodyPanel.BackColor = Color.White
        mBodyPanel.BorderStyle = BorderStyle.FixedSingle

        mNavigatePanel.Width = 20
        mNavigatePanel.Dock = DockStyle.Right
        mNavigatePanel.Visible = False

        mBtnBack.Image = My.Resources.ArrowLeft
        mBtnBack.Width = 10
        mBtnBack.Dock = DockStyle.Left

        mBtnFrw.Image = My.Resources.ArrowRight
        mBtnFrw.Width = 10
        mBtnFrw.Dock = DockStyle.Right

        mNavigatePanel.Controls.Add(mBtnBack)
        mNavigatePanel.Controls.Add(mBtnFrw)
        mHeaderPanel.Controls.Add(mNavigatePanel)

        Me.Controls.Add(mBodyPanel)
        ' Added after the body panel so the top-docked header takes its strip before the
        ' fill-docked body claims the remaining space.
        Me.Controls.Add(mHeaderPanel)

        AddPlusButton()
    End Sub


#Region "publics"

    Public Property TabCloseIcon() As System.Drawing.Image
        Get
            Return mTabCloseIcon
        End Get
        Set(ByVal value As System.Drawing.Image)
            ' Existing buttons are updated in the loop below, while buttons created later receive
            ' the icon through the SipTabHeaderButton constructor.
            mTabCloseIcon = value
            For Each ctrl As Control In mHeaderPanel.Controls
                If TypeOf (ctrl) Is SipTabHeaderButton Then
                    DirectCast(ctrl, SipTabHeaderButton).CloseIcon = mTabCloseIcon
                End If
            Next
        End Set
    End Property

    Public ReadOnly Property ActTab() As SipTabHeaderButton
        Get
            Return mActTab
        End Get
    End Property

    Public ReadOnly Property TabCount() As Integer
        Get
            Return mContentList.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for an unknown name instead of throwing.
    ''' </summary>
    Public Function GetContentControl(ByVal inName As String) As Control
        If mContentList.ContainsKey(inName) Then
            Return mContentList.Item(inName)
        Else
            Return Nothing
        End If
    End Function


    Public Function AddTab(ByVal inName As String, ByVal inText As String, ByVal inWidth As Integer) As SipTabHeaderButton
        Return AddTab(inName, inText, inWidth, False)
    End Function

    ''' <summary>
    ''' The new tab is not activated; noEvent suppresses only TabAdded. A duplicate inName makes
    ''' mContentList.Add throw after the header button has already been added.
    ''' </summary>
    Public Function AddTab(ByVal inName As String, ByVal inText As String, ByVal inWidth As Integer, ByVal noEvent As Boolean) As SipTabHeaderButton
        Dim newTab As SipTabHeaderButton = AddNewTab(inName, inText, inWidth)
        AddContentControl(inName)
        ' Re-fronts the plus button and navigation panel, because AddTabControl just moved the new
        ' tab to child index 0.
        AddPlusButton()
        If noEvent = False Then
            onTabAdded(newTab)
        End If
        CheckTabHeaderWidth()
        ' Inserted at the start of the history, so a tab that was never activated is the last
        ' choice when falling back after a close.
        AddToHistoryFirst(newTab)
        Return newTab
    End Function
#End Region 'publics


#Region "privates"


    Private Sub AddContentControl(ByVal inName As String)
        Dim panel As Panel = New Panel
        panel.Name = inName
        panel.BackColor = Color.Transparent
        ' Sized immediately so the panel already fits the body when first shown.
        DoUpdateContentSize(panel)
        mBodyPanel.Controls.Add(panel)
        mContentList.Add(inName, panel)
    End Sub


    Private Function AddNewTab(ByVal inName As String, ByVal inText As String, ByVal inWidth As Integer) As SipTabHeaderButton
        Return AddTabControl(False, inName, inText, inWidth)
    End Function

    Private Sub AddPlusButton()
        If mPlusButton Is Nothing Then
            mPlusButton = AddTabControl(True, "tabPlus", "+", 22)
        End If
        ' Two SetChildIndex calls leave the navigation panel at index 0 and the plus button at
        ' index 1, ahead of every tab.
        mHeaderPanel.Controls.SetChildIndex(mPlusButton, 0)
        mHeaderPanel.Controls.SetChildIndex(mNavigatePanel, 0)
    End Sub


    Private Function AddTabControl(ByVal isPlusButton As Boolean, ByVal inName As String, ByVal inText As String, ByVal inWidth As Integer) As SipTabHeaderButton
        Dim tab As SipTabHeaderButton = New SipTabHeaderButton(inText, inWidth, mTabCloseIcon, isPlusButton)
        tab.Name = inName
        AddHandler tab.Activated, AddressOf Tab_Activated
        AddHandler tab.Closing, AddressOf Tab_Closing
        AddHandler tab.Resize, AddressOf Tab_Resize
        mHeaderPanel.Controls.Add(tab)
        mHeaderPanel.Controls.SetChildIndex(tab, 0)
        Return tab
    End Function

    Private Sub RemovePlusButton()
        For Each ctrl As Control In mHeaderPanel.Controls
            If TypeOf (ctrl) Is SipTabHeaderButton _
                AndAlso (DirectCast(ctrl, SipTabHeaderButton)).IsPlusButton Then
                mHeaderPanel.Controls.Remove(ctrl)
            End If
        Next
    End Sub

    Private Sub Tab_Resize(ByVal sender As Object, ByVal e As EventArgs)
        CheckTabHeaderWidth()
    End Sub

    ''' <summary>
    ''' The cancel flag is passed ByRef through the event, so any TabClosing handler can set it to
    ''' True and keep the tab.
    ''' </summary>
    Private Sub Tab_Closing(ByVal tab As SipTabHeaderButton)
        Dim cancel As Boolean = False
        RaiseEvent TabClosing(tab, cancel)
        If cancel = False Then
            ' Removed from history before SetLastTabActive runs, so the closing tab cannot be
            ' picked as its own replacement.
            RemoveFromHistory(tab)
            Dim content As Control = mContentList.Item(tab.Name)
            mHeaderPanel.Controls.Remove(tab)
            mBodyPanel.Controls.Remove(content)
            mContentList.Remove(tab.Name)
            If tab.Active Then
                mActTab = Nothing
                mActContent = Nothing
                SetLastTabActive()
            End If
            ' TabClosed fires before disposal so handlers can still read the tab and its content.
            RaiseEvent TabClosed(tab)
            content.Dispose()
            tab.Dispose()
        End If
        CheckTabHeaderWidth()
    End Sub

    Private Sub Tab_Activated(ByVal tab As SipTabHeaderButton)
        ' Clicking the plus button creates a tab with empty text and width 100 rather than
        ' activating anything; TabActivated is still raised with the plus button as argument, and
        ' AddToHistory ignores it.
        If tab.IsPlusButton Then
            mTabIndex += 1
            AddTab("tab_" & mTabIndex.ToString, "", 100)
        Else
            SetTabActive(tab, False)
        End If
        RaiseEvent TabActivated(tab)
        CheckTabHeaderWidth()
        AddToHistory(tab)
    End Sub



    Private Sub AddToHistoryFirst(ByVal tab As SipTabHeaderButton)
        If tab.IsPlusButton = False Then
            mTabHistory.Insert(0, tab)
        End If
    End Sub


    Private Sub AddToHistory(ByVal tab As SipTabHeaderButton)
        If tab.IsPlusButton = False Then
            RemoveFromHistory(tab)
            mTabHistory.Add(tab)
        End If
    End Sub

    Private Sub RemoveFromHistory(ByVal tab As SipTabHeaderButton)
        If tab.IsPlusButton = False AndAlso mTabHistory.Contains(tab) Then
            mTabHistory.Remove(tab)
        End If
    End Sub

    Private Sub SetLastTabActive()
        If mTabHistory.Count > 0 Then
            SetTabActive(mTabHistory.Last, True)
        End If
    End Sub


    ''' <summary>
    ''' Walks every header button: the matching one is marked active, its content is shown and
    ''' brought to child index 0 of the body, and every other button is deactivated with its content
    ''' hidden. The ContainsKey check skips the plus button, which has no content.
    ''' </summary>
    Protected Sub SetTabActive(ByVal tab As SipTabHeaderButton, ByVal bRaiseEvent As Boolean)
        For Each ctrl As Control In mHeaderPanel.Controls
            If TypeOf (ctrl) Is SipTabHeaderButton Then
                If ctrl Is tab Then
                    DirectCast(ctrl, SipTabHeaderButton).SetActive(True)
                    mActTab = DirectCast(ctrl, SipTabHeaderButton)
                    mActContent = mContentList.Item(ctrl.Name)
                    mActContent.Visible = True
                    mBodyPanel.Controls.SetChildIndex(mActContent, 0)
                    If bRaiseEvent Then
                        RaiseEvent TabActivated(tab)
                    End If
                    ' Runs after mActContent is assigned, so the newly shown panel is the one
                    ' resized.
                    UpdateContentSize()
                Else
                    If mContentList.ContainsKey(ctrl.Name) Then
                        mContentList.Item(ctrl.Name).Visible = False
                    End If
                    DirectCast(ctrl, SipTabHeaderButton).SetActive(False)
                End If
            End If
        Next
    End Sub


    Protected Overrides Sub OnResize(ByVal eventargs As EventArgs)
        ' Base first, then the active content is refitted and overflow rechecked against the new
        ' width.
        MyBase.OnResize(eventargs)
        UpdateContentSize()
        CheckTabHeaderWidth()
    End Sub

    Private Sub UpdateContentSize()
        DoUpdateContentSize(mActContent)
    End Sub

    Private Sub DoUpdateContentSize(ByVal ctrl As Control)
        If ctrl IsNot Nothing Then
            ' Leaves a margin inside the bordered body: a 300x200 body gives a 290x190 panel
            ' starting at (4,4).
            ctrl.Location = New System.Drawing.Point(4, 4)
            ctrl.Size = New System.Drawing.Size(mBodyPanel.Width - 10, mBodyPanel.Height - 10)
        End If
    End Sub

    ''' <summary>
    ''' Sums the widths of every header button, including the plus button and hidden ones; for
    ''' example three 100-wide tabs plus the 22-wide plus button total 322, which exceeds a 300-wide
    ''' header and shows the navigation panel. Without overflow, all buttons are made visible again.
    ''' </summary>
    Private Sub CheckTabHeaderWidth()
        Dim iW As Integer = 0
        For Each ctrl As Control In mHeaderPanel.Controls
            If TypeOf (ctrl) Is SipTabHeaderButton Then
                iW += ctrl.Width
            End If
        Next
        If iW > mHeaderPanel.Width Then
            mNavigatePanel.Visible = True
        Else
            mNavigatePanel.Visible = False
            SetTabVisible(3)
        End If
    End Sub

    Private Sub mBtnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mBtnBack.Click
        SetTabVisible(1)
    End Sub
    Private Sub mBtnFrw_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mBtnFrw.Click
        SetTabVisible(2)
    End Sub


    ''' <summary>
    ''' t=3 shows every button. t=1 (back) gathers the hidden buttons and reveals the first by
    ''' ZIndex order; t=2 (forward) gathers the visible buttons and hides the last. The Visible = (t
    ''' &lt;&gt; 1) test selects hidden buttons for back and visible ones for forward.
    ''' </summary>
    Private Sub SetTabVisible(ByVal t As Integer)
        If t = 3 Then
            For Each ctrl As Control In mHeaderPanel.Controls
                If TypeOf (ctrl) Is SipTabHeaderButton Then
                    ctrl.Visible = True
                End If
            Next
        Else
            Dim lst As New List(Of SipTabHeaderButton)
            For Each ctrl As Control In mHeaderPanel.Controls
                If TypeOf (ctrl) Is SipTabHeaderButton _
                    AndAlso ctrl.Visible = (t <> 1) Then
                    lst.Add(DirectCast(ctrl, SipTabHeaderButton))
                End If
            Next
            Dim sl As New Common.Collections.SortedListOf(Of SipTabHeaderButton)(lst.ToArray, "ZIndex", Common.Collections.SortedListOf.AttributeType.prop)
            If t = 1 Then
                Dim tab As SipTabHeaderButton = sl.First
                If tab IsNot Nothing Then
                    tab.Visible = True
                End If
            Else
                Dim tab As SipTabHeaderButton = sl.Last
                If tab IsNot Nothing Then
                    tab.Visible = False
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Overridable hook so a subclass can act on or suppress TabAdded.
    ''' </summary>
    Protected Overridable Sub onTabAdded(ByVal tab As SipTabHeaderButton)
        RaiseEvent TabAdded(tab)
    End Sub

#End Region 'privates
End Class
End Namespace
