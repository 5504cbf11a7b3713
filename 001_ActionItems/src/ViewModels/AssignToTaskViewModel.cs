/*
 * Binds an assign-to-task action item for editing. The task and the initial status are stored on
 * the business model as objects. The getters map them back, by ID, to the view-model instances the
 * parent offers, so a bound selector finds its selected item in its own list. Statuses come from
 * whichever task is currently resolved, so InitialStatus depends on Task.
 */
using System;
using System.Collections.ObjectModel;
using System.Windows;

namespace ActionItems.ViewModels
{
    public class AssignToTaskViewModel : ActionItemViewModel
    {
        public BusinessLogic.ActionItems.AssignToTask Model1 { get; private set; }

        /// <summary>
        /// Reached through the base type. The setter casts, so an action item of any other type
        /// throws InvalidCastException.
        /// </summary>
        public override BusinessLogic.ActionItems.ActionItem Model
        {
            set { Model1 = (BusinessLogic.ActionItems.AssignToTask)value; }
            get { return Model1; }
        }

        public ObservableCollection<TaskViewModel> AvailableTasks
        {
            get
            {
                // Taken on every get from the IAvailableTasks parent that GetParent returns.
                return GetParent<IAvailableTasks>().Tasks;
            }
        }

        public AssignToTaskViewModel(BusinessLogic.ActionItems.AssignToTask m, BaseViewModel b)
            : base(b)
        {
            Model = m;
        }

        public TaskViewModel Task
        {
            get
            {
                // Null when the model has no task or when no listed task has its ID.
                if (Model1.Task != null)
                {
                    foreach (var item in GetParent<IAvailableTasks>().Tasks)
                    {
                        if (item.Model.ID == Model1.Task.ID) { return item; }
                    }
                }
                return null;
            }
            set
            {
                Model1.Task = value.Model;
                OnPropertyChanged("Task");
            }
        }

        public TaskStatusViewModel InitialStatus
        {
            get
            {
                // Example: if the stored task's ID is in no listed task, Task is null and so is
                // InitialStatus, even when a status is stored.
                if (Model1.InitialStatus != null && Task != null)
                {
                    foreach (var item in Task.AvailableStatus)
                    {
                        if (item.Model.ID == Model1.InitialStatus.ID) { return item; }
                    }
                }
                return null;
            }
            set
            {
                Model1.InitialStatus = value.Model;
                OnPropertyChanged("InitialStatus");
            }
        }

        public bool Assign
        {
            get { return Model1.Assign; }
            // AddRemoveVisibility is derived from Assign, so both change notices are raised.
            set { Model1.Assign = value; OnPropertyChanged("Assign"); OnPropertyChanged("AddRemoveVisibility"); }
        }

        public String StatusComment
        {
            get { return Model1.StatusComment; }
            set { Model1.StatusComment = value; OnPropertyChanged("StatusComment"); }
        }


        public Visibility AddRemoveVisibility
        {
            // Hidden rather than Collapsed, so the element keeps its layout space when the item is
            // not assigned.
            get { if (Model1.Assign) { return Visibility.Visible; } return Visibility.Hidden; }
        }

        public override bool Equals(object obj)
        {
            return base.Equals(obj);
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
