/*
 * Permission and project lookup contract. Most methods take an optional sourceData argument, and
 * the contract also covers saving permissions and finding a user by initials.
 */
using LORVAVEX.EVRERA.Classes;
using SATProcessCore.EntityObjects.Permissions;
using System.Data;

namespace SATProcessCore.DataLayer.Permissions
{
    public interface IPermissions
    {
        ProjectPermission GetDefault(string sourceData = "");
        ProjectPermission GetByUserInitials(string userInitials, string sourceData = "");

        /// <summary>
        /// Narrows the user-initials lookup to one module.
        /// </summary>
        ProjectPermission GetByUserInitials(string userInitials, string module, string sourceData = "");

        Project GetProjectById(int projectId, string sourceData = "");

        DataTable GetTableProjects(string userInitials, string sourceData = "");

        bool Save(ProjectPermission permissions);

        CLS_USUARIO GetUserByInitials(string Initials);
    }
}
