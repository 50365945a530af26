namespace ConnectorSATCore.EntityObjects.Interfaces
{
    /// <summary>
    /// One package of a download request, as the SAT names it.
    /// </summary>
    public interface IPaquete
    {
        string IdPaquete { get; set; }
        /// <summary>The package was already downloaded (SATProcessCore resumes a download with the rest).</summary>
        bool Downloaded { get; set; }
    }
}
