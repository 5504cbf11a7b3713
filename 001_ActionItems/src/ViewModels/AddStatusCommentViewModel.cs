/*
 * Wraps an AddDocCmt action item. Model exposes it as a plain ActionItem and casts on set, so
 * assigning any other item type throws InvalidCastException.
 */
using WPFCommon;
using BusinessLogic.ActionItems;

namespace ActionItems.ViewModels
{
    public class AddStatusCommentViewModel : ActionItemViewModel
    {
        public override ActionItem Model
        {
            get { return Model1; }
            set
            {
                Model1 = (AddDocCmt)value;
            }
        }

        /// <summary>
        /// The typed model for this action item.
        /// </summary>
        public AddDocCmt Model1 { get; private set; }

        public AddStatusCommentViewModel(AddDocCmt model, BaseViewModel b) : base(b)
        {
            Model1 = model;
        }
    }
}
