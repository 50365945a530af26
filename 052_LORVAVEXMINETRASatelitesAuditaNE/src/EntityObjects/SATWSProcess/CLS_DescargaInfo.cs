/*
 * Tracks one download package from a SAT web-service request. It carries the request and package
 * identifiers, the requesting RFC, a status code and message, an EstatusAuditaNET number, and the
 * name and path of the zip.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    public class CLS_DescargaInfo
    {
        public int Id { get; set; }
        public string IdSolicitud { get; set; }
        public string RFCSolicitante { get; set; }
        public string IdPaquete { get; set; }
        public string CodEstatus { get; set; }
        public string Mensaje { get; set; }
        public int EstatusAuditaNET { get; set; }
        public string NombreZip { get; set; }
        public string RutaZip { get; set; }
        public class FieldNames
        {
            /// <summary>
            /// Id maps to NUM_DOC, while every other constant here repeats its property name.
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
    }
}
