using System.Windows;
using ActionItems.ViewModels;

namespace ActionItems.Windows
{
    /// <summary>
    /// The workflow history of a document in a task, as loaded into the view model.
    /// </summary>
    public partial class WorkflowHistoryWindow : Window
    {
        public WorkflowHistoryWindow(WorkFlowHistoryWindowViewModel model)
        {
            DataContext = model;
            InitializeComponent();
        }
    }
}
