/*
 * Label whose text is the LocalisationDb entry for its LngId; a nonzero id locks the text against
 * plain Text assignments.
 */
namespace LngSelect.LocalisedControls
{
    using System.Windows.Forms;

    public class Label : System.Windows.Forms.Label, ILocalisable
    {
        protected long m_lngId;

        public Label()
        {
            LocalisedControl.SetStandards(this);
            m_lngId = 0;
        }

        public long LngId
        {
            get
            {
                return m_lngId;
            }
            set
            {
                // The id is stored first, so any later Text assignment is already judged against
                // the new value; base.Text bypasses that guard for the looked-up string.
                m_lngId = value;
                base.Text = LocalisationDb.GetLng(m_lngId);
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
                if (m_lngId == 0)
                {
                    base.Text = value;
                }
            }
        }
    }
}
