/*
 * Looks up one project's eBook connection string when constructed. It gets a permissions instance
 * from CLS_ProjectPermissionFactory_BAL and reads EbookConnectionString from GetProjectById. The
 * string is read once and kept in ConnectionString, which callers may overwrite.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.DataLayer.Permissions;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.Exceptions.Errors;
using SATProcessCore.Global;
using SATProcessCore.Infraestructure.Database.ConsoftDB.Interfaces;
using SATProcessCore.Infraestructure.Logger;
using SATProcessCore.Shared.Errors;

namespace SATProcessCore.Infraestructure.Database.ConsoftDBProjects
{
    public class ConectorProjects
    {
        private IPermissions permissions;
        public string ConnectionString { get; set; }
        public ConectorProjects(int projectId)
        {
            permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
            ConnectionString = permissions.GetProjectById(projectId).EbookConnectionString;
        }
    }
}
