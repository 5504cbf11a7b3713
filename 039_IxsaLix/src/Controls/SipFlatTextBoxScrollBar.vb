' Vertical scroll bar that draws a full-width horizontal line in its scroll panel for each
' MarkerList entry, where the key is the y pixel and the value is the colour. Callers change
' MarkerList, call RefreshScrollPanel to repaint, and can use ScrollPanelHeight to scale positions
' to the panel.
Imports System.Drawing

Namespace Controls
Public Class SipFlatTextBoxScrollBar
    Inherits SipScrollBar

    Public MarkerList As New Dictionary(Of Integer, System.Drawing.Color)

    Public Sub New()
        MyBase.New(ScrollDirection.Vertical)
    End Sub

    ''' <summary>
    ''' MyBase is not called, so the base class's handling of this paint step does not run.
    ''' </summary>
    Protected Overrides Sub OnScrollPanelPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        For Each kv As KeyValuePair(Of Integer, Color) In MarkerList
            Using markerPen As New Pen(kv.Value)
                e.Graphics.DrawLine(markerPen, 0, kv.Key, mScrollPanel.Width, kv.Key)
            End Using
        Next
    End Sub

    Public Sub RefreshScrollPanel()
        mScrollPanel.Refresh()
    End Sub

    Public ReadOnly Property ScrollPanelHeight() As Integer
        Get
            Return mScrollPanel.Height
        End Get
    End Property
End Class
End Namespace
