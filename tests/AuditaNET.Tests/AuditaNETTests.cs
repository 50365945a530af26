using NorlaTix.Tests;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using AuditaNET.Classes;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace AuditaNET.Tests
{
    /// <summary>
    /// The SQL Server stand-in with the project's databases and AuditaNET's configuration file (Lorvavex.config)
    /// pointing at it, in the folder the program is started from. The licence checks stay in force: the tests
    /// start behind them (the sign-in of the administrator, options that ask no licence).
    /// </summary>
    public sealed class ProgramDatabase : IDisposable
    {
        public SqlServerStandIn Server { get; } = new SqlServerStandIn();
        public string Folder { get; } = Path.Combine(Path.GetTempPath(), "auditanet-" + Guid.NewGuid().ToString("N"));

        public ProgramDatabase()
        {
            Directory.CreateDirectory(Folder);
            var config = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Lorvavex", Folder);
            config.Server = config.ServerPassword = config.ServerEstuder = "127.0.0.1," + Server.Port;
            config.Username = config.UsernamePassword = config.UsernameEstuder = "sa";
            config.Password = config.PasswordPassword = config.PasswordEstuder = "StandIn#1";
            config.DbSystem = "System";
            config.DbPass = "Pass";
            config.DbEstuder = "Estuder";
            config.ProjectCode = "1";
            config.ProjectName = "Demo";
            config.LoadXMLSchema();
            config.Save();
        }

        public void Dispose()
        {
            LORVAVEX.EVRERA.GLOBAL.CONFIG = null;
            Server.Dispose();
            try { Directory.Delete(Folder, true); } catch { }
        }
    }

    /// <summary>Closes the modal windows a job opens and keeps the names of their classes and their titles.</summary>
    internal sealed class DialogCloser : IDisposable
    {
        private readonly Timer ticker = new Timer { Interval = 200 };
        public readonly List<string> Windows = new List<string>();
        public readonly List<string> Titles = new List<string>();

        public DialogCloser()
        {
            ticker.Tick += (s, e) =>
            {
                foreach (Form dialog in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                {
                    Windows.Add(dialog.GetType().FullName);
                    Titles.Add(dialog.Text);
                    dialog.DialogResult = DialogResult.Cancel;
                    dialog.Close();
                }
            };
            ticker.Start();
        }

        public void Dispose()
        {
            ticker.Stop();
            ticker.Dispose();
        }
    }

    public class AuditaNETTests : IClassFixture<ProgramDatabase>
    {
        private readonly ProgramDatabase db;

        public AuditaNETTests(ProgramDatabase db)
        {
            this.db = db;
        }

        /// <summary>The automatic path as Program.Main takes it: the arguments after the program, [EXEC] left out.</summary>
        private object Execute(string arguments)
        {
            LORVAVEX.EVRERA.GLOBAL.CONFIG = null;
            return new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute().ExecuteOption(string.Empty, arguments, db.Folder);
        }

        private static string Description(object response)
        {
            return (string)response.GetType().GetProperty("Description").GetValue(response);
        }

        /// <summary>Signs the administrator in from the configuration the program reads, as its start does.</summary>
        private void SignIn()
        {
            Assert.Equal(string.Empty, new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute().Login(new[] { "admin", "admin", "ANDA" }, db.Folder));
        }

        /// <summary>
        /// The jobs' one STA thread, kept for the whole run: Mono's Windows Forms posts every window's callbacks
        /// (WindowsFormsSynchronizationContext, as CLS_BackgroundCallBack's) through a control of the first thread that
        /// made a control, so a window on a later thread never got its background work's results once that thread had ended.
        /// </summary>
        private static readonly System.Collections.Concurrent.BlockingCollection<Action> Jobs = new System.Collections.Concurrent.BlockingCollection<Action>();

        static AuditaNETTests()
        {
            var worker = new System.Threading.Thread(() => { foreach (var job in Jobs.GetConsumingEnumerable()) job(); }) { IsBackground = true };
            worker.SetApartmentState(System.Threading.ApartmentState.STA);
            worker.Start();
        }

        /// <summary>Runs the test's job on the jobs' thread and fails it when it has not ended within the time given (a window left waiting under Mono).</summary>
        internal static void Within(int seconds, Action job)
        {
            Exception failure = null;
            var done = new System.Threading.ManualResetEvent(false);
            Jobs.Add(() => { try { job(); } catch (Exception ex) { failure = ex; } done.Set(); });
            Assert.True(done.WaitOne(TimeSpan.FromSeconds(seconds)), "The job did not end within " + seconds + " s.");
            if (failure != null)
                System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw();
        }

        private static List<string> Run(Action job)
        {
            using (var closer = new DialogCloser())
            {
                job();
                Application.DoEvents();
                return closer.Windows;
            }
        }

        [Fact]
        public void ExecPath_AnswersTheMonitorsDownloadOfARequest()
        {
            Within(60, () => Assert.Equal(string.Empty, Description(Execute("admin admin ANDA 5 [ProjectId=1]")) ?? string.Empty));
        }

        [Fact]
        public void ExecPath_RefusesAWrongPasswordAndAnUnknownOption()
        {
            Within(60, () =>
            {
                Assert.Contains("no existe", Description(Execute("admin wrong ANDA 5")));
                Assert.Contains("[NOEXISTE]", Description(Execute("admin admin NOEXISTE")));
            });
        }

        [Fact]
        public void OptionFromItsCommandLine_OpensItsWindow()
        {
            Within(60, () =>
            {
                SignIn();
                Assert.Contains("AuditaNET.Forms.Utilerias.xANP100010", Run(new CLS_MenuOptions("CXLS").PerformOption));
            });
        }

        [Fact]
        public void UnknownOption_OpensNothing()
        {
            Within(60, () =>
            {
                SignIn();
                Assert.Empty(Run(new CLS_MenuOptions("NOEXISTE").PerformOption));
            });
        }

        [Fact]
        public void MainWindowHandlers_OpenTheirOptionsWindows()
        {
            Within(60, () =>
            {
                SignIn();
                using (var main = new AuditaNET.Forms.xANM100010())
                {
                    MethodInfo handler = typeof(AuditaNET.Forms.xANM100010).GetMethod("ConfiguracionGeneralbarButtonItem_ItemClick", BindingFlags.NonPublic | BindingFlags.Instance);
                    Assert.Contains("AuditaNET.Forms.xANC130010", Run(() => handler.Invoke(main, new object[] { null, null })));
                }
            });
        }
    }
}
