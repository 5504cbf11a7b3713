/*
 * Opens the segment link browser window modally for a view model and returns how many segment
 * links the view model holds afterwards.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Interop;
using System.Windows.Forms.Integration;
using System.Windows;
using SegmentLinkBrowser.Windows;
using SegmentLinkBrowser.ViewModeling;
using VelneZa;
namespace SegmentLinkBrowser
{
    public class Itf
    {
        public long StartLinkBrowser(SegmentLinkBrowserViewModel vm)
        {
            Browser browser = new Browser(vm);
            WindowInteropHelper x = new WindowInteropHelper(browser);
            if (x.Handle == IntPtr.Zero) { browser = new Browser(vm); }

            ElementHost.EnableModelessKeyboardInterop(browser);
            if (browser.Visibility == Visibility.Visible) browser.Activate();
            else vm.CloseAction = browser.Close;

            if (!vm._isDenied) 
                browser.ShowDialog();

            // Counted after ShowDialog returns, so links changed in the window are included. When
            // _isDenied is set, the count is taken without showing the window.
            return vm.SegmentLinkList.Count();
        }
    }
}
