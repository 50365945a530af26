using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using AuditaNET.Classes;
using LORVAVEX.EVRERA.DataAccess;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>
    /// The audit window of a date range (option ANAI2: xANR110015) with its automatic mailing ("1"), on the installer's
    /// books; its procedure is not in the repository and is stood in by one that gives a supplier's CFDI only the SAT has.
    /// </summary>
    public class xANR110015Tests : IClassFixture<ProgramDatabase>
    {
        private readonly ProgramDatabase db;

        public xANR110015Tests(ProgramDatabase db)
        {
            this.db = db;
        }

        [Fact]
        public void AutomaticMailingWithoutSavedRecipients_FetchesAndMailsNothing()
        {
            string folder = Path.Combine(db.Folder, "anai2");
            string previous = Environment.CurrentDirectory;
            AuditaNETTests.Within(300, () =>
            {
                AuditTests.Install(db);
                string cs = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                SqlHelper.ExecuteNonQuery("INSERT INTO " + new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("gMaestraSAT") +
                    " (Num_Doc, UUIDSAT, FechaFacturacionSAT, OrigenSAT, RFCEmisorSAT, RazonSocialEmisorSAT, EstatusSAT, XMLSAT) VALUES (1, 'U-1', '2024-01-15', 'Proveedores', 'PPP010101PPP', 'Proveedor', 'Vigente', '<cfdi/>')", cs);
                SqlHelper.ExecuteNonQuery("CREATE PROCEDURE [dbo].[usp_RPT_AUDITANET_AUDITORIA2] (@FINI VARCHAR(50), @FFIN VARCHAR(50), @PORFECHATIMBRADO INT, @ORIGEN VARCHAR(200)) AS BEGIN " +
                    "SELECT CAST(1 AS INT) AS IdgMaestra, 'U-1' AS UUID, 'Proveedores' AS Origen, 'PPP010101PPP' AS RFC, 'Proveedor' AS RazonSocial, 'Vigente' AS EstatusSAT, NULL AS EstatusEmpresa END", cs);
                // the program's folder: no saved recipients (correos.xml), the Temp folder the documents are written to
                Directory.CreateDirectory(Path.Combine(folder, "Temp"));
                Environment.CurrentDirectory = folder;
                try
                {
                    var option = new CLS_MenuOptions("ANAI2");
                    option.ParameterList.Add("1");
                    bool clicked = false;
                    using (var ticker = new Timer { Interval = 200 })
                    {
                        ticker.Tick += (s, e) =>
                        {
                            var box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name.Contains("MessageBox"));
                            if (box != null) { box.Close(); return; }
                            var window = Application.OpenForms.OfType<AuditaNET.Forms.xANR110015>().FirstOrDefault();
                            if (window == null || clicked) return;
                            clicked = true;
                            var send = (DevExpress.XtraBars.BarButtonItem)typeof(AuditaNET.Forms.xANR110015).GetField("SendEmailButtonItem", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(window);
                            window.BeginInvoke((Action)(() => { send.PerformClick(); window.Close(); }));
                        };
                        ticker.Start();
                        option.PerformOption();
                    }
                    Assert.True(clicked);
                }
                finally
                {
                    Environment.CurrentDirectory = previous;
                }
            });
            // the run ends at the missing list: no document was fetched for a mail to no one
            Assert.Empty(Directory.GetFiles(Path.Combine(folder, "Temp")));
        }
    }
}
