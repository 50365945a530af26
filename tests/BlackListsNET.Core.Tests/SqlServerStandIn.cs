using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace BlackListsNET.Core.Tests
{
    /// <summary>
    /// Test helper: starts the repository's SQL Server stand-in (stubs/SqlServer, run by the
    /// machine's dotnet) on a free local port with an empty data folder and the schema in
    /// database/, and stops it at the end.
    /// </summary>
    public sealed class SqlServerStandIn : IDisposable
    {
        private readonly Process _process;
        private readonly string _data = Path.Combine(Path.GetTempPath(), "sqlstandin-" + Guid.NewGuid().ToString("N"));

        public int Port { get; }

        public SqlServerStandIn()
        {
            string root = FindRepositoryRoot();
            string dll = Path.Combine(root, "stubs", "SqlServer", "bin", "Debug", "net10.0", "SqlServer.dll");
            if (!File.Exists(dll))
                Run("dotnet", "build \"" + Path.Combine(root, "stubs", "SqlServer", "SqlServer.csproj") + "\"");

            var socket = new TcpListener(IPAddress.Loopback, 0);
            socket.Start();
            Port = ((IPEndPoint)socket.LocalEndpoint).Port;
            socket.Stop();
            Directory.CreateDirectory(_data);

            _process = Process.Start(new ProcessStartInfo("dotnet", string.Format("\"{0}\" --port {1} --data \"{2}\" --init \"{3}\"", dll, Port, _data, Path.Combine(root, "database")))
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true
            });
            _process.OutputDataReceived += (s, e) => { };
            _process.ErrorDataReceived += (s, e) => { };
            _process.BeginOutputReadLine();
            _process.BeginErrorReadLine();

            DateTime limit = DateTime.Now.AddSeconds(60);
            while (true)
            {
                try
                {
                    using (var client = new TcpClient())
                    {
                        client.Connect(IPAddress.Loopback, Port);
                        break;
                    }
                }
                catch (SocketException)
                {
                    if (_process.HasExited || DateTime.Now > limit)
                        throw new Exception("The SQL Server stand-in did not start.");
                    Thread.Sleep(200);
                }
            }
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
