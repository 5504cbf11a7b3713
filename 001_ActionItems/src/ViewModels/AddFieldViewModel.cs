/*
 * Wraps an additional-field business object for binding. Name reads the model's name and writes
 * changes straight back to it, raising a change notice. Two wrappers count as equal when their
 * models share an ID, so a list selection can match a different wrapper instance of the same
 * field.
 */
using System;

namespace ActionItems.ViewModels
{
    public class AddFieldViewModel : BaseViewModel
    {
        public BusinessLogic.AdditionalField Model { get; private set; }
        public AddFieldViewModel(BusinessLogic.AdditionalField m, BaseViewModel p)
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
            AddFieldViewModel o = obj as AddFieldViewModel;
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
