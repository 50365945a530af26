namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    /// <summary>
    /// Whose flagged RFCs (articles 69 and 69-B) a query lists: the origins of the Articulo69 windows' combo, in its
    /// order (Todos, Proveedores, Clientes), whose index the windows pass.
    /// </summary>
    public enum TipoConsulta
    {
        Ambos = 0,
        Proveedores = 1,
        Clientes = 2
    }
}
