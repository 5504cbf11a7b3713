''' <summary>
''' Paints row backgrounds in alternating shades: even rows get color 1 (248 grey), odd rows color 2
''' (240 grey), each with a black outline. The selected flag overrides the alternation, but the
''' selected color equals color 1, so a selected even row looks the same as an unselected one. The
''' brushes are built once in the constructor from the color fields, so a color changed later takes
''' effect only after GenerateBrush is called again. The isenabled argument plays no part.
''' </summary>
Public Class ListRowDesign
    Inherits RowDesign

    Protected m_rowBackColor1 As Color = Color.FromArgb(255, 248, 248, 248)
    Protected m_rowBackColor2 As Color = Color.FromArgb(255, 240, 240, 240)
    Protected m_rowBackColorSelected As Color = Color.FromArgb(255, 248, 248, 248)
    Protected m_brushRowBackColor1 As Brush
    Protected m_brushRowBackColor2 As Brush
    Protected m_brushRowBackColorSelected As Brush

    Public Sub New()
        GenerateBrush()
    End Sub

    Public Sub GenerateBrush()
        m_brushRowBackColor1 = New SolidBrush(m_rowBackColor1)
        m_brushRowBackColor2 = New SolidBrush(m_rowBackColor2)
        m_brushRowBackColorSelected = New SolidBrush(m_rowBackColorSelected)
    End Sub

    ''' <summary>
    ''' The selected flag decides, so hovered or pressed rows keep their background. isenabled is
    ''' not used.
    ''' </summary>
    Public Overrides Sub DrawRowBackGround(ByVal e As System.Drawing.Graphics, ByVal rowIdx As Integer, ByVal rowRect As System.Drawing.Rectangle, ByVal status As CellStatus, ByVal isenabled As Boolean)
        ' normal
        If (status And CellStatus.selected) = CellStatus.none Then
            Dim brushR As SolidBrush
            If rowIdx Mod 2 = 0 Then
                brushR = m_brushRowBackColor1
            Else
                brushR = m_brushRowBackColor2
            End If
            e.FillRectangle(brushR, rowRect)
            e.DrawRectangle(Pens.Black, rowRect)
        ElseIf (status And CellStatus.selected) = CellStatus.selected Then

            e.FillRectangle(m_brushRowBackColorSelected, rowRect)
            e.DrawRectangle(Pens.Black, rowRect)
        End If

    End Sub
End Class
