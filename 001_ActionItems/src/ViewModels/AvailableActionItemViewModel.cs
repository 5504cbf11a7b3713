/*
 * Represents one kind of action item a user can add. The enum value selects both the localized
 * label shown in a list and the factory branch that creates a new, unsaved business item wrapped
 * in its matching view model. Both switches cover every enum member, and any other value throws.
 */
using System;

namespace ActionItems.ViewModels
{
    public class AvailableActionItemViewModel : BaseViewModel
    {
        public AvailableActionItemViewModel(Action availableAction, BaseViewModel b)
            : base(b)
        {
            AvailableAction = availableAction;
        }

        public Action AvailableAction { get; set; }

        /// <summary>
        /// Each member maps to exactly one label and one view model type in the switches below.
        /// </summary>
        public enum Action
        {
            mailinfo,
            mailinfo_user,
            appendresult,
            assignToFolder,
            assignToTask,
            setAdditionalField,
            addStatusComment
        }

        public string Name
        {
            get
            {
                switch (AvailableAction)
                {
                    // The two mail kinds share one label and are told apart only by the suffix (1)
                    // or (2).
                    case Action.mailinfo: return LngSelect.My.Resources.strings.actionSendMail + " (1)";
                    case Action.mailinfo_user: return LngSelect.My.Resources.strings.actionSendMail + " (2)";
                    case Action.appendresult: return LngSelect.My.Resources.strings.actionAppendToResult;
                    case Action.assignToFolder: return LngSelect.My.Resources.strings.actionAppendToFolder;
                    case Action.assignToTask: return LngSelect.My.Resources.strings.actionAssignToTask;
                    case Action.setAdditionalField: return LngSelect.My.Resources.strings.actionSetAddField;
                    case Action.addStatusComment: return LngSelect.My.Resources.strings.actionAddStatusComment;
                    // Reached only by a value outside the enum, such as an integer cast to Action.
                    default: throw new Exception();
                }
            }
        }


        /// <summary>
        /// The created view model gets this item as its parent.
        /// </summary>
        public ActionItemViewModel CreateAction()
        {
            switch (AvailableAction)
            {
                case Action.mailinfo: return new SendMailViewModel(new BusinessLogic.ActionItems.SendMail(), this);
                case Action.mailinfo_user: return new SendMailToUserViewModel(new BusinessLogic.ActionItems.SendMailToUser(), this);
                // The append and assign kinds start with Append or Assign set to true; the other
                // kinds keep their model defaults.
                case Action.appendresult: return new AppendToResultViewModel(new BusinessLogic.ActionItems.AppendToResult() { Append = true }, this);
                case Action.assignToFolder: return new AssignToFolderViewModel(new BusinessLogic.ActionItems.AssignToFolder() { Assign = true }, this);
                case Action.assignToTask: return new AssignToTaskViewModel(new BusinessLogic.ActionItems.AssignToTask() { Assign = true }, this);
                case Action.setAdditionalField: return new SetAdditionalFieldViewModel(new BusinessLogic.ActionItems.SetAddField(), this);
                case Action.addStatusComment: return new AddStatusCommentViewModel(new BusinessLogic.ActionItems.AddDocCmt(), this);
                default: throw new Exception();
            }
        }
    }
}
