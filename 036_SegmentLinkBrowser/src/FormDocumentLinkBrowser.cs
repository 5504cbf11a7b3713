using System;
using System.Windows.Forms;
using Common.Diagnostics;
using LngSelect;
using SegmentLinkBrowser.ViewModeling;
using SegmentLinkBrowser.ViewModeling.DocumentLink;
using VelneZa;
using strings = LngSelect.My.Resources.strings;

namespace DocumentLinkBrowser
{
    /// <summary>
    /// The links of one document (files, web pages, patents), the window the patent view and the
    /// result list open (005 Glob1.m_DocLinkBrowser). One window serves the program: closing it
    /// hides it. Its list and commands are those of DocumentLinkBrowserViewModel.
    /// </summary>
    public class FormDocumentLinkBrowser : Form
    {
        public delegate void LinkListChangedEventHandler(long docId, int cnt);

        /// <summary>
        /// Raised with the number of links each time the list of a document has been read.
        /// </summary>
        public event LinkListChangedEventHandler LinkListChanged;

        private static FormDocumentLinkBrowser m_instance;
        private readonly DocumentLinkBrowserViewModel m_vm;
        private readonly DataGridView m_grid = new DataGridView();
        private int m_docId;

        public static FormDocumentLinkBrowser GetInstance(int usrId, ServerUserOptions opt)
        {
            if (m_instance == null || m_instance.IsDisposed)
                m_instance = new FormDocumentLinkBrowser(usrId, opt);
            return m_instance;
        }

        private FormDocumentLinkBrowser(int usrId, ServerUserOptions opt)
        {
            m_vm = new DocumentLinkBrowserViewModel(usrId, opt);
            m_vm.CloseAction = Hide;
            Text = LocalisationDb.GetLng("2867:Document link");
            Size = new System.Drawing.Size(800, 400);

            m_grid.Dock = DockStyle.Fill;
            m_grid.AutoGenerateColumns = false;
            m_grid.ReadOnly = true;
            m_grid.AllowUserToAddRows = false;
            m_grid.MultiSelect = false;
            m_grid.RowHeadersVisible = false;
            m_grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            m_grid.Columns.Add(new DataGridViewImageColumn { DataPropertyName = "Img", Width = 24 });
            AddColumn("CCDocNoKd", strings.patentNumber);
            AddColumn("Title", strings.title);
            AddColumn("Info", strings.comment);
            AddColumn("AddFrom", strings.owner);
            AddColumn("AddAt", strings.creationTime);
            AddColumn("ChangedFrom", strings.lastModifiedUser);
            AddColumn("ChangedAt", strings.lastModified);
            m_grid.SelectionChanged += (s, e) => m_vm.SelectedDocLink = m_grid.CurrentRow?.DataBoundItem as DocumentLinkRow;
            m_grid.CellDoubleClick += (s, e) => Run(m_vm.CmdOpenDocument, false);

            var tools = new ToolStrip();
            tools.Items.Add(strings.add, null, (s, e) => Run(m_vm.CmdAdd, true));
            tools.Items.Add(strings.edit, null, (s, e) => Run(m_vm.CmdEdit, true));
            tools.Items.Add(strings.remove, null, (s, e) => Run(m_vm.CmdDelete, true));
            tools.Items.Add(strings.open, null, (s, e) => Run(m_vm.CmdOpenDocument, false));
            tools.Items.Add(strings.help, null, (s, e) => Run(m_vm.CmdHelp, false));
            tools.Items.Add(strings.cancel, null, (s, e) => Run(m_vm.CmdClose, false));
            Controls.Add(m_grid);
            Controls.Add(tools);
        }

        private void AddColumn(string property, string header)
        {
            m_grid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = property, HeaderText = header });
        }

        /// <summary>
        /// Shows the links of a document.
        /// </summary>
        public void ShowLinks(int docId)
        {
            m_docId = docId;
            m_vm.ShowLinks(docId);
            ListChanged();
        }

        private void Run(System.Windows.Input.ICommand cmd, bool changesList)
        {
            try
            {
                cmd.Execute(null);
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                MessageBox.Show(ex.Message, LocalisationDb.GetLng(348), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            if (changesList) ListChanged();
        }

        private void ListChanged()
        {
            // A new list each time: the same list would keep its old position, which may lie past its new end.
            m_grid.DataSource = new System.Collections.Generic.List<DocumentLinkRow>(m_vm.DocumentLinkList);
            LinkListChanged?.Invoke(m_docId, m_vm.DocumentLinkList.Count);
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // The program keeps this one window: closing by the user only hides it.
            if (e.CloseReason == CloseReason.UserClosing)
            {
                e.Cancel = true;
                Hide();
            }
            base.OnFormClosing(e);
        }
    }
}
