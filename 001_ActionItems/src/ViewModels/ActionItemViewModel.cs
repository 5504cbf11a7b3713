using BusinessLogic.ActionItems;
using WPFCommon;

namespace ActionItems.ViewModels
{
    /// <summary>
    /// The abstract base class for all Action Item view models.
    /// </summary>
    public abstract class ActionItemViewModel : BaseViewModel
    {
        /// <summary>
        /// The model for this view model.
        /// </summary>
        public abstract ActionItem Model { get; set; }

        /// <summary>
        /// Constructor taking the parent view model.
        /// </summary>
        public ActionItemViewModel(BaseViewModel b) : base(b) { }
    }
}
