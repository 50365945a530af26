using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    /// <summary>
    /// A user's download request (metadata and/or CFDI for a date range), as kept in the
    /// SolicitudUsuario book of the central and project databases.
    /// </summary>
    public class CLS_SolicitudUsuario_Info : ICloneable
    {
        /// <summary>
        /// Stored as a number in the EstatusSolicitud column.
        /// </summary>
        public enum Estatus_Solicitud
        {
            Procesando = 0,
            Detenido = 1,
            Completado = 2,
            EnEspera = 3,
            Cancelado = 4,
            Descartado = 5,
            Reagendada = 6,
            Pendiente = 7,
            EsperandoMetadatos = 8,
            EnEsperaDeRecursosDisponibles = 9,
            InactiveContract = 10,
            Suspended = 11,
            Nada = 12
        }

        public enum Tipo_Comprobante
        {
            Emitidos = 0,
            Recibidos = 1,
            Emitidos_Recibidos = 2
        }

        public enum Modo_Envio
        {
            Usuario = 0,
            ServerZero = 1,
            AuditaNetService = 2
        }

        public enum Tipo_Repaso
        {
            Semanal = 0,
            Mensual = 1,
            Especial = 2
        }

        public enum Tipo_Solicitud
        {
            Metadatos = 0,
            CFDI = 1
        }

        public enum RequestPriority
        {
            Low = 0,
            Medium = 1,
            High = 2
        }

        public int Id { get; set; }
        public string IdInterno { get; set; }
        public DateTime Fecha { get; set; }
        public Tipo_Comprobante TipoComprobante { get; set; }
        public string TipoSolicitud { get; set; }
        public DateTime FechaInicial { get; set; }
        public DateTime FechaFinal { get; set; }
        public Modo_Envio ModoEnvio { get; set; }
        public int TotalComprobantes { get; set; }
        public Estatus_Solicitud EstatusSolicitud { get; set; }
        public bool Metadatos { get; set; }
        public bool CFDI { get; set; }
        public bool CheckMetadatos { get; set; }
        public bool CheckCFDI { get; set; }
        public bool CheckSolicitudesSAT { get; set; }
        public double PorcentajeDescarga { get; set; }
        public string Mensaje { get; set; }
        public int IdProject { get; set; }
        public string NombreProyecto { get; set; }
        public Tipo_Repaso TipoRepaso { get; set; }
        public int IdRepaso { get; set; }
        public bool IsACheck { get; set; }
        public bool IsAHistoric { get; set; }
        public int AnalysisID { get; set; }
        public DateTime LastStatusUpdate { get; set; }
        public bool IsScheduled { get; set; }
        public bool IsRescheduled { get; set; }
        public int ScheduledDocumentID { get; set; }
        public string ParentUserRequest { get; set; }
        public bool DownloadedMetadata { get; set; }
        public bool ByWebScraping { get; set; }
        public DateTime ProcessingStartDate { get; set; }
        public RequestPriority Priority { get; set; }

        public object Clone()
        {
            return MemberwiseClone();
        }
    }
}
