/*
 * View model behind the document link browser. It lists one document's links as DocumentLinkRow
 * items and offers commands to add, edit, delete and open them and to show help. ShowLinks sets
 * the document id that Add, Edit and RefreshLinkList reuse, so it has to run first. Add and Edit
 * show a modal link dialog and reload the list when it closes; Delete reloads right after
 * deleting. The user id is stored on the shared DocumentLinkEditor.Default, and the dialog view
 * models are built with the value read back from it.
 */
using System;
using WPFCommon;
using VelneZa;
using LngSelect;
using System.Diagnostics;
using Common.Diagnostics;
using Microsoft.VisualBasic;
using System.Windows.Forms.Integration;
using System.Windows.Controls;
using System.Windows.Forms;
using System.Collections.ObjectModel;
using SegmentLinkBrowser;

namespace SegmentLinkBrowser.ViewModeling
{
    public class DocumentLinkBrowserViewModel : ModelBase
    {
        private int _docid;
        private ServerUserOptions _options;

        public ObservableCollection<SegmentLinkBrowser.ViewModeling.DocumentLink.DocumentLinkRow> DocumentLinkList { get; set; }
        public SegmentLinkBrowser.ViewModeling.DocumentLink.DocumentLinkRow SelectedDocLink { get; set; }

        public string AddIsEnabled
        {
            get { return GetValue("AddIsEnabled") as string; }
            set { SetValue("AddIsEnabled", value); }
        }

        public string AddPatentVisibility
        {
            get { return GetValue("AddPatentVisibility") as string; }
            set { SetValue("AddPatentVisibility", value); }
        }

        public string EditIsEnabled
        {
            get { return GetValue("EditIsEnabled") as string; }
            set { SetValue("EditIsEnabled", value); }
        }

        public string DeleteIsEnabled
        {
            get { return GetValue("DeleteIsEnabled") as string; }
            set { SetValue("DeleteIsEnabled", value); }
        }

        public string WebAddress
        {
            get { return GetValue("WebAddress") as string; }
            set { SetValue("WebAddress", value); }
        }

        public string HtmlToDisplay
        {
            get { return GetValue("HtmlToDisplay") as string; }
            set { SetValue("HtmlToDisplay", value); }
        }

        public RelayCommand CmdAdd { get; set; }        
        public RelayCommand CmdOpenDocument { get; set; }
        public RelayCommand CmdOpenDocumentStandard { get; set; }
        public RelayCommand CmdEdit { get; set; }
        public RelayCommand CmdDelete { get; set; }
        public RelayCommand CmdHelp { get; set; }
        public RelayCommand CmdClose { get; set; }

        /// <summary>
        /// Pointer to method which closes the view after user action
        /// </summary>
        public Action CloseAction { get; set; }


        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="usrid">user id</param>
        public DocumentLinkBrowserViewModel(int usrid, ServerUserOptions opt)
        {
            // Add and Edit read this user id back from DocumentLinkEditor.Default when they build
            // their dialogs.
            DocumentLinkEditor p = DocumentLinkEditor.Default;
            p.UserId = usrid;
            DocumentLinkList = new ObservableCollection<SegmentLinkBrowser.ViewModeling.DocumentLink.DocumentLinkRow>();
            CmdAdd = new RelayCommand(Add);
            CmdEdit = new RelayCommand(Edit);
            CmdDelete = new RelayCommand(Delete);
            CmdOpenDocument = new RelayCommand(OpenLink);
            // Both bindings share one command instance, so either one opens the selected link the
            // same way.
            CmdOpenDocumentStandard = CmdOpenDocument;
            CmdHelp = new RelayCommand(() => mitHelp_Click(this, EventArgs.Empty));
            CmdClose = new RelayCommand(() => Cancel(null));
            _options = opt;
            // The column options are separated by semicolons. When no column order is stored, the
            // constructor stops here, after the commands and options have already been set.
            string LsNames = _options.get_ValStr("dlb_ColumnsOrder");
            if (String.IsNullOrEmpty(LsNames)) return;
            string[] LNames = LsNames.Split(';');
            string LsVisible = _options.get_ValStr("dlb_VisibleColumns");
            string[] LVisible = LsVisible.Split(';');
        }

        private void mitHelp_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                VelneZa.HelpLink.OpenHelp("G_Lnk_Help_DocLnk_");
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly, null);
            }

        }

        /// <summary>
        /// Hands the address or path to Process.Start. Failures are reported and shown rather than
        /// thrown.
        /// </summary>
        private void NavigateURL(string inUrl)
        {

            try
            {
                Process.Start(inUrl);
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly, null);
            }
        }

        private void Cancel(object obj)
        {
            // Throws if the view never assigned CloseAction.
            CloseAction.Invoke();
        }

        /// <summary>
        /// Add and Edit open the link dialog for the shown document; the list is read again when
        /// it closes.
        /// </summary>
        private void Add()
        {
            var vm = new SegmentLinkBrowser.ViewModeling.DocumentLink.AddDocumentLinkViewModel(DocumentLinkEditor.Default.UserId, _docid);
            ShowMenu(new SegmentLinkBrowser.Windows.DocumentMenu(vm), a => vm.CloseAction = a);
        }

        private void Edit()
        {
            if (SelectedDocLink == null) return;
            var vm = new SegmentLinkBrowser.ViewModeling.DocumentLink.EditDocumentLinkViewModel(DocumentLinkEditor.Default.UserId,
                _docid, SelectedDocLink.linkid, SelectedDocLink.Title, SelectedDocLink.Link, SelectedDocLink.Info);
            ShowMenu(new SegmentLinkBrowser.Windows.DocumentMenu(vm), a => vm.CloseAction = a);
        }

        /// <summary>
        /// Keyboard interop is enabled so the WPF window gets keystrokes under a Windows Forms
        /// host. The dialog's view model then receives the window's Close, and ShowDialog blocks
        /// until the window closes. Only after that is the list reloaded, so that the dialog's
        /// changes appear.
        /// </summary>
        private void ShowMenu(System.Windows.Window menu, Action<Action> setClose)
        {
            ElementHost.EnableModelessKeyboardInterop(menu);
            setClose(menu.Close);
            menu.ShowDialog();
            RefreshLinkList();
        }

        private void Delete()
        {
            if (SelectedDocLink == null) return;
            // DeleteLink reports and shows its own failures, so the list is reloaded even when
            // nothing was deleted.
            DocumentLinkFunctions.DeleteLink(SelectedDocLink.linkid);
            RefreshLinkList();
        }

        /// <summary>
        /// Patent links open in the patent viewer, all others with the program the system names.
        /// </summary>
        private void OpenLink()
        {
            if (SelectedDocLink == null) return;
            string link = SelectedDocLink.Link;
            NavigateURL(link.StartsWith("patent://") ? new PatentLink().GetPatentUrl(link) : link);
        }

        private void FillLinkList(VelneZa.DocumentLink[] links)
        {
            // Cleared first, so a reload replaces the rows instead of appending to them.
            DocumentLinkList.Clear();

            foreach (VelneZa.DocumentLink link in links)  {
                string CCDocNoKd = null;
                string CreationDate = null;
                string LastModDate = null;

                try {
                    // A failed GetCCDocnoKD call is only reported; the row is still added with
                    // CCDocNoKd left null.
                    CCDocNoKd = link.GetCCDocnoKD();
                }
                catch (Exception ex) {
                    ErrorReporting.ReportError(ex);
                }

                // AddFrom and ChangedFrom join PreName and LastName with one space, calling
                // GetCreatorUser and GetLastModUser once for each part. Img follows the prefix
                // rules of DocumentLinkFunctions.GetLinkImage.
                DocumentLinkList.Add(new SegmentLinkBrowser.ViewModeling.DocumentLink.DocumentLinkRow {
                    Img = DocumentLinkFunctions.GetLinkImage(link.Link),
                    CCDocNoKd = CCDocNoKd,
                    Title = link.Title,
                    AddFrom = link.GetCreatorUser().PreName + " " + link.GetCreatorUser().LastName,
                    AddAt = link.CreationDate,
                    ChangedFrom = link.GetLastModUser().PreName + " " + link.GetLastModUser().LastName,
                    ChangedAt = link.LastModDate,
                    Info = link.Info,
                    docid = link.DocId,
                    Link = link.Link,
                    linkid = link.LinkId
                });
            }
        }

        public void ShowLinks(int docId)
        {
            try
            {
                // Stored before loading, so that RefreshLinkList, Add and Edit later work on this
                // document.
                _docid = docId;
                WebAddress = "";
                var links = new VelneZa.DocumentLink[0];
                // When GetAllLinksForDocument has already shown an error, it returns null.
                // FillLinkList then throws on that null array, and the catch below reports the
                // exception.
                links = DocumentLinkFunctions.GetAllLinksForDocument(docId);
                FillLinkList(links);
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly, null);
            }
        }

        public void RefreshLinkList()
        {
            try
            {
                WebAddress = "";
                var links = new VelneZa.DocumentLink[0];
                // The same load as ShowLinks, but for the stored document id. Before ShowLinks has
                // run, that id is 0.
                links = DocumentLinkFunctions.GetAllLinksForDocument(_docid);
                FillLinkList(links);
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly, null);
            }
        }
    }
}
