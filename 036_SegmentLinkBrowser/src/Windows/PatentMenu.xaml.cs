/*
 * A dialog bound to an AddPatentLinkViewModel that turns the patent number text red and disables
 * OK while the text fails validation.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using SegmentLinkBrowser.ViewModeling.DocumentLink;

namespace SegmentLinkBrowser.Windows
{
    /// <summary>
    /// Interaction logic for PatentMenu.xaml
    /// </summary>
    public partial class PatentMenu : Window
    {
        public PatentMenu(AddPatentLinkViewModel vm)
        {
            InitializeComponent();
            // XAML bindings resolve against the supplied view model.
            DataContext = vm;
        }

        private void TextBox_TextChanged_1(object sender, TextChangedEventArgs e)
        {
            // The whole current text is revalidated on each change, so a later correction
            // re-enables OK.
            if (!DocumentLinkFunctions.ValidatePatentNumber((sender as TextBox).Text))
            {
                (sender as TextBox).Foreground = Brushes.Red;
                cmdOk.IsEnabled = false;
            }
            else
            {
                (sender as TextBox).Foreground = Brushes.Black;
                cmdOk.IsEnabled = true;
            }

        }
    }
}
