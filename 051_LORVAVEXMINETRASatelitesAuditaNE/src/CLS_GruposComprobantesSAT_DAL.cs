/*
 * Adapts the base comprobantes data-access class by overriding two properties. BookName appends
 * "_SAT" to the name the base class reports, and FieldName returns a SAT-specific field-name
 * object held in a field.
 */
using System.Data.Odbc;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Modelo;
using LORVAVEX.MINETRA.Satelites.Guardata.Core;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public class CLS_GruposComprobantesSAT_DAL : CLS_GruposComprobantesDAL
    {
        #region Propiedades Locales
        /// <summary>
        /// Built once per DAL instance, so every FieldName read returns this same object rather
        /// than a new one.
        /// </summary>
        private EntityObjects.CLS_GruposComprobantesSATFieldNames m_field = new EntityObjects.CLS_GruposComprobantesSATFieldNames();

        public override string BookName
        {
            get
            {
                // Depends on base.BookName at each read, so a change in the base name carries
                // through with the suffix.
                return $"{base.BookName}_SAT";
            }
        }

        public override CLS_GruposComprobantesInfo.FieldNames FieldName
        {
            get
            {
                return m_field;
            }
        }

        #endregion
    }
}
