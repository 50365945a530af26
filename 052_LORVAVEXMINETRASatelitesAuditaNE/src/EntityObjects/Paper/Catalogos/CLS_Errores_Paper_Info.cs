namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos
{
    /// <summary>
    /// An error of Paper's catalogue of errors (book Errores_Paper, CLS_Errores_Paper_BAL): its code, its description and
    /// its reason, which the comparison shows as "Descripcion(Motivo)"; Id is its NUM_DOC.
    /// </summary>
    public class CLS_Errores_Paper_Info
    {
        public int Id { get; set; }
        public string Codigo { get; set; }
        public string Descripcion { get; set; }
        public string Motivo { get; set; }
    }
}
