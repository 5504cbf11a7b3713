/*
 * Wraps a result-set business object for binding. Name reads the model's name and writes changes
 * straight back to it, raising a change notice. Two wrappers count as equal when their models
 * share an ID, so a selection can match a different wrapper instance of the same result set.
 */
using System;

namespace ActionItems.ViewModels
{
    public class ResultSetViewModel : BaseViewModel
    {
        public BusinessLogic.ResultSet Model { get; private set; }
        public ResultSetViewModel(BusinessLogic.ResultSet m, BaseViewModel p)
            : base(p)
        {
            Model = m;
        }

        public String Name
        {
            get { return Model.Name; }
            set { Model.Name = value; OnPropertyChanged("Name"); }
        }

        public override bool Equals(object obj)
        {
            ResultSetViewModel o = obj as ResultSetViewModel;
            if (o != null)
            {
                return o.Model.ID == Model.ID;
            }
            else

                return false;

        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
