using ConnectorSATCore.EntityObjects.Interfaces;

namespace ConnectorSATCore.EntityObjects.SATWSProcess
{
    public class CLS_DescargaInfo : IDescarga
    {
        public string IdSolicitud { get; set; }
        public string RFCSolicitante { get; set; }
        public string IdPaquete { get; set; }
        public string CodEstatus { get; set; }
        public string Mensaje { get; set; }
        public string NombreZip { get; set; }
        public string RutaZip { get; set; }
    }
}
