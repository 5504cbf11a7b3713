using System.Windows.Controls;

namespace WPFCommon
{
    /// <summary>
    /// Busy indicator, hosted by WinForms windows in an ElementHost while something loads.
    /// </summary>
    public partial class LoadingCircle : UserControl
    {
        public LoadingCircle()
        {
            InitializeComponent();
        }
    }
}
