/*
 * Entry pairing a CLS_EstatusInfo.valEstatus status with an action, a priority, a result, an
 * attempt type and a total attempt count. FieldNames gives the column names.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    using SATProcessCore.EntityObjects.Enums;

    public class CLS_rutasolicitudesInfo
    {
        #region - Properties -

        public int Id { get; set; }
        /// <summary>
        /// Typed as CLS_EstatusInfo.valEstatus, not the SolicitudSAT.Status enum used by
        /// CLS_SolicitudInfo, so values move between the two only by numeric cast.
        /// </summary>
        public CLS_EstatusInfo.valEstatus Estatus { get; set; }
        public Acciones Accion { get; set; }
        public double Prioridad { get; set; }
        public string Resultado { get; set; }
        public int TipoIntento { get; set; }
        public int TotalIntentos { get; set; }

        #endregion - Properties -

        #region - Nombre de campos en la base de datos -

        /// <summary>
        /// FieldNames also names an estatusN column with no property here, and TipoIntento and
        /// TotalIntentos map to underscored names.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string estatus = "estatus";
            public const string estatusN = "estatusN";
            public const string accion = "accion";
            public const string prioridad = "prioridad";
            public const string resultado = "resultado";
            public const string intentos = "intentos";
            public const string TipoIntento = "Tipo_Intento";
            public const string TotalIntentos = "Total_Intentos";
        }

        #endregion - Nombre de campos en la base de datos -
    }
}
