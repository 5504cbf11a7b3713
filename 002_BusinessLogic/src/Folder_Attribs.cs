/*
 * Holds the folder's state. Each settable field is paired with a change flag that ToXml and
 * Changed read, alongside the child collections and a reference marker.
 */
namespace BusinessLogic {
	public partial class Folder {
		/// <summary>
		/// When true, only ID is meaningful and ToXml writes a FolderReference.
		/// </summary>
		public bool isReference { get; set; }
		
		
		protected BusinessLogic.Folder m_Parent;
		protected bool m_Parent_changed;
		public BusinessLogic.Folder Parent {
			get {
				return this.m_Parent;
			}
			// The setter marks the field changed even when the value is the same; loaders use
			// SetParent or the m_ fields to avoid that.
			set {
				this.m_Parent = value;
				this.m_Parent_changed = true;
			}
		}
		/// <summary>
		/// Lets FromXml link a child without marking it changed; the default of true behaves like
		/// the setter.
		/// </summary>
		public void SetParent(BusinessLogic.Folder value, bool changed=true) {
			this.m_Parent=value;
			this.m_Parent_changed=changed;
		}
		
		public SList<BusinessLogic.Folder> SubFolders { get; protected set; }
		
		protected string m_Name;
		protected bool m_Name_changed;
		public string Name {
			get {
				return this.m_Name;
			}
			set {
				this.m_Name = value;
				this.m_Name_changed = true;
			}
		}
		
		protected string m_Description;
		protected bool m_Description_changed;
		public string Description {
			get {
				return this.m_Description;
			}
			set {
				this.m_Description = value;
				this.m_Description_changed = true;
			}
		}
		
		protected string m_Text;
		protected bool m_Text_changed;
		public string Text {
			get {
				return this.m_Text;
			}
			set {
				this.m_Text = value;
				this.m_Text_changed = true;
			}
		}
		
		public SList<BusinessLogic.Tasks.TaskFolderEvent> Events { get; protected set; }
		
		/// <summary>
		/// Both lists start empty, so ToXml and Changed can walk them on a new folder.
		/// </summary>
		public Folder() {
			SubFolders = new SList<BusinessLogic.Folder>();
			Events = new SList<BusinessLogic.Tasks.TaskFolderEvent>();
		}
		
		/// <summary>
		/// Parent counts only through its own flag, not the parent's Changed, so the check walks
		/// down into subfolders and events without climbing back up.
		/// </summary>
		public virtual bool Changed { 
			get {
				if (m_Parent_changed) { return true; }
				if (ListChanged(SubFolders)) { return true; }
				if (m_Name_changed) { return true; }
				if (m_Description_changed) { return true; }
				if (m_Text_changed) { return true; }
				if (BusinessLogic.Tasks.TaskFolderEvent.ListChanged(Events)) { return true; }
				return false;
			}
		}
		
		public virtual BusinessLogic.Folder GetReference() {
			return new BusinessLogic.Folder() { ID=this.ID, isReference=true };
		}
	}
}
