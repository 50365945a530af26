using System;
using System.Collections;
using System.Data;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The payments' query of AuditaNET's payment complements window (xANC660010), written from it: the payments
    /// (book ComplementosPagosPagoSAT) of the CFDI of one origin in the SAT master, by payment or stamping date, under
    /// the column names of the window's grid.
    /// </summary>
    public partial class CLS_ComplementosPagosSATBAL
    {
        public DataTable GetPagos(DateTime FechaInicial, DateTime FechaFinal, bool ByFechaPago, string Origen)
        {
            var maestra = new CLS_MAESTRA();
            string maestraTable = maestra.GetHeaderTableName("gMaestraSAT");
            string pagosTable = maestra.GetHeaderTableName("ComplementosPagosPagoSAT");
            var mg = new CLS_gMaestraSATFieldNames();
            var pp = new CLS_PagoSATFieldsName();
            string dateColumn = ByFechaPago ? "PP." + pp.FechaPago : "MG." + mg.FechaTimbrado;
            string sql = string.Format(
                "select MG.NUM_DOC as ID, MG.{0} as RFCRECEPTORSAT, MG.{1} as RFCEMISORSAT, MG.{2} as RAZONSOCIALEMISORSAT, MG.{3} as SERIESAT, MG.{4} as FOLIOSAT, MG.{5} as UUIDSAT, " +
                "PP.{6} as MONTOSAT, PP.{7} as FECHAPAGOSAT, MG.{8} as FECHATIMBRADOSAT, MG.{9} as FECHAFACTURACIONSAT " +
                "from {10} MG inner join {11} PP on PP.{12} = MG.NUM_DOC " +
                "where MG.{13} = @Origen and {14} >= @FechaInicial and {14} < @FechaFinal",
                mg.RFCReceptor, mg.RFCEmisor, mg.RazonSocialEmisor, mg.Serie, mg.Folio, mg.uuid, pp.Monto, pp.FechaPago, mg.FechaTimbrado, mg.FechaFacturacion,
                maestraTable, pagosTable, pp.OperacionId, mg.Origen, dateColumn);
            var parameters = new Hashtable
            {
                { "@Origen", Origen },
                { "@FechaInicial", FechaInicial.Date },
                { "@FechaFinal", FechaFinal.Date.AddDays(1) }
            };
            return SqlHelper.ExecuteDatatable(sql, parameters, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 900);
        }
    }
}
