using System.Windows.Controls;

namespace ActionItems.Windows.UserControls
{
    /// <summary>
    /// Edits the action it is bound to (an ActionViewModel): name, items, add and remove.
    /// </summary>
    public partial class ActionControl : UserControl
    {
        public ActionControl()
        {
            InitializeComponent();
        }
    }
}
