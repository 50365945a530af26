/*
 * Download kinds; static PhpProcess.RunProcess passes the chosen name to the script.
 */
namespace SATDownloaderCore.Entities
{
    public enum TypeDownloand
    {
        XML = 0,
        METADATOS = 1,
        AMBOS = 2,
    }
}
