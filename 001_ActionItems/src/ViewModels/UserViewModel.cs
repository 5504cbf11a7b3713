/*
 * Holds a user's login and contact fields. DisplayName joins the first and last name with a space,
 * so "A" and "B" give "A B".
 */
using System;

namespace ActionItems.ViewModels
{
    public class UserViewModel : BaseViewModel
    {
        public String UserName { get; set; }
        public String LastName { get; set; }
        public String FirstName { get; set; }
        public String Phone { get; set; }

        public String DisplayName { get { return FirstName + " " + LastName; } }
 
        public UserViewModel() 
        {

        }
    }
}
