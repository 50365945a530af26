using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper
{
    /// <summary>
    /// A notification mail that Paper's comparison window (AuditaNET's xANP100017) sent to a supplier about a payment
    /// document, as its outbox (book OutBoxIPaper, CLS_OutBoxPaper_BAL) keeps it; Id is its NUM_DOC.
    /// </summary>
    public class CLS_OutBoxPaper_Info
    {
        public int Id { get; set; }
        public string Remitente { get; set; }
        public string Destinatario { get; set; }
        public string DestinatarioCC { get; set; }
        public string Asunto { get; set; }
        public string ContenidoMensaje { get; set; }
        public DateTime FechaEnvio { get; set; }
        public bool EstatusEnvio { get; set; }
        public string RFCProveedorPaper { get; set; }
        public string ProveedorPaper { get; set; }
        public string DoctoPago39 { get; set; }
    }
}
