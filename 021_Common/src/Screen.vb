' Reports display metrics for the whole program. GDI values from the desktop device context are
' cached in shared GlobMain.Glob2 fields, and a set flag keeps them from being read twice. Only
' the twips-per-pixel properties fill the cache first, through SetResolutionSettings; the pixel
' and millimetre properties return whatever the cache holds at that moment. Width, Height and
' ActiveMonitor use the Windows Forms screen list instead of GDI.
Imports System.Windows.Forms

Public Class Screen

#Region "Device Context Constants"
  Private Const HORZSIZE = 4          'Horizontal size in millimeters
  Private Const VERTSIZE = 6          'Vertical size in millimeters
  Private Const HORZRES = 8           'Horizontal width in pixels
  Private Const VERTRES = 10          'Vertical height in pixels
  Private Const LOGPIXELSX = 88       'Logical pixels/inch in X
  Private Const LOGPIXELSY = 90       'Logical pixels/inch in Y

#End Region

  Public Shared ReadOnly Property SCREEN_PIXEL_H() As Long
    Get
      Return GlobMain.Glob2.SCREEN_PIXEL_H
    End Get
  End Property
  Public Shared ReadOnly Property SCREEN_PIXEL_V() As Long
    Get
      Return GlobMain.Glob2.SCREEN_PIXEL_V
    End Get
  End Property
  Public Shared ReadOnly Property SCREEN_MM_H() As Long
    Get
      Return GlobMain.Glob2.SCREEN_MM_H
    End Get
  End Property
  Public Shared ReadOnly Property SCREEN_MM_V() As Long
    Get
      Return GlobMain.Glob2.SCREEN_MM_V
    End Get
  End Property

  ''' <summary>
  ''' Hundredths of a millimetre in one inch: 25.4 mm × 100.
  ''' </summary>
  Public Shared ReadOnly Property HMM_PER_INCH() As Long
    Get
      Return 2540
    End Get
  End Property
  Public Shared ReadOnly Property TWIPS_PER_INCH() As Long
    Get
      Return 1440
    End Get
  End Property
  ''' <summary>
  ''' Fills the cache first, retrying if needed, then rounds the stored ratio with CLng. At 96 dpi
  ''' this is 1440 / 96 = 15, and at 120 dpi it is 12.
  ''' </summary>
  Public Shared ReadOnly Property TWIPS_PER_PIXEL_H() As Long
    Get
      SetResolutionSettings()
      Return CLng(GlobMain.Glob2.TWIPS_PER_PIXEL_H)
    End Get
  End Property
  Public Shared ReadOnly Property TWIPS_PER_PIXEL_V() As Long
    Get
      SetResolutionSettings()
      Return CLng(GlobMain.Glob2.TWIPS_PER_PIXEL_V)
    End Get
  End Property
  Public Shared ReadOnly Property PIXEL_PER_INCH_H() As Long
    Get
      Return GlobMain.Glob2.PIXEL_PER_INCH_H
    End Get
  End Property
  Public Shared ReadOnly Property PIXEL_PER_INCH_V() As Long
    Get
      Return GlobMain.Glob2.PIXEL_PER_INCH_V
    End Get
  End Property

  ''' <summary>
  ''' One attempt plus up to 10 retries 500 ms apart, so a failing display can block the caller for
  ''' about 5 seconds. The result of the last attempt is returned.
  ''' </summary>
  Public Shared Function SetResolutionSettings(Optional ByVal force As Boolean = False) As Boolean
    Dim i As Integer = 0
    Dim ret As Boolean = TrySetResolutionSettings(force)

    While (Not ret)
      Threading.Thread.Sleep(500)
      i += 1
      ret = TrySetResolutionSettings(force)
      If i = 10 Then Exit While
    End While

    Return ret

  End Function
  Private Shared Function TrySetResolutionSettings(Optional ByVal force As Boolean = False) As Boolean
    Dim ret As Boolean = False
    If force Then
      ' Clearing the flag makes this call read all values from GDI again, for example after a
      ' resolution change.
      GlobMain.Glob2.ResolutionSettingsSet = False
    End If
    If Not GlobMain.Glob2.ResolutionSettingsSet Then
      Try
        Dim dc As IntPtr = WindowsAPI.Gdi32.GetDC(0)

        ' GetDC returns zero on failure, and then nothing is read.
        If dc.ToInt32() > 0 Then
          GlobMain.Glob2.PIXEL_PER_INCH_H = WindowsAPI.Gdi32.GetDeviceCaps(dc, LOGPIXELSX)
          GlobMain.Glob2.PIXEL_PER_INCH_V = WindowsAPI.Gdi32.GetDeviceCaps(dc, LOGPIXELSY)

          ' The ratio is twips per inch divided by logical dpi. For example, 1440 / 144 gives 10
          ' at 144 dpi.
          GlobMain.Glob2.TWIPS_PER_PIXEL_H = Screen.TWIPS_PER_INCH / GlobMain.Glob2.PIXEL_PER_INCH_H
          GlobMain.Glob2.TWIPS_PER_PIXEL_V = Screen.TWIPS_PER_INCH / GlobMain.Glob2.PIXEL_PER_INCH_V

          GlobMain.Glob2.SCREEN_MM_H = WindowsAPI.Gdi32.GetDeviceCaps(dc, HORZSIZE)
          GlobMain.Glob2.SCREEN_MM_V = WindowsAPI.Gdi32.GetDeviceCaps(dc, VERTSIZE)

          GlobMain.Glob2.SCREEN_PIXEL_H = WindowsAPI.Gdi32.GetDeviceCaps(dc, HORZRES)
          GlobMain.Glob2.SCREEN_PIXEL_V = WindowsAPI.Gdi32.GetDeviceCaps(dc, VERTRES)

          ' Success depends only on a positive horizontal dpi. The flag takes this result, so a
          ' failure leaves it unset and the next call tries again.
          ret = GlobMain.Glob2.PIXEL_PER_INCH_H > 0
        End If
        GlobMain.Glob2.ResolutionSettingsSet = ret

      Catch ex As Exception
        Diagnostics.ErrorReporting.ReportError(ex)
        ret = False
      End Try
    Else
      ret = True
    End If

    Return ret
  End Function

  ''' <summary>
  ''' Gives the furthest right edge over all monitors, not the sum of their widths. Two 1920-pixel
  ''' monitors at Left 0 and 1920 give 3840. Because the search starts at 0, monitors lying entirely
  ''' at negative coordinates add nothing.
  ''' </summary>
  Public Shared ReadOnly Property Width() As Integer
    Get
      Dim max As Integer = 0
      Dim rightside As Integer
      For Each s As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
        rightside = s.Bounds.Width + s.Bounds.Left
        If rightside > max Then max = rightside
      Next
      Return max
    End Get
  End Property

  ''' <summary>
  ''' Same as Width, using the furthest bottom edge over all monitors.
  ''' </summary>
  Public Shared ReadOnly Property Height() As Integer
    Get
      Dim max As Integer = 0
      Dim bot As Integer
      For Each s As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
        bot = s.Bounds.Height + s.Bounds.Top
        If bot > max Then max = bot
      Next
      Return max
    End Get
  End Property

  ''' <summary>
  ''' Holds a copy of one monitor's bounds rectangle; nothing changes it after construction.
  ''' </summary>
  Public Class Monitor

    Private meRect As Rectangle

    Public Sub New(ByVal inRect As Rectangle)
      meRect = inRect
    End Sub

    Public ReadOnly Property Width() As Integer
      Get
        Return meRect.Width
      End Get
    End Property
    Public ReadOnly Property Height() As Integer
      Get
        Return meRect.Height
      End Get
    End Property

    Public ReadOnly Property Left() As Integer
      Get
        Return meRect.Left
      End Get
    End Property

    Public ReadOnly Property Top() As Integer
      Get
        Return meRect.Top
      End Get
    End Property

  End Class
  ''' <summary>
  ''' The bounds test includes Left + Width and Top + Height, so a point on a shared edge matches
  ''' both monitors, and the later one in AllScreens wins. If no monitor contains the cursor, the
  ''' result is a 0×0 rectangle at the origin.
  ''' </summary>
  Public Shared ReadOnly Property ActiveMonitor() As Monitor
    Get
      Dim curpos As Point = Cursor.Position
      Dim retMonitor As New Monitor(New Rectangle(0, 0, 0, 0))
      For Each s As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
        If (curpos.X >= s.Bounds.Left) And (curpos.X <= (s.Bounds.Left + s.Bounds.Width)) And _
           (curpos.Y >= s.Bounds.Top) And (curpos.Y <= (s.Bounds.Top + s.Bounds.Height)) Then
          retMonitor = New Monitor(s.Bounds)
        End If
      Next
      Return retMonitor
    End Get
  End Property

End Class
