Imports IxsaLix
Imports Common.Controls
Imports LngSelect

Public MustInherit Class BaseBlock
    Inherits BasePanel
    Public IsEnabled As Boolean = True
    Public Sub New(ByVal inActionOnChildEvents As Boolean, Optional ByVal simpleLayout As Boolean = False)
        MyBase.New(inActionOnChildEvents, True, True)
        AllowDrop = True 'CAN drop blocks on successful search blocks. Dropping - what type would that be? append, insert or and with?
        ' This runs inside the constructor, so overrides of InitLayout, AddHeadButtons and
        ' AddMiscButtons run before a subclass's own field initializers and constructor body; they
        ' must not rely on subclass fields.
        InitLayout(simpleLayout)
    End Sub

#Region "Properties"

#Region "Data"
    Public MustOverride Function GetSearch() As SearchBase
    Public MustOverride Sub ClearBlock()
#End Region


#Region "Title"
    Protected pnlHead As Panel = Nothing
    Public Property Title As String
        Get
            Return txtTitle.Text
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = ""
            ' Raised before the text box changes, so handlers see the old title in the box as well
            ' as in oldTitle. A Nothing value arrives here as "".
            RaiseEvent TitleChanged(Me.txtTitle.Text, value)
            txtTitle.Text = value
        End Set
    End Property
    Public Overridable Sub SetFocus()
        Me.txtTitle.Focus()
    End Sub
#End Region
#End Region

#Region "Layout"


#Region "Tree"

#End Region

#Region "Layout/GUI"
    ''' <summary>
    ''' Inits layout and adds the header
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub InitLayout(Optional ByVal simple As Boolean = False)
        MyBase.InitLayout()
        CreateHead(simple)
    End Sub
#Region "Header"
    ''' <summary>
    ''' The header for a block is added here, including head and shadow.
    ''' </summary>
    ''' <remarks>
    ''' Notes: 
    ''' 26/08/2009 Removed Timer (not needed)
    ''' 07/04/2010 Added WholeFam checkbox
    '''  
    ''' </remarks>

    Protected Sub CreateHead(Optional ByVal simple As Boolean = False)
        ' The title field is added before the buttons so that, as a Fill control at a lower child
        ' index, it takes only the space the docked buttons leave.
        AddHeadPanel()
        AddTitleField()
        AddHeadButtons()
        If simple Then
            ' In the simple layout the header is still built and only hidden, so the operator,
            ' bracket and button fields are never Nothing.
            Me.pnlHead.Visible = False
        End If
    End Sub
    Protected txtTitle As SipFlatTextBox

    Protected Sub AddTitleField()
        txtTitle = New SipFlatTextBox
        txtTitle.Dock = DockStyle.Fill
        txtTitle.BorderColor = Color.Gray


        txtTitle.Multiline = False

        ' Must stay ahead of the header buttons in pnlHead.Controls, or the Fill box would be
        ' docked before them and sit underneath.
        pnlHead.Controls.Add(txtTitle)
    End Sub
    Protected Sub AddHeadPanel()

        pnlHead = New Panel
        pnlHead.Margin = New Padding(0, 0, 0, 4)
        pnlHead.Dock = DockStyle.Top
        pnlHead.Height = 22

        Controls.Add(pnlHead)

    End Sub

    ''' <summary>
    ''' add the +/- toggle button to the header
    ''' </summary>
    ''' <remarks>
    ''' revisions:
    ''' 07-Jan-2009 Updated because the setfocus in the minimize does not work well if the focus is never true at first
    '''             enabling replaces setfocusto solve. 
    ''' 07/04+2010 added whole fam checkbox
    ''' </remarks>
    Protected Overridable Sub AddHeadButtons()
        ' The call order sets each control's child index, which decides where the left- and
        ' right-docked controls end up in the header. Reordering these calls rearranges the
        ' header.
        AddSeparatorButton(DockStyle.Left)
        AddOperatorDropDown()
        AddHelpButton()
        AddMiscButtons()
        AddWholeFamButton()
        AddSeparatorButton()
        AddPlusMinusButton()

        AddDragButton()
        AddClearButton()
        AddCloseButton()
        AddSeparatorButton()
        AddBracketDropDown()


    End Sub
    Protected Overridable Sub AddMiscButtons()

    End Sub
    Protected Sub AddSeparatorButton()
        AddSeparatorButton(DockStyle.Right)
    End Sub
    Protected Sub AddSeparatorButton(ByVal dock As DockStyle)
        Dim btn As New LocalisedControls.SipToolStripButtonControl

        ' Every separator gets this same name, so a name lookup in pnlHead.Controls cannot tell
        ' them apart.
        btn.Name = "ctrlWholeFamSep"
        btn.Dock = dock

        btn.Width = 5
        btn.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.separator
        btn.Enabled = False
        Me.pnlHead.Controls.Add(btn)
    End Sub
    Protected Overridable Sub AddHelpButton()
        AddSeparatorButton()
        AddControlButton(btnHelp, SipSimpleButton.SipSimpleButtonStyle.normal)

        btnHelp.Text = "?"
        btnHelp.Font = New Font(btnHelp.Font, FontStyle.Bold)
        btnHelp.ForeColor = Color.Blue
        btnHelp.ToolTip() = LocalisationDb.GetLng(2511) 'Help
    End Sub
    Protected Overridable Sub AddCitationButton()
        Dim visible As Boolean = False
        If Not MeGlob.Glob.User Is Nothing AndAlso (LicenceInfo.IsProfessional Or LicenceInfo.IsPremium) Then
            AddSeparatorButton()
            visible = True
        End If

        ' Created even without the licence check passing, only hidden, so btnCitation is not
        ' Nothing after this call.
        AddControlButton(btnCitation, SipSimpleButton.SipSimpleButtonStyle.normal)
        btnCitation.Text = "C"
        btnCitation.Visible = visible
        btnCitation.ToolTip = "Citations"
    End Sub
    Protected Overridable Sub AddWholeFamButton()
        Dim visible As Boolean = False
        If Not MeGlob.Glob.User Is Nothing AndAlso (LicenceInfo.IsProfessional Or LicenceInfo.IsPremium) Then
            AddSeparatorButton()
            visible = True
        End If


        ' Created even when hidden, so IncludeWholeFam still reads and writes Checked for users
        ' without the licence.
        AddControlButton(chkWholeFam, SipSimpleButton.SipSimpleButtonStyle.normal)
        chkWholeFam.ForeColor = Color.Gray
        chkWholeFam.Text = "F"
        chkWholeFam.Visible = visible
        chkWholeFam.ToolTip = LocalisationDb.GetLng(2393) 'Choose to include additional family logic
    End Sub
    Protected WithEvents btnClose As SipSimpleButton
    Protected WithEvents btnDrag As SipSimpleButton


    Protected WithEvents btnPlusMinus As SipSimpleButton
    Protected WithEvents btnHelp As SipSimpleButton
    Protected WithEvents btnCitation As SipSimpleButton
    Protected WithEvents chkWholeFam As SipSimpleButton
    Private WithEvents btnClear As SipSimpleButton
#End Region

#Region "End header"
    Public ReadOnly Property HelpLinkKey As String

        Get
            Return meHelpLinkKey
        End Get
    End Property

    Protected meHelpLinkKey As String = ""

    Protected canMakeSmall As Boolean = True
    Dim noBracketEvent As Boolean = False
    Public Overridable Property IncludeWholeFam() As Boolean
        Get
            ' chkWholeFam is Nothing only if an override of AddWholeFamButton skips creating it.
            ' Then the setting reads as False and writes are ignored.
            If chkWholeFam Is Nothing Then Return False

            Return chkWholeFam.Checked

        End Get

        Set(ByVal value As Boolean)
            If chkWholeFam Is Nothing Then Exit Property
            chkWholeFam.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Checked gives 1, otherwise 0.
    ''' </summary>
    Public ReadOnly Property IncludeWholeFamNum() As Integer
        Get
            If Me.IncludeWholeFam Then
                Return 1
            Else
                Return 0
            End If
        End Get
    End Property
    Dim selectedOperator As String = ""
    Protected WithEvents dropDownOperator As SipDropDownButton


    ''' <summary>
    ''' Adds the drag button to the header
    ''' </summary>
    Protected Sub AddDragButton()
        AddControlButton(Me.btnDrag, SipSimpleButton.SipSimpleButtonStyle.image)
        Me.btnDrag.Image = My.Resources.hand
        Me.btnDrag.ImageAlign = SipSimpleButton.SipButtonImageAlign.center
    End Sub
    ''' <summary>
    ''' Adds the clear block button to the header
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub AddClearButton()
        AddControlButton(Me.btnClear, SipSimpleButton.SipSimpleButtonStyle.clear)
        Me.btnClear.Image = My.Resources.eraser
        Me.btnClear.ImageAlign = SipSimpleButton.SipButtonImageAlign.center
    End Sub

    ''' <summary>
    ''' Adds the minimize/expand button to the header
    ''' </summary>
    ''' <remarks>Moved from the herarchy of panel to block</remarks>
    Protected Sub AddPlusMinusButton()

        AddControlButton(Me.btnPlusMinus, SipSimpleButton.SipSimpleButtonStyle.minus)

    End Sub
    ''' <summary>
    ''' Adds the close-button to the header
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub AddCloseButton()

        AddControlButton(Me.btnClose, SipSimpleButton.SipSimpleButtonStyle.normal)

        btnClose.Image = My.Resources.close_inactive
        btnClose.ImageAlign = SipSimpleButton.SipButtonImageAlign.center
        btnClose.FixedMStat = Common.Controls.Constants.MouseState.down

    End Sub

    ''' <summary>
    ''' Adds a new button to the header.
    ''' </summary>
    ''' <param name="inButton">The button to display the properties set</param>
    ''' <param name="inStyle">The style of the button</param>
    ''' <remarks></remarks>
    Protected Sub AddControlButton(ByRef inButton As SipSimpleButton, ByVal inStyle As SipSimpleButton.SipSimpleButtonStyle)

        ' The new button reaches the caller's WithEvents field through this ByRef parameter, so
        ' the Handles clauses below attach to this instance.
        inButton = New LocalisedControls.SipToolStripButtonControl
        inButton.Size = New Size(20, 20)
        inButton.Dock = DockStyle.Right
        inButton.ButtonStyle = inStyle

        If TypeOf inButton Is LocalisedControls.SipToolStripButtonControl Then DirectCast(inButton, LocalisedControls.SipToolStripButtonControl).IsForToolStrip = False
        Me.pnlHead.Controls.Add(inButton)
    End Sub

    ''' <summary>
    ''' Adds a new dropdown to the header, that allows the user to choose the operator
    ''' (and, or, not)
    ''' </summary>
    Protected Sub AddOperatorDropDown()


        'Add dropdown for operators
        Me.dropDownOperator = New SipToolStripDropDownButtonControl
        Me.dropDownOperator.Size = New Size(30, 20)
        Me.dropDownOperator.Dock = DockStyle.Left

        DirectCast(Me.dropDownOperator, SipToolStripDropDownButtonControl).IsForToolStrip = False
        Me.dropDownOperator.Items.Add("and")
        Me.dropDownOperator.Items.Add("or")
        Me.dropDownOperator.Items.Add("not")
        ' Every block starts with "and" selected. This does not fill selectedOperator, which only
        ' a user selection sets.
        Me.dropDownOperator.SelectedItem = "and"
        pnlHead.Controls.Add(Me.dropDownOperator)

    End Sub

    Public Sub Minimize()
        OnCollapse()

    End Sub
    Public Sub Maximize()
        OnExpand()

    End Sub
#End Region

    ''' <summary>
    ''' Adds a new dropdown to the header, that allows the user to choose a bracket.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub AddBracketDropDown()

        'Add dropdown for brackets
        Me.dropDownBracket = New SipToolStripDropDownButtonControl
        Me.dropDownBracket.Size = New Size(20, 20)
        Me.dropDownBracket.Dock = DockStyle.Right


        DirectCast(Me.dropDownBracket, SipToolStripDropDownButtonControl).IsForToolStrip = False
        ' Only "(" is offered at first. ")" and the remove entry come from AddBracketItem.
        Me.dropDownBracket.Items.Add("(")
        pnlHead.Controls.Add(Me.dropDownBracket)
    End Sub

    Protected Sub SearchBlock_Layout(ByVal sender As System.Object, _
                   ByVal e As System.Windows.Forms.LayoutEventArgs) _
                   Handles Me.Layout
        ' The sender is the object that raised the layout event.
        ' e.AffectedComponent indicates which part of the Control was changed.
        ' If the Location, Size, Bounds, Padding, or Margin of the Control were
        ' changed, AffectedProperty is set to "Bounds."
        ' The DockPadding, Dock, and Anchor Controls do not provide events for
        ' when they change. If these properties change, the layout event is raised.
        ' AffectedProperty is set to the name of the property that caused the
        ' event to be raised.
        Me.pnlHead.Width = Me.ClientSize.Width
        Me.OnLayoutPerformed()

    End Sub


    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        OnBlockClosing()
    End Sub
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnHelp.Click
        SearchBlockHelpViewer.ShowOnlineHelp(Me)
    End Sub

#Region "Minimize, maximize, drag and drop"
    Private Sub btnDrag_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDrag.MouseDown
        Dim data As New DataObject()
        Dim cancel As Boolean = False

        ' The block is hidden while it is dragged. DoDragDrop blocks until the drop finishes, so
        ' the block reappears afterwards on every path, including cancel.
        Me.Visible = False

        data.SetData("block", Me)      'Store a reference to this block in the data-object

        ' Handlers may set cancel to True to stop the drag, or replace data, since both are passed
        ' ByRef.
        RaiseEvent PreDragDrop(Me, data, cancel)    'Notify others of the drop

        If Not cancel Then btnDrag.DoDragDrop(data, DragDropEffects.Move) 'Invokes description of allowed moves

        Me.Visible = True
        ' Resets the icon because MouseLeave may not fire after the drag ends.
        btnDrag.Image = My.Resources.hand

    End Sub
    Protected Sub btnPlusMinus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPlusMinus.Click
        ' Toggles between the two states. canMakeSmall records whether the last user action
        ' collapsed the block.
        If Me.blockState = BlockStateType.opened Then
            Me.canMakeSmall = True
            OnCollapse()
        Else
            Me.canMakeSmall = False

            OnExpand()

        End If
    End Sub


    Protected Sub dropDownOperator_ItemSelected(ByVal sender As Object, ByVal key As Long) Handles dropDownOperator.ItemSelected

        ' Stored so SetOperatorSelectedText can restore the last operator the user picked.
        selectedOperator = DirectCast(sender, SipDropDownButton).SelectedItem

        RaiseEvent OperatorSelected(Me, selectedOperator)
    End Sub

    Protected Sub dropDownBracket_ItemSelected(ByVal sender As Object, ByVal key As Long) Handles dropDownBracket.ItemSelected
        ' Set while SetBracket changes the selection in code, so only user selections raise
        ' BracketSelected.
        If noBracketEvent Then Exit Sub

        Dim selBracket As String = DirectCast(sender, SipDropDownButton).SelectedItem
        Dim brkItem As New BracketItemType
        ' Any text other than the three known entries, including no selection, is reported as
        ' close.
        brkItem = BracketItemType.close
        If selBracket = "(" Then
            brkItem = BracketItemType.open
        ElseIf selBracket = ")" Then
            brkItem = BracketItemType.close
        ElseIf selBracket = "#rbrckt#" Then
            brkItem = BracketItemType.remove
        End If
        RaiseEvent BracketSelected(Me, brkItem)
    End Sub
#End Region

    ''' <summary>
    ''' The base versions only set IsEnabled. Overrides decide what a disabled block looks like.
    ''' </summary>
    Public Overridable Sub Disable()
        Me.IsEnabled = False
    End Sub

    Public Overridable Sub Enable()
        Me.IsEnabled = True
    End Sub


#End Region
#End Region


#Region "User events"

    ''' <summary>
    ''' Zindex of control on parent, default 0
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ZIndex() As Integer
        Get
            ' A block with no parent reports 0, and setting the value has no effect.
            If Me.Parent Is Nothing Then Return 0
            Return Me.Parent.Controls.GetChildIndex(Me)
        End Get
        Set(ByVal value As Integer)
            If Me.Parent Is Nothing Then Exit Property
            Me.Parent.Controls.SetChildIndex(Me, value)
        End Set
    End Property
    Dim meStaticZIndex As Integer = 0


    ''' <summary>
    ''' Only stored here. Unlike ZIndex, it does not follow the block's position in its parent.
    ''' </summary>
    Public Property StaticZIndex() As Integer
        Get
            Return meStaticZIndex
        End Get
        Set(ByVal value As Integer)
            meStaticZIndex = value
        End Set
    End Property


    Public Sub SetOperatorSelectedText()
        ' Shows "" until the user has picked an operator, because SetOperator does not update
        ' selectedOperator.
        dropDownOperator.Text = selectedOperator
    End Sub
    Public Sub SetOperatorText(ByVal inText As String)
        dropDownOperator.Text = inText
    End Sub
    Public Sub SetOperatorEnabled(ByVal inEnabled As Boolean)
        dropDownOperator.Enabled = inEnabled
    End Sub
    Public Sub SetOperator(ByVal inOperator As String)
        dropDownOperator.SelectedItem = inOperator
    End Sub
    Public Function GetOperator() As String
        Return dropDownOperator.SelectedItem
    End Function
    Public Sub AddBracketItem(ByVal brkType As BracketItemType)
        Dim brkText As String = ""
        If brkType = BracketItemType.open Then
            brkText = "("
        ElseIf brkType = BracketItemType.close Then
            brkText = ")"
        ElseIf brkType = BracketItemType.remove Then
            brkText = "#rbrckt#"
        End If

        ' Adding the same bracket type twice leaves a single entry.
        If Not dropDownBracket.HasItem(brkText) Then
            Me.dropDownBracket.Items.Add(brkText)
        End If
    End Sub
    Public Sub RemoveBracketItem(ByVal brkType As BracketItemType)
        If brkType = BracketItemType.open Then
            Me.dropDownBracket.RemoveItem("(")
        ElseIf brkType = BracketItemType.close Then
            Me.dropDownBracket.RemoveItem(")")
        ElseIf brkType = BracketItemType.remove Then
            Me.dropDownBracket.RemoveItem("#rbrckt#")
        End If
    End Sub

    Protected WithEvents dropDownBracket As SipDropDownButton

    ''' <summary>
    ''' This is the best way to set the selected items of combo box for bracket
    ''' Dont use comboboxes selected index as this wont work when the addition/removal of items are done
    ''' </summary>
    ''' <param name="brkType"></param>
    ''' <remarks></remarks>
    Public Sub SetBracket(ByVal brkType As BracketItemType)
        ' Suppresses BracketSelected while the selection changes. none clears the selection.
        noBracketEvent = True
        If brkType = BracketItemType.open Then
            Me.dropDownBracket.SelectedItem = "("
        ElseIf brkType = BracketItemType.close Then
            Me.dropDownBracket.SelectedItem = ")"
        ElseIf brkType = BracketItemType.remove Then
            Me.dropDownBracket.SelectedItem = "#rbrckt#"
        ElseIf brkType = BracketItemType.none Then
            Me.dropDownBracket.SelectedItem = Nothing
        End If
        noBracketEvent = False
    End Sub

    Public Event OperatorSelected(ByVal sender As BaseBlock, ByVal selectedOpertator As String)
    Public Event BracketSelected(ByVal sender As BaseBlock, ByVal selectedBracket As BracketItemType)
    Public Event BlockClosing(ByVal sender As BaseBlock)

    Public Event TitleChanged(ByVal oldTitle As String, ByVal newTitle As String)
    ''' <summary>
    ''' Event is triggered just before a drag/drop operation is initiated for this block
    ''' </summary>
    ''' <param name="sender">The block for which the drag/drop operation is initiated</param>
    ''' <param name="data">A data object</param>
    ''' <param name="cancel">Set to true to cancel the drag /drop operation</param>
    ''' <remarks></remarks>
    Public Event PreDragDrop(ByVal sender As Object, ByRef data As Object, ByRef cancel As Boolean)
#End Region


#Region "Event handlers and transmitters"

    ''' <summary>
    ''' Called after the layout of the block has been performed.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub OnLayoutPerformed()

    End Sub

    Protected Overridable Sub OnCollapse()
        ' The base version only swaps the button style and records the state. Hiding content is
        ' left to overrides.
        btnPlusMinus.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.plus
        Me.blockState = BlockStateType.closed

    End Sub
    Protected Overridable Sub OnExpand()
        btnPlusMinus.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.minus
        Me.blockState = BlockStateType.opened


    End Sub
    Enum BracketItemType
        open = 1
        close = 2
        remove = 3
        none = 4
    End Enum
    Enum BlockStateType
        opened = 1
        closed = 2
    End Enum
    Protected Overridable Sub OnBlockClosing()
        RaiseEvent BlockClosing(Me)
    End Sub

    ''' <summary>
    ''' Blocks start expanded, so the first click on the plus/minus button collapses.
    ''' </summary>
    Protected blockState As BlockStateType = BlockStateType.opened
    ''' <summary>
    ''' Shows the whole family button bold and black when checked, regular and gray otherwise
    ''' </summary>
    ''' <param name="newCheckState"></param>
    ''' <remarks></remarks>
    Private Sub chkWholeFam_CheckedChanged(ByVal sender As Object, ByVal newCheckState As Boolean, ByRef cancel As Boolean) Handles chkWholeFam.CheckedChanged
        If newCheckState Then
            chkWholeFam.Font = New Font(chkWholeFam.Font, FontStyle.Bold)
            chkWholeFam.ForeColor = Color.Black
        Else
            chkWholeFam.Font = New Font(chkWholeFam.Font, FontStyle.Regular)
            chkWholeFam.ForeColor = Color.Gray
        End If

    End Sub

#Region "Buttons"
    Private Sub btnClose_MouseEnter() Handles btnClose.MouseEnter
        btnClose.Image = My.Resources.close_active
        btnClose.ImageAlign = SipSimpleButton.SipButtonImageAlign.center
    End Sub
    Private Sub btnClose_MouseLeave() Handles btnClose.MouseLeave
        btnClose.Image = My.Resources.close_inactive
        btnClose.ImageAlign = SipSimpleButton.SipButtonImageAlign.center
    End Sub

    Private Sub btnDrag_MouseEnter() Handles btnDrag.MouseEnter
        btnDrag.Image = My.Resources.hand_grab
        btnDrag.ImageAlign = SipSimpleButton.SipButtonImageAlign.center
    End Sub

    Private Sub btnDrag_MouseLeave() Handles btnDrag.MouseLeave
        btnDrag.Image = My.Resources.hand
        btnDrag.ImageAlign = SipSimpleButton.SipButtonImageAlign.center
    End Sub

#End Region
    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Errors from a subclass's ClearBlock are reported and shown to the user, not passed on to
        ' the caller.
        Try
            ClearBlock()
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try

    End Sub
#End Region

End Class
