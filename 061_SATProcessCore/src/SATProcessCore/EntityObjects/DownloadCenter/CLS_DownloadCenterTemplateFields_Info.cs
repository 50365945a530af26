using System;

namespace SATProcessCore.EntityObjects.DownloadCenter
{
    /// <summary>
    /// Template values of a scheduled document (book DownloadCenterTemplateFields): the period
    /// and filters the download uses. DocumentKey is not stored; it tells which document the
    /// values belong to.
    /// </summary>
    public class CLS_DownloadCenterTemplateFields_Info
    {
        public int Id { get; set; }
        public string DocumentKey { get; set; }
        public DateTime FechaInicial { get; set; }
        public DateTime FechaFinal { get; set; }
        public string TipoComprobante { get; set; }
        public string Estatus { get; set; }
        public string Ejercicio { get; set; }
        public string MesInicio { get; set; }
        public string MesFinal { get; set; }
        public string Motivo { get; set; }
        public string TipoArchivo { get; set; }
        public string ConsultaFactura { get; set; }
        public string Periodicidad { get; set; }
        public string Periodo { get; set; }
        public string TipoSolicitud { get; set; }
        public string MostrarSolicitud { get; set; }
        public string TipoDocumento { get; set; }
        public int IdDocumentoProgramado { get; set; }
        public string TipoComplemento { get; set; }
    }
}
