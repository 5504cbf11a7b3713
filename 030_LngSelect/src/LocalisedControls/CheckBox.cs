/*
 * Check box whose label is looked up in LocalisationDb by LngId; setting an id replaces the text
 * and then blocks ordinary Text assignments.
 */
namespace LngSelect.LocalisedControls
{
    using System.Windows.Forms;

    public class CheckBox : System.Windows.Forms.CheckBox, ILocalisable
    {
        protected long m_lngId;

        public CheckBox()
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
                // Zero means no id: text set in the designer or in code only sticks then, and
                // setting LngId back to 0 makes Text settable again.
                if (m_lngId == 0)
                {
                    base.Text = value;
                }
            }
        }
    }
}
