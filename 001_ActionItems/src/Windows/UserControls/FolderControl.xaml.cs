using System.Windows.Controls;

namespace ActionItems.Windows.UserControls
{
    /// <summary>
    /// Shows and picks the folder of the view model it is bound to (Folder, ChangeFolderTitle,
    /// ChangeFolderCommand).
    /// </summary>
    public partial class FolderControl : UserControl
    {
        public FolderControl()
        {
            InitializeComponent();
        }
    }
}
