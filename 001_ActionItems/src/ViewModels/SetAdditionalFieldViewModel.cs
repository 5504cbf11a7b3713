/*
 * Binds a set-additional-field action item: which field to set, the value to write, and whether an
 * existing value may be overwritten. The field is stored on the model as an object, but it is
 * returned as the matching view model from the parent's field list, found by ID.
 */
using System;
using System.Collections.ObjectModel;

namespace ActionItems.ViewModels
{
    public class SetAdditionalFieldViewModel : ActionItemViewModel
    {
        public override BusinessLogic.ActionItems.ActionItem Model
        {
            // Set through the base type; an item of a different type throws InvalidCastException
            // on the cast.
            set { Model1 = (BusinessLogic.ActionItems.SetAddField)value; }
            get { return Model1; }
        }

        public BusinessLogic.ActionItems.SetAddField Model1 { get; private set; }

        public SetAdditionalFieldViewModel(BusinessLogic.ActionItems.SetAddField model, BaseViewModel b)
            : base(b)
        {
            Model1 = model;
        }

        public AddFieldViewModel AddField
        {
            get
            {
                // Null when no field is stored or when no listed field has its ID.
                if (Model1.Field != null)
                {
                    foreach (var item in AvailableAddFields)
                    {
                        if (item.Model.ID == Model1.Field.ID) { return item; }
                    }
                }
                return null;
            }
            set
            {
                Model1.Field = value.Model;
                OnPropertyChanged("AddField");
            }
        }

        public ObservableCollection<AddFieldViewModel> AvailableAddFields
        {
            get
            {
                // Fetched on every get from the IAvailableAddFields parent that GetParent returns.
                return GetParent<IAvailableAddFields>().AddFields;
            }
        }

        public bool AllowOverwrite
        {
            get
            {
                return Model1.Overwrite;
            }
            set
            {
                Model1.Overwrite = value;
                OnPropertyChanged("AllowOverwrite");
            }
        }

        public String Value
        {
            get
            {
                return Model1.Value;
            }
            set
            {
                Model1.Value = value;
                OnPropertyChanged("Value");
            }
        }
    }
}
