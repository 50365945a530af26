/*
 * Holds service-wide settings and state in static members: the service user's identity and
 * credentials, host, port, alias, paths, central connection string, status, permission source and
 * configuration. Any code may read or assign these at any time. The lock guards only the
 * monitored-projects dictionary reference. DownloadParameters is fetched from storage again on
 * every read and is never kept in memory.
 */
using SATProcessCore.BusinessLayer.Service;
using System;
using System.Collections.Generic;
using System.Drawing.Design;
using System.Net.Mail;
using System.Management;
using System.Security.Cryptography;
using SATProcessCore.EntityObjects.AutomaticDownloadParams;
using SATProcessCore.DataLayer.Configuration.AutomaticDownloadParams;
using SATProcessCore.BusinessLayer.Configuration.AutomaticDownloadParams;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.EntityObjects.Configuration.Service;
using SATProcessCore.EntityObjects.Enums;

namespace SATProcessCore.Global
{
    public static class CLS_ServiceSettings
    {
        /// <summary>
        /// Guards reads and replacements of the _ProjectsMonitored reference. It is not used by any
        /// other member.
        /// </summary>
        static object LockObject = new object();
        private static Dictionary<int, ProjectSettings> _ProjectsMonitored = new Dictionary<int, ProjectSettings>();
        public static int ServicePort { get; set; }
        /// <summary>
        /// When the service started: set at start-up from Funciones.GetDateTimeNow() (Mexico
        /// time); until then, the machine's local time when the class was first used.
        /// </summary>
        public static DateTime ServiceStartDate { get; set; } = DateTime.Now;
        public static string ServiceHostName { get; set; }
        public static string ServiceUserInitials { get; set; }
        public static string ServiceUser { get; set; }
        public static string ServiceUserPassword { get; set; }
        public static string ServiceAlias { get; set; }
        public static string CentralConnectionString { get; set; }
        public static string PathInstallation { get; set; }
        public static string PathExecute { get; set; }
        /// <summary>
        /// The lock covers only fetching or swapping the reference. The dictionary that is returned
        /// is the shared instance, so adding or removing entries through it happens outside the
        /// lock.
        /// </summary>
        public static Dictionary<int, ProjectSettings> ProjectsMonitored { get { lock (LockObject) { return _ProjectsMonitored; } } set { lock (LockObject) { _ProjectsMonitored = value; } } }
        public static ProcessStatus ServiceStatus { get; set; }
        public static CLS_ProjectPermissionFactory_BAL.eSourceData SourcePermissions;
        /// <summary>
        /// Each read builds a new DAL and BAL pair and calls findOne. Two reads in a row therefore
        /// query twice and may return different objects.
        /// </summary>
        public static IAutomaticDownloadParamsInfo DownloadParameters
        {
            get
            {
                IAutomaticDownloadParamsDAL _oDAL = new CLS_AutomaticDownloadParams_DAL();
                CLS_AutomaticDownloadParams_BAL _oBAL = new CLS_AutomaticDownloadParams_BAL(_oDAL);
                return _oBAL.findOne();
            }
        }
        public static CLS_Configuration_Info ConfigurationInfo;
    }
}
