/*
 * Download record for one package of a SAT request, implementing IDescarga. FieldNames maps each
 * property to its column. The copying constructor turns any IDescarga into this concrete type so
 * it can be stored.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    using ConnectorSATCore.EntityObjects.Interfaces;

    public class CLS_DescargaInfo : IDescarga
    {
        #region - Constructors -

        public CLS_DescargaInfo() { }
        /// <summary>
        /// Copies the seven interface fields and leaves Id and EstatusAuditaNET at 0, so a copy has
        /// no database identity until one is assigned. A null argument throws.
        /// </summary>
        public CLS_DescargaInfo(IDescarga descarga)
        {
            this.IdSolicitud = descarga.IdSolicitud;
            this.RFCSolicitante = descarga.RFCSolicitante;
            this.IdPaquete = descarga.IdPaquete;
            this.CodEstatus = descarga.CodEstatus;
            this.Mensaje = descarga.Mensaje;
            this.NombreZip = descarga.NombreZip;
            this.RutaZip = descarga.RutaZip;
        }
        #endregion - Constructors -

        #region - Properties -

        public int Id { get; set; }
        public string IdSolicitud { get; set; }
        public string RFCSolicitante { get; set; }
        public string IdPaquete { get; set; }
        public string CodEstatus { get; set; }
        public string Mensaje { get; set; }
        public int EstatusAuditaNET { get; set; }
        public string NombreZip { get; set; }
        public string RutaZip { get; set; }

        #endregion - Properties -

        #region - Nombre de campos en la base de datos -

        public class FieldNames
        {
            /// <summary>
            /// Id maps to NUM_DOC; every other column shares its property's name.
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string IdSolicitud = "IdSolicitud";
            public const string RFCSolicitante = "RFCSolicitante";
            public const string IdPaquete = "IdPaquete";
            public const string CodEstatus = "CodEstatus";
            public const string Mensaje = "Mensaje";
            public const string EstatusAuditaNET = "EstatusAuditaNET";
            public const string NombreZip = "NombreZip";
            public const string RutaZip = "RutaZip";
        }

        #endregion - Nombre de campos en la base de datos -
    }
}
