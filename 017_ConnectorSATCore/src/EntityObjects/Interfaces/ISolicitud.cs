using System;

namespace ConnectorSATCore.EntityObjects.Interfaces
{
    /// <summary>
    /// A bulk-download request: the period and RFCs it asks for and, once sent, the SAT's request
    /// id, code and message.
    /// </summary>
    public interface ISolicitud
    {
        DateTime FechaSolicitud { get; set; }
        DateTime FechaInicial { get; set; }
        DateTime FechaFinal { get; set; }
        string RFCSolicitante { get; set; }
        string RFCEmisor { get; set; }
        string RFCReceptor { get; set; }
        string TipoSolicitud { get; set; }
        string IdSolicitud { get; set; }
        string CodEstatus { get; set; }
        string Mensaje { get; set; }
    }
}
