/*
 * Forwards grid input to the SegmentLinkBrowserViewModel held in DataContext: a row double-click
 * or the Return key opens the selected link, and the Delete key asks to remove it.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using SegmentLinkBrowser.ViewModeling;

namespace SegmentLinkBrowser.UserControls
{
    /// <summary>
    /// Interaction logic for DefaultDataGrid.xaml
    /// </summary>
    public partial class DefaultDataGrid : UserControl
    {
        public DefaultDataGrid()
        {
            this.InitializeComponent();
        }

        private void Row_PreviewMouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            SegmentLinkBrowserViewModel viewmodel = this.DataContext as SegmentLinkBrowserViewModel;
            viewmodel.OpenDocument();
        }

        private void DataGrid_KeyDown_1(object sender, KeyEventArgs e)
        {
            SegmentLinkBrowserViewModel viewmodel = this.DataContext as SegmentLinkBrowserViewModel;
            // Return and Delete are tested separately, and any other key does nothing; the event
            // is never marked handled.
            if (e.Key == Key.Return)
            {
                viewmodel.OpenDocument();
            }
            if (e.Key == Key.Delete)
            {
                viewmodel.Delete();
            }
        }

    }
}
