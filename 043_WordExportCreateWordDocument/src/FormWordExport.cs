/*
 * Builds the export dialog and keeps its settings in the shared static Options.Word, which the
 * document writer reads later. The check boxes write to Options.Word through reflection as soon as
 * they are toggled. OnLoad fills the field and status lists from the server. Export then copies
 * the list choices, the template path and the user name into Options.Word. It does this before
 * handing WDExport a DataDownload of the selected ids, because the writer reads these settings
 * while it runs.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Common.Diagnostics;
using VelneZa;
using WordExport.CreateWordDocument;
using strings = LngSelect.My.Resources.strings;

namespace WordExport
{
    /// <summary>
    /// The Word export dialog the main window opens (005 StartWordExport): what to write for each
    /// selected document, an optional template, then the .docx file, which is opened when written.
    /// </summary>
    public class FormWordExport : Form
    {
        /// <summary>
        /// The documents to export, asked for at each export: the ids of the documents selected in
        /// the main window, which sets this.
        /// </summary>
        public static Func<int[]> SelectedDocIds;

        // Option (a bool of Options.Word) and its label.
        private static readonly string[][] Choices =
        {
            new[] { "ExportDirectory", "Table of contents" }, new[] { "CreateHeader", "Header" }, new[] { "CreateFooter", "Footer" },
            new[] { "ExportShortForm", "Short form" }, new[] { "ExportLink", "Links" }, new[] { "PDFLink", "PDF links" },
            new[] { "ExportDocNo", "Publication" }, new[] { "ExportApplNo", "Application" }, new[] { "ExportPriority", "Priority" },
            new[] { "ExportLegalStatus", "Legal status" }, new[] { "ExportApplicants", "Applicants" }, new[] { "ExportInventors", "Inventors" },
            new[] { "ExportIpc", "IPC" }, new[] { "ExportCpc", "CPC" }, new[] { "ExportFamily", "Patent family" },
            new[] { "ExportAbstract", "Abstract" }, new[] { "ExportImage", "Image" }, new[] { "ExportClaims", "Claims" },
            new[] { "ExportDescription", "Description" }, new[] { "ExportFigures", "Figures" },
            new[] { "ExportCorporateAbstract", "Corporate abstract" }, new[] { "ExportDocumentComment", "Comments" },
            new[] { "LastDocCmt", "Last and highest comments" }, new[] { "EnableHighlighting", "Highlighting" },
            new[] { "ExportMachineTranslation", "Machine translation" },
        };

        private readonly CheckedListBox m_fields = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };
        private readonly CheckedListBox m_states = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };
        private readonly TextBox m_template = new TextBox { Width = 300 };
        private readonly Button m_export = new Button { AutoSize = true };
        private readonly Button m_close = new Button { AutoSize = true };

        public FormWordExport()
        {
            Size = new System.Drawing.Size(640, 480);
            var options = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, AutoScroll = true };
            foreach (string[] choice in Choices)
            {
                // Each name in Choices must be a bool property of WordOptions, or GetProperty
                // returns null and this loop throws. The box starts from the current value, so
                // choices carry over each time the dialog is opened.
                PropertyInfo property = typeof(WordOptions).GetProperty(choice[0]);
                var box = new CheckBox { Text = choice[1], AutoSize = true, Checked = (bool)property.GetValue(Options.Word) };
                // Each toggle is written to Options.Word at once. Closing the dialog does not undo
                // changes already made.
                box.CheckedChanged += (s, e) => property.SetValue(Options.Word, box.Checked);
                options.Controls.Add(box);
            }
            // The upper list offers additional fields and the lower one offers comment status
            // texts. They are read only when exporting.
            var lists = new SplitContainer { Dock = DockStyle.Right, Orientation = Orientation.Horizontal, Width = 220 };
            lists.Panel1.Controls.Add(m_fields);
            lists.Panel2.Controls.Add(m_states);

            var browse = new Button { Text = "...", AutoSize = true };
            browse.Click += (s, e) =>
            {
                using (var dlg = new OpenFileDialog { Filter = "Word (*.dotx;*.docx)|*.dotx;*.docx" })
                    if (dlg.ShowDialog(this) == DialogResult.OK) m_template.Text = dlg.FileName;
            };
            // Nothing is written unless the user picks a file name in the save dialog.
            m_export.Click += (s, e) =>
            {
                using (var dlg = new SaveFileDialog { Filter = "Word (*.docx)|*.docx", DefaultExt = "docx" })
                    if (dlg.ShowDialog(this) == DialogResult.OK) Export(dlg.FileName);
            };
            m_close.Click += (s, e) => Close();
            var bottom = new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true };
            bottom.Controls.AddRange(new Control[] { new Label { Text = "Template", AutoSize = true }, m_template, browse, m_export, m_close });

            // The Fill panel is added first, so it takes the space left by the right-hand lists
            // and the bottom bar.
            Controls.Add(options);
            Controls.Add(lists);
            Controls.Add(bottom);
            // The constructor calls Translate once. It is called again from outside when the user
            // changes the language.
            Translate();
        }

        /// <summary>Shows the program's language (called again when the user changes it).</summary>
        public void Translate()
        {
            Text = strings.wordExport;
            m_export.Text = strings.export;
            m_close.Text = strings.cancel;
        }

        /// <summary>The additional fields and the comment statuses of the network to choose from.</summary>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // If the server cannot be read, the error is reported and the lists stay empty. The
            // dialog still opens, and an export without fields or statuses can still run.
            try
            {
                // The list holds AdditionalField objects shown by Name, which lets Export cast the
                // checked items back to AdditionalField. The status list holds plain texts, so
                // CmtState compares statuses by text.
                m_fields.Items.AddRange(InAdditionalField.GetFieldList().Values.ToArray());
                m_fields.DisplayMember = "Name";
                m_states.Items.AddRange(ServerDocComment.GetCmtStatusList().Values.Select(s => s.Text).ToArray());
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
            }
        }

        /// <summary>Writes the selected documents into file with the chosen options.</summary>
        public void Export(string file)
        {
            int[] docIds;
            // The main window's list throws while it holds no result (before any search, or after a
            // failed one): no patent is selected then.
            try { docIds = SelectedDocIds?.Invoke() ?? new int[0]; }
            catch (Exception) { docIds = new int[0]; }
            // With nothing selected, only a message appears and no file is created.
            if (docIds.Length == 0)
            {
                MessageBox.Show(strings.pleaseSelectAPatent, strings.wordExport);
                return;
            }
            // An empty template box gives an empty TemplatePath.
            Options.Word.TemplatePath = m_template.Text;
            Options.Word.exportFields = m_fields.CheckedItems.Cast<AdditionalField>().ToList();
            Options.Word.CmtState = m_states.CheckedItems.Cast<string>().ToList();
            // This is the name shown in the footer line, built as first name, a space, then
            // surname.
            Options.Word.Name = VelneZa.User.Login.ActiveUser.PreName + " " + VelneZa.User.Login.ActiveUser.SurName;
            Cursor = Cursors.WaitCursor;
            try
            {
                // The DataDownload constructor reads every document in one request and throws if
                // the server read fails. That failure, like any error from writing, is reported
                // and shown below.
                new WDExport().CreateWordDocument(file, new DataDownload(docIds));
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                MessageBox.Show(ex.Message, strings.wordExport, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // The wait cursor is reset whether the export succeeds or fails.
                Cursor = Cursors.Default;
            }
        }
    }
}
