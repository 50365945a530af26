using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using NorlaTix.Tests;
using Xunit;

// Windows Forms under Mono keeps one toolkit thread, and the library keeps its configuration and user in GLOBAL:
// the tests run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace AuditaNetWinForms.Tests
{
    /// <summary>
    /// A program folder whose Lorvavex.config names the SQL Server stand-in's System, Pass and Estuder databases
    /// (first user admin/admin), as the eBook host's folder holds it.
    /// </summary>
    public sealed class Program : IDisposable
    {
        public SqlServerStandIn Sql { get; } = new SqlServerStandIn();
        public string Folder { get; } = Path.Combine(Path.GetTempPath(), "auditawf-" + Guid.NewGuid().ToString("N"));

        public Program()
        {
            Directory.CreateDirectory(Folder);
            string server = "127.0.0.1," + Sql.Port;
            var config = new CLS_Config99("Lorvavex", Folder)
            {
                Server = server, Username = "sa", Password = "StandIn#1", DbSystem = "System",
                ServerPassword = server, UsernamePassword = "sa", PasswordPassword = "StandIn#1", DbPass = "Pass",
                ServerEstuder = server, UsernameEstuder = "sa", PasswordEstuder = "StandIn#1", DbEstuder = "Estuder",
                ProjectCode = "1", ProjectName = "Demo"
            };
            config.LoadXMLSchema();
            config.Save();
        }

        public void Dispose()
        {
            Sql.Dispose();
            try { Directory.Delete(Folder, true); } catch { }
        }
    }

    /// <summary>
    /// The eBook buttons of type WFORM: the host loads this library and calls
    /// WinForms.Classes.CLS_Execute.ExecuteOption(id, "user password option [parameters]", folder), which reads the
    /// folder's Lorvavex.config, signs the user in and opens the option's form.
    /// </summary>
    public class ExecuteOptionTests : IClassFixture<Program>
    {
        private readonly Program program;

        public ExecuteOptionTests(Program program)
        {
            this.program = program;
            GLOBAL.CONFIG = null;
            GLOBAL.gUsuario = null;
        }

        /// <summary>Runs the option, closing every window it opens; returns its result and the windows seen.</summary>
        private (object Result, List<string> Windows) Run(string args)
        {
            var seen = new List<string>();
            var closer = new Timer { Interval = 200 };
            closer.Tick += (s, e) =>
            {
                foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
                {
                    if (!seen.Contains(form.Name)) seen.Add(form.Name);
                    form.Close();
                }
            };
            closer.Start();
            try
            {
                return (new LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.Classes.CLS_Execute().ExecuteOption("1", args, program.Folder), seen);
            }
            finally
            {
                closer.Stop();
                closer.Dispose();
            }
        }

        [Fact]
        public void IssuedReceivedViewersOption_OpensItsForm()
        {
            var (result, windows) = Run("admin admin ANDE 2023");

            Assert.Equal(1, result);
            Assert.Equal(new[] { "xANC130010" }, windows);
        }

        [Fact]
        public void SatViewersOption_WithTheYearPlaceholderAndThreeValues_OpensTheViewer()
        {
            // The viewer finds the WebView2 runtime among the current user's installed programs (else it downloads it).
            const string runtime = @"SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\WebView2Pruebas";
            using (var key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(runtime))
                key.SetValue("DisplayName", "Microsoft Edge WebView2 Runtime");
            try
            {
                var (result, windows) = Run("admin admin ANDF Otros | &EJERCICIO | Emitidas |");

                Assert.Equal(1, result);
                Assert.Equal(new[] { "xANC140010" }, windows);
            }
            finally
            {
                Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(runtime);
            }
        }

        [Fact]
        public void WrongPassword_IsRefusedAndOpensNothing()
        {
            var (result, windows) = Run("admin wrong ANDE 2023");

            Assert.Equal(0, result);
            Assert.Empty(windows);
            Assert.Null(GLOBAL.gUsuario);
        }
    }
}
