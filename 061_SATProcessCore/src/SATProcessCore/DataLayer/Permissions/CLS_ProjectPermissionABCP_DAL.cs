/*
 * Builds a user's project permissions for the ABCP source from the locally stored project
 * configuration and a license service, and most other permission operations are unsupported here.
 * Every public read goes through GetFromWebService. It loads the configuration for a user and
 * project, asks the license service for the projects under the license serial, and merges each
 * configured row with its license entry into a Project that carries three connection strings. A
 * failure there yields null, which GetTableProjects turns into an empty table and GetProjectById
 * into null. The constructor creates both collaborators and calls LicenseServiceActive once,
 * before any lookup.
 */
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using SATProcessCore.BusinessLayer.Management;
using SATProcessCore.EntityObjects.Management;
using SATProcessCore.EntityObjects.Permissions;
using System;
using System.Data;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using SATProcessCore.Global;

namespace SATProcessCore.DataLayer.Permissions
{
    public class CLS_ProjectPermissionABCP_DAL : IPermissions
    {
        private readonly CLS_ProjectManager_BAL ProjectManagerBAL;
        private readonly CLS_LicenseServiceProxy LicenseServiceBAL;
        /// <summary>
        /// Message carried by every NotImplementedException thrown in the unsupported region below.
        /// </summary>
        private readonly string ErrorMessage = "Esta funcion no es compatible con el tipo de fuente en uso (ABCP)";

        public CLS_ProjectPermissionABCP_DAL()
        {
            ProjectManagerBAL = new CLS_ProjectManager_BAL();
            LicenseServiceBAL = new CLS_LicenseServiceProxy();

            if(LicenseServiceBAL != null)
                LicenseServiceBAL.LicenseServiceActive();
        }

        public ProjectPermission GetByUserInitials(string userInitials, string sourceData = "")
        {
            // Only the user varies; the project always comes from CONFIG.ProjectCode, and a
            // non-numeric code makes Convert.ToInt32 throw outside the lookup's try block, so that
            // error reaches the caller.
            return GetFromWebService(userInitials, Convert.ToInt32(CONFIG.ProjectCode));
        }

        public ProjectPermission GetDefault(string sourceData = "")
        {
            // Uses the initials of the current gUsuario user together with the configured project
            // code.
            return GetFromWebService(gUsuario.Iniciales, Convert.ToInt32(CONFIG.ProjectCode));
        }

        public Project GetProjectById(int projectId, string sourceData = "")
        {
            // Can return null when the lookup fails, and then no project is returned.
            var permission = GetFromWebService(gUsuario.Iniciales, projectId);
            // A permission that loaded but has no project with this id also gives null, because
            // Find returns the default.
            return permission?.Projects.Find(x => x.Id == projectId);
        }

        public DataTable GetTableProjects(string userInitials, string sourceData = "")
        {
            // Starts from the shared project table layout, filled in the order Id, Name, Ebook
            // connection string.
            var result = ProjectTable.GetStructure();
            var permission = GetByUserInitials(userInitials, sourceData);
            // A failed lookup is returned as an empty table rather than as an error.
            if (permission == null)
                return result;
            foreach (var project in permission.Projects)
            {
                // Skips ids already present, keeping the first, so configuration rows 7, 7, 9
                // produce two table rows.
                if (result.Select($"PROJECTID = {project.Id}").Length == 0)
                {
                    result.Rows.Add(project.Id, project.Name, project.EbookConnectionString);
                }
            }
            return result;
        }

        /// <summary>
        /// userInitials and projectId only select the configuration; the user fields below always
        /// come from gUsuario, with fixed fallback values when it is null.
        /// </summary>
        private ProjectPermission GetFromWebService(string userInitials, int projectId)
        {
            try
            {
                var projectPermission = new ProjectPermission()
                {
                    UserInitials = gUsuario?.Iniciales ?? "LORVAVEX",
                    UserLogin = gUsuario?.Login ?? "LORVAVEX",
                    UserPassword = gUsuario?.Password ?? "XXXX"
                };

                // Whether the required files exist only decides which message is thrown when no
                // configuration is found.
                bool existFile = Funciones.VerifyRequiredFiles();

                ProjectConfig projectConfig = ProjectManagerBAL.GetConfiguration(userInitials, projectId);

                if (projectConfig == null && !existFile)
                {
                    throw new Exception("No se ha configurado el servicio, por favor ejecute el asistente de instalación");
                }
                else if(projectConfig == null & existFile)
                {
                    throw new Exception("Se requiere correr el asistente para actualizar la configuración");
                }
                
                projectPermission.ProjectConfig = projectConfig;

                // The serial from CONFIG wins; the configuration's License is used only when
                // CONFIG or its LicenseSerial is null. A null service or reply leaves every
                // project with an empty key and empty Estuder and Password connection strings.
                var projectInfos = LicenseServiceBAL?.GetProjects(CONFIG?.LicenseSerial ?? projectConfig.License);
                var projects = new System.Collections.Generic.List<Project>();
                // Each configuration row becomes one Project, even when the license service does
                // not list it.
                foreach (DataRow row in projectConfig.ProjectsTable.Rows)
                {
                    var projectCode = Convert.ToInt32(row["PROJECTID"]);
                    var projectKey = string.Empty;
                    string connectionStringPassword = string.Empty;
                    string connectionStringEstuder = string.Empty;

                    var projectInfo = projectInfos?.Find(x => x.Id == projectCode);
                    if (projectInfo != null)
                    {
                        projectKey = projectInfo.ProjectKey;
                        connectionStringPassword = SqlHelper.BuildSQLConnectionString(
                            projectInfo.PasswordServer,
                            projectInfo.PasswordUser,
                            projectInfo.PasswordPassword,
                            projectInfo.PasswordDatabase
                            );

                        connectionStringEstuder = SqlHelper.BuildSQLConnectionString(
                            projectInfo.EstuderServer,
                            projectInfo.EstuderUser,
                            projectInfo.EstuderPassword,
                            projectInfo.EstuderDatabase
                            );
                    }
                    // The Ebook string comes from the row's ConnectionString column, while the
                    // other two come from the license entry.
                    var project = new Project
                    {
                        Id = projectCode,
                        Name = row["PROJECTNAME"].ToString(),
                        Key = projectKey,
                        EbookConnectionString = row["ConnectionString"].ToString(),
                        EstuderConnectionString = connectionStringEstuder,
                        PasswordConnectionString = connectionStringPassword
                    };

                    projects.Add(project);
                }

                projectPermission.Projects = projects;

                return projectPermission;
            }
            catch (Exception)
            {
                // Any exception, including the two configuration messages above, is dropped here,
                // and only null reaches the caller.
                return null;
            }
        }

        #region Functions Not Compatible
        /// <summary>
        /// Get Permissions By UserInitials and Module
        /// </summary>
        public ProjectPermission GetByUserInitials(string userInitials, string module, string sourceData = "")
        {
            throw new NotImplementedException(ErrorMessage);
        }

        public CLS_USUARIO GetUserByInitials(string Initials)
        {
            throw new NotImplementedException(ErrorMessage);
        }

        public bool Save(ProjectPermission permissions)
        {
            throw new NotImplementedException(ErrorMessage);
        }
        #endregion
    }
}
