/*
 * Tool strip button from Common.Controls made localisable: assigning LngId replaces base.Text with
 * the LocalisationDb entry, and after that Text and ButtonText assignments are silently ignored.
 */
namespace LngSelect.LocalisedControls
{
    using Common.Controls;

    public class SipToolStripButtonControl : Common.Controls.SipToolStripButtonControl, ILocalisable
    {
        protected long m_lngId;

        public SipToolStripButtonControl()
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
                // Calls base.Text rather than Text, since the override rejects values once m_lngId
                // is nonzero.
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

        public override string ButtonText
        {
            get
            {
                return base.ButtonText;
            }
            set
            {
                // Same zero-id rule as Text, so ButtonText stays settable only for controls
                // without a localisation id.
                if (m_lngId == 0)
                {
                    base.ButtonText = value;
                }
            }
        }
    }
}
