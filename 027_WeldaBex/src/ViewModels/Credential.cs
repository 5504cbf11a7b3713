/*
 * Holds a user name and password as plain settable string properties, with no logic of its own.
 */
using System.Security.Cryptography;
using INavOptions;

namespace WeldaBex.ViewModels
{
    /// <summary>
    /// the user credential
    /// </summary>
    public class Credential
    {
        public string UserName { get; set; }
        public string Password { get; set; }
    }
}
