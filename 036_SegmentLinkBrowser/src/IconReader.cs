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
}
