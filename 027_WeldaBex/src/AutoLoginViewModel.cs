/*
 * Backs the auto-login window: the constructor picks a logo image, and FirstServerConnect reports
 * whether the server answered a downtime request.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using INavOptions;
using InavBasics;

namespace WeldaBex
{
    public class AutoLoginViewModel : INotifyPropertyChanged
	{
		private const string DEFAULT_LOGO_FILE = "LogoDefault.png";
		/// <summary>
		/// The setter raises no PropertyChanged, so the logo has to be set before the view binds;
		/// InitLogo does this in the constructor.
		/// </summary>
		public ImageSource NetworkLogo { get; set; }

		public AutoLoginViewModel()
		{
			InitLogo();
		}

		/// <summary>
		/// Returns true only when the request is sent and its DownTimes list can be read; any
		/// exception yields false.
		/// </summary>
		public bool FirstServerConnect(ref string errMsg)
		{
			try
			{
				var downTimeRequest = NetworkComm.GetDownTimeRequest.Send(out errMsg);
				int i = downTimeRequest.DownTimes.Count;
				return true;
			}
			catch (Exception ei)
			{
				string smsg = ei.Message;
				return false;
			}
		}

		/// <summary>
		/// Prefers the network logo file, then the default logo in the application root; if neither
		/// exists or loading fails, NetworkLogo stays null.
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
