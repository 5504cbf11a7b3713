/*
 * Code-behind for a user control that hosts a toolbar; when the toolbar loads, its template's
 * overflow grid is hidden.
 */
using System.Windows;
using System.Windows.Controls;

namespace SegmentLinkBrowser.UserControls
{
    /// <summary>
    /// Interaction logic for MenuControl.xaml
    /// </summary>
    public partial class MenuControl : UserControl
    {
        public MenuControl()
        {
            this.InitializeComponent();
        }

        private void ToolBar_Loaded_1(object sender, RoutedEventArgs e)
        {
            ToolBar toolBar = sender as ToolBar;
            var overflowGrid = toolBar.Template.FindName("OverflowGrid", toolBar) as FrameworkElement;
            // FindName returns null when the template has no part named OverflowGrid, and the
            // toolbar is then left unchanged.
            if (overflowGrid != null)
            {
                overflowGrid.Visibility = Visibility.Collapsed;
            }
        }
    }
}
