/*
 * Starts the application and performs the login. Main allows one instance per session through a
 * named mutex, connects to the server and initialises user options. It then tries the
 * stored-credential auto-login and falls back to the manual login dialog, with any error shown as
 * news. Login checks the credentials with the server and, only on success, loads options and
 * shared lookup data, installs the session-expiry handler, saves the credentials, closes the login
 * windows and starts the download area. Every exit through Main except the already-running case
 * ends in Close, which kills the process.
 */
using System;
using System.Collections.Generic;
using System.Deployment.Application;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows;
using System.Windows.Threading;
using BusinessLogic;
using INavOptions;
using LngSelect.My;
using DownloadArea;
using VelneZa;
using VelneZa.Processes;
using VelneZa.Projects;
using VelneZa.Tasks;
using VelneZa.Tasks.Research;
using System.Windows.Controls;
using System.ComponentModel;

namespace WeldaBex
{
    using Point = System.Windows.Point;

    public class WeldaBexApp : Application
    {
		/// <summary>
		/// Set by Main so that Login and TestLogin can close whichever login window is open.
		/// </summary>
		public static LoginDialog LoginDialog;
		public static AutoLogin AutoLoginDialog;
		private static StringBuilder _warnings = new StringBuilder();
		private static string m_publicIP = "";
		/// <summary>
		/// One-shot timer that triggers the update check once, about a second after login.
		/// </summary>
		private static DispatcherTimer _lookupTimer;



		public static void GetPublicIP()
		{
			//	Get public IP from SipServer then alternative from whatismyipaddress.com
			try
			{
				// The server is asked first; only when it cannot supply the address is the
				// external lookup used, with its newline removed. Any failure leaves m_publicIP
				// unchanged.
				if (!VelneZa.SimpleInterface.GetClientIpAddress(ref m_publicIP))
				{
                    var externalIP = (new WebClient()).DownloadString("https://ipv4bot.whatismyipaddress.com/");
                    m_publicIP = externalIP.Replace("\n", "");
                }
			}
			catch(Exception ex)
			{
				string msg = ex.Message;
			}
		}

		[STAThread]
		public static void Main()
		{
			using (Mutex mutex = new Mutex(true, "Local\\{8F6F0AC4-B9A1-45fd-A8CF-72F04E6BDE8F}"))
			{
				WeldaBexApp inavapp = new WeldaBexApp();
				bool alreadyRunning = false;
				try
				{
					// WaitOne(0) tests ownership without blocking; false means another process
					// holds the mutex.
					alreadyRunning = !mutex.WaitOne(0);
					if (alreadyRunning)
					{
						MessageBox.Show("Invention Navigator is already running!", System.Windows.Forms.Application.ProductName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
						return;
					}

					/* Connect to SipServer - check user's credentials if connection successful*/
					string AuthErrorMsg = "";
					bool bConnected = InitServer(out AuthErrorMsg);

					/* Init user options */
					INavOptions.ExtendedInterface.Default.InitOptionsDB();
					INavOptions.WindowPositionManager.Create();
					// Declared as bool? because ShowDialog can return null; only true counts as a
					// completed auto-login.
					bool? isAutoLogin = false;
					LoginDialog = new LoginDialog(AuthErrorMsg);
					if (bConnected)
					{
						// Auto-login is tried only after a successful server connection, and only
						// when the user enabled it permanently or for this one start.
						if (InavUserIni.Instance.AutoLogin || InavUserIni.Instance.OneTimeAutoLogin)
						{
							AutoLoginDialog = new AutoLogin();
							isAutoLogin = AutoLoginDialog.ShowDialog();
							// The auto-login error replaces the connection error, so the manual
							// dialog shows why the automatic attempt failed.
							if (isAutoLogin != true)
							{ AuthErrorMsg = AutoLoginDialog.m_ErrMsg; };
						}
					}

					if (isAutoLogin != true)
					{
						LoginDialog.SetNews(AuthErrorMsg);
						LoginDialog.ShowDialog();
					}

                    // Create Temporary directory
                    var tempDir = new TempDirectory();
                    tempDir.CreateDirectory();

					inavapp.Run();
				}
				catch (Exception ex)
				{
					MessageBox.Show("Invention Navigator could not be started:" + Environment.NewLine + ex.Message, System.Windows.Forms.Application.ProductName, MessageBoxButton.OK, MessageBoxImage.Error);
				}
				finally
				{
					// Only the instance that owns the mutex releases it; the Close that follows
					// kills the process, so nothing runs after this point.
					if (!alreadyRunning)
					{
						mutex.ReleaseMutex();
						Close();
					}
				}
			}
		}

		private static void LookupTimer_Tick(object sender, EventArgs e)
		{
			// Stopping on the first tick makes the update check run only once.
			_lookupTimer.Stop();
			FormMainOverView.Check4Update(true);
		}


		/// <summary>
		/// Close the program
		/// </summary>
		public static void Close()
		{
			try
			{
				// Kill ends the process at once, without a normal shutdown.
				System.Diagnostics.Process.GetCurrentProcess().Kill();
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message + " Please kill process.");
			}
		}

		private static bool InitServer(out string AuthErrorMsg)
		{
			AuthErrorMsg = "";
			return VelneZa.SimpleInterface.InitServer(ref AuthErrorMsg); ;
		}

		public static string GetVersionString()
		{
			StringBuilder sb = new StringBuilder();
			string wsUpdateErr = "";
			try
			{
				if (ApplicationDeployment.IsNetworkDeployed)
				{
					return ApplicationDeployment.CurrentDeployment.CurrentVersion.ToString();
				}
			}
			catch (Exception wsEx)
			{
				wsUpdateErr = wsEx.Message;
			}
			sb.Append(Assembly.GetExecutingAssembly().GetName().Version.ToString());
			if (wsUpdateErr.Length > 0)
			{
				sb.AppendFormat(" {0}", wsUpdateErr);
			}

			return sb.ToString();
		}

		/// <summary>
		/// Additional warnings during startup (shown on the login page)
		/// </summary>
		public static String GetWarnings()
		{
			return _warnings.ToString();
		}



		public static String InavProgramTitle
		{
			get
			{
				string programName = System.IO.Path.GetFileNameWithoutExtension(System.Environment.GetCommandLineArgs()[0]);
				return String.Format("{0} - {1}", programName, GetVersionString());
			}
		}

		public static void TestLogin()
		{
			// Runs the post-login steps without checking any credentials: it starts the update
			// timer, closes the login windows, starts the download area and ends with Close.
			try
			{
				_lookupTimer = new DispatcherTimer();
				_lookupTimer.Tick += LookupTimer_Tick;
				_lookupTimer.Interval = new TimeSpan(0, 0, 1);
				_lookupTimer.Start();

				var downloadAreaMngr = new DownloadAreaMngr();
				if (LoginDialog != null)
				{
					LoginDialog.Close();
				}

				if (AutoLoginDialog != null)
				{
					AutoLoginDialog.Close();
				}

                downloadAreaMngr.Startup();
				Close();
			}
			catch
			{
				throw;
			}
		}

		public static void Login(string username, string password, bool savePassword, bool autoLogin)
		{
			string strErrorCode = null;
			Common.Data.XML.Manager xmlMngr = null;

			if (VelneZa.User.Login.Login(username, password, out strErrorCode, out xmlMngr))
			{
				// Everything below runs only when the server accepts the credentials. On a refusal
				// this method changes nothing and throws the server's message for the dialog.
				_lookupTimer = new DispatcherTimer();
				_lookupTimer.Tick += LookupTimer_Tick;
				_lookupTimer.Interval = new TimeSpan(0, 0, 1);
				_lookupTimer.Start();

				/* Test Image Server Connection */
				VelneZa.SimpleInterface.TestImageServer();

				/* load user options */
				if (xmlMngr.SetTable("UserOptionList"))
				{
					// The server's UserOptionList table is used when SetTable finds it, else
					// default options are created for the user's id; network options below follow
					// the same rule.
					ServerUserOptions.CreateOptions(VelneZa.User.Login.ActiveUser.Id, xmlMngr, "UserOptionList");
				}
				else
				{
					ServerUserOptions.CreateOptions(VelneZa.User.Login.ActiveUser.Id);
				}

				/* load network options */
				if (xmlMngr.SetTable("NetworkOptionList"))
				{
					ServerNetworkOptions.CreateOptions(VelneZa.User.Login.ActiveUser.Id, xmlMngr, "NetworkOptionList");
				}
				else
				{
					ServerNetworkOptions.CreateOptions(VelneZa.User.Login.ActiveUser.Id);
				}

				// Must come after the options are created, because the default segment can fall
				// back to ServerUserOptions.
				InitSharedObjects(xmlMngr);

				var downloadAreaMngr = new DownloadAreaMngr();

				// The expiry handler gets the password only when it may be saved, so only then is
				// the re-login dialog prefilled.
				if (savePassword)
                {
					SessionExpiredException.SessionExpiredHandler = new SessionExpiredHandler(username, password) { dlg = new SessionExpiredDialog() };
				}
                else
                {
					SessionExpiredException.SessionExpiredHandler = new SessionExpiredHandler(username, null) { dlg = new SessionExpiredDialog() };
				}

				VelneZa.User.Login.ActiveUser.License.Add(VelneZa.User.License.LicenseType.SupportCenterPr);

				// Save credentials
				CredentialStore cs = new CredentialStore();
				if (savePassword)
				{
					cs.SetLoginUsrNmePw(username, password);
					INavOptions.ExtendedInterface.Default.SvePw = savePassword;
					// A one-time auto-login leaves the permanent AutoLogin setting untouched, and
					// the one-time flag is cleared after any saved login so that it applies to a
					// single start.
					if(!InavUserIni.Instance.OneTimeAutoLogin)
						InavUserIni.Instance.AutoLogin = autoLogin;
					InavUserIni.Instance.OneTimeAutoLogin = false;
				}
				else
				{
					INavOptions.ExtendedInterface.Default.SvePw = false;
					// When the password is not saved, the user name is still stored, with an empty
					// password.
					cs.SetLoginUsrNmePw(username, "");
				}
				/* close dialog */
				if (LoginDialog != null)
					LoginDialog.Close();
				if(AutoLoginDialog != null)
					AutoLoginDialog.Close();
				downloadAreaMngr.Startup();
				Close();
			}
			else
				throw new Exception(strErrorCode);
		}

		private static void InitSharedObjects(Common.Data.XML.Manager x)
		{
			// default segment
			if (x.SetTable("DefaultSegment"))
			{
				string resXml = "";
				VelneZa.SegmentModel.DefaultSegment = GetDefaultSgt(x, ref resXml);
				VelneZa.SegmentModel.DefaultSegmentResult = resXml;
			}
			else
			{
				// Without a DefaultSegment table, a positive DefaultPublicSegment option is looked
				// up in the segment list; zero or less leaves the default segment unset.
				if (ServerUserOptions.UserOptions.DefaultPublicSegment > 0)
				{
					VelneZa.SegmentModel.DefaultSegment = GetDefaultSgt(ServerUserOptions.UserOptions.DefaultPublicSegment);
				}
			}

			VelneZa.SipNetworkLogo.Instance.InitFromXml(x);

			// Project Sgt
			ProjectManager.InitOnLogin(x);

			// Task Sgt
			TaskStatusManager.InitOnLogin(x);
			TaskManager.InitOnLogin(x);

			// Process States
			ProcessManager.InitOnLogin(x);

			// History
			VelneZa.History.Manager.InitOnLogin(x);

			// Research Tasks
			ResearchTaskManager.InitOnLogin(x);

			// NetworkGroups
			VelneZa.NetworkGroups.Manager.InitOnLogin(x);

			// AdditionalFields
			VelneZa.InAdditionalField.DefaultList = InAdditionalField.CreateFieldList(x);
		}

		private static SegmentModel GetDefaultSgt(Common.Data.XML.Manager x, ref string resXml)
		{
			SegmentModel defaultSgt = null;

			if (x.SetTable("DefaultSegment"))
			{
				// Only the first row is read; with no row, the result stays null and resXml is
				// left unchanged.
				if (x.Next())
				{
					// Any nonzero isMemberBased value marks the segment as member-based.
					bool isMemberBased = x.get_ValNum("isMemberBased") != 0;
					defaultSgt = new SegmentModel(x.get_ValNum("id"), 0, 0, 0, isMemberBased, false);
					defaultSgt.Name = x.get_ValStr("txt");
					resXml = x.get_ValStr("result");
				}
			}
			return defaultSgt;
		}

		private static SegmentModel GetDefaultSgt(long sgtId)
		{
			Dictionary<long, SegmentModel> segements = SegmentSelection.GetSegmentList(sgtId, true);
			// Returns null when the list does not contain the requested id.
			if (segements.ContainsKey(sgtId))
				return segements[sgtId];
			return null;
		}
	}

}
