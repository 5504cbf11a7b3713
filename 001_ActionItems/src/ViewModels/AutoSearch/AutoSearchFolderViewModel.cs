/*
 * View model for one monitoring entry that runs a stored search into a folder. It wraps an
 * AutoSearchFolder model and exposes its search, target folder and schedule for binding. Save
 * creates the item when its ID is 0 and updates it otherwise. Delete asks for confirmation only
 * for stored items and then removes this view model from the parent window's list. The parent
 * chain, reached through GetParent, supplies the selectable searches and that list.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using ActionItems.ViewModels;
using ActionItems.Windows;

using WPFCommon;
using BusinessLogic;
using System.Collections.ObjectModel;
using VelneZa;
using SIP.Core.NetworkTree;
using System.Windows;
using LngSelect;

namespace ActionItems.ViewModels.AutoSearch
{
    /// <summary>
    /// One schedule option: either run after an update, or run every PeriodInDays days; Info is the
    /// text shown for it.
    /// </summary>
    public class ScheduleViewModelOld
    {
        public ScheduleViewModelOld(string infoStr, bool isAfterUpdate, double pInDays)
        {
            AfterUpdate = isAfterUpdate;
            Info = infoStr;
            PeriodInDays = pInDays;
        }

        public bool AfterUpdate { get; private set; }
        public string Info { get; private set; }
        public double PeriodInDays { get; private set; }
    }

    public class AutoSearchFolderViewModel : AutoSearchViewModel
    {



        // offentliche Eigenschaften
        public AutoSearchFolder Model { get; private set; }


        // offentliche Eigenschaften
        public RelayCommand SaveCommand { get; protected set; }
        public RelayCommand DeleteCommand { get; protected set; }

        // offentliche Eigenschaften
        public DateTime LastRun
        {
            get { return Model.lastrun; }
        }

        public SearchViewModel Search
        {
            get
            {
                if (Model.Search != null)
                {
                    // Maps the model's search to the matching view model in AvailableSearch by ID,
                    // so the bound selection is an item of that collection; null when the model
                    // has no search or no item matches.
                    var s = (from x in AvailableSearch where x.Model.ID == Model.Search.ID select x).FirstOrDefault();
                    if (s != null) return s;

                }

                return null;
            }
            set
            {
                // The model takes the chosen view model's own model; the setter expects a non-null
                // value.
                Model.Search = value.Model;
                OnPropertyChanged("Search");

            }
        }


        /// <summary>
        /// Read from the nearest parent implementing IAvailableSearch on each access.
        /// </summary>
        public ObservableCollection<SearchViewModel> AvailableSearch { get { return GetParent<IAvailableSearch>().Search; } }

        // valekte Konstruktoren

        public AutoSearchFolderViewModel(AutoSearchFolder m, BaseViewModel p)
            : base(p)
        {
            Model = m;

            // Two fixed options: after update with period 0, and daily with period 1.
            AvailableSchedule = new ObservableCollection<ScheduleViewModelOld>();
            AvailableSchedule.Add(new ScheduleViewModelOld(LngSelect.My.Resources.strings.autosearch_afterupdate, true, 0));
            AvailableSchedule.Add(new ScheduleViewModelOld(LngSelect.My.Resources.strings.autosearch_daily, false, 1));

            SaveCommand = new RelayCommand(Save);
            DeleteCommand = new RelayCommand(Delete);
        }

        // offentliche Methoden
        public void Delete()
        {
            bool delete__1 = false;
            // An ID of 0 means the item was never stored, so it is removed without asking and
            // without DeleteItem.
            if (Model.ID != 0)
            {
                // The %monitoringname% placeholder is replaced with an empty string.
                if (System.Windows.MessageBox.Show(LngSelect.My.Resources.strings.autosearch_confirmDelete.Replace("%monitoringname%", ""), "", MessageBoxButton.YesNo) == MessageBoxResult.Yes)
                {
                    delete__1 = true;
                }
            }
            else
            {
                delete__1 = true;
            }
            if (delete__1)
            {
                if (Model.ID != 0)
                {
                    AutoSearchFolder.DeleteItem(Model);
                }

                GetParent<AutoSearchWindowViewModel>().AutoSearchItems.Remove(this);
            }
        }


        public override void Save()
        {
            if (Model.ID == 0)
            {
                AutoSearchFolder.CreateItem(Model);
            }
            else
            {
                AutoSearchFolder.UpdateItem(Model);
            }
        }

        private FolderViewModel m_Folder;
        public FolderViewModel Folder
        {
            get
            {
                if (Model.Folder != null)
                {
                    // Cached view model, rebuilt only when none exists or its Id differs from the
                    // model's folder ID; with no model folder the cached value is returned
                    // unchanged.
                    if ((m_Folder == null || m_Folder.Id != Model.Folder.ID))
                    {
                        var f = new SegmentModel(Model.Folder.ID);
                        m_Folder = new FolderViewModel(f);
                    }
                }
                return m_Folder;
            }
            set
            {
                if (value != null)
                {
                    Model.Folder = BusinessLogic.Folder.ReferenceFromID(value.Id);
                }
                else
                {
                    Model.Folder = null;
                }
                m_Folder = value;
                OnPropertyChanged("Folder");
            }
        }

        public ObservableCollection<ScheduleViewModelOld> AvailableSchedule { get; private set; }

        public ScheduleViewModelOld SelectedSchedule
        {
            get {
                // The first matching option wins: the after-update option when the model runs
                // after updates, otherwise an option with the same period.
                foreach (var item in AvailableSchedule)
                {
                    if (item.AfterUpdate && Model.AfterUpdate)
                    {
                        return item;
                    }
                    else if (item.PeriodInDays == Model.PeriodInDays) return item;
                }

                // add new one
                var hrs = Model.PeriodInDays * 24.0;
                // A period with no option gets one, e.g. 0.5 days gives "12 hours". It is added to
                // AvailableSchedule, so later reads find it instead of adding another.
                var newitem = new ScheduleViewModelOld(hrs.ToString() + " hours", false, Model.PeriodInDays);
                AvailableSchedule.Add(newitem);
                return newitem;
            }

            set {
                // Running after update clears the period to 0; any other option copies its period
                // into the model.
                if (value.AfterUpdate == true)
                {
                    Model.AfterUpdate = true;
                    Model.PeriodInDays = 0;
                }
                else
                {
                    Model.AfterUpdate = false;
                    Model.PeriodInDays = value.PeriodInDays;
                }
            }
        }
    }
}
