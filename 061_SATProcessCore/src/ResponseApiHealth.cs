// Clase de respuesta para el endpoint de salud/estado del servicio
public class ResponseApiHealth
{
    /// <summary>
    /// Plain data carrier for the health response. Every member is settable and none has a default
    /// value.
    /// </summary>
    public string ServiceName { get; set; }
    public string ServicePublicName { get; set; }
    public string ProviderType { get; set; }
    public string ServiceAccess { get; set; }
    public string Status { get; set; }
    public string StatusDetails { get; set; }
    public int ResponseTime { get; set; }
    public int StatusValue { get; set; }
}
