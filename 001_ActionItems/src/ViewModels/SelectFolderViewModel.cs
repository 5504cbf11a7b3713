/*
 * Declares an internal class whose only member is an empty constructor.
 */
using SIP.Core.NetworkTree;
using BusinessLogic.Tasks;
using VelneZa;

namespace ActionItems.ViewModels
{
    class SelectFolderViewModel
    {
        public SelectFolderViewModel()
        {
        }

    }
}
