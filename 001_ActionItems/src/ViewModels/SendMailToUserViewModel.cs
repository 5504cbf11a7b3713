/*
 * Binds a send-mail-to-user action item. Setting the base-typed Model casts to SendMailToUser, and
 * the constructor stores the model directly in Model1.
 */
namespace ActionItems.ViewModels
{
    public class SendMailToUserViewModel : ActionItemViewModel
    {
        public override BusinessLogic.ActionItems.ActionItem Model
        {
            set { Model1 = (BusinessLogic.ActionItems.SendMailToUser)value; }
            get { return Model1; }
        }

        public BusinessLogic.ActionItems.SendMailToUser Model1 { get; private set; }
        public SendMailToUserViewModel(BusinessLogic.ActionItems.SendMailToUser model, BaseViewModel b)
            : base(b)
        {
            Model1 = model;
        }
    }
}
