using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper
{
    /// <summary>
    /// Paper's outbox (book OutBoxIPaper, which the comparison procedure SP_Aud_PaperComparativo02 reads), written from
    /// its caller, AuditaNET's comparison window xANP100017, which records each notification mail it sends.
    /// </summary>
    public class CLS_OutBoxPaper_BAL
    {
        public const string BookName = "OutBoxIPaper";

        private static string Connection => PROCNASA.GLOBAL.CONFIG.SystemConnectionString;

        /// <summary>Adds the mail to the outbox; returns its number.</summary>
        public int Insert(CLS_OutBoxPaper_Info Info)
        {
            List<CLS_FieldValues> values = new List<CLS_FieldValues>
            {
                new CLS_FieldValues("Remitente", Info.Remitente ?? string.Empty, FieldType.varchar),
                new CLS_FieldValues("Destinatario", Info.Destinatario ?? string.Empty, FieldType.varchar),
                new CLS_FieldValues("DestinatarioCC", Info.DestinatarioCC ?? string.Empty, FieldType.varchar),
                new CLS_FieldValues("Asunto", Info.Asunto ?? string.Empty, FieldType.varchar),
                new CLS_FieldValues("ContenidoMensaje", Info.ContenidoMensaje ?? string.Empty, FieldType.varchar),
                new CLS_FieldValues("FechaEnvio", Info.FechaEnvio.ToString("yyyy-MM-dd HH:mm:ss"), FieldType.DateTime),
                new CLS_FieldValues("EstatusEnvio", Info.EstatusEnvio ? "1" : "0", FieldType.bit),
                new CLS_FieldValues("RFCProveedorPaper", Info.RFCProveedorPaper ?? string.Empty, FieldType.varchar),
                new CLS_FieldValues("ProveedorPaper", Info.ProveedorPaper ?? string.Empty, FieldType.varchar),
                new CLS_FieldValues("DoctoPago39", Info.DoctoPago39 ?? string.Empty, FieldType.varchar),
            };
            return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, values, null, Connection);
        }
    }
}
