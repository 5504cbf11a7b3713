/*
 * Exposes the Append flag and the target result set of an AppendToResult item for binding. Result
 * sets are taken from the nearest parent that implements IAvailableResultSets, so this view model
 * needs such an ancestor.
 */
using System.Collections.ObjectModel;
using BusinessLogic.ActionItems;
using WPFCommon;

namespace ActionItems.ViewModels
{
    public class AppendToResultViewModel : ActionItemViewModel
    {
        public override ActionItem Model
        {
            get { return Model1; }
            set
            {
                Model1 = (AppendToResult)value;
            }
        }

        /// <summary>
        /// The typed model for this action item.
        /// </summary>
        public AppendToResult Model1 { get; private set; }

        public AppendToResultViewModel(AppendToResult model, BaseViewModel b): base(b)
        {
            Model1 = model;
        }

        public bool Append
        {
            get { return Model1.Append; }
            set 
            { 
                Model1.Append = value;
                OnPropertyChanged("Append");
            }
        }

        /// <summary>
        /// The getter matches by ID against the shared list instead of wrapping the model's result
        /// set, so a bound selector gets the very instance it holds. It returns null when no result
        /// set is set or when the ID is not in the list.
        /// </summary>
        public ResultSetViewModel ResultSet
        {
            get 
            {
                if( Model1.ResultSet != null )
                {
                    foreach (ResultSetViewModel vm in this.AvailableResultSets)
                    {
                        if (vm.Model.ID == this.Model1.ResultSet.ID)
                        {
                            return vm;
                        }
                    }
                }
                return null;
            }
            set 
            {
                // Only the underlying model is stored, and the getter finds the matching view
                // model again by ID.
                Model1.ResultSet = value.Model;
                OnPropertyChanged("ResultSet");
            }
        }


        public ObservableCollection<ResultSetViewModel> AvailableResultSets
        {
            get
            {
                return GetParent<IAvailableResultSets>().ResultSets;
            }
        }
    }
}
