/*
 * Asks the user to log in again after the server has ended the session. SessionExpiredHandler lets
 * the first caller show the dialog on the UI thread and repeat the login with what was entered.
 * Callers that arrive meanwhile wait on a shared event until that dialog has closed.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using LngSelect.My;
using System.Threading;

namespace WeldaBex
{
	/// <summary>
	/// Interaction logic for SessionExpiredDialog.xaml
	/// </summary>
	public partial class SessionExpiredDialog : Window
	{
		public SessionExpiredDialog()
        {
			InitializeComponent();
			// The texts come from the localized string resources, and the punctuation is appended
			// here.
			tbSessionTerminated.Text = LngSelect.My.Resources.strings.yourSessionWasTerminated + "!";
			lblUserName.Text = LngSelect.My.Resources.strings.username + ":";
			lblPassword.Content = LngSelect.My.Resources.strings.password + ":";
		}

		public string UserName
		{
			get
			{
				return lblUserName.Text;
			}
			set
			{
				lblUserName.Text = value;
			}
		}
		public string Password
		{
			get
			{
				return pwdPassword.Password;
			}
			set
			{
				pwdPassword.Password = value;
			}
		}

		private void Button_Click(object sender, RoutedEventArgs e)
		{
			// DialogResult becomes ShowDialog's return value: true sends the handler on to a new
			// login attempt, and false gives up.
			DialogResult = true;
			Close();
		}

		private void Button_Click_1(object sender, RoutedEventArgs e)
		{
			DialogResult = false;
			Close();
		}
	}
}

namespace WeldaBex
{
	public class SessionExpiredHandler : VelneZa.SessionExpiredException.ISessionExpiredHandler
    {
		protected string m_username;
		protected string m_password;
		private bool m_loginSuccess = false;
		protected ManualResetEvent m_rst;

		public SessionExpiredDialog dlg;

		public SessionExpiredHandler(string username, string password)
		{
			m_username = username;
			m_password = password;
		}

		/// <summary>
		/// The first caller finds m_rst null, creates the event and shows the dialog; callers
		/// arriving meanwhile find the event, block on it, and return true once it is set.
		/// </summary>
		public bool HandleSessionExpired()
		{
			ManualResetEvent rst;
			lock (this)
			{
				rst = m_rst;
				if (m_rst == null)
				{
					m_rst = new ManualResetEvent(false);
				}
			}
			if (rst != null)
			{
				rst.WaitOne();
				return true;
			}
			try
			{
				Application.Current.Dispatcher.Invoke(new DelegateToinvoke(createSessionExpiredDialog));
			}
			finally
			{
				// Setting and then clearing the event under the lock releases the waiters and lets
				// the next expiry start a fresh dialog, even when the dialog threw.
				lock (this)
				{
					m_rst.Set();
					m_rst = null;
				}
			}
			return m_loginSuccess;
		}

		public void createSessionExpiredDialog()
        {
			dlg = new SessionExpiredDialog();
			dlg.UserName = m_username;
			// The password is prefilled only when one was kept; Login passes null when the user
			// chose not to save it.
			if (!String.IsNullOrEmpty(m_password))
			{
				dlg.Password = m_password;
			}
			// Dispatcher.Invoke waits for this modal dialog, so HandleSessionExpired blocks until
			// the user answers.
			bool? repeatdlg = dlg.ShowDialog();
			m_loginSuccess = false;
			if (repeatdlg == true)
			{
				Common.Data.XML.Manager xmlMngr = new Common.Data.XML.Manager();
				string strErrorCode = "";
				m_loginSuccess = VelneZa.User.Login.Login(dlg.UserName, dlg.Password, out strErrorCode, out xmlMngr);
			}
		}
		private delegate void DelegateToinvoke();
	}
}
