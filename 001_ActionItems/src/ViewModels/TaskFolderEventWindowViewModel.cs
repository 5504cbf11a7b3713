/*
 * Backs the window that lists task folder events, with a filter by process or task. Reload reads
 * processes and events, builds the filter entries, replaces the inherited task cache and then
 * calls Filter. Filter copies from AllTaskFolderEvents into TaskFolderEvents, which the view
 * shows. Adding, removing and saving act on the full list, so hidden events are still saved.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Collections.ObjectModel;
using SIP.Core.NetworkTree;
using VelneZa;
using WPFCommon;

namespace ActionItems.ViewModels
{
    /// <summary>
    /// One filter entry. Both flags set means any event. Both flags clear with no process or task
    /// means events without a task. Process with IsAnyTask means any task of that process. Task
    /// with both flags clear means that one task.
    /// </summary>
    public class TaskFilter
    {
        public bool IsAnyProcess { get; set; }

        public bool IsAnyTask { get; set; }

        public System.Windows.Thickness Margin
        {
            get
            {
                // Task entries are indented 30 against 3 for the others, so each task shows under
                // its process in the filter list.
                if (Task == null)
                    return new System.Windows.Thickness(3, 1, 3, 1);
                else
                    return new System.Windows.Thickness(30, 1, 3, 1);
            }
        }
        public BusinessLogic.Tasks.Task Task;

        public BusinessLogic.Tasks.Process Process;

        public TaskFilter()
        {
        }

        public string Name
        {
            get
            {
                // Checked in this order, so the Any entry wins even if a process is also set. A
                // process-only entry shows the process name.
                if (IsAnyProcess && IsAnyTask) { return "Any"; }
                else if (Process != null && IsAnyTask) { return Process.Name; }
                else if (Task != null) { return Task.Text; }
                else return "No Task";
            }
        }
    }

    public class TaskFolderEventWindowViewModel : ActionItemServiceViewModel
    {
        ObservableCollection<DocCmtStatusViewModel> m_availableDocStat = null;

        TaskFilter m_TaskFilter = null;

        ActionViewModel m_newAction = null;


        public TaskFolderEventWindowViewModel()
        {
            AddEvent = new RelayCommand2(DoAddEvent);
            SaveCommand = new RelayCommand(Save);
            TaskFolderEvents = new ObservableCollection<TaskFolderEventViewModel>();
            AllTaskFolderEvents = new ObservableCollection<TaskFolderEventViewModel>();
            AvailableTaskFilter = new ObservableCollection<TaskFilter>();

            //Add an any initial filter.
            m_TaskFilter = new TaskFilter();
            m_TaskFilter.IsAnyProcess = true;
            m_TaskFilter.IsAnyTask = true;
            
            // Reload replaces the filter set just above with a new Any entry, so the first filter
            // is not kept.
            Reload();
        }



        public RelayCommand2 AddEvent { get; private set; }
        public ObservableCollection<TaskFolderEventViewModel> TaskFolderEvents { get; private set; }
        public ObservableCollection<TaskFolderEventViewModel> AllTaskFolderEvents { get; private set; }

        public RelayCommand SaveCommand { get; protected set; }

        public void Reload()
        {
            var query = new BusinessLogic.Tasks.TaskFolderEvent.TaskFolderEventQuery();
            query.TaskFolderEvent_Action = true;
            query.Action_ActionItems = true;
            query.TaskFolderEvent_Folder = true;
            query.Folder_Parent = true;
            query.AssignToFolder_Folder = true;

            AllTaskFolderEvents.Clear();
            AvailableTaskFilter.Clear();

            // The current filter is reset to an instance that is also placed in
            // AvailableTaskFilter, so a bound selector finds it by reference. Any earlier
            // selection is lost on reload.
            m_TaskFilter = new TaskFilter();
            m_TaskFilter.IsAnyProcess = true;
            m_TaskFilter.IsAnyTask = true;

            //Copy the tasks
            List<TaskViewModel> tempTasks = new List<TaskViewModel>();

            //Populate the task filter.
            AvailableTaskFilter.Add(m_TaskFilter);
            // The second entry has no process or task, so it selects events that are not tied to a
            // task.
            AvailableTaskFilter.Add(new TaskFilter() { IsAnyProcess = false, IsAnyTask = false });


            var prQuery = new BusinessLogic.Tasks.Process.ProcessQuery();
            prQuery.Process_Tasks = true;
            prQuery.Task_AvailableStatus = true;

            foreach (var process in prQuery.Execute())
            {
                // Each process entry is followed directly by its own task entries, which gives a
                // grouped list: Any, No Task, then process, tasks, process, tasks.
                AvailableTaskFilter.Add(new TaskFilter() { Process = process, IsAnyProcess = false, IsAnyTask = true });
                foreach (var task in process.Tasks)
                {
                    AvailableTaskFilter.Add(new TaskFilter() { Process = process, IsAnyProcess = false, Task = task, IsAnyTask = false });

                    var tvm = new TaskViewModel(task, this);
                    tempTasks.Add(tvm);
                }
            }

            //Sort the tasks.
            AvailableTasks = new ObservableCollection<TaskViewModel>(from t in tempTasks orderby t.ProcessName + t.Name select t);

            foreach (var evt in query.Execute())
            {
                TaskFolderEventViewModel tfe = new TaskFolderEventViewModel(evt, this);
                AllTaskFolderEvents.Add(tfe);
            }

            // Applies the reset Any filter, so after a reload every event is shown.
            Filter();
        }

        /// <summary>
        /// Loaded once and cached like the base-class lists, but kept in query order without
        /// sorting.
        /// </summary>
        public ObservableCollection<DocCmtStatusViewModel> LoadAvailableDocStatus()
        {
            if (m_availableDocStat == null)
            {
                List<DocCmtStatusViewModel> tempResultSets = new List<DocCmtStatusViewModel>();
                BusinessLogic.Project.DocCommentStatus.DocCommentStatusQuery query = new BusinessLogic.Project.DocCommentStatus.DocCommentStatusQuery();

                foreach (BusinessLogic.Project.DocCommentStatus stat in query.Execute())
                {
                    tempResultSets.Add(new DocCmtStatusViewModel(stat, this));
                }
                m_availableDocStat = new ObservableCollection<DocCmtStatusViewModel>(tempResultSets);
            }
            return m_availableDocStat;
        }



        public TaskFilter TaskFilter
        {
            get
            {
                return m_TaskFilter;
            }
            set
            {
                m_TaskFilter = value;
                // Filtering runs before the change is raised, so the list shown is already updated
                // when listeners react.
                Filter();
                OnPropertyChanged("TaskFilter");
            }
        }

        public void Filter()
        {
            TaskFolderEvents.Clear();

            foreach (var f in AllTaskFolderEvents)
            {
                // With no filter, every event passes.
                if (m_TaskFilter == null)
                {
                    TaskFolderEvents.Add(f);
                    continue;
                }

                // The No Task entry. It keeps only events without a task and skips the other
                // tests.
                if (//Task filter isn't set to any
                    (m_TaskFilter.IsAnyProcess == false) &&
                    (m_TaskFilter.IsAnyTask == false) &&
                    (m_TaskFilter.Task == null) &&
                    (m_TaskFilter.Process == null))
                {
                    if (f.InTask == null)
                        TaskFolderEvents.Add(f);
                    continue;
                }
                else if (!m_TaskFilter.IsAnyTask &&
                    (f.InTask == null || f.InTask.ID != m_TaskFilter.Task.ID))
                {
                    continue;
                }
                else if (!m_TaskFilter.IsAnyProcess &&
                    (f.InTask == null || f.InTask.Model.Process.ID != m_TaskFilter.Process.ID))
                {
                    continue;
                }
                else
                {
                    TaskFolderEvents.Add(f);
                }
            }
        }

        public ObservableCollection<TaskFilter> AvailableTaskFilter { get; private set; }

        public void Save()
        {
            foreach (var f in AllTaskFolderEvents)
            {
                // Saves every event, including those the current filter hides.
                f.Save();
            }
        }

        public void DoAddEvent(object task)
        {
            var tfe = new BusinessLogic.Tasks.TaskFolderEvent();

            // With no tasks loaded, the new event is left without a task.
            if (AvailableTasks.Count > 0)
            {
                if (m_TaskFilter != null)
                {
                    // A process entry with at least one task uses that process's first task. The
                    // Any entry, or a process without tasks, falls back to the first task in the
                    // sorted cache.
                    if (m_TaskFilter.IsAnyTask == true)
                    {
                        if (!m_TaskFilter.IsAnyProcess &&
                            m_TaskFilter.Process.Tasks.Count > 0)
                        {
                            tfe.Task = m_TaskFilter.Process.Tasks.GetItems()[0];
                        }
                        else
                        {
                            tfe.Task = AvailableTasks[0].Model;
                        }
                    }
                    else
                    {
                        // For a task entry this is the chosen task. For the No Task entry it is
                        // null, so the event gets no task.
                        tfe.Task = m_TaskFilter.Task;
                    }
                }
                else
                {
                    tfe.Task = AvailableTasks[0].Model;
                }
            }

            tfe.Action = new BusinessLogic.ActionItems.Action();
            //Set the name.
            tfe.Action.Name = "Workflow Action";

            if (m_newAction == null)
            {
                m_newAction = new ActionViewModel(tfe.Action, this);
            }

            // The event is expanded when created, so its details are open for editing.
            var evtvm = new TaskFolderEventViewModel(tfe, this);

            //Auto expand the event.
            if (evtvm.ExpandedVisibility != System.Windows.Visibility.Visible)
                evtvm.ExpandCollapse();

            // Added to both lists directly without calling Filter, so the new event stays visible
            // until the next filter run even if it does not match.
            TaskFolderEvents.Add(evtvm);
            AllTaskFolderEvents.Add(evtvm);
        }

        public void Remove(TaskFolderEventViewModel tfe)
        {
            TaskFolderEvents.Remove(tfe);
            // Taken out of both lists, so a later Filter or Save no longer sees it.
            AllTaskFolderEvents.Remove(tfe);
        }
    }
}
