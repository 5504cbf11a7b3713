using System.Windows;

namespace ActionItems.Windows
{
    /// <summary>
    /// The runs of one monitoring: started, completed, documents found and assigned, error.
    /// </summary>
    public partial class AutoSearchHistoryWindow : Window
    {
        public AutoSearchHistoryWindow(BusinessLogic.AutoSearch model)
        {
            DataContext = new AutoSearchHistoryWindowViewModel(model);
            InitializeComponent();
        }
    }
}
