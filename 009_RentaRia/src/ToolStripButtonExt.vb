Imports System.Windows.Forms

Public Class ToolStripButtonExt
    Inherits ToolStripButton

    Public Delegate Sub StartDragDropEventHandler()
    Public Event StartDragDrop As StartDragDropEventHandler
    ''' <summary>
    ''' A press turns into a drag once the pointer moves more than this many pixels along either
    ''' axis.
    ''' </summary>
    Private Const MOUSE_DOWN_SHIFT As Integer = 7
    Private Const DRAG_EVENT_DATA_TYPE As String = "ToolStripButtonExt"
    Public m_bAllowDrag As Boolean = False
    ''' <summary>
    ''' This is set by a press and cleared on release or once a drag starts, so StartDragDrop fires
    ''' at most once per press.
    ''' </summary>
    Private m_btnDown As Boolean = False
    Private m_btnDownPos As Point
    Private m_nState As Integer = 0

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property AllowDrag As Boolean
        Get
            Return m_bAllowDrag
        End Get
        Set(value As Boolean)
            m_bAllowDrag = value
        End Set
    End Property

    ''' <summary>
    ''' Other code can also call this to clear a pending press.
    ''' </summary>
    Public Sub ResetMouseDown()
        m_btnDown = False
        m_btnDownPos = New Point()
    End Sub

    Private Sub ToolStripButtonExt_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        m_btnDown = True
        m_btnDownPos = New Point(e.X, e.Y)
    End Sub

    Private Sub ToolStripButtonExt_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ResetMouseDown()
    End Sub

    Private Sub ToolStripButtonExt_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Exceptions from this check, or from StartDragDrop handlers, are caught and dropped here.
        Try
            If m_btnDown And m_bAllowDrag Then
                Dim deltaX As Integer = Math.Abs(e.X - m_btnDownPos.X)
                Dim deltaY As Integer = Math.Abs(e.Y - m_btnDownPos.Y)
                ' For example, a press at (10,10) and a move to (18,12) give a deltaX of 8, which
                ' is above 7, so the event is raised.
                If deltaX > MOUSE_DOWN_SHIFT Or deltaY > MOUSE_DOWN_SHIFT Then
                    RaiseEvent StartDragDrop()
                    ResetMouseDown()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripButtonExt_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Move is accepted only for data that offers the ToolStripButtonExt format, converted
        ' formats included; anything else is refused.
        If (e.Data.GetDataPresent(DRAG_EVENT_DATA_TYPE, True)) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub ToolStripButtonExt_GiveFeedback(sender As Object, e As System.Windows.Forms.GiveFeedbackEventArgs) Handles Me.GiveFeedback
        ' The button sets its own cursors: a hand while a move is allowed, and the normal arrow
        ' otherwise.
        e.UseDefaultCursors = False
        If (e.Effect And DragDropEffects.Move) = DragDropEffects.Move Then
            Cursor.Current = Cursors.Hand
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Public Property ReadState As Integer
        Get
            Return m_nState
        End Get
        Set(nValue As Integer)
            m_nState = nValue
        End Set
    End Property
End Class
