/*
 * Opens the program's menu-driven screens and runs its command-line tasks, turning string
 * parameter lists into form settings, shared static settings or global CONFIG values before a form
 * is shown. Most form launchers end in performForm, which shows the form modeless when it has an
 * MDI parent and modal otherwise. VerifySelectProject and ChangeConfig99Connection read a
 * "[ProjectId=N]" parameter, look the project up locally and then remotely, rewrite the CONFIG
 * connection strings and end the process when the database cannot be reached. ChkAuto runs the
 * book-structure check with no UI, reporting progress and errors as ASCII text over a named pipe,
 * and then always exits. ClientStream must be connected by ChkAuto before ProgressPercent or
 * SendMessage run.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.IO.Pipes;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using AuditaNET.Classes;
using AuditaNET.Forms;
using AuditaNET.Forms.SATProcess;
using AuditaNET.Forms.SATWSProcess;
using AuditaNET.Properties;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using System.Text.RegularExpressions;
using AuditaNET.Forms.Articulo69;
using CLS_ProjectInfo = LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo;

namespace AuditaNET.Classes
{
    public partial class CLS_MenuOptions : BaseMenuOptions
    {

        /// <summary>
        /// Opens xANC110010_MISATIX with a satellite type taken from the first parameter: a null or
        /// empty list, or "1", selects SatelliteType.AuditaNET, and "0" selects
        /// SatelliteType.Guardata.
        /// </summary>
        private void performComprobantesImportados_misatix(List<string> m_ParameterList)
        {
            try
            {
                xANC110010_MISATIX frm = new xANC110010_MISATIX();

                // The branches are tried in order, so the null and empty checks protect the index
                // access below; any other first value, such as "2", leaves
                // CurrentSatellite_MISATIX as the form set it.
                if (m_ParameterList == null)
                    frm.CurrentSatellite_MISATIX = xANC110010_MISATIX.SatelliteType.AuditaNET;
                else if (m_ParameterList.Count == 0)
                    frm.CurrentSatellite_MISATIX = xANC110010_MISATIX.SatelliteType.AuditaNET;
                else if (m_ParameterList[0] == "1")
                    frm.CurrentSatellite_MISATIX = xANC110010_MISATIX.SatelliteType.AuditaNET;
                else if (m_ParameterList[0] == "0")
                    frm.CurrentSatellite_MISATIX = xANC110010_MISATIX.SatelliteType.Guardata;

                performForm(frm);
            }
            catch (Exception ev)
            {
                // Any failure while building or showing the form is reported in a message box
                // instead of reaching the menu caller.
                MessageBox.Show(string.Format("performComprobantesImportados_Generico:{0}", ev.Message));
            }
        }

        /// <summary>
        /// Runs the blacklist download form modally, with flags that make it start and update on
        /// its own.
        /// </summary>
        private void perfomDescargarListasNegras()
        {
            xANP200211 frm = new xANP200211();
            frm.ActualizarListasNegrasAutomatico = true;
            frm.AutoVerify = xANP200211.AutoStart.Yes;
            frm.WindowState = FormWindowState.Normal;
            frm.Size = new Size(290, 130);
            // Without a control box the window has no title-bar close button, so it goes away only
            // when the form closes itself; ShowDialog blocks the caller until then.
            frm.ControlBox = false;

            frm.ShowDialog();
        }

        /// <summary>
        /// Handles background-task responses by step name; the name is trimmed and upper-cased so
        /// that " mensajealsplash" also matches, and steps with any other name are ignored.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            string mssgLocal = e.Response.StepCustom.Trim().ToUpper();

            switch (mssgLocal)
            {
                case "MENSAJEALSPLASH":
                    // Replaces the splash text with the progress message while the task keeps
                    // running.
                    LoadingSplash.SetDescription(e.Response.MssgGral);
                    break;
                case "TERMINOPROCESO":

                    // The splash is hidden first, so it is gone before the blocking information
                    // box appears with the final message.
                    LoadingSplash.Hide();

                    MessageBox.Show(
                        e.Response.MssgGral,
                        "Información",
                        System.Windows.Forms.MessageBoxButtons.OK,
                        System.Windows.Forms.MessageBoxIcon.Information);
                    break;
            }
        }

        /// <summary>
        /// Expects at least four parameters: [1] is the tax id, [2] and [3] are the issued and
        /// received flags, and the date text is [0], or the last element when [2] is "S". Fewer
        /// elements throw an index error, and an empty date text exports nothing.
        /// </summary>
        private void ExportLineal(List<string> parametros)
        {
            DateTime FhaConsultaVal;
            string fechasStr = "";
            string nit = parametros[1];
            string emitidos = parametros[2];
            string recibidos = parametros[3];
           
            // Upper-casing makes "s" select the last element as well.
            if (emitidos.ToUpper() == "S")
            {
                fechasStr = parametros.Last();
            }
            else
            { 
                fechasStr = parametros[0];
            }
            // The current date format decides below whether the text is reformatted before
            // conversion.
            string DateFormat = CLS_DateTime.GetCurrentDateFormatsCustom();

            if (!String.IsNullOrEmpty(fechasStr))
            {
                // Only the first value of a comma-separated list is used: for "A,B" the export
                // date comes from A alone.
                if (fechasStr.Contains(","))
                {
                    string[] fechas = fechasStr.Split(',');

                    if (DateFormat != "dd/MM/yyyy")
                    {
                        // With any format other than dd/MM/yyyy the text is parsed, written back
                        // in the current format and converted again; both steps use
                        // current-culture parsing, so text that cannot be parsed throws.
                        FhaConsultaVal = Convert.ToDateTime(DateTime.Parse(fechas[0].ToString()).ToString(DateFormat));
                    }
                    else
                    {
                        FhaConsultaVal = Convert.ToDateTime(fechas[0]);
                    }
                }
                else
                {

                    if (DateFormat != "dd/MM/yyyy")
                    {
                        FhaConsultaVal = Convert.ToDateTime(DateTime.Parse(fechasStr).ToString(DateFormat));
                    }
                    else
                    {
                        FhaConsultaVal = Convert.ToDateTime(fechasStr);
                    }
                }

                // The single parsed date and the raw flag strings go to the exporter unchanged.
                CLS_InvoicesPagos exporter = new CLS_InvoicesPagos();
                exporter.ExportToExcelLineal(FhaConsultaVal, nit, emitidos, recibidos);

            }
        }

        /// <summary>
        /// A form with an MDI parent opens modeless and this call returns at once; any other form
        /// is modal and the call blocks until it closes.
        /// </summary>
        private void performForm(Form frm)
        {
            if (frm.MdiParent != null)
                frm.Show();
            else
                frm.ShowDialog();
        }

        /// <summary>
        /// Loads the project named by the first parameter containing "[ProjectId=" into CONFIG. The
        /// local project list is searched first and the remote service second, and the process ends
        /// if neither has the project or if its system database cannot be reached.
        /// </summary>
        private void VerifySelectProject(List<string> paramList)
        {
            if (paramList != null && paramList.Count > 0)
            {
                var projectParam = paramList.Find(x => x.Contains("[ProjectId="));

                if (!String.IsNullOrEmpty(projectParam))
                {
                    // Takes the first run of digits, so "[ProjectId=42]" gives "42"; when there
                    // are no digits the value is empty and Convert.ToInt32 below throws, which
                    // this method does not catch.
                    var projectId = Regex.Match(projectParam, @"\d+").Value;

                    CLS_ProjectInfo projectInfo = new CLS_Project().GetProjectFromSys(Convert.ToInt32(projectId));

                    if (projectInfo == null)
                    {
                        // The service client is disposed when the lookup block ends, on both the
                        // found and not-found paths.
                        using (Service servicio = new Service())
                        {
                            servicio.AuthSoapHdValue = new AuthSoapHd();
                            // Each credential goes through AES256_Decrypt and then Encrypt before
                            // it is placed in the SOAP header.
                            servicio.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_USERNAME"));
                            servicio.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_PASSWORD"));

                            var projectServiceInfo = servicio.GetProject(Convert.ToInt32(projectId));

                            if (projectServiceInfo == null)
                            {
                                MessageBox.Show(String.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", projectId));
                                // Environment.Exit ends the whole process here, so the return
                                // after it is not reached.
                                System.Environment.Exit(0);
                                return;
                            }
                            else
                            {
                                // The service result is copied into a local project object;
                                // IdSerial and LicenseSerial get fixed values instead of service
                                // fields, so CONFIG.LicenseCode becomes "0" for projects found
                                // this way.
                                projectInfo = new CLS_ProjectInfo();
                                projectInfo.EstuderDatabase = projectServiceInfo.EstuderDatabsase;
                                projectInfo.PasswordDatabase = projectServiceInfo.PasswordDatabase;
                                projectInfo.EbookDatabase = projectServiceInfo.EbookDatabase;
                                projectInfo.PasswordPassword = projectServiceInfo.PasswordPassword;
                                projectInfo.ConfigurationName = projectServiceInfo.ConfigurationName;
                                projectInfo.PasswordServer = projectServiceInfo.PasswordServer;
                                projectInfo.PasswordUser = projectServiceInfo.PasswordUser;
                                projectInfo.IdSerial = 0;
                                projectInfo.Id = projectServiceInfo.Id;
                                projectInfo.LicenseObjectId = projectServiceInfo.LicenseObjectId;
                                projectInfo.LicenseSerial = String.Empty;
                            }
                        }
                    }

                    // Server, user and password all come from the Password* fields, so the three
                    // connection strings built below share one server and one set of credentials.
                    CONFIG.DbEstuder = projectInfo.EstuderDatabase;
                    CONFIG.DbPass = projectInfo.PasswordDatabase;
                    CONFIG.DbSystem = projectInfo.EbookDatabase;
                    CONFIG.Password = projectInfo.PasswordPassword;
                    CONFIG.ProjectName = projectInfo.ConfigurationName;
                    CONFIG.Server = projectInfo.PasswordServer;
                    CONFIG.Username = projectInfo.PasswordUser;
                    CONFIG.LicenseCode = projectInfo.IdSerial.ToString();
                    CONFIG.ProjectCode = projectInfo.Id.ToString();
                    CONFIG.LicenseObjectId = projectInfo.LicenseObjectId;
                    CONFIG.LicenseSerial = projectInfo.LicenseSerial;

                    // A non-empty user name selects SQL login, for example server "S", user "u",
                    // password "p" and database "B" give "server=S;uid=u;pwd=p;database=B"; an
                    // empty one selects integrated security.
                    if (!String.IsNullOrEmpty(CONFIG.Username))
                    {
                        CONFIG.SystemConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbSystem.ToString().Trim());
                        CONFIG.PassConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbPass.ToString().Trim());
                        CONFIG.EstuderConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbEstuder.ToString().Trim());
                    }
                    else
                    {
                        CONFIG.SystemConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbSystem.ToString().Trim(), CONFIG.Server.ToString().Trim());
                        CONFIG.PassConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbPass.ToString().Trim(), CONFIG.Server.ToString().Trim());
                        CONFIG.EstuderConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbEstuder.ToString().Trim(), CONFIG.Server.ToString().Trim());
                    }

                    // The legacy names are mapped as SIST to the Estuder string, PASS to the Pass
                    // string and BOOK to the System string.
                    CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString;
                    CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString;
                    CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString;
                    CONFIG.CLAVE_SISTEMA = Resources.ProgramName;

                    // Only the system connection string is tested; a failure shows the project id
                    // and ends the process.
                    if (!SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString))
                    {
                        MessageBox.Show(String.Format("No fue posible contectarse al proyecto especificado: {0}", projectId));
                        System.Environment.Exit(0);
                    }
                }
            }
        }

        /// <summary>
        /// Loads the project named by the "[ProjectId=" parameter into CONFIG, trying the local
        /// list first and the license service second. Each database gets its own server, user and
        /// password, and the system database is tested up to three times before the process ends.
        /// </summary>
        private void ChangeConfig99Connection(List<string> paramList)
        {
            try
            {
                if (paramList != null && paramList.Count > 0)
                {
                    var projectParam = paramList.Find(x => x.Contains("[ProjectId="));

                    if (!String.IsNullOrEmpty(projectParam))
                    {
                        var projectId = Regex.Match(projectParam, @"\d+").Value;

                        CLS_ProjectInfo projectInfo = new CLS_Project().GetProjectFromSys(Convert.ToInt32(projectId));
                        CLS_LicenseServiceProxy licenseService = new CLS_LicenseServiceProxy();
                        // LicenseServiceActive runs for every call, even when the local list has
                        // the project and the proxy is not used afterwards.
                        licenseService.LicenseServiceActive();

                        if (projectInfo == null)
                        {
                            projectInfo = licenseService.GetProject(Convert.ToInt32(projectId));
                        }                        

                        // CONFIG changes only for a project with a positive Id; otherwise the
                        // connection strings already in CONFIG are the ones tested below.
                        if (projectInfo != null && projectInfo.Id > 0)
                        {
                            CONFIG.ProjectName = projectInfo.ConfigurationName;
                            CONFIG.LicenseSerial = projectInfo.LicenseSerial;
                            CONFIG.LicenseObjectId = projectInfo.LicenseObjectId;
                            CONFIG.ProjectCode = projectInfo.Id.ToString();

                            // Unlike VerifySelectProject, each database keeps its own server and
                            // credentials through BuildSQLConnectionString.
                            CONFIG.SystemConnectionString = SqlHelper.BuildSQLConnectionString(projectInfo.EbookServer, projectInfo.EbookUser, projectInfo.EbookPassword, projectInfo.EbookDatabase);
                            CONFIG.EstuderConnectionString = SqlHelper.BuildSQLConnectionString(projectInfo.EstuderServer, projectInfo.EstuderUser, projectInfo.EstuderPassword, projectInfo.EstuderDatabase);
                            CONFIG.PassConnectionString = SqlHelper.BuildSQLConnectionString(projectInfo.PasswordServer, projectInfo.PasswordUser, projectInfo.PasswordPassword, projectInfo.PasswordDatabase);
                            CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString;
                            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString;
                            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString;
                        }
                        // Each failed check is followed by a two-second sleep on the calling
                        // thread. Three failures bring the count to 3 and end the process after
                        // about six seconds; a success on the third try leaves the count at 2, and
                        // no fourth check is made.
                        int numericCount = 0;
                        while (numericCount < 3 && !SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString))
                        {
                            System.Threading.Thread.Sleep(2000);
                            numericCount++;
                        }

                        if (numericCount >= 3)
                        {
                            MessageBox.Show(String.Format("No fue posible contectarse al proyecto especificado: {0}", projectId));
                            System.Environment.Exit(0);
                        }                        
                    }
                }
            }
            catch (Exception ev)
            {
                // Any exception, including a parameter without digits, is shown and the process
                // ends, so a caller never continues with partly set CONFIG values.
                MessageBox.Show(string.Format("ChangeConfig99Connection:{0}", ev.Message));
                System.Environment.Exit(0);
            }
        }

        /// <summary>
        /// With a null list the user is asked to confirm the table check. With a list, the check
        /// runs without asking only when some element contains "AUTOSTART", matched
        /// case-sensitively and as a substring; any other list does nothing.
        /// </summary>
        public void PerformBookVerification(List<string> m_ParameterList)
        {
            bool IsAutoStart = true;
            try
            {
                ChkAuditaNET chk = new ChkAuditaNET();


                if (m_ParameterList == null)
                {
                    if (MessageBox.Show("¿Confirma que desea ejecutar el proceso de verificación de tabla?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        // The check runs on the calling thread while the progress form shows
                        // chk.ProgressTable; the using block disposes the form even when the check
                        // throws.
                        using (xFrmProgress frmProgress = new xFrmProgress(chk.ProgressTable))
                        {
                            frmProgress.Show();
                            chk.ExecuteAssemblyBookStructure();
                            frmProgress.Close();
                        }
                        MessageBox.Show("Proceso de verificación de tablas terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
                else
                {
                    if (m_ParameterList.FindAll(x => x.Contains("AUTOSTART")).Count > 0)
                    {
                        using (xFrmProgress frmProgress = new xFrmProgress(chk.ProgressTable))
                        {
                            frmProgress.Show();
                            chk.ExecuteAssemblyBookStructure();
                            frmProgress.Close();
                        }
                        MessageBox.Show("Proceso de verificación de tablas terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch (Exception ex)
            {
                if (IsAutoStart)
                    MessageBox.Show(String.Format("PerformBookVerification: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                else
                    System.Console.WriteLine(String.Format("PerformBookVerification: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Writes the embedded parameters resource to ParametrosAuditaNET.xml in the current
        /// working directory, which is not necessarily the executable's folder. Both branches
        /// produce the same file, and any exception ends the method without notice.
        /// </summary>
        private void CreateXMLParameters()
        {
            try
            {
                string FileName = String.Format(@"{0}\ParametrosAuditaNET.xml", Environment.CurrentDirectory);

                if (!File.Exists(FileName))
                {
                    StreamWriter stwXML;
                    stwXML = new StreamWriter(FileName);
                    stwXML.Write(Resources.ParametrosAuditaNET);
                    stwXML.Close();
                }
                else
                {
                    // An existing file is deleted first, so the new content fully replaces it.
                    File.Delete(FileName);
                    StreamWriter stwXML;
                    stwXML = new StreamWriter(FileName);
                    stwXML.Write(Resources.ParametrosAuditaNET);
                    stwXML.Close();
                }
            }
            catch
            {

            }
        }

        /// <summary>
        /// Requires a saved configuration row with a positive Id and a backup directory; otherwise
        /// the user is told to configure backups with F5.
        /// </summary>
        public void PerformBackUpDatabase()
        {
            CLS_ClientConfiguration estuderConfigBal = new CLS_ClientConfiguration();
            CLS_EstuderConfigurationInfo estuderConfigInfo = estuderConfigBal.GetConfig();
            if (estuderConfigInfo.Id > 0 && !String.IsNullOrEmpty(estuderConfigInfo.BackupDirectory))
            {
                if (MessageBox.Show("¿Confirma que desea ejecutar el proceso de respaldo de la base de datos?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    CLS_Project projectBAL = new CLS_Project();
                    // The backup uses the global CONFIG connection settings; a false result ends
                    // the method without any message.
                    if (projectBAL.BackupProject(CONFIG))
                    {
                        MessageBox.Show(String.Format("Respaldo generado correctamente.\n\nEl respaldo puede recuperarlo en los archivos que se encuentran en el servidor en el directorio [{0}]", estuderConfigInfo.BackupDirectory), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            else
            {
                MessageBox.Show("No ha completado la configuracion general del sistema. Presione la tecla F5 para configurar las opciones de respaldo.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Requires company information to exist before xANC100010 can open; without it the
        /// application is told to exit.
        /// </summary>
        private void performBrwoser()
        {
            CLS_CompaniaBAL bal = new CLS_CompaniaBAL();
            if (bal.GetCompaniaInfo() == null)
            {
                MessageBox.Show("Primero debe establecer la configuración de la empresa.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                // Application.Exit does not stop execution at once, so the return keeps the form
                // from opening while the application shuts down.
                Application.Exit();
                return;
            }

            performForm(new xANC100010());
        }

        /// <summary>
        /// Same company check as performBrwoser, then opens xANC200012.
        /// </summary>
        private void perform500Plus()
        {
            CLS_CompaniaBAL bal = new CLS_CompaniaBAL();
            if (bal.GetCompaniaInfo() == null)
            {
                MessageBox.Show("Primero debe establecer la configuración de la empresa.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                Application.Exit();
                return;
            }

            performForm(new xANC200012());
        }

        /// <summary>
        /// Every argument is optional, and each one is applied only when non-empty, so the form
        /// keeps its own defaults for the rest. The flags map "1" to true and any other non-empty
        /// text to false, and the dates and day count are converted with the current culture, so
        /// text that cannot be parsed throws here.
        /// </summary>
        private void perform500PlusFechas(string fhaInicial = null, string fhaFinal = null, string emitidos = null, string recibidos = null, string pass = null, string esAuto = null, string dias = null)
        {
            CLS_CompaniaBAL bal = new CLS_CompaniaBAL();
            if (bal.GetCompaniaInfo() == null)
            {
                MessageBox.Show("Primero debe establecer la configuración de la empresa.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                Application.Exit();
                return;
            }

            // Without a password argument the stored ContrasenaSAT from the general configuration
            // is used.
            if (String.IsNullOrEmpty(pass)) {
                CLS_GeneralConfig_BAL balGral = new CLS_GeneralConfig_BAL();
                pass = balGral.GetGeneralConfigInfo().ContrasenaSAT;
            }

            xANC210013 frm = new xANC210013();

            if (!String.IsNullOrEmpty(fhaInicial))
            {
                frm.FechaInicialParam = Convert.ToDateTime(fhaInicial);                  
            }

            if (!String.IsNullOrEmpty(fhaFinal))
            {
                frm.FechaFinalParam =  Convert.ToDateTime(fhaFinal) ;                
            }

            if (!String.IsNullOrEmpty(emitidos))
            {
                if (emitidos == "1")
                {
                    frm.EmitidosParam = true;
                }
                else {
                    frm.EmitidosParam = false;
                }
            }

            if (!String.IsNullOrEmpty(recibidos))
            {
                if (recibidos == "1")
                {
                    frm.RecibidosParam = true;
                }
                else
                {
                    frm.RecibidosParam = false;
                }
            }

            // EsDirectoParam is set only together with a password, whether it came from the
            // argument or from the stored configuration.
            if (!String.IsNullOrEmpty(pass))
            {
                frm.PassParam = pass;
                frm.EsDirectoParam = true;                
            }

            if (!String.IsNullOrEmpty(esAuto))
            {
                if (esAuto == "1")
                {
                    frm.EsAutoParam = true;
                }
                else
                {
                    frm.EsAutoParam = false;
                }               
            }

            if (!String.IsNullOrEmpty(dias))
            {
                // For example "5" sets DiasAntesParam to 5.
                frm.DiasAntesParam = Convert.ToInt32(dias);
            }            

            performForm(frm);
        }

        /// <summary>
        /// With no parameters the form opens interactively with messages shown. With parameters it
        /// needs at least five: [0] and [1] dates, [2] and [3] save flags equal to "1", [4] day
        /// count, and an optional [5] "1" for a single day. These fill the static CLS_SATProcess
        /// settings, which nothing here resets.
        /// </summary>
        private void performAnalysisMetadataWS(List<string> m_ParameterList)
        {
            xANC610010 frm = new xANC610010();
            frm.showMessages = true;
            if (m_ParameterList != null && m_ParameterList.Count > 0)
            {
                if (m_ParameterList.Count < 5)
                {
                    MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                // Both dates are parsed even when the day count replaces them below, so they must
                // still be valid dates.
                CLS_SATProcess.CurrentSettings.InitialDate = Convert.ToDateTime(m_ParameterList[0]);
                CLS_SATProcess.CurrentSettings.FinalDate = Convert.ToDateTime(m_ParameterList[1]);
                CLS_SATProcess.CurrentSettings.SaveInvoice = (m_ParameterList[2] == "1"); 
                CLS_SATProcess.CurrentSettings.SaveReceived = (m_ParameterList[3] == "1");
                // A positive count n gives a range from today minus n up to yesterday: with 7 that
                // is seven days ending yesterday.
                if (Convert.ToInt32(m_ParameterList[4])>0)
                {
                    CLS_SATProcess.CurrentSettings.FinalDate = DateTime.Today.AddDays(-1);
                    CLS_SATProcess.CurrentSettings.InitialDate = DateTime.Today.AddDays(Convert.ToInt32(m_ParameterList[4])*-1);
                }
                if (m_ParameterList.Count >= 6 && m_ParameterList[5] == "1")
                {
                    // With [5] equal to "1" the range shrinks to its start day; with a count of 7
                    // both ends become today minus 7.
                    CLS_SATProcess.CurrentSettings.FinalDate = CLS_SATProcess.CurrentSettings.InitialDate;
                }

                frm.IsAuto = true;
                frm.showMessages = false;
                CLS_SATProcess.IsAutoImport = true;
            }           

            performForm(frm);
        }

        /// <summary>
        /// With parameters it needs at least four, year and month of the start followed by year and
        /// month of the end; each becomes day 1 of that month, so "Y","3" gives day 1 of month 3 of
        /// year Y.
        /// </summary>
        private void performMetadatosvsDescargadosMultiempresa(List<string> m_ParameterList)
        {
            DateTime dtFhaInicial;
            DateTime dtFhaFinal;
            xANC990010 frm = new xANC990010();
            if (m_ParameterList != null && m_ParameterList.Count > 0)
            {
                if (m_ParameterList.Count < 4)
                {
                    MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();

                // int.Parse throws on non-numeric text, and a month outside 1 to 12 makes the
                // DateTime constructor throw.
                dtFhaInicial = new DateTime(int.Parse(m_ParameterList[0]),int.Parse(m_ParameterList[1]),1);
                dtFhaFinal = new DateTime(int.Parse(m_ParameterList[2]), int.Parse(m_ParameterList[3]), 1);

                CLS_SATProcess.CurrentSettings.InitialDate = dtFhaInicial;
                CLS_SATProcess.CurrentSettings.FinalDate = dtFhaFinal;

                // An optional fifth value other than "0" sets IsToDate.
                if (m_ParameterList.Count > 4 && m_ParameterList[4].ToString() != "0")
                {
                    frm.IsToDate = true;
                }

                frm.IsAuto = true;
            }

            performForm(frm);
        }


        private void performComprobantesImportados()
        {
            performForm(new xANC110010());
        }

        /// <summary>
        /// Same parameter rule as the MISATIX launcher: a null or empty list, or "1", selects
        /// AuditaNET, "0" selects Guardata, and any other value leaves the form's default.
        /// </summary>
        private void performComprobantesImportados_Generico(List<string> m_ParameterList)
        {
            try
            {
                xANC110012 frm = new xANC110012();

                if (m_ParameterList == null)
                    frm.CurrentSatellite = xANC110012.SatelliteType.AuditaNET;
                else if (m_ParameterList.Count == 0)
                    frm.CurrentSatellite = xANC110012.SatelliteType.AuditaNET;
                else if (m_ParameterList[0] == "1")
                    frm.CurrentSatellite = xANC110012.SatelliteType.AuditaNET;
                else if (m_ParameterList[0] == "0")
                    frm.CurrentSatellite = xANC110012.SatelliteType.Guardata;

                performForm(frm);
            }
            catch (Exception ev)
            {
                MessageBox.Show(string.Format("performComprobantesImportados_Generico:{0}", ev.Message));
            }
        }

        /// <summary>
        /// Same satellite selection rule, applied to xANC110013.
        /// </summary>
        private void performComprobantesImportados_Impuestos(List<string> m_ParameterList)
        {
            try
            {
                xANC110013 frm = new xANC110013();
                if (m_ParameterList == null)
                    frm.CurrentSatellite = xANC110013.SatelliteType.AuditaNET;
                else if (m_ParameterList.Count == 0)
                    frm.CurrentSatellite = xANC110013.SatelliteType.AuditaNET;
                else if (m_ParameterList[0] == "1")
                    frm.CurrentSatellite = xANC110013.SatelliteType.AuditaNET;
                else if (m_ParameterList[0] == "0")
                    frm.CurrentSatellite = xANC110013.SatelliteType.Guardata;

                performForm(frm);
            }
            catch (Exception ev)
            {
                MessageBox.Show(string.Format("performComprobantesImportados_Generico:{0}", ev.Message));
            }
        }


        /// <summary>
        /// Same selection rule, written to the Satellite property with the SatelliteId values.
        /// </summary>
        private void performNominasImportadas_Generico(List<string> m_ParameterList)
        {
            try
            {
                xANC680010 frm = new xANC680010();

                if (m_ParameterList == null)
                    frm.Satellite = xANC680010.SatelliteId.AuditaNet;
                else if (m_ParameterList.Count == 0)
                    frm.Satellite = xANC680010.SatelliteId.AuditaNet;
                else if (m_ParameterList[0] == "1")
                    frm.Satellite = xANC680010.SatelliteId.AuditaNet;
                else if (m_ParameterList[0] == "0")
                    frm.Satellite = xANC680010.SatelliteId.Guardata;

                performForm(frm);
            }
            catch (Exception ev)
            {
                MessageBox.Show(string.Format("performComprobantesImportados_Generico:{0}", ev.Message));
            }
        }

        private void performComprobantesImportados2()
        {
            performForm(new xANC110011());
        }

        /// <summary>
        /// Runs the book-structure check with no UI and reports to a parent process over a named
        /// pipe, then writes the parameters file. The finally block ends the process with code 0 on
        /// success and on error alike, so the parent learns of failures only from "[ERROR]"
        /// messages.
        /// </summary>
        public void ChkAuto()
        {
            try
            {
                // The single-string constructor takes Server as the pipe name on the local
                // machine.
                ClientStream = new NamedPipeClientStream(Server);


                ChkAuditaNET chk = new ChkAuditaNET();
                // Connect with no timeout waits until the pipe server is available.
                ClientStream.Connect();

                // Progress is subscribed only after the connection exists, so every progress
                // message has an open stream to write to.
                chk.ProgressPercent += ProgressPercent;
                chk.ExecuteAssemblyBookStructure();

                CreateXMLParameters();

            }
            catch (Exception ex)
            {
                SendMessage(String.Format("[ERROR]:{0}", ex.Message));
            }
            finally
            {
                Environment.Exit(0);
            }
        }

        /// <summary>
        /// Each report is "[PROGRESS]" followed by the number with no separator, for example 45
        /// gives "[PROGRESS]45".
        /// </summary>
        private void ProgressPercent(int Percent)
        {
            SendMessage("[PROGRESS]" + Percent.ToString());
        }

        /// <summary>
        /// ASCII encoding turns each non-ASCII character, such as an accented letter in an
        /// exception message, into "?". Messages carry no length or terminator, so the reader must
        /// split consecutive writes by their tags.
        /// </summary>
        private void SendMessage(string Message)
        {
            Byte[] sendBytes = Encoding.ASCII.GetBytes(Message);

            ClientStream.Write(sendBytes, 0, sendBytes.Length);
        }
    }
}
