using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    /// <summary>
    /// One change of investigation status of a listed RFC, as the article 69 window (xANP200111) fills it from the rows
    /// it has just changed and saves it through CLS_HistorialEstatusInvestigacionArticulo69BAL.
    /// </summary>
    public class CLS_HistorialEstatusInvestigacionArticulo69Info
    {
        public int Id { get; set; }
        public string RFC { get; set; }
        public string Estatus { get; set; }
        public string Tipo { get; set; }
        public string Comentarios { get; set; }
        public DateTime FechaModificacionEstatus { get; set; }
        public string Origen { get; set; }
    }
}
