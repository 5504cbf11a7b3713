' Manages a vertical stack of search blocks and nested containers that together form a bracketed
' search expression. Child blocks live directly in Controls, and their order is read from each
' block's ZIndex through GetBlockListCol and GetBlockList. Selecting a bracket on a child moves
' whole runs of blocks between containers: into a new nested container, out to the parent, or into
' the sender. After each structural change, SetBlockSettings recomputes the operator and bracket
' state of the children. Events from nested containers bubble up through each parent, and Enable
' and Disable cascade downward.
Imports System.Windows.Forms
Imports System.Drawing
Imports IxsaLix

''' <summary>
''' Every BaseBlock in Controls counts as a child here, including the DummyBlock placeholder named
''' pnlDummy. A container that holds only the placeholder is therefore not reported as empty by
''' CheckIsEmpty, and the placeholder is also resized with the other children.
''' </summary>
Public MustInherit Class BaseSearchContainer
    Inherits BaseBlock

#Region " Events "

    ''' <summary>
    ''' Each parent re-raises this from its child containers through ChildBlock_WasSetActive,
    ''' keeping the original sender, so a listener on the outermost container learns of activation
    ''' at any depth.
    ''' </summary>
    Public Event WasSetActive(ByVal sender As BaseSearchContainer)

    ''' <summary>
    ''' These hide the inherited drag events. ChildBlock_DragEnter and its siblings re-raise them
    ''' from child containers with the original sender and args, so drag notifications climb the
    ''' nesting.
    ''' </summary>
    Public Shadows Event DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    Public Shadows Event DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    Public Shadows Event DragLeave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Shadows Event DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

    ''' <summary>
    ''' The sender is the container whose save button was clicked. btnSave_Click raises it directly,
    ''' and parents re-raise it from their children.
    ''' </summary>
    Public Event ContEnabledChanged(ByVal sender As Object, ByVal isEnabled As Boolean)

#End Region

    ''' <summary>
    ''' Marks the outermost container. It gets no close bracket and no placeholder through
    ''' AddDummyPanel, ignores Disable and draws no border. Its children also lose the close-bracket
    ''' item in SetChildSettings.
    ''' </summary>
    Public isTopContainer As Boolean

    Public Sub New()
        MyBase.New(True)
    End Sub

    ''' <summary>
    ''' AddSaveButton fills this through AddControlButton. It stays Nothing if head buttons were
    ''' never added, which is why DoDisable and DoEnable check it first.
    ''' </summary>
    Protected btnSave As Common.Controls.SipSimpleButton

    ''' <summary>
    ''' Applied as the Margin of each block added through AddChildBlock and of the placeholder.
    ''' ResizeChildBlocks subtracts its Left and Right from the client width.
    ''' </summary>
    Protected childBlockMargin As Padding
    Protected meShowBorderLines As Boolean
    ''' <summary>
    ''' Cached emptiness. AddChildBlock sets it to False, and CheckIsEmpty recomputes it; nothing
    ''' else updates it.
    ''' </summary>
    Protected meIsEmpty As Boolean
    ''' <summary>
    ''' While True, SetBlockSettings does nothing at all. No code in this file sets it.
    ''' </summary>
    Protected noSetBlockSettings As Boolean


#Region "Properties"
    ''' <summary>
    ''' Returns only what the last AddChildBlock or CheckIsEmpty call left; it does not rescan
    ''' Controls.
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return meIsEmpty
        End Get
    End Property

    ''' <summary>
    ''' Setting this does not touch blocks already added. It affects blocks added later and the next
    ''' ResizeChildBlocks pass.
    ''' </summary>
    Public Property ChildMargin() As Padding
        Get
            Return childBlockMargin
        End Get
        Set(ByVal value As Padding)
            childBlockMargin = value
        End Set
    End Property

    Public WriteOnly Property ShowHeader() As Boolean
        Set(ByVal value As Boolean)
            pnlHead.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Read by DrawBorderLine on each paint of a non-top container.
    ''' </summary>
    Public WriteOnly Property ShowBorderLines() As Boolean
        Set(ByVal value As Boolean)
            meShowBorderLines = value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Recursion goes only into nested containers. Leaf blocks are not visited, so their own state
    ''' is left as is.
    ''' </summary>
    Public Sub SetIsActive(ByVal inIsActive As Boolean, ByVal includeChild As Boolean)
        Me.IsActive = inIsActive
        If includeChild Then
            For Each lControl As Control In Me.Controls
                If TypeOf lControl Is BaseSearchContainer Then
                    DirectCast(lControl, BaseSearchContainer).SetIsActive(inIsActive, includeChild)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The call order fixes the left-to-right layout of the header, starting with a separator
    ''' docked left. The citation button is added only under the LicenceInfo condition, so
    ''' btnCitation may stay Nothing, and the enable code checks each head control for Nothing.
    ''' </summary>
    Protected Overrides Sub AddHeadButtons()
        Me.AddSeparatorButton(DockStyle.Left)

        Me.AddOperatorDropDown()
        Me.AddSeparatorButton()
        Me.AddSaveButton()
        If LicenceInfo.IsPremium Or LicenceInfo.IsProfessional Then
            Me.AddCitationButton()
        End If
        Me.AddWholeFamButton()
        Me.AddSeparatorButton()
        Me.AddPlusMinusButton()
        Me.AddDragButton()
        Me.AddCloseButton()
        Me.AddSeparatorButton()
        Me.AddBracketDropDown()
    End Sub

#Region "Save -> disable/enable"

    Protected Sub AddSaveButton()
        Me.AddControlButton(Me.btnSave, Common.Controls.SipSimpleButton.SipSimpleButtonStyle.save)
        AddHandler Me.btnSave.Click, AddressOf Me.btnSave_Click
    End Sub

    ''' <summary>
    ''' Acts as a toggle. When enabled, the OnSaveButtonClick hook runs before Disable, so an
    ''' override still sees the enabled state. Either way, ContEnabledChanged is then raised with
    ''' this container as sender.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.IsEnabled Then
            Me.OnSaveButtonClick()
            Me.Disable()
            Me.ChildBlock_ContEnabledChanged(Me, False)
        Else
            Me.Enable()
            Me.ChildBlock_ContEnabledChanged(Me, True)
        End If
    End Sub

    ''' <summary>
    ''' Empty hook for derived classes. It runs only on the click that switches the container from
    ''' enabled to disabled.
    ''' </summary>
    Protected Overridable Sub OnSaveButtonClick()

    End Sub

#End Region

#Region "ChildBlock Handling"

    ''' <summary>
    ''' Handlers are wired before the block joins Controls, so none of its events are missed. A
    ''' title starting with "Simple" overrides ChildMargin with a fixed Padding(4, 0, 4, 12).
    ''' Removing the placeholder afterwards also runs SetBlockSettings when a placeholder was
    ''' present.
    ''' </summary>
    Public Sub AddChildBlock(ByVal inNewBlock As BaseBlock)
        Me.AddEventHandlers(inNewBlock)
        inNewBlock.Margin = childBlockMargin
        If inNewBlock.Title.StartsWith("Simple") Then
            inNewBlock.Margin = New System.Windows.Forms.Padding(4, 0, 4, 12)
        End If
        Me.Controls.Add(inNewBlock)
        meIsEmpty = False
        Me.RemoveDummyPanel()
    End Sub

    ''' <summary>
    ''' Handlers are detached before removal so this container stops reacting to the block. The
    ''' block is not disposed, which lets the bracket moves re-add it elsewhere. Passing
    ''' noEmptyCheck True skips placeholder handling, so bulk moves don't add and drop a placeholder
    ''' for every block. Passing doSetBlockSettings True recomputes operators non-recursively.
    ''' </summary>
    Public Sub RemoveChildBlock(ByVal inBlock As BaseBlock, Optional ByVal noEmptyCheck As Boolean = False, Optional ByVal doSetBlockSettings As Boolean = False)
        Me.RemoveHandlers(inBlock)
        Me.Controls.Remove(inBlock)


        If Not noEmptyCheck Then
            If Me.CheckIsEmpty Then
                Me.AddDummyPanel()
            Else
                Me.RemoveDummyPanel()
            End If
        End If
        If doSetBlockSettings Then
            Me.SetBlockSettings(False)
        End If
    End Sub

    ''' <summary>
    ''' The loop runs backward because removing from Controls shifts later indices, and a forward
    ''' loop would skip entries. Only BaseBlock children are removed, so head controls and the close
    ''' bracket stay. Removed blocks are not disposed.
    ''' </summary>
    Public Overridable Sub Clear()
        Dim tmpControl As Control
        For i As Integer = Me.Controls.Count - 1 To 0 Step -1
            tmpControl = Me.Controls(i)
            If TypeOf tmpControl Is BaseBlock Then
                Me.RemoveHandlers(DirectCast(tmpControl, BaseBlock))
                Me.Controls.Remove(tmpControl)
            End If
        Next
        If Me.CheckIsEmpty Then
            Me.AddDummyPanel()
        Else
            Me.RemoveDummyPanel()
        End If
    End Sub

    ''' <summary>
    ''' This must mirror AddEventHandlers exactly. The container-specific events exist only on
    ''' BaseSearchContainer, so they are handled only for nested containers.
    ''' </summary>
    Protected Sub RemoveHandlers(ByVal inBlock As BaseBlock)
        RemoveHandler inBlock.BracketSelected, AddressOf Me.OnBracketSelected
        RemoveHandler inBlock.BlockClosing, AddressOf Me.ChildBlock_Closing
        RemoveHandler inBlock.VisibleChanged, AddressOf Me.ChildBlock_VisibleChanged
        If TypeOf inBlock Is BaseSearchContainer Then
            RemoveHandler DirectCast(inBlock, BaseSearchContainer).WasSetActive, AddressOf Me.ChildBlock_WasSetActive
            RemoveHandler DirectCast(inBlock, BaseSearchContainer).DragEnter, AddressOf Me.ChildBlock_DragEnter
            RemoveHandler DirectCast(inBlock, BaseSearchContainer).DragDrop, AddressOf Me.ChildBlock_DragDrop
            RemoveHandler DirectCast(inBlock, BaseSearchContainer).DragLeave, AddressOf Me.ChildBlock_DragLeave
            RemoveHandler DirectCast(inBlock, BaseSearchContainer).DragOver, AddressOf Me.ChildBlock_DragOver
            RemoveHandler DirectCast(inBlock, BaseSearchContainer).ContEnabledChanged, AddressOf Me.ChildBlock_ContEnabledChanged
        End If
    End Sub

    ''' <summary>
    ''' Any change here needs the matching RemoveHandler in RemoveHandlers. Otherwise a removed
    ''' block would keep calling into its old container.
    ''' </summary>
    Protected Sub AddEventHandlers(ByVal inBlock As BaseBlock)
        AddHandler inBlock.BracketSelected, AddressOf Me.OnBracketSelected
        AddHandler inBlock.BlockClosing, AddressOf Me.ChildBlock_Closing
        AddHandler inBlock.VisibleChanged, AddressOf Me.ChildBlock_VisibleChanged
        If TypeOf inBlock Is BaseSearchContainer Then
            AddHandler DirectCast(inBlock, BaseSearchContainer).WasSetActive, AddressOf Me.ChildBlock_WasSetActive
            AddHandler DirectCast(inBlock, BaseSearchContainer).DragEnter, AddressOf Me.ChildBlock_DragEnter
            AddHandler DirectCast(inBlock, BaseSearchContainer).DragDrop, AddressOf Me.ChildBlock_DragDrop
            AddHandler DirectCast(inBlock, BaseSearchContainer).DragLeave, AddressOf Me.ChildBlock_DragLeave
            AddHandler DirectCast(inBlock, BaseSearchContainer).DragOver, AddressOf Me.ChildBlock_DragOver
            AddHandler DirectCast(inBlock, BaseSearchContainer).ContEnabledChanged, AddressOf Me.ChildBlock_ContEnabledChanged
        End If
    End Sub


#End Region

#Region "Size"

    ''' <summary>
    ''' Child widths depend on the client size that the base layout just settled, so they are
    ''' recomputed afterwards.
    ''' </summary>
    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()
        Me.ResizeChildBlocks()
    End Sub

    ''' <summary>
    ''' Every BaseBlock gets the same width. For example, a client width of 400 with ChildMargin
    ''' left 4 and right 4 gives 392. This holds even for "Simple" blocks whose own margin was set
    ''' differently.
    ''' </summary>
    Protected Overridable Sub ResizeChildBlocks()
        Dim newWidth As Integer
        For Each tmpBlock As Control In Me.Controls
            If TypeOf tmpBlock Is BaseBlock Then
                newWidth = Me.ClientSize.Width - childBlockMargin.Left - childBlockMargin.Right
                tmpBlock.Width = newWidth
            End If
        Next
    End Sub

#End Region

#Region "BlockSettigns (Operator, ..)"

    Public Overridable Sub SetBlockSettings()
        SetBlockSettings(True)
    End Sub

    ''' <summary>
    ''' The children are walked in StaticZIndex order. The first block gets empty, disabled operator
    ''' text because nothing precedes it; each later block gets an enabled operator showing its
    ''' selected text. The first block always receives SetChildSettings, and later blocks receive it
    ''' only when recursive is True. Non-top containers then re-attach their close bracket so it
    ''' sits after the blocks.
    ''' </summary>
    Public Overridable Sub SetBlockSettings(ByVal recursive As Boolean)
        Dim tmpList As Common.Collections.SortedObjectList
        Dim tmpBlock As BaseBlock
        If Not Me.noSetBlockSettings Then
            tmpList = Me.GetBlockList(0)
            tmpBlock = tmpList.First
            If tmpBlock IsNot Nothing Then
                tmpBlock.SetOperatorText("")
                tmpBlock.SetOperatorEnabled(False)
                Me.SetChildSettings(tmpBlock)
                tmpBlock = tmpList.Next
                While tmpBlock IsNot Nothing
                    tmpBlock.SetOperatorEnabled(True)
                    tmpBlock.SetOperatorSelectedText()
                    If recursive Then
                        Me.SetChildSettings(tmpBlock)
                    End If
                    tmpBlock = tmpList.Next
                End While
            End If
            If Not Me.isTopContainer Then
                Me.SetCloseBracket()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nested containers show an open bracket and leaf blocks show none. The close item is offered
    ''' only inside a nested container, because CloseBracketSelected moves blocks into Me.Parent,
    ''' which the top container cannot use.
    ''' </summary>
    Protected Overridable Sub SetChildSettings(ByVal inChild As BaseBlock)
        If TypeOf inChild Is BaseSearchContainer Then
            inChild.SetBracket(BracketItemType.open)
        Else
            inChild.SetBracket(BracketItemType.none)
        End If
        If isTopContainer Then
            inChild.RemoveBracketItem(BracketItemType.close)
        Else
            inChild.AddBracketItem(BracketItemType.close)
        End If
    End Sub


#Region "Close Bracket"

    ''' <summary>
    ''' Looks the button up by the name CreateCloseBracket gives it. The result is Nothing until
    ''' SetCloseBracket has added one.
    ''' </summary>
    Protected Function GetCloseBracket() As Common.Controls.SipDropDownButton
        Return DirectCast(Me.Controls("closeBracket"), Common.Controls.SipDropDownButton)
    End Function

    ''' <summary>
    ''' The Name set here is the key GetCloseBracket and SetCloseBracketText depend on. The size
    ''' starts at MinimumSize.
    ''' </summary>
    Protected Function CreateCloseBracket() As Common.Controls.SipDropDownButton
        Dim tmpCLoseBrac As New Common.Controls.SipDropDownButton
        tmpCLoseBrac.Items.Add("#rbrckt#")
        tmpCLoseBrac.Text = ")"
        tmpCLoseBrac.Name = "closeBracket"
        tmpCLoseBrac.Margin = New System.Windows.Forms.Padding(8, 0, 0, 7)
        tmpCLoseBrac.Size = tmpCLoseBrac.MinimumSize
        Return tmpCLoseBrac
    End Function

    ''' <summary>
    ''' Does nothing when no close bracket exists yet, for example on the top container.
    ''' </summary>
    Public Overridable Sub SetCloseBracketText(ByVal inText As String)
        Dim tmpCloseBrak As Common.Controls.SipDropDownButton = Me.GetCloseBracket
        If tmpCloseBrak IsNot Nothing Then
            tmpCloseBrak.Text = inText
        End If
    End Sub

    ''' <summary>
    ''' An existing button is removed and added again, so it moves to the end of Controls, after any
    ''' blocks added since. Its handler is detached first so ItemSelected is never wired twice.
    ''' </summary>
    Protected Overridable Sub SetCloseBracket()
        Dim tmpSipDrDownBtn As Common.Controls.SipDropDownButton = Me.GetCloseBracket
        If tmpSipDrDownBtn Is Nothing Then
            tmpSipDrDownBtn = Me.CreateCloseBracket
        Else
            RemoveHandler tmpSipDrDownBtn.ItemSelected, AddressOf Me.dropDownBracket_ItemSelected
            Me.Controls.Remove(tmpSipDrDownBtn)
        End If
        AddHandler tmpSipDrDownBtn.ItemSelected, AddressOf Me.dropDownBracket_ItemSelected
        Me.Controls.Add(tmpSipDrDownBtn)
    End Sub


#End Region

#End Region

#Region "EventHAndling"

    ''' <summary>
    ''' Only activation raises WasSetActive. The placeholder's color is synced on both activation
    ''' and deactivation.
    ''' </summary>
    Private Sub Me_ActiveStateChanged(ByVal isActive As Boolean) Handles Me.ActiveStateChanged
        If isActive Then
            RaiseEvent WasSetActive(Me)
        End If
        Me.SetDummyColor()
    End Sub

    ''' <summary>
    ''' Also called directly from btnSave_Click with Me as sender, which starts the bubbling.
    ''' </summary>
    Private Sub ChildBlock_ContEnabledChanged(ByVal sender As Object, ByVal isEnabled As Boolean)
        RaiseEvent ContEnabledChanged(sender, isEnabled)
    End Sub

    ''' <summary>
    ''' Removal runs the empty check and then a non-recursive SetBlockSettings. That way the block
    ''' that becomes first loses its operator.
    ''' </summary>
    Private Sub ChildBlock_Closing(ByVal sender As BaseBlock)
        Me.RemoveChildBlock(sender, False, True)
    End Sub

    ''' <summary>
    ''' The sender is accessed late-bound. A child becoming visible always drops the placeholder. A
    ''' child being hidden adds one only when IsLastBlockUnvisible holds.
    ''' </summary>
    Private Sub ChildBlock_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.visible Then
            Me.RemoveDummyPanel()
        Else
            If Me.IsLastBlockUnvisible Then
                Me.AddDummyPanel()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts BaseBlock children, the placeholder included. It is True only when exactly one exists
    ''' and that one is hidden. For example, with two children and one of them hidden, it returns
    ''' False.
    ''' </summary>
    Private Function IsLastBlockUnvisible() As Boolean
        Dim blockCount As Integer = 0
        Dim mainBlock As BaseBlock = Nothing
        Dim lastBlockUnvisible As Boolean = False
        For Each block As Control In Me.Controls
            If TypeOf block Is BaseBlock Then
                blockCount += 1
                If blockCount = 1 Then
                    mainBlock = DirectCast(block, BaseBlock)
                End If
            End If
        Next
        If blockCount = 1 Then
            If Not mainBlock.Visible Then
                lastBlockUnvisible = True
            End If
        End If
        Return lastBlockUnvisible
    End Function


    ''' <summary>
    ''' The four drag handlers only pass events upward unchanged, with the child's sender and args.
    ''' </summary>
    Private Sub ChildBlock_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        RaiseEvent DragEnter(sender, e)
    End Sub

    Private Sub ChildBlock_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        RaiseEvent DragDrop(sender, e)
    End Sub

    Private Sub ChildBlock_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DragLeave(sender, e)
    End Sub

    Private Sub ChildBlock_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        RaiseEvent DragOver(sender, e)
    End Sub

    Private Sub ChildBlock_WasSetActive(ByVal sender As BaseSearchContainer)
        RaiseEvent WasSetActive(sender)
    End Sub

    ''' <summary>
    ''' Dispatches on the chosen bracket item. Any other value, such as none, is ignored.
    ''' </summary>
    Protected Overridable Sub OnBracketSelected(ByVal sender As BaseBlock, ByVal selBrckt As BracketItemType)
        If selBrckt = BracketItemType.open Then
            Me.OpenBracketSelected(sender)
        ElseIf selBrckt = BracketItemType.close Then
            Me.CloseBracketSelected(sender)
        ElseIf selBrckt = BracketItemType.remove Then
            Me.RemoveBracketSelected(sender)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The list is sorted by StaticZIndex, which GetBlockListCol refreshes from ZIndex just before.
    ''' The order therefore reflects the z-order at the time of the call.
    ''' </summary>
    Protected Function GetBlockList(ByVal startPos As Integer) As Common.Collections.SortedObjectList
        Return New Common.Collections.SortedObjectList(Me.GetBlockListCol(startPos).Values, "StaticZIndex", Common.Collections.SortedObjectList.AttributeType.prop)
    End Function

    ''' <summary>
    ''' startPos is a pixel Top threshold. Example: a sender at Top 120 gives startPos 121, which
    ''' selects only the blocks below it. A value of 0 becomes -1000000, so every child qualifies
    ''' even with a negative Top. Only containers and search blocks are collected, so the
    ''' placeholder and the close bracket are left out, and empty BaseSimpleSearchBlock children are
    ''' skipped. Keys are ZIndex values, and Dictionary.Add throws on a repeated key.
    ''' </summary>
    Public Function GetBlockListCol(ByVal startPos As Integer) As Dictionary(Of Integer, Control)
        Dim tmpCol As New Dictionary(Of Integer, Control)
        Dim tmpCurZOrder As Integer = 0

        If startPos = 0 Then
            startPos = -1000000
        End If
        For Each testControl As Control In Me.Controls
            If TypeOf testControl Is BaseSearchContainer Then
                If testControl.Top >= startPos Then
                    tmpCurZOrder = DirectCast(testControl, BaseBlock).ZIndex
                    DirectCast(testControl, BaseBlock).StaticZIndex = tmpCurZOrder
                    tmpCol.Add(tmpCurZOrder, testControl)
                End If
            End If
            If TypeOf testControl Is BaseSearchBlock Then
                Dim tmpBaseSearchBlock As BaseSimpleSearchBlock = TryCast(testControl, BaseSimpleSearchBlock)
                If tmpBaseSearchBlock IsNot Nothing Then
                    If tmpBaseSearchBlock.CheckIsEmpty Then
                        Continue For
                    End If
                End If
                If testControl.Top >= startPos Then
                    tmpCurZOrder = DirectCast(testControl, BaseBlock).ZIndex
                    DirectCast(testControl, BaseBlock).StaticZIndex = tmpCurZOrder
                    tmpCol.Add(tmpCurZOrder, testControl)
                End If

            End If
        Next
        Return tmpCol
    End Function

#Region "Insert Blocks"

#Region "Insert"

    ''' <summary>
    ''' The blocks at or below yPos are captured before the new block is added. Each call to
    ''' SendToBack moves a captured block to the end of Controls, so in list order they end up after
    ''' the new block, which therefore takes their position.
    ''' </summary>
    Public Overridable Sub InsertBlock(ByVal inBlock As BaseBlock, ByVal yPos As Integer)
        Dim tmpList As Common.Collections.SortedObjectList = Me.GetBlockList(yPos)
        Dim tmpBlock As BaseBlock = tmpList.First
        Me.AddChildBlock(inBlock)
        While tmpBlock IsNot Nothing
            tmpBlock.SendToBack()
            tmpBlock = tmpList.Next
        End While
        Me.RemoveDummyPanel()
    End Sub

#End Region

#Region "OpenBracket"

    ''' <summary>
    ''' The blocks below the sender are captured first, and the same list is walked again from First
    ''' to re-add them. They are removed with noEmptyCheck True, so this container never shows a
    ''' placeholder in between. The new container starts with a placeholder, which its first
    ''' AddChildBlock removes. Both containers recompute their settings, and focus moves to the new
    ''' one.
    ''' </summary>
    Protected Overridable Sub OpenBracketSelected(ByVal sender As BaseBlock)
        Dim tmpList As Common.Collections.SortedObjectList = Me.GetBlockList(sender.Top + 1)
        Dim tmpNewCont As New ContFinal
        Dim tmpBlock As BaseBlock = tmpList.First

        tmpNewCont.AddDummyPanel()
        While tmpBlock IsNot Nothing
            Me.RemoveChildBlock(tmpBlock, True, False)
            tmpBlock = tmpList.Next
        End While

        Me.AddChildBlock(tmpNewCont)
        tmpBlock = tmpList.First
        While tmpBlock IsNot Nothing
            tmpNewCont.AddChildBlock(tmpBlock)
            tmpBlock = tmpList.Next
        End While
        Me.SetBlockSettings()
        tmpNewCont.SetBlockSettings()
        tmpNewCont.SetFocus()
    End Sub

#End Region

#Region "Closing Bracket"

    ''' <summary>
    ''' Me.Parent must be a BaseSearchContainer, or DirectCast throws. The parent's blocks below
    ''' this container are captured before the move. Sending them to back afterwards places the
    ''' moved blocks directly after this container. The parent is always recomputed; this container
    ''' gets a placeholder when emptied, or new settings otherwise.
    ''' </summary>
    Protected Overridable Sub CloseBracketSelected(ByVal sender As BaseBlock)
        Dim tmpCont As BaseSearchContainer = DirectCast(Me.Parent, BaseSearchContainer)
        Dim tmpList As Common.Collections.SortedObjectList = Me.GetBlockList(sender.Top + 1)
        Dim tmpMyList As Common.Collections.SortedObjectList = tmpCont.GetBlockList(Me.Top + 1)
        Dim tmpBlock As BaseBlock = tmpMyList.First
        tmpBlock = tmpList.First
        While tmpBlock IsNot Nothing
            Me.RemoveChildBlock(tmpBlock)
            tmpBlock = tmpList.Next
        End While
        tmpBlock = tmpList.First
        While tmpBlock IsNot Nothing
            tmpCont.AddChildBlock(tmpBlock)
            tmpBlock = tmpList.Next
        End While
        tmpBlock = tmpMyList.First
        While tmpBlock IsNot Nothing
            tmpBlock.SendToBack()
            tmpBlock = tmpMyList.Next
        End While
        If Me.CheckIsEmpty Then
            Me.AddDummyPanel()
        Else
            Me.SetBlockSettings()
        End If
        tmpCont.SetBlockSettings()
    End Sub

#End Region

#End Region

#Region "DummyPanel"

    Public Sub RemoveDummyPanel()
        Me.OnPreRemoveDummyPanel()
    End Sub

    ''' <summary>
    ''' Passes True, so the top container never gets a placeholder through this path.
    ''' </summary>
    Public Sub AddDummyPanel()
        Me.OnPreAddDummyPanel(True)
    End Sub

    ''' <summary>
    ''' Runs only when a control named pnlDummy exists. DirectCast throws if that control is not a
    ''' BaseBlock. Removal goes through RemoveChildBlock with its empty check. The activity handler
    ''' is detached before Dispose, and operators are then recomputed.
    ''' </summary>
    Protected Overridable Sub OnPreRemoveDummyPanel()
        Dim tmpPnlDummy As BaseBlock
        If Me.Controls.ContainsKey("pnlDummy") Then
            tmpPnlDummy = DirectCast(Me.Controls("pnlDummy"), BaseBlock)
            If tmpPnlDummy IsNot Nothing Then
                Me.RemoveChildBlock(tmpPnlDummy)
                RemoveHandler tmpPnlDummy.ActiveStateChanged, AddressOf Me.Dummy_ActiveStateChanged
                tmpPnlDummy.Dispose()
                Me.SetBlockSettings()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Passing False lets a derived class give the top container a placeholder too. The name check
    ''' keeps the count at most one.
    ''' </summary>
    Protected Overridable Sub OnPreAddDummyPanel(ByVal ignoreTopLevel As Boolean)
        Dim doAdd As Boolean = True
        If ignoreTopLevel AndAlso Me.isTopContainer Then
            doAdd = False
        End If
        If doAdd AndAlso Not Me.Controls.ContainsKey("pnlDummy") Then
            Me.OnAddDummyPanel(New DummyBlock(Me.childBlockMargin))
        End If
    End Sub

    ''' <summary>
    ''' Each handler is removed before it is added, so passing the same panel again does not wire it
    ''' twice. The placeholder's ActiveStateChanged drives this container's IsActive, so activating
    ''' the placeholder activates the container.
    ''' </summary>
    Protected Overridable Sub OnAddDummyPanel(ByVal inPnl As BasePanel)
        Me.RemoveHandlers(inPnl)
        Me.AddEventHandlers(inPnl)
        RemoveHandler inPnl.ActiveStateChanged, AddressOf Me.Dummy_ActiveStateChanged
        AddHandler inPnl.ActiveStateChanged, AddressOf Me.Dummy_ActiveStateChanged
        Me.Controls.Add(inPnl)
        Me.SetBlockSettings()
    End Sub

    ''' <summary>
    ''' Keeps the placeholder the same color as the container after an active-state change.
    ''' </summary>
    Private Sub SetDummyColor()
        Dim tmpPnlDummy As BaseBlock
        If Me.Controls.ContainsKey("pnlDummy") Then
            tmpPnlDummy = DirectCast(Me.Controls("pnlDummy"), BaseBlock)
            If tmpPnlDummy IsNot Nothing Then
                tmpPnlDummy.BackColor = Me.BackColor
            End If
        End If
    End Sub

    Private Sub Dummy_ActiveStateChanged(ByVal isActive As Boolean)
        Me.IsActive = isActive
    End Sub

#Region "Close Bracket"

    ''' <summary>
    ''' The sender is the child container whose bracket is removed. The blocks below it in this
    ''' container move into the sender, with noEmptyCheck True, and keep their order. The sender's
    ''' settings are recomputed, and its close text is set back to ")".
    ''' </summary>
    Protected Overridable Sub RemoveBracketSelected(ByVal sender As BaseSearchContainer)
        Dim tmpList As Common.Collections.SortedObjectList = Me.GetBlockList(sender.Top + 1)
        Dim tmpBlock As BaseBlock = tmpList.First
        While tmpBlock IsNot Nothing
            Me.RemoveChildBlock(tmpBlock, True)
            tmpBlock = tmpList.Next
        End While
        tmpBlock = tmpList.First
        While tmpBlock IsNot Nothing
            sender.AddChildBlock(tmpBlock)
            tmpBlock = tmpList.Next
        End While
        sender.SetBlockSettings()
        sender.SetCloseBracketText(")")
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Any BaseBlock, the placeholder included, makes this False. The result is also stored in
    ''' meIsEmpty for IsEmpty.
    ''' </summary>
    Protected Function CheckIsEmpty()
        Dim tmpIsEmpty As Boolean = True
        For Each tmpCont In Me.Controls
            If TypeOf tmpCont Is BaseBlock Then
                tmpIsEmpty = False
                Exit For
            End If
        Next
        Me.meIsEmpty = tmpIsEmpty
        Return tmpIsEmpty
    End Function


#Region " Works with Child for IsEnabled"

    ''' <summary>
    ''' The top container is never disabled. For the others, the base state changes first, and then
    ''' DoDisable cascades one level down.
    ''' </summary>
    Public Overrides Sub Disable()
        If Not Me.isTopContainer Then
            MyBase.Disable()
            DoDisable(True)
        End If
    End Sub

    ''' <summary>
    ''' With withChild True, leaf search blocks get a full Disable. Nested containers get
    ''' DoDisable(False), which locks their own controls but neither descends further nor calls the
    ''' base Disable. A failing child is reported and the loop goes on. Head controls are locked
    ''' only when the parent is not the top container, and DirectCast throws if the parent is not a
    ''' container.
    ''' </summary>
    Public Sub DoDisable(ByVal withChild As Boolean)
        If withChild Then
            If Me.btnSave IsNot Nothing Then Me.btnSave.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
            For Each lChild In Me.Controls
                Try
                    If TypeOf lChild Is BaseSearchBlock Then
                        DirectCast(lChild, BaseBlock).Disable()
                    ElseIf TypeOf lChild Is BaseSearchContainer Then
                        DirectCast(lChild, BaseSearchContainer).DoDisable(False)
                    End If
                Catch ex As Exception
                    Common.Diagnostics.ErrorReporting.ReportError(ex)
                End Try
            Next
        End If
        Me.SetCloseBracketEnabled(False)
        If txtTitle IsNot Nothing Then Me.txtTitle.ReadOnly = True


        If Me.Parent IsNot Nothing Then
            If Not DirectCast(Me.Parent, BaseSearchContainer).isTopContainer Then
                If Me.btnDrag IsNot Nothing Then Me.btnDrag.Enabled = False
                If Me.btnClose IsNot Nothing Then Me.btnClose.Enabled = False
                If Me.dropDownBracket IsNot Nothing Then Me.dropDownBracket.Enabled = False
                If Me.dropDownOperator IsNot Nothing Then Me.dropDownOperator.Enabled = False
                If Me.chkWholeFam IsNot Nothing Then Me.chkWholeFam.Enabled = False
                If Me.btnCitation IsNot Nothing Then Me.btnCitation.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike Disable, this has no top-container check.
    ''' </summary>
    Public Overrides Sub Enable()
        MyBase.Enable()
        DoEnable(True)
    End Sub

    ''' <summary>
    ''' Mirrors DoDisable, restoring the save style, the title and the head controls under the same
    ''' parent condition. Unlike DoDisable, it has no per-child error handling.
    ''' </summary>
    Public Sub DoEnable(ByVal withChild As Boolean)
        If withChild Then
            If Me.btnSave IsNot Nothing Then Me.btnSave.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.save
            For Each lChild In Me.Controls
                If TypeOf lChild Is BaseSearchBlock Then
                    DirectCast(lChild, BaseBlock).Enable()
                ElseIf TypeOf lChild Is BaseSearchContainer Then
                    DirectCast(lChild, BaseSearchContainer).DoEnable(False)
                End If
            Next
        End If
        Me.SetCloseBracketEnabled(True)
        If txtTitle IsNot Nothing Then Me.txtTitle.ReadOnly = False
        If Me.Parent IsNot Nothing Then
            If Not DirectCast(Me.Parent, BaseSearchContainer).isTopContainer Then
                If Me.btnDrag IsNot Nothing Then Me.btnDrag.Enabled = True
                If Me.btnClose IsNot Nothing Then Me.btnClose.Enabled = True
                If Me.dropDownBracket IsNot Nothing Then Me.dropDownBracket.Enabled = True
                If Me.dropDownOperator IsNot Nothing Then Me.dropDownOperator.Enabled = True
                If Me.chkWholeFam IsNot Nothing Then Me.chkWholeFam.Enabled = True
                If Me.btnCitation IsNot Nothing Then Me.btnCitation.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The top container skips only itself; recursion still reaches every nested container at any
    ''' depth. Each nested Enable or Disable also touches that container's direct children.
    ''' </summary>
    Public Overridable Sub SetRecursivEnabled(ByVal isEnabled As Boolean)
        If Not Me.isTopContainer Then
            If isEnabled Then
                Me.Enable()
            Else
                Me.Disable()
            End If
        End If
        For Each tmpControl As Control In Me.Controls
            If TypeOf tmpControl Is BaseSearchContainer Then
                DirectCast(tmpControl, BaseSearchContainer).SetRecursivEnabled(isEnabled)
            End If
        Next
    End Sub

    Protected Sub SetCloseBracketEnabled(ByVal inVal As Boolean)
        Dim tmpCloseBrak As Common.Controls.SipDropDownButton = Me.GetCloseBracket
        If tmpCloseBrak IsNot Nothing Then
            tmpCloseBrak.Enabled = inVal
        End If
    End Sub

#End Region

    ''' <summary>
    ''' AutoSize is turned off first so the fixed height of 22 is kept. OnExpand turns it back on so
    ''' the container regrows to fit its children.
    ''' </summary>
    Protected Overrides Sub OnCollapse()
        MyBase.OnCollapse()
        Me.AutoSize = False
        Me.Height = 22
    End Sub

    Protected Overrides Sub OnExpand()
        MyBase.OnExpand()
        Me.AutoSize = True
    End Sub

    ''' <summary>
    ''' Border lines are drawn for nested containers only.
    ''' </summary>
    Private Sub SearchContainer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If Not Me.isTopContainer Then
            Me.DrawBorderLine()
        End If
    End Sub

    ''' <summary>
    ''' Draws an open-topped frame 4 pixels inside the edges. For example, at 300 by 200 the lines
    ''' run from (4,24) to (4,196), then to (296,196), then up to (296,174).
    ''' </summary>
    Protected Overridable Sub DrawBorderLine()
        If Me.meShowBorderLines Then
            Dim g As Graphics = Me.CreateGraphics
            g.DrawLine(Pens.Gray, 4, 24, 4, Me.Height - 4)
            g.DrawLine(Pens.Gray, 4, Me.Height - 4, Me.Width - 4, Me.Height - 4)
            g.DrawLine(Pens.Gray, Me.Width - 4, Me.Height - 4, Me.Width - 4, Me.Height - 26)
            g.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' A placeholder block. Its name pnlDummy is the key every lookup uses. It has a fixed height
    ''' of 5 and no AutoSize, and GetBlockListCol never collects it, because GetSearch throws.
    ''' </summary>
    Private Class DummyBlock
        Inherits BaseBlock

        Public Sub New(ByVal inPadding As Padding)
            MyBase.New(True, False)
            Me.Name = "pnlDummy"
            Me.Margin = inPadding
            Me.AutoSize = False
            Me.Height = 5
        End Sub

        Public Overrides Sub ClearBlock()

        End Sub

        Public Overrides Function GetSearch() As SearchBase
            Throw New InvalidOperationException("DummyBlock can't contain a search")
        End Function

    End Class

    ''' <summary>
    ''' Intentionally empty override in this class.
    ''' </summary>
    Public Overrides Sub ClearBlock()
        ' base class does not implement
    End Sub

End Class
