/*
 * Wraps the Windows Forms button so its caption comes from LocalisationDb once a nonzero LngId is
 * assigned, after which ordinary Text assignments are ignored.
 */
using System.Windows.Forms;

namespace LngSelect.LocalisedControls
{
    public class Button : System.Windows.Forms.Button, ILocalisable
    {
        protected long m_lngId;

        public Button()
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
                m_lngId = value;
                // Writes base.Text directly because the overridden setter would drop the value
                // whenever the id is nonzero.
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
