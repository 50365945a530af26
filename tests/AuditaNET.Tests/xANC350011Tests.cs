using System;
using System.Linq;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The SAT requests' monitor xANC350011, as ANCN and ANFB open it (xANC350010).</summary>
    public class xANC350011Tests : IClassFixture<WindowJobProgram>
    {
        private readonly WindowJobProgram program;

        public xANC350011Tests(WindowJobProgram program)
        {
            this.program = program;
        }

        [Fact]
        public void AutoStartedVerification_LeavesARequestNoServerVerifiedPending()
        {
            AuditaNETTests.Within(120, () =>
            {
                program.SignIn();
                using (new DialogCloser())
                {
                    // started as the download service starts it: the pending requests verified at once, then the window closes
                    var monitor = new AuditaNET.Forms.xANC350010 { LoadByUser = false, AutoStart = true, BusquedaCancelado = 1 };
                    monitor.Show();
                    DateTime until = DateTime.Now.AddSeconds(90);
                    while (!monitor.IsDisposed && DateTime.Now < until)
                    {
                        Application.DoEvents();
                        System.Threading.Thread.Sleep(50);
                    }
                    Assert.True(monitor.IsDisposed, "The monitor did not end its verification.");
                }
                // the request service can't be reached here, so nothing verified the request: it is still pending
                Assert.Contains(WindowJobProgram.RequestId, new CLS_Solicitud_BAL().GetEntityObjectByEstatus(new[] { 0, 2, 1 }).Select(r => r.IdSolicitud));
            });
        }
    }
}
