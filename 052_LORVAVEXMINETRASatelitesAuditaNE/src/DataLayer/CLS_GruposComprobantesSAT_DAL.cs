using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Clase de acceso a datos de la clase CLS_GruposComprobantesSAT_DAL
    /// </summary>
    public class CLS_GruposComprobantesSAT_DAL : CLS_GruposComprobantesDAL
    {

        #region BookName

        /// <summary>
        /// BookName: llave única del diccionario de libros
        /// </summary>
        public override string BookName
        {
            get { return base.BookName + "_SAT"; }
        }

        #endregion

        #region FieldName

        /// <summary> 
        /// FieldName: Propiedad que regresa los nombres de los campos de esta clase
        /// </summary>
        private CLS_GruposComprobantesSATFieldNames m_field = new CLS_GruposComprobantesSATFieldNames();

        public override CLS_GruposComprobantesInfo.FieldNames FieldName
        {
            get { return m_field; }
        }

        #endregion

    }
}
