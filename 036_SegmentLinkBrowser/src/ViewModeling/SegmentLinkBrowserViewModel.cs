/*
 * Backs the link browser window for one segment. It checks the user's permission level, loads the
 * segment's links into an observable list, and exposes commands to add, edit, delete, open and
 * show help. Add and edit open a modal DocumentMenu whose SegmentMenuViewModel raises
 * segmentLinkHandler; UpdateSegmentLinkList then replaces or appends the changed link. Button
 * states, column checkboxes and column visibilities are all stored as strings through
 * GetValue/SetValue, so the view binds to text such as "True" or "Collapsed". Each column checkbox
 * setter recomputes its matching visibility, and LoadColumns seeds them from a digit-string user
 * option that Browser writes back when the window closes.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Media;
using LngSelect;
using SegmentLinkBrowser.Properties;
using Common.Diagnostics;
using Common.Dialogs;
using WPFCommon;
using System.Collections.ObjectModel;
using VelneZa;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Forms.Integration;
using SegmentLinkBrowser.Windows;

namespace SegmentLinkBrowser.ViewModeling
{
    /// <summary>
    /// All loading happens in the constructor, so an instance shows the server state as it was when
    /// the instance was created.
    /// </summary>
    public class SegmentLinkBrowserViewModel : ModelBase
    {
        #region Private Members
        // Private Members
        private int _userId;
        /// <summary>
        /// Segment whose links are listed; it is also passed to SegmentMenuViewModel when a new
        /// link is added.
        /// </summary>
        private int _sgtId;
        /// <summary>
        /// Set only when the permission level is 0; it skips the initial load and turns Delete into
        /// a no-op.
        /// </summary>
        public bool _isDenied;
        #endregion

        #region Public Members

        public string Title
        {
            get { return GetValue("Title") as string; }
            set { SetValue("Title", value); }
        }
        
        public ImageSource Icon
        {
            // Converted from the InvNav resource on every read, so each get builds a new image
            // source.
            get { return ImageConverter.ConvertImgToImageSource(Resources.InvNav.ToBitmap()); }
        }

        /// <summary>
        /// Holds "True" or "False" as text, written by EnableButtons; EditIsEnabled and
        /// DeleteIsEnabled follow the same rule.
        /// </summary>
        public string AddIsEnabled
        {
            get { return GetValue("AddIsEnabled") as string; }
            set { SetValue("AddIsEnabled", value); }
        }

        /// <summary>
        /// Set to "Collapsed" in the constructor and not changed anywhere else in this class.
        /// </summary>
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

        public string ResultDialog
        {
            get { return GetValue("ResultDialog") as string; }
            set { SetValue("ResultDialog", value); }
        }
        #endregion

        #region Properties for Columns

        /// <summary>
        /// Column checkbox state as "True"/"False" text. The setter stores the value and then
        /// recomputes the matching visibility property, so the column follows whether the value is
        /// set from code or from the view. A value that Boolean.Parse cannot read throws inside
        /// that recompute.
        /// </summary>
        public string IsDescriptionChecked
        {
            get { return GetValue("IsDescriptionChecked") as string; }
            set
            {
                SetValue("IsDescriptionChecked", value);
                IsDescription();
            }
        }
        public string IsAddedChecked
        {
            get { return GetValue("IsAddedChecked") as string; }
            set
            {
                SetValue("IsAddedChecked", value);
                IsAdded();
            }
        }

        public string IsAddedAtChecked
        {
            get { return GetValue("IsAddedAtChecked") as string; }
            set
            {
                SetValue("IsAddedAtChecked", value);
                IsAddedAt();
            }
        }
        public string IsModifyChecked
        {
            get { return GetValue("IsModifyChecked") as string; }
            set
            {
                SetValue("IsModifyChecked", value);
                IsModify();
            }
        }
        public string IsModifyAtChecked
        {
            get { return GetValue("IsModifyAtChecked") as string; }
            set
            {
                SetValue("IsModifyAtChecked", value);
                IsModifyAt();
            }
        }

        #endregion

        #region Visibilitiespropertys
        /// <summary>
        /// Visibility names as text ("Visible" or "Collapsed"), written only by the Is* helpers at
        /// the end of the class.
        /// </summary>
        public string DescriptionVisibilitiy
        {
            get { return GetValue("DescriptionVisibilitiy") as string; }
            set { SetValue("DescriptionVisibilitiy", value); }
        }

        public string AddFromVisibility
        {
            get { return GetValue("AddFromVisibility") as string; }
            set { SetValue("AddFromVisibility", value); }
        }

        public string AddAtVisibility
        {
            get { return GetValue("AddAtVisibility") as string; }
            set { SetValue("AddAtVisibility", value); }
        }

        public string ChangedFromVisibility
        {
            get { return GetValue("ChangedFromVisibility") as string; }
            set { SetValue("ChangedFromVisibility", value); }
        }

        public string ChangedAtVisibility
        {
            get { return GetValue("ChangedAtVisibility") as string; }
            set { SetValue("ChangedAtVisibility", value); }
        }
        #endregion

        #region Binding Propertie
        /// <summary>
        /// Created once in the constructor and afterwards only cleared, added to or removed from,
        /// so bindings to this instance see every change.
        /// </summary>
        public ObservableCollection<SegmentLink> SegmentLinkList { get; set; }
        /// <summary>
        /// Holds the grid's selection and is null when nothing is selected; Edit, Delete and both
        /// open methods each handle that case. As a plain auto-property, setting it from code
        /// raises no change notification.
        /// </summary>
        public SegmentLink SelectedDocLink { get; set; }

        public RelayCommand CmdAddDocument { get; set; }
        public RelayCommand CmdOpenDocument { get; set; }
        public RelayCommand CmdOpenDocumentStandard { get; set; }
        public RelayCommand CmdEdit { get; set; }
        public RelayCommand CmdDelete { get; set; }
        public RelayCommand CmdHelp { get; set; }
        public RelayCommand CmdClose { get; set; }
        /// <summary>
        /// Must be assigned by the code that opens the window before CmdClose runs, because Close
        /// invokes it directly.
        /// </summary>
        public System.Action CloseAction { get; set; }

        #endregion

        // =======================================================================
        // ============================ Constructor ==============================
        // =======================================================================
        public SegmentLinkBrowserViewModel(int sgtId, int usrId) 
        {
            Title = LocalisationDb.GetLng("2867:Document Link");
            // Collection witch contains documents
            SegmentLinkList = new ObservableCollection<SegmentLink>();
            AddPatentVisibility = Visibility.Collapsed.ToString();
            // Objects from XAML => ViewModel
            CmdAddDocument = new RelayCommand(AddDoc);
            CmdOpenDocument = new RelayCommand(OpenDocument);
            CmdOpenDocumentStandard = new RelayCommand(OpenDocumentStandard);
            CmdEdit = new RelayCommand(Edit);
            CmdDelete = new RelayCommand(Delete);
            CmdHelp = new RelayCommand(Help);
            CmdClose = new RelayCommand(Close);

            // Column settings are loaded before the permission check, so they are set even when
            // access is denied.
            LoadColumns();

            // Must be set before ViewDocuments, which reads the field and takes no parameter.
            _sgtId = sgtId;

            SegmentLinkEditor.Default.UserId = usrId;
            _userId = usrId;

            // Permission may show a dialog and set _isDenied; links are fetched only when access
            // was not denied.
            Permission(sgtId);
            if (!_isDenied)
            {
                ViewDocuments();
            }
            // WebAddress starts empty, so no document is shown until OpenDocument runs.
            WebAddress = "";
        }



        private void LoadColumns()
        {
            ServerUserOptions muo = ServerUserOptions.UserOptions;
            // The option holds one digit per column, in the order IsDescriptionChecked,
            // IsAddedChecked, IsAddedAtChecked, IsModifyChecked, IsModifyAtChecked. For example,
            // "10110" shows the description, added-at and modify columns and hides the other two.
            string columnVisibility = muo.get_ValStr("SgtLnkColVisibility");
            // Only the first five characters are read. Each digit passes through ToInt32 and then
            // ToBoolean, so any non-zero digit means shown and a non-digit throws. Strings of four
            // characters or fewer fall back to showing every column.
            if (columnVisibility.Length > 4)
            {
                IsDescriptionChecked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(columnVisibility[0]))).ToString();
                IsAddedChecked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(columnVisibility[1]))).ToString();
                IsAddedAtChecked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(columnVisibility[2]))).ToString();
                IsModifyChecked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(columnVisibility[3]))).ToString();
                IsModifyAtChecked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(columnVisibility[4]))).ToString();
            }
            else
            {
                IsDescriptionChecked = true.ToString();
                IsAddedChecked = true.ToString();
                IsAddedAtChecked = true.ToString();
                IsModifyChecked = true.ToString();
                IsModifyAtChecked = true.ToString();
            }
        }

        // ===================
        // ==== Permission
        // ===================
        private void Permission(int sgtId)
        {
            // Level 0 denies access (a message, _isDenied set, buttons off); levels 1 to 3, and
            // any negative value, allow viewing with add/edit/delete disabled; 4 and above enable
            // them.
            int pms = SegmentLinkFunctions.GetSgtPms(sgtId);
            if (pms == 0)
            {
                SipDialog.Show(LocalisationDb.GetLng("1144:Keine Rechte vorhanden"));
                _isDenied = true;
                EnableButtons(false);
            }
            else if (pms < 4)
            {
                EnableButtons(false);
            }
            else
            {
                EnableButtons(true);
            }
        }

        // ===================
        // ==== EnableButtons
        // ===================
        private void EnableButtons(bool enabled)
        {
            // All three buttons share one state; no permission level enables only some of them.
            AddIsEnabled = enabled.ToString();
            EditIsEnabled = enabled.ToString();
            DeleteIsEnabled = enabled.ToString();
        }

        // ===================
        // ==== ViewDocuments
        // ===================
        private void ViewDocuments()
        {
            // A null result leaves the current list as it is; otherwise the list is cleared and
            // refilled in array order, which drops any entries patched in locally.
            SegmentLink[] slLinkArray = SegmentLinkFunctions.GetAllLinksForSegment(_sgtId);

            if (slLinkArray != null)
            {
                SegmentLinkList.Clear();

                foreach (SegmentLink lkId in slLinkArray)
                {
                    SegmentLinkList.Add(lkId);
                }
            }
        }

        // ===================
        // ==== AddDoc
        // ===================
        private void AddDoc()
        {
            // The one-argument constructor puts the dialog in add mode, with OK bound to OkAdd.
            var documentMenuVm = new SegmentMenuViewModel(_sgtId);
            DocumentMenu wdocmenu = new DocumentMenu(documentMenuVm);
            // Lets the WPF window receive keyboard input when it is shown from a Windows Forms
            // message loop.
            ElementHost.EnableModelessKeyboardInterop(wdocmenu);
            documentMenuVm.CloseAction = wdocmenu.Close;
            // The handler is attached before ShowDialog, which blocks until the dialog calls
            // CloseAction; the list is therefore updated while the dialog is still open.
            documentMenuVm.segmentLinkHandler += UpdateSegmentLinkList;
            wdocmenu.ShowDialog();
        }

        // ===================
        // ==== Edit
        // ===================
        private void Edit()
        {
            try
            {
                // When nothing is selected, reading SelectedDocLink throws NullReferenceException,
                // and the catch below shows a message instead. The edit-mode constructor binds OK
                // to OkEdit for the selected LinkId.
                var viewModel = new SegmentMenuViewModel(SelectedDocLink.LinkId, SelectedDocLink.Title, SelectedDocLink.DocPath, SelectedDocLink.Description);
                DocumentMenu wdocmenu = new DocumentMenu(viewModel);
                ElementHost.EnableModelessKeyboardInterop(wdocmenu);
                viewModel.CloseAction = wdocmenu.Close;
                viewModel.segmentLinkHandler += UpdateSegmentLinkList;
                wdocmenu.ShowDialog();
            }
            catch (NullReferenceException ex)
            {
                Console.WriteLine(ex.Message);
                SipDialog.Show(LocalisationDb.GetLng("7122:No document selected"));
            }
        }

        // ===================
        // ==== Delete
        // ===================
        public void Delete()
        {
            // Does nothing when access was denied. It is public so that the grid's Delete key can
            // call it directly.
            if (!_isDenied)
            {
                if (SelectedDocLink != null)
                {
                
                    if (SipDialog.Show(LocalisationDb.GetLng("2649:Do you want to delete this alias?"),
                        LocalisationDb.GetLng("2648:Delete Document Link"), MessageBoxButtons.YesNo) == 
                        DialogResult.Yes)
                    {
                        // The link is deleted on the server first, and the local list is then
                        // patched in place instead of being reloaded.
                        SegmentLinkFunctions.DeleteLink(SelectedDocLink.LinkId);

                        if (SegmentLinkList.Contains(SelectedDocLink))
                        {
                            SegmentLinkList.Remove(SelectedDocLink);
                        }
                    }    
                }
                else
                {
                    SipDialog.Show(LocalisationDb.GetLng("7121:No document seletced"));
                }
            }
        }

        // ===================
        // ==== Help
        // ===================
        private void Help()
        {
            try
            {
                // Any exception while opening help is reported and shown, so a failed help lookup
                // does not bring down the window.
                HelpLink.OpenHelp("G_Lnk_Help_SgtLnk_");
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                SipDialog.Show(ex.Message);
            }

        }

        // ===================
        // ==== Close
        // ===================
        private void Close()
        {
            CloseAction();
        }

        // ===================
        // ==== OpenDocument
        // ===================
        public void OpenDocument()
        {
            // Cleared first so that a failed open leaves no stale address from the previous
            // selection.
            WebAddress = "";
            
            //Is document selected?
            if (SelectedDocLink != null)
            {

                string urlPath = SelectedDocLink.DocPath;

                // Does document path seem acceptable?
                if (System.IO.File.Exists(urlPath) || (urlPath != null && urlPath.StartsWith("www.")))
                {
                    if (urlPath.StartsWith("www."))
                    {
                        WebAddress = "https://" + urlPath;
                    }
                    else
                    {
                        WebAddress = "file:///" + urlPath;
                    }
                }
                else
                {
                    SipDialog.Show(LocalisationDb.GetLng("7083:Document does not exist"));
                }
            }
            else
            {
                SipDialog.Show(LocalisationDb.GetLng("7121:No document seletced"));
            }
        }

        // ===================
        // ==== OpenDocumentStandard
        // ===================
        public void OpenDocumentStandard()
        {
            // Passes the path to the operating system's default handler through Process.Start
            // instead of the embedded view. A null SelectedDocLink or a failed launch lands in the
            // catch and shows the same file-missing message.
            try
            {
                string docPath = SelectedDocLink.DocPath;

                if (System.IO.File.Exists(docPath))
                {
                    // GetFullPath resolves a relative path against the current directory before
                    // launching.
                    System.Diagnostics.Process.Start(System.IO.Path.GetFullPath(docPath));
                }
                else if (docPath != null && docPath.StartsWith("www."))
                {
                    System.Diagnostics.Process.Start("https://" + docPath);
                }
                else
                {
                    SipDialog.Show(LocalisationDb.GetLng("2691:File doesn't exist."));
                }
            }
            catch (Exception ex)
            {
                SipDialog.Show(LocalisationDb.GetLng("2691:File doesn't exist."));
                Console.WriteLine(ex.Message);
            }
        }


        // ===================
        // ==== UpdateSegmentLinkList
        // ===================
        public void UpdateSegmentLinkList(object sender, SegmentLinkArgs e)
        {
            // Handles the dialog's event. A returned link replaces the list entry with the same
            // LinkId, which is removed and then appended at the end, so an edited row moves to the
            // bottom. A null link triggers a full reload from the server.
            int index = -1;

            if (e.segmentLink != null)
            {
                foreach (SegmentLink doc in SegmentLinkList)
                {
                    if (doc.LinkId == e.segmentLink.LinkId)
                    {
                        index = SegmentLinkList.IndexOf(doc);
                    }
                }

                if (index != -1)
                {
                    SegmentLinkList.RemoveAt(index);
                }

                // Also runs when no entry matched, so a newly added link is simply appended.
                SegmentLinkList.Add(e.segmentLink);
            }
            else
            {
                ViewDocuments();
            }
        }

        // ===================
        // ==== IsDescription
        // ===================
        private void IsDescription()
        {
            // Boolean.Parse accepts "True" or "False" in any letter case; the result picks Visible
            // or Collapsed, stored as text.
            if (Boolean.Parse(IsDescriptionChecked))
            {
                DescriptionVisibilitiy = Visibility.Visible.ToString();
            }
            else
            {
                DescriptionVisibilitiy = Visibility.Collapsed.ToString();
            }
        }

        // ========================
        // ==== IsAdded
        // ========================
        private void IsAdded()
        {
            // Same pattern, driving AddFromVisibility from IsAddedChecked.
            if (Boolean.Parse(IsAddedChecked))
            {
                AddFromVisibility = Visibility.Visible.ToString();
            }
            else
            {
                AddFromVisibility = Visibility.Collapsed.ToString();
            }
        }

        // ==========================
        // ==== IsAddedAt
        // ==========================
        private void IsAddedAt()
        {
            // Same pattern, driving AddAtVisibility from IsAddedAtChecked.
            if (Boolean.Parse(IsAddedAtChecked))
            {
                AddAtVisibility = Visibility.Visible.ToString();
            }
            else
            {
                AddAtVisibility = Visibility.Collapsed.ToString();
            }
        }
        
        // ==========================
        // ==== IsModify
        // ==========================
        private void IsModify()
        {
            // Same pattern, driving ChangedFromVisibility from IsModifyChecked.
            if (Boolean.Parse(IsModifyChecked))
            {
                ChangedFromVisibility = Visibility.Visible.ToString();
            }
            else
            {
                ChangedFromVisibility = Visibility.Collapsed.ToString();
            }
        }
        
        // ==========================
        // ==== IsModifyAt
        // ==========================
        private void IsModifyAt()
        {
            // Same pattern, driving ChangedAtVisibility from IsModifyAtChecked.
            if (Boolean.Parse(IsModifyAtChecked))
            {
                ChangedAtVisibility = Visibility.Visible.ToString();
            }
            else
            {
                ChangedAtVisibility = Visibility.Collapsed.ToString();
            }
        }

    }
}
