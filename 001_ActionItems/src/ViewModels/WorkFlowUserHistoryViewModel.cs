/*
 * Plain data holder for one user's entry within a workflow history step. It keeps the user,
 * status, comment and project ID, and who created and last changed the entry and when.
 */
using System;

namespace ActionItems.ViewModels
{
    public class WorkFlowUserHistoryViewModel:BaseViewModel
    {
        public WorkFlowUserHistoryViewModel(BaseViewModel parent) : base(parent)
        {
        }

        public int ProjectId { get; set; }
        public UserViewModel User { get; set; }
        public UserViewModel CreatedUser { get; set; }
        public UserViewModel LastModifiedUser { get; set; }
        public DateTime Created { get; set; }
        public DateTime LastModified { get; set; }
        public String Comment { get; set; }
        public TaskStatusViewModel Status { get; set; }
    }
}
