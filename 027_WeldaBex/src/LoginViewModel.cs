/*
 * Holds the state behind the manual login dialog: news entries shown to the user, the stored
 * credentials, and the logo and version texts. The constructor fills the news with any
 * authentication error, loads the saved credentials and selects one. Each selection is pushed
 * straight into the dialog's PasswordBox. FirstServerConnect later adds maintenance downtimes to
 * the same news list.
 */
using System;
using INavOptions;
using WeldaBex.ViewModels;
using System.Collections.Generic;
using System.Windows.Controls;
using System.ComponentModel;
using System.Windows.Media;
using InavBasics;
using System.IO;
using System.Windows.Media.Imaging;
using VelneZa;
using NetworkComm;
using BusinessLogic;

namespace WeldaBex
{
	public class LoginViewModel : INotifyPropertyChanged
	{
		private PasswordBox m_passwordBox;
		private string m_UserName;
		private Credential m_SelectedCredential;
		private const string DEFAULT_LOGO_FILE = "LogoDefault.png";

		/// <summary>
		/// m_passwordBox must be stored before InitSavedCredentials runs, because setting
		/// SelectedCredential writes into it.
		/// </summary>
		public LoginViewModel(PasswordBox passwordBox, string AuthErrorMsg)
		{
			InitLogo();
			m_passwordBox = passwordBox;
			InitNews(AuthErrorMsg);
			InitSavedCredentials();
		}

		/// <summary>
		/// Replaces the news list, so it must run before FirstServerConnect appends to it; a null
		/// or empty message leaves the list empty.
		/// </summary>
		public void InitNews(string sErrMsg)
		{
			News = new List<NewsBase>();
			if (!string.IsNullOrEmpty(sErrMsg))
			{
				News.Add(new News() { Info = sErrMsg });
			}
			OnPropertyChanged("News");
		}

		public bool FirstServerConnect(ref string errMsg)
		{
			// errMsg is cleared first; on success one MaintenanceInfo entry is added per downtime,
			// and News is announced whether or not the request failed.
			errMsg = "";
			bool bRet = false;

			try
			{
				var downTimeRequest = NetworkComm.GetDownTimeRequest.Send(out errMsg);
				foreach (ServerDownTime eDownTime in downTimeRequest.DownTimes)
                {
					News.Add(new MaintenanceInfo(eDownTime));
				}
				bRet = true;
			}
			catch (Exception ei)
			{
				string smsg = ei.Message;
				bRet = false;
			}
			OnPropertyChanged("News");
			return bRet;
		}

		public void InitSavedCredentials()
		{
			SavePassword = INavOptions.ExtendedInterface.Default.SvePw;
			AutoLogin = false;
			CredentialStore credstore = new CredentialStore();
			credstore.Open();
			CredentialStore.Credential lastCredential = null;
			// credentials holds every stored entry; lastCredential is the one marked as last used
			// and is matched with Equals below.
			var credentials = credstore.GetCredentials(out lastCredential);
			credstore.Close();
			SavedCredentials = new List<ViewModels.Credential>();
			foreach (CredentialStore.Credential cred in credentials)
			{
				WeldaBex.ViewModels.Credential vmCred = new Credential()
				{
					UserName = cred.UserName,
					Password = cred.Password
				};
				SavedCredentials.Add(vmCred);
				if (cred.Equals(lastCredential))
				{
					SelectedCredential = vmCred;
				}
			}
			// Example: with three saved entries and the second matching the last used one, the
			// second is selected; with no match the first is; with none stored, the selection and
			// the password stay empty.
			if (SelectedCredential == null && SavedCredentials.Count > 0)
			{
				SelectedCredential = SavedCredentials[0];
			}
			// Overrides the option read at the start: SavePassword is ticked whenever a saved
			// credential was selected.
			SavePassword = SelectedCredential != null;
			AutoLogin = false;
		}

		public string UserName
		{
			get
			{
				return m_UserName;
			}
			set
			{
				m_UserName = value;
				// Typing a name that differs from the selected credential drops the selection,
				// which also clears the password box.
				if (SelectedCredential != null && !m_UserName.Equals(SelectedCredential.UserName))
				{
					SelectedCredential = null;
				}
			}
		}
		public string LoginResultText { get; set; }

		public List<NewsBase> News { get; set; }

		public List<Credential> SavedCredentials { get; set; }

		public Credential SelectedCredential
		{
			get
			{
				return m_SelectedCredential;
			}
			set
			{
				m_SelectedCredential = value;
				if (m_SelectedCredential != null)
				{
					// This is what fills in the password when a saved user is picked from the
					// list.
					m_passwordBox.Password = value.Password;
				}
				else
				{
					m_passwordBox.Password = "";
				}
			}
		}

		public bool SavePassword { get; set; }

		public bool AutoLogin { get; set; }

		public string Version
		{
			get
			{
				return WeldaBexApp.GetVersionString();
			}
		}

		public string LoginWarnings
		{
			get
			{
				return WeldaBexApp.GetWarnings();
			}
		}

		public string InavProgramTitle
		{
			get
			{
				return WeldaBexApp.InavProgramTitle;
			}
		}

		public string HostNameAndPort
		{
			get
			{
				return string.Format("Host: {0}", VelneZa.SimpleInterface._HostNamePort);
			}

		}

		public string AttentionText
        {
			get
			{
				return "";
			}
		}

		/// <summary>
		/// The LoginResultText setter raises no notification; this method is how the text is
		/// updated so that the view refreshes.
		/// </summary>
		public void SetLoginResultText(string strTxt)
		{
			LoginResultText = strTxt;
			OnPropertyChanged("LoginResultText");
		}

		public ImageSource NetworkLogo { get; set; }

		/// <summary>
		/// Uses the same order as the auto-login window: the network logo, then the default logo,
		/// else none; errors are swallowed.
		/// </summary>
		public void InitLogo()
		{
			try
			{
				var networkLogoPath = VelneZa.SipNetworkLogo.Instance.NetworkLogoFilePath;
				var defaultLogoPath = string.Format("{0}\\{1}", ModHelpFunctions.GetApplicationRootPath(), DEFAULT_LOGO_FILE);

				if (File.Exists(networkLogoPath))
				{
					LoadNetworkLogo(new Uri(networkLogoPath));
				}
				else if (File.Exists(defaultLogoPath))
				{
					LoadNetworkLogo(new Uri(defaultLogoPath));
				}
			}
			catch (Exception ex)
			{ string sErrMsg = ex.Message;
			}
		}

		public void LoadNetworkLogo(Uri uri)
        {
			this.NetworkLogo = new BitmapImage(uri).CloneCurrentValue();
		}

		public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string name = null)
        {
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(name));
            }
        }
    }
}
