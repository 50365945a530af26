/*
 * Resolves project connection settings and filters the projects a user may open.
 * ChangeConfig99Connection reads a project id from a "[ProjectId=N]" argument. It looks the
 * project up locally or through the license service, writes its three connection strings into
 * GLOBAL.CONFIG, and ends the process if the eBook database can't be reached.
 * GetProjectsWithAuditaNET calls GetProjectsByInitials for the signed-in user's permitted
 * projects, then GetEbookConnectionString for each row, keeping only reachable projects whose
 * eBook database has a header table. Both helpers load GLOBAL.CONFIG_CORP from the .sys file on
 * first use, before querying the corporate database.
 */
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace AuditaNET.Classes
{
	public class CLS_Functions
	{

        public CLS_Functions()
		{
		}

		/// <summary>
		/// Wraps the id in the same "[ProjectId=N]" form that the list overload parses, so 42
		/// becomes "[ProjectId=42]".
		/// </summary>
		public static void ChangeConfig99Connection(int ProjectId)
		{			
			string[] commandLineArgs = new string[1]
			{
				string.Format("[ProjectId={0}]", ProjectId)
			};
			CLS_Functions.ChangeConfig99Connection(new List<string>(commandLineArgs));
		}

		public static void ChangeConfig99Connection(List<string> paramList)
		{
			try
			{

				if (paramList != null && paramList.Count > 0)
				{

					// Only the first argument containing the marker is used; any others are
					// ignored.
					string prm = paramList.Find(x => x.Contains("[ProjectId="));
					if (!string.IsNullOrEmpty(prm))
					{
						// Takes the first run of digits, so "[ProjectId=42]" yields "42"; with no
						// digit the value is empty, Convert.ToInt32 throws, and the catch below
						// handles it.
						string projNum = System.Text.RegularExpressions.Regex.Match(prm, @"\d+").Value;

						// The local system lookup comes first; the license service is asked only
						// when that returns null.
						CLS_ProjectInfo projInfo = new CLS_Project().GetProjectFromSys(Convert.ToInt32(projNum));


						CLS_LicenseServiceProxy o_Lic = new CLS_LicenseServiceProxy();
						o_Lic.LicenseServiceActive();
						if (projInfo == null) { projInfo = o_Lic.GetProject(Convert.ToInt32(projNum)); }

						// The globals change only for a project with a positive Id; otherwise the
						// previous connection strings stay and are what the retry loop checks.
						if (projInfo != null && projInfo.Id>0)
						{
							GLOBAL.CONFIG.ProjectName = projInfo.ConfigurationName;
							GLOBAL.CONFIG.LicenseSerial = projInfo.LicenseSerial;
							GLOBAL.CONFIG.LicenseObjectId = projInfo.LicenseObjectId;
							GLOBAL.CONFIG.ProjectCode = projInfo.Id.ToString();

							GLOBAL.CONFIG.SystemConnectionString = SqlHelper.BuildSQLConnectionString(projInfo.EbookServer, projInfo.EbookUser, projInfo.EbookPassword, projInfo.EbookDatabase);
							GLOBAL.CONFIG.EstuderConnectionString = SqlHelper.BuildSQLConnectionString(projInfo.EstuderServer, projInfo.EstuderUser, projInfo.EstuderPassword, projInfo.EstuderDatabase);
							GLOBAL.CONFIG.PassConnectionString = SqlHelper.BuildSQLConnectionString(projInfo.PasswordServer, projInfo.PasswordUser, projInfo.PasswordPassword, projInfo.PasswordDatabase);

							// The CONN_STRING_* aliases mirror the new strings: SIST gets the
							// Estuder connection, PASS the password one, and BOOK the system
							// (eBook) one.
							GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
							GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
							GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;                              
						}
						int intentos = 0;
						// Makes up to three checks, each failure followed by a 2-second sleep, so
						// about 6 seconds pass before giving up.
						while(intentos < 3 && !SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
						{
							Thread.Sleep(2000);
							intentos++;

						}

						if(intentos>=3)
						{
							MessageBox.Show(string.Format("No fue posible contectarse al proyecto especificado: {0}",projNum));
							// Exit code 0 ends the process right after the message.
							Environment.Exit(0);
						}
					}
				}
			}
			catch (Exception ex)
			{
				// Exceptions are only written to the console, so callers see no error.
				Console.WriteLine(ex.Message);
			}
		}

		
        /// <summary>
        /// Obtiene ls cadenas de conexión de los proyectos que tienen AuditaNET
        /// </summary>
        public static DataTable GetProjectsWithAuditaNET()
        {
            try
            {
                var o_MaestraDataLayer = new CLS_MAESTRA();
                DataTable dtAllProjects = GetProjectsByInitials(GLOBAL.gUsuario.Iniciales);
                dtAllProjects.Columns.Add(new DataColumn("EbookConnection", typeof(string)));
                if (dtAllProjects == null || dtAllProjects.Rows.Count <= 0) { throw new Exception("No se obtuvieron los registros de ConsofCorp"); }

                // Walks backward so that RemoveAt does not shift the rows still to be visited.
                for (int iProyect = dtAllProjects.Rows.Count - 1; iProyect >= 0; iProyect--)
                {
                    string EbookConnection = GetEbookConnectionString(Convert.ToInt32(dtAllProjects.Rows[iProyect]["PROJECTID"]));
                    // Projects whose eBook database can't be reached are dropped.
                    if (!SqlHelper.VerifyDatabaseConnection(EbookConnection)) { dtAllProjects.Rows.RemoveAt(iProyect); continue; }
                    o_MaestraDataLayer.ConnectionString = EbookConnection;
                    // A blank header table name for the "gMaestraSAT" key drops the project; the
                    // rows that remain keep their connection string in the added EbookConnection
                    // column.
                    if (string.IsNullOrWhiteSpace(o_MaestraDataLayer.GetHeaderTableName("gMaestraSAT")))
                    {
                        dtAllProjects.Rows.RemoveAt(iProyect);
                        continue;
                    }
                    else dtAllProjects.Rows[iProyect]["EbookConnection"] = EbookConnection;
                }
                return dtAllProjects;
            }
            catch (Exception ex)
            {
                // Prefixes the method name; only the inner message is carried into the new
                // exception.
                throw new Exception("GetProjectsWithAuditaNET: " + ex.Message);
            }
        }

        /// <summary>
        /// Obtiene ls cadenas de conexión de los proyectos que tienen un usuario asignado
        /// </summary>
        public static DataTable GetProjectsByInitials(string userInitials)
        {
            try
            {
                // The corporate config is loaded only while its server is blank; a missing .sys
                // file throws an empty exception, which the catch below wraps.
                if (string.IsNullOrWhiteSpace(GLOBAL.CONFIG_CORP.DbConsoftServer))
                {
                    string sFile = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ConsoftCorp.sys");
                    if (System.IO.File.Exists(sFile))
                    {
                        GLOBAL.CONFIG_CORP = new LORVAVEX.EVRERA.BusinessLayer.CLS_ConfigCorp("ConsoftCorp", AppDomain.CurrentDomain.BaseDirectory);
                        GLOBAL.CONFIG_CORP.Read();
                    }
                    else { throw new Exception(); }
                }
                var sQuery = new StringBuilder();
                // Single quotes are doubled so the initials stay inside the SQL string literal;
                // null initials become an empty string.
                sQuery.AppendLine($"DECLARE @USUARIO NVARCHAR(50); SET @USUARIO='{(userInitials ?? string.Empty).Replace("'", "''")}';");
                sQuery.AppendLine("SELECT PROJECTKEY AS PROJECTID INTO #UP FROM DBPROJECTPERMIT WHERE INICIALES=@USUARIO AND PERMIT=1");
                sQuery.AppendLine("SELECT GROUP_NAME INTO #USERGROUPS FROM DBREL_GROUP_USER WHERE INICPW=@USUARIO");
                sQuery.AppendLine("SELECT PROJECT_CODE AS PROJECTID INTO #GP FROM DBPROJECT_PERMIT_GROUPS INNER JOIN #USERGROUPS ON PERMIT=1 AND GROUP_CODE=GROUP_NAME");
                // UNION merges direct and group permissions and removes duplicate project ids.
                sQuery.AppendLine("SELECT PROJECTID INTO #P FROM #UP UNION SELECT PROJECTID FROM #GP");
                // COLLATE DATABASE_DEFAULT lets the temp-table column compare with
                // DBPROJECTS.PROJECTKEY when their collations differ.
                sQuery.AppendLine("SELECT DBPROJECTS.PROJECTNAME, DBPROJECTS.PROJECTID  INTO #PROJECTS FROM #P INNER JOIN DBPROJECTS ON #P.PROJECTID COLLATE DATABASE_DEFAULT=DBPROJECTS.PROJECTKEY");
                sQuery.AppendLine("SELECT * FROM #PROJECTS");
                sQuery.AppendLine("DROP TABLE #UP");
                sQuery.AppendLine("DROP TABLE #USERGROUPS");
                sQuery.AppendLine("DROP TABLE #GP");
                sQuery.AppendLine("DROP TABLE #P");
                sQuery.AppendLine("DROP TABLE #PROJECTS");

                // The result has PROJECTNAME and PROJECTID, where PROJECTID is
                // DBPROJECTS.PROJECTID for the row whose PROJECTKEY matched.
                return SqlHelper.ExecuteDatatable(sQuery.ToString(), GLOBAL.CONFIG_CORP.DbConsoftConnectionString);

            }
            catch (Exception ex)
            {
                throw new Exception("GetProjectsWithModuleByUser: " + ex.Message);
            }

        }

        /// <summary>
        /// Obtiene la cadena de conexión de eBook del proyecto basado en el projectID 
        /// </summary>
        public static string GetEbookConnectionString(int projectID, string ExecutionPth = "")
        {
            try
            {
                // ExecutionPth only chooses the folder that holds the .sys file; a blank value
                // means the application base directory.
                if (string.IsNullOrWhiteSpace(ExecutionPth)) ExecutionPth = AppDomain.CurrentDomain.BaseDirectory;
                if (string.IsNullOrWhiteSpace(GLOBAL.CONFIG_CORP.DbConsoftServer))
                {
                    string sFile = System.IO.Path.Combine(ExecutionPth, "ConsoftCorp.sys");
                    if (System.IO.File.Exists(sFile))
                    {
                        GLOBAL.CONFIG_CORP = new LORVAVEX.EVRERA.BusinessLayer.CLS_ConfigCorp("ConsoftCorp", ExecutionPth);
                        GLOBAL.CONFIG_CORP.Read();
                    }
                    else { throw new Exception(); }
                }

                // projectID is an int, so the interpolated filter is always numeric.
                DataTable dtProject = SqlHelper.ExecuteDatatable($"SELECT * FROM DBPROJECTS WHERE PROJECTID={projectID}", GLOBAL.CONFIG_CORP.DbConsoftConnectionString);
                if (dtProject != null && dtProject.Rows.Count > 0)
                {
                    // Only the first matching row is used, and its credentials are decrypted
                    // before the eBook connection string is built.
                    CLS_ProjectInfo o_Project = new CLS_Project().GetEntityObjectDecrypt(dtProject.Rows[0]);
                    return SqlHelper.BuildSQLConnectionString(o_Project.EbookServer, o_Project.EbookUser, o_Project.EbookPassword, o_Project.EbookDatabase);
                }

                // Returns an empty string when no project matches; GetProjectsWithAuditaNET then
                // passes that to VerifyDatabaseConnection.
                return string.Empty;
            }
            catch (Exception ex)
            {
                // Uses ex.ToString, so the wrapped message carries the inner exception's type and
                // stack trace as well.
                throw new Exception($"getProject: {ex.ToString()}");
            }

        }
    }
}
