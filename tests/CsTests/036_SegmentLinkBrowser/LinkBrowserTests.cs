using System.Linq;
using System.Windows.Forms;
using DocumentLinkBrowser;
using VelneZa;
using Xunit;

namespace CsTests.SegmentLinkBrowserTests
{
    /// <summary>
    /// Links of folders and of documents against the running stand-in server (processes 159 and
    /// 135), through the calls 036 makes.
    /// </summary>
    [Collection("SipServer")]
    public class LinkBrowserTests
    {
        private const int Folder = 100000012; // "Rails" of the demo network
        private readonly int userId;

        public LinkBrowserTests(SipServerFixture fx)
        {
            fx.LogIn();
            userId = VelneZa.User.Login.ActiveUser.Id;
        }

        /// <summary>
        /// The folder-link calls of SegmentLinkFunctions: permission, add, list, update, delete.
        /// </summary>
        [Fact]
        public void FolderLinkIsAddedChangedAndDeleted()
        {
            SegmentLinkEditor editor = SegmentLinkEditor.Default;
            editor.UserId = userId;
            Assert.True(editor.GetSgtPms(Folder) >= 4);

            SegmentLink added = editor.CreateSegmentLink(Folder, new[] { "Test report", "/tmp/report.pdf", "first" });
            Assert.Equal("Dana Demo", added.AddFrom);
            Assert.Contains(editor.GetSegmentLinks(Folder), l => l.LinkId == added.LinkId && l.DocPath == "/tmp/report.pdf");

            SegmentLink changed = editor.UpdateLink(new[] { "Final report", "/tmp/final.pdf", "second" }, added.LinkId);
            Assert.Equal(added.LinkId, changed.LinkId);
            Assert.Equal("Final report", changed.Title);
            Assert.Equal("/tmp/final.pdf", changed.DocPath);

            editor.DeleteLink(added.LinkId);
            Assert.DoesNotContain(editor.GetSegmentLinks(Folder), l => l.LinkId == added.LinkId);
        }

        /// <summary>
        /// The window 005 opens lists a document's links with patent number and authors, reports
        /// the count, and its remove button deletes the selected link, the last row too.
        /// </summary>
        [Fact]
        public void DocumentLinkBrowserListsAndRemovesLinks()
        {
            ServerUserOptions.CreateOptions(userId);
            FormDocumentLinkBrowser form = FormDocumentLinkBrowser.GetInstance(userId, ServerUserOptions.UserOptions);
            long shownDoc = 0;
            int count = -1;
            form.LinkListChanged += (docId, cnt) => { shownDoc = docId; count = cnt; };
            form.Show();
            try
            {
                form.ShowLinks(101);
                Assert.Equal(101, shownDoc);
                Assert.Equal(2, count);
                DataGridView grid = form.Controls.OfType<DataGridView>().Single();
                DataGridViewRow product = grid.Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells[2].Value == "Product page");
                Assert.Equal("EP 1120001 A1", product.Cells[1].Value);
                Assert.Equal("Chris Colleague", product.Cells[4].Value);
                Assert.Equal("Dana Demo", product.Cells[6].Value);

                foreach (string title in new[] { "Note 1", "Note 2", "Note 3" })
                    DocumentLinkEditor.Default.CreateDocumentLink(102, title, "/tmp/note.txt", "");
                form.ShowLinks(102);
                Assert.Equal(3, count);
                // The last row: the list shrinks below the grid's position.
                grid.CurrentCell = grid.Rows[2].Cells[2];
                form.Controls.OfType<ToolStrip>().Single().Items[2].PerformClick();
                Assert.Equal(102, shownDoc);
                Assert.Equal(2, count);
                Assert.Equal(new[] { "Note 1", "Note 2" }, grid.Rows.Cast<DataGridViewRow>().Select(r => (string)r.Cells[2].Value).OrderBy(t => t));
            }
            finally
            {
                form.Hide();
            }
        }
    }
}
