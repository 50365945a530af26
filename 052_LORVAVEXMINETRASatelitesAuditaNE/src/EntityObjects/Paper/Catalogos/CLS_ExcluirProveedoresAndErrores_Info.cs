namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos
{
    /// <summary>
    /// A supplier that Paper's comparison leaves out (book ExcluirProveedoresAndErrores), written from its callers: AuditaNET's
    /// Paper suppliers window, which records the excluded suppliers, and the comparison procedure SP_Aud_PaperComparativo02
    /// (CLS_Reports_BAL), which skips the suppliers recorded with the exclusion type ExcluirProveedor.
    /// </summary>
    public class CLS_ExcluirProveedoresAndErrores_Info
    {
        /// <summary>Why a supplier stands in the book: excluded by the user, or left out of the comparison.</summary>
        public enum TipoExclusionPaper
        {
            Excluido,
            ExcluirProveedor
        }

        public int Id { get; set; }

        public string NumProveedor { get; set; }

        public string RFCProveedor { get; set; }

        public string Proveedor { get; set; }

        public string MotivoExclusion { get; set; }

        public string TipoExclusion { get; set; }
    }
}
