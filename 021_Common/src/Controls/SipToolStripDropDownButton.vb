' Wraps a SipToolStripDropDownButtonControl in a ToolStripControlHost so it can sit in a tool
' strip, forwarding its properties and events. The hosted control is captured in
' OnSubscribeControlEvents, and every accessor goes through that reference. Enums here mirror the
' hosted control's enums and are converted by numeric value, so their members must keep the same
' numbers.
Imports Common.Controls
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Drawing

Namespace Controls
Public Class SipToolStripDropDownButton
    Inherits ToolStripControlHost

    Public Enum SipToolButtonBGStyle
        flat = 1
        style
    End Enum

    Public Enum SipToolButtonStyle
        MenuItem = 1
        ToolItem
    End Enum

    Public Enum SipDropDownButtonStyle
        DropDownButton = 1
        SplitButton
    End Enum

    ''' <summary>
    ''' Raised with this host item as sender, not the hosted control.
    ''' </summary>
    Public Event Click(ByVal sender As Object, ByVal e As EventArgs)

    Public Event CheckClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)


    ''' <summary>
    ''' WithEvents lets the Handles clauses below forward the hosted control's events.
    ''' </summary>
    Private WithEvents orgCtrl As SipToolStripDropDownButtonControl
    ''' <summary>
    ''' Kept only here; the hosted control is changed through ShowArrow, DropDownStyle and FixedText
    ''' instead.
    ''' </summary>
    Private meButtonStyle As SipToolButtonStyle = SipToolButtonStyle.ToolItem
    Public Sub New()
        MyBase.New(New SipToolStripDropDownButtonControl)



    End Sub

    Protected Overrides Sub OnSubscribeControlEvents(ByVal control As System.Windows.Forms.Control)

        orgCtrl = CType(control, SipToolStripDropDownButtonControl)
        ' The arrow is shown by default to match the ToolItem default of ButtonStyle.
        orgCtrl.ShowArrow = True

    End Sub

    Public Property ShowImage() As Boolean
        Get
            Return orgCtrl.ShowImage
        End Get
        Set(ByVal value As Boolean)
            orgCtrl.ShowImage = value
        End Set
    End Property


    Public Property ShowCheck() As Boolean
        Get
            Return orgCtrl.ShowCheck
        End Get
        Set(ByVal value As Boolean)
            orgCtrl.ShowCheck = value
        End Set
    End Property
    Public Property ButtonStyle() As SipToolButtonStyle
        Get
            Return meButtonStyle
        End Get
        Set(ByVal value As SipToolButtonStyle)
            meButtonStyle = value
            ' MenuItem hides the arrow, forces the plain drop-down style and fixes the text.
            ' Setting ToolItem afterwards only shows the arrow again; DropDownStyle and FixedText
            ' keep their menu values.
            If meButtonStyle = SipToolButtonStyle.MenuItem Then
                orgCtrl.ShowArrow = False
                Me.DropDownStyle = SipDropDownButtonStyle.DropDownButton
                Me.FixedText = True
            Else
                orgCtrl.ShowArrow = True
            End If
        End Set
    End Property

    Public Shadows Property DropDownStyle() As SipDropDownButtonStyle
        Get

            ' DropDownButton = 1 and SplitButton = 2 are cast by value, so both enums must keep
            ' these numbers.
            Return CType(orgCtrl.DropDownStyle, SipDropDownButtonStyle)
        End Get
        Set(ByVal value As SipDropDownButtonStyle)
            orgCtrl.DropDownStyle = CType(value, SipDropDownButton.SipDropDownButtonStyle)
            orgCtrl.Refresh()

        End Set
    End Property

    Public Property FixedText() As Boolean
        Get
            Return orgCtrl.FixedText
        End Get
        Set(ByVal value As Boolean)
            orgCtrl.FixedText = value
            orgCtrl.Refresh()
        End Set
    End Property

    Public Property BackGroundStyle() As SipToolButtonBGStyle
        Get
            Return CType(orgCtrl.BackGroundStyle, SipToolButtonBGStyle)
        End Get
        Set(ByVal value As SipToolButtonBGStyle)
            ' flat = 1 and style = 2 map one to one onto the hosted control's enum.
            orgCtrl.BackGroundStyle = CType(value, SipToolStripDropDownButtonControl.SipToolButtonBGStyle)
            orgCtrl.Refresh()
        End Set
    End Property

    Public ReadOnly Property Items() As System.Windows.Forms.ToolStripItemCollection
        Get
            ' Items added here live in the hosted control's own collection.
            Return orgCtrl.Items
        End Get
    End Property
    Public Overloads Property ButtonImage() As System.Drawing.Image
        Get
            Return orgCtrl.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            ' Goes through the hosted control's Image property, which also repaints it.
            orgCtrl.Image = value
        End Set
    End Property

    Private Sub orgCtrl_CheckClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles orgCtrl.CheckClicked
        ' The original sender is passed through unchanged, unlike Click.
        RaiseEvent CheckClicked(sender, e)

    End Sub

    Private Sub orgCtrl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles orgCtrl.Click
        RaiseEvent Click(Me, e)
    End Sub
End Class

End Namespace
