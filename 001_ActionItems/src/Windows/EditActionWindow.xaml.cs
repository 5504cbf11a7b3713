/*
 * Dialog window for editing an action, with either a new or an existing action as its view model.
 * The view model is set before InitializeComponent, so bindings resolve when the XAML loads. The
 * OK button returns true to the caller of ShowDialog.
 */
using System.Windows;
using System.Windows.Controls;

using WPFCommon;

using ActionItems.ViewModels;
using ActionItems.Windows.UserControls;

namespace ActionItems.Windows
{
    /// <summary>
    /// Interaction logic for EditActionWindow.xaml
    /// </summary>
    public partial class EditActionWindow : Window
    {
        public EditActionWindow()
        {
            this.DataContext = new EditActionWindowViewModel();
            // sets language to default to current culture
            this.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Globalization.CultureInfo.CurrentCulture.IetfLanguageTag);
            InitializeComponent();
            Icon = ImageConverter.ConvertImgToImageSource(Properties.Resources.SIP.ToBitmap());
        }

        public EditActionWindow(ActionViewModel action)
        {
            this.DataContext = new EditActionWindowViewModel(action);
            InitializeComponent();
            Icon = ImageConverter.ConvertImgToImageSource(Properties.Resources.SIP.ToBitmap());
        }

        private void OK_Click(object sender, RoutedEventArgs e)
        {
            // Setting DialogResult requires the window to have been opened with ShowDialog.
            // Otherwise WPF throws InvalidOperationException.
            DialogResult = true;
            Close();
        }
    }
}
