/*
 * Edits one task-folder event, whose business model ties together a task, a task status, a
 * document comment status, a folder and an action. Task and status choices are resolved by ID
 * against view models held by parents found through GetParent. The status list is rebuilt whenever
 * the task changes. Save and Delete persist through static TaskFolderEvent methods, and Delete
 * also removes the row from the TaskFolderEventWindowViewModel. Changing the folder takes two
 * ChangeFolder calls: the first opens a picker, and the second stores its choice.
 */
using System;
using System.Collections.Generic;
using BusinessLogic.Tasks;
using System.Collections.ObjectModel;
using WPFCommon;
using BusinessLogic.ActionItems;
using System.Windows;
using SIP.Core.NetworkTree;
using VelneZa;

namespace ActionItems.ViewModels
{
    public class TaskFolderEventViewModel : BaseViewModel
    {
        BusinessLogic.Tasks.TaskFolderEvent Model;
        /// <summary>
        /// An entry with a null model that stands for any status, kept so each rebuild of
        /// InAvailableStatus can reuse it.
        /// </summary>
        TaskStatusViewModel AnyStatus;

        public TaskFolderEventViewModel(TaskFolderEvent m, BaseViewModel p)
            : base(p)
        {
            this.Model = m;
            // An event without an action gets a new, empty one, so the wrapper built below has a
            // model.
            if (m.Action == null)
            {
                m.Action = new BusinessLogic.ActionItems.Action();
            }
            m_Action = new ActionViewModel(m.Action, this);
            AnyStatus = new TaskStatusViewModel(null, this);

            InAvailableStatus = new ObservableCollection<TaskStatusViewModel>();
            // Task statuses are listed only when the stored task is found in the parent's task
            // list; the any-status entry is added in either case.
            if (Model.Task != null && InTask != null)
            {
                foreach (var item in InTask.AvailableStatus)
                {
                    InAvailableStatus.Add(item);
                }
            }
            InAvailableStatus.Add(AnyStatus);

            SaveCommand = new RelayCommand(Save);
            DeleteCommand = new RelayCommand(Delete);
            ExpandCollapseCommand = new RelayCommand(ExpandCollapse);
            ChangeFolderCommand = new RelayCommand(ChangeFolder);
        }

        public TaskViewModel InTask
        {
            get
            {
                if (Model.Task != null)
                {
                    foreach (var item in GetParent<IAvailableTasks>().Tasks)
                    {
                        if (item.Model.ID == Model.Task.ID) { return item; }
                    }
                }
                return null;
            }
            set
            {
                // The model is written first because InTask, read below, re-reads Model.Task.
                // Picking the No Task entry from AvailableTasks stores null, so InTask is null and
                // the list is left empty.
                Model.Task = value.Model;
                InAvailableStatus.Clear();
                if (InTask != null)
                {
                    foreach (var item in InTask.AvailableStatus)
                    {
                        InAvailableStatus.Add(item);
                    }
                    InAvailableStatus.Add(AnyStatus);
                }
                OnPropertyChanged("InTask");
                // InStatus is re-notified because the stored status may not belong to the new
                // task, in which case its getter falls back to AnyStatus.
                OnPropertyChanged("InStatus");
                OnPropertyChanged("InAvailableStatus");
            }
        }

        public ObservableCollection<TaskStatusViewModel> InAvailableStatus
        {
            get; private set;
        }

        public TaskStatusViewModel InStatus
        {
            get
            {
                // Example: a stored status with ID 7 that the current task does not list yields
                // AnyStatus rather than null.
                if (InTask != null && Model.Status != null)
                {
                    foreach (var item in InAvailableStatus)
                    {
                        if (item.ID == Model.Status.ID) { return item; }
                    }
                }
                return AnyStatus;
            }
            set
            {
                // Choosing AnyStatus also stores null, because its Model is null.
                if (value == null)
                {
                    Model.Status = null;
                }
                else
                    Model.Status = value.Model;
                OnPropertyChanged("InStatus");
            }
        }

        public ObservableCollection<DocCmtStatusViewModel> InAvailableDocStatus
        {
            get
            {
                // Asks the enclosing window view model on every get.
                return GetParent<TaskFolderEventWindowViewModel>().LoadAvailableDocStatus();
            }
        }

        public DocCmtStatusViewModel InDocStatus
        {
            get
            {
                // Null when no document status is stored or when none listed has its ID.
                if (Model.CmtStat != null)
                {
                    foreach (var item in InAvailableDocStatus)
                    {
                        if (item.ID == Model.CmtStat.ID) { return item; }
                    }
                }
                return null;
            }
            set
            {
                Model.CmtStat = value.Model;
                OnPropertyChanged("InDocStatus");
            }
        }

        ActionViewModel m_Action;
        public ActionViewModel Action
        {
            get
            {
                return m_Action;
            }
            set
            {
                m_Action = value;
                // Keeps Model.Action in step with the wrapper. No change notice is raised.
                if (value != null)
                {
                    Model.Action = value.Model;
                }
                else
                    Model.Action = null;
            }
        }

        public ObservableCollection<TaskViewModel> AvailableTasks
        {
            get
            {
                // Builds a new collection on every get: a copy of the parent's tasks with a
                // null-model No Task entry added at the end.
                var t = new ObservableCollection<TaskViewModel>(GetParent<IAvailableTasks>().Tasks);
                t.Add(new TaskViewModel(null, this));
                return t;
            }
        }



        public RelayCommand SaveCommand { get; private set; }
        public RelayCommand DeleteCommand { get; private set; }
        public RelayCommand ExpandCollapseCommand { get; private set; }
        public RelayCommand ChangeFolderCommand { get; private set; }

        public void Save()
        {
            // ID 0 marks an event that is not yet stored.
            if (Model.ID == 0)
            {
                TaskFolderEvent.CreateItem(Model);
            }
            else
                TaskFolderEvent.UpdateItem(Model);
            Action.Init();
        }

        public void Delete()
        {
            // Nothing happens unless the user confirms.
            if (MessageBox.Show(LngSelect.My.Resources.strings.taskfoldereventItem_confirmdelete, "", MessageBoxButton.YesNo) == MessageBoxResult.Yes)
            {
                // An unsaved event is only removed from the window's list, because nothing was
                // stored to delete.
                if (Model.ID != 0)
                {
                    TaskFolderEvent.DeleteItem(Model);
                }
                GetParent<TaskFolderEventWindowViewModel>().Remove(this);
            }
        }

        bool m_isExpanded;
        public void ExpandCollapse()
        {
            // ExpandedVisibility reads this flag, so its change notice follows.
            m_isExpanded = !m_isExpanded;
            OnPropertyChanged("ExpandedVisibility");
        }

        /// <summary>
        /// Caption for the change-folder button: OK while the picker is open, and an ellipsis
        /// otherwise.
        /// </summary>
        public string ChangeFolderTitle
        {
            get
            {
                if (m_changeFolderActive)
                {
                    return "OK";
                }
                return "...";
            }
        }
        bool m_changeFolderActive;
        ChangeFolderViewModel m_changeFolder;
        public void ChangeFolder()
        {
            // Second call: the folder chosen in the picker is looked up by its Id and stored on
            // the model, and the picker closes.
            if (m_changeFolderActive)
            {
                var q = new BusinessLogic.Folder.FolderQuery();
                q.Folder_Parent = true;
                Model.Folder = q.Execute((int)m_changeFolder.Folder.Id);
                m_changeFolderActive = false;
            }
            else
            {
                // First call: the picker starts on the current folder, or empty when there is
                // none.
                if (Model.Folder != null)
                {
                    m_changeFolder = new ChangeFolderViewModel(new FolderViewModel(new SegmentModel(Model.Folder.ID)));
                }
                else
                    m_changeFolder = new ChangeFolderViewModel();
                m_changeFolderActive = true;
            }
            // Both calls change what Folder returns and the button caption, so both are notified.
            OnPropertyChanged("Folder");
            OnPropertyChanged("ChangeFolderTitle");
        }
        public FolderInfoViewModel Folder
        {
            get
            {
                // While picking, the picker itself is returned; otherwise a new wrapper of the
                // stored folder, or null when there is none.
                if (m_changeFolderActive)
                {
                    return m_changeFolder;
                }
                else if (Model.Folder == null)
                {
                    return null;
                }
                else
                    return new FolderInfoViewModel(Model.Folder);
            }
        }

        public Visibility ExpandedVisibility
        {
            get
            {
                if (m_isExpanded)
                {
                    // Collapsed, unlike Hidden, frees the space the details would take.
                    return Visibility.Visible;
                }
                else
                    return Visibility.Collapsed;
            }
        }
    }
}
