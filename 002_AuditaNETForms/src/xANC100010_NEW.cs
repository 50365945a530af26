/*
 * Drives an embedded browser through the electronic invoice portal and turns the result grid shown
 * there into database records. Load reads the company record and general configuration and opens
 * the portal. DocumentCompleted fills the login form, and once the browser reaches the start
 * address it publishes the browser through WebSAT and closes the form. The Descargar button runs
 * DescargarbarButtonItem_ItemClickV2, which calls downloadComprobantes, import, the six import*
 * catalog prompts and showErrors in that order, sharing ComprobantesSAT, the six CLS_BookDataset
 * fields and the progress counters through fields. Several steps open and close
 * SplashScreenManager2, so each checks IsSplashFormVisible before showing or closing it.
 */
using AuditaNET.Classes;
using DevExpress.Utils.Win;
using DevExpress.XtraGrid;
using Microsoft.Win32.TaskScheduler;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Facturak.Business;
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraSplashScreen;

namespace AuditaNET.Forms
{
    public partial class xANC100010_NEW : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Start address of the portal. Load, the Home button and ItemClickV2 navigate here, and
        /// DocumentCompleted compares the loaded Url against it as a Uri. A change here therefore
        /// also changes which page makes the form close itself.
        /// </summary>
        public const string portalSAT = "https://portalcfdi.facturaelectronica.sat.gob.mx/";

        /// <summary>
        /// Catalog datasets created again at the start of each import run and passed by ref into
        /// FillAdditionalBooks for every file. Afterwards importClients through
        /// importWorkerProducts read their HeaderTable row counts to decide whether to open a
        /// dialog. They stay null until the first import, and the import* methods check for that
        /// before use.
        /// </summary>
        private CLS_BookDataset ClientsDataset;
        private CLS_BookDataset SuppliersDataset;
        private CLS_BookDataset TrabajadorDataset;
        private CLS_BookDataset ProductDataset;
        private CLS_BookDataset SupplierProductDataset;
        private CLS_BookDataset TrabajadorProductDataset;
        /// <summary>
        /// General configuration loaded once in Load. import hands it to GetgMaestraInfoFromData,
        /// and DocumentCompleted reads ContrasenaSAT from it. It is a separate object from
        /// generalConfigInfo, which downloadComprobantes reloads on every download.
        /// </summary>
        private CLS_GeneralConfig_Info generalConfig;
        /// <summary>
        /// Company record loaded in Load. DocumentCompleted reads its Rfc for the login form; if
        /// the lookup returned null, that fill throws and the empty catch there swallows it.
        /// </summary>
        private CLS_CompaniaInfo CompanyInfo;

        /// <summary>
        /// Rows scraped from the portal's result grid by getResultsDataTable, with the layout from
        /// CLS_SATBot.FormatTable. It is rebuilt on every download and updated from the watcher
        /// thread through ReportRowAsDownloaded. It gains Importado and Resultado columns during
        /// import, is the summary showErrors displays, and supplies the date in the final message.
        /// </summary>
        private DataTable ComprobantesSAT;
        private DataTable FaltantesSAT;
        /// <summary>
        /// Rebuilt empty with the same layout in downloadComprobantes. showErrors offers to list it
        /// only when it holds rows; otherwise it shows the ComprobantesSAT summary.
        /// </summary>
        private DataTable ErroresSAT;

        private int idComprobanteGuardado = 0;
        /// <summary>
        /// Count of XML files the watcher has seen during the current parallel download, used as
        /// the numerator of the wait-form text. While downloading, only onCreated changes it, under
        /// onCreatedLock, and downloadParallel resets it to 0 after the download returns.
        /// </summary>
        private int rowIndex = 0;
        private Double ivaTotal = 0.0;
        /// <summary>
        /// Denominator of the progress text: the number of rows whose XML cell is neither null nor
        /// empty, set by downloadParallel before the download starts. Example: 40 scraped rows with
        /// 3 lacking XML give 37, so the text reads "1 de 37 Comprobantes." after the first file.
        /// </summary>
        private int ArchivosDescargables=0;

        /// <summary>
        /// SATwebBrowser_DocumentCompleted assigns this form's browser here right before the form
        /// closes itself, exposing that browser instance to other code through a static property.
        /// </summary>
        public static WebBrowser WebSAT { get; set; }
        /// <summary>
        /// Supplies the AutoImmport flags read by the import* methods. It is null with the
        /// parameterless constructor, and those methods treat null as auto-import off.
        /// downloadComprobantes overwrites it with a fresh copy from the database on every
        /// download, replacing any value given to the constructor.
        /// </summary>
        private CLS_GeneralConfig_Info generalConfigInfo= null;
        /// <summary>
        /// Leaves generalConfigInfo null; it gets a value the first time downloadComprobantes runs.
        /// </summary>
        public xANC100010_NEW()
        {
            this.InitializeComponent();
        }
        /// <summary>
        /// Stores the given configuration, which the import* prompts use only until
        /// downloadComprobantes replaces it at the start of a download.
        /// </summary>
        public xANC100010_NEW(CLS_GeneralConfig_Info generalConfigInfo)
        {
            this.InitializeComponent();
            this.generalConfigInfo = generalConfigInfo;
        }

        private void add2Table(DataRow row, DataTable table)
        {
            DataRow newRow = table.NewRow();
            foreach (DataColumn column in table.Columns)
            {
               newRow[column] = row[column];
            }
            table.Rows.Add(newRow);
        }

        /// <summary>
        /// Empties folder, then downloads the XML of the rows in dt into it through
        /// XMLSATHandler.ParallelDownload using cookie. Meanwhile a FileSystemWatcher on the folder
        /// reports each new .xml file to onCreated for progress and row marking. A missing folder
        /// throws, and a non-empty cookie with zero rows throws the connection message. An empty
        /// cookie skips the download without an error, after the folder has already been emptied.
        /// </summary>
        private void downloadParallel(string folder,string cookie, System.Data.DataTable dt)
        {
            if (Directory.Exists(folder))
            {
                // Every file already in the folder is deleted first, so the watcher counts and
                // import reads only files from this download; import takes every *.xml in this
                // same folder.
                Array.ForEach(Directory.GetFiles(folder), System.IO.File.Delete);
                if (!string.IsNullOrEmpty(cookie))
                {
                    if(dt.Rows.Count>0)
                    {
                        // With no SynchronizingObject set, Created events arrive on thread-pool
                        // threads rather than the UI thread. That is why onCreated takes a lock
                        // and marshals the wait-form display with BeginInvoke.
                        System.IO.FileSystemWatcher fw = new System.IO.FileSystemWatcher();
                        fw.Path = folder;
                        // Only files matching *.xml raise onCreated, so other files written to the
                        // folder don't move the counter.
                        fw.Filter = "*.xml";
                        fw.Created += new System.IO.FileSystemEventHandler(onCreated);
                        // Raising is switched on before the download begins, so the first file
                        // written is already counted.
                        fw.EnableRaisingEvents = true;
                        // Rows whose XML cell is null or empty are left out of the count;
                        // downloadComprobantes passes the null ones to importFaltantes afterwards.
                        var rows = dt.Select("XML is not null and XML <> ''", "", DataViewRowState.CurrentRows);
                        if (rows != null) ArchivosDescargables = rows.Length;
                        var handler = new XMLSATHandler();
                        try
                        {
                            // Called synchronously, so the UI thread waits here until
                            // ParallelDownload returns; during that time the screen only changes
                            // through what onCreated triggers.
                            handler.ParallelDownload(dt, folder, cookie);
                        }
                        finally
                        {
                            // Runs in finally, so events stop and the watcher is disposed even
                            // when the download throws, before the exception reaches
                            // downloadComprobantes.
                            fw.EnableRaisingEvents = false;
                            // A new delegate over the same method and target compares equal to the
                            // one added above, so this removes that subscription.
                            fw.Created -= new System.IO.FileSystemEventHandler(onCreated);
                            fw.Dispose();
                            fw = null;
                        }
                        // Reset after the download so the next run's progress starts again from 1.
                        rowIndex = 0;
                    }
                    else
                    {
                        throw new Exception("No se pudo comprobar la conexión al SAT");
                    }
                }
            }
            else
            {
                throw new Exception("El directorio especificado no existe");
            }
            
        }

        /// <summary>
        /// Reads the grid currently shown in SATwebBrowser into ComprobantesSAT and downloads each
        /// row's XML into the folder chosen by satBot.getFolder. Rows without XML are recorded
        /// through importFaltantes. folder comes back empty when the grid had no rows or an
        /// exception came before getFolder. ItemClickV2 passes folder straight to import, which
        /// throws on an empty value. Errors are shown with their stack trace and not rethrown.
        /// </summary>
        private void downloadComprobantes(out string folder)
        {
            folder = "";
            try
            {
                // The wait form may already be open, so it is only shown when hidden.
                if (!SplashScreenManager2.IsSplashFormVisible)
                    SplashScreenManager2.ShowWaitForm();
                SetProgramMessage("Procesando");
                SplashScreenManager2.SetWaitFormCaption("Procesando.");                
                CLS_SATBot satBot = new CLS_SATBot();
                var handler = new XMLSATHandler();
                CLS_GeneralConfig_BAL generalConfigBAL = new CLS_GeneralConfig_BAL();
                // Reloads the configuration from the database each time and stores it in the
                // field, so the import* prompts that follow read the current auto-import flags.
                generalConfigInfo = generalConfigBAL.GetGeneralConfigInfo();
                
                // Both configured invoice folders are created when missing. The download folder
                // itself is the value satBot.getFolder returns below.
                if (!Directory.Exists(generalConfigInfo.FolderFacturasEmitidas)) Directory.CreateDirectory(generalConfigInfo.FolderFacturasEmitidas);
                if (!Directory.Exists(generalConfigInfo.FolderFacturasRecibidas)) Directory.CreateDirectory(generalConfigInfo.FolderFacturasRecibidas);
                
                // All three tables get the same column layout from FormatTable, dropping any rows
                // left from an earlier run.
                ComprobantesSAT = CLS_SATBot.FormatTable();
                FaltantesSAT = CLS_SATBot.FormatTable();
                ErroresSAT = CLS_SATBot.FormatTable();
                 
                // Fills ComprobantesSAT from the page the browser currently shows. With no rows
                // the else branch leaves folder empty, and import will then throw.
                satBot.getResultsDataTable(SATwebBrowser, ComprobantesSAT);                
                if (ComprobantesSAT.Rows.Count > 0)
                {
                    SplashScreenManager2.SetWaitFormCaption("Descargando...");
                    // The cookie is taken for the document's current URL and passed through
                    // downloadParallel to ParallelDownload. An empty cookie makes downloadParallel
                    // skip the download.
                    string cookie = XMLSATHandler.getCookie(SATwebBrowser.Document.Url.ToString());
                    folder = satBot.getFolder(SATwebBrowser);
                    downloadParallel(folder, cookie,ComprobantesSAT);
                    // Rows with a null XML cell had nothing to download, so they are recorded from
                    // the grid data instead. Rows holding an empty string fall in neither this set
                    // nor the count in downloadParallel.
                    DataRow [] rows = ComprobantesSAT.Select("[XML] is null");
                    if(rows!=null && rows.Length>0)
                    {
                        // importFaltantes closes the wait form in its own finally, so the finally
                        // below finds it closed and skips CloseWaitForm.
                        importFaltantes(rows);
                    }
                }
                else
                {
                    folder = "";
                }
            }
            catch (Exception ex)
            {
                // The failure is shown and swallowed, and folder keeps whatever value it had
                // reached. A failure after getFolder therefore still lets ItemClickV2 run import
                // on that folder.
                MessageBox.Show(ex.Message + Environment.NewLine  + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                // Clears the status text and closes the wait form whether the method ended
                // normally or through the catch.
                SetProgramMessage("");
                if (SplashScreenManager2.IsSplashFormVisible)
                {
                    SplashScreenManager2.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Imports every .xml file in folder. Each file is matched to its ComprobantesSAT row by
        /// the UUID in its file name, built into a gMaestra record and saved with
        /// ImportComprobante. The file also fills the six catalog datasets and is logged through
        /// CLS_Bitacora_BAL. Each row's outcome goes to its Importado and Resultado columns for
        /// showErrors. Per-file errors are caught so the loop continues, setup errors are shown and
        /// swallowed, and an empty folder throws to the caller.
        /// </summary>
        private void import(string folder)
        {
            if (!string.IsNullOrEmpty(folder))
            {
                try
                {
                    // downloadComprobantes closed the wait form in its finally, so it is normally
                    // opened again here.
                    if (!SplashScreenManager2.IsSplashFormVisible)
                        SplashScreenManager2.ShowWaitForm();
                    SplashScreenManager2.SetWaitFormCaption("Importando al sistema.");
                    SplashScreenManager2.SetWaitFormDescription("");
                    CLS_GeneralConfig_BAL generalConfigBAL = new CLS_GeneralConfig_BAL { ConnectionString = CONFIG.SystemConnectionString };
                    CLS_GeneralConfig_Info generalConfigInfo = generalConfigBAL.GetGeneralConfigInfo();
                    // configInfo is the company record handed to every conversion and import call
                    // in the loop.
                    CLS_CompaniaBAL configBAL = new CLS_CompaniaBAL();
                    CLS_CompaniaInfo configInfo = configBAL.GetCompaniaInfo();
                    // Progress number shown as "{total} de {files.Length}". It starts at 1 because
                    // it is displayed before the file is processed, and it only advances when a
                    // file gets through without an exception.
                    int total = 1;
                    CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL();
                    CLS_BitacoraInfo bitacoraInfo = new CLS_BitacoraInfo();
                    DirectoryInfo dir = new DirectoryInfo(folder);
                    CLS_IoXML_BAL ioBAL = new CLS_IoXML_BAL();
                    CLS_gMaestraSAT_BAL gmaestraBAL = new CLS_gMaestraSAT_BAL();
                    CLS_gComproanteSAT_BAL gcomprobanteBAL = new CLS_gComproanteSAT_BAL();
                    // The condition 1 > 2 is false for every row, so each dataset starts from this
                    // empty filter, and what the import* prompts later see comes from
                    // FillAdditionalBooks during this run.
                    ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, gmaestraBAL.ConnectionString);
                    SuppliersDataset = new CLS_BookDataset("eSupplier", "1 > 2", null, gmaestraBAL.ConnectionString);
                    TrabajadorDataset = new CLS_BookDataset("eTrabajador", "1 > 2", null, gmaestraBAL.ConnectionString);
                    ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, gmaestraBAL.ConnectionString);
                    SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, gmaestraBAL.ConnectionString);
                    TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, gmaestraBAL.ConnectionString);

                    // Files are handled in the order GetFiles returns them, which need not match
                    // the row order of ComprobantesSAT.
                    FileInfo[] files = dir.GetFiles("*.xml");

                    // Each column is added only when missing, because importFaltantes may already
                    // have added it to the same table for rows without XML.
                    if (!ComprobantesSAT.Columns.Contains("Importado")) ComprobantesSAT.Columns.Add("Importado", typeof(bool));
                    if (!ComprobantesSAT.Columns.Contains("Resultado")) ComprobantesSAT.Columns.Add("Resultado", typeof(string));

                    foreach (FileInfo file in files)
                    {
                        // The UUID is the file name up to its first dot, e.g. "ABC-123.xml" gives
                        // "ABC-123", the same rule onCreated uses. The lookup sits outside the
                        // per-file try, so an exception from the filter ends the whole loop in the
                        // outer catch. A name matching no row yields an empty array, and rows[0]
                        // below then throws inside the per-file try.
                        var rows = ComprobantesSAT.Select(string.Format("UUID = '{0}'", file.Name.Substring(0, file.Name.IndexOf('.'))), "", DataViewRowState.CurrentRows);
                        try
                        {
                            SplashScreenManager2.SetWaitFormDescription(string.Format(" {0} de {1} comprobantes", total, files.Length));
                            // The loop runs on the UI thread, so DoEvents lets the window and wait
                            // form repaint between files. It also processes any other queued input
                            // during the import.
                            Application.DoEvents();
                            var comprobanteData = rows[0];
                            CLS_gMaestraInfo gmaestraInfo = new CLS_gMaestraInfo();
                            // Builds the record from the scraped row, the general configuration
                            // loaded in Load and the company record loaded above.
                            gmaestraInfo = CLS_SATBot.GetgMaestraInfoFromData(gmaestraInfo, comprobanteData, generalConfig, configInfo);                            
                            // gmaestraInfo and bitacoraInfo are passed by ref, so
                            // ImportComprobante can replace either object; everything below uses
                            // whatever they refer to afterwards.
                            gmaestraBAL.ImportComprobante(ref gmaestraInfo, ref bitacoraInfo, configInfo, file,rows[0]);
                            CLS_AdditionalComponentsBAL anctools = new CLS_AdditionalComponentsBAL();
                            // A catalog failure doesn't fail the file: its message is appended to
                            // Resultado and the file still counts as imported. Example: catalog
                            // error "X" leaves Resultado as " - X", and the success step below
                            // turns it into " - X - OK".
                            try
                            {
                                anctools.FillAdditionalBooks(gmaestraInfo.Origen, file.FullName, ref ClientsDataset, ref SuppliersDataset, ref TrabajadorDataset, ref ProductDataset, ref SupplierProductDataset, ref TrabajadorProductDataset);
                            }
                            catch (Exception catalogEx)
                            {
                                if (rows != null && rows.Length > 0)
                                    rows[0]["Resultado"] = string.Format("{0} - {1}", rows[0]["Resultado"], catalogEx.Message);
                            }
                            // Log fields are filled after the import, so Origen and XML reflect
                            // the record ImportComprobante produced. An empty Origen is logged as
                            // "Desconocido".
                            bitacoraInfo.FileName = file.Name;
                            bitacoraInfo.FechaImportacion = DateTime.Now;
                            bitacoraInfo.XML = gmaestraInfo != null && !string.IsNullOrEmpty(gmaestraInfo.XML) ? gmaestraInfo.XML : "";
                            bitacoraInfo.FullFileName = file.FullName;
                            bitacoraInfo.Origen = string.IsNullOrEmpty(gmaestraInfo.Origen) ? "Desconocido" : gmaestraInfo.Origen;
                            bitacoraInfo.FechaDeEvento = DateTime.Now;
                            bitacoraInfo.Usuario = gUsuario.Login;
                            bitacoraInfo.Evento = "Importación";
                            total++;
                            if (bitacoraInfo != null)
                            {
                                bitacoraBAL.Save(bitacoraInfo);
                            }
                            // Without a catalog error the result is " - OK", because the new
                            // Resultado column starts as DBNull, which string.Format writes as an
                            // empty string.
                            if (rows != null && rows.Length > 0)
                            {
                                rows[0]["Importado"] = true;
                                rows[0]["Resultado"] = string.Format("{0} - {1}", rows[0]["Resultado"], "OK");
                            }
                        }
                        catch (Exception ex)
                        {
                            // On failure Resultado is overwritten with the exception message,
                            // dropping any catalog message appended earlier. The failure is then
                            // logged.
                            if (rows != null && rows.Length > 0)
                            {
                                rows[0]["Importado"] = false;
                                rows[0]["Resultado"] = ex.Message;
                            }
                            if (bitacoraInfo != null)
                            {
                                bitacoraInfo.Message = ex.Message;
                                bitacoraInfo.FechaImportacion = DateTime.Now;
                                bitacoraInfo.FechaDeEvento = DateTime.Now;
                                bitacoraBAL.Save(bitacoraInfo);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Failures outside the per-file try, in setup or in the UUID lookup, end the
                    // import here with a message and are not rethrown, so ItemClickV2 continues
                    // with the catalog prompts.
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    if (SplashScreenManager2.IsSplashFormVisible)
                    {
                        SplashScreenManager2.CloseWaitForm();
                    }
                }
            }
            else
            {
                // Reached when downloadComprobantes returned no folder. ItemClickV2 catches this,
                // shows the message and skips the catalog prompts, the summary and the navigation.
                throw new Exception("No se pudo encontrar el directorio de origen");
            }
        }

        private void importFaltantes()
        {
            try
            {
                if (!SplashScreenManager2.IsSplashFormVisible)
                    SplashScreenManager2.ShowWaitForm();
                SplashScreenManager2.SetWaitFormCaption("Verificando Cancelados.");
                SplashScreenManager2.SetWaitFormDescription("");

                if (FaltantesSAT != null && FaltantesSAT.Rows.Count > 0)
                {
                    CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();
                    foreach(DataRow row in FaltantesSAT.Rows)
                    {
                        if(gMaestraBAL.ExistComprobante(row["UUID"].ToString()))
                        {
                            var gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(row["UUID"].ToString(), new CLS_gMaestraSATFieldNames());
                            gMaestraInfo.Cancelado = true;
                            gMaestraBAL.Save(gMaestraInfo);
                        }
                        else
                        {
                            CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();
                            
                            gMaestraInfo.uuid = row["UUID"].ToString();
                            gMaestraInfo.RFCEmisor = row["RFC Emisor"].ToString();
                            gMaestraInfo.RFCReceptor = row["RFC Receptor"].ToString();
                            gMaestraInfo.RazonSocialEmisor = row["Razón Social Emisor"].ToString();
                            gMaestraInfo.RazonSocialReceptor = row["Razón Social Receptor"].ToString();
                            gMaestraInfo.FechaFacturacion = Convert.ToDateTime(row["Fecha de Emisión"]);
                            gMaestraInfo.FechaTimbrado = Convert.ToDateTime(row["Fecha de Timbrado"]);
                            // Strips "$" and the comma thousands separators before parsing, e.g.
                            // "$1,150.75" becomes "1150.75". The parse still follows the current
                            // culture.
                            gMaestraInfo.Total = Convert.ToDouble(row["Total"].ToString().Replace("$","").Replace(",",""));
                            gMaestraInfo.TipoComprobante = row["Tipo Comprobante"].ToString().ToUpper();
                            gMaestraInfo.Cancelado = string.Equals(row["Estado"].ToString().ToUpper(), "CANCELADO") ? true : false ;                            
                            gMaestraBAL.Save(gMaestraInfo);
                        }
                    }
                }

            }catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                if (SplashScreenManager2.IsSplashFormVisible)
                {
                    SplashScreenManager2.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Records rows that had no XML to download, using only the data scraped from the grid. A
        /// UUID already in the database is loaded, marked Cancelado and saved; a new UUID is built
        /// with GetgMaestraInfoFromData and saved. Each handled row is flagged Importado, and new
        /// ones also get Resultado "OK". The try wraps the whole loop, so the first exception stops
        /// it, leaves the remaining rows unflagged and is shown in a message box.
        /// </summary>
        private void importFaltantes(DataRow [] rows)
        {
            try
            {
                CLS_GeneralConfig_BAL generalConfigBAL = new CLS_GeneralConfig_BAL { ConnectionString = CONFIG.SystemConnectionString };
                // This local hides the field of the same name, so this reload doesn't change the
                // flags the import* prompts read.
                CLS_GeneralConfig_Info generalConfigInfo = generalConfigBAL.GetGeneralConfigInfo();

                if (!SplashScreenManager2.IsSplashFormVisible)
                    SplashScreenManager2.ShowWaitForm();
                SplashScreenManager2.SetWaitFormCaption("Verificando Cancelados.");
                SplashScreenManager2.SetWaitFormDescription("");  
                CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();
                CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
                CLS_CompaniaInfo companiaInfo = companiaBAL.GetCompaniaInfo();
                foreach (DataRow row in rows)
                {
                    if (gMaestraBAL.ExistComprobante(row["UUID"].ToString()))
                    {
                        // An existing record reaches this branch because its grid row had no XML,
                        // and it is marked Cancelado without looking at the row's Estado.
                        var gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(row["UUID"].ToString(), new CLS_gMaestraSATFieldNames());
                        gMaestraInfo.Cancelado = true;
                        gMaestraBAL.Save(gMaestraInfo);
                        // Columns are added to row.Table, which is ComprobantesSAT when called
                        // from downloadComprobantes, so import later finds them already present.
                        if (!row.Table.Columns.Contains("Importado")) row.Table.Columns.Add("Importado", typeof(bool));
                        row["Importado"] = true;
                    }
                    else
                    {
                        CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();                                                
                        // The record is built from the grid row alone, since there is no XML file
                        // for it, together with the configuration and company record loaded above.
                        gMaestraInfo = CLS_SATBot.GetgMaestraInfoFromData(gMaestraInfo, row, generalConfigInfo, companiaInfo);
                        gMaestraBAL.Save(gMaestraInfo);
                        if (!row.Table.Columns.Contains("Importado")) row.Table.Columns.Add("Importado", typeof(bool));
                        if (!row.Table.Columns.Contains("Resultado")) row.Table.Columns.Add("Resultado", typeof(string));
                        row["Importado"] = true;
                        row["Resultado"] = "OK";
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                if (SplashScreenManager2.IsSplashFormVisible)
                {
                    SplashScreenManager2.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Ends a download by showing its results in an xANR120010 dialog, opened modally and
        /// disposed by using.
        /// </summary>
        private void showErrors()
        {
            // When ErroresSAT has rows, the user is asked whether to list them. Otherwise the
            // whole ComprobantesSAT table, with the Importado and Resultado values written by
            // import and importFaltantes, is shown as the download summary.
            if (ErroresSAT != null && ErroresSAT.Rows.Count > 0)
            {
                if (MessageBox.Show(string.Format("No se han podido descargar {0} comprobantes. Desea visualizarlos?", ErroresSAT.Rows.Count), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                {
                    using (xANR120010 f = new xANR120010())
                    {
                        f.setDatasource(ErroresSAT);
                        f.ShowDialog();
                    }
                }
            }
            else
            {
                using (xANR120010 f = new xANR120010() { Text = "RESUMEN DE LA DESCARGA" })
                {
                    f.setDatasource(ComprobantesSAT);
                    f.ShowDialog();
                }
            }
        }

        /// <summary>
        /// Offers the client entries collected by import for saving. With auto-import off or no
        /// configuration loaded, the user is asked first and xANC180010 gets the table through
        /// setDataSource. With it on, the dialog opens without asking, built from the table and the
        /// flag. Nothing happens when import never ran or found no clients. Errors are shown and
        /// swallowed, so ItemClickV2 moves on to the next catalog.
        /// </summary>
        private void importClients()
        {
            try
            {
                
                if (ClientsDataset != null && ClientsDataset.HeaderTable.Rows.Count > 0)
                {
                    // A null configuration takes the asking branch, so generalConfigInfo is never
                    // null in the else branch.
                    if (generalConfigInfo == null || !generalConfigInfo.AutoImmportClient)
                    {
                        if (MessageBox.Show(string.Format("Se han encontrado {0} nuevos Clientes. Desea guardarlos?", ClientsDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (xANC180010 f = new xANC180010())
                            {
                                f.setDataSource(ClientsDataset.HeaderTable);
                                f.Text = "Clientes";
                                f.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        // The flag passed here is always true, since this branch runs only when it
                        // is set.
                        using (xANC180010 f = new xANC180010(ClientsDataset.HeaderTable, generalConfigInfo.AutoImmportClient))
                        {
                            f.Text = "Clientes";
                            f.ShowDialog();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }            
        }

        /// <summary>
        /// Same flow as importClients for the supplier catalog, gated by AutoImmportSupplier and
        /// shown in xANC180010.
        /// </summary>
        private void importSuppliers()
        {
            try
            {                
                if (SuppliersDataset != null && SuppliersDataset.HeaderTable.Rows.Count > 0)
                {
                    if (generalConfigInfo == null || !generalConfigInfo.AutoImmportSupplier)
                    {
                        if (MessageBox.Show(string.Format("Se han encontrado {0} nuevos Proveedores. Desea guardarlos?", SuppliersDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (xANC180010 f = new xANC180010())
                            {
                                f.setDataSource(SuppliersDataset.HeaderTable);
                                f.Text = "Proveedores";
                                f.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (xANC180010 f = new xANC180010(SuppliersDataset.HeaderTable, generalConfigInfo.AutoImmportSupplier))
                        {
                            f.Text = "Proveedores";
                            f.ShowDialog();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }            
        }

        /// <summary>
        /// Same flow as importClients for the worker catalog, gated by AutoImmportTrabajador and
        /// shown in xANC180010.
        /// </summary>
        private void importWorkers()
        {
            try
            {               
                if (TrabajadorDataset != null && TrabajadorDataset.HeaderTable.Rows.Count > 0)
                {
                    if (generalConfigInfo == null || !generalConfigInfo.AutoImmportTrabajador)
                    {
                        if (MessageBox.Show(string.Format("Se han encontrado {0} nuevos Trabajadores. Desea guardarlos?", TrabajadorDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (xANC180010 f = new xANC180010())
                            {
                                f.setDataSource(TrabajadorDataset.HeaderTable);
                                f.Text = "Trabajadores";
                                f.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (xANC180010 f = new xANC180010(TrabajadorDataset.HeaderTable, generalConfigInfo.AutoImmportTrabajador))
                        {
                            f.Text = "Trabajadores";
                            f.ShowDialog();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }            
        }

        /// <summary>
        /// Same flow as importClients for the product catalog, gated by AutoImmportProduct, but
        /// shown in xANC190010 instead of xANC180010.
        /// </summary>
        private void importProducts()
        {
            try
            {                
                if (ProductDataset != null && ProductDataset.HeaderTable.Rows.Count > 0)
                {
                    if (generalConfigInfo == null || !generalConfigInfo.AutoImmportProduct)
                    {
                        if (MessageBox.Show(string.Format("Se han encontrado {0} nuevos Productos. Desea guardarlos?", ProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (xANC190010 f = new xANC190010())
                            {
                                f.setDataSource(ProductDataset.HeaderTable);
                                f.Text = "Productos";
                                f.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (xANC190010 f = new xANC190010(ProductDataset.HeaderTable, generalConfigInfo.AutoImmportProduct))
                        {
                            f.Text = "Productos";
                            f.ShowDialog();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Same flow as importProducts for supplier products, gated by AutoImportSupplierProduct
        /// and shown in xANC190010.
        /// </summary>
        private void importSupplierProducts()
        {
            try
            {                
                if (SupplierProductDataset != null && SupplierProductDataset.HeaderTable.Rows.Count > 0)
                {
                    if (generalConfigInfo == null || !generalConfigInfo.AutoImportSupplierProduct)
                    {
                        if (MessageBox.Show(string.Format("Se han encontrado {0} nuevos Productos de proveedor. Desea guardarlos?",  SupplierProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (xANC190010 f = new xANC190010())
                            {
                                f.setDataSource(SupplierProductDataset.HeaderTable);
                                f.Text = "Productos Proveedores";
                                f.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (xANC190010 f = new xANC190010(SupplierProductDataset.HeaderTable, generalConfigInfo.AutoImportSupplierProduct))
                        {
                            f.Text = "Productos Proveedores";
                            f.ShowDialog();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Same flow as importProducts for worker products, gated by AutoImportTrabajadorProduct
        /// and shown in xANC190010.
        /// </summary>
        private void importWorkerProducts()
        {
            try
            {                
                if (TrabajadorProductDataset != null && TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
                {
                    if (generalConfigInfo == null || !generalConfigInfo.AutoImportTrabajadorProduct)
                    {
                        if (MessageBox.Show(string.Format("Se han encontrado {0} nuevos Productos de proveedor. Desea guardarlos?", TrabajadorProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (xANC190010 f = new xANC190010())
                            {
                                f.setDataSource(TrabajadorProductDataset.HeaderTable);
                                f.Text = "Productos Trabajador";
                                f.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (xANC190010 f = new xANC190010(TrabajadorProductDataset.HeaderTable, generalConfigInfo.AutoImportTrabajadorProduct))
                        {
                            f.Text = "Productos Trabajador";
                            f.ShowDialog();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }            
        }

        /// <summary>
        /// Shows the form's type name in the status bar, then loads the company record and general
        /// configuration before navigating. DocumentCompleted reads both to fill the login form
        /// when the pages arrive.
        /// </summary>
        private void xANC100010_Load(object sender, EventArgs e)
        {
            this.FormNameBarStaticItem.Caption = this.GetType().Name;
            CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
            CompanyInfo = companiaBAL.GetCompaniaInfo();
            CLS_GeneralConfig_BAL gBAL = new CLS_GeneralConfig_BAL();
            generalConfig = gBAL.GetGeneralConfigInfo();
                        
            // Navigation is asynchronous: this returns at once, and each finished page raises
            // SATwebBrowser_DocumentCompleted later.
            SATwebBrowser.Navigate(portalSAT);
        }


        /// <summary>
        /// With no history, GoBack returns false and nothing happens.
        /// </summary>
        private void VolverbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            SATwebBrowser.GoBack();            
        }

        /// <summary>
        /// Returns to the start address, and the resulting DocumentCompleted compares the loaded
        /// Url with portalSAT.
        /// </summary>
        private void HomebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            SATwebBrowser.Navigate(portalSAT);
        }

        /// <summary>
        /// Reloads the current page, which raises DocumentCompleted again, so the login page gets
        /// its fields filled once more.
        /// </summary>
        private void ActualizrButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            SATwebBrowser.Refresh(WebBrowserRefreshOption.Completely);
        }

        private void DescargarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                SetProgramMessage("Procesando");
                SplashScreenManager2.ShowWaitForm();
                SplashScreenManager2.SetWaitFormCaption("Procesando.");
                CLS_SATBot satBot = new CLS_SATBot();
                XMLSATHandler handler = new XMLSATHandler();
                CLS_GeneralConfig_BAL generalConfigBAL = new CLS_GeneralConfig_BAL();
                DataTable dt = CLS_SATBot.FormatTable();
                satBot.getResultsDataTable(SATwebBrowser, dt);
                if (dt.Rows.Count > 0)
                {
                    SplashScreenManager2.SetWaitFormCaption("Descargando...");
                    string cookie = XMLSATHandler.getCookie(SATwebBrowser.Document.Url.ToString());
                    List<int> idsWithoutFiles = new List<int>();
                    string folder = satBot.getFolder(SATwebBrowser);
                    for (int iRow = 0; iRow < dt.Rows.Count; iRow++)
                    {
                        if (!string.IsNullOrEmpty(dt.Rows[iRow]["XML"].ToString()))
                        {
                            try
                            {
                                handler.downloadXML(dt.Rows[iRow]["UUID"].ToString(), folder, dt.Rows[iRow]["XML"].ToString(), cookie);
                            }
                            catch (TimeoutException)
                            {
                                continue;
                            }
                            catch (Exception)
                            {
                                continue;
                            }
                        }
                        else
                        {
                            idsWithoutFiles.Add(iRow);
                        }
                        SetProgramMessage(string.Format("Descargados: {0}", (iRow + 1)));
                        SplashScreenManager2.SetWaitFormDescription(string.Format(" {0} de {1} comprobantes", (iRow + 1), dt.Rows.Count));
                        Application.DoEvents();
                    }
                    SplashScreenManager2.SetWaitFormCaption("Importando al sistema.");
                    SplashScreenManager2.SetWaitFormDescription("");
                    int total = 1;
                    CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL();
                    CLS_BitacoraInfo bitacoraInfo = new CLS_BitacoraInfo();
                    try
                    {
                        CLS_CompaniaBAL configBAL = new CLS_CompaniaBAL { ConnectionString = bitacoraBAL.ConnectionString };
                        if (configBAL.GetCompaniaInfo() == null)
                        {
                            throw new Exception("Primero debe establecer la configuración de la empresa.");
                        }
                        DirectoryInfo dir = new DirectoryInfo(folder);
                        CLS_IoXML_BAL ioBAL = new CLS_IoXML_BAL();
                        CLS_gMaestraSAT_BAL gmaestraBAL = new CLS_gMaestraSAT_BAL();
                        CLS_gComproanteSAT_BAL gcomprobanteBAL = new CLS_gComproanteSAT_BAL();
                        ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, gmaestraBAL.ConnectionString);
                        SuppliersDataset = new CLS_BookDataset("eSupplier", "1 > 2", null, gmaestraBAL.ConnectionString);
                        TrabajadorDataset = new CLS_BookDataset("eTrabajador", "1 > 2", null, gmaestraBAL.ConnectionString);
                        ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, gmaestraBAL.ConnectionString);
                        SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, gmaestraBAL.ConnectionString);
                        TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, gmaestraBAL.ConnectionString);

                        FileInfo[] files = dir.GetFiles("*.xml");
                        foreach (FileInfo file in files)
                        {
                            try
                            {
                                SplashScreenManager2.SetWaitFormDescription(string.Format(" {0} de {1} comprobantes", total, dt.Rows.Count));
                                Application.DoEvents();
                                bitacoraInfo = new CLS_BitacoraInfo();
                                CLS_gMaestraInfo gmaestraInfo = ioBAL.GetXMLInfo(file.FullName, ref bitacoraInfo);
                                Comprobante comprobante = Comprobante.LoadFromFile(file.FullName);
                                if (gmaestraInfo == null)
                                {
                                    throw new Exception("No he podido crear el objeto gMaestraInfo");
                                }
                                CLS_ReciboSAT_BAL reciboBAL = new CLS_ReciboSAT_BAL();
                                if (gmaestraInfo.Origen == "Recibos de Nómina")
                                {
                                    string version = "";
                                    gmaestraInfo.ClaveNomina = reciboBAL.Save(file.FullName, comprobante, ref version, gmaestraInfo.uuid);
                                    gmaestraInfo.TipoNomina = comprobante.Conceptos[0].descripcion;
                                    if (version == "1.2")
                                        reciboBAL.FillgMaestraObjectWithRecibo12(ref gmaestraInfo, file.FullName);
                                    else
                                        reciboBAL.FillgMaestraObjectWithRecibo(ref gmaestraInfo, file.FullName);
                                }
                                if (!gmaestraBAL.ExistComprobante(gmaestraInfo.uuid))
                                {
                                    gmaestraInfo.IsValid = true;
                                    if (string.Equals(dt.Select("UUID ='" + gmaestraInfo.uuid.ToUpper() + "'")[0]["Estado"].ToString().ToUpper(), "CANCELADO"))
                                    {
                                        gmaestraInfo.Cancelado = true;
                                    }
                                    else
                                    {
                                        gmaestraInfo.Cancelado = false;
                                    }
                                    CLS_AdditionalComponentsBAL anctools = new CLS_AdditionalComponentsBAL();
                                    anctools.FillAdditionalBooks(gmaestraInfo.Origen, file.FullName, ref ClientsDataset, ref SuppliersDataset, ref TrabajadorDataset, ref ProductDataset, ref SupplierProductDataset, ref TrabajadorProductDataset);
                                    int idResult = gmaestraBAL.Save(gmaestraInfo);
                                    if (idResult > 0)
                                    {
                                        CLS_gComprobanteInfo gcomprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(file.FullName, idResult, gmaestraInfo.VersionCFDI);
                                        if (gcomprobanteInfo == null) throw new Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.");
                                        gcomprobanteBAL.Save(gcomprobanteInfo);
                                        bitacoraInfo.IdgMaestra = idResult;
                                        bitacoraInfo.Message = "Importado ok";
                                    }
                                }
                                else
                                {
                                    gmaestraInfo = gmaestraBAL.GetEntityObjectsByUUID(gmaestraInfo.uuid, new CLS_gMaestraSATFieldNames());
                                    if (string.Equals(dt.Select("UUID ='" + gmaestraInfo.uuid.ToUpper() + "'")[0]["Estado"].ToString().ToUpper(), "CANCELADO"))
                                    {
                                        gmaestraInfo.Cancelado = true;
                                    }
                                    else
                                    {
                                        gmaestraInfo.Cancelado = false;
                                    }
                                    gmaestraBAL.Save(gmaestraInfo);
                                    bitacoraInfo.Message = string.Format("Ya existe el comprobante {0}-{1}", gmaestraInfo.Serie, gmaestraInfo.Folio);
                                }
                                string xml = gmaestraInfo.XML;
                                bitacoraInfo.FileName = file.Name;
                                bitacoraInfo.FechaImportacion = DateTime.Now;
                                bitacoraInfo.XML = string.IsNullOrEmpty(xml) ? "" : xml;
                                bitacoraInfo.FullFileName = file.FullName;
                                bitacoraInfo.Origen = string.IsNullOrEmpty(gmaestraInfo.Origen) ? "Desconocido" : gmaestraInfo.Origen;
                                bitacoraInfo.FechaDeEvento = DateTime.Now;
                                bitacoraInfo.Usuario = gUsuario.Login;
                                bitacoraInfo.Evento = "Importación";
                                System.IO.File.Delete(file.FullName);
                                total++;
                                if (bitacoraInfo != null) bitacoraBAL.Save(bitacoraInfo);
                            }
                            catch (Exception ex)
                            {
                                bitacoraInfo.Message = ex.Message;
                                if (bitacoraInfo != null) bitacoraBAL.Save(bitacoraInfo);
                            }
                        }
                        if (ClientsDataset.HeaderTable != null && ClientsDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible) SplashScreenManager2.CloseWaitForm();
                            if (MessageBox.Show(string.Format("Se han encontrado {0} Clientes. Desea guardarlos?", ClientsDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                            {
                                using (xANC180010 f = new xANC180010())
                                {
                                    f.setDataSource(ClientsDataset.HeaderTable);
                                    f.Text = "Clientes";
                                    f.ShowDialog();
                                }
                            }
                        }
                        if (SuppliersDataset.HeaderTable != null && SuppliersDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible) SplashScreenManager2.CloseWaitForm();
                            if (MessageBox.Show(string.Format("Se han encontrado {0} Proveedores. Desea guardarlos?", SuppliersDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                            {
                                using (xANC180010 f = new xANC180010())
                                {
                                    f.setDataSource(SuppliersDataset.HeaderTable);
                                    f.Text = "Proveedores";
                                    f.ShowDialog();
                                }
                            }
                        }
                        if (TrabajadorDataset.HeaderTable != null && TrabajadorDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible) SplashScreenManager2.CloseWaitForm();
                            if (MessageBox.Show(string.Format("Se han encontrado {0} Trabajadores. Desea guardarlos?", TrabajadorDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                            {
                                using (xANC180010 f = new xANC180010())
                                {
                                    f.setDataSource(TrabajadorDataset.HeaderTable);
                                    f.Text = "Trabajadores";
                                    f.ShowDialog();
                                }
                            }
                        }
                        if (ProductDataset.HeaderTable != null && ProductDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible) SplashScreenManager2.CloseWaitForm();
                            if (MessageBox.Show(string.Format("Se han encontrado {0} Productos. Desea guardarlos?", ProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                            {
                                using (xANC190010 f = new xANC190010())
                                {
                                    f.setDataSource(ProductDataset.HeaderTable);
                                    f.Text = "Productos";
                                    f.ShowDialog();
                                }
                            }
                        }
                        if (SupplierProductDataset.HeaderTable != null && SupplierProductDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible) SplashScreenManager2.CloseWaitForm();
                            if (MessageBox.Show(string.Format("Se han encontrado {0} Productos de proveedor. Desea guardarlos?", SupplierProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                            {
                                using (xANC190010 f = new xANC190010())
                                {
                                    f.setDataSource(SupplierProductDataset.HeaderTable);
                                    f.Text = "Productos Proveedores";
                                    f.ShowDialog();
                                }
                            }
                        }
                        if (TrabajadorProductDataset.HeaderTable != null && TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible) SplashScreenManager2.CloseWaitForm();
                            if (MessageBox.Show(string.Format("Se han encontrado {0} Productos de trabajadores. Desea guardarlos?", TrabajadorProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                            {
                                using (xANC190010 f = new xANC190010())
                                {
                                    f.setDataSource(TrabajadorProductDataset.HeaderTable);
                                    f.Text = "Productos Trabajador";
                                    f.ShowDialog();
                                }
                            }
                        }
                        // Errors while recording the rows without files are shown to the user.
                        if (idsWithoutFiles.Count > 0)
                        {
                            try
                            {
                                if (!SplashScreenManager2.IsSplashFormVisible)
                                    SplashScreenManager2.ShowWaitForm();
                                SplashScreenManager2.SetWaitFormCaption("Verificando Cancelados.");
                                SplashScreenManager2.SetWaitFormDescription("");
                                foreach (int i in idsWithoutFiles)
                                {
                                    if (gmaestraBAL.ExistComprobante(dt.Rows[i]["UUID"].ToString()))
                                    {
                                        var gMaestraInfo = gmaestraBAL.GetEntityObjectsByUUID(dt.Rows[i]["UUID"].ToString(), new CLS_gMaestraSATFieldNames());
                                        gMaestraInfo.Cancelado = true;
                                        gmaestraBAL.Save(gMaestraInfo);
                                    }
                                    else
                                    {
                                        CLS_gMaestraInfo gmaestraInfo = new CLS_gMaestraInfo();

                                        gmaestraInfo.uuid = dt.Rows[i]["UUID"].ToString();
                                        gmaestraInfo.RFCEmisor = dt.Rows[i]["RFC Emisor"].ToString();
                                        gmaestraInfo.RFCReceptor = dt.Rows[i]["RFC Receptor"].ToString();
                                        gmaestraInfo.RazonSocialEmisor = dt.Rows[i]["Razón Social Emisor"].ToString();
                                        gmaestraInfo.RazonSocialReceptor = dt.Rows[i]["Razón Social Receptor"].ToString();
                                        gmaestraInfo.FechaFacturacion = Convert.ToDateTime(dt.Rows[i]["Fecha de Emisión"]);
                                        gmaestraInfo.FechaTimbrado = Convert.ToDateTime(dt.Rows[i]["Fecha de Timbrado"]);
                                        gmaestraInfo.Total = Convert.ToDouble(dt.Rows[i]["Total"].ToString().Replace("$", "").Replace(",", ""));
                                        gmaestraInfo.TipoComprobante = dt.Rows[i]["Tipo Comprobante"].ToString().ToUpper();
                                        gmaestraInfo.Cancelado = string.Equals(dt.Rows[i]["Estado"].ToString().ToUpper(), "CANCELADO") ? true : false;
                                        gmaestraBAL.Save(gmaestraInfo);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    finally
                    {
                        if (SplashScreenManager2.IsSplashFormVisible) SplashScreenManager2.CloseWaitForm();
                    }
                }
                else
                {
                    SetProgramMessage("");
                }
                MessageBox.Show("Proceso Finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (Exception ex)
            {
                // When the wait form is visible it is closed before the message is shown.
                if (SplashScreenManager2.IsSplashFormVisible) SplashScreenManager2.CloseWaitForm();
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Handler wired to the Descargar button, and the order of calls matters.
        /// downloadComprobantes fills ComprobantesSAT and yields folder, and import needs both and
        /// creates the six catalog datasets. The six import* calls read those datasets, and
        /// showErrors shows the flags they left. An empty folder makes import throw, so control
        /// jumps to the catch and skips the prompts, the summary and the navigation.
        /// </summary>
        private void DescargarbarButtonItem_ItemClickV2(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {            
            try
            {
                string folder = "";
                // Errors inside downloadComprobantes are shown and swallowed there, so this call
                // returns normally even after a failure.
                downloadComprobantes(out folder);                
                import(folder);
                // Each catalog prompt catches its own errors, so a failure in one still lets the
                // following ones run.
                importClients();
                importSuppliers();
                importWorkers();
                importProducts();
                importSupplierProducts();
                importWorkerProducts();

                // Shown after every catalog prompt, so the summary reflects the final Importado
                // and Resultado values.
                showErrors();
                // Going back to the start address raises DocumentCompleted, which stores the
                // browser in WebSAT and closes the form when the loaded Url equals portalSAT.
                SATwebBrowser.Navigate(portalSAT);
                // The date is the Fecha de Emisión of the last row as scraped, not the latest date
                // in the table. With 25 rows it comes from Rows[24]; with none the message is just
                // "Proceso Finalizado.".
                string lastDate = ComprobantesSAT != null && ComprobantesSAT.Rows.Count > 0 ? string.Format("Fecha del último comprobante importado: {0}", Convert.ToDateTime(ComprobantesSAT.Rows[ComprobantesSAT.Rows.Count - 1]["Fecha de Emisión"])) : "";
                MessageBox.Show(string.Format("Proceso Finalizado.{0}{1}",Environment.NewLine, lastDate), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }            
            finally
            {
                // The wait form may still be open when an exception skips the steps that close it,
                // so it is closed here in every case.
                if (SplashScreenManager2.IsSplashFormVisible) SplashScreenManager2.CloseWaitForm();
            }
        }

        /// <summary>
        /// Serializes onCreated, whose calls can overlap because the watcher raises its events on
        /// pool threads.
        /// </summary>
        private readonly object onCreatedLock = new object();

        /// <summary>
        /// Runs for each .xml file the watcher sees in the download folder, off the UI thread. It
        /// bumps rowIndex, updates the wait-form text and reports the file's UUID as downloaded in
        /// ComprobantesSAT.
        /// </summary>
        private void onCreated(object sender, FileSystemEventArgs e)
        {
            lock (onCreatedLock)
            {
                rowIndex++;
                // A hidden wait form is shown through BeginInvoke on the UI thread and checked
                // again there, since another queued call may have opened it first. This event then
                // writes no progress text, and the next file's event updates it.
                if (!SplashScreenManager2.IsSplashFormVisible) this.BeginInvoke(new MethodInvoker(() => { if (!SplashScreenManager2.IsSplashFormVisible) SplashScreenManager2.ShowWaitForm(); }));
                else SplashScreenManager2.SetWaitFormDescription(string.Format("{0} de {1} Comprobantes.", rowIndex, ArchivosDescargables));
                // e.Name is the name relative to the watched folder, and the UUID is the part
                // before its first dot, the same rule import uses to find the row. Example:
                // "ABC-123.xml" gives "ABC-123".
                string uuidComprobante = e.Name.Substring(0, e.Name.IndexOf('.'));
                // Called while holding the lock, so two onCreated calls never update
                // ComprobantesSAT at the same moment.
                CLS_SATBot.ReportRowAsDownloaded(uuidComprobante, ComprobantesSAT);
            }
        }

        /// <summary>
        /// Reacts to each finished page load by the browser's exact Url. At the start address it
        /// hands the browser to WebSAT and closes the form. At the credential page it sets the rfc
        /// and password inputs from CompanyInfo and generalConfig, and any other page is left
        /// alone. Every exception, such as a missing element or an unloaded record, is swallowed,
        /// so a failed fill leaves the fields empty without a message.
        /// </summary>
        private void SATwebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                if (SATwebBrowser.Document != null)
                {                    
                    // Uri equality compares scheme, host, path and query, so a loaded page that
                    // adds a path or query to the start address doesn't take this branch.
                    if (SATwebBrowser.Url == new Uri(xANC100010_NEW.portalSAT))
                    {
                        // The static reference is set before Close, so code reading WebSAT after
                        // the form closes gets this browser instance.
                        xANC100010_NEW.WebSAT = this.SATwebBrowser;
                        this.Close();
                    }
                    else if (SATwebBrowser.Url == new Uri("https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon&sid=0&option=credential&sid=0"))
                    {
                        // GetElementById returns null when the page lacks the element, and the
                        // resulting NullReferenceException ends in the empty catch below, skipping
                        // the password line too.
                        SATwebBrowser.Document.GetElementById("rfc").SetAttribute("value", CompanyInfo.Rfc);
                        SATwebBrowser.Document.GetElementById("password").SetAttribute("value", generalConfig.ContrasenaSAT);
                    }
                }
            }
            catch { }

        }
    }
}
