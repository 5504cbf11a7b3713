/*
 * Code-behind for a dialog bound to a new AutoSearchWindowViewModel that closes with a true result
 * on OK.
 */
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;
using ActionItems.ViewModels;

namespace ActionItems.Windows
{
	public partial class AutoSearchWindow : Window
	{
		public AutoSearchWindow()
		{
			DataContext = new AutoSearchWindowViewModel();
			// Set before InitializeComponent so that bindings format values in the user's culture
			// instead of WPF's default en-US.
			Language = XmlLanguage.GetLanguage(CultureInfo.CurrentCulture.IetfLanguageTag);
			InitializeComponent();
		}

		private void OK_Click(object sender, RoutedEventArgs e)
		{
			DialogResult = true;
			Close();
		}
	}
}
