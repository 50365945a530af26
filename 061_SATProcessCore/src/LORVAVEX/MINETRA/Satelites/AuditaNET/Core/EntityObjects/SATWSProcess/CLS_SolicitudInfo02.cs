using System;
using SATProcessCore.EntityObjects.Enums;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    /// <summary>
    /// A SAT request as the request lists show it: the stored request plus its general state and
    /// the colour that marks it.
    /// </summary>
    public class CLS_SolicitudInfo02
    {
        /// <summary>
        /// The request statuses (same numbers as SolicitudSAT.Status), named for display.
        /// </summary>
        public enum Estatus
        {
            Nueva = SolicitudSAT.Status.Nueva,
            Aceptada = SolicitudSAT.Status.Aceptada,
            EnProceso = SolicitudSAT.Status.EnProceso,
            Terminada = SolicitudSAT.Status.Terminada,
            Error = SolicitudSAT.Status.Error,
            Rechazada = SolicitudSAT.Status.Rechazada,
            Vencida = SolicitudSAT.Status.Vencida,
            Descargando = SolicitudSAT.Status.Descargando,
            Extrayendo = SolicitudSAT.Status.Extrayendo,
            Importando = SolicitudSAT.Status.Importando,
            EsperaDescarga = SolicitudSAT.Status.EsperaDescarga,
            Importada = SolicitudSAT.Status.Importada,
            DescargaFallida = SolicitudSAT.Status.DescargaFallida,
            ExtraccionFallida = SolicitudSAT.Status.ExtraccionFallida,
            ImportacionFallida = SolicitudSAT.Status.ImportacionFallida,
            Recuperacion = SolicitudSAT.Status.Recuperacion,
            Recuperando = SolicitudSAT.Status.Recuperando,
            EsperaRecuperacion = SolicitudSAT.Status.EsperaRecuperacion,
            RecuperacionFallida = SolicitudSAT.Status.RecuperacionFallida,
            Recuperada = SolicitudSAT.Status.Recuperada,
            Descargada = SolicitudSAT.Status.Descargada,
            NoRespondida = SolicitudSAT.Status.NoRespondida,
            Detenido = SolicitudSAT.Status.Detenido,
            NoLogrado = SolicitudSAT.Status.NoLogrado,
            PorDividir = SolicitudSAT.Status.PorDividir,
            Desconocido = SolicitudSAT.Status.Desconocido,
            EnColaDescarga = SolicitudSAT.Status.EnColaDescarga,
            PorDescargar = SolicitudSAT.Status.PorDescargar,
            Extraido = SolicitudSAT.Status.Extraido,
            Finalizado = SolicitudSAT.Status.Finalizado,
            PorExtraer = SolicitudSAT.Status.PorExtraer,
            PorImportar = SolicitudSAT.Status.PorImportar,
            DetenidoPorEntorno = SolicitudSAT.Status.DetenidoPorEntorno,
            DetenidoPorSAT = SolicitudSAT.Status.DetenidoPorSAT,
            ExtraccionDetenidaPorEntorno = SolicitudSAT.Status.ExtraccionDetenidaPorEntorno,
            PaqueteIcompleto = SolicitudSAT.Status.PaqueteIcompleto,
            ImportacionDetenidaPorEntorno = SolicitudSAT.Status.ImportacionDetenidaPorEntorno,
            aFinalizar = SolicitudSAT.Status.aFinalizar,
            Reintento = SolicitudSAT.Status.Reintento,
            NoEncontrada = SolicitudSAT.Status.NoEncontrada,
            ErrorInterno = SolicitudSAT.Status.ErrorInterno,
            Dividida = SolicitudSAT.Status.Dividida,
            Expirada = SolicitudSAT.Status.Expirada,
            DivisionMaximaAlcanzada = SolicitudSAT.Status.DivisionMaximaAlcanzada,
            Descartada = SolicitudSAT.Status.Descartada
        }

        public int Id { get; set; }
        public DateTime FechaSolicitud { get; set; }
        public DateTime FechaInicial { get; set; }
        public DateTime FechaFinal { get; set; }
        public string RFCSolicitante { get; set; }
        public string RFCEmisor { get; set; }
        public string RFCReceptor { get; set; }
        public string TipoComprobanteSolicitud { get; set; }
        public string TipoSolicitud { get; set; }
        public string IdSolicitud { get; set; }
        public string CodEstatus { get; set; }
        public string Mensaje { get; set; }
        public int NumVerificaciones { get; set; }
        public string EstatusGeneral { get; set; }
        public string ColorStatus { get; set; }
        public Estatus EstatusAuditaNET { get; set; }
        public string DescEstatusAuditaNET { get; set; }
        public int PrioridadEnCola { get; set; }
        public bool ImportClients { get; set; }
        public bool ImportEmployes { get; set; }
        public bool ImportProducts { get; set; }
        public bool ImportSuppliers { get; set; }
        public bool ImportEmployesProduct { get; set; }
        public bool ImportSuplierProduct { get; set; }
        public bool Overwrite { get; set; }
        public bool KeepFiles { get; set; }
        public int NumeroCFDIs { get; set; }
        public bool VerReporte { get; set; }
    }
}
