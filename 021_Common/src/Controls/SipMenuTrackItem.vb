' Turns a menu item into a horizontal slider that picks a whole number from 0 to MaxValue by
' pointer position. A press inside the track area starts a drag and sets the value, moves update
' it while the button is held, and the release ends the drag. ValueChange fires on each step with
' the old and new values, and ValueChanged fires once on release. CalculateVal and IsInTrackArea
' must use identical track geometry.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Controls
Public Class SipMenuTrackItem
    Inherits ToolStripMenuItem

    ''' <summary>
    ''' The public fields back the properties. Writing them directly skips the ValueChanged event
    ''' that the Value setter raises.
    ''' </summary>
    Public meValue As Long = 3
    Public meMaxValue As Long = 10
    Public meShowCheck As Boolean = True
    ''' <summary>
    ''' Set only by a press inside the track and cleared on release, so moves and the release act
    ''' only during a drag that began on the track.
    ''' </summary>
    Private canTrack As Boolean = False

    Public Event ValueChange(ByVal sender As Object, ByVal oldVal As Long, ByVal newVal As Long)
    Public Event ValueChanged(ByVal sender As Object, ByVal newVal As Long)

    Public Property Value() As Long
        Get
            Return meValue
        End Get
        Set(ByVal value As Long)
            Me.meValue = value
            RaiseEvent ValueChanged(Me, value)
        End Set
    End Property

    Public Property MaxValue() As Long
        Get
            Return meMaxValue
        End Get
        Set(ByVal value As Long)
            Me.meMaxValue = value
        End Set
    End Property

    Public Property ShowCheck() As Boolean
        Get
            Return meShowCheck
        End Get
        Set(ByVal value As Boolean)
            meShowCheck = value
        End Set
    End Property

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' A press outside the track behaves like an ordinary menu item click and starts no drag.
        If IsInTrackArea(Me) Then
            canTrack = True
            Dim newVal As Integer = 0
            newVal = CalculateVal(Me)
            If newVal > -1 Then
                ' The event is raised before the assignment, so handlers still read the old value
                ' from meValue.
                RaiseEvent ValueChange(Me, meValue, newVal)
                meValue = newVal
            End If
        End If
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Reports the value left by the last press or move. The mouse paths write meValue
        ' directly, so this is their only ValueChanged.
        If canTrack Then RaiseEvent ValueChanged(Me, Value)
        canTrack = False
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal mea As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(mea)
        Dim newVal As Integer = 0
        If canTrack Then
            newVal = CalculateVal(Me, True)
            If newVal > -1 Then
                RaiseEvent ValueChange(Me, meValue, newVal)
                meValue = newVal
            End If
            ' Repaints just this item's rectangle in the owning menu so the new position shows
            ' during the drag.
            Me.Owner.Invalidate(Me.Bounds)
        End If
    End Sub

    ''' <summary>
    ''' Maps the cursor's x position in the owner's client area to a value. It returns -1 on a press
    ''' outside the track, and clamps to 0 or MaxValue during a move. itm is late-bound.
    ''' </summary>
    Private Function CalculateVal(ByVal itm As Object, Optional ByVal isMove As Boolean = False) As Integer
        Const xMargin As Integer = 8
        Const marginImg As Integer = 25
        Const marginCheck As Integer = 25

        Dim newValPct As Double = 0
        Dim newVal As Integer = 0
        Dim xPos As Integer = 0
        Dim xStart As Integer = xMargin

        Dim g As Graphics = itm.Owner.CreateGraphics
        Dim m As String = itm.MaxValue.ToString
        Dim f As Font = itm.Font
        Dim s As SizeF = Me.Size
        Dim sf As New StringFormat(StringFormatFlags.NoWrap)
        Dim t As Integer
        Dim mf As SizeF
        t = itm.MaxValue.ToString.Length
        Dim a As Integer = 1
        mf = g.MeasureString(m, f, s, sf, t, a)
        sf.Dispose()
        g.Dispose()

        ' The owner must be a ToolStripDropDownMenu, or this cast throws. Each visible margin
        ' shifts the track start right by 25 pixels.
        If CType(itm.Owner, ToolStripDropDownMenu).ShowImageMargin Then
            xStart += marginImg
        End If
        If CType(itm.Owner, ToolStripDropDownMenu).ShowCheckMargin Then
            xStart += marginCheck
        End If

        ' Track width is the item width less the start offset, 18 pixels, and the measured width
        ' of the MaxValue text. For example, 200 - 58 - 18 - 14 gives 110.
        Dim tw As Integer = itm.Width - xStart - 18 - mf.Width
        Dim mousePos = itm.Owner.PointToClient(Cursor.Position)
        xPos = mousePos.X
        If xPos < xStart Then
            ' cursor outside of track area left edge, if it's a move, set to start
            If isMove Then
                newVal = 0
            Else
                newVal = -1   ' out of bounds don't set value
            End If
        ElseIf xPos > (xStart + tw) Then     ' cursor is outside of track area right edge
            If isMove Then
                newVal = meMaxValue
            Else
                newVal = -1   ' out of bounds don't set value
            End If
        Else
            ' With xStart 58, tw 110, xPos 113 and MaxValue 10, the percentage is 50 and the value
            ' is 0.1 * 50 = 5.
            newValPct = ((xPos - xStart) / tw) * 100
            newVal = (itm.MaxValue / 100) * newValPct
        End If
        Return newVal
    End Function

    ''' <summary>
    ''' Repeats CalculateVal's geometry to test whether the cursor lies between xStart and xStart +
    ''' tw inclusive.
    ''' </summary>
    Private Function IsInTrackArea(ByVal itm As Object) As Boolean
        Dim ret As Boolean = False
        Dim xPos As Integer = 0
        Const xMargin As Integer = 8
        Const marginImg As Integer = 25
        Const marginCheck As Integer = 25
        Dim xStart As Integer = xMargin

        Dim g As Graphics = itm.Owner.CreateGraphics
        Dim m As String = itm.MaxValue.ToString
        Dim f As Font = itm.Font
        Dim s As SizeF = Me.Size
        Dim sf As New StringFormat(StringFormatFlags.NoWrap)
        Dim t As Integer
        Dim mf As SizeF
        t = itm.MaxValue.ToString.Length
        Dim a As Integer = 1
        mf = g.MeasureString(m, f, s, sf, t, a)
        sf.Dispose()
        g.Dispose()

        If CType(itm.Owner, ToolStripDropDownMenu).ShowImageMargin Then
            xStart += marginImg
        End If
        If CType(itm.Owner, ToolStripDropDownMenu).ShowCheckMargin Then
            xStart += marginCheck
        End If

        Dim tw As Integer = itm.Width - xStart - 18 - mf.Width
        Dim mousePos = itm.Owner.PointToClient(Cursor.Position)
        xPos = mousePos.X
        If (xPos < xStart) Or (xPos > xStart + tw) Then
            ret = False
        Else
            ret = True
        End If

        Return ret
    End Function
End Class
End Namespace
