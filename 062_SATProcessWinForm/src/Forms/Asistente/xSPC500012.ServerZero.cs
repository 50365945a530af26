/*
 * Reads this machine's ServerZero service configuration and syncs the form's project selection
 * with the SATProcess web service. GetConfigZerverZero finds the service's installation folder and
 * reads the first configuration row of its XML file. UpdateProjectInformationOnWS makes sure a
 * central project record exists, then creates or updates one child record per selected project and
 * sets its monitored flag. VerifyChangesInProjects compares TempProjects with
 * projectPermission.Projects to tell whether the selection changed.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.BusinessLayer.Permissions;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using SATProcessCore.BusinessLayer.Management;
using LORVAVEX.EVRERA.DataAccess;
using ServerZeroCore.Global;
using ServerZeroCore.EntityObjects;
using System.Xml.Serialization;
using System.Data;
using System.IO;
using ServerZeroCore;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;

namespace SATProcessWinForm.Forms.Asistente
{
    public partial class xSPC500012 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region XFRBusinessLayer

        private ServerZeroCore.EntityObjects.CLS_GeneralConfig_Info GetConfigZerverZero()
        {
            ServerZeroCore.EntityObjects.CLS_GeneralConfig_Info iReturn = null;
            try
            {
                // Finds the installation folder of the ServerZeroService process; without one
                // there is no config file to read, so the method returns null.
                string sPath = GetPathProcess("ServerZeroService");
                if (string.IsNullOrWhiteSpace(sPath))
                {
                    return null;
                }
                sPath = System.IO.Path.Combine(sPath, "CONFIG", "ServerZeroConfig.xml");

                // If the file does not exist, iReturn is still null, so a missing file and an
                // empty configuration both return null.
                if (File.Exists(sPath))
                {
                    string sFile = Funciones.FileReadAllText(sPath, 10000);
                    // Strips the default namespace declaration from the text so that the
                    // DS_Configuration serializer reads the elements without that namespace.
                    sFile = sFile.Replace("xmlns=\"http://tempuri.org/DS_Configuration.xsd\"", "");
                    XmlSerializer x = new XmlSerializer(typeof(DS_Configuration));
                    DS_Configuration iDSConfig;

                    using (TextReader reader = new StringReader(sFile))
                    {
                        iDSConfig = (DS_Configuration)x.Deserialize(reader);
                    }

                    // Returns null unless the first GeneralConfig table has at least one row; only
                    // that first row is used.
                    if (iDSConfig == null || iDSConfig.GeneralConfig.Count <= 0 || iDSConfig.GeneralConfig.First().Table == null || iDSConfig.GeneralConfig.First().Table.Rows.Count <= 0)
                    {
                        return null;
                    }

                    DataRow row = iDSConfig.GeneralConfig.First().Table.Rows[0];
                    iReturn = new ServerZeroCore.EntityObjects.CLS_GeneralConfig_Info();

                    // Each field is copied only if its column exists, so older files with fewer
                    // columns still load. A DBNull value in ClientPort, IsMonitorable or
                    // ServicePort makes the Convert call throw.
                    if (row.Table.Columns.Contains("ClientAlias"))
                    {
                        iReturn.ClientAlias = row["ClientAlias"].ToString();
                    }

                    if (row.Table.Columns.Contains("ClientHostName"))
                    {
                        iReturn.ClientHostName = row["ClientHostName"].ToString();
                    }

                    if (row.Table.Columns.Contains("ClientPort"))
                    {
                        iReturn.ClientPort = Convert.ToInt32(row["ClientPort"]);
                    }

                    if (row.Table.Columns.Contains("IsMonitorable"))
                    {
                        iReturn.IsMonitorable = Convert.ToBoolean(row["IsMonitorable"]);
                    }

                    if (row.Table.Columns.Contains("ServicePort"))
                    {
                        iReturn.ServicePort = Convert.ToInt32(row["ServicePort"]);
                    }

                    if (row.Table.Columns.Contains("WinUser"))
                    {
                        iReturn.WinUser = row["WinUser"].ToString();
                    }
                }

                return iReturn;
            }
            catch (Exception ex)
            {
                // Any failure, including bad XML or a failed conversion, surfaces as one Exception
                // whose message is prefixed with the method name.
                throw new Exception("GetConfigZerverZero: " + ex.Message);
            }
        }

        private void UpdateProjectInformationOnWS(List<Project> projects, bool delete)
        {
            // An empty list returns before any web service call is made.
            if (!projects.Any())
            {
                return;
            }

            CLS_ProjectManager_BAL ws = new CLS_ProjectManager_BAL();
            CLS_Project iProjectBAL = new CLS_Project();

            // The central project id comes from CONFIG.ProjectCode, and Convert.ToInt32 throws if
            // that code is not numeric.
            int projectId = Convert.ToInt32(CONFIG.ProjectCode);
            SATProcessCore.SATProcessWS.CLS_ProjectConfiguration_Info central = ws.SATProcessWS.GetProject(projectId);

            //si no encuentra el proyecto se crea
            if (central == null)
            {
                // No central record exists yet, so one is created with IsCentral set, and the id
                // returned by SaveProject is stored back on it.
                central = new SATProcessCore.SATProcessWS.CLS_ProjectConfiguration_Info()
                {
                    License = CONFIG.LicenseSerial,
                    ProjectId = projectId,
                    IsCentral = true,
                    InstallationPath = ConfigurationInfo?.InstallationPath,
                    GlobalConnectionString = CONFIG.SystemConnectionString
                };

                central.Id = ws.SATProcessWS.SaveProject(central);
            }

            //lista de proyectos conectados a la central
            List<SATProcessCore.SATProcessWS.CLS_ProjectConfiguration_Info> infoProjects = ws.SATProcessWS.GetProjects(projectId, false)?.ToList();
            foreach (Project project in projects)
            {
                // Projects without a system record are skipped, because their connection details
                // cannot be built.
                CLS_ProjectInfo projectInfo = iProjectBAL.GetProjectFromSys(project.Id);
                if (projectInfo == null)
                {
                    continue;
                }

                string connectionString = SqlHelper.BuildSQLConnectionString(projectInfo.EbookServer, projectInfo.EbookUser, projectInfo.EbookPassword, projectInfo.EbookDatabase);

                // Matches an existing child record by ProjectId. If GetProjects returned null,
                // infoProjects is null and every project gets a new record.
                SATProcessCore.SATProcessWS.CLS_ProjectConfiguration_Info infoProject = infoProjects?.Find(x =>
                    x.ProjectId == project.Id);
                // Only a new record receives the freshly built connection string. An existing
                // record keeps the one it already has.
                if (infoProject == null)
                {
                    //si no encuentra el proyecto lo crea
                    infoProject = new SATProcessCore.SATProcessWS.CLS_ProjectConfiguration_Info()
                    {
                        License = CONFIG.LicenseSerial,
                        ProjectId = project.Id,
                        IsCentral = false,
                        CentralProjectId = projectId,
                        ConnectionString = connectionString,
                        InstallationPath = ConfigurationInfo?.InstallationPath,
                        GlobalConnectionString = CONFIG.SystemConnectionString
                    };
                }

                // Deleting does not remove the record: delete=true saves it with Monitored=false,
                // and delete=false saves it with Monitored=true.
                infoProject.Monitored = !delete;
                infoProject.Id = ws.SATProcessWS.SaveProject(infoProject);
            }
        }

        #endregion XFRBusinessLayer

        /// <summary>
        /// Verifica si se han realizado cambios con respecto a la configuración de los proyectos
        /// anterior versus la actual
        /// </summary>
        /// <returns>Ha cambios = true, No hay cambios = false</returns>
        private bool VerifyChangesInProjects()
        {
            try
            {
                // Any exception thrown inside the try block makes the method report no changes.
                if (this.TempProjects == null && this.TempProjects.Count <= 0)
                {
                    return false;
                }

                // A different number of projects means a change. For example, two temporary
                // projects against three current ones returns true.
                if (this.TempProjects.Count != this.projectPermission.Projects.Count)
                {
                    return true;
                }

                // With equal counts, any temporary project id missing from the current list means
                // a change. For example, ids {1,2} against {1,3} returns true at id 2.
                foreach (Project iProject in this.TempProjects)
                {
                    if (this.projectPermission.Projects.Find(x => x.Id == iProject.Id) == null)
                    {
                        return true;
                    }
                }

                return false;
            }
            catch
            {
                return false;
            }
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Releases the designer components only on an explicit Dispose; the base class is
            // always disposed.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
