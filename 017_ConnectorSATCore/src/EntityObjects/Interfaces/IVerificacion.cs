using System.Collections.Generic;

namespace ConnectorSATCore.EntityObjects.Interfaces
{
    /// <summary>
    /// The SAT's answer about a sent request: the call's code and message, the request's state and
    /// code, how many CFDI it holds and the packages ready to download.
    /// </summary>
    public interface IVerificacion
    {
        string IdSolicitud { get; set; }
        int NumeroCFDIs { get; set; }
        string EstadoSolicitud { get; set; }
        string CodigoEstadoSolicitud { get; set; }
        string CodEstatus { get; set; }
        string Mensaje { get; set; }
        List<IPaquete> Paquetes { get; set; }
    }
}
