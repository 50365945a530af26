/*
 * Holds service-wide settings: installation path, user names, service type, data source, port,
 * expiration hours, the parallel counts for downloads, extractions and importations, and the list
 * of scheduled tasks.
 */
using System.Collections.Generic;

namespace SATProcessCore.EntityObjects.Configuration.Service
{
    public class CLS_Configuration_Info
    {
        public string InstallationPath { get; set; }
        public string MinetraUserName { get; set; }
        public string MinetraUserInitials { get; set; }
        public Enums.eServiceType ServiceType { get; set; }
        public int SourceData { get; set; }
        public string WindowsUser { get; set; }
        public int Port { get; set; }
        public int ExpirationHours { get; set; }
        public int ParallelDownloads { get; set; }
        public int ParallelExtractions { get; set; }
        public int ParallelImportations { get; set; }
        public List<CLS_Task_Info> Tasks { get; set; }

        /// <summary>
        /// Tasks starts as an empty list, so callers can add to it without a null check.
        /// </summary>
        public CLS_Configuration_Info()
        {
            Tasks = new List<CLS_Task_Info>();
        }
    }
}
