using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using AuditaNET.Classes;
using LORVAVEX.EVRERA.DataAccess;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>
    /// The audit windows for a user who holds the payroll audit right (5) but none of the rights to see clients',
    /// suppliers' or payroll CFDI (0, 1, 2): the rows of those origins come back with RFC and name masked. ANAI runs
    /// its own procedure over the books; the other windows' procedures are not in the repository and are stood in by
    /// procedures that give one row of each origin.
    /// </summary>
    public class AuditMaskingTests : IClassFixture<ProgramDatabase>
    {
        private readonly ProgramDatabase db;

        public AuditMaskingTests(ProgramDatabase db)
        {
            this.db = db;
        }

        [Fact]
        public void AUserWithoutTheOriginsRights_SeesTheirRowsMasked()
        {
            AuditaNETTests.Within(300, () =>
            {
                AuditTests.Install(db);
                // the user keeps the payroll audit right (5) and loses the three rights to see an origin's CFDI
                SqlHelper.ExecuteNonQuery("DELETE FROM tb_user_rights WHERE id_right IN (0, 1, 2)", LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS);
                string cs = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                SqlHelper.ExecuteNonQuery("INSERT INTO " + new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("gMaestraSAT") +
                    " (Num_Doc, UUIDSAT, FechaFacturacionSAT, OrigenSAT, RFCEmisorSAT, RazonSocialEmisorSAT, RFCReceptorSAT, EstatusSAT) VALUES (1, 'U-1', '2024-01-15', N'Recibos de Nómina', 'AAA010101AAA', 'Patrón', 'EEE010101EEE', 'Vigente')", cs);
                string month = "SELECT 'U-1' AS UUID, 'Clientes' AS Origen, 'CCC010101CCC' AS {0}, 'Cliente' AS {1}, 'Vigente' AS EstatusSAT, 'Vigente' AS EstatusEmpresa " +
                    "UNION ALL SELECT 'U-2', 'Proveedores', 'PPP010101PPP', 'Proveedor', 'Vigente', 'Vigente' UNION ALL SELECT 'U-3', 'Recibos de Nómina', 'EEE010101EEE', 'Empleado', 'Vigente', 'Vigente'";
                foreach (var procedure in new[] { "usp_RPT_AUDITANET_AUDITORIA", "usp_RPT_AUDITANET_AUDITORIA3", "usp_RPT_AUDITANET_AUDITORIA_FENREVIK" })
                    SqlHelper.ExecuteNonQuery("CREATE PROCEDURE [dbo].[" + procedure + "] (@ANIO INT, @MES INT, @PORFECHATIMBRADO INT, @ORIGEN VARCHAR(200)) AS BEGIN " + string.Format(month, "RFC", "RazonSocial") + " END", cs);
                SqlHelper.ExecuteNonQuery("CREATE PROCEDURE [dbo].[usp_RPT_AUDITANET_AUDITORIA2] (@FINI VARCHAR(50), @FFIN VARCHAR(50), @PORFECHATIMBRADO INT, @ORIGEN VARCHAR(200)) AS BEGIN " + string.Format(month, "RFC", "RazonSocial") + " END", cs);
                SqlHelper.ExecuteNonQuery("CREATE PROCEDURE [dbo].[usp_RPT_AUDITANET_AUDITORIANOMINA] (@FINI VARCHAR(50), @FFIN VARCHAR(50)) AS BEGIN " + string.Format(month, "RFCRECEPTOR", "RAZONSOCIALRECEPTOR") + " END", cs);

                var shown = new Dictionary<string, DataTable>
                {
                    { "ANAI", AuditTests.Audit<AuditaNET.Forms.xANR110014New>(new CLS_MenuOptions("ANAI").PerformOption).Rows },
                    { "xANR110014", AuditTests.Audit<AuditaNET.Forms.xANR110014>(() => new AuditaNET.Forms.xANR110014().ShowDialog()).Rows },
                    { "ANRL", AuditTests.Audit<AuditaNET.Forms.xANR110016>(new CLS_MenuOptions("ANRL").PerformOption).Rows },
                    { "ANCI", AuditTests.Audit<AuditaNET.Forms.xANR110114>(new CLS_MenuOptions("ANCI").PerformOption).Rows },
                    { "ANDX", AuditTests.Audit<AuditaNET.Forms.xANR110214>(new CLS_MenuOptions("ANDX").PerformOption).Rows },
                    { "ANAI2", AuditTests.Audit<AuditaNET.Forms.xANR110015>(new CLS_MenuOptions("ANAI2").PerformOption).Rows },
                    { "ANEJ", AuditTests.Audit<AuditaNET.Forms.xANR110115>(new CLS_MenuOptions("ANEJ").PerformOption).Rows },
                };
                foreach (var window in shown)
                {
                    Assert.True(window.Value != null && window.Value.Rows.Count > 0, window.Key + " showed no rows");
                    string rfc = window.Value.Columns.Contains("RFCRECEPTOR") ? "RFCRECEPTOR" : "RFC";
                    string name = window.Value.Columns.Contains("RAZONSOCIALRECEPTOR") ? "RAZONSOCIALRECEPTOR" : "RazonSocial";
                    Assert.All(window.Value.Rows.Cast<DataRow>(), r => Assert.Equal(window.Key + " *****,*****", window.Key + " " + r[rfc] + "," + r[name]));
                }
            });
        }
    }
}
