/*
 * View model for the dialog that edits an existing document link. The constructor fills the bound
 * text properties from the selected row. Ok writes them back through
 * DocumentLinkFunctions.UpdateLink under the same link and document ids and then closes the
 * window. The browser view model supplies CloseAction before showing the window, and both Ok and
 * Cancel need it.
 */
using System;
using WPFCommon;
using LngSelect;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Common.Diagnostics;

namespace SegmentLinkBrowser.ViewModeling.DocumentLink
{
    public class EditDocumentLinkViewModel:ModelBase
    {
        public Action CloseAction { get; set; }

        private int _usrid;
        private int _docid;
        private int _linkid;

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

        public EditDocumentLinkViewModel(int usrid, int docid, int linkid, string title, string href, string info)
        {
            _usrid = usrid;
            _docid = docid;
            _linkid = linkid;
            TxtTitle = title;
            TxtDocumend = href;
            TxtDescription = info;

            CmdOk = new RelayCommand(Ok);
            CmdCancel = new RelayCommand(Cancel);
            CmdHelp = new RelayCommand(Help);
            CmdBrowse = new RelayCommand(Browse);
        }

        private void Ok()
        {
            try
            {
                // UpdateLink catches and shows failures of the update itself, so the window still
                // closes after them. Exceptions from building the link object escape UpdateLink;
                // they skip CloseAction and are shown here.
                DocumentLinkFunctions.UpdateLink(_docid, _linkid, TxtTitle, TxtDocumend, TxtDescription);
                CloseAction();
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly, null);
            }
        }

        private void Browse()
        {
            try
            {
                OpenFileDialog f = new OpenFileDialog();
                f.Multiselect = false;
                // Only a confirmed file choice replaces the target path. Errors from the dialog
                // are reported and shown rather than passed to the command.
                if (f.ShowDialog() == DialogResult.OK)
                {
                    TxtDocumend = f.FileName;
                }
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly, null);
            }
        }

        private void Cancel()
        {
            CloseAction();
        }

        private void Help()
        {
            VelneZa.HelpLink.OpenHelp("G_Lnk_Help_DocLnk_");
        }
    }
}
