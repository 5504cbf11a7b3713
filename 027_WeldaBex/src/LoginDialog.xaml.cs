/*
 * Shows a login window whose labels are German when the installed UI culture name contains "de" or
 * "DE", and English otherwise. A click on the login button starts a worker thread that checks the
 * server connection, retrying once on a fallback port. The worker then hands back to the UI
 * thread, which runs the actual login. A one-second timer animates dots on the status label while
 * the check runs, and the isRunning flag blocks closing the window until it finishes. The window
 * position is restored on load and saved under the key "FormLogin" on cancel, on close and before
 * login.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using System.Windows.Shapes;
using System.Drawing;
using System.Threading;
using System.Timers;
using DownloadArea;
using WeldaBex.ProxySettings;
using WeldaBex.ViewModels;
using INavOptions;
using VelneZa;
using UpdateExchange;

namespace WeldaBex
{
    public partial class LoginDialog : Window
    {
        #region Private Variables

        private string m_connectinfo = "Connecting to server";
        private LoginViewModel model;
        private bool isRunning;
        private bool m_bServerConnected;
        private string m_ErrMsg = "";

        private System.Timers.Timer m_threadTimer;
        private int m_TimerCount;

        #endregion

        #region Constructor
        /// <summary>
        /// Initializes a new instance of the LoginDialog class.
        /// </summary>
        public LoginDialog(string AuthOrSip_ErrorMsg)
        {
            InitializeComponent();

            // language
            if (System.Globalization.CultureInfo.InstalledUICulture.Name.Contains("de") || System.Globalization.CultureInfo.InstalledUICulture.Name.Contains("DE"))
            {
                this.lblUsername.Content = "Benutzername";
                this.lblPassword.Content = "Passwort";
                this.cbPasswordSave.Content = "Passwort speichern";
                this.cbAutomaticLogin.Content = "Automatisch einloggen";
                this.lblLoginResult.Text = "Login ...";
                this.btnLogin.Content = "Anmelden";
                this.btnCancel.Content = "Abbrechen";
                this.btnOptions.Content = "Optionen";
            }
            else
            {
                this.lblUsername.Content = "Username";
                this.lblPassword.Content = "Password";
                this.cbPasswordSave.Content = "save Password";
                this.cbAutomaticLogin.Content = "Automatic Login";
                this.lblLoginResult.Text = "Login ...";
                this.btnLogin.Content = "Login";
                this.btnCancel.Content = "Cancel";
                this.btnOptions.Content = "Options";
            }

            // The view model receives the PasswordBox control itself together with the error text
            // passed in at startup.
            this.model = new LoginViewModel(this.pwdPassword, AuthOrSip_ErrorMsg);
            this.DataContext = this.model;
            // The progress bar and status label stay hidden until a login attempt starts.
            this.pbLogin.Visibility = System.Windows.Visibility.Hidden;
            this.lblLoginResult.Visibility = System.Windows.Visibility.Hidden;

            CUpdatePreparator.AppClose +=new CUpdatePreparator.AppCloseEventHandler(AppClose);
            // The handler is removed once the window has closed. A newly created delegate can
            // remove it because delegate equality compares the target and the method.
            this.Closed += (s, e) => CUpdatePreparator.AppClose -= new CUpdatePreparator.AppCloseEventHandler(AppClose);
        }


        /// <summary>
        /// Forwards text to the view model's InitNews. startinav calls this with whatever
        /// connection error text has built up.
        /// </summary>
        public void SetNews(string sErrMsg)
        {
            this.model.InitNews(sErrMsg);
        }

        #endregion

        #region Events
            
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            System.Drawing.Rectangle myRect = new System.Drawing.Rectangle();
            bool wascollapsed = new bool();
            // Only X and Y of the stored rectangle are applied. The stored size and the collapsed
            // flag are read but not used.
            RentaRia.WindowPosition.Instance.LoadStartRect("FormLogin", ref myRect, ref wascollapsed);
            this.Left = myRect.X;
            this.Top = myRect.Y;
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            this.SavePosition();
            this.Close();
        }

        private void btnOptions_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                LoginProxySettings proxyOpt = new LoginProxySettings();
                // The proxy dialog is modal, so this handler waits until that dialog is closed.
                proxyOpt.ShowDialog();
            }
            catch (System.Exception oex)
            {
                MessageBox.Show(oex.Message, System.Windows.Forms.Application.ProductName, MessageBoxButton.OK, MessageBoxImage.Error);
            }
        }

        private void btnUpdate_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Any exception from the update check is shown in a message box titled with the
                // product name instead of being rethrown.
                DownloadArea.FormMainOverView.Check4Update(false);
            }
            catch (System.Exception oex)
            {
                MessageBox.Show(oex.Message, System.Windows.Forms.Application.ProductName, MessageBoxButton.OK, MessageBoxImage.Error);
            }
        }

        private void Window_Closing(object sender, CancelEventArgs e)
        {
            // isRunning is true from the start of OnThread until startinav resets it. During that
            // time a close request is cancelled.
            if (this.isRunning)
            {
                MessageBox.Show("Still connecting. Please wait.", System.Windows.Forms.Application.ProductName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                e.Cancel = true;
            }
            else
            {
                this.SavePosition();
            }
        }

        /// <summary>
        /// Runs when CUpdatePreparator raises AppClose and closes this window.
        /// </summary>
        private void AppClose()
        {
            //force a test against server: after update no valid webcsars in user.ini
            if (!INavOptions.InavUserIni.Instance.AutoLogin && INavOptions.ExtendedInterface.Default.SvePw)
            {
                // Applies only when auto-login is off and password saving is on.
                INavOptions.InavUserIni.Instance.OneTimeAutoLogin = true;
            }
            this.Close();
        }

        protected void SavePosition()
        {
            System.Drawing.Rectangle rect = new System.Drawing.Rectangle((int)this.Left, (int)this.Top, (int)this.Width, (int)this.Height);
            // Only the minimized state counts as collapsed. A maximized window is saved as not
            // collapsed.
            bool NowCollapsed = this.WindowState == System.Windows.WindowState.Minimized;
            RentaRia.WindowPosition.Instance.Save("FormLogin", rect, NowCollapsed);
        }

        private void AutoLoginChecked(object sender, RoutedEventArgs e)
        {
            // The checkbox writes the setting straight to the user ini singleton as soon as it
            // changes, before any login happens.
            INavOptions.InavUserIni.Instance.AutoLogin = true;
        }

        private void AutoLoginUnchecked(object sender, RoutedEventArgs e)
        {
            INavOptions.InavUserIni.Instance.AutoLogin = false;
        }

        #endregion

        private void Button_Click(object sender, RoutedEventArgs e)
        {
            // Both buttons stay disabled until startinav runs, so a second attempt cannot start
            // while one is in progress. Cancelling is also blocked during that time.
            this.btnLogin.IsEnabled = false;
            this.btnCancel.IsEnabled = false;

            //timer for connecting infotext
            m_threadTimer = new System.Timers.Timer();
            m_threadTimer.Interval = 1000;
            // Elapsed fires on a thread-pool thread, so OnTimedEvent has to marshal back to the
            // dispatcher.
            m_threadTimer.Elapsed += new ElapsedEventHandler(OnTimedEvent);
            m_threadTimer.AutoReset = true;
            m_threadTimer.Enabled = true;

            this.pbLogin.Visibility = System.Windows.Visibility.Visible;
            this.lblLoginResult.Visibility = System.Windows.Visibility.Visible;
            this.m_connectinfo = "Connecting to server";
            this.lblLoginResult.Text = this.m_connectinfo;

            // The two methods are combined into one multicast delegate, so the worker thread runs
            // OnThread and then OnThreadEnds, one after the other.
            Thread oThread = new Thread(new ThreadStart(this.OnThread) + this.OnThreadEnds);
            oThread.Start();
        }
        private void OnThread()
        {
            this.isRunning = true;

            // FirstServerConnect reports failure through its return value and adds the reason to
            // m_ErrMsg by reference.
            m_bServerConnected = model.FirstServerConnect(ref m_ErrMsg);
            if (!m_bServerConnected)
            {
                // The port that was used is appended to the error text, for example " (Port P)".
                m_ErrMsg += string.Format(" (Port {0})", VelneZa.SimpleInterface.SipServerPort);
                //retry
                this.Dispatcher.Invoke((System.Windows.Forms.MethodInvoker)(() =>
                {
                    m_connectinfo = "Retry to connect";
                    // Resetting the counter starts the dot animation again from the new "Retry to
                    // connect" text.
                    m_TimerCount = 0;
                    this.lblLoginResult.Text = this.m_connectinfo;
                }));
                // The first port is remembered before the switch so that a second failure can
                // report both ports.
                int iCurrentPort = VelneZa.SimpleInterface.SipServerPort;
                VelneZa.SimpleInterface.SetFallbackPort();
                m_bServerConnected = model.FirstServerConnect(ref m_ErrMsg);
                if (!m_bServerConnected)
                {
                    m_ErrMsg += string.Format(" (Port {0} and {1})", iCurrentPort, VelneZa.SimpleInterface.SipServerPort);
                    // After both attempts fail, the default port is restored. After a successful
                    // fallback, the fallback port stays set.
                    VelneZa.SimpleInterface.SetDefaultPort();
                }
            }
        }

        private void OnThreadEnds()
        {
            // Invoke blocks the worker thread until startinav has finished on the UI thread. WPF
            // controls may only be touched on that thread.
            this.Dispatcher.Invoke((System.Windows.Forms.MethodInvoker)(() =>
            {
                startinav();
            }));
        }

        private void startinav()
        {
            //stop timer for connectinfo
            m_threadTimer.Stop();
            
            // The flag is cleared here so the window can close again, whether the connection
            // succeeded or not.
            this.isRunning = false;
            SetNews(m_ErrMsg);
   
            this.pbLogin.Visibility = System.Windows.Visibility.Hidden;
            this.lblLoginResult.Visibility = System.Windows.Visibility.Hidden;

            // When the connection fails, no login is attempted. The error reaches the user only
            // through SetNews, and both buttons are enabled again.
            if (m_bServerConnected)
            {
                this.pbLogin.Visibility = System.Windows.Visibility.Visible;
                this.lblLoginResult.Visibility = System.Windows.Visibility.Visible;
                this.m_connectinfo = "Login...";
                this.lblLoginResult.Text = this.m_connectinfo;

                try
                {
                    this.SavePosition();
                    // The position is saved first, so it is kept even if Login closes or replaces
                    // this window. The password is read directly from the PasswordBox.
                    WeldaBexApp.Login(model.UserName, pwdPassword.Password, model.SavePassword, model.AutoLogin);
                    lblLoginResult.Visibility = System.Windows.Visibility.Hidden;
                }
                catch (Exception ex)
                {
                    // A failed login leaves the exception message visible in orange-red, while a
                    // successful login hides the label.
                    this.lblLoginResult.Text = ex.Message;
                    this.lblLoginResult.Foreground = System.Windows.Media.Brushes.OrangeRed;
                }
                finally
                {
                    this.pbLogin.Visibility = System.Windows.Visibility.Hidden;
                }
            }

            // Reached on every path, including a failed connection and a failed login.
            this.btnLogin.IsEnabled = true;
            this.btnCancel.IsEnabled = true;
        }

        private void OnTimedEvent(object source, ElapsedEventArgs e)
        {
            // Runs on a timer thread, so the label update is posted synchronously to the UI
            // thread.
            this.Dispatcher.Invoke((System.Windows.Forms.MethodInvoker)(() =>
            {
                refreshLabel();
            }));
        }
        private void refreshLabel()
        {
            this.m_TimerCount++;
            // The count rises by one each second. Ticks 1, 2 and 3 of each cycle add a dot, and
            // tick 4 resets the text. For example, "Connecting to server" grows to "Connecting to
            // server..." and then starts over.
            if (this.m_TimerCount % 4 > 0)
            {
                this.lblLoginResult.Text = this.lblLoginResult.Text + ".";
            }
            else
            {
                this.lblLoginResult.Text = this.m_connectinfo;
            }
        }
    }
}
