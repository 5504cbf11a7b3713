/*
 * Acts as a folder picker. It holds the chosen FolderViewModel, offers the server's folder list,
 * and shows a dash when nothing is chosen.
 */
using System.Collections.Generic;
using System.Linq;
using WPFCommon;
using VelneZa;
using SIP.Core.NetworkTree;

namespace ActionItems.ViewModels
{
    /// <summary>
    /// Overrides Name, Text and Path because its constructors use the parameterless base
    /// constructor, which leaves the base folder null for the base getters to read.
    /// </summary>
    public class ChangeFolderViewModel : FolderInfoViewModel
    {
        FolderViewModel m_folder;

        public ChangeFolderViewModel(FolderViewModel folder)
        {
            m_folder = folder;
        }
        public ChangeFolderViewModel()
        {
            m_folder = null;
        }

        public override string Name
        {
            get
            {
                if (m_folder == null)
                {
                    // A dash is shown when no folder is chosen.
                    return "-";
                }
                else
                    return m_folder.Name;
            }
        }

        public override string Text
        {
            get
            {
                if (m_folder == null)
                {
                    return "-";
                }
                else
                    return m_folder.Text;
            }
        }

        public override string Path
        {
            get
            {
                string path = "";
                // The loop step sets f to null, so the body runs at most once. A chosen folder
                // named Docs gives "Docs \ ", and no folder gives an empty string.
                for (var f = m_folder; f != null; f = null)
                {
                    path = f.Name + " \\ " + path;
                }
                return path;
            }
        }

        List<FolderViewModel> m_availableFolders;

        /// <summary>
        /// The folders the picker offers, by name: the server's folders, loaded on first use.
        /// </summary>
        public List<FolderViewModel> AvailableFolders
        {
            get
            {
                if (m_availableFolders == null)
                {
                    m_availableFolders = (from f in new BusinessLogic.Folder.FolderQuery().Execute()
                                          orderby f.Name
                                          select new FolderViewModel(new SegmentModel(f.ID) { Name = f.Name, Description = f.Text })).ToList();
                }
                return m_availableFolders;
            }
        }

        public FolderViewModel Folder
        {
            get
            {
                return m_folder;
            }
            set
            {
                m_folder = value;
                // Only Folder is raised here; Name, Text and Path are not re-notified.
                OnPropertyChanged("Folder");
            }
        }

    }
}
