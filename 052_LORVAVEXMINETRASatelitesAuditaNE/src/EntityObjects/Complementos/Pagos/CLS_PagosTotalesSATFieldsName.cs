namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
    /// <summary>
    /// Column names of the totals of the SAT payment complements (version 2.0): each one the base name with the SAT suffix, as in the other SAT books; Id keeps NUM_DOC, the key column of every book.
    /// </summary>
    public class CLS_PagosTotalesSATFieldsName : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_PagosTotales.FieldNames
    {
    }
}
