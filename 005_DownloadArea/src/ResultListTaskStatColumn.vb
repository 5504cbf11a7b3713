' Builds a narrow, unsortable, clickable image column for one task status, holding a 16-pixel icon
' and a faded copy for the grid's cells to draw.
Imports System.Drawing
Imports System.Windows.Forms
Imports VelneZa.Tasks

Public Class ResultListTaskStatColumn
    Inherits Common.Controls.SipImageColumn

    Public TaskStat As TaskStat = Nothing
    Public Image As Drawing.Image = Nothing
    Public GrayedImage As Drawing.Image = Nothing

    Public Sub New(ByVal s As TaskStat)
        ' Appending the status ID keeps column names distinct when several status columns share
        ' one grid.
        MyBase.Name = "colTaskStat" & s.ID.ToString
        HeaderText = ""
        ToolTipText = s.Text
        TaskStat = s
        Width = 20
        SortMode = DataGridViewColumnSortMode.NotSortable
        Cursor = Cursors.Hand
        Image = Common.Imaging.Graphics.CreateThumbnail(Common.Imaging.Graphics.ImageFromByte(s.Icon), 16, 16)
        GrayedImage = ImageToGrayscale(Image)
    End Sub

    Public Shared Function ImageToGrayscale(ByVal img As Drawing.Image) As Drawing.Image
        Dim bmp As Bitmap = img
        Dim graybmp As Bitmap = New Bitmap(img.Width, img.Height)
        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1
                Dim c = bmp.GetPixel(x, y)
                If c.A > 0 Then
                    ' Each visible pixel keeps its colour but gets alpha 100, while fully
                    ' transparent pixels stay unset, giving a translucent copy of the icon.
                    graybmp.SetPixel(x, y, Color.FromArgb(100, c.R, c.G, c.B))
                End If
            Next
        Next
        Return graybmp
    End Function
End Class
