/*
 * Base class for the auto-search window's rows; its Save does nothing and is meant for subclasses
 * to override.
 */
using WPFCommon;
using ActionItems.ViewModels.AutoSearch;

namespace ActionItems.ViewModels.AutoSearch
{
    public abstract class AutoSearchViewModel : BaseViewModel
    {
        public AutoSearchViewModel(BaseViewModel p)
            : base(p)
        {
        }

        public virtual void Save()
        {
        }
    }
}
