namespace ConnectorSATCore.EntityObjects.Interfaces
{
    /// <summary>
    /// One package of a download request, as the SAT names it.
    /// </summary>
    public interface IPaquete
    {
        string IdPaquete { get; set; }
    }
}
