/*
 * Localises a Common.Controls.SipSimpleButton: LngId pulls text from LocalisationDb into
 * base.Text, and both the Text and ButtonText setters are ignored while the id is nonzero.
 */
namespace LngSelect.LocalisedControls
{
    using Common.Controls;

    public class SipSimpleButton : Common.Controls.SipSimpleButton, ILocalisable
    {
        protected long m_lngId;

        /// <summary>
        /// Whatever the base constructor does with s happens while m_lngId is still zero, so the
        /// guarded setters let it through.
        /// </summary>
        public SipSimpleButton(string s)
            : base(s)
        {
            m_lngId = 0;
        }

        public SipSimpleButton()
        {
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
                // ButtonText is guarded like Text, but the LngId setter writes only base.Text, not
                // ButtonText.
                if (m_lngId == 0)
                {
                    base.ButtonText = value;
                }
            }
        }
    }
}
