using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using AuditaNET.Classes;
using DevExpress.XtraGrid;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>
    /// The installed program (its installer's book pass) with the AuditaNET rights and what a try puts in: a SAT
    /// web-service request and a client's payment CFDI of today with its payment, and the general configuration saved
    /// (the monitor reads its download frequency).
    /// </summary>
    public sealed class WindowJobProgram : InstalledProgram
    {
        public const string RequestId = "4e3a9c1b-1111-2222-3333-444455556666";
        public const string UserRequestId = "U-1";
        public const string PaymentUuid = "11111111-2222-3333-4444-555555555555";

        public WindowJobProgram()
        {
            new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL().VerifyAuditaNetPermissions();
            new SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL().Save(new SATProcessCore.EntityObjects.CLS_GeneralConfig_Info { OutputPath = "" });
            new CLS_Solicitud_BAL().Save(new CLS_SolicitudInfo
            {
                IdSolicitud = RequestId, FechaSolicitud = DateTime.Now, FechaInicial = new DateTime(2024, 1, 1), FechaFinal = new DateTime(2024, 1, 31),
                RFCSolicitante = Rfc, RFCReceptor = Rfc, TipoSolicitud = "CFDI", Padre = "0", IdSolicitudUsuario = UserRequestId
            });
            string today = DateTime.Today.ToString("yyyy-MM-dd");
            Sql("INSERT INTO " + Table("gMaestraSAT") + " (Num_Doc, UUIDSAT, OrigenSAT, TipoComprobanteSAT, RFCEmisorSAT, RFCReceptorSAT, FechaTimbradoSAT) " +
                "VALUES (7, '" + PaymentUuid + "', 'Clientes', 'P', '" + Rfc + "', 'AAA010101AAA', '" + today + "')");
            Sql("INSERT INTO " + Table("ComplementosPagosPagoSAT") + " (Num_Doc, OperacionIdSAT, FechaPagoSAT, MontoSAT) VALUES (70, 7, '" + today + "', 1160)");
        }
    }

    /// <summary>The jobs of the windows of Ventanas.cs that list what Core's business classes answer.</summary>
    public class WindowJobTests : IClassFixture<WindowJobProgram>
    {
        private readonly WindowJobProgram program;

        public WindowJobTests(WindowJobProgram program)
        {
            this.program = program;
        }

        /// <summary>
        /// Runs the job with the windows it opens closed as they show, and gives back each window's class with the rows
        /// of its grids.
        /// </summary>
        private static List<KeyValuePair<string, List<object>>> Run(Action job)
        {
            var shown = new List<KeyValuePair<string, List<object>>>();
            using (var ticker = new Timer { Interval = 300 })
            {
                ticker.Tick += (s, e) =>
                {
                    foreach (Form dialog in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                    {
                        var rows = new List<object>();
                        foreach (GridControl grid in Grids(dialog))
                        {
                            var source = grid.DataSource is DataTable ? ((DataTable)grid.DataSource).DefaultView : grid.DataSource as IEnumerable;
                            if (source != null) rows.AddRange(source.Cast<object>());
                        }
                        shown.Add(new KeyValuePair<string, List<object>>(dialog.GetType().FullName, rows));
                        dialog.DialogResult = DialogResult.Cancel;
                        dialog.Close();
                    }
                };
                ticker.Start();
                job();
                Application.DoEvents();
            }
            return shown;
        }

        private static IEnumerable<GridControl> Grids(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                if (child is GridControl) yield return (GridControl)child;
                foreach (GridControl grid in Grids(child)) yield return grid;
            }
        }

        private List<KeyValuePair<string, List<object>>> RunOption(string option, params string[] parameters)
        {
            program.SignIn();
            var menuOption = new CLS_MenuOptions(option);
            menuOption.ParameterList.AddRange(parameters);
            return Run(menuOption.PerformOption);
        }

        [Fact]
        public void RequestsHistoryAndMonitor_ListTheSavedRequest()
        {
            AuditaNETTests.Within(120, () =>
            {
                // ANCQ: the history (xANC650010) of every request, with no error dialog before it
                var history = RunOption("ANCQ");
                Assert.Equal(new[] { "AuditaNET.Forms.SATWSProcess.xANC650010" }, history.Select(w => w.Key));
                Assert.Equal(WindowJobProgram.RequestId, ((CLS_SolicitudInfo02)Assert.Single(history[0].Value)).IdSolicitud);

                // ANCN: the monitor of the pending requests, opened as the option opens it once it has its instance name
                // (CLS_SATWSProcess.CreateTagForm asks Windows' user32 for a window of that title, which Mono lacks)
                var monitor = Run(() => new AuditaNET.Forms.xANC350010 { LoadByUser = true, BusquedaCancelado = 1 }.ShowDialog());
                Assert.Equal(new[] { "AuditaNET.Forms.xANC350010" }, monitor.Select(w => w.Key));
                Assert.Equal(WindowJobProgram.RequestId, ((CLS_SolicitudInfo)Assert.Single(monitor[0].Value)).IdSolicitud);

                // the requests of one internal id, as the download requests' window (SATWSProcess.xANC710010) opens them
                var split = Run(() => new AuditaNET.Forms.xANC700011 { idGenerico = WindowJobProgram.UserRequestId, fechaInicial = new DateTime(2024, 1, 1), fechaFinal = new DateTime(2024, 1, 31) }.ShowDialog());
                Assert.Equal(new[] { "AuditaNET.Forms.xANC700011" }, split.Select(w => w.Key));
                Assert.Equal(WindowJobProgram.RequestId, ((CLS_SolicitudInfo)Assert.Single(split[0].Value)).IdSolicitud);
            });
        }

        [Fact]
        public void PaymentComplements_ListThePaymentsOfTheirOrigin()
        {
            AuditaNETTests.Within(120, () =>
            {
                // ANDD C: the client's payment of this month
                var clients = RunOption("ANDD", "C");
                Assert.Equal(new[] { "AuditaNET.Forms.ERP.xERP130010" }, clients.Select(w => w.Key));
                Assert.Equal(WindowJobProgram.PaymentUuid, ((DataRowView)Assert.Single(clients[0].Value))["UUIDSAT"]);
                // ANFF P: no supplier's payment
                var suppliers = RunOption("ANFF", "P");
                Assert.Equal(new[] { "AuditaNET.Forms.ERP.xERP130011" }, suppliers.Select(w => w.Key));
                Assert.Empty(suppliers[0].Value);
            });
        }

        [Fact]
        public void DownloadSummary_OfAOneDaySearch_Shows()
        {
            AuditaNETTests.Within(120, () =>
            {
                // ANBZ: the stored summary of a portal session that searched a single day (the session tables made as the
                // installer makes them, which the summary empties as it closes)
                program.SignIn();
                new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess_BAL().CreateTablesSATProcess();
                int folio = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_ResultSATProcess_BAL().Save(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info
                {
                    ProcessUser = "admin", InitialDate = new DateTime(2024, 1, 1), FinalDate = new DateTime(2024, 1, 1),
                    StartOn = new DateTime(2024, 1, 2, 10, 0, 0), EndOn = new DateTime(2024, 1, 2, 10, 5, 0), AmountFind = 3
                });
                Assert.Equal(new[] { "AuditaNET.Forms.xANR120011" }, RunOption("ANBZ", folio.ToString()).Select(w => w.Key));
            });
        }

        [Fact]
        public void CancelledVouchers_APayrollEgresoStaysNegativeWhenItsGroupIsFocusedAgain()
        {
            AuditaNETTests.Within(120, () =>
            {
                program.SignIn();
                // the month's cancelled payroll egreso of 100 in group 5, as the search (xANC280010) leaves it in the window
                var window = new AuditaNET.Forms.xANC280010 { CurrentSatellite = AuditaNET.Forms.xANC280010.SatelliteType.AuditaNET };
                Run(() => { window.Show(); Application.DoEvents(); });
                var flags = System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance;
                var list = (IList)Activator.CreateInstance(typeof(AuditaNET.Forms.xANC280010).GetField("m_gMaestraList", flags).FieldType);
                object voucher = Activator.CreateInstance(list.GetType().GetGenericArguments()[0]);
                foreach (var value in new Dictionary<string, object> { { "Origen", "Recibos de Nómina" }, { "TipoComprobante", "egreso" }, { "Total", 100.0 }, { "TipoDeCambio", 1.0 }, { "AgrupacionId", 5 } })
                    voucher.GetType().GetProperty(value.Key).SetValue(voucher, value.Value);
                list.Add(voucher);
                typeof(AuditaNET.Forms.xANC280010).GetField("m_gMaestraList", flags).SetValue(window, list);
                var groups = (AuditaNET.Controls.CTRL_GeneralAgrupacion)typeof(AuditaNET.Forms.xANC280010).GetField("ctrL_GeneralAgrupacion1", flags).GetValue(window);
                groups.AgrupacionIdList = new List<int> { 5 };
                var focused = typeof(AuditaNET.Forms.xANC280010).GetMethod("ctrL_GeneralAgrupacion1_FocuserRowChanged", flags);
                // the group focused, then focused again
                Run(() => focused.Invoke(window, new object[] { groups, EventArgs.Empty }));
                Run(() => focused.Invoke(window, new object[] { groups, EventArgs.Empty }));
                object shown = Assert.Single(((IEnumerable)window.ImportGrid2Control1.DataSource).Cast<object>());
                Assert.Equal(-100.0, shown.GetType().GetProperty("Total").GetValue(shown));
                window.Close();
            });
        }
    }
}
