/*
 * Lets child view models get shared lists of sibling view models from a parent, as
 * AutoSearch2ViewModel does for searches and result sets through GetParent. Each interface exposes
 * one read-only ObservableCollection.
 */
using BusinessLogic;
using System.Collections.ObjectModel;

namespace ActionItems.ViewModels
{
    public interface IAvailableTasks
    {
        ObservableCollection<TaskViewModel> Tasks { get; }
    }

    public interface IAvailableActions
    {
        ObservableCollection<ActionViewModel> Actions { get; }
    }

    public interface IAvailableResultSets
    {
        ObservableCollection<ResultSetViewModel> ResultSets { get; }
    }

    public interface IAvailableSearch
    {
        ObservableCollection<SearchViewModel> Search { get; }
    }

    public interface IAvailableAddFields
    {
        ObservableCollection<AddFieldViewModel> AddFields { get; }
    }
}
