/*
 * Hold the transferred and withheld tax totals of a CFDI, which BuildDataSATBooks turns into
 * Aud_ImpuestosTraslados and Aud_ImpuestosRetenciones rows.
 */
using System.Windows.Forms;

using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using eBookDL = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.Operations;

using SATSevices_DAL = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;

using LORVAVEX.MINETRA.CoreFunctions.eBOOK;

using LORVAVEX.MINETRA.Satelites.Facturak.Entity;

using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;

using System.Data.SqlClient;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_ImpuestosTrasladosInfo
    {
        public string impuesto { get; set; }
        /// <summary>
        /// The rate stays text and is copied unchanged into the tasa column, while impuesto is
        /// escaped and cut to 250 characters there.
        /// </summary>
        public string tasa { get; set; }
        public decimal importe { get; set; }
    }

    public class CLS_ImpuestosRetencionesInfo
    {
        public string impuesto { get; set; }
        public decimal importe { get; set; }
    }
}
