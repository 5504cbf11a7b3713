' A column header panel docked to the left at the column's width. It holds a header button that
' fills it and a two-pixel splitter strip on its right edge. Pressing the strip records the
' pointer X, and each move while pressed widens or narrows the header by the offset from that
' point. Releasing raises SplitterMoved, which SipListColumnPanel handles by refitting its dynamic
' columns.
Namespace Controls
''' <summary>
''' Column header for SipList
''' contains a SipButton 
''' and a splitter panel or div
''' </summary>
''' <remarks></remarks>
Public Class SipListColumnHeader
    Inherits Panel

#Region " private vars "
    Private mInfo As SipColumnInfo = Nothing
    Private mHeaderButton As Control = Nothing
    Private WithEvents mResizePanel As New Panel
    Private mDown As Boolean = False
    Private mX As Integer = 0
#End Region
#Region " public events "
    Public Event SplitterMoved()
#End Region
#Region " constructors "
    Sub New(ci As SipColumnInfo)
        mInfo = ci
        Init(ci)
    End Sub
#End Region

#Region " private methods "
    ''' <summary>
    ''' creates button child
    ''' creates a fake split mHeaderButton
    ''' </summary>
    ''' <param name="ci"></param>
    ''' <remarks></remarks>
    Private Sub Init(ci As SipColumnInfo)
        Me.Name = ci.Index.ToString
        Me.Dock = DockStyle.Left
        Me.Width = ci.Width

        mResizePanel.Width = 2
        mResizePanel.Dock = DockStyle.Right
        mResizePanel.BackColor = Color.FromArgb(255, 245, 245, 245)
        mResizePanel.Cursor = Cursors.VSplit
        ' A disabled strip gets no mouse events, so a column whose info is not resizable cannot be
        ' dragged.
        mResizePanel.Enabled = ci.Resizable


        ' This is called from the constructor, so an override runs before its own class's field
        ' initializers and must not rely on them.
        mHeaderButton = CreateHeaderButton(ci) 
        mHeaderButton.Dock = DockStyle.Fill
        Me.Controls.Add(mHeaderButton)

        Me.Controls.Add(mResizePanel)
    End Sub

    Protected Overridable Function CreateHeaderButton(ByVal ci As SipColumnInfo) As Control
        Return New SipToolStripButtonControl With {.Name = ci.Index.ToString, _
                                                   .Text = ci.Text, _
                                                   .UseFixedBackColor = True, _
                                                   .FixedBackColor = Color.White, _
                                                   .Font = New Font("Verdana", 9, FontStyle.Regular)}
    End Function

    Public ReadOnly Property ColumnInfo As SipColumnInfo
        Get
            Return mInfo
        End Get
    End Property

    Private Sub mResizePanel_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles mResizePanel.MouseDown
        mDown = True
        ' X is relative to the strip, which moves with the header's right edge, so each move adds
        ' only the new offset: pressed at 1 and moved to 6, the header grows by 5 and the strip
        ' follows it.
        mX = e.X
    End Sub

    Private Sub mResizePanel_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles mResizePanel.MouseUp
        mDown = False
        RaiseEvent SplitterMoved()
    End Sub

    Private Sub mResizePanel_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles mResizePanel.MouseMove
        If mDown Then
            Me.Width = Me.Width + (e.X - mX)
        End If
    End Sub
#End Region

End Class
End Namespace
