using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Data class of the SAT import log, written for CLS_Bitacora_BAL: eFacturasCore's import log over the book
    /// gBitacoraSAT and its SAT columns.
    /// </summary>
    public class CLS_BitacoraSAT_DAL : LORVAVEX.MINETRA.Satelites.Facturak.Data.CLS_BitacoraDAL
    {
        public const string m_BookNameSAT = "gBitacoraSAT";
        private readonly CLS_BitacoraSATFieldNames m_FieldNames = new CLS_BitacoraSATFieldNames();

        public override string BookName
        {
            get { return m_BookNameSAT; }
        }

        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_BitacoraInfo.FieldNames FieldName
        {
            get { return m_FieldNames; }
        }
    }
}
