/*
 * Drop-down tool strip button whose text comes from LocalisationDb by LngId; the id lives in
 * m_lngid and gates both the Text and ButtonText setters.
 */
namespace LngSelect.LocalisedControls
{
    using Common.Controls;

    public class SipToolStripDropDownButtonControl : Common.Controls.SipToolStripDropDownButtonControl, ILocalisable
    {
        protected long m_lngid;

        public SipToolStripDropDownButtonControl()
        {
            LocalisedControl.SetStandards(this);
            m_lngid = 0;
        }

        public long LngId
        {
            get
            {
                return m_lngid;
            }
            set
            {
                // Setting LngId to 0 still looks up id 0 and writes the result to base.Text, then
                // unlocks the Text and ButtonText setters again.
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

        public override string ButtonText
        {
            get
            {
                return base.ButtonText;
            }
            set
            {
                // Values assigned here while an id is set are lost, not kept for later.
                if (m_lngid == 0)
                {
                    base.ButtonText = value;
                }
            }
        }
    }
}
