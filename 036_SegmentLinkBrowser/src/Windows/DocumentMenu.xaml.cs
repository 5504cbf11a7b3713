using SegmentLinkBrowser.ViewModeling;
using SegmentLinkBrowser.ViewModeling.DocumentLink;
using System.Windows;

namespace SegmentLinkBrowser.Windows
{
    /// <summary>
    /// Interaction logic for DocumentMenu.xaml
    /// </summary>
    public partial class DocumentMenu : Window
    {
        // SegmentLink Menu
        public DocumentMenu(SegmentMenuViewModel vm)
        {
            // One window serves every menu view model and only DataContext differs, so the
            // window's bindings must match the property names of whichever model is passed.
            InitializeComponent();
            DataContext = vm;
        }

        // Document Menu - Add
        public DocumentMenu(AddDocumentLinkViewModel vm)
        {
            InitializeComponent();
            DataContext = vm;
        }

        // Document Menu - Add Patent
        public DocumentMenu(AddPatentLinkViewModel vm)
        {
            InitializeComponent();
            DataContext = vm;
        }

        // Document Menu - Edit
        public DocumentMenu(EditDocumentLinkViewModel vm)
        {
            InitializeComponent();
            DataContext = vm;
        }
    }
}
