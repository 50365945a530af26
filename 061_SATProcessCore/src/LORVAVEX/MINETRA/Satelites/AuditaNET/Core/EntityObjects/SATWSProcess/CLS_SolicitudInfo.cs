/*
 * Describes one SAT download request: date range, requesting, issuing and receiving RFCs, SAT
 * identifiers and result codes, internal status, import options, queue and split settings, and
 * tracking flags. The status lives in the integer Status, and EstatusAuditaNET exposes the same
 * value as the SolicitudSAT.Status enum. InvoiceType is derived from RFCReceptor. Clone gives a
 * field-by-field copy, and FieldNames maps properties to their columns.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    using ConnectorSATCore.EntityObjects.Interfaces;
    using SATProcessCore.EntityObjects.Enums;
    using System;
    using System.Diagnostics;

    /// <summary>
    /// The debugger summary shows the SAT request id, the SAT result code and the enum status.
    /// </summary>
    [DebuggerDisplay("Solicitud: {IdSolicitud} | CodeResult: {CodEstatus} | Status: {EstatusAuditaNET}")]
    public class CLS_SolicitudInfo : ICloneable, ISolicitud
    {
        #region - Properties -

        public int Id { get; set; }
        public DateTime FechaSolicitud { get; set; }
        public DateTime FechaInicial { get; set; }
        public DateTime FechaFinal { get; set; }
        public string RFCSolicitante { get; set; }
        public string RFCEmisor { get; set; }
        public string RFCReceptor { get; set; }
        public string TipoSolicitud { get; set; }
        public string IdSolicitud { get; set; }
        public string CodEstatus { get; set; }
        public string Mensaje { get; set; }
        public int NumVerificaciones { get; set; }
        /// <summary>
        /// Has no storage of its own: it reads and writes Status through a cast, so setting either
        /// property changes both. An integer with no matching enum member still casts without
        /// error.
        /// </summary>
        public SolicitudSAT.Status EstatusAuditaNET { get { return (SolicitudSAT.Status)Status; } set { Status = (int)value; } }
        public string DescEstatusAuditaNET { get; set; }
        public int Status { get; set; }
        public string DescripcionStatus { get; set; }
        public bool Overwrite { get; set; }

        // Importación
        public bool ImportClients { get; set; }
        public bool ImportSuppliers { get; set; }
        public bool ImportProducts { get; set; }
        public bool ImportEmployes { get; set; }
        public bool ImportSuplierProduct { get; set; }
        public bool ImportEmployesProduct { get; set; }
        public bool KeepFiles { get; set; }

        public int NumeroCFDIs { get; set; }
        public int PrioridadEnCola { get; set; }
        public bool VerReporte { get; set; }
        public int ProjectId { get; set; }
        public string IdSolicitudUsuario { get; set; }
        public string Padre { get; set; }
        public bool Procesando { get; set; }

        public bool ByWebScraping { get; set; }

        public bool SplitByMetadata { get; set; }

        #region - Tracking -
        /// <summary>
        /// None of these tracking flags has a column in FieldNames.
        /// </summary>
        public bool Sent { get; set; }
        public bool Verified { get; set; }
        public bool Downloaded { get; set; }
        public bool Imported { get; set; }
        public bool Processed { get; set; }
        #endregion - Tracking -

        public bool IsValid { get; set; }

        /// <summary>
        /// Emited when RFCReceptor is null or whitespace, Received otherwise. For example, a
        /// request with only RFCEmisor set counts as emitted invoices.
        /// </summary>
        public SolicitudSAT.InvoiceType InvoiceType { get { return string.IsNullOrWhiteSpace(this.RFCReceptor) ? SolicitudSAT.InvoiceType.Emited : SolicitudSAT.InvoiceType.Received; } }

        public int NivelDivision { get; set; }

        /// <summary>
        /// MemberwiseClone copies every field. All fields are value types or strings, so the copy
        /// shares nothing that can be changed through the original.
        /// </summary>
        public object Clone()
        {
            return this.MemberwiseClone() as CLS_SolicitudInfo;
        }
        #endregion - Properties -

        #region - Nombre de campos en la base de datos -

        /// <summary>
        /// Several properties have no column here, among them Status, DescEstatusAuditaNET,
        /// DescripcionStatus, ProjectId, Procesando, the tracking flags and IsValid.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string FechaSolicitud = "FechaSolicitud";
            public const string FechaInicial = "FechaInicial";
            public const string FechaFinal = "FechaFinal";
            public const string RFCSolicitante = "RFCSolicitante";
            public const string RFCEmisor = "RFCEmisor";
            public const string RFCReceptor = "RFCReceptor";
            public const string TipoSolicitud = "TipoSolicitud";
            public const string IdSolicitud = "IdSolicitud";
            public const string CodEstatus = "CodEstatus";
            public const string Mensaje = "Mensaje";
            public const string EstatusAuditaNET = "EstatusAuditaNET";
            public const string NumVerificaciones = "NumVerificaciones";
            public const string ImportClients = "ImportClients";
            public const string ImportSuppliers = "ImportSuppliers";
            public const string ImportProducts = "ImportProducts";
            public const string ImportEmployes = "ImportEmployes";
            public const string ImportSuplierProduct = "ImportSuplierProduct";
            public const string ImportEmployesProduct = "ImportEmployesProduct";
            public const string Overwrite = "Overwrite";
            public const string KeepFiles = "KeepFiles";
            public const string NumeroCFDIs = "NumeroCFDIs";
            public const string PrioridadEnCola = "PrioridadEnCola";
            public const string VerReporte = "VerReporte";
            public const string IdSolicitudUsuario = "IdSolicitudUsuario";
            public const string Padre = "Padre";
            public const string NivelDivision = "NivelDivision";
            public const string ByWebScraping = "ByWebScraping";
            public const string SplitByMetadata = "SplitByMetadata";
        }

        #endregion - Nombre de campos en la base de datos -
    }
}
