using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace NorlaTix.Tests
{
    /// <summary>
    /// Test helper: starts the repository's SQL Server stand-in (stubs/SqlServer, run by the
    /// machine's dotnet) on a free local port with an empty data folder and the schema in
    /// database/, and stops it at the end.
    /// </summary>
    public sealed class SqlServerStandIn : IDisposable
    {
        private Process _process;
        private readonly string _data = Path.Combine(Path.GetTempPath(), "sqlstandin-" + Guid.NewGuid().ToString("N"));

        public int Port { get; private set; }

        public SqlServerStandIn()
        {
            string root = FindRepositoryRoot();
            string dll = Path.Combine(root, "stubs", "SqlServer", "bin", "Debug", "net10.0", "SqlServer.dll");
            if (!File.Exists(dll))
                Run("dotnet", "build \"" + Path.Combine(root, "stubs", "SqlServer", "SqlServer.csproj") + "\"");

            Directory.CreateDirectory(_data);

            // The stand-in says on its output when it listens: a port that another test's stand-in took between the
            // probe and the start makes it stop, and another free port is tried, so that no test talks to another's server.
            for (int attempt = 1; attempt <= 5; attempt++)
            {
                var socket = new TcpListener(IPAddress.Loopback, 0);
                socket.Start();
                Port = ((IPEndPoint)socket.LocalEndpoint).Port;
                socket.Stop();

                var listening = new ManualResetEvent(false);
                _process = Process.Start(new ProcessStartInfo("dotnet", string.Format("\"{0}\" --port {1} --data \"{2}\" --init \"{3}\"", dll, Port, _data, Path.Combine(root, "database")))
                {
                    UseShellExecute = false,
                    RedirectStandardOutput = true,
                    RedirectStandardError = true
                });
                _process.OutputDataReceived += (s, e) => { if (e.Data != null && e.Data.Contains("listening on")) listening.Set(); };
                _process.ErrorDataReceived += (s, e) => { };
                _process.BeginOutputReadLine();
                _process.BeginErrorReadLine();

                DateTime limit = DateTime.Now.AddSeconds(60);
                while (!listening.WaitOne(200))
                {
                    if (_process.HasExited) break;
                    if (DateTime.Now > limit) throw new Exception("The SQL Server stand-in did not start.");
                }
                if (listening.WaitOne(0)) return;
            }
            throw new Exception("The SQL Server stand-in did not start.");
        }

        public string ConnectionString(string database)
        {
            return string.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=StandIn#1;", Port, database);
        }

        private static string FindRepositoryRoot()
        {
            var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (dir != null && !File.Exists(Path.Combine(dir.FullName, "LORVAVEX.sln")))
                dir = dir.Parent;
            return dir?.FullName ?? throw new Exception("Repository root not found.");
        }

        private static void Run(string file, string arguments)
        {
            using (var process = Process.Start(new ProcessStartInfo(file, arguments) { UseShellExecute = false }))
                process.WaitForExit();
        }

        public void Dispose()
        {
            try { if (!_process.HasExited) _process.Kill(); } catch { }
            try { Directory.Delete(_data, true); } catch { }
        }
    }
}
