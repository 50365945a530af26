/*
 * Resolves the projects the current global user may access, and per-project data from them,
 * through the permissions instance created in the constructor. findProjects filters the user's
 * projects by ProjectID. connectionByProject maps a project id to its eBook connection string.
 * findCustomerByProject builds on connectionByProject to load the company record from that
 * project's database. Each method writes a tag and the message to the CustomLogger singleton on
 * failure and then rethrows.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.DataLayer.Permissions;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.Exceptions.Errors;
using SATProcessCore.Global;
using SATProcessCore.Infraestructure.Database.ConsoftDB.Interfaces;
using SATProcessCore.Infraestructure.Logger;
using SATProcessCore.Shared.Errors;
using System;
using System.Collections.Generic;
using System.Security.Cryptography.X509Certificates;

namespace SATProcessCore.Infraestructure.Database.ConsoftDBProjects
{
    public class ConnectionProjects
    {
        private readonly CustomLogger Logger = CustomLogger.Instance;
        private IPermissions permissions;
        /// <summary>
        /// Zero means no filter: findProjects then returns every project the user has.
        /// </summary>
        public int ProjectID { get; set; }
        public ConnectionProjects()
        {
            permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
        }

        /// <summary>
        /// Permissions are looked up by the initials of the global current user, with an empty
        /// second argument. For example, with ProjectID 3 the result is a new list holding only
        /// projects whose Id is 3, which may be empty. With ProjectID 0 it is the permission
        /// object's own list.
        /// </summary>
        public List<Project> findProjects()
        {
            try
            {
                ProjectPermission UserPermissions = permissions.GetByUserInitials(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales, "");
                List<Project> projects = ProjectID == 0 ? UserPermissions.Projects : UserPermissions.Projects.FindAll(x => x.Id == ProjectID);
                return projects;
            }
            catch (Exception e)
            {
                // The bracketed tag names in these log lines differ from the method names, so a
                // search for a method name won't find its log entries.
                Logger.Error("[ConectorByProjects -> listProjects]");
                Logger.Error(e.Message);
                throw e;
            }
        }

        /// <summary>
        /// Calls GetProjectById again on each use, so nothing is cached between calls.
        /// </summary>
        public string connectionByProject(int projectId)
        {
            try
            {
                var project = permissions.GetProjectById(projectId);
                string cc = project.EbookConnectionString;
                return cc;
            }
            catch (Exception e)
            {
                Logger.Error("[CustomersByProjects -> connection]");
                Logger.Error(e.Message);
                throw e;
            }
        }

        /// <summary>
        /// Points a new CLS_CompaniaBAL at the project's connection string, then asks it for the
        /// company information stored in that database.
        /// </summary>
        public CLS_CompaniaInfo findCustomerByProject(int projectId)
        {
            try
            {
                string cc = connectionByProject(projectId);
                CLS_CompaniaBAL cls_compania = new CLS_CompaniaBAL { ConnectionString = cc };
                CLS_CompaniaInfo companiaInfo = cls_compania.GetCompaniaInfo();
                return companiaInfo;
            }
            catch (Exception e)
            {
                Logger.Error("[CustomersByProjects -> customer]");
                Logger.Error(e.Message);
                throw e;
            }
        }
    }
}
