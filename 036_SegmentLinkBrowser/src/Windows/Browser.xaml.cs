/*
 * Window that hosts the link list and an embedded web view, taking either browser view model as
 * its DataContext. When the window closes, and only when the DataContext is a
 * SegmentLinkBrowserViewModel, the five column checkboxes are written back to the
 * SgtLnkColVisibility user option as the digit string that LoadColumns reads.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using SegmentLinkBrowser.ViewModeling;
using System.ComponentModel;
using VelneZa;

namespace SegmentLinkBrowser.Windows
{
    /// <summary>
    /// Interaction logic for Browser.xaml
    /// </summary>
    public partial class Browser : Window
    {
        public Browser(SegmentLinkBrowserViewModel dataContext)
        {
            InitializeComponent();
            DataContext = dataContext;
        }

        public Browser(DocumentLinkBrowserViewModel dataContext)
        {
            InitializeComponent();
            DataContext = dataContext;
        }

        public void Refresh(object sender, EventArgs e)
        {
            // Only asks the webbrowser element to re-render; it does not reload the content.
            webbrowser.InvalidateVisual();
        }

        private void Window_Closing_1(object sender, CancelEventArgs e)
        {
            if (!(DataContext is SegmentLinkBrowserViewModel))
            {
                return;
            }

            // Each "True"/"False" becomes 1 or 0, and the digits are joined in the order
            // LoadColumns reads them; for example, every column shown except modify-at gives
            // "11110".
            ServerUserOptions.UserOptions.set_ValStr("SgtLnkColVisibility", 
                (Convert.ToInt32(Boolean.Parse((DataContext as 
                SegmentLinkBrowserViewModel).IsDescriptionChecked)).ToString()
                + Convert.ToInt32(Boolean.Parse((DataContext as
                SegmentLinkBrowserViewModel).IsAddedChecked)).ToString()
                + Convert.ToInt32(Boolean.Parse((DataContext as
                SegmentLinkBrowserViewModel).IsAddedAtChecked)).ToString()
                + Convert.ToInt32(Boolean.Parse((DataContext as
                SegmentLinkBrowserViewModel).IsModifyChecked)).ToString()
                + Convert.ToInt32(Boolean.Parse((DataContext as
                SegmentLinkBrowserViewModel).IsModifyAtChecked)).ToString()));
        }
    }



}
