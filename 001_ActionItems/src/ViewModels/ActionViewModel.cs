using System.Collections.ObjectModel;
using BusinessLogic.ActionItems;
using BusinessLogic.Tasks;
using WPFCommon;

namespace ActionItems.ViewModels
{
    /// <summary>
    /// The view model class for Actions
    /// </summary>
    public class ActionViewModel : BaseViewModel
    {
        #region Variables

        private Action m_action;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor for an existing action.
        /// </summary>
        public ActionViewModel(Action a, BaseViewModel p)
            : base(p)
        {
            m_action = a;
            AddItemCommand = new RelayCommand(AddEmptyItem);
            RemoveItemCommand = new RelayCommand2(RemoveItem);
            Items = new ObservableCollection<ActionItemSelectorViewModel>();
            Init();
        }

        /// <summary>
        /// Constructor for a new action.
        /// </summary>
        public ActionViewModel( BaseViewModel p )
            : base( p )
        {
            m_action = new Action();
            m_action.Name = LngSelect.My.Resources.strings.newActionName;
            AddItemCommand = new RelayCommand(AddEmptyItem);
            RemoveItemCommand = new RelayCommand2(RemoveItem);
            Items = new ObservableCollection<ActionItemSelectorViewModel>();
            Init();
        }

        #endregion

        #region Accessors, Mutators

        /// <summary>
        /// Initializes the view model
        /// </summary>
        public void Init()
        {
            Items.Clear();
            foreach( ActionItem i in this.m_action.ActionItems )
            {
                Items.Add( new ActionItemSelectorViewModel( i, this ) );
            }
        }

        /// <summary>
        /// Returns the underlying model object.
        /// </summary>
        public Action Model
        {
            get { return m_action; }
        }

        /// <summary>
        /// Returns the name of the action.
        /// </summary>
        public string Name
        {
            get { return m_action.Name; }
            set
            {
                m_action.Name = value;
                OnPropertyChanged("Name");
            }
        }

        /// <summary>
        /// The action items of this action.
        /// </summary>
        public ObservableCollection<ActionItemSelectorViewModel> Items { get; private set; }

        public RelayCommand2 RemoveItemCommand { get; set; }
        public RelayCommand AddItemCommand { get; set; }
        
        #endregion

        #region Methods

        /// <summary>
        /// Adds a new empty action item.
        /// </summary>
        public void AddEmptyItem()
        {
            ActionItemSelectorViewModel vm = new ActionItemSelectorViewModel(this);
            Items.Add(vm);
        }

        /// <summary>
        /// Removes an action item.
        /// </summary>
        public void RemoveItem(object itemObj)
        {
            ActionItemSelectorViewModel vm = (ActionItemSelectorViewModel)itemObj;
            this.Model.ActionItems.Remove(vm.Item.Model);
            vm.IsRemoved = true;
        }

        #endregion

        #region Overrides

        /// <summary>
        /// Equality goes by model ID, so two unsaved actions with the same default ID count as
        /// equal, while GetHashCode stays per instance.
        /// </summary>
        public override bool Equals(object obj)
        {
            ActionViewModel otherAction = obj as ActionViewModel;

            return otherAction != null && otherAction.Model.ID == Model.ID;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
        #endregion
    }
}
