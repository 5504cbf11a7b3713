using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using INavOptions;
using VelneZa;
using Xunit;

namespace CsTests.WeldaBexTests
{
    /// <summary>
    /// The non-WPF steps of WeldaBexApp.Main and WeldaBexApp.Login, in their order, against the
    /// running stand-in server. WeldaBexApp, the dialogs and their view models hold WPF types and
    /// cannot load under Mono; their own checks (single instance, refusal shown, one-time
    /// auto-login cleared) are not reached here.
    /// </summary>
    [Collection("SipServer")]
    public class StartSequenceTests
    {
        static StartSequenceTests()
        {
            string folder = Path.Combine(Path.GetTempPath(), "weldabex_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", folder);
        }

        private readonly SipServerFixture fx;

        public StartSequenceTests(SipServerFixture fx)
        {
            this.fx = fx;
        }

        [Fact]
        public void StartConnectsLogsInAndLoadsTheSharedObjects()
        {
            string msg = "";
            Assert.True(VelneZa.SimpleInterface.InitServer(ref msg), msg);
            INavOptions.ExtendedInterface.Default.InitOptionsDB();
            WindowPositionManager.Create();

            // The login window's position (LoginDialog.SavePosition / Window_Loaded).
            RentaRia.WindowPosition.Instance.Save("FormLogin", new System.Drawing.Rectangle(40, 30, 300, 200), false);
            var rect = new System.Drawing.Rectangle();
            bool collapsed = true;
            RentaRia.WindowPosition.Instance.LoadStartRect("FormLogin", ref rect, ref collapsed);
            Assert.Equal(new System.Drawing.Point(40, 30), rect.Location);

            Assert.True(VelneZa.User.Login.Login("demo", "demo", out string err, out Common.Data.XML.Manager x), err);
            Assert.True(x.SetTable("UserOptionList"));
            ServerUserOptions.CreateOptions(VelneZa.User.Login.ActiveUser.Id, x, "UserOptionList");
            Assert.True(x.SetTable("NetworkOptionList"));
            ServerNetworkOptions.CreateOptions(VelneZa.User.Login.ActiveUser.Id, x, "NetworkOptionList");
            SipNetworkLogo.Instance.InitFromXml(x);
            VelneZa.Projects.ProjectManager.InitOnLogin(x);
            VelneZa.Tasks.TaskStatusManager.InitOnLogin(x);
            VelneZa.Tasks.TaskManager.InitOnLogin(x);
            VelneZa.Processes.ProcessManager.InitOnLogin(x);
            VelneZa.History.Manager.InitOnLogin(x);
            VelneZa.Tasks.Research.ResearchTaskManager.InitOnLogin(x);
            VelneZa.NetworkGroups.Manager.InitOnLogin(x);
            InAdditionalField.DefaultList = InAdditionalField.CreateFieldList(x);
            Assert.Equal("Relevance", Assert.Single(InAdditionalField.DefaultList.Values).Name);
            Assert.NotEmpty(VelneZa.NetworkGroups.Manager.GetAllUsers());

            // Saved credentials, as the login dialog lists them on the next start.
            new CredentialStore().SetLoginUsrNmePw("demo", "demo");
            var store = new CredentialStore();
            store.Open();
            var saved = store.GetCredentials(out CredentialStore.Credential last);
            store.Close();
            Assert.Equal("demo", last.UserName);
            Assert.Contains(saved, c => c.UserName == "demo" && c.Password == "demo");

            // The session handler's re-login on the same connection.
            Assert.True(VelneZa.User.Login.Login("demo", "demo", out err, out x), err);
        }

        /// <summary>
        /// The login window's connection test (LoginDialog.OnThread, LoginViewModel.FirstServerConnect)
        /// with the server down: the fallback port fails too and the default port is set again. Once
        /// the server is back, the next test and the login go through on config.ini's TCP transport.
        /// </summary>
        [Fact]
        public void AfterAFailedConnectionTestTheLoginGoesThroughOnTcp()
        {
            string config = File.ReadAllText(fx.ConfigPath);
            int port = FreePort();
            File.WriteAllText(fx.ConfigPath, string.Join("\n", "[Format]", "Version=2", "", "[Server]", "Host=127.0.0.1",
                "Port=" + port, "2ndServerPort=" + FreePort(), "gototestserver=1", "gotolocalsvrobjhatl=1", ""));
            Process server = null;
            try
            {
                string msg = "";
                Assert.True(VelneZa.SimpleInterface.InitServer(ref msg), msg);
                Assert.False(ConnectionTest());
                VelneZa.SimpleInterface.SetFallbackPort();
                Assert.False(ConnectionTest());
                VelneZa.SimpleInterface.SetDefaultPort();
                Assert.IsType<VelneZa.MessageCompClient.TcpMessageComp>(VelneZa.SimpleInterface.GetMessageCompObject());

                string root = AppDomain.CurrentDomain.BaseDirectory;
                while (!Directory.Exists(Path.Combine(root, "stubs", "SipServer")))
                    root = Path.GetDirectoryName(root.TrimEnd('/'));
                server = Process.Start(new ProcessStartInfo("dotnet", "\"" + Path.Combine(root, "stubs", "SipServer", "bin", "Debug", "net10.0", "SipServer.dll")
                    + "\" --port " + port) { UseShellExecute = false, RedirectStandardOutput = true });
                string line = server.StandardOutput.ReadLine();
                while (line != null && !line.Contains("listening on"))
                    line = server.StandardOutput.ReadLine();

                Assert.True(ConnectionTest());
                Assert.True(VelneZa.User.Login.Login("demo", "demo", out string err, out Common.Data.XML.Manager x), err);
            }
            finally
            {
                if (server != null)
                {
                    server.Kill();
                    server.WaitForExit();
                }
                File.WriteAllText(fx.ConfigPath, config);
            }
        }

        /// <summary>LoginViewModel.FirstServerConnect without its news list (the view model holds WPF types).</summary>
        private static bool ConnectionTest()
        {
            try
            {
                return NetworkComm.GetDownTimeRequest.Send(out string err).DownTimes != null;
            }
            catch (Exception)
            {
                return false;
            }
        }

        private static int FreePort()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }
    }
}
