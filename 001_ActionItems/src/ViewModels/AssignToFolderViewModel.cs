/*
 * Holds an AssignToFolder item and a two-step folder picker driven by one command. The first
 * ChangeFolder call opens a ChangeFolderViewModel, starting at the current folder if there is one.
 * The second call loads the chosen folder into the model and closes the picker. Folder and
 * ChangeFolderTitle depend on the picker state, so both are raised after every toggle.
 */
using WPFCommon;
using BusinessLogic.ActionItems;

namespace ActionItems.ViewModels
{
    public class AssignToFolderViewModel : ActionItemViewModel
    {
        /// <summary>
        /// True while the picker is open. Folder, ChangeFolderTitle and the next ChangeFolder call
        /// all branch on it.
        /// </summary>
        bool m_changeFolderActive = false;
        ChangeFolderViewModel m_changeFolder = null;

        public AssignToFolderViewModel(AssignToFolder model, BaseViewModel b)
            : base(b)
        {
            Model1 = model;
            ChangeFolderCommand = new RelayCommand(ChangeFolder);
        }

        public override ActionItem Model
        {
            get
            {
                return Model1;
            }
            set
            {
                Model1 = (AssignToFolder)value;
            }
        }

        /// <summary>
        /// The typed model for this action item.
        /// </summary>
        public AssignToFolder Model1
        {
            get;
            private set;
        }

        public RelayCommand ChangeFolderCommand { get; private set; }

        public bool Assign
        {
            get { return Model1.Assign; }
            set
            {
                Model1.Assign = value;
                OnPropertyChanged("Assign");
            }
        }

        public void ChangeFolder()
        {
            if (m_changeFolderActive)
            {
                // The chosen folder is read again from the store by its ID, with its parent
                // loaded, instead of using the picker's own object.
                BusinessLogic.Folder.FolderQuery query = new BusinessLogic.Folder.FolderQuery();
                query.Folder_Parent = true;
                Model1.Folder = query.Execute((int)m_changeFolder.Folder.Id);
                m_changeFolderActive = false;
            }
            else
            {
                if (Model1.Folder != null)
                {
                    // Opening on the current folder lets the picker start from the existing
                    // choice. Without one, the picker starts with its default view.
                    m_changeFolder = new ChangeFolderViewModel(new SIP.Core.NetworkTree.FolderViewModel(new VelneZa.SegmentModel(Model1.Folder.ID)));
                }
                else
                {
                    m_changeFolder = new ChangeFolderViewModel();
                }

                m_changeFolderActive = true;
            }
            OnPropertyChanged("Folder");
            OnPropertyChanged("ChangeFolderTitle");
        }

        public FolderInfoViewModel Folder
        {
            get 
            {
                if (m_changeFolderActive)
                {
                    // While picking, the picker itself is returned. ChangeFolderViewModel must
                    // therefore be a FolderInfoViewModel.
                    return m_changeFolder;
                }
                else
                {
                    if (Model1.Folder == null) 
                        return null;
                    // A new wrapper is created on each read. Bindings get a fresh object after
                    // every raised change.
                    return new FolderInfoViewModel(Model1.Folder); 
                }
            }
        }

        public string ChangeFolderTitle
        {
            get
            {
                // The button caption switches to confirm while picking and back to the ellipsis
                // once the folder has been taken.
                if (m_changeFolderActive)
                    return "OK";
                return "...";
            }
        }
    }
}
