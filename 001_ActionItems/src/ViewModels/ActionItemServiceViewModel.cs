/*
 * Serves as a shared source of tasks, result sets and additional fields for child view models,
 * which reach them through GetParent on the IAvailable interfaces. Each list is queried once on
 * first access, sorted by Name, and cached in a protected field. Later calls return the same
 * collection until a subclass replaces it. Data added to the store after the first load does not
 * show up while the cache is set.
 */
using System;
using System.Collections.Generic;
using WPFCommon;
using System.Collections.ObjectModel;

namespace ActionItems.ViewModels
{
    public class ActionItemServiceViewModel : BaseViewModel, IAvailableTasks, IAvailableResultSets, IAvailableAddFields
    {
        /// <summary>
        /// Protected so that subclasses can fill or replace the cache.
        /// TaskFolderEventWindowViewModel sets it with its own ordering.
        /// </summary>
        protected ObservableCollection<TaskViewModel> AvailableTasks;
        protected ObservableCollection<ResultSetViewModel> AvailableResultSets;
        protected ObservableCollection<AddFieldViewModel> AvailableAddFields;

        public ActionItemServiceViewModel()
        {
        }

        /// <summary>
        /// Explicit interface implementations, so these lists are reachable only through the
        /// interface types that GetParent looks up.
        /// </summary>
        ObservableCollection<TaskViewModel> IAvailableTasks.Tasks
        {
            get { return LoadAvailableTasks(); }
        }

        ObservableCollection<ResultSetViewModel> IAvailableResultSets.ResultSets
        {
            get { return LoadAvailableResultSets(); }
        }

        ObservableCollection<AddFieldViewModel> IAvailableAddFields.AddFields
        {
            get { return LoadAvailableAddFields(); }
        }

        protected ObservableCollection<TaskViewModel> LoadAvailableTasks()
        {
            if (AvailableTasks == null)
            {
                //Copy the tasks
                List<TaskViewModel> tempResultSets = new List<TaskViewModel>();

                // Tasks are loaded through their processes. Both flags ask the query to also bring
                // each process's tasks and the tasks' available statuses.
                var prQuery = new BusinessLogic.Tasks.Process.ProcessQuery();
                prQuery.Process_Tasks = true;
                prQuery.Task_AvailableStatus = true;

                foreach (var process in prQuery.Execute())
                {
                    foreach (var task in process.Tasks)
                    {
                        var tvm = new TaskViewModel(task, this);
                        tempResultSets.Add(tvm);
                    }
                }

                //Sort the tasks.
                tempResultSets.Sort(
                    new Comparison<TaskViewModel>(
                    delegate(TaskViewModel t1, TaskViewModel t2)
                    {
                        // String.CompareTo compares using the current culture, so the order
                        // follows that culture's sorting rules rather than raw character codes.
                        return t1.Name.CompareTo(t2.Name);
                    }
                    )
                );
                // Assigned only after sorting is complete, so the cached collection is created
                // once in its final order.
                AvailableTasks = new ObservableCollection<TaskViewModel>(tempResultSets);
            }
            return AvailableTasks;
        }

        protected ObservableCollection<ResultSetViewModel> LoadAvailableResultSets()
        {
            if (AvailableResultSets == null)
            {
                List<ResultSetViewModel> tempResultSets = new List<ResultSetViewModel>();

                BusinessLogic.ResultSet.ResultSetQuery query = new BusinessLogic.ResultSet.ResultSetQuery();

                // The query returns result sets one by one. Each gets a view model whose parent is
                // this object, so it can reach the other lists as well.
                foreach (BusinessLogic.ResultSet set in query.Execute())
                {
                    tempResultSets.Add(new ResultSetViewModel(set, this));
                }

                tempResultSets.Sort(
                    new Comparison<ResultSetViewModel>(
                    delegate(ResultSetViewModel t1, ResultSetViewModel t2)
                    {
                        return t1.Name.CompareTo(t2.Name);
                    }
                    )
                );

                AvailableResultSets = new ObservableCollection<ResultSetViewModel>(tempResultSets);
            }
            return AvailableResultSets;
        }

        protected ObservableCollection<AddFieldViewModel> LoadAvailableAddFields()
        {
            if (AvailableAddFields == null)
            {
                List<AddFieldViewModel> tempAddFields = new List<AddFieldViewModel>();

                BusinessLogic.AdditionalField.AdditionalFieldQuery query = new BusinessLogic.AdditionalField.AdditionalFieldQuery();

                foreach (BusinessLogic.AdditionalField field in query.Execute())
                {
                    tempAddFields.Add(new AddFieldViewModel(field, this));
                }

                tempAddFields.Sort(
                    new Comparison<AddFieldViewModel>(
                    delegate(AddFieldViewModel t1, AddFieldViewModel t2)
                    {
                        return t1.Name.CompareTo(t2.Name);
                    }
                    )
                );

                // Like the other lists, a null check guards the load, so an empty query result is
                // cached as an empty collection and not queried again.
                AvailableAddFields = new ObservableCollection<AddFieldViewModel>(tempAddFields);
            }
            return AvailableAddFields;
        }


    }
}
