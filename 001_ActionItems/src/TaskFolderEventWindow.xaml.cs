using System.Windows;
using ActionItems.ViewModels;

namespace ActionItems
{
    /// <summary>
    /// The workflow rules: for a task and status (and a comment status), an action on a folder;
    /// filtered by process or task, added, edited, saved and deleted.
    /// </summary>
    public partial class TaskFolderEventWindow : Window
    {
        public TaskFolderEventWindow()
        {
            DataContext = new TaskFolderEventWindowViewModel();
            InitializeComponent();
            Icon = WPFCommon.ImageConverter.ConvertImgToImageSource(Properties.Resources.SIP.ToBitmap());
        }
    }
}
