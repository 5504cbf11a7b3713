/*
 * Holds one schedule choice: its display text, whether it means running after an update, and its
 * interval in seconds. All three are set once in the constructor and never change.
 */
using ActionItems.ViewModels;
using ActionItems.Windows;

using WPFCommon;
using BusinessLogic;
using System.Windows;
using Common;
using LngSelect;

namespace ActionItems.ViewModels.AutoSearch
{
    public class ScheduleViewModel
    {
        public ScheduleViewModel(string infoStr, bool isAfterUpdate, double seconds)
        {
            AfterUpdate = isAfterUpdate;
            Info = infoStr;
            IntervalInSecs = seconds;
        }

        public bool AfterUpdate { get; private set; }
        public double IntervalInSecs { get; private set; }
        public string Info { get; private set; }
    }
}
