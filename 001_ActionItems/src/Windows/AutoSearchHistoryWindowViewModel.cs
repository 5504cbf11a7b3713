/*
 * Loads the past runs of one AutoSearch for display. The constructor queries them once by the
 * search's ID and copies them into an observable collection for the window to bind to.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using BusinessLogic;
using WPFCommon;

namespace ActionItems.Windows
{
	public class AutoSearchHistoryWindowViewModel : BaseViewModel
	{
		private AutoSearch model;

		public string Name => model.Name;

		public ObservableCollection<AutoSearchLog> Runs { get; private set; }

		public AutoSearchHistoryWindowViewModel(AutoSearch m)
		{
			model = m;
			AutoSearch.AutoSearchQuery autoSearchQuery = new AutoSearch.AutoSearchQuery() { AutoSearch_Runs = true };
			// Runs started after construction do not appear until a new view model is built.
			List<AutoSearchLog> items = new List<AutoSearchLog>(autoSearchQuery.Execute(m.ID).Runs.GetItems());
			Runs = new ObservableCollection<AutoSearchLog>(items);
		}
	}
}
