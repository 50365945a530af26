/*
 * Overrides two members of the Facturak groupings DAL, so any base code that reads them gets the
 * book name "gAgrupacionesSAT" and a CLS_AgrupacionesSATFieldNames instance instead of the base
 * values.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    using LORVAVEX.MINETRA.Satelites.Facturak.Data;

    #region DAL
    public class CLS_AgrupacionesSAT_DAL : LORVAVEX.MINETRA.Satelites.Facturak.Data.CLS_AgrupacionesDAL
    {
        public override string BookName { get { return "gAgrupacionesSAT"; } }

        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_AgrupacionesInfo.FieldNames FieldName { get { return fieldNames; } }
        private CLS_AgrupacionesSATFieldNames fieldNames = new CLS_AgrupacionesSATFieldNames();
    }
    #endregion
}
