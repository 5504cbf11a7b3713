/*
 * Sets the title, info text and button captions of the proxy credential window in German or
 * English, depending on the installed UI culture. The code shown here holds no other logic.
 */
using System;
using System.Windows;

namespace WeldaBex.ProxySettings
{
    /// <summary>
    /// Interaction logic for ProxyAuthentification.xaml
    /// </summary>
    public partial class ProxyAuthentification : Window
    {
        public ProxyAuthentification()
        {
            InitializeComponent();

            // language
            if (System.Globalization.CultureInfo.InstalledUICulture.Name.Contains("de") || System.Globalization.CultureInfo.InstalledUICulture.Name.Contains("DE"))
            {
                // The German texts are used when the culture name contains "de" in either case,
                // for example "de-AT". Every other culture gets the English texts.
                this.Title = "Proxy Authentifizierung";
                this.txtInfo.Text = "Die Authentifizierung ist aktiviert. Bitte geben Sie ihre Anmeldeinformationen an.";
                this.lblUsername.Content = "Benutzername";
                this.lblPassword.Content = "Passwort";
                this.btnCancel.Content = "Abbruch";
                this.btnOk.Content = "Ok";
            }
            else
            {
                this.Title = "Proxy Authentification";
                this.txtInfo.Text = "Authentification is enabled. Please enter your Credentials.";
                this.lblUsername.Content = "Username";
                this.lblPassword.Content = "Password";
                this.btnCancel.Content = "Cancel";
                this.btnOk.Content = "Ok";
            }
        }
    }
}
