using System;
using System.Runtime.InteropServices;
using System.Drawing;
namespace SegmentLinkBrowser
{
    /// <summary>
    /// Obtains file icons via Shell32.dll and User32.dll
    /// </summary>
    static class IconReader
    {

        
        public enum IconSize : int
        {
            Large = 0,
            Small = 1
        }

        /// <summary>
        /// With USEFILEATTRIBUTES the shell resolves the icon from the name and extension alone, so
        /// there is no disk access.
        /// </summary>
        public static Icon GetFileIcon(string name, IconSize size, bool linkOverlay)
        {            
            Shell32.SHFILEINFO shfi = new Shell32.SHFILEINFO();
            uint flags = Shell32.SHGFI_ICON | Shell32.SHGFI_USEFILEATTRIBUTES;

            if (linkOverlay)
                flags += Shell32.SHGFI_LINKOVERLAY;

            /* Check the size specified for return. */
            if (IconSize.Small == size)
                flags += Shell32.SHGFI_SMALLICON;
            else
                flags += Shell32.SHGFI_LARGEICON;

            Shell32.SHGetFileInfo(name, Shell32.FILE_ATTRIBUTE_NORMAL, ref shfi, (uint)Marshal.SizeOf(shfi), flags);

            // Cloning makes the managed Icon own its own handle, which is why the shell handle can
            // be destroyed just below.
            Icon icon = (Icon)Icon.FromHandle(shfi.hIcon).Clone(); // Get a copy that doesn't use the original handle

            // The shell handle must be freed exactly once; leaving it out leaks a GDI handle on
            // every call.
            User32.DestroyIcon(shfi.hIcon); // Cleanup

            return icon;
        }

    }

    public class User32
    {
        /// <summary>
        /// Provides access function to unmanaged code.
        /// </summary>
        [DllImport("User32.dll")]
        public static extern int DestroyIcon(IntPtr hIcon);
    }

    /// <summary>
    /// The Shell32.dll declarations IconReader needs (Windows only; elsewhere the call throws and
    /// the callers fall back to their own images).
    /// </summary>
    public class Shell32
    {
        public const uint SHGFI_ICON = 0x100;
        public const uint SHGFI_LARGEICON = 0x0;
        public const uint SHGFI_SMALLICON = 0x1;
        public const uint SHGFI_USEFILEATTRIBUTES = 0x10;
        public const uint SHGFI_LINKOVERLAY = 0x8000;
        public const uint FILE_ATTRIBUTE_NORMAL = 0x80;

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
        public struct SHFILEINFO
        {
            public IntPtr hIcon;
            public int iIcon;
            public uint dwAttributes;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 260)]
            public string szDisplayName;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 80)]
            public string szTypeName;
        }

        [DllImport("Shell32.dll", CharSet = CharSet.Auto)]
        public static extern IntPtr SHGetFileInfo(string pszPath, uint dwFileAttributes, ref SHFILEINFO psfi, uint cbFileInfo, uint uFlags);
    }
}
