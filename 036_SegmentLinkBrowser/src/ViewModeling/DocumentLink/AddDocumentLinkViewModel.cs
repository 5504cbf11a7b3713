/*
 * View model for the dialog that adds a link to one document. Bound text properties hold the
 * title, the target and the description, and commands run browse, save, help and close. Ok passes
 * the fields to DocumentLinkFunctions.AddLink, which reports its own errors, and does not close
 * the window. The code showing the window must assign CloseAction before Cancel runs, as ShowMenu
 * in the browser view model does.
 */
using System;
using WPFCommon;
using SegmentLinkBrowser;
using LngSelect;
using System.Windows.Forms;

namespace SegmentLinkBrowser.ViewModeling.DocumentLink
{
    public class AddDocumentLinkViewModel : ModelBase
    {
        public Action CloseAction { get; set; }
        
        private int _userId;
        private int _docId;

        public RelayCommand CmdOk { get; set; }
        public RelayCommand CmdCancel { get; set; }
        public RelayCommand CmdHelp { get; set; }
        public RelayCommand CmdBrowse { get; set; }

        public string TtlDocLink
		{
			get { return GetValue("TtlDocLink") as string; }
			set { SetValue("TtlDocLink", value); }
		}

        public string TxtTitle
        {
            get { return GetValue("TxtTitle") as string; }
            set { SetValue("TxtTitle", value); }
        }

        public string TxtDocumend
        {
            get { return GetValue("TxtDocumend") as string; }
            set { SetValue("TxtDocumend", value); }
        }

        public string TxtDescription
        {
            get { return GetValue("TxtDescription") as string; }
            set { SetValue("TxtDescription", value); }
        }

        public AddDocumentLinkViewModel(int userId, int docId)
        {
            _userId = userId;
            _docId = docId;
            // The dialog title is looked up from the localisation table by number.
            TtlDocLink = LocalisationDb.GetLng(2644);
            CmdCancel = new RelayCommand(Close);
            CmdOk = new RelayCommand(Ok);
            CmdHelp = new RelayCommand(Help);
            CmdBrowse = new RelayCommand(Browse);               
        }

        private void Browse()
        {
            OpenFileDialog f = new OpenFileDialog();
            f.Multiselect = false;
            // Only a confirmed choice replaces the target; cancelling keeps whatever was typed.
            if (f.ShowDialog() == DialogResult.OK)
            {
                TxtDocumend = f.FileName;
            }
        }

        private void Close()
        {            
            CloseAction();
        }

        private void Ok()
        {
            DocumentLinkFunctions.AddLink(_docId, TxtTitle, TxtDocumend, TxtDescription);
        }

        private void Help()
        {
            VelneZa.HelpLink.OpenHelp("G_Lnk_Help_DocLnk_");
        }
    }
}
