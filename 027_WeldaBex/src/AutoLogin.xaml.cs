/*
 * Runs the automatic login at startup. Once the window has loaded, a background thread checks that
 * the server answers, trying a fallback port if the first attempt fails, while a one-second timer
 * animates the status label. When the thread finishes, the UI thread reads the stored credentials
 * and logs in with them. The window then closes with a DialogResult that tells Main whether the
 * manual login dialog is still needed. The worker thread, the timer thread and the UI thread share
 * isRunning, m_bServerConnected, m_ErrMsg and the label text, and closing is refused while the
 * connection attempt runs.
 */
using INavOptions;
using System;
using System.ComponentModel;
using System.Reflection;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using VelneZa;
namespace WeldaBex
{
    /// <summary>
	/// Interaction logic for AutoLogin.xaml
	/// </summary>
	public partial class AutoLogin : Window
	{
        /// <summary>
        /// Set by the worker thread and cleared in startinav; while it is true, OnClose refuses to
        /// close the window.
        /// </summary>
        bool isRunning = false;
        bool m_bServerConnected = false;
        private System.Timers.Timer m_threadTimer;
        private int m_TimerCount = 0;
        AutoLoginViewModel model;
        /// <summary>
        /// Collects connection and login errors; Main reads it when ShowDialog returns anything but
        /// true and passes it to the manual login dialog.
        /// </summary>
        public string m_ErrMsg = "";
        /// <summary>
        /// Base text the label returns to on every fourth tick; it becomes "Retry" once the first
        /// connection attempt fails.
        /// </summary>
        private string m_connectinfo = "Connecting";


        public AutoLogin()
        {
            this.InitializeComponent();
            model = new AutoLoginViewModel();
            this.DataContext = model;
        }

        private void OnWindowLoaded(object sender, RoutedEventArgs e)
        {
            InitialServerConnect();
        }

        private void InitialServerConnect()
        {
            // Create a timer with a one second interval.
            m_threadTimer = new System.Timers.Timer();
            m_threadTimer.Interval = 1000;

            // Hook up the Elapsed event for the timer. 
            m_threadTimer.Elapsed += OnTimedEvent;
            // System.Timers.Timer raises Elapsed on a thread-pool thread every second until
            // startinav stops it, so the handler has to marshal to the dispatcher.
            m_threadTimer.AutoReset = true;
            m_threadTimer.Enabled = true;

            lblLoginResult.Text = m_connectinfo;

            // The delegate combines OnThread and OnThreadEnds, so the new thread runs them in that
            // order and OnThreadEnds starts only after both connection attempts are done.
            Thread tInitialConnect = new Thread((ThreadStart)OnThread + OnThreadEnds);
            tInitialConnect.Start();
        }

        private void OnThread()
        {
            isRunning = true;

            m_bServerConnected = model.FirstServerConnect(ref m_ErrMsg);
            if (!m_bServerConnected)
            {
                // The first failure appends the port to the message and resets the dot counter so
                // the label restarts from "Retry", then one more attempt is made on the fallback
                // port.
                m_ErrMsg += String.Format(" (Port {0})", VelneZa.SimpleInterface.SipServerPort);
                Dispatcher.Invoke(new System.Windows.Forms.MethodInvoker(() =>
                {
                    m_connectinfo = "Retry";
                    m_TimerCount = 0;
                    lblLoginResult.Text = m_connectinfo;
                }));
                
                // Retry connect with fallback port
                int origPort = VelneZa.SimpleInterface.SipServerPort;
                VelneZa.SimpleInterface.SetFallbackPort();
                m_bServerConnected = model.FirstServerConnect(ref m_ErrMsg);
                if (!m_bServerConnected)
                {
                    m_ErrMsg += String.Format(" (Port {0} and {1})", origPort, VelneZa.SimpleInterface.SipServerPort);
                    VelneZa.SimpleInterface.SetDefaultPort(); // ensure Port is reset
                }
            }
        }

        private void OnThreadEnds()
        {
            // https://stackoverflow.com/questions/1337937/updating-ui-thread-from-another-thread
            Dispatcher.Invoke(new System.Windows.Forms.MethodInvoker(() =>
            {
                // startinav touches the label and DialogResult, so it must run on the UI thread;
                // Invoke blocks the worker until it returns.
                startinav();
            }));
        }

        private void startinav()
        {
            // Stopping the timer first keeps a late tick from overwriting the login text, and
            // clearing isRunning lets the Close below get past OnClose.
            m_threadTimer.Stop();
            isRunning = false;

            bool doLogin = false;
            if (m_bServerConnected)
            {
                try
                {
                    lblLoginResult.Text = "Login...";
                    INavOptions.CredentialStore credstore = new INavOptions.CredentialStore();
                    credstore.Open();
                    INavOptions.CredentialStore.Credential userCredentials = null;
                    // Only the credential returned through the out parameter is used; if none is
                    // stored, no login is tried and the error message says so.
                    credstore.GetCredentials(out userCredentials);
                    credstore.Close();

                    if (userCredentials != null)
                    {
                        WeldaBexApp.Login(userCredentials.UserName, userCredentials.Password, savePassword: true, autoLogin: true);
                        // A refused login throws, so doLogin stays false and Main shows the
                        // manual dialog with the server's message.
                        doLogin = true;
                    }
                    else
                    {
                        m_ErrMsg = "Missing login credentials";
                    }
                }
                catch (Exception ei)
                {
                    m_ErrMsg = ei.Message;
                }
            }
            // Becomes the value ShowDialog returns in Main; it is true only when Login returned
            // without throwing.
            DialogResult = doLogin;
            Close();
        }

        private void OnTimedEvent(Object source, System.Timers.ElapsedEventArgs e)
        {
            Dispatcher.Invoke(new System.Windows.Forms.MethodInvoker(() =>
            {
                refreshLabel();
            }));

        }
        private void refreshLabel()
        {
            m_TimerCount++;
            // Example: from "Connecting", ticks 1 to 3 each append a dot, giving "Connecting...",
            // and tick 4 restores "Connecting".
            if ((m_TimerCount % 4) > 0)
            {
                lblLoginResult.Text += ".";
            }
            else
            {
                lblLoginResult.Text = m_connectinfo;
            }
        }

        private void OnClose(object sender, CancelEventArgs e)
        {
            // isRunning is set as soon as the worker starts, so the user cannot close the window
            // in the middle of a connection attempt.
            if (isRunning)
            {
                MessageBox.Show("Still connecting. Please wait.", System.Windows.Forms.Application.ProductName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                e.Cancel = true;
            }
        }

    }
}
