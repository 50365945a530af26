namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP
{
    /// <summary>
    /// A rule that leaves documents of a book out of the payments' reconciliation (a condition on a field of a section, or
    /// SQL), as its window (xERP170010) fills it; Id is its NUM_DOC.
    /// </summary>
    public class CLS_ExclusionesREP_Info
    {
        public int Id { get; set; }
        public string BookName { get; set; }
        public string condicional { get; set; }
        public string campo { get; set; }
        public string operador { get; set; }
        public string valor { get; set; }
        public string sql { get; set; }
        public string seccion { get; set; }
        public bool Estatus { get; set; }
    }
}
