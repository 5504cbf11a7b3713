/*
 * Plain data holder for one step of a task's workflow history. It keeps the task, status, priority
 * and comment, who created and last changed the step and when, and the per-user entries.
 */
using System;
using System.Collections.ObjectModel;

namespace ActionItems.ViewModels
{
    public class WorkFlowHistoryViewModel:BaseViewModel
    {
        public WorkFlowHistoryViewModel(BaseViewModel parent) : base(parent)
        {
            // Created here, and UserItems has a private setter, so the list is never null.
            UserItems = new ObservableCollection<WorkFlowUserHistoryViewModel>();
        }

        public int step { get; set; }
        public TaskViewModel Task { get; set; }
        public UserViewModel CreatedUser { get; set; }
        public UserViewModel LastModifiedUser { get; set; }
        public String Comment { get; set; }
        public int Priority { get; set; }
        public DateTime Created { get; set; }
        public DateTime LastModified { get; set; }
        public TaskStatusViewModel Status { get; set; }
        public ObservableCollection<WorkFlowUserHistoryViewModel> UserItems { get; private set; }
    }
}
