/*
 * Wraps a stored search for selection lists. It shows the search's name without trailing spaces
 * and compares searches by model ID.
 */
using System;

namespace ActionItems.ViewModels
{
    public class SearchViewModel : BaseViewModel
    {
        public BusinessLogic.Search Model;

        public SearchViewModel(BusinessLogic.Search m)
        {
            // A null search is rejected at once. Model is a public field, so the getters still
            // check it for null.
            if (m == null) { throw new NullReferenceException(); }
            Model = m;
        }

        /// <summary>
        /// Example: a stored name "Orders   " is shown as "Orders".
        /// </summary>
        public String Name
        {
            get
            {
                if (Model == null)
                {
                    return " ??? ";
                }
                else
                    return Model.Name.TrimEnd(" ".ToCharArray());
            }
        }

        public override bool Equals(object obj)
        {
            var v = obj as SearchViewModel;
            return (v != null) && (Model != null) && (v.Model != null) && Model.ID == v.Model.ID;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
