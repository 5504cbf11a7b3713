/*
 * Backs the add/edit link dialog. The view edits title, document path and description, and OK
 * sends them to the server as a three-element array in that order. The constructor chosen sets the
 * mode, because it binds CmdOk either to OkAdd, which needs the segment id, or to OkEdit, which
 * needs the link id. After the server call, the returned link is raised through segmentLinkHandler
 * and the dialog is closed through CloseAction, which the opener must assign before any command
 * runs.
 */
using System;
using System.Windows.Media;
using LngSelect;
using SegmentLinkBrowser.Properties;
using SegmentLinkBrowser.ViewModeling.DocumentLink;
using Common.Diagnostics;
using Common.Dialogs;
using SegmentLinkBrowser.UserControls;
using WPFCommon;
using VelneZa;
using System.Windows;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using SegmentLinkBrowser.Windows;
using System.Windows.Forms.Integration;


namespace SegmentLinkBrowser.ViewModeling
{
    public class SegmentMenuViewModel : ModelBase
    {
        // Private members
        private int                     _sgtId;
        /// <summary>
        /// Only the edit constructor sets _linkId and only the add constructor sets _sgtId, so in
        /// each mode the other field stays 0.
        /// </summary>
        private long                    _linkId;

        public System.Action      CloseAction { get; set; }

        // Events
        public event SegmentLinkEventHandler      segmentLinkHandler;
        // Commands
        public RelayCommand             CmdOk { get; set; }
        public RelayCommand             CmdCancel { get; set; }
        public RelayCommand             CmdHelp { get; set; }
        public RelayCommand             CmdBrowse { get; set; }

        public ImageSource              Icon
        {
            get { return ImageConverter.ConvertImgToImageSource(Resources.InvNav.ToBitmap()); }
        }

        #region Properties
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
        #endregion

        // =======================================================================
        // ======================== AddMode Constructor ==========================
        // =======================================================================
        public SegmentMenuViewModel(int sgtId)
        {
            CmdOk = new RelayCommand(OkAdd);
            CmdCancel = new RelayCommand(Cancel);
            CmdHelp = new RelayCommand(Help);
            CmdBrowse = new RelayCommand(Browse);
            TtlDocLink = LocalisationDb.GetLng("2644:&Link to Document");
            _sgtId = sgtId;
        }

        // =======================================================================
        // ======================= EditMode Constructor ==========================
        // =======================================================================
        public SegmentMenuViewModel(long linkId, string title, string docPath, string info)
        {
            CmdOk = new RelayCommand(OkEdit);
            CmdCancel = new RelayCommand(Cancel);
            CmdHelp = new RelayCommand(Help);
            CmdBrowse = new RelayCommand(Browse);

            // The fields are first set to empty and then overwritten with the passed values, nulls
            // included.
            TxtTitle = "";
            TxtDocumend = "";
            TxtDescription = "";

            TtlDocLink = LocalisationDb.GetLng("2647:&Link to Document");
            TxtTitle = title;
            TxtDocumend = docPath;
            TxtDescription = info;
            _linkId = linkId;
        }

        // ===================
        // ==== OkAdd
        // ===================
        public void OkAdd()
        {
            // Add requires a non-empty path, while title and description may be empty or null. The
            // event is raised before the dialog closes, so the listener updates its list while the
            // dialog is still open.
            if (!string.IsNullOrEmpty(TxtDocumend))
            {
                OnSegmentLink(new SegmentLinkArgs { segmentLink = SegmentLinkFunctions.AddLink(_sgtId, new[] { TxtTitle, TxtDocumend, TxtDescription }) });
                CloseAction();
            }
            else
            {
                SipDialog.Show(LocalisationDb.GetLng("7123:Document path empty"));
            }
        }

        // ===================
        // ==== OkEdit
        // ===================
        public void OkEdit()
        {
            // The fields are sent without checking the path. Whatever the server returns is passed
            // on, and a null link makes the browser reload its whole list.
            OnSegmentLink(new SegmentLinkArgs { segmentLink = SegmentLinkFunctions.EditLink(new[] { TxtTitle, TxtDocumend, TxtDescription }, _linkId) });
            CloseAction();
        }

        // ===================
        // ==== Cancel
        // ===================
        public void Cancel()
        {
            CloseAction();
        }

        // ===================
        // ==== Help
        // ===================
        public void Help()
        {
            HelpLink.OpenHelp("G_Lnk_Help_SgtLnk_");
        }

        // ===================
        // ==== Browse
        // ===================
        public void Browse()
        {
            try
            {
                // A Windows Forms file dialog. Only a confirmed selection overwrites TxtDocumend,
                // so cancelling keeps the current path.
                OpenFileDialog ofd = new OpenFileDialog();
                ofd.Multiselect = false;

                if (ofd.ShowDialog() == DialogResult.OK)
                {
                    TxtDocumend = ofd.FileName;
                }
            }
            catch (Exception vException)
            {
                ErrorReporting.ReportError(vException);
                SipDialog.Show(vException.Message);
            }
        }

        // + delegate method to invoke the event handler
        public virtual void OnSegmentLink(SegmentLinkArgs e)
        {
            // Copying the delegate to a local first means a handler removed between the null check
            // and the call cannot cause a call on null.
            SegmentLinkEventHandler del = segmentLinkHandler;
            if (del != null)
            {
                del(this, e);
            }
        }
    }
}
