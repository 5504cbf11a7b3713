/*
 * Wraps a ServerDownTime as a news entry. Info joins the start, the end and the information text
 * into one line in the form "start - end information".
 */
using BusinessLogic;

namespace WeldaBex.ViewModels
{
    public class MaintenanceInfo: NewsBase
    {
        private ServerDownTime m_downTime;

        public MaintenanceInfo(ServerDownTime d)
        {
            m_downTime = d;
        }

        public string Info
        {
            get
            {
                return m_downTime.Start.ToString() + " - " + m_downTime.End.ToString() + " " + m_downTime.Information;
            }
        }
    }
}
