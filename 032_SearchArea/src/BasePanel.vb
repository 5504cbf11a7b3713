''' <summary>
''' Turns a top-down, non-wrapping FlowLayoutPanel into a selectable panel whose active state shows
''' as its background colour and is reported through ActiveStateChanged. Init sets the layout and
''' colour and enables activation. When child mouse handling is on, each added control and its later
''' descendants forward Click and MouseLeave to the panel. A click activates the panel, Leave
''' deactivates it, and the SetIsActive overloads let callers set the state, optionally without the
''' event. The Perform methods let outside code run the panel's own base event handlers.
''' </summary>
Public Class BasePanel
  Inherits FlowLayoutPanel

  Public Event ActiveStateChanged(ByVal isActive As Boolean)

  ''' <summary>
  ''' Backing field of IsActive; writing it directly skips the colour change and the event.
  ''' </summary>
  Public meIsActive As Boolean

  Protected actionOnChildMouseEvents As Boolean
  Protected automatikLayout As Boolean

  Protected activeBgColor As Color = Color.FromArgb(138, 199, 247)
  Protected inactiveBgColor As Color = Color.FromArgb(188, 236, 254)
  Protected bgColor As Color = Color.FromArgb(235, 235, 235)

  ''' <summary>
  ''' True only inside SetIsActive(isActive, noEvent); it makes the IsActive setter skip the event
  ''' and is reset to False right after.
  ''' </summary>
  Private noEventOnSetActive As Boolean = False
  Private meMayBeActive As Boolean


  ''' <summary>
  ''' Skips Init, so MayBeActive stays False and every state change is ignored until a subclass
  ''' calls Init.
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(ByVal iActionOnChildMouseEvents As Boolean, _
     ByVal iAutomatikLayout As Boolean, _
     ByVal iAutoSize As Boolean)
    Init(iActionOnChildMouseEvents, iAutomatikLayout, iAutoSize)
  End Sub

  Protected Sub Init(ByVal iActionOnChildMouseEvents As Boolean, _
     ByVal iAutomatikLayout As Boolean, _
     ByVal iAutoSize As Boolean)


    actionOnChildMouseEvents = iActionOnChildMouseEvents
    automatikLayout = iAutomatikLayout
    Me.BorderStyle = Windows.Forms.BorderStyle.None
    Me.BackColor = bgColor
    Me.FlowDirection = Windows.Forms.FlowDirection.TopDown
    Me.WrapContents = False
    ' With automatic layout off, layout stays suspended until something resumes it.
    If automatikLayout Then
      Me.ResumeLayout()
    Else
      Me.SuspendLayout()
    End If
    Me.AutoSize = iAutoSize

    MayBeActive = True
  End Sub

  Public Property MayBeActive As Boolean
    Get
      Return meMayBeActive
    End Get
    Set(ByVal value As Boolean)
      meMayBeActive = value
    End Set
  End Property

  Public Property ActiveBackgroundColor As Color
    Get
      Return activeBgColor
    End Get
    Set(ByVal value As Color)
      activeBgColor = value
    End Set
  End Property

  Protected Sub CTRL_ControlAdded(ByVal sender As System.Object, _
           ByVal e As ControlEventArgs) Handles Me.ControlAdded
    Dim c As Control = e.Control
    If actionOnChildMouseEvents Then
      ' Hooking the child's own ControlAdded makes controls added to it later get the same
      ' handlers, so any depth of descendants is covered.
      AddHandler c.ControlAdded, AddressOf CTRL_ControlAdded
      AddHandler c.MouseLeave, AddressOf ControlMouseLeave
      AddHandler c.Click, AddressOf ControlClick
    End If

    If TypeOf c Is Button Then
      ' The button keeps its visual-style background instead of showing the panel's changing
      ' BackColor.
      DirectCast(c, Button).UseVisualStyleBackColor = True
    End If

  End Sub

  Private Sub SipPanel_Click(sender As Object, e As System.EventArgs) Handles MyBase.Click
    ControlClick(sender, e)
  End Sub

  ''' <summary>
  ''' Click path for the panel itself and for hooked descendants, so sender may be a child control.
  ''' </summary>
  Protected Overridable Sub ControlClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click

    If MayBeActive Then
      IsActive = True
      RaiseEvent ActiveStateChanged(IsActive)
      Me.BackColor = activeBgColor
    End If

  End Sub

  ''' <summary>
  ''' Leave fires once focus moves outside the panel and all of its children.
  ''' </summary>
  Protected Sub SipSearchPanel_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Leave
    If MayBeActive Then
      IsActive = False
      RaiseEvent ActiveStateChanged(IsActive)
      Me.BackColor = bgColor
    End If
  End Sub

  Protected Sub ControlMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
    ' An active panel keeps its colour when the mouse leaves a child; only an inactive one is
    ' reset.
    If MayBeActive AndAlso Not IsActive Then
      Me.BackColor = bgColor
    End If
  End Sub

  Public Overridable Overloads Sub SetIsActive(ByVal isActive As Boolean, ByVal noEvent As Boolean)
    ' The flag is set only for this one assignment, so later IsActive writes raise the event
    ' again.
    If MayBeActive Then
      noEventOnSetActive = noEvent
      Me.IsActive = isActive
      noEventOnSetActive = False
    End If
  End Sub

  Public Overridable Overloads Sub SetIsActive(ByVal isActive As Boolean)
    If MayBeActive Then
      Me.IsActive = isActive
    End If
  End Sub

  Public Property IsActive As Boolean
    Get
      Return meIsActive
    End Get
    Set(ByVal value As Boolean)
      ' With MayBeActive False the new value is dropped and the getter keeps returning the old
      ' state.
      If MayBeActive Then
        meIsActive = value
        If meIsActive Then
          Me.BackColor = activeBgColor
        Else
          Me.BackColor = bgColor
        End If
        If Not noEventOnSetActive Then
          RaiseEvent ActiveStateChanged(meIsActive)
        End If
      End If
    End Set
  End Property

  Public Sub PerformMouseClick()
    ' The mouse helpers pass Nothing as event args, so handlers they reach must not read e.
    MyBase.OnClick(Nothing)
  End Sub

  Public Sub PerformDragEnter(ByVal e As DragEventArgs)
    MyBase.OnDragEnter(e)
  End Sub

  Public Sub PerformDragDrop(ByVal e As DragEventArgs)
    MyBase.OnDragDrop(e)
  End Sub

  Public Sub PerformDragOver(ByVal e As DragEventArgs)
    MyBase.OnDragOver(e)
  End Sub

  Public Sub PerformDragLeave(ByVal e As EventArgs)
    MyBase.OnDragLeave(e)
  End Sub

  Public Sub PerformMouseMove()
    MyBase.OnMouseMove(Nothing)
  End Sub

  Public Sub PerformMouseLeave()
    MyBase.OnMouseLeave(Nothing)
  End Sub


End Class
