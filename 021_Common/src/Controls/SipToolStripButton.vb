' Hosts a SipToolStripButtonControl inside a ToolStrip, passes its background style and image
' through, and re-raises its Click with this item as sender. The base constructor receives the new
' control and later hands it to OnSubscribeControlEvents, where assigning the WithEvents field
' hooks Click. The hosted control is repainted whenever the strip that currently owns this item
' paints.
Namespace Controls
Public Class SipToolStripButton
    Inherits System.Windows.Forms.ToolStripControlHost

    Public Enum SipToolButtonBGStyle
        flat = 1
        style = 2
    End Enum

    Private WithEvents orgCtrl As SipToolStripButtonControl
    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub New()
        MyBase.New(New SipToolStripButtonControl)
    End Sub

    Protected Overrides Sub OnSubscribeControlEvents(ByVal control As Control)
        Me.orgCtrl = CType(control, SipToolStripButtonControl)
    End Sub

    Property BackGroundStyle() As SipToolButtonBGStyle
        Get
            ' The two enums are converted by numeric value, so flat and style map to the hosted
            ' enum's members with values 1 and 2.
            Return CType(Me.orgCtrl.BackGroundStyle, SipToolButtonBGStyle)
        End Get

        Set(ByVal value As SipToolButtonBGStyle)
            Me.orgCtrl.BackGroundStyle = CType(value, SipToolStripButtonControl.SipToolButtonBGStyle)
            Me.orgCtrl.Refresh()
        End Set
    End Property

    Public Property ButtonImage() As Image
        Get
            Return Me.orgCtrl.Image
        End Get

        Set(ByVal value As Image)
            Me.orgCtrl.Image = value
        End Set
    End Property

    Private Sub orgCtrl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles orgCtrl.Click
        RaiseEvent Click(Me, e)
    End Sub

    Protected Overrides Sub OnParentChanged(ByVal oldParent As System.Windows.Forms.ToolStrip, ByVal newParent As System.Windows.Forms.ToolStrip)
        MyBase.OnParentChanged(oldParent, newParent)
        ' The Paint handler moves from the old strip to the new one, so only the current owner
        ' triggers repaints and a removed item stays unhooked.
        If oldParent IsNot Nothing Then
            RemoveHandler oldParent.Paint, AddressOf MeParent_Paint
        End If
        If newParent IsNot Nothing Then
            AddHandler newParent.Paint, AddressOf MeParent_Paint
        End If
    End Sub

    Private Sub MeParent_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

        If IsNothing(Me.orgCtrl) = False Then
            Me.orgCtrl.Refresh()
        End If
    End Sub
End Class
End Namespace
