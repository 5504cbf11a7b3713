using WPFCommon;
using VelneZa;
using SIP.Core.NetworkTree;

namespace ActionItems.ViewModels
{
    /// <summary>
    /// Folder info used while a folder is being chosen; with no folder, Name and Text show "-".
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
                // The loop runs at most once, so Path holds only the folder's own name followed by
                // the separator, for example "Docs \\ ".
                for (var f = m_folder; f != null; f = null)
                {
                    path = f.Name + " \\ " + path;
                }
                return path;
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
                OnPropertyChanged("Folder");
            }
        }

    }
}
