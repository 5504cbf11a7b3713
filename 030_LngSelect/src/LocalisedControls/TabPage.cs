/*
 * Tab page titled from LocalisationDb: LngId fetches the title into base.Text, and a nonzero id
 * makes the Text setter a no-op.
 */
namespace LngSelect.LocalisedControls
{
    using System.Windows.Forms;

    public class TabPage : System.Windows.Forms.TabPage, ILocalisable
    {
        protected long m_lngid;

        public TabPage()
        {
            LocalisedControl.SetStandards(this);
            m_lngid = 0;
        }

        /// <summary>
        /// The title s given to the base constructor is accepted because m_lngid is still zero
        /// then; a later LngId assignment replaces it.
        /// </summary>
        public TabPage(string s)
            : base(s)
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
