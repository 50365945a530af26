using System;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// EvveTra's expense report (xANC670010): the procedure it runs, installed once, and its result.
    /// </summary>
    public class CLS_Reportes_EvveTra_BAL
    {
        public DataSet GetReporteEgresos(DateTime FHAINI, DateTime FHAFN, string RFC)
        {
            return new CLS_Reportes_EvveTra_DAL().GetReporteEgresos(FHAINI, FHAFN, RFC);
        }

        public void VerifyStoreProcedureEgresos()
        {
            new CLS_Reportes_EvveTra_DAL().VerifyStoreProcedureEgresos();
        }
    }
}
