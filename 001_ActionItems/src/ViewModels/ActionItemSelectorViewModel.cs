/*
 * Lets the user choose the kind of one action item and keeps the parent action's item list matched
 * to that choice. The parameterless-item constructor offers four kinds and at once adds a default
 * item's model to the action found through the parent ActionViewModel. The constructor for an
 * existing item lists only the kind matching that item's runtime type, so the kind of a loaded
 * item cannot be changed here. Every change of item goes through SetItem, which swaps the old
 * model for the new one in the action. IsRemoved hides the selector once
 * ActionViewModel.RemoveItem has detached its model.
 */
using System;
using System.Collections.Generic;
using WPFCommon;
using BusinessLogic.ActionItems;

namespace ActionItems.ViewModels
{
    public class ActionItemSelectorViewModel : BaseViewModel
    {
        private bool m_isRemoved;
        /// <summary>
        /// Fully qualified because both System and BusinessLogic.ActionItems are imported and each
        /// declares an Action type, so the short name would be ambiguous.
        /// </summary>
        private BusinessLogic.ActionItems.Action m_action;
        private AvailableActionItemViewModel m_selectedItem;
        private List<AvailableActionItemViewModel> m_availableActionItems;
        private ActionItemViewModel m_item;

        public ActionItemSelectorViewModel(BaseViewModel b)
            : base(b)
        {
            // The order of these four entries is the order shown to the user, and the first one
            // becomes the default choice.
            m_availableActionItems = new List<AvailableActionItemViewModel>();

            m_availableActionItems.Add(new AvailableActionItemViewModel(AvailableActionItemViewModel.Action.appendresult, this));
            m_availableActionItems.Add(new AvailableActionItemViewModel(AvailableActionItemViewModel.Action.assignToTask, this));
            m_availableActionItems.Add(new AvailableActionItemViewModel(AvailableActionItemViewModel.Action.assignToFolder, this));
            m_availableActionItems.Add(new AvailableActionItemViewModel(AvailableActionItemViewModel.Action.setAdditionalField, this));

            m_selectedItem = m_availableActionItems[0];
            m_item = m_selectedItem.CreateAction();
            // This only works after base(b) has stored the parent, because the owning action is
            // found by walking up to the ActionViewModel.
            m_action = GetParent<ActionViewModel>().Model;
            // A new selector puts its default item into the action straight away, so the action
            // holds an item even if the user never changes the kind.
            m_action.ActionItems.Add(m_item.Model);
            m_isRemoved = false;
        }

        public ActionItemSelectorViewModel(ActionItem ai, BaseViewModel b) : base (b) 
        {
            m_action = GetParent<ActionViewModel>().Model;

            // Types are compared exactly, so a subclass of one of these types matches none of the
            // branches. For example, an AppendToResult item gets the appendresult entry and an
            // AppendToResultViewModel that wraps the existing object.
            if (ai.GetType() == typeof( SendMailToUser ) )
            {
                m_selectedItem = new AvailableActionItemViewModel( AvailableActionItemViewModel.Action.mailinfo_user, this );
                m_item = new SendMailToUserViewModel( ai as SendMailToUser, this );
            }
            else if (ai.GetType() == typeof( SendMail ) )
            {
                m_selectedItem = new AvailableActionItemViewModel( AvailableActionItemViewModel.Action.mailinfo, this );
                m_item = new SendMailViewModel( ai as SendMail, this );
            }
            else if (ai.GetType() == typeof( AppendToResult ) )
            {
                m_selectedItem = new AvailableActionItemViewModel( AvailableActionItemViewModel.Action.appendresult, this );
                m_item = new AppendToResultViewModel( ai as AppendToResult, this );
            }
            else if (ai.GetType() == typeof( AssignToFolder ) )
            {
                m_selectedItem = new AvailableActionItemViewModel( AvailableActionItemViewModel.Action.assignToFolder, this );
                m_item = new AssignToFolderViewModel( ai as AssignToFolder, this );
            }
            else if (ai.GetType() == typeof( AssignToTask ) )
            {
                m_selectedItem = new AvailableActionItemViewModel( AvailableActionItemViewModel.Action.assignToTask, this );
                m_item = new AssignToTaskViewModel( ai as AssignToTask, this );
            }
            else if (ai.GetType() == typeof(SetAddField))
            {
                m_selectedItem = new AvailableActionItemViewModel(AvailableActionItemViewModel.Action.setAdditionalField, this);
                m_item = new SetAdditionalFieldViewModel(ai as SetAddField, this);
            }
            else if (ai.GetType() == typeof(AddDocCmt))
            {
                m_selectedItem = new AvailableActionItemViewModel(AvailableActionItemViewModel.Action.addStatusComment, this);
                m_item = new AddStatusCommentViewModel(ai as AddDocCmt, this);
            }

            // Only the matched entry is offered, so the selection list for an existing item has a
            // single choice.
            m_availableActionItems = new List<AvailableActionItemViewModel>();
            m_availableActionItems.Add(m_selectedItem);
        }

        public AvailableActionItemViewModel SelectedItem
        {
            get
            {
                return m_selectedItem;
            }
            set
            {
                m_selectedItem = value;
                OnPropertyChanged("SelectedItem");
                // Choosing a kind builds a fresh item through CreateAction and replaces the
                // current one, so settings made on the previous item are dropped from the action.
                Item = value.CreateAction();

            }
        }

        public ActionItemViewModel Item
        {
            get
            {
                return m_item;
            }
            set
            {

                SetItem(value);
                OnPropertyChanged("Item");
            }
        }

        private void SetItem( ActionItemViewModel vm )
        {
            // Removal must happen before m_item is reassigned. Otherwise the old model would stay
            // in the action next to the new one.
            m_action.ActionItems.Remove(m_item.Model);
            m_item = vm;
            m_action.ActionItems.Add(m_item.Model);
        }

        public System.Windows.Visibility IsRemovedVisibility
        {
            get
            {
                // Collapsed rather than Hidden, so a removed selector takes no space in the
                // layout.
                if (IsRemoved)
                    return System.Windows.Visibility.Collapsed;
                return System.Windows.Visibility.Visible;
            }
        }

        public bool IsRemoved
        {
            get { return m_isRemoved; }
            set
            {
                m_isRemoved = value;
                OnPropertyChanged("IsRemoved");
                // IsRemovedVisibility is derived from this flag, so it is raised here too, or
                // bound views would keep the old visibility.
                OnPropertyChanged("IsRemovedVisibility");
            }
        }

        public List<AvailableActionItemViewModel> AvailableActionItems
        {
            get { return m_availableActionItems; }
            set
            {
                m_availableActionItems = value;
                OnPropertyChanged("AvailableActionItems");
            }
        }
    }
}
