/*
 * Drives the auto-search editing window. One list holds both auto-search rows and folder rows;
 * Reload fills it from two queries, and SaveCommand asks each row to save itself. New rows are
 * added unsaved with defaults, either blank or pre-filled for a given search and action by
 * CreateAutoSearch. The searches a row can pick from are loaded once and then shared.
 */
using System;
using System.Collections.ObjectModel;
using BusinessLogic;
using WPFCommon;
using ActionItems.ViewModels.AutoSearch;
using BusinessLogic.ActionItems;
using LngSelect;

namespace ActionItems.ViewModels
{
    public class AutoSearchWindowViewModel : ActionItemServiceViewModel, IAvailableSearch
    {
        public AutoSearchWindowViewModel()
        {

            AutoSearchItems = new ObservableCollection<AutoSearchViewModel>();

            AddCommand = new RelayCommand(AddAutoSearch);
            ReloadCommand = new RelayCommand(Reload);
            SaveCommand = new RelayCommand(Save);

            // The list is filled during construction, so the window opens showing the stored
            // items.
            Reload();

        }

        public ObservableCollection<AutoSearchViewModel> AutoSearchItems { get; private set; }


        /// <summary>
        /// The explicit interface property and the public one return the same cached collection.
        /// </summary>
        ObservableCollection<SearchViewModel> IAvailableSearch.Search
        {
            get { return LoadAvailableSearch(); }
        }

        public ObservableCollection<SearchViewModel> AvailableSearch
        {
            get { return LoadAvailableSearch(); }
        }


        /// <summary>
        /// Cache for LoadAvailableSearch. It is filled on first use and never cleared, so Reload
        /// does not refresh the searches.
        /// </summary>
        ObservableCollection<SearchViewModel> m_AvailableSearch = null;
        private ObservableCollection<SearchViewModel> LoadAvailableSearch()
        {
            if (m_AvailableSearch == null)
            {
                m_AvailableSearch = new ObservableCollection<SearchViewModel>();

                foreach (var item in new Search.SearchQuery().Execute())
                {
                    m_AvailableSearch.Add(new SearchViewModel(item));
                }
            }
            return m_AvailableSearch;
        }



        public RelayCommand ReloadCommand { get; private set; }
        public RelayCommand AddCommand { get; private set; }


        public void AddAutoSearch()
        {
            AddAutoSearch1();
        }
        public AutoSearch2ViewModel AddAutoSearch1()
        {
            // MinDate keeps today's month and day with the year set twenty years back. The new row
            // is only added to the list here; nothing is stored.
            var m = new BusinessLogic.AutoSearch() { Name = LngSelect.My.Resources.strings.autosearch_new, Comment = "", IsActive = true, MinDate = new DateTime(DateTime.Now.Year - 20, DateTime.Now.Month, DateTime.Now.Day), AfterUpdate = true };

            var search = new AutoSearch2ViewModel(m, this);
            AutoSearchItems.Add(search);
            return search;
        }

        public RelayCommand SaveCommand { get; protected set; }
        public void Save()
        {
            // Each row decides what saving means; the base class version does nothing.
            foreach (var item in AutoSearchItems)
            {
                item.Save();
            }
        }

        public void CreateAutoSearch(int searchId, BusinessLogic.ActionItems.Action action, string searchName)
        {
            // The new row first gets the default name, which the next line replaces.
            var v = AddAutoSearch1();

            v.Name = LngSelect.My.Resources.strings.autosearch_newfor + searchName;
            v.Comment = "";
            if (action != null)
            {
                v.Action = new ActionViewModel(action, this);
            }
            // If no search has searchId, the row stays in the list with no search chosen.
            foreach (var item in LoadAvailableSearch())
            {
                if (item.Model.ID == searchId)
                {
                    v.Search = item;
                    return;
                }
            }
        }

        public void Reload()
        {

            // Clearing first also drops any new rows that were never saved.
            AutoSearchItems.Clear();

            var q2 = new BusinessLogic.AutoSearch.AutoSearchQuery();
            q2.AutoSearch_Action = true;
            q2.Action_ActionItems = true;
            foreach (var item in q2.Execute())
            {
                // Auto-search rows are added first and folder rows after them.
                AutoSearchItems.Add(new AutoSearch2ViewModel(item, this));
            }

            var q = new AutoSearchFolder.AutoSearchFolderQuery();
            foreach (var item in q.Execute())
            {
                AutoSearchItems.Add(new AutoSearchFolderViewModel(item, this));
            }
        }
    }
}
