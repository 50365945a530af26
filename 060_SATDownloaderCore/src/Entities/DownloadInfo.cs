/*
 * Holds the settings of one download run: date window, emitted and received choices, output and
 * certificate folders, Rfc and Ciec. CLS_Execute fills it from command tokens and passes it to
 * PhpProcess.RunProcess.
 */
using System;
using SATDownloaderCore.Entities.Enums;

namespace SATDownloaderCore.Entities
{
    public class DownloadInfo
    {
        public DownloadInfo()
        {
            // CLS_Execute never changes this, so every run it builds keeps AMBOS.
            TypeDownloand = TypeDownloand.AMBOS;
        }

        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public bool Emited { get; set; }
        public bool Received { get; set; }
        public string OutputFolder { get; set; }
        public string CerFolder { get; set; }
        public string Rfc { get; set; }
        public string Ciec { get; set; }
        public TypeDownloand TypeDownloand { get; set; }
        /// <summary>
        /// What the scripts run by a PhpProcess instance download.
        /// </summary>
        public DownloadType DownloadType { get; set; }
    }
}
