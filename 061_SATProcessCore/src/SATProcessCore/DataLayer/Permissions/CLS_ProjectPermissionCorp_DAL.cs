/*
 * Reads a user's project permissions from a central SQL Server database whose connection comes
 * from CONFIG_CORP. The public GetByUserInitials runs one batch that joins direct and group grants
 * into the user's project list. It then issues one more query per project to fill three connection
 * strings, and it drops each project whose Ebook connection cannot be verified. GetTableProjects
 * flattens that result into a DataTable, and GetProjectById builds a single project the same way.
 * Each query against the database runs under the static LockObject, which all instances share.
 */
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.EntityObjects.Permissions;
using System;
using System.Data;
using System.IO;
using System.Text;
using static LORVAVEX.EVRERA.GLOBAL;

namespace SATProcessCore.DataLayer.Permissions
{
    public class CLS_ProjectPermissionCorp_DAL :  IPermissions
    {
        /// <summary>
        /// Marker file that must sit in the application base directory, or construction fails.
        /// </summary>
        private readonly string ConsoftCorpConnectionFile = "ConsoftCorp.sys";
        /// <summary>
        /// Static and public, so every instance, and any other code that locks it, shares one lock.
        /// The nested methods lock it again while it is already held; C# locks are reentrant on the
        /// same thread, so this does not deadlock.
        /// </summary>
        public static object LockObject = new object();


        public CLS_ProjectPermissionCorp_DAL()
        {
            if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConsoftCorpConnectionFile)))
            {
                throw new FileNotFoundException("No se encontro el archivo ConsoftCorp.sys");
            }

            // CONFIG_CORP is read only while its Server is still empty, so later instances reuse
            // the values already loaded.
            if (string.IsNullOrEmpty(CONFIG_CORP.Server))
            {
                CONFIG_CORP.Read();
            }
        }

        /// <summary>
        /// Get Default Permissions
        /// </summary>
        /// <returns>New Permission </returns>
        public ProjectPermission GetDefault(string fileName = "")
                => new ProjectPermission();

        public ProjectPermission GetByUserInitials(string userInitials, string fileName = "")
        {
            try
            {
                lock (LockObject)
                {
                    var projectPermission = new ProjectPermission();
                    // The user record only fills the three user fields; a missing user leaves them
                    // null, and projects are still loaded by initials.
                    var user = CLS_USUARIO.GetUsuaurioByIniciales_(userInitials);

                    projectPermission.UserInitials = user?.Iniciales;
                    projectPermission.UserLogin = user?.Login;
                    projectPermission.UserPassword = user?.Password;

                    // Calls the private one-argument overload that runs the SQL batch; the
                    // optional fileName argument is not used.
                    foreach (DataRow row in GetByUserInitials(userInitials).Rows)
                    {
                        var project = new Project()
                        {
                            Id = Convert.ToInt32(row["PROJECTID"].ToString()),
                            Name = row["PROJECTNAME"].ToString(),
                            Key = row["PROJECTKEY"].ToString()
                        };
                        // One further query per project, by PROJECTID; a project with no
                        // DBPROJECTS row keeps its connection strings unset.
                        SetConnectionsString(project);

                        projectPermission.Projects.Add(project);
                    }

                    // The connection check for each project runs while LockObject is still held,
                    // so other callers wait until all checks finish.
                    return RemoveProjectsWithOutConnection(projectPermission);
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Procedimiento para obtener el Dataable de proyectos
        /// </summary>
        public DataTable GetTableProjects(string userInitials, string sourceData)
        {
            try
            {
                var result = ProjectTable.GetStructure();

                // Rows are added as returned; the UNION in the query has already removed repeated
                // project keys.
                foreach (var proyecto in GetByUserInitials(userInitials, sourceData).Projects)
                {
                    result.Rows.Add(proyecto.Id, proyecto.Name, proyecto.EbookConnectionString);
                }

                return result;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Keeps only projects whose Ebook connection string passes VerifyDatabaseConnection; an
        /// exception from that check ends the whole call.
        /// </summary>
        private ProjectPermission RemoveProjectsWithOutConnection(ProjectPermission permission)
        {
            var result = new System.Collections.Generic.List<Project>();
            foreach (var project in permission.Projects)
            {
                if (SqlHelper.VerifyDatabaseConnection(project.EbookConnectionString))
                {
                    result.Add(project);
                }
            }
            permission.Projects = result;
            return permission;
        }

        private DataTable GetByUserInitials(string userInitials)
        {
            try
            {
                lock (LockObject)
                {
                    var sqlCmd = new StringBuilder();

                    // Initials go into the batch as a literal with single quotes doubled, the
                    // usual T-SQL escape, so a'b becomes 'a''b'.
                    sqlCmd.AppendLine($"DECLARE @USUARIO NVARCHAR(50)" +
                                $"; SET @USUARIO='{ userInitials?.Replace("'", "''") }';");

                    // Direct grants: the PROJECTKEY values the user is permitted, renamed
                    // PROJECTID for the union below.
                    sqlCmd.AppendLine($"SELECT PROJECTKEY AS PROJECTID " +
                                $"INTO #UP FROM DBPROJECTPERMIT " +
                                $"WHERE INICIALES=@USUARIO AND PERMIT=1");

                    // The user's groups, matched on INICPW.
                    sqlCmd.AppendLine($"SELECT GROUP_NAME INTO #USERGROUPS " +
                                $"FROM DBREL_GROUP_USER WHERE INICPW=@USUARIO");

                    // Group grants: projects permitted to any of those groups.
                    sqlCmd.AppendLine($"SELECT PROJECT_CODE AS PROJECTID " +
                                $"INTO #GP FROM DBPROJECT_PERMIT_GROUPS " +
                                $"INNER JOIN #USERGROUPS ON PERMIT=1 AND GROUP_CODE=GROUP_NAME");



                    // UNION rather than UNION ALL, so a project granted both directly and through
                    // a group appears once.
                    sqlCmd.AppendLine($"SELECT PROJECTID INTO #P FROM #UP UNION SELECT PROJECTID FROM #GP");

                    // The join compares the collected keys with DBPROJECTS.PROJECTKEY; COLLATE
                    // DATABASE_DEFAULT stops the temp-table and database collations from
                    // conflicting in that comparison.
                    sqlCmd.AppendLine($"SELECT DBPROJECTS.PROJECTNAME, DBPROJECTS.PROJECTID, DBPROJECTS.PROJECTKEY " +
                                    $"INTO #PROJECTS FROM #P " +
                                    $"INNER JOIN DBPROJECTS ON #P.PROJECTID COLLATE DATABASE_DEFAULT=DBPROJECTS.PROJECTKEY");

                    // The configured current project is excluded and escaped like the initials;
                    // this is the only SELECT that returns rows, since the statements after it
                    // just drop the temp tables.
                    sqlCmd.AppendLine($"SELECT * FROM #PROJECTS WHERE PROJECTID<>'{CONFIG.ProjectCode?.Replace("'", "''")}'");

                    sqlCmd.AppendLine("DROP TABLE #UP");

                    sqlCmd.AppendLine("DROP TABLE #USERGROUPS");
                    sqlCmd.AppendLine("DROP TABLE #GP");
                    sqlCmd.AppendLine("DROP TABLE #P");
                    sqlCmd.AppendLine("DROP TABLE #PROJECTS");
                    return SqlHelper.ExecuteDatatable(sqlCmd.ToString(), CONFIG_CORP.DbConsoftConnectionString, 999);
                }
            }
            catch (Exception ex)
            {
                // Only the message of the original error is kept, under the
                // GetProjectsWithModuleByUser prefix.
                throw new Exception($"GetProjectsWithModuleByUser: {ex.Message}");
            }
        }

        /// <summary>
        /// Get Permissions By UserInitials and Module
        /// </summary>
        public ProjectPermission GetByUserInitials(string userInitials, string moduleName, string fileName = "")
        {
            try
            {
                var objPermission = new ProjectPermission();

                return objPermission;

            }
            catch (Exception)
            {
                throw;
            }
        }

        public bool Save(ProjectPermission permission)
        {
            try
            {
                return true;

            }
            catch (Exception)
            {
                throw;
            }
        }

        public Project GetProjectById(int projectId, string sourceData = "")
        {
            try
            {
                lock (LockObject)
                {
                    // Returns null when no row matches.
                    DataTable result = SqlHelper.ExecuteDatatable($"SELECT * FROM DBPROJECTS WHERE PROJECTID={projectId}", CONFIG_CORP.DbConsoftConnectionString, 999);

                    if (result == null || result.Rows.Count == 0)
                    {
                        return null;
                    }

                    // Decrypted entity built from the first row; any further matching rows are
                    // ignored.
                    var project = new CLS_Project().GetEntityObjectDecrypt(result.Rows[0]);


                    // The project name comes from ConfigurationName.
                    var proyecto = new Project()
                    {
                        Id = project.Id,
                        Name = project.ConfigurationName,
                        Key = project.ProjectKey,
                    };
                    // Queries DBPROJECTS again for the same id to fill the connection strings.
                    SetConnectionsString(proyecto);

                    return proyecto;
                }
            }
            catch (Exception)
            {
                throw;
            }
        }


        /// <summary>
        /// Fills the Ebook, Estuder and Password connection strings in place from the decrypted
        /// DBPROJECTS row; when no row matches, the project is left unchanged.
        /// </summary>
        private void SetConnectionsString(Project project)
        {
            try
            {
                lock (LockObject)
                {
                    DataTable result = SqlHelper.ExecuteDatatable($"SELECT * FROM DBPROJECTS WHERE PROJECTID={project.Id}", CONFIG_CORP.DbConsoftConnectionString, 999);

                    if (result != null && result.Rows.Count > 0)
                    {
                        var prjInfo = new CLS_Project().GetEntityObjectDecrypt(result.Rows[0]);

                        project.EbookConnectionString = SqlHelper.BuildSQLConnectionString(prjInfo.EbookServer, prjInfo.EbookUser, prjInfo.EbookPassword, prjInfo.EbookDatabase);
                        project.EstuderConnectionString = SqlHelper.BuildSQLConnectionString(prjInfo.EstuderServer, prjInfo.EstuderUser, prjInfo.EstuderPassword, prjInfo.EstuderDatabase);
                        project.PasswordConnectionString = SqlHelper.BuildSQLConnectionString(prjInfo.PasswordServer, prjInfo.PasswordUser, prjInfo.PasswordPassword, prjInfo.PasswordDatabase);
                    }
                }
            }
            catch (Exception ex)
            {
                // Wraps the whole exception text, stack trace included, and not just its message.
                throw new Exception($"SetConnectionsString: {ex}");
            }
        }

        public CLS_USUARIO GetUserByInitials(string Initials)
        {
            try
            {
                // Uses GetUsuaurioByIniciales_, the same lookup that fills the user fields in
                // GetByUserInitials.
                return CLS_USUARIO.GetUsuaurioByIniciales_(Initials);
            }
            catch (Exception)
            {
                throw;
            }
        }
    }
}
