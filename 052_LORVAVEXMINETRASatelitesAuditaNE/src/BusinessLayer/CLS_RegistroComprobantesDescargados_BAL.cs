using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Business class of the log of the days whose CFDI were downloaded from the SAT (book RegistroDescargadosSAT),
    /// written from AuditaNET's download windows (xANC200012, xANC210011_NEW, xANC210013), over its data class.
    /// </summary>
    public class CLS_RegistroComprobantesDescargados_BAL
    {
        private readonly CLS_RegistroComprobantesDescargados_DAL RegistroDAL = new CLS_RegistroComprobantesDescargados_DAL();

        public List<CLS_RegistroComprobantesDescargados> GetEntityObjectsByMesAño(int mes, int año)
        {
            return RegistroDAL.GetEntityObjectsByMesAño(mes, año);
        }

        /// <summary>The days between the two dates, of the kinds named (emitted, received).</summary>
        public List<CLS_RegistroComprobantesDescargados> GetEntityObjectsByFechaInicioFin(DateTime fhaInicio, DateTime fhaFin, string emitidos, string recibidos)
        {
            return RegistroDAL.GetEntityObjectsByFechaInicioYFin(fhaInicio, fhaFin, emitidos, recibidos);
        }

        /// <summary>A day not yet in the log (no id) is added, one already there is updated.</summary>
        public int save(CLS_RegistroComprobantesDescargados info)
        {
            return info.Id > 0 ? RegistroDAL.Update(info) : RegistroDAL.Insert(info);
        }
    }
}
