/*
 * Loads the workflow history of one document and task from the server. Load builds an XML request,
 * runs it through SimpleInterface.ExecuteProcess and turns each child of the reply's root element
 * into a WorkFlowHistoryViewModel with its per-user entries. Task and status IDs in the reply are
 * resolved against a task list loaded once and then kept in Tasks.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using SIP.Core.NetworkTree;
using VelneZa;
using System.Xml;

namespace ActionItems.ViewModels
{
    public class WorkFlowHistoryWindowViewModel : BaseViewModel
    {
        public WorkFlowHistoryWindowViewModel()
        {
            WorkFlows = new ObservableCollection<WorkFlowHistoryViewModel>();
        }

        /// <summary>
        /// Both IDs are cast to int for the request, so they must fit in that range. Any missing
        /// element in the reply makes the indexer return null and the read throw, and non-numeric
        /// text makes int.Parse throw FormatException.
        /// </summary>
        public void Load(long docid, long taskid)
        {
            //build the request
            Common.Data.XML.Manager managerXML = new Common.Data.XML.Manager();
            managerXML.AddTable("info");
            managerXML.AddNew();
            // The request is one row in a table named info, with an action value of 1 and the two
            // IDs.
            managerXML.set_ValNum("action", 1);
            managerXML.set_ValNum("docid", (int)docid);
            managerXML.set_ValNum("taskid", (int)taskid);

            //execute command
            string results = "";
            int resultCode = 0;
            SimpleInterface.ExecuteProcess(ServerObject.Type.ActionItemGlobals, managerXML.ToString(),
                ref results, ref resultCode, false, false);

            //parse the results
            var workflownode = new XmlDocument();
            workflownode.LoadXml(results);
            // Cleared only after the reply has parsed, so if the XML fails to load, the earlier
            // history stays.
            WorkFlows.Clear();

            foreach (XmlNode node in workflownode.DocumentElement.ChildNodes)
            {
                var wfvm = new WorkFlowHistoryViewModel(this);
                wfvm.step = int.Parse(node["step"].InnerText);

                int tid = int.Parse(node["TaskId"].InnerText);
                int sid = int.Parse(node["statid"].InnerText);

                wfvm.Task = GetTask(tid);
                // GetStatus returns null for an unknown task id from the server, leaving the status
                // unset.
                wfvm.Status = GetStatus(wfvm.Task, sid);
                wfvm.CreatedUser = ParseUserViewModel(node["crusr"]);
                wfvm.LastModifiedUser = ParseUserViewModel(node["lmodusr"]);
                wfvm.Comment = node["statcmt"].InnerText;
                wfvm.Priority = int.Parse(node["prio"].InnerText);
                wfvm.Created = BusinessLogic.Helper.ParseDateTime(node["crdte"].InnerText);
                wfvm.LastModified = BusinessLogic.Helper.ParseDateTime(node["lmoddte"].InnerText);

                // Every entry needs a UserItems element. Each child becomes one user entry
                // attached to this step.
                foreach (XmlNode childnode in node["UserItems"].ChildNodes)
                {
                    var uservm = new WorkFlowUserHistoryViewModel(wfvm);
                    uservm.ProjectId = int.Parse(childnode["prjid"].InnerText);
                    uservm.User = ParseUserViewModel(childnode["usr"]);
                    uservm.CreatedUser = ParseUserViewModel(childnode["crusr"]);
                    uservm.LastModifiedUser = ParseUserViewModel(childnode["lmodusr"]);

                    //if status == null, set it to the created user.
                    if (uservm.LastModifiedUser == null)
                    {
                        // An entry with no last-modified user shows its creator instead, which
                        // also makes the name test below pass.
                        uservm.LastModifiedUser = uservm.CreatedUser;
                    }

                    uservm.LastModified = BusinessLogic.Helper.ParseDateTime(childnode["lmod"].InnerText);
                    uservm.Created = BusinessLogic.Helper.ParseDateTime(childnode["crdte"].InnerText);

                    // The step's sid is reused here. The user entry's status is resolved against
                    // the step's task.
                    sid = int.Parse(childnode["statid"].InnerText);

                    // The status is set only when the creator is also the last modifier. Otherwise
                    // the user entry's status stays unset.
                    if (uservm.CreatedUser.UserName.Equals(uservm.LastModifiedUser.UserName))
                        uservm.Status = GetStatus(wfvm.Task, sid);

                    wfvm.UserItems.Add(uservm);
                }

                WorkFlows.Add(wfvm);
                
            }

        }

        /// <summary>
        /// Linear search by ID. It returns null when the task is null or none of its statuses
        /// match.
        /// </summary>
        private TaskStatusViewModel GetStatus(TaskViewModel task, int statusId)
        {
            if (task == null)
                return null;
            foreach (var stat in task.AvailableStatus)
            {
                if (stat.ID == statusId)
                    return stat;
            }
            return null;
        }

        /// <summary>
        /// Linear search over the cached task list. The list is loaded on the first call.
        /// </summary>
        private TaskViewModel GetTask(int taskId)
        {
            var tasks = LoadTasks();
            foreach (var task in tasks)
            {
                if (task.ID == taskId)
                    return task;
            }

            return null;
        }

        /// <summary>
        /// Expects the user data inside a User child element. Without that child it returns null
        /// instead of a user.
        /// </summary>
        public static UserViewModel ParseUserViewModel(XmlNode xnode)
        {
            xnode = xnode["User"];

            if (xnode == null)
                return null;
            return new UserViewModel()
            {
                UserName = xnode["usrnme"].InnerText,
                LastName = xnode["nme"].InnerText,
                FirstName = xnode["prenme"].InnerText,
                Phone = xnode["phone"].InnerText
            };
        }

        public ObservableCollection<WorkFlowHistoryViewModel> WorkFlows { get; private set; }

        /// <summary>
        /// Same loading as the service base class, but unsorted, in the order processes and tasks
        /// come from the query.
        /// </summary>
        public ObservableCollection<TaskViewModel> LoadTasks()
        {
            if (Tasks == null)
            {
                //Copy the tasks
                List<TaskViewModel> tempResultSets = new List<TaskViewModel>();

                var prQuery = new BusinessLogic.Tasks.Process.ProcessQuery();
                prQuery.Process_Tasks = true;
                prQuery.Task_AvailableStatus = true;

                foreach (var process in prQuery.Execute())
                {
                    foreach (var task in process.Tasks)
                    {
                        tempResultSets.Add(new TaskViewModel(task, this));
                    }
                }

                Tasks = new ObservableCollection<TaskViewModel>(tempResultSets);
            }
            return Tasks;
            
        }

        public ObservableCollection<TaskViewModel> Tasks { get; private set; }
    }
}
