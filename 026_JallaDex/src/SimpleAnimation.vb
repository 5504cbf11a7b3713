''' <summary>
''' Bouncing grey line: each paint moves a horizontal line one pixel and reverses direction once it
''' has passed above the top or below the bottom.
''' </summary>
Public Class SimpleAnimation
    Inherits AnimationControl


    Protected m_frame As Integer = 0
    Protected m_direction As SByte = 1

    Protected Overrides Sub DoPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        m_frame += m_direction
        e.Graphics.DrawLine(Pens.Gray, 0, m_frame, Width, m_frame)
        If (m_frame < 0) Then
            m_direction = 1
        End If
        If (m_frame > Height) Then
            m_direction = (-1)
        End If
    End Sub
End Class
