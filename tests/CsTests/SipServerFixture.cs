using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace CsTests
{
    /// <summary>
    /// Builds and starts the stand-in server stubs/SipServer on a free port and writes config.ini
    /// beside the tests (the TCP transport), as tests/VbTests/041_VelneZa/SipServerFixture.vb does
    /// for the VB tests. One server serves every test of the collection; it is stopped at the end.
    /// </summary>
    public class SipServerFixture : IDisposable
    {
        public readonly int Port;
        public readonly string ConfigPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config.ini");
        private readonly Process server;

        public SipServerFixture()
        {
            string root = AppDomain.CurrentDomain.BaseDirectory;
            while (!Directory.Exists(Path.Combine(root, "stubs", "SipServer")))
                root = Path.GetDirectoryName(root.TrimEnd('/'));
            string project = Path.Combine(root, "stubs", "SipServer");
            Run("dotnet", "build \"" + project + "\" -nologo -v q", false).WaitForExit();
            server = Run("dotnet", "\"" + Path.Combine(project, "bin", "Debug", "net10.0", "SipServer.dll") + "\" --port 0", true);
            string line = server.StandardOutput.ReadLine();
            while (line != null && !line.Contains("listening on"))
                line = server.StandardOutput.ReadLine();
            Assert.NotNull(line);
            // Drained on a thread of its own, so no pool thread is held for the whole run.
            new System.Threading.Thread(() => server.StandardOutput.ReadToEnd()) { IsBackground = true }.Start();
            Port = int.Parse(line.Split(':')[1].Split(' ')[0]);
            File.WriteAllText(ConfigPath, string.Join("\n", "[Format]", "Version=2", "", "[Server]", "Host=127.0.0.1",
                "Port=" + Port, "2ndServerPort=" + (Port + 1), "gototestserver=1", "gotolocalsvrobjhatl=1", ""));
        }

        /// <summary>Connects through config.ini and logs in as the demo user.</summary>
        public void LogIn()
        {
            string msg = "";
            Assert.True(VelneZa.SimpleInterface.InitServer(ref msg), msg);
            Assert.True(VelneZa.User.Login.Login("demo", "demo", out string err, out Common.Data.XML.Manager xml), err);
        }

        private static Process Run(string exe, string args, bool readOutput)
        {
            return Process.Start(new ProcessStartInfo(exe, args) { UseShellExecute = false, RedirectStandardOutput = readOutput });
        }

        public void Dispose()
        {
            server.Kill();
            server.WaitForExit();
            File.Delete(ConfigPath);
        }
    }

    [CollectionDefinition("SipServer")]
    public class SipServerCollection : ICollectionFixture<SipServerFixture>
    {
    }
}
