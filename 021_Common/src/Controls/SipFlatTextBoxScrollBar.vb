' Vertical scroll bar that draws one full-width horizontal line across its scroll panel for each
' MarkerList entry.
Imports Common.Controls
Namespace Controls
Public Class SipFlatTextBoxScrollBar
    Inherits SipScrollBar


    Public Sub New()
        MyBase.New(SipScrollBar.ScrollDirection.Vertical)
    End Sub


    ''' <summary>
    ''' Keys are y positions in the scroll panel and values are line colors; call RefreshScrollPanel
    ''' after changes to repaint.
    ''' </summary>
    Public MarkerList As New Dictionary(Of Integer, Color)
    Protected Overrides Sub OnScrollPanelPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        For Each p In MarkerList
            Using markerPen As New Pen(p.Value)
                e.Graphics.DrawLine(markerPen, 0, p.Key, mScrollPanel.Width, p.Key)
            End Using
        Next
    End Sub
    Public Sub RefreshScrollPanel()
        MyBase.mScrollPanel.Refresh()
    End Sub

    Public ReadOnly Property ScrollPanelHeight() As Integer
        Get
            Return mScrollPanel.Height
        End Get
    End Property
End Class
End Namespace
