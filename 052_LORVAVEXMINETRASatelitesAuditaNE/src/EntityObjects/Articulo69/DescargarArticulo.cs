namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    /// <summary>
    /// The download of the SAT's article 69 lists: whose invoices (RFCs) the listed taxpayers are looked up in, as
    /// CLS_Articulo69DAL.GetBoletinados takes it (0 all, 1 suppliers, 2 clients).
    /// </summary>
    public class DescargarArticulo
    {
        public enum TipoFacturas
        {
            Todos = 0,
            Proveedor = 1,
            Clientes = 2
        }
    }
}
