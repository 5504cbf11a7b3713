' Keeps this window's size and position across sessions. When the window initializes, it builds a
' rectangle from the saved left, top, width and height settings, pulls that rectangle inside the
' bounds of the screen that GetScreen returns for it, and applies the result. When the window
' closes, it writes the current values back and saves the settings, which the next initialization
' reads.
Imports System.Drawing
Imports System.Windows.Forms
Imports WPFCommon.WPFScreen
Imports WPFCommon.ImageConverter

Namespace Process
    ''' <summary>
    ''' Interaction logic for ProcessOverviewWindow.xaml
    ''' </summary>
    Partial Public Class ProcessOverviewWindow

        Public Sub New()
            InitializeComponent()
            Icon = ConvertImgToImageSource(My.Resources.Resources.gear)
        End Sub

        Private Sub Window_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs)
            ' save window height and width
            My.Settings.ProcessOverviewWindowHeight = Height
            My.Settings.ProcessOverviewWindowWidth = Width
            ' save window top and left position
            My.Settings.ProcessOverviewWindowTop = Top
            My.Settings.ProcessOverviewWindowLeft = Left
            My.Settings.Save()
        End Sub

        Private Sub Window_Initialized(sender As Object, e As EventArgs)
            ' Position is corrected before size, because the width and height trims use the
            ' already corrected X and Y. Example: on a screen with X 0 and Right 1920, a saved
            ' left of 1800 and width of 400 keep X at 1800 and cut the width to 1920 - 1800 = 120.
            Dim screenRectangle As Rectangle = New Rectangle(My.Settings.ProcessOverviewWindowLeft, My.Settings.ProcessOverviewWindowTop, My.Settings.ProcessOverviewWindowWidth, My.Settings.ProcessOverviewWindowHeight)
            Dim screen As System.Windows.Forms.Screen = GetScreen(screenRectangle)
            ' A left edge past the screen's right edge moves back to the screen's left edge, and a
            ' top edge past the bottom moves back to the screen's top.
            If screenRectangle.Location.X > screen.Bounds.Right Then
                screenRectangle.X = screen.Bounds.X
            End If
            If screenRectangle.Location.Y > screen.Bounds.Bottom Then
                screenRectangle.Y = screen.Bounds.Y
            End If
            If screenRectangle.Location.X < screen.Bounds.X Then
                screenRectangle.X = screen.Bounds.X
            End If
            If screenRectangle.Location.Y < screen.Bounds.Y Then
                screenRectangle.Y = screen.Bounds.Y
            End If

            If screenRectangle.Location.X + screenRectangle.Size.Width > screen.Bounds.Right Then
                screenRectangle.Width = screen.Bounds.Right - screenRectangle.Location.X
            End If
            If screenRectangle.Location.Y + screenRectangle.Size.Height > screen.Bounds.Bottom Then
                screenRectangle.Height = screen.Bounds.Bottom - screenRectangle.Location.Y
            End If
            Me.Top = screenRectangle.Y
            Me.Left = screenRectangle.X
            Me.Width = screenRectangle.Width
            Me.Height = screenRectangle.Height
        End Sub

    End Class
End Namespace
