Imports Common.WindowsAPI.Constants
Imports Common.WindowsAPI.Structs
Imports Common.WindowsAPI.Shell32
Imports System.Drawing
Imports System.Runtime.InteropServices

Namespace FileSystem
Public Class SipFileSystemItem

    Public Id As Integer
    Public meFullPath As String = ""
    Public Name As String
    Public Icon As Image
    Public Attributes As IO.FileAttributes

    ''' <summary>
    ''' Retruns available filename in given directory!
    ''' </summary>
    ''' <param name="inParDirectory"></param>
    ''' <param name="ext"></param>
    ''' <returns></returns>
    ''' <remarks>Geen extensiepunt gebruiken</remarks>
    Public Shared Function GetFreeFileName(ByVal inParDirectory As String, ByVal ext As String) As String
        Dim sReturn As String = ""
        Dim bFound As Boolean = False
        Dim iTempId As Integer = 0
        ' A missing directory skips the search and returns an empty string. Otherwise keys are
        ' drawn until a name is free, for example key -42 with ext "txt" in "C:\tmp" gives
        ' "C:\tmp\42.txt".
        If IO.Directory.Exists(inParDirectory) Then
            Do While bFound = False
                iTempId = Common.Tools.UniqueKey.CreateKey()
                If iTempId < 0 Then iTempId = -iTempId
                If IO.File.Exists(inParDirectory & "\" & iTempId.ToString & "." & ext) = False Then
                    bFound = True
                    sReturn = inParDirectory & "\" & iTempId.ToString & "." & ext
                End If
            Loop
        End If
        Return sReturn
    End Function
#Region "Icons"

    Public Enum SystemIcons
        RAM = 6
        CDRom = 11
        Computer = 15
    End Enum

    <DllImport("user32.dll")> _
    Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
    End Function

    <DllImport("gdi32.dll")> _
    Private Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
    End Function

    Protected Sub SetIconFromShell32(ByVal icon As SystemIcons)
        Dim tmpIconHandle As IntPtr = IntPtr.Zero
        Dim tmpUnused As IntPtr = IntPtr.Zero
        Dim shell32Path As String = "%SystemRoot%\system32\SHELL32.dll"

        ' Only the handle written to tmpIconHandle is converted. Both output handles are destroyed
        ' afterwards because SetIcon has already copied the image.
        Common.WindowsAPI.Shell32.ExtractIconEx(shell32Path, CInt(icon), tmpUnused, tmpIconHandle, 1)
        SetIcon(tmpIconHandle)
        If tmpIconHandle <> IntPtr.Zero Then DestroyIcon(tmpIconHandle)
        If tmpUnused <> IntPtr.Zero Then DestroyIcon(tmpUnused)
    End Sub

    ''' <summary>
    ''' Sets an icon for a specific path.
    ''' </summary>
    ''' <param name="path"></param>
    ''' <remarks>This method needs to be invoked befor the ListView.Icons_ImageList is set</remarks>
    Protected Sub SetIcon(ByVal path As String)

        ' The computer-root pseudo-path has no file to query, so it takes the Computer icon from
        ' SHELL32.dll instead.
        If path.Trim.ToLower.Equals("file://") Then
            SetIconFromShell32(SystemIcons.Computer)
            Return
        End If

        Dim shFileInfo As New SHFILEINFO
        ' Asks the shell for the small icon of the path. The returned handle is owned here and
        ' destroyed once SetIcon has copied it.
        Common.WindowsAPI.Shell32.SHGetFileInfo(path, FileAttributes.FILE_ATTRIBUTE_NORMAL, shFileInfo, _
            CUInt(Marshal.SizeOf(shFileInfo)), FileInformationFlags.SHGFI_ICON Or FileInformationFlags.SHGFI_SMALLICON)

        SetIcon(shFileInfo.hIcon)
        If shFileInfo.hIcon <> IntPtr.Zero Then DestroyIcon(shFileInfo.hIcon)
    End Sub

    ''' <summary>
    ''' Converts a specific handle to an image and set it as icon.
    ''' </summary>
    ''' <param name="iconPtr"></param>
    ''' <remarks></remarks>
    Protected Sub SetIcon(ByVal iconPtr As IntPtr)
        ' A zero handle means no icon was found, and Icon is left unchanged.
        If iconPtr.ToInt32 > 0 Then
            Dim iconBitmap As Bitmap = System.Drawing.Icon.FromHandle(iconPtr).ToBitmap

            ' Draw the icon on a white background
            Dim bm As New Bitmap(iconBitmap.Width, iconBitmap.Height)
            ' Drawing onto a cleared white bitmap turns the icon's transparent pixels white.
            Dim gr As Graphics = Graphics.FromImage(bm)
            gr.Clear(Color.White)
            gr.DrawImage(iconBitmap, New Point(0, 0))
            gr.Dispose()

            ' The bitmap goes through a GDI handle, which is deleted once Image.FromHbitmap has
            ' built the image from it.
            Dim hBitmap As IntPtr = bm.GetHbitmap
            Me.Icon = Image.FromHbitmap(hBitmap)
            DeleteObject(hBitmap)
            bm.Dispose()
            iconBitmap.Dispose()
        End If
    End Sub

#End Region

#Region "Parent"
    Public Overridable ReadOnly Property Parent() As SipFileSystemItem
        Get
            Dim parentPath As String = ""
            ' The parent is a new item carrying only FullPath, with Name, Icon and Attributes
            ' unset. Nothing is returned when no parent exists.
            If GetParentPath(Me.FullPath, parentPath) Then
                Return New SipFileSystemItem() With {.FullPath = parentPath}
            End If
            Return Nothing
        End Get
    End Property

    Protected Overridable Function GetParentPath(ByVal inPath As String, ByRef outPath As String) As Boolean
        If inPath Is Nothing OrElse inPath.Trim.ToLower.Equals("file://") Then
            outPath = ""
            Return False
        End If
        Try
            Dim seperator As String = ""
            ' Leading and trailing separators are removed first, so "C:\dir\" and "C:\dir" give
            ' the same parent. A slash is preferred over a backslash when both occur.
            inPath = inPath.Trim.Trim("\"c).Trim("/"c).Trim
            If (inPath.Contains("/")) Then
                seperator = "/"
            ElseIf (inPath.Contains("\")) Then
                seperator = "\"
            End If

            If seperator.Length > 0 Then
                outPath = inPath.Substring(0, inPath.LastIndexOf(seperator)).Trim
                If (outPath.EndsWith(":")) Then outPath = outPath.Replace(":", ":\")
                Return True
            End If

            outPath = "file://"
            Return True
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            Return False
        End Try
    End Function

#End Region

#Region "Boehik Rommel"

    Public Property FullPath() As String
        Get
            ' Nothing is turned into an empty string on read and write, so FullPath never returns
            ' Nothing even though the public field can be set to it directly.
            If meFullPath Is Nothing Then meFullPath = ""
            Return meFullPath
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                meFullPath = ""
                Return
            End If
            meFullPath = value
        End Set
    End Property

#End Region


    Public Overrides Function ToString() As String
        Return Me.FullPath
    End Function
End Class
End Namespace
