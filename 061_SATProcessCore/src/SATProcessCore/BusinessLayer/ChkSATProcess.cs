/*
 * Plugs the SATProcess package into the host's assembly-installation framework by overriding
 * CLS_AssemblyStructure. It reports the program's name, description and the 26 table structures it
 * owns. ExecuteAssemblyBookStructure opens connections and transactions and publishes them on
 * SqlHelper. It then calls the base implementation and creates default reports, subsets,
 * notifications and download-center documents, widens an email-template column, and rebuilds this
 * package's menu and ribbon entries. The commit happens only after every step has returned. A
 * throw skips the remaining steps and is rethrown with the method's name as a prefix, after a
 * rollback when SqlHelper holds connections.
 */
namespace SATProcessCore.BusinessLayer
{
    using Microsoft.Win32;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
    using LORVAVEX.EVRERA.DataAccess;
    using static LORVAVEX.EVRERA.GLOBAL;
    using SATProcessCore.BusinessLayer.Books;
    using SATProcessCore.BusinessLayer.DownloadCenter;
    using SATProcessCore.BusinessLayer.Historics;
    using SATProcessCore.BusinessLayer.SATProcess;
    using SATProcessCore.BusinessLayer.SATWSProcess;
    using SATProcessCore.BusinessLayer.WebScraping;
    using SATProcessCore.Global;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Text;

    /// <summary>
    /// Clase de ensamblado que permite actualizar la base de datos.
    /// </summary>
    public class ChkSATProcess : CLS_AssemblyStructure
    {
        /// <summary>
        /// Nombre corto del ensamblado, se usa como referencia en BitacoraVersion.
        /// <para>Ej. AuditaNET, CFDINET, MinetraOnLine, SATAuditor, SATeliteEstuder, SATWS, SATWSProcess, Facturación.</para>
        /// <para>Nota: El nombre del paquete deberá ser igual, aplica para la oferta estándar.</para>
        /// </summary>
        public const string AssemblyName = "SATProcess";


        /// <summary>
        /// Nombre comercial del programa que se utiliza para crear la opción en el menú y ribbon.
        /// </summary>
        private const string CommercialName = "Centro de Descargas";

        /// <summary>
        /// Nombre por default del programa principal.
        /// </summary>
        private const string DefaultExe = "SATProcess.exe";

        /// <summary>
        /// Nombre por default del ensamblado para los procesos de entrada por medio de formas de windows.
        /// </summary>
        private const string DefaultWinFormsDll = "SATProcessWinForm.dll";
        
        #region Public constructors

        /// <summary>
        /// Constructor de la clase.
        /// </summary>
        public ChkSATProcess()
        {

        }

        #endregion

        #region Implementación de AssemblyStructure

        /// <summary>
        /// Método para recibir la descripción del programa.
        /// </summary>
        /// <returns></returns>
        public override string GetAssemblyDescription()
        {
            // Comes from the project's resource file, so the text can change without touching
            // code.
            return Properties.Resources.ProgramDescription;
        }

        /// <summary>
        /// Método para recibir el icono del programa.
        /// </summary>
        /// <returns></returns>
        public override System.Drawing.Image GetAssemblyIcon()
        {
            // Null is what this package reports as its icon.
            return null;
        }

        /// <summary>
        /// Método para recibir el nombre del programa.
        /// </summary>
        /// <returns></returns>
        public override string GetAssemblyName()
        {
            return Properties.Resources.ProgramName;
        }

        /// <summary>
        /// Método para recibir la URL de acceso o descarga del programa.
        /// </summary>
        /// <returns></returns>
        public override string GetAssemblyUrl()
        {
            return string.Empty;
        }

        /// <summary>
        /// Método para las tablas que manipula el ensamblado.
        /// </summary>
        /// <returns></returns>
        public override List<CLS_BookStructure> GetDefaultBookStruct()
        {
            // Every structure is tagged with AssemblyName, so what gets created is recorded under
            // this package. Eleven standard structures come first, then fifteen marked CUSTOM.
            // Adding a table to the package means adding its BAL's GetBookStructure here.
            return new List<CLS_BookStructure>()
            {
                new CLS_controlsolicitudBAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_rutasolicitudesBAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_SolicitudUsuario_BAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_AccionBAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_EstatusBAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_Codigo_De_ErroresBAL().GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_Repaso_BAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_CuadresGlobales_AUD_BAL().GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_BitacoraCuadre_AUD_BAL().GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_GlobalClosings_BAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_HistoricalExecutionLog_BAL().GetBookStructure(ChkSATProcess.AssemblyName),

                // CUSTOM
                new CLS_ScrapingControl_BAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_DownloadCenterTemplateFields_BAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_DocumentType_BAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_DefaultDocumentTypeSchedules_BAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_RequiredModules_BAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_SchedulingDocument_BAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_RecalculatedValuesScheduledDocuments_BAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_SchedulingCompanies_BAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_ExceptionsDictionary_BAL().GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_ScheduledTask_BAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_ScheduledDocumentLog_BAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_ScheduledDocumentDetailLog_BAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_BitacoraCuadresDiariosBAL("").GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_BookStructure_Customer().GetBookStructure(ChkSATProcess.AssemblyName),
                new CLS_BookStructureAutomaticDownloadParameters().GetBookStructure(ChkSATProcess.AssemblyName)
            };
        }

        /// <summary>
        /// Método que verifica si las estructuras de las tablas existen, las crea o las modifica.
        /// Además configura el menú y ribbon.
        /// </summary>
        /// <returns>Indica el número de cambios realizados.</returns>
        public override Int32 ExecuteAssemblyBookStructure()
        {
            // A new connection set is made on each run. Nothing from a previous run is reused
            // here.
            var CHKConnections = new LORVAVEX.EVRERA.Clases.CLS_CHKConnections();
            Int32 Updates = 0;
            try
            {
                CHKConnections.StartConnectionsAndTransactions();
                // Reflection reads every public property of the connection set. If all of them are
                // still null, nothing was opened, so every step is skipped and 0 is returned
                // without a commit or rollback.
                if (!CHKConnections.GetType().GetProperties().All(p => p.GetValue(CHKConnections) == null))
                {
                    // Later SqlHelper calls in this run can reach the open connections through
                    // this static. The rollback guard in the catch tests this same static.
                    SqlHelper.CHKConnections = CHKConnections;
                    // Only the base call's count is returned. The Verify steps below change data
                    // but add nothing to Updates.
                    Updates = base.ExecuteAssemblyBookStructure();

                    // These steps run after the base call, in this order, with menu and ribbon
                    // last. A throw in any of them skips the rest and the commit.
                    VerifyDefaultReport();
                    VerifyDefaultSubset();
                    this.AlterFieldBodyOnEmailTemplate();
                    VerifyDefaultNotifications();
                    VerifyDefaultDowloaderCenter();

                    VerifySATProcessMenu();
                    VerifySATProcessRibbon();

                    // The commit is reached only after every step above has returned.
                    CHKConnections.CloseWithCommit();
                    return Updates;
                }

            }
            catch (Exception e)
            {
                // The guard tests the static SqlHelper.CHKConnections, while the rollback is
                // called on the local object. If the failure came before the static was set, the
                // rollback is tried only if the static already held a value.
                if (SqlHelper.CHKConnections != null) CHKConnections.CloseWithRollBack();
                // Only the message is kept, prefixed with the method name. Inner prefixes such as
                // "VerifyDefaultReport: " stay inside it, which shows the failing step.
                throw new Exception(string.Format("ExecuteAssemblyBookStructure: {0}", e.Message));
            }
            // Reached only when the reflection check found every connection property null. Updates
            // is still 0.
            return Updates;
        }


        /// <summary>
        /// Runs three get-or-create calls: the next-step entry from CLS_rutasolicitudesBAL, the
        /// months report from CLS_GlobalClosings_BAL and the cancellation-log report. Any error is
        /// rewrapped with this method's name, so the outer message reads
        /// "ExecuteAssemblyBookStructure: VerifyDefaultReport: ...".
        /// </summary>
        private void VerifyDefaultReport()
        {
            try
            {

                var st = new CLS_rutasolicitudesBAL("").GetOrCreateGetNextStep();

                var cgBAL = new CLS_GlobalClosings_BAL("");
                cgBAL.GetOrCreateReportSATProcessMonths();


                // Bitacora de Cancelados
                var bitCanceladosBAL = new CLS_BitacoraCanceladosSAT_BAL("");
                bitCanceladosBAL.GetOrCreateReportSATProcessCancelationLog();

            }
            catch (Exception e)
            {
                throw new Exception("VerifyDefaultReport: " + e.Message);
            }

        }


        /// <summary>
        /// Runs the get-or-create calls for the closed-months subset and the cancellation-log
        /// subset, in that order. Errors are rewrapped with this method's name.
        /// </summary>
        private void VerifyDefaultSubset()
        {
            try
            {
                var st = new CLS_GlobalClosings_BAL("");
                st.GetOrCreateSubsetClosedMonths();

                // Bitacora de Cancelados
                var bitCanceladosBAL = new CLS_BitacoraCanceladosSAT_BAL("");
                bitCanceladosBAL.GetOrCreateSubsetCancelationLog();

            }
            catch (Exception e)
            {
                throw new Exception("VerifyDefaultSubset: " + e.Message);
            }

        }

        /// <summary>
        /// Asks CLS_CuadresGlobales_BAL for its Metadatos-vs-CFDI dashboard through a get-or-create
        /// call, and rewraps errors with this method's name.
        /// </summary>
        private void VerifyDefaultDashboard()
        {
            try
            {
                var DashboardBAL = new CLS_CuadresGlobales_BAL("");
                DashboardBAL.GetOrCreateDashboardMetadatosVSCFDI();
            }
            catch (Exception e)
            {
                throw new Exception("VerifyDefaultDashboard: " + e.Message);
            }
        }

        //Verifica sn existan las notificaciones de SATProcess sino las crea
        private void VerifyDefaultNotifications()
        {
            // No try/catch here, so a failure reaches ExecuteAssemblyBookStructure's catch without
            // a step prefix.
            CLS_Notification_BAL notificationBal = new CLS_Notification_BAL();

            notificationBal.VerifyDefaultNotifications();
        }

        //Verifica sn existan los documentos por defecto del centro de descargas, sino que cree
        private void VerifyDefaultDowloaderCenter()
        {
            // Default document types are created from the two BALs, then the default required
            // modules. Like the notifications step, neither call is wrapped, so errors carry no
            // step prefix.
            CLS_StandardDocumentType standardDocumentType = new CLS_StandardDocumentType(new CLS_DocumentType_BAL(""), new CLS_DefaultDocumentTypeSchedules_BAL(""));

            standardDocumentType.CreateDocumentsDefault();

            CLS_StandardRequiredModules standardRequiredModules = new CLS_StandardRequiredModules();

            standardRequiredModules.CreateRequiredModulesDefault();
        }

        private void VerifySATProcessMenu()
        {
            try
            {
                var menuBAL = new CLS_MENU();
                FixMenu(menuBAL);

                // Nivel 0 - Programa
                var programId = menuBAL.CreateMenuItem("SPRF000000", 0, ChkSATProcess.CommercialName, "", ChkSATProcess.AssemblyName);

                // Nivel 1,2 - Configuración
                var configId = menuBAL.CreateMenuItem("SPCNRF0000", programId, "Configuración", "", ChkSATProcess.AssemblyName);
                var proyId = menuBAL.CreateMenuItem("SPCNCF0000", configId, "Inicializa Sistema", "", ChkSATProcess.AssemblyName);
                // The arguments to CreateMenuOption are: code, parent id, caption, a kind of "DLL"
                // or "EXE", the file to launch, an argument string that starts with "&USR &PASS"
                // followed by a command word, the icon as bytes, and the owning package.
                menuBAL.CreateMenuOption("SPOPCN0000", proyId, "Asistente de Configuración", "", "DLL", ChkSATProcess.DefaultWinFormsDll, "&USR &PASS INSTALL", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.properties_32x32), "", ChkSATProcess.AssemblyName);
                menuBAL.CreateMenuOption("SPOPCN0005", proyId, "Volumen de Facturación", "", "DLL", ChkSATProcess.DefaultWinFormsDll, "&USR &PASS ANSJ", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.properties_32x32), "", ChkSATProcess.AssemblyName);

                // Nivel 1,2 - Operación
                var OperacionId = menuBAL.CreateMenuItem("SPOPRF0000", programId, "Operación", "", ChkSATProcess.AssemblyName);
                var diariaId = menuBAL.CreateMenuItem("SPOPCF0000", OperacionId, "Diaria", "", ChkSATProcess.AssemblyName);

                // "Nueva Descarga" and "Monitor de Descargas" are also the names placed in the
                // ribbon's Operación group, so renaming a caption here also affects that ribbon
                // list.
                menuBAL.CreateMenuOption("SPOPOP0030", diariaId, "Nueva Descarga", "", "DLL", ChkSATProcess.DefaultWinFormsDll, "&USR &PASS ANSH", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.Next), "", ChkSATProcess.AssemblyName);
                menuBAL.CreateMenuOption("SPOPOP0035", diariaId, "Monitor de Descargas", "", "DLL", ChkSATProcess.DefaultWinFormsDll, "&USR &PASS ANSI", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.BO_Scheduler), "", ChkSATProcess.AssemblyName);

                // "Cuadre Diario" also appears in the ribbon's Reportes group list, together with
                // "Cuadres Globales" below.
                menuBAL.CreateMenuOption("SPOPOP0040", diariaId, "Cuadre Diario", "", "DLL", ChkSATProcess.DefaultWinFormsDll, "&USR &PASS ANRO", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.DayView_32x32), "", ChkSATProcess.AssemblyName);
                menuBAL.CreateMenuOption("SPOPOP0045", diariaId, "Bitácora", "", "DLL", ChkSATProcess.DefaultWinFormsDll, "&USR &PASS ANRW", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.content_32x32), "", ChkSATProcess.AssemblyName);
                menuBAL.CreateMenuOption("SPOPOP0050", diariaId, "Verificación de Cancelados", "", "DLL", ChkSATProcess.DefaultWinFormsDll, "&USR &PASS ANSD", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.Ungroup_32x32), "", ChkSATProcess.AssemblyName);

                // Nivel 1,2 - Reportes
                var reportesId = menuBAL.CreateMenuItem("SPRPRF0000", programId, "Reportes", "", ChkSATProcess.AssemblyName);
                menuBAL.CreateMenuOption("SPOPRP0065", reportesId, "Solicitudes SAT Históricas", "", "DLL", ChkSATProcess.DefaultWinFormsDll, "&USR &PASS ANRX", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.functionsmore_32x32), "", ChkSATProcess.AssemblyName);
                menuBAL.CreateMenuOption("SPOPRP0070", reportesId, "Cuadres Globales", "", "DLL", ChkSATProcess.DefaultWinFormsDll, "&USR &PASS ANRQ", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.freezetoprow_32x32), "", ChkSATProcess.AssemblyName);
                // This option, "Bitácora de Cancelaciones" and every Procesos option launch
                // DefaultExe instead of the WinForms DLL.
                menuBAL.CreateMenuOption("SPOPRP0075", reportesId, "Meses Cerrados", "", "EXE", ChkSATProcess.DefaultExe, "&USR &PASS ANRZ", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.protectsheet_32x32), "", ChkSATProcess.AssemblyName);
                menuBAL.CreateMenuOption("SPOPRP0080", reportesId, "Facturas Canceladas", "", "DLL", ChkSATProcess.DefaultWinFormsDll, "&USR &PASS ANRY", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.circleinvaliddata_32x32), "", ChkSATProcess.AssemblyName);
                menuBAL.CreateMenuOption("SPOPRP0085", reportesId, "Bitácora de Cancelaciones", "", "EXE", ChkSATProcess.DefaultExe, "&USR &PASS ANSA", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.unfreezepanes_32x32), "", ChkSATProcess.AssemblyName);

                // Nivel 1,2 - Procesos
                var ProcesosId = menuBAL.CreateMenuItem("SPPRRF0000", programId, "Procesos", "", ChkSATProcess.AssemblyName);
                // The two table-verification options differ only in caption, code and the command
                // word, CHK or CHKPROJECTS.
                menuBAL.CreateMenuOption("SPOPPR0090", ProcesosId, "Verificación de Tablas (Central)", "", "EXE", ChkSATProcess.DefaultExe, "&USR &PASS CHK", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.boproduct_32x32), "", ChkSATProcess.AssemblyName);
                menuBAL.CreateMenuOption("SPOPPR0095", ProcesosId, "Verificación de Tablas (Proyectos)", "", "EXE", ChkSATProcess.DefaultExe, "&USR &PASS CHKPROJECTS", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.boproduct_32x32), "", ChkSATProcess.AssemblyName);
                menuBAL.CreateMenuOption("SPOPPR0100", ProcesosId, "Actualizar Catálogos", "", "EXE", ChkSATProcess.DefaultExe, "&USR &PASS ANRU", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.functionsmore_32x32), "", ChkSATProcess.AssemblyName);
                // Servicio is a third level under Procesos. It holds the start and stop options,
                // whose parent is serviceId, not ProcesosId.
                var serviceId = menuBAL.CreateMenuItem("SPPRCF0005", ProcesosId, "Servicio", "", ChkSATProcess.AssemblyName);
                menuBAL.CreateMenuOption("SPOPPR0105", serviceId, "Iniciar Servicio", "", "EXE", ChkSATProcess.DefaultExe, "&USR &PASS ANSB", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.play_32x32), "", ChkSATProcess.AssemblyName);
                menuBAL.CreateMenuOption("SPOPPR0110", serviceId, "Detener Servicio", "", "EXE", ChkSATProcess.DefaultExe, "&USR &PASS ANSC", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.stop_32x32), "", ChkSATProcess.AssemblyName);
            }
            catch (Exception)
            {
                // A bare throw keeps the original stack trace. Unlike the other steps, menu errors
                // get no method prefix.
                throw;
            }
        }

        private void VerifySATProcessRibbon()
        {
            try
            {
                var ribbonBAL = new CLS_RibbonConfiguration();
                try
                {
                    // The ribbon steps run in order. Cleanup runs first. RibbonAddPage then
                    // returns the page id that every later call uses. Group codes are fixed and
                    // four obsolete group names are cleaned before the Operación and Reportes
                    // groups are added and filled.
                    ribbonBAL.RibbonRemoveEmtyPagesAndGroups();

                    var pageId = ribbonBAL.RibbonAddPage(ChkSATProcess.CommercialName, ChkSATProcess.AssemblyName);

                    ribbonBAL.RibbonFixGroupProgramCode(pageId, ChkSATProcess.AssemblyName);

                    ribbonBAL.RibbonCleanObsoleteGroup(pageId, "Básico", ChkSATProcess.AssemblyName);
                    ribbonBAL.RibbonCleanObsoleteGroup(pageId, "Configuración", ChkSATProcess.AssemblyName);
                    ribbonBAL.RibbonCleanObsoleteGroup(pageId, "Formularios", ChkSATProcess.AssemblyName);
                    ribbonBAL.RibbonCleanObsoleteGroup(pageId, "Operaciones", ChkSATProcess.AssemblyName);

                    var groupId = ribbonBAL.RibbonAddGroup(pageId, 0, "Operación", ChkSATProcess.AssemblyName);
                    // These strings equal captions given to menu options in VerifySATProcessMenu,
                    // which runs before this method.
                    List<string> optionNames = new List<string>
                    {
                        "Nueva Descarga",
                        "Monitor de Descargas"
                    };
                    ribbonBAL.RibbonAddItems(groupId, optionNames, ChkSATProcess.AssemblyName);
                    // The same list goes to RibbonAddItems and to RibbonRemoveMissingItems, so an
                    // added or removed option must be changed in the one list both calls share.
                    ribbonBAL.RibbonRemoveMissingItems(groupId, optionNames);

                    groupId = ribbonBAL.RibbonAddGroup(pageId, 2, "Reportes", ChkSATProcess.AssemblyName);
                    optionNames = new List<string>
                    {
                         "Cuadres Globales",
                         "Cuadre Diario"
                    };
                    ribbonBAL.RibbonAddItems(groupId, optionNames, ChkSATProcess.AssemblyName);
                    ribbonBAL.RibbonRemoveMissingItems(groupId, optionNames);

                    // Runs last, after both groups have been filled and trimmed.
                    ribbonBAL.RibbonRemoveEmptyGroups(pageId);
                }

                catch (Exception ex)
                {
                    // Only the message is passed on. The outer bare throw then rethrows this new
                    // exception, so the original type and stack trace are lost.
                    throw new Exception(ex.Message);
                }

            }


            catch (Exception)
            {
                throw;
            }
        }



        //Modifica el campo Body de la tabla EmailTemplate ya que es necesario que sea nvarchar(MAX), para no tener
        //problemas con el tamaño que puede llegar a tener 
        private void AlterFieldBodyOnEmailTemplate()
        {
            try
            {
                var table = "EmailTemplate_Sist";
                var column = "Body";
                var query = new StringBuilder();
                // In SQL Server's INFORMATION_SCHEMA, CHARACTER_MAXIMUM_LENGTH -1 marks a MAX
                // column. The ALTER therefore runs only when Body is not yet NVARCHAR(MAX), and
                // repeated runs do nothing. If the table or column is missing, the condition is
                // also true and the ALTER fails.
                query.AppendLine($"IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{table}' AND COLUMN_NAME = '{column}' AND CHARACTER_MAXIMUM_LENGTH = -1) BEGIN");
                query.AppendLine($"   ALTER TABLE {table} ALTER COLUMN [{column}] NVARCHAR(MAX)");
                query.AppendLine("END");

                // The system connection string is passed explicitly with a timeout of 120.
                SqlHelper.ExecuteNonQuery(query.ToString(), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 120);
            }
            catch (Exception)
            {

                throw;
            }
        }

        /// <summary>
        /// Downloads the default catalogs through CLS_InstallBooksDefaultService_BAL, and rewraps
        /// errors with this method's name.
        /// </summary>
        private void Catalogs()
        {
            try
            {
                var bal = new CLS_InstallBooksDefaultService_BAL("");
                bal.DownloadDefaultCatalogs();
            }
            catch (Exception e)
            {

                throw new Exception("Catalogs: " + e.Message);
            }
        }


        /// <summary>
        /// Elimina del menú las opciones del ensamblado que no contengan su etiqueta única.
        /// </summary>
        /// <param name="menuBAL"></param>
        private void FixMenu(CLS_MENU menuBAL)
        {
            // The filter asks FindBy for entries with ParentId 0 and this package's ProgramCode.
            var filter = new LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo
            {
                ParentId = 0,
                ProgramCode = ChkSATProcess.AssemblyName
            };
            var options = menuBAL.FindBy(filter);
            // A null result means there is nothing to clean.
            if (options == null) return;
            // Only entries whose Code is null, empty or whitespace are removed. If three entries
            // match the filter and one has a blank Code, only that one is deleted.
            var withoutLabel = options.Where(x => string.IsNullOrWhiteSpace(x.Code)).ToList();
            if (!withoutLabel.Any()) return;
            foreach (var option in withoutLabel)
            {
                menuBAL.Delete(option.Id);
            }
        }

        #endregion
    }
}
