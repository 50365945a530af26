using LORVAVEX.EVRERA.Classes;
using SATProcessCore.DataLayer.Permissions;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.Global;
using System.Data;

namespace SATProcessCore.BusinessLayer.Permissions
{
    /// <summary>
    /// Chooses where project permissions are read from (Permisos.cfg, the corporate database or
    /// the licence service) and hands every call on to that source.
    /// </summary>
    public class CLS_ProjectPermissionFactory_BAL : IPermissions
    {
        /// <summary>
        /// Stored as a number in the service configuration (SourceData); 0, the default, is the file.
        /// </summary>
        public enum eSourceData
        {
            File = 0,
            SQLServer = 1,
            ABCP = 2,
            Service = 3
        }

        private readonly IPermissions Source;

        private CLS_ProjectPermissionFactory_BAL(IPermissions source)
        {
            Source = source;
        }

        /// <summary>
        /// Instance for the source the service is configured with.
        /// </summary>
        public static CLS_ProjectPermissionFactory_BAL GetPermissionsInstance()
        {
            return GetPermissionsInstance(CLS_ServiceSettings.SourcePermissions);
        }

        /// <summary>
        /// Service reads from the source saved by the configuration wizard.
        /// </summary>
        public static CLS_ProjectPermissionFactory_BAL GetPermissionsInstance(eSourceData sourceData)
        {
            switch (sourceData)
            {
                case eSourceData.SQLServer:
                    return new CLS_ProjectPermissionFactory_BAL(new CLS_ProjectPermissionCorp_DAL());
                case eSourceData.ABCP:
                    return new CLS_ProjectPermissionFactory_BAL(new CLS_ProjectPermissionABCP_DAL());
                case eSourceData.Service:
                    return GetPermissionsInstance((eSourceData)Properties.Settings.Default.SourcePermissionsData);
                default:
                    return new CLS_ProjectPermissionFactory_BAL(new CLS_ProjectPermissionFile_DAL());
            }
        }

        public ProjectPermission GetDefault(string sourceData = "") => Source.GetDefault(sourceData);

        public ProjectPermission GetByUserInitials(string userInitials, string sourceData = "") => Source.GetByUserInitials(userInitials, sourceData);

        public ProjectPermission GetByUserInitials(string userInitials, string module, string sourceData = "") => Source.GetByUserInitials(userInitials, module, sourceData);

        public Project GetProjectById(int projectId, string sourceData = "") => Source.GetProjectById(projectId, sourceData);

        public DataTable GetTableProjects(string userInitials, string sourceData = "") => Source.GetTableProjects(userInitials, sourceData);

        public bool Save(ProjectPermission permissions) => Source.Save(permissions);

        public CLS_USUARIO GetUserByInitials(string Initials) => Source.GetUserByInitials(Initials);
    }
}
