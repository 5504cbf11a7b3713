' Base form that relays key events from a SipFormKeyInput, remembers its size, location and
' maximized state through a shared IPositionSaver, and wraps taskbar progress. Bounds are saved
' when the form hides or closes (SetRectangle), and reapplied each time it becomes visible
' (OnVisibleChanged, SetPosition, GetRectangle, ValidateRect). The saved rectangle is keyed by
' WindowRectName, derived from the form's Name. meIsDisplayed records whether ShowForm has shown
' the form with force, and a later non-forced ShowForm shows it only then. With
' DoNotUnloadOnClose, a close by the user becomes a hide.
Imports Common.Tools
Imports Common.WindowsAPI

Namespace Forms
Public Class SipSimpleForm
    Inherits Windows.Forms.Form

#Region "Events"
    Shared Event WindowMessageReceived(ByRef msg As String)
    Public Event KeyCombinationPressed(k As Keys)
    Public Event KeyPressed(e As KeyEventArgs)
#End Region

    ''' <summary>
    ''' Created lazily by InitKeyInput on Load or on the first AddKeyCombination, or replaced
    ''' through KeyInput.
    ''' </summary>
    Protected WithEvents meKeyInput As SipFormKeyInput = Nothing

    Protected meIsDisplayed As Boolean = False 'Used to show form only one time if it is active, without changing position etc
    Dim meTaskBar As DWM.TaskBarList = New DWM.TaskBarList(Me)

    ''' <summary>
    ''' When True, OnFormClosing cancels the close and hides the form instead.
    ''' </summary>
    Dim meDoNotUnloadOnClose As Boolean = False
    Dim meRememberPosition As Boolean = True
    ''' <summary>
    ''' Shared by all forms; while it is Nothing, bounds are neither saved nor loaded.
    ''' </summary>
    Public Shared PositionSaver As IPositionSaver

    Private Sub keyInput_KeyCombinationPressed(k As Keys)
        RaiseEvent KeyCombinationPressed(k)
    End Sub

    Private Sub keyInput_KeyPressed(e As KeyEventArgs)
        RaiseEvent KeyPressed(e)
    End Sub

    Private Sub SipSimpleForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        InitKeyInput()
    End Sub

    Protected Sub AddKeyCombination(k As Keys)
        InitKeyInput()
        meKeyInput.AddKeyCombination(k)
    End Sub

    ''' <summary>
    ''' Removing each handler before adding it keeps exactly one subscription per event, even though
    ''' this runs on Load and on every AddKeyCombination; removing a handler that is not attached
    ''' does nothing.
    ''' </summary>
    Private Sub InitKeyInput()
        If meKeyInput Is Nothing Then
            meKeyInput = New SipFormKeyInput(Me)
        End If

        RemoveHandler meKeyInput.KeyCombinationPressed, AddressOf keyInput_KeyCombinationPressed
        AddHandler meKeyInput.KeyCombinationPressed, AddressOf keyInput_KeyCombinationPressed
        RemoveHandler meKeyInput.KeyPressed, AddressOf keyInput_KeyPressed
        AddHandler meKeyInput.KeyPressed, AddressOf keyInput_KeyPressed
    End Sub

    Public Property KeyInput As SipFormKeyInput
        Get
            Return Me.meKeyInput
        End Get
        Set(value As SipFormKeyInput)
            ' A new input set here gets this form's relay handlers at once, and the previous input
            ' loses them.
            If meKeyInput IsNot Nothing Then
                RemoveHandler meKeyInput.KeyCombinationPressed, AddressOf keyInput_KeyCombinationPressed
                RemoveHandler meKeyInput.KeyPressed, AddressOf keyInput_KeyPressed
            End If
            Me.meKeyInput = value
            ' value must not be Nothing, since AddForm is called on it straight away.
            meKeyInput.AddForm(Me)
            InitKeyInput()
        End Set
    End Property

    Public Property RememberPosition As Boolean
        Set(value As Boolean)
            meRememberPosition = value
        End Set
        Get
            Return meRememberPosition
        End Get
    End Property

    Public Property DoNotUnloadOnClose As Boolean
        Get
            Return meDoNotUnloadOnClose
        End Get
        Set(value As Boolean)
            meDoNotUnloadOnClose = value
        End Set
    End Property

    Public Sub SetEnabled(isEnabled As Boolean)
        ' Invoke needs a window handle. Without one the children are set directly; otherwise the
        ' call runs on the UI thread and waits for it to finish.
        If IsHandleCreated Then
            Invoke(New MethodInvoker(Sub() INVOKE_SetEnabled(isEnabled)))
        Else
            INVOKE_SetEnabled(isEnabled)
        End If
    End Sub

    ''' <summary>
    ''' Only direct children are set; nested controls follow the Enabled state of their container.
    ''' </summary>
    Private Sub INVOKE_SetEnabled(isEnabled As Boolean)

        For Each c As Control In Me.Controls
            c.Enabled = isEnabled
        Next
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        MyBase.OnFormClosing(e)

        ' The bounds are saved on every close attempt, including one that is turned into a hide
        ' below.
        SetRectangle(New FormRectangle(Me.Size, Me.Location))

        ' Cleared so that a later ShowForm without force does not bring the form back.
        meIsDisplayed = False

        ' Application exit and Windows shutdown must be allowed to close the form, so only other
        ' close reasons are cancelled.
        If DoNotUnloadOnClose AndAlso e.CloseReason <> CloseReason.ApplicationExitCall AndAlso e.CloseReason <> CloseReason.WindowsShutDown Then
            e.Cancel = True
            Hide()
        End If
    End Sub

    Protected Overrides Sub OnLoad(e As System.EventArgs)
        ' Set before the base OnLoad raises Load, so Load handlers see this light grey and can
        ' still override it.
        Me.BackColor = System.Drawing.Color.FromArgb(255, 240, 240, 240)
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnVisibleChanged(e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        ' This also runs when the form is hidden, but SetPosition acts only while visible, so each
        ' showing moves the form to its saved bounds.
        SetPosition()
    End Sub

    Private Sub SetPosition()
        If Not Me.DesignMode AndAlso Me.Visible Then
            Dim r As FormRectangle = GetRectangle()

            ' An all-zero rectangle means nothing was loaded, and the form keeps its designer size
            ' and location.
            If Not r.IsNull Then
                Me.Size = r.Size
                Me.Location = r.Location

                ' The normal bounds are applied before maximizing, so restoring the window returns
                ' it to the saved bounds.
                If r.IsMaximized Then
                    Me.WindowState = FormWindowState.Maximized
                End If
            End If
        End If
    End Sub

    Public ReadOnly Property WindowRectName As String
        Get
            ' For example " Main Form " becomes "Main_Form"; forms with the same Name share one
            ' saved rectangle.
            Return Me.Name.Trim().Replace(" ", "_")
        End Get
    End Property

    ''' <summary>
    ''' Changes r in place, which works because FormRectangle is a class. A rectangle lying wholly
    ''' on any screen is left alone. Otherwise it is clamped to the primary screen: the location
    ''' first, then the size. On a 1920 by 1080 primary screen at 0,0, a 800 by 600 rectangle at X
    ''' 1500 keeps its X, but its right edge 2300 exceeds 1920, so its width becomes 420.
    ''' </summary>
    Private Sub ValidateRect(r As FormRectangle)
        For Each scr As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens()
            If (scr.Bounds.X <= r.X AndAlso r.Right <= scr.Bounds.Right AndAlso scr.Bounds.Y <= r.Y AndAlso r.Bottom <= scr.Bounds.Bottom) Then
                Return
            End If
        Next

        Dim primScreen As System.Windows.Forms.Screen = System.Windows.Forms.Screen.PrimaryScreen

        If Not r.IsMaximized Then
            If r.Location.X > primScreen.Bounds.Right Then r.Location.X = primScreen.Bounds.X
            If r.Location.Y > primScreen.Bounds.Bottom Then r.Location.Y = primScreen.Bounds.Y

            If r.Location.X < primScreen.Bounds.X Then r.Location.X = primScreen.Bounds.X
            If r.Location.Y < primScreen.Bounds.Y Then r.Location.Y = primScreen.Bounds.Y


            If (r.Location.X + r.Size.Width) > primScreen.Bounds.Right Then r.Size.Width = (primScreen.Bounds.Right - r.Location.X)
            If (r.Location.Y + r.Size.Height) > primScreen.Bounds.Bottom Then r.Size.Height = (primScreen.Bounds.Bottom - r.Location.Y)
        Else
            ' A maximized rectangle is reset to the primary screen's working area.
            r.Location.X = primScreen.WorkingArea.X
            r.Location.Y = primScreen.WorkingArea.Y

            r.Size = primScreen.WorkingArea.Size
        End If
    End Sub

    Public Overridable Overloads Sub Hide(ByVal doKill As Boolean)
        ' doKill also clears meIsDisplayed, so a later non-forced ShowForm leaves the form hidden.
        If doKill Then meIsDisplayed = False
        Hide()
    End Sub

    Public Overridable Overloads Sub Hide()
        ' Saving only while visible keeps a second Hide from overwriting the saved bounds with
        ' those of an already hidden form.
        If Visible Then
            SetRectangle(New FormRectangle(Me.Size, Me.Location))
        End If

        MyBase.Hide()
    End Sub

    Public Overridable Overloads Sub ShowForm(ByVal owner As System.Windows.Forms.IWin32Window, Optional force As Boolean = False)
        Try
            ' Hiding first saves the current bounds; the Show below makes the form visible again,
            ' which runs SetPosition and moves it to the saved rectangle.
            Hide()

            If force Then
                If owner Is Nothing Then
                    Show()
                Else
                    Show(owner)
                End If

                If Me.WindowState = FormWindowState.Minimized Then
                    Me.WindowState = FormWindowState.Normal
                End If

                meIsDisplayed = True
            Else
                ' Without force, the form is shown only if an earlier forced ShowForm marked it
                ' displayed and nothing has cleared that since.
                If meIsDisplayed Then
                    If owner Is Nothing Then
                        Show()
                    Else
                        Show(owner)
                    End If

                    If Me.WindowState = FormWindowState.Minimized Then
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are reported but not rethrown, so the caller carries on as if the call
            ' succeeded.
            Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Public Overridable Overloads Sub Show()
        MyBase.Show()
    End Sub

    Public Overridable Overloads Sub Show(ByVal owner As System.Windows.Forms.IWin32Window)
        MyBase.Show(owner)
    End Sub

#Region "Windows 7 taskbar"
    ''' <summary>
    ''' These members delegate to the TaskBarList built with this form.
    ''' </summary>
    Public Property TaskProgressMax As Integer
        Get
            Return Me.meTaskBar.ProgressMaximum
        End Get
        Set(value As Integer)
            Me.meTaskBar.ProgressMaximum = value
        End Set
    End Property

    Public Property TaskProgressVal As Integer
        Get
            Return Me.meTaskBar.ProgressValue
        End Get
        Set(value As Integer)
            Me.meTaskBar.ProgressValue = value
        End Set
    End Property

    Public Property TaskProgressState As WindowsAPI.Constants.TBPFLAG
        Get
            Return Me.meTaskBar.ProgressState
        End Get
        Set(value As WindowsAPI.Constants.TBPFLAG)
            meTaskBar.ProgressState = value
        End Set
    End Property

    Public ReadOnly Property TaskBar As DWM.TaskBarList
        Get
            Return meTaskBar
        End Get
    End Property

    Public Sub FlashWindow()
        meTaskBar.FlashWindow()
    End Sub

    Public Sub CreateHandle()
        Try
            ' Creating the handle early lets SetEnabled go through Invoke before the form is first
            ' shown.
            If Not IsHandleCreated Then
                MyBase.CreateHandle()
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

#End Region

#Region "Save position of rectangle"
    Private Sub SetRectangle(rect As FormRectangle)
        If meRememberPosition Then
            If Not WindowState = FormWindowState.Minimized Then 'Do not remember Minimized Size/Location of form
                If Not PositionSaver Is Nothing Then
                    ' When the form is maximized, the stored size and location are the restore
                    ' bounds, saved together with the flag.
                    If WindowState = FormWindowState.Maximized Then rect = New FormRectangle(RestoreBounds.Size, RestoreBounds.Location)
                    ' The last argument stores whether the form is maximized, which GetRectangle
                    ' later feeds to SetPosition.
                    PositionSaver.Save(WindowRectName, rect.Size.Width, rect.Size.Height, rect.Location.X, rect.Location.Y, Me.WindowState = FormWindowState.Maximized)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the all-zero rectangle that SetPosition treats as empty when remembering is off, no
    ''' saver is set, or Load returns False; loaded values are passed through ValidateRect first.
    ''' </summary>
    Private Function GetRectangle() As FormRectangle
        If meRememberPosition Then
            Dim r As New FormRectangle(New System.Drawing.Size(0, 0), New System.Drawing.Point(0, 0))
            Dim iWidth As Integer, iHeight As Integer, iLeft As Integer, iTop As Integer, isMaximized As Boolean
            If Not PositionSaver Is Nothing Then
                If PositionSaver.Load(WindowRectName, iWidth, iHeight, iLeft, iTop, isMaximized) Then
                    r.Size.Width = iWidth
                    r.Size.Height = iHeight
                    r.Location.X = iLeft
                    r.Location.Y = iTop
                    r.IsMaximized = isMaximized
                    ValidateRect(r)

                End If
            End If

            Return r

        Else
            Return New FormRectangle(New System.Drawing.Size(0, 0), New System.Drawing.Point(0, 0)) 'Respect control-sizes/locations from Design
        End If

    End Function

    ''' <summary>
    ''' A class rather than a structure, so ValidateRect's changes reach GetRectangle's copy.
    ''' </summary>
    Private Class FormRectangle
        Public Size As System.Drawing.Size
        Public Location As System.Drawing.Point
        Public IsMaximized As Boolean = False

        Public ReadOnly Property X As Integer
            Get
                Return Location.X
            End Get
        End Property

        Public ReadOnly Property Y As Integer
            Get
                Return Location.Y
            End Get
        End Property

        Public ReadOnly Property Right As Integer
            Get
                Return Location.X + Size.Width
            End Get
        End Property

        Public ReadOnly Property Bottom As Integer
            Get
                Return Location.Y + Size.Height
            End Get
        End Property


        Public Sub New(inSize As System.Drawing.Size, inLocation As System.Drawing.Point)
            Me.Size = inSize
            Me.Location = inLocation
            ' A height or width below 1 is stored as 0, so a height of -5 becomes 0.
            If Me.Size.Height < 1 Then
                Me.Size.Height = 0
            End If

            If Me.Size.Width < 1 Then
                Me.Size.Width = 0
            End If
        End Sub

        Public ReadOnly Property IsNull() As Boolean
            Get
                ' True only when both size and location are empty: 0 by 0 at (0,0) is null, but 0
                ' by 0 at (10,10) is not.
                If Me.Size.IsEmpty And Me.Location.IsEmpty Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property
    End Class

#End Region

End Class
End Namespace
