' Shows a fixed image, loaded from a file at construction, in cells whose row value is True. Other
' cells are left blank.
Imports ModelInterfaces
Imports System.Drawing
Imports Common.Tools
Public Class ImageCellDesign
    Inherits CellDesign
    Public Property Image1() As System.Drawing.Image

    Public Sub New(ByVal imageFileName As String)
        MyBase.New()
        Image1 = System.Drawing.Image.FromFile(imageFileName)
    End Sub

    Public Overrides Sub DrawCellValue(ByVal g As System.Drawing.Graphics, ByVal valueObj As ModelInterfaces.IGetValue, ByVal listCol As Column, ByVal rectangle As System.Drawing.Rectangle, ByVal status As CellStatus, ByVal isenabled As Boolean)
        ' The value must be a Boolean. The image is drawn at its own size from the cell's top-left
        ' corner and is not scaled to fit the cell.
        Dim value As Boolean = DirectCast(valueObj.GetValue(m_valueIdx), Boolean)
        Dim drawingRect As New Rectangle(rectangle.X, rectangle.Y, Image1.Width, Image1.Height)
        If value = True Then
            g.DrawImage(Image1, drawingRect)
        End If
    End Sub
End Class
