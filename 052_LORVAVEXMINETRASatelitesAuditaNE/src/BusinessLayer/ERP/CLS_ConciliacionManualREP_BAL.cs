using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP
{
    /// <summary>
    /// The payments reconciled or un-reconciled by hand (book of CLS_ConciliacionManualREP_DAL, the columns of CLS_ConciliacionManualREP_Info), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_ConciliacionManualREP_BAL
    {
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, CLS_ConciliacionManualREP_DAL.BookName, "Conciliación manual de complementos de pago", "NoDocumentoPago", "UUID", "Descripcion", "MensajeAnterior", "ErrorAnterior", "Accion", "Fecha:FECHA", "Usuario");
        }
    }
}
