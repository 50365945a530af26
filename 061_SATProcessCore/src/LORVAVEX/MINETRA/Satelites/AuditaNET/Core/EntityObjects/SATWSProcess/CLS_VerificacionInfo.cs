using System.Collections.Generic;
using System.Linq;
using ConnectorSATCore.EntityObjects.Interfaces;
using SATProcessCore.EntityObjects.Enums;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    /// <summary>
    /// Answer of the SAT to the verification of a download request (book Verificacion): its
    /// state, the number of CFDI and the packages ready to download.
    /// </summary>
    public class CLS_VerificacionInfo : IVerificacion
    {
        public int Id { get; set; }
        public string IdSolicitud { get; set; }
        public string RFCSolicitante { get; set; }
        /// <summary>
        /// Package ids separated by commas, as stored.
        /// </summary>
        public string IdsPaquete { get; set; }
        public int NumeroCFDIs { get; set; }
        public string EstadoSolicitud { get; set; }
        public string CodigoEstadoSolicitud { get; set; }
        public string CodEstatus { get; set; }
        public string Mensaje { get; set; }
        public int Status { get; set; }
        /// <summary>
        /// Typed view of Status.
        /// </summary>
        public SolicitudSAT.Status EstatusAuditaNET { get { return (SolicitudSAT.Status)Status; } set { Status = (int)value; } }
        public List<IPaquete> Paquetes { get; set; }

        public CLS_VerificacionInfo()
        {
        }

        /// <summary>
        /// Copy of the service's answer; IdsPaquete lists its packages.
        /// </summary>
        public CLS_VerificacionInfo(IVerificacion verificacion)
        {
            IdSolicitud = verificacion.IdSolicitud;
            NumeroCFDIs = verificacion.NumeroCFDIs;
            EstadoSolicitud = verificacion.EstadoSolicitud;
            CodigoEstadoSolicitud = verificacion.CodigoEstadoSolicitud;
            CodEstatus = verificacion.CodEstatus;
            Mensaje = verificacion.Mensaje;
            Paquetes = verificacion.Paquetes;
            IdsPaquete = verificacion.Paquetes == null ? string.Empty : string.Join(",", verificacion.Paquetes.Select(p => p.IdPaquete));
        }
    }
}
