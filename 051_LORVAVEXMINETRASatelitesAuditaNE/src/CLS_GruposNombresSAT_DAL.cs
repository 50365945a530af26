/*
 * Adapts the base nombres data-access class by overriding two properties. BookName returns a fixed
 * name, and FieldName returns a SAT-specific field-name object instead of the base set.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Modelo;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public class CLS_GruposNombresSAT_DAL : CLS_GruposNombresDAL
    {
        #region Campos Locales
        /// <summary>
        /// One instance per DAL object; FieldName hands back this same reference on every read.
        /// </summary>
        private EntityObjects.CLS_GruposNombresSATFieldNames fields = new EntityObjects.CLS_GruposNombresSATFieldNames();
        #endregion

        #region Propiedades Locales
        public override string BookName
        {
            get
            {
                // Never reads base.BookName, so a change in the base class name does not affect
                // this value.
                return "gGruposNombreSAT";
            }
        }

        public override CLS_GruposNombresInfo.FieldNames FieldName
        {
            get
            {
                return fields;
            }
        }
        #endregion
    }
}
