/*
 * Edits the shared proxy configuration returned by CustomProxyCfg.Default(). The constructor
 * copies the stored values into the form and enables the settings group only when a proxy is in
 * use. The test-and-save button and a checked checkbox both write the form values into the
 * configuration, validate them and test the proxy. They save and apply the proxy globally whether
 * the test passes or fails, but not when validation fails. Unchecking saves the values with the
 * proxy turned off, and the clear button blanks and saves every field. Labels and result messages
 * are German or English, depending on the installed UI culture.
 */
using System;
using System.Net;
using System.Windows;
using System.Windows.Media;
using VelneZa.MessageCompClient;

namespace WeldaBex.ProxySettings
{
    /// <summary>
    /// Interaction logic for LoginProxySettings.xaml
    /// </summary>
    public partial class LoginProxySettings : Window
    {
        /// <summary>
        /// These messages are filled in by the constructor's language branch and shown after a
        /// successful test or clear.
        /// </summary>
        private string SuccessfullProxyMessage = "";
        private string ClearedProxyMessage = "";

        /// <summary>
        /// This field is set only by the checkbox handlers and starts out false. The clear button
        /// writes it back as UseProxy.
        /// </summary>
        private bool useproxy;

        public LoginProxySettings()
        {
            InitializeComponent();

            try
            {
                // If loading fails, the error is shown and the form keeps its default values. The
                // language setup below still runs.
                VelneZa.MessageCompClient.CustomProxyCfg cfg = CustomProxyCfg.Default().GetCfg();
                txtAddress.Text = cfg.ProxyAddress;
                txtPort.Text = cfg.ProxyPort.ToString();
                txtUsername.Text = cfg.ProxyUserName;
                pbPassword.Password = cfg.ProxyPassword;
                if (cfg.UseProxy)
                {
                    cbUseProxy.IsChecked = true;
                    // The address, port and credential fields are editable only while the proxy
                    // checkbox is ticked.
                    grpboxProxySettings.IsEnabled = true;
                }
                else
                {
                    cbUseProxy.IsChecked = false;
                    grpboxProxySettings.IsEnabled = false;
                }
            }
            catch (Exception oex)
            {
                MessageBox.Show("Error\n" + oex.Message);
            }

            // adjust language
            if (System.Globalization.CultureInfo.InstalledUICulture.Name.Contains("de") || System.Globalization.CultureInfo.InstalledUICulture.Name.Contains("DE"))
            {
                this.Title = "Proxy Einstellungen";
                this.grpboxProxySettings.Header = "Proxy Einstellungen";
                this.cbUseProxy.Content = "Proxy verwenden";
                this.txtAddressLabel.Text = "IP-Adresse";
                this.txtPortLabel.Text = "Port";
                this.txtAuthentication.Text = "Authentifizierung";
                this.txtUsernameLabel.Text = "Benutzername";
                this.txtPasswordLabel.Text = "Passwort";
                this.btnTestandSave.Content = "Proxy Einstellungen testen und speichern";
                this.btnClearProxy.Content = "Proxy Einstellungen entfernen";

                SuccessfullProxyMessage = "Proxy erfolgreich geprüft und gespeichert!";
                ClearedProxyMessage = "Die Proxy Einstellungen wurden erfolgreich gelöscht.";
            }
            else
            {
                this.Title = "Proxy Settings";
                this.grpboxProxySettings.Header = "Proxy Settings";
                this.cbUseProxy.Content = "Use Proxy";
                this.txtAddressLabel.Text = "IP-Address";
                this.txtPortLabel.Text = "Port";
                this.txtAuthentication.Text = "Authentication";
                this.txtUsernameLabel.Text = "Username";
                this.txtPasswordLabel.Text = "Password";
                this.btnTestandSave.Content = "Test and save proxy settings";
                this.btnClearProxy.Content = "Delete proxy settings";

                SuccessfullProxyMessage = "Proxy tested and saved succesfully!";
                ClearedProxyMessage = "Successfully deleted the proxy settings.";
            }
        }

        private void TestandSave_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                int iPort = 0;
                // A port that is not a number leaves iPort at 0; for example, "abc" becomes port
                // 0. Validate then decides whether that value is allowed.
                int.TryParse(txtPort.Text, out iPort);

                // The form values are written into the shared configuration object before
                // validation, so they stay there even if validation fails. They are not saved in
                // that case.
                CustomProxyCfg.Default().UseProxy = cbUseProxy.IsChecked == true;
                CustomProxyCfg.Default().ProxyAddress = txtAddress.Text;
                CustomProxyCfg.Default().ProxyPort = iPort;
                CustomProxyCfg.Default().ProxyUserName = txtUsername.Text;
                CustomProxyCfg.Default().ProxyPassword =  pbPassword.Password;
                string sProxyMsg = "";
                // On failure, Validate puts its reason in sProxyMsg, which is then shown in red.
                // No test, save or global change happens then.
                if (CustomProxyCfg.Default().Validate(false, ref sProxyMsg))
                {
                    IWebProxy webproxy = CustomProxyCfg.Default().GetProxy();
                    // TestProxy may replace sProxyMsg with the failure reason that is shown in
                    // red.
                    if (CustomProxyCfg.Default().TestProxy(webproxy, ref sProxyMsg))
                    {
                        txtMessage.Foreground = Brushes.Black;
                        txtMessage.Text = SuccessfullProxyMessage;
                    }
                    else
                    {
                        txtMessage.Foreground = Brushes.Red;
                        txtMessage.Text = sProxyMsg;
                    }
                    // save in any case
                    CustomProxyCfg.Default().SaveCfg();
                    // The proxy object built from the new values is applied even when the test
                    // failed.
                    CustomProxyCfg.Default().SetGlobalProxy(webproxy);
                }
                else
                {
                    txtMessage.Foreground = Brushes.Red;
                    txtMessage.Text = sProxyMsg;
                }
            }
            catch (Exception oex)
            {
                MessageBox.Show(oex.Message, System.Windows.Forms.Application.ProductName, MessageBoxButton.OK, MessageBoxImage.Error);
            }
        }

        private void btnClearProxy_Click(object sender, RoutedEventArgs e)
        {
            // remove proxy
            CustomProxyCfg.Default().ProxyAddress = "";
            CustomProxyCfg.Default().ProxyPort = 0;
            CustomProxyCfg.Default().ProxyUserName = "";
            CustomProxyCfg.Default().ProxyPassword = "";
            // UseProxy is taken from the useproxy field rather than from the checkbox, so the
            // field's last value is what gets saved.
            CustomProxyCfg.Default().UseProxy = useproxy;
            CustomProxyCfg.Default().SaveCfg();
            // A new proxy is built from the cleared values and applied globally.
            CustomProxyCfg.Default().SetGlobalProxy(CustomProxyCfg.Default().GetProxy());
            txtAddress.Text = "";
            // The port box shows "0" to match the port value that was saved.
            txtPort.Text = "0";
            txtUsername.Text = "";
            pbPassword.Password = "";
            txtMessage.Foreground = Brushes.Black;
            txtMessage.Text = ClearedProxyMessage;
        }

        private void cbUseProxy_Checked(object sender, RoutedEventArgs e)
        {
            useproxy = true;
            grpboxProxySettings.IsEnabled = true;
            int iPort = 0;
            string sProxyMsg = "";
            CustomProxyCfg.Default().ProxyAddress = txtAddress.Text;
            // When the port text does not parse, TryParse sets iPort to 0, and the box is reset to
            // "0" to match.
            if (!int.TryParse(txtPort.Text, out iPort))
            {
                txtPort.Text = "0";
            }
            CustomProxyCfg.Default().ProxyPort = iPort;
            CustomProxyCfg.Default().ProxyUserName = txtUsername.Text;
            CustomProxyCfg.Default().ProxyPassword = pbPassword.Password;
            CustomProxyCfg.Default().UseProxy = useproxy;

            // Returns early when validation fails. The values stay in the configuration object but
            // are neither saved nor applied.
            if (!CustomProxyCfg.Default().Validate(false, ref sProxyMsg))
            {
                txtMessage.Foreground = Brushes.Red;
                txtMessage.Text = sProxyMsg;
                return;
            }

            IWebProxy webproxy = CustomProxyCfg.Default().GetProxy();
            // Ticking the checkbox runs the same test, save and apply sequence as the
            // test-and-save button.
            if (CustomProxyCfg.Default().TestProxy(webproxy, ref sProxyMsg))
            {
                txtMessage.Foreground = Brushes.Black;
                txtMessage.Text = SuccessfullProxyMessage;
            }
            else
            {
                txtMessage.Foreground = Brushes.Red;
                txtMessage.Text = sProxyMsg;
            }
            // save in any case
            CustomProxyCfg.Default().SaveCfg();
            CustomProxyCfg.Default().SetGlobalProxy(webproxy);
        }
        
        private void cbUseProxy_Unchecked(object sender, RoutedEventArgs e)
        {
            useproxy = false;
            grpboxProxySettings.IsEnabled = false;
            int iPort = 0;
            CustomProxyCfg.Default().ProxyAddress = txtAddress.Text;
            if (!int.TryParse(txtPort.Text, out iPort))
            {
                txtPort.Text = "0";
            }
            CustomProxyCfg.Default().ProxyPort = iPort;
            CustomProxyCfg.Default().ProxyUserName = txtUsername.Text;
            CustomProxyCfg.Default().ProxyPassword = pbPassword.Password;
            // The current form values are kept with UseProxy set to false, then saved, and the
            // resulting proxy is applied globally.
            CustomProxyCfg.Default().UseProxy = useproxy;
            CustomProxyCfg.Default().SaveCfg();
            CustomProxyCfg.Default().SetGlobalProxy(CustomProxyCfg.Default().GetProxy());

            txtMessage.Text = ""; // clear message
        }
    }
}
