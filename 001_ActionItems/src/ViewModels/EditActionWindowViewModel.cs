/*
 * Backs the window that edits one action. The constructors start from a new action, from an
 * existing view model, or from an ID looked up among all stored actions. Save inserts or updates
 * the business action depending on its ID, then calls Init on the action view model.
 */
using System;
using BusinessLogic.ActionItems;
using WPFCommon;

namespace ActionItems.ViewModels
{
    public class EditActionWindowViewModel : ActionItemServiceViewModel
    {
        ActionViewModel m_Action;

        public EditActionWindowViewModel()
        {
            m_Action = new ActionViewModel(this);
            InitSaveCommand();
        }

        public EditActionWindowViewModel(ActionViewModel action)
        {
            m_Action = action;
            // The passed view model is re-parented to this window.
            m_Action.Parent = this;
            InitSaveCommand();
        }

        /// <summary>
        /// Loads all actions with their items and keeps the one with the given ID; throws when none
        /// matches. This constructor calls InitSaveCommand to set up SaveCommand.
        /// </summary>
        public EditActionWindowViewModel(int aiid)
        {
            var q = new BusinessLogic.ActionItems.Action.ActionQuery();
            q.Action_ActionItems = true;
            foreach (var item in q.Execute())
            {
                if (item.ID == aiid)
                {
                    Action = new ActionViewModel(item, this);
                    InitSaveCommand();
                    return;
                }
            }
            throw new Exception("not found");
        }



        public ActionViewModel Action
        {
            get
            {
                return m_Action;
            }
            set
            {
                m_Action = value;
                // Raises a change notice so the bound editor switches to the new action.
                OnPropertyChanged("Action");
            }
        }

        void InitSaveCommand()
        {
            SaveCommand = new RelayCommand(Save);
        }
        public RelayCommand SaveCommand { get; private set; }
        public void Save()
        {
            // ID 0 marks an action that is not yet stored, so it is created; any other ID is
            // updated in place.
            if (Action.Model.ID == 0)
            {
                BusinessLogic.ActionItems.Action.CreateItem(Action.Model);
            }
            else
            {
                BusinessLogic.ActionItems.Action.UpdateItem(Action.Model);
            }
            Action.Init();
        }

    }
}
