/*
 * Shows one stored folder's name, its path from the top folder down, and a fixed folder icon;
 * subclasses override these for other sources.
 */
namespace ActionItems.ViewModels
{
    public class FolderInfoViewModel : BaseViewModel
    {
        BusinessLogic.Folder folder;
        public FolderInfoViewModel(BusinessLogic.Folder f)
        {
            folder = f;
        }
        /// <summary>
        /// Leaves folder null, so any subclass that uses this constructor must override the
        /// getters, which read folder.
        /// </summary>
        public FolderInfoViewModel()
        {
        }

        public virtual string Text
        {
            get
            {
                return folder.Name;
            }
        }

        public virtual string Name
        {
            get
            {
                return folder.Name;
            }
        }

        public virtual string Path
        {
            get
            {
                string path = "";
                // Walks the Parent links upward, prepending each name. For folder B under A, the
                // first pass gives "B \ " and the second gives "A \ B \ ".
                for (var f = folder; f != null; f = f.Parent)
                {
                    path = f.Name + " \\ " + path;
                }
                return path;
            }
        }

        public virtual string Icon
        {
            // A resource path into another assembly's images.
            get { return "/SIPServerTreeWPF;component/Images/SimpleFolder.png"; }
        }

    }
}
