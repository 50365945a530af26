// The ERP interface's settings window, which AuditaNET's payment windows and AuditaNetWinForms' ERP reconciliation
// (xERP120010) open; its content stands nowhere in the repository. Built in AuditaNetWinForms, which AuditaNET references.
using LORVAVEX.MINETRA.WinForms;

namespace AuditaNET.Forms.ERP
{
    public class xERP110010 : eBookGeneralRibbonForm
    {
    }
}
