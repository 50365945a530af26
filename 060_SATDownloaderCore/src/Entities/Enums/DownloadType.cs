namespace SATDownloaderCore.Entities.Enums
{
    /// <summary>
    /// Passed to the PHP scripts by name: the XML files, only the cancellations, or both.
    /// </summary>
    public enum DownloadType
    {
        OnlyCfdi = 0,
        OnlyCanceled = 1,
        Both = 2,
    }
}
