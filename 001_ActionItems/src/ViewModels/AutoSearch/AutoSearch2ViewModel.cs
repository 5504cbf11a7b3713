/*
 * Wraps one BusinessLogic.AutoSearch record for editing in the UI. Most properties read and write
 * Model directly and raise change notifications. The search and result-set selections are matched
 * by ID against shared lists that parent view models supply through the IAvailable interfaces. A
 * fixed list of schedule choices maps onto the model's AfterUpdate flag and Period. Commands
 * create or update the record, delete it after confirmation, or open its history window.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using ActionItems.ViewModels;
using ActionItems.Windows;

using WPFCommon;
using System.Collections.ObjectModel;
using BusinessLogic;
using VelneZa;
using SIP.Core.NetworkTree;
using System.Windows;
using LngSelect;

namespace ActionItems.ViewModels.AutoSearch
{
    public class AutoSearch2ViewModel : AutoSearchViewModel
    {



        // offentliche Eigenschaften
        public BusinessLogic.AutoSearch Model { get; private set; }



        public AutoSearch2ViewModel(BusinessLogic.AutoSearch m, BaseViewModel p)
            : base(p)
        {
            Model = m;

            // Guarantees a non-null Action before wrapping it, so m_Action always has a model; the
            // Action setter keeps the two paired afterwards.
            if (Model.Action == null) Model.Action = new BusinessLogic.ActionItems.Action();
            m_Action = new ActionViewModel(Model.Action, this);


            SaveCommand = new RelayCommand(Save);
            DeleteCommand = new RelayCommand(Delete);
            ShowHistoryCommand = new RelayCommand(ShowHistory);

            // Intervals are in seconds, e.g. 3 * 60 * 60 = 10800 for three hours and 7 * 24 * 60 *
            // 60 = 604800 for weekly; the first entry instead stands for running after an update,
            // with interval 0.
            AvailableSchedule = new ObservableCollection<ScheduleViewModel>();
            AvailableSchedule.Add(new ScheduleViewModel(LngSelect.My.Resources.strings.autosearch_afterupdate, true, 0));
            AvailableSchedule.Add(new ScheduleViewModel(LngSelect.My.Resources.strings.autosearch_hourly, false, 1 * 60 * 60));
            AvailableSchedule.Add(new ScheduleViewModel(LngSelect.My.Resources.strings.autosearch_3h, false, 3 * 60 * 60));
            AvailableSchedule.Add(new ScheduleViewModel(LngSelect.My.Resources.strings.autosearch_12h, false, 12 * 60 * 60));
            AvailableSchedule.Add(new ScheduleViewModel(LngSelect.My.Resources.strings.autosearch_daily, false, 24 * 60 * 60));
            AvailableSchedule.Add(new ScheduleViewModel(LngSelect.My.Resources.strings.autosearch_weekly, false, 7 * 24 * 60 * 60));
            AvailableSchedule.Add(new ScheduleViewModel(LngSelect.My.Resources.strings.autosearch_2weekly, false, 2 * 7 * 24 * 60 * 60));
        }

        public string Name
        {
            get { return this.Model.Name; }
            set { this.Model.Name = value; this.OnPropertyChanged("Name"); }
        }
        public string Comment
        {
            get { return this.Model.Comment; }
            set { this.Model.Comment = value; this.OnPropertyChanged("Comment"); }
        }

        public SearchViewModel Search
        {
            get
            {
                if (Model.Search != null)
                {
                    // Matching by ID returns the instance held in the parent's shared list. If no
                    // entry has that ID, the getter yields null even though Model.Search is set.
                    var s = (from x in AvailableSearch where x.Model.ID == Model.Search.ID select x).FirstOrDefault();
                    if (s != null) return s;

                }

                return null;
            }
            set
            {
                // Expects a non-null selection, since value.Model is read directly.
                Model.Search = value.Model;
                OnPropertyChanged("Search");

            }
        }


        /// <summary>
        /// Not cached: each read asks GetParent for the parent implementing IAvailableSearch.
        /// </summary>
        public ObservableCollection<SearchViewModel> AvailableSearch { get { return GetParent<IAvailableSearch>().Search; } }

        public ResultSetViewModel ResultSet
        {
            get
            {
                if (Model.AppendAfterResult != null)
                {
                    // Same ID lookup as Search, against the parent's result sets; an unmatched
                    // AppendAfterResult reads as null.
                    var s = (from x in AvailableResultSets where x.Model.ID == Model.AppendAfterResult.ID select x).FirstOrDefault();
                    if (s != null) return s;

                }

                return null;
            }
            set
            {
                // Expects a non-null selection, since value.Model is read directly.
                Model.AppendAfterResult = value.Model;
                OnPropertyChanged("ResultSet");
            }
        }

        public bool ResultSetWholeFam
        {
            get
            {
                return Model.AppendAfterResult_wholefam;
            }
            set
            {
                Model.AppendAfterResult_wholefam = value;
                OnPropertyChanged("ResultSetWholeFam");
            }

        }

        public ObservableCollection<ResultSetViewModel> AvailableResultSets { get { return GetParent<IAvailableResultSets>().ResultSets; } }


        public DateTime MinDate
        {
            get { return this.Model.MinDate; }
            set { this.Model.MinDate = value; this.OnPropertyChanged("MinDate"); }
        }
        public DateTime LastRun
        {
            get { return Model.lastrun; }
        }
        public DateTime NextRun
        {
            get { return Model.nextrun; }
        }

        public bool IsAfterUpdate
        {
            get { return Model.AfterUpdate; }
            set { Model.AfterUpdate = value; OnPropertyChanged("IsAfterUpdate"); }
        }

        public ObservableCollection<ScheduleViewModel> AvailableSchedule { get; private set; }

        public ScheduleViewModel SelectedSchedule
        {
            get
            {
                // The first matching entry wins. With AfterUpdate false and a Period of zero, the
                // after-update entry (interval 0) still matches through the second test.
                foreach (var item in AvailableSchedule)
                {
                    if (item.AfterUpdate && Model.AfterUpdate)
                    {
                        return item;
                    }
                    else if (Model.Period.TotalSeconds == item.IntervalInSecs) return item;
                }

                // add new one
                var newitem = new ScheduleViewModel(Model.Period.TotalSeconds.ToString() + " secs", false, Model.Period.TotalSeconds);
                // When no preset matches, e.g. a Period of 5400 seconds, this getter adds a "5400
                // secs" entry to AvailableSchedule; later reads match that entry instead of adding
                // another.
                AvailableSchedule.Add(newitem);
                return newitem;
            }

            set
            {
                // Choosing after-update leaves Period unchanged. Any other choice clears the flag
                // and sets Period from the interval, e.g. 10800 becomes three hours. This setter
                // raises no change notification.
                if (value.AfterUpdate == true)
                {
                    Model.AfterUpdate = true;
                }
                else
                {
                    Model.AfterUpdate = false;
                    Model.Period = TimeSpan.FromSeconds(value.IntervalInSecs);
                }
            }
        }

        public bool IsActive
        {
            get { return Model.IsActive; }
            set { Model.IsActive = value; OnPropertyChanged("IsActive"); }
        }

        private ActionViewModel m_Action;
        public ActionViewModel Action
        {
            get { return m_Action; }
            // Replaces the wrapper and Model.Action together so the view model and the record keep
            // referring to the same action.
            set { m_Action = value; this.Model.Action = value.Model; OnPropertyChanged("Action"); }
        }

        // offentliche Eigenschaften
        public RelayCommand SaveCommand { get; protected set; }
        public RelayCommand DeleteCommand { get; protected set; }
        public RelayCommand ShowHistoryCommand { get; protected set; }


        /// <summary>
        /// Opens a non-modal window on the current Model, whether or not it has been saved.
        /// </summary>
        public void ShowHistory()
        {
            var win = new AutoSearchHistoryWindow(Model);
            win.Show();
        }

        public void Delete()
        {
            bool delete__1 = false;
            // ID 0 marks a record not yet stored, which is removed without asking. A stored record
            // needs a Yes answer to a prompt that shows its name in place of %monitoringname%.
            if (Model.ID != 0)
            {
                if (System.Windows.MessageBox.Show(LngSelect.My.Resources.strings.autosearch_confirmDelete.Replace("%monitoringname%", this.Name), "", MessageBoxButton.YesNo) == MessageBoxResult.Yes)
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
                // Only stored records are deleted through BusinessLogic. In both cases this view
                // model is then removed from the parent window's AutoSearchItems.
                if (Model.ID != 0)
                {
                    BusinessLogic.AutoSearch.DeleteItem(Model);
                }

                GetParent<AutoSearchWindowViewModel>().AutoSearchItems.Remove(this);
            }
        }

        public override void Save()
        {
            // ID 0 selects CreateItem; any other ID selects UpdateItem.
            if (Model.ID == 0)
            {
                BusinessLogic.AutoSearch.CreateItem(Model);
            }
            else
            {
                BusinessLogic.AutoSearch.UpdateItem(Model);
            }
        }

    }
}
