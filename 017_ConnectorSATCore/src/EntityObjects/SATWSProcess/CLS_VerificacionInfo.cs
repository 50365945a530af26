using System.Collections.Generic;
using ConnectorSATCore.EntityObjects.Interfaces;

namespace ConnectorSATCore.EntityObjects.SATWSProcess
{
    public class CLS_VerificacionInfo : IVerificacion
    {
        public string IdSolicitud { get; set; }
        public int NumeroCFDIs { get; set; }
        public string EstadoSolicitud { get; set; }
        public string CodigoEstadoSolicitud { get; set; }
        public string CodEstatus { get; set; }
        public string Mensaje { get; set; }
        public List<IPaquete> Paquetes { get; set; }
    }
}
