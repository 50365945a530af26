namespace ConnectorSATCore.EntityObjects.Interfaces
{
    /// <summary>
    /// The result of downloading one package: the SAT's code and message and where the zip was
    /// written.
    /// </summary>
    public interface IDescarga
    {
        string IdSolicitud { get; set; }
        string RFCSolicitante { get; set; }
        string IdPaquete { get; set; }
        string CodEstatus { get; set; }
        string Mensaje { get; set; }
        string NombreZip { get; set; }
        string RutaZip { get; set; }
    }
}
