/// <summary>
/// Defaults are the file name logger.txt and a size limit of 10 * 1024 * 1024 = 10,485,760 bytes.
/// </summary>
public class LoggerConfiguration
{
    /// <summary>
    /// Nombre del archivo de log
    /// </summary>
    public string LogFileName { get; set; } = "logger.txt";

    /// <summary>
    /// Tamaño máximo del archivo de log en bytes (default: 10MB)
    /// </summary>
    public long MaxFileSizeBytes { get; set; } = 10 * 1024 * 1024;
}
