using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Clase de acceso a datos de la clase CLS_GruposNombresSAT_DAL
    /// </summary>
    public class CLS_GruposNombresSAT_DAL : CLS_GruposNombresDAL
    {

        #region BookName

        /// <summary>
        /// BookName: llave única del diccionario de libros
        /// </summary>
        public override string BookName
        {
            get { return "gGruposNombreSAT"; }
        }

        #endregion

        #region FieldName

        /// <summary> 
        /// FieldName: Propiedad que regresa los nombres de los campos de esta clase
        /// </summary>
        private CLS_GruposNombresSATFieldNames fields = new CLS_GruposNombresSATFieldNames();

        public override CLS_GruposNombresInfo.FieldNames FieldName
        {
            get { return fields; }
        }

        #endregion

    }
}
