/*
 * Binds a send-mail action item. Setting the base-typed Model casts to SendMail, so any other item
 * type throws InvalidCastException.
 */
namespace ActionItems.ViewModels
{
    public class SendMailViewModel : ActionItemViewModel
    {
        public override BusinessLogic.ActionItems.ActionItem Model
        {
            set { Model1 = (BusinessLogic.ActionItems.SendMail)value; }
            get { return Model1; }
        }

        public BusinessLogic.ActionItems.SendMail Model1 { get; private set; }

        public SendMailViewModel(BusinessLogic.ActionItems.SendMail model, BaseViewModel b)
            : base(b)
        {
            Model1 = model;
        }
    }
}
