/*
 * Wraps a task together with the statuses it offers, each as a TaskStatusViewModel parented to
 * this task. A null model is a valid No Task entry: it has no statuses and shows "No Task" as both
 * its name and its process name.
 */
using System;
using BusinessLogic.Tasks;
using System.Collections.ObjectModel;

namespace ActionItems.ViewModels
{
    public class TaskViewModel : BaseViewModel
    {
        public BusinessLogic.Tasks.Task Model { get; private set; }
        public TaskViewModel(BusinessLogic.Tasks.Task m, BaseViewModel p)
            : base(p)
        {
            Model = m;
            AvailableStatus = new ObservableCollection<TaskStatusViewModel>();
            // Stays empty when there is no task or when the task lists no statuses.
            if (m != null && Model.AvailableStatus != null)
            {
                foreach (var item in Model.AvailableStatus)
                {
                    AvailableStatus.Add(new TaskStatusViewModel(item, this));
                }
            }
        }

        public int ID
        {
            get
            {
                // Needs a non-null Model, which the No Task entry does not have.
                return Model.ID;
            }
        }

        public ObservableCollection<TaskStatusViewModel> AvailableStatus { get; private set; }

        public String ProcessName
        {
            get
            {
                if (Model == null)
                {
                    return "No Task";
                }
                else if (Model.Process == null)
                {
                    // A task without a process shows an empty string.
                    return "";
                }
                else
                    return Model.Process.Name;
            }
        }


        public String Name
        {
            get
            {
                if (Model == null)
                {
                    return "No Task";
                }
                else
                    return Model.Text;
            }
            set
            {
                Model.Text = value;
                OnPropertyChanged("Name");
            }
        }

        public override bool Equals(object obj)
        {
            var v = obj as TaskViewModel;
            if (v != null)
            {
                // Two No Task entries are equal, and a No Task entry never equals a real task.
                if (Model == null || v.Model == null) { return (Model == null) && (v.Model == null); }
                return Model.ID == v.Model.ID;
            }
            return false;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
