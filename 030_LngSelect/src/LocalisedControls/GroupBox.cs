/*
 * Group box captioned from LocalisationDb: assigning LngId fetches the caption, and while the id
 * is nonzero the Text setter discards every value.
 */
namespace LngSelect.LocalisedControls
{
    using System.Windows.Forms;

    public class GroupBox : System.Windows.Forms.GroupBox, ILocalisable
    {
        protected long m_lngId;

        public GroupBox()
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
                // Order matters: Text set before LngId is overwritten by the lookup, while Text
                // set after a nonzero id has no effect.
                if (m_lngId == 0)
                {
                    base.Text = value;
                }
            }
        }
    }
}
