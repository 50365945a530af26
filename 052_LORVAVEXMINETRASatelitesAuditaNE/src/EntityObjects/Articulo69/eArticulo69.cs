namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    /// <summary>
    /// Which SAT list a verification reads: article 69 or article 69-B, as the Articulo69 windows pass it (0 and 1) to
    /// the data classes, which pick the list's book by it.
    /// </summary>
    public enum eArticulo69
    {
        Articulo69 = 0,
        Articulo69B = 1
    }
}
