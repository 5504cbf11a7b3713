namespace LngSelect.LocalisedControls
{
    using System.Windows.Forms;

    /// <summary>
    /// Replacement for the RadioButton class - automatically localises text
    /// </summary>
    public class RadioButton : System.Windows.Forms.RadioButton, ILocalisable
    {
        /// <summary>
        /// Language Id
        /// </summary>
        protected long m_lngId;

        /// <summary>
        /// Constructor
        /// </summary>
        public RadioButton()
        {
            // Applies the shared control defaults before any caption is set.
            LocalisedControl.SetStandards(this);
            // Starts with no id, so designer or code captions apply until LngId is assigned.
            m_lngId = 0;
        }

        /// <summary>
        /// Language id for localised text
        /// </summary>
        public long LngId
        {
            get
            {
                return m_lngId;
            }
            set
            {
                m_lngId = value;
                // Assigning an id immediately replaces the caption; base.Text is needed because
                // the Text override would ignore it.
                base.Text = LocalisationDb.GetLng(m_lngId);
            }
        }

        /// <summary>
        /// Text property - standard except used to set text if not in localisation database
        /// </summary>
        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                // Once LngId is non-zero, assignments such as designer-generated ones are silently
                // dropped, so the translated caption stays.
                if (m_lngId == 0)
                {
                    base.Text = value;
                }
            }
        }
    }
}
