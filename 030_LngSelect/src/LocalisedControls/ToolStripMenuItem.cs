/*
 * Menu item that takes its text from LocalisationDb when LngId is set and otherwise behaves as the
 * standard item, ignoring Text assignments while the id is nonzero.
 */
namespace LngSelect.LocalisedControls
{
    using System.Windows.Forms;

    public class ToolStripMenuItem : System.Windows.Forms.ToolStripMenuItem, ILocalisable
    {
        /// <summary>
        /// Not set in any constructor; it keeps the default 0, so text passed to the constructors
        /// is accepted by the Text override.
        /// </summary>
        protected long m_lngid;

        public ToolStripMenuItem() : base()
        {
        }

        public ToolStripMenuItem(string s) : base(s)
        {
        }

        public ToolStripMenuItem(string s, System.Drawing.Image i) : base(s, i)
        {
        }

        public long LngId
        {
            get
            {
                return m_lngid;
            }
            set
            {
                m_lngid = value;
                base.Text = LocalisationDb.GetLng(m_lngid);
            }
        }

        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                if (m_lngid == 0)
                {
                    base.Text = value;
                }
            }
        }
    }
}
