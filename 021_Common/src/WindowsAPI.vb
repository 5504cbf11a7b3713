Imports System.Runtime.InteropServices

''' <summary>
''' Declarations of the Windows functions, structures and constants the library calls. They exist
''' only on Windows; elsewhere a call throws DllNotFoundException, which the callers catch.
''' </summary>
Namespace WindowsAPI

    Public Class Gdi32
        ''' <summary>
        ''' Reads one capability, chosen by index, of the device context hdc.
        ''' </summary>
        <DllImport("gdi32.dll")> Public Shared Function GetDeviceCaps(ByVal hdc As IntPtr, ByVal nIndex As Integer) As Integer
        End Function
        ''' <summary>
        ''' Returns the device context of a window. It comes from user32 although it is grouped with
        ''' the GDI calls.
        ''' </summary>
        <DllImport("user32.dll")> Public Shared Function GetDC(ByVal hWnd As Integer) As IntPtr
        End Function
        <DllImport("gdi32.dll")> Public Shared Function DeleteEnhMetaFile(ByVal hemf As IntPtr) As Boolean
        End Function
    End Class

    Public Class GdiPlus
        ''' <summary>
        ''' Converts the enhanced metafile hEmf into old-style metafile bytes in pData16, which
        ''' holds cbData16 bytes.
        ''' </summary>
        <DllImport("gdiplus.dll")> Public Shared Function GdipEmfToWmfBits(ByVal hEmf As IntPtr, ByVal cbData16 As Integer, ByVal pData16 As Byte(), ByVal iMapMode As Integer, ByVal eFlags As Constants.EmfToWmfBitsFlags) As Integer
        End Function
    End Class

    Public Class User32
        <DllImport("user32.dll")> Public Shared Function GetScrollPos(ByVal hWnd As IntPtr, ByVal nBar As Integer) As Integer
        End Function
        ''' <summary>
        ''' FLASHWINFO is passed by reference, so Windows reads it through a pointer. Its cbSize
        ''' must be set first.
        ''' </summary>
        <DllImport("user32.dll")> Public Shared Function FlashWindowEx(ByRef pwfi As Structs.FLASHWINFO) As Boolean
        End Function
    End Class

    Public Class Shell32
        ''' <summary>
        ''' One large and one small icon handle come back through the ByRef arguments. The return
        ''' value is the number of icons extracted.
        ''' </summary>
        <DllImport("shell32.dll", CharSet:=CharSet.Auto)> Public Shared Function ExtractIconEx(ByVal lpszFile As String, ByVal nIconIndex As Integer, ByRef phiconLarge As IntPtr, ByRef phiconSmall As IntPtr, ByVal nIcons As UInteger) As UInteger
        End Function
        ''' <summary>
        ''' SHGetFileInfo fills psfi, and cbFileInfo must be the size of SHFILEINFO. The flags
        ''' choose what is filled; SHGFI_ICON puts an icon handle into hIcon.
        ''' </summary>
        <DllImport("shell32.dll", CharSet:=CharSet.Auto)> Public Shared Function SHGetFileInfo(ByVal pszPath As String, ByVal dwFileAttributes As Constants.FileAttributes, ByRef psfi As Structs.SHFILEINFO, ByVal cbFileInfo As UInteger, ByVal uFlags As Constants.FileInformationFlags) As IntPtr
        End Function
    End Class

    Public Class Structs
        ''' <summary>
        ''' CharSet Auto here matches the Auto of SHGetFileInfo, so both sides use the same
        ''' character width for the fixed strings.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
        Public Structure SHFILEINFO
            Public hIcon As IntPtr
            Public iIcon As Integer
            Public dwAttributes As UInteger
            ''' <summary>
            ''' The fixed lengths of 260 and 80 characters are part of the native layout. Changing
            ''' either one shifts every later field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
        End Structure

        <StructLayout(LayoutKind.Sequential)>
        Public Structure FLASHWINFO
            Public cbSize As UInteger
            Public hwnd As IntPtr
            Public dwFlags As UInteger
            Public uCount As UInteger
            Public dwTimeout As UInteger
        End Structure
    End Class

    Public Class Constants
        Public Enum FileAttributes As UInteger
            FILE_ATTRIBUTE_NORMAL = &H80
        End Enum

        ''' <summary>
        ''' Flags lets values combine: SHGFI_ICON Or SHGFI_SMALLICON gives &amp;H101 and asks for
        ''' the small icon.
        ''' </summary>
        <Flags()> Public Enum FileInformationFlags As UInteger
            SHGFI_ICON = &H100
            SHGFI_SMALLICON = &H1
        End Enum

        Public Enum EmfToWmfBitsFlags
            EmfToWmfBitsFlagsDefault = 0
        End Enum

        ''' <summary>Taskbar progress states, as ITaskbarList3 knows them.</summary>
        Public Enum TBPFLAG
            ''' <summary>
            ''' The values are separate bits, as ITaskbarList3 expects.
            ''' </summary>
            TBPF_NOPROGRESS = 0
            TBPF_INDETERMINATE = 1
            TBPF_NORMAL = 2
            TBPF_ERROR = 4
            TBPF_PAUSED = 8
        End Enum
    End Class

End Namespace

Namespace DWM

    ''' <summary>
    ''' The taskbar button of one form: progress maximum, value and state, and flashing. The values
    ''' are kept here; flashing asks Windows, and does nothing where there is no Windows taskbar.
    ''' </summary>
    Public Class TaskBarList
        Private ReadOnly meForm As Form

        ''' <summary>
        ''' These three properties are only stored. No shown code hands them to Windows.
        ''' </summary>
        Public Property ProgressMaximum As Integer = 100
        Public Property ProgressValue As Integer = 0
        Public Property ProgressState As WindowsAPI.Constants.TBPFLAG = WindowsAPI.Constants.TBPFLAG.TBPF_NOPROGRESS

        Public Sub New(ByVal inForm As Form)
            meForm = inForm
        End Sub

        ''' <summary>
        ''' Flashes the taskbar button until the window comes to the front (FLASHW_ALL Or FLASHW_TIMERNOFG).
        ''' </summary>
        Public Sub FlashWindow()
            ' The IsHandleCreated check keeps Handle from being read before the window exists.
            If Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse Not meForm.IsHandleCreated Then Exit Sub
            Dim fi As New WindowsAPI.Structs.FLASHWINFO
            ' Windows uses cbSize to check which layout of the structure it received.
            fi.cbSize = CUInt(Runtime.InteropServices.Marshal.SizeOf(fi))
            fi.hwnd = meForm.Handle
            ' 3 flashes both the caption and the taskbar button (FLASHW_ALL). 12 adds
            ' FLASHW_TIMERNOFG, so 3 Or 12 gives 15.
            fi.dwFlags = 3 Or 12
            ' With FLASHW_TIMERNOFG, flashing stops once the window comes to the front. dwTimeout
            ' left at 0 makes Windows use the cursor blink rate.
            fi.uCount = UInteger.MaxValue
            WindowsAPI.User32.FlashWindowEx(fi)
        End Sub
    End Class

End Namespace
