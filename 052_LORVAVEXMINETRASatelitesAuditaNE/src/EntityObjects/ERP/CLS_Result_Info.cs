namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP
{
    /// <summary>
    /// The outcome of loading one ERP payments file, written from AuditaNET's payments load (CLS_PagosERP): whether the
    /// file's company is the signed-in one, whether its check found errors, and whether any load so far failed.
    /// </summary>
    public class CLS_Result_Info
    {
        public bool IsItCompany { get; set; }

        public bool HasError { get; set; }

        public bool ErrorLoad { get; set; }
    }
}
