/*
 * Base for view models that raise property-change notifications and hold a link to a parent view
 * model, so a nested view model can find an ancestor of a given type.
 */
using System.ComponentModel;

namespace ActionItems.ViewModels
{
    public abstract class BaseViewModel : INotifyPropertyChanged
    {
        public BaseViewModel(BaseViewModel parentViewModel)
        {
            Parent = parentViewModel;
        }

        public BaseViewModel()
        {
        }

        public event PropertyChangedEventHandler PropertyChanged;

        public BaseViewModel Parent { get; set; }

        public T GetParent<T>()
            where T : class
        {
            // The walk starts at this instance, so a view model that is already a T returns
            // itself; it then follows Parent links and throws once the chain ends with no match.
            var parent = this;

            do
            {
                if (parent as T != null)
                    return (T)(object)parent;
                parent = parent.Parent;
            } while (parent != null);

            throw new System.Exception("Parent template not found");
        }

        protected void OnPropertyChanged(string Name)
        {
            // With no handler attached, nothing is raised.
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(Name));
        }
    }
}
