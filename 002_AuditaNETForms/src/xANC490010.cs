/*
 * Hosts a web browser on the invoice portal and turns the result list shown there into stored
 * records. On load the browser opens portalSAT; the completed-page handler fills the login fields
 * on the credential page, and when the start page completes it publishes the browser through
 * WebSAT and closes the form. The Descargar button runs the V2 handler: downloadComprobantes
 * scrapes ComprobantesSAT and downloads XML files into a folder, import reads them into the
 * database and fills six book datasets, the import prompts save new book rows, and showErrors
 * reports. These tables, the datasets and one shared wait form carry state between the steps.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using AuditaNET.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using DevExpress.Utils;
using DevExpress.XtraBars;
using System.IO;
using DevExpress.XtraBars.Ribbon;

namespace AuditaNET.Forms
{   
    /// <summary>
    /// Members used here without a declaration, such as RibbonControl, ClientPanel,
    /// GeneralSmallImageCollection and RepositoryItemProgressBar1, come from the base ribbon form;
    /// InitializeComponent configures them between BeginInit and EndInit.
    /// </summary>
    public class xANC490010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Start page of the browser and the target of the Inicio button and of the end of the V2
        /// download. When a page with exactly this URL finishes loading,
        /// SATwebBrowser_DocumentCompleted stores the browser in WebSAT and closes the form.
        /// </summary>
        public const string portalSAT = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
        /// <summary>
        /// The six book datasets are replaced with new instances at the start of every import pass,
        /// grow while CLS_AdditionalComponentsBAL.FillAdditionalBooks reads each imported XML, and
        /// are read afterwards by the import prompts, which look only at HeaderTable. They stay
        /// null until the first import pass, which is why each prompt checks for null.
        /// </summary>
        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset ClientsDataset;
        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset SuppliersDataset;
        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset TrabajadorDataset;
        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset ProductDataset;
        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset SupplierProductDataset;
        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset TrabajadorProductDataset;
        /// <summary>
        /// Loaded in the Load handler; its ContrasenaSAT fills the login password, and import
        /// passes it to CLS_SATBot.GetgMaestraInfoFromData. It is a separate instance from
        /// generalConfigInfo.
        /// </summary>
        private CLS_GeneralConfig_Info generalConfig;
        /// <summary>
        /// Loaded in the Load handler before the first navigation, because the credential page
        /// handler reads its Rfc.
        /// </summary>
        private LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo CompanyInfo;
        /// <summary>
        /// Static, so the browser stays reachable from other code after this form closes; it is
        /// assigned only when the start page completes.
        /// </summary>
        public static WebBrowser WebSAT { get; set; }
        /// <summary>
        /// Rows scraped from the result page by downloadComprobantes. During a parallel download
        /// onCreated marks rows as downloaded, import adds and fills the Importado and Resultado
        /// columns, and showErrors displays the table when ErroresSAT is empty. The V2 handler
        /// reads its last row for the closing message.
        /// </summary>
        private DataTable ComprobantesSAT;
        /// <summary>
        /// Created empty with the same layout by downloadComprobantes; importFaltantes() reads it.
        /// </summary>
        private DataTable FaltantesSAT;
        /// <summary>
        /// Same layout as ComprobantesSAT, so add2Table can copy rows into it. The older download
        /// handler appends rows whose download failed, and showErrors offers to list it when it has
        /// rows.
        /// </summary>
        private DataTable ErroresSAT;
        /// <summary>
        /// Number of XML files seen by onCreated in the current parallel download; read and written
        /// only under onCreatedLock and set back to 0 when downloadParallel ends, so the next run's
        /// progress starts again at 1.
        /// </summary>
        private int rowIndex;
        /// <summary>
        /// Total shown in the progress text of onCreated: the number of rows with a non-empty XML
        /// value when downloadParallel starts.
        /// </summary>
        private int ArchivosDescargables;
        /// <summary>
        /// FileSystemWatcher raises Created on thread pool threads, so several onCreated calls can
        /// overlap; this lock serializes them and the reset of rowIndex.
        /// </summary>
        private readonly object onCreatedLock = new object();
        /// <summary>
        /// Passed to bitacoraBAL.GetEntityObjects in the per-file loop of
        /// DescargarbarButtonItem_ItemClick to obtain the log record for each file.
        /// </summary>
        private int idComprobanteGuardado;
        private double ivaTotal;
        /// <summary>
        /// Set by the second constructor, then replaced by a fresh load at the start of
        /// downloadComprobantes. Its folder paths are created there and its auto-import flags
        /// decide whether the import prompts ask first; null counts as every flag off. import and
        /// importFaltantes(DataRow[]) declare locals with the same name that hide this field.
        /// </summary>
        private CLS_GeneralConfig_Info generalConfigInfo;
        /// <summary>
        /// Container for components that need disposal; LargeImage is created with it, and Dispose
        /// releases it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private BarButtonItem VolverbarButtonItem;
        private BarButtonItem DescargarbarButtonItem;
        private ImageCollection LargeImage;
        private RibbonPage OperacioribbonPage;
        private RibbonPageGroup NavegacionPageGroup;
        private RibbonPageGroup ProcesosPageGroup;
        /// <summary>
        /// Source for every download step: CLS_SATBot reads the result rows and the target folder
        /// from its current document, and the cookie is taken for its current URL.
        /// </summary>
        private WebBrowser SATwebBrowser;
        private BarButtonItem HomebarButtonItem;
        private BarButtonItem ActualizrButtonItem;
        /// <summary>
        /// One wait form shared by all steps. Steps call each other while it is showing, so each
        /// checks IsSplashFormVisible before showing or closing it; for example
        /// importFaltantes(DataRow[]) closes it inside downloadComprobantes, whose finally then
        /// finds it already closed.
        /// </summary>
        private DevExpress.XtraSplashScreen.SplashScreenManager SplashScreenManager2;

        /// <summary>
        /// Leaves generalConfigInfo null until downloadComprobantes loads it.
        /// </summary>
        public xANC490010()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The passed configuration is used only until downloadComprobantes reloads it at the start
        /// of a download.
        /// </summary>
        public xANC490010(CLS_GeneralConfig_Info generalConfigInfo)
        {
            InitializeComponent();
            this.generalConfigInfo = generalConfigInfo;
        }

        /// <summary>
        /// Creates a new row of table, fills each of table's columns from row through the same
        /// DataColumn, and appends it; row stays in its own table.
        /// </summary>
        private void add2Table(DataRow row,DataTable table)
        {
            DataRow r = table.NewRow();
            foreach (DataColumn c in table.Columns)
                r[c] = row[c];
            table.Rows.Add(r);
        }

        /// <summary>
        /// Checks run in order: the folder must exist, the cookie must be non-empty and dt must
        /// have rows, otherwise an exception with the message shown is thrown; an empty cookie and
        /// an empty table give the same message. Files are then fetched by
        /// XMLSATHandler.ParallelDownload while a watcher on the folder reports each new XML to
        /// onCreated.
        /// </summary>
        private void downloadParallel(string folder, string cookie, DataTable dt)
        {
            if (Directory.Exists(folder))
            {
                // Every file in the folder is deleted, not only XML files, so the watcher counts
                // only this run's downloads and import, which reads every *.xml in this folder,
                // sees only them.
                Array.ForEach(Directory.GetFiles(folder), File.Delete);

                if (!string.IsNullOrEmpty(cookie))
                {
                    if (dt.Rows.Count > 0)
                    {
                        // The watcher is set up before ParallelDownload starts so no created file
                        // is missed; it watches only the top level of folder and only names
                        // matching *.xml.
                        var watcher = new FileSystemWatcher();
                        watcher.Path = folder;
                        watcher.Filter = "*.xml";
                        watcher.Created += onCreated;
                        watcher.EnableRaisingEvents = true;
                        // Counts rows with a non-null, non-empty XML value for the progress total.
                        // For example, 5 rows where 2 have an empty XML give a total of 3, and the
                        // progress reads 1 de 3 up to 3 de 3.
                        DataRow[] ArchivoDescargables = dt.Select("XML is not null and XML <> ''", "", DataViewRowState.CurrentRows);
                        if (ArchivoDescargables != null)
                            this.ArchivosDescargables = ArchivoDescargables.Length;
                        XMLSATHandler xmlHandler = new XMLSATHandler();
                        try
                        {
                            // Runs on the calling thread while onCreated calls arrive on other
                            // threads and mark rows of ComprobantesSAT, which is the table passed
                            // here by downloadComprobantes.
                            xmlHandler.ParallelDownload(dt, folder, cookie);
                        }
                        finally
                        {
                            // Events are switched off before unsubscribing and disposing so no
                            // callback starts after cleanup; rowIndex is reset under the lock
                            // because a callback may still be running. This runs even when
                            // ParallelDownload throws, and the exception then leaves this method.
                            watcher.EnableRaisingEvents = false;
                            watcher.Created -= onCreated;
                            watcher.Dispose();
                            lock (onCreatedLock)
                                this.rowIndex = 0;
                        }
                    }
                    else
                        throw new Exception("No se pudo comprobar la conexión al SAT");
                }
                else
                    throw new Exception("No se pudo comprobar la conexión al SAT");
            }
            else
                throw new Exception("El directorio especificado no existe");
        }

        /// <summary>
        /// Scrapes the browser's result page into ComprobantesSAT, downloads the XML files for its
        /// rows and registers rows without an XML value through importFaltantes(DataRow[]). folder
        /// receives the download folder only when rows were found; it stays empty otherwise, and
        /// import then throws. Exceptions from downloadParallel are not caught here and reach the
        /// caller after the wait form is closed.
        /// </summary>
        private void downloadComprobantes(out string folder)
        {
            folder = "";
            try
            {
                if (!SplashScreenManager2.IsSplashFormVisible)
                {
                    SplashScreenManager2.ShowWaitForm();
                }
                
                this.SetProgramMessage("Procesando");
                SplashScreenManager2.SetWaitFormCaption("Procesando.");

                CLS_SATBot satBot = new CLS_SATBot();
                XMLSATHandler xmlHandler = new XMLSATHandler();
                CLS_GeneralConfig_BAL configuRFC = new CLS_GeneralConfig_BAL();
                // Reloads the configuration on every run and stores it in generalConfigInfo, which
                // the import prompts read later.
                this.generalConfigInfo = configuRFC.GetGeneralConfigInfo();

                // Both configured invoice folders are created when missing; the download itself
                // goes to the folder returned by satBot.getFolder.
                if (!Directory.Exists(generalConfigInfo.FolderFacturasEmitidas))
                    Directory.CreateDirectory(generalConfigInfo.FolderFacturasEmitidas);
                if (!Directory.Exists(generalConfigInfo.FolderFacturasRecibidas))
                    Directory.CreateDirectory(generalConfigInfo.FolderFacturasRecibidas);

                // Three new tables with one layout replace the previous run's data; only
                // ComprobantesSAT is filled here, from the document currently in SATwebBrowser.
                ComprobantesSAT = CLS_SATBot.FormatTable();
                FaltantesSAT = CLS_SATBot.FormatTable();
                ErroresSAT = CLS_SATBot.FormatTable();
                satBot.getResultsDataTable(SATwebBrowser, ComprobantesSAT);

                if (ComprobantesSAT.Rows.Count > 0)
                {
                    SplashScreenManager2.SetWaitFormCaption("Descargando...");
                    // The cookie for the current page is passed to every download request, and
                    // downloadParallel throws when it comes back empty.
                    string cookie = XMLSATHandler.getCookie(SATwebBrowser.Document.Url.ToString());
                    folder = satBot.getFolder(SATwebBrowser);
                    downloadParallel(folder, cookie, ComprobantesSAT);

                    // Rows whose XML value is null are registered without a file. Rows holding an
                    // empty string are neither counted by downloadParallel nor selected here.
                    DataRow[] noXML = ComprobantesSAT.Select("[XML] is null");

                    if (noXML != null && noXML.Length > 0)
                        importFaltantes(noXML);
                }
                else
                    folder = "";
            }
            finally
            {
                // Runs on success and failure, clearing the status text and closing the wait form
                // if it is still visible.
                this.SetProgramMessage("");
                if (SplashScreenManager2.IsSplashFormVisible)
                {
                    SplashScreenManager2.CloseWaitForm();
                }

            }
        }

        /// <summary>
        /// Imports every *.xml in folder. Each file is matched to its ComprobantesSAT row by UUID,
        /// turned into a record, imported with ImportComprobante, read for book rows and logged,
        /// and the row's Importado and Resultado are updated. A failing file is logged and the loop
        /// moves on; a failure outside the per-file step shows a message and stops the loop without
        /// rethrowing. An empty folder throws before any work.
        /// </summary>
        private void import(string folder)
        {
            if (!string.IsNullOrEmpty(folder))
            {
                try
                {
                    if (!SplashScreenManager2.IsSplashFormVisible)
                    {
                        SplashScreenManager2.ShowWaitForm();
                    }
                    SplashScreenManager2.SetWaitFormCaption("Importando al sistema.");
                    SplashScreenManager2.SetWaitFormDescription("");

                    CLS_GeneralConfig_BAL configuRFC = new CLS_GeneralConfig_BAL();
                    // Unlike downloadComprobantes, this reads the configuration through
                    // CONFIG.SystemConnectionString; the result is a local that hides the field.
                    configuRFC.ConnectionString = CONFIG.SystemConnectionString;
                    var generalConfigInfo = configuRFC.GetGeneralConfigInfo();

                    CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
                    LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo companiainfo = (LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo)companiaBAL.GetCompaniaInfo();

                    // 1-based position for the progress text; it advances only after a file's
                    // import steps succeed, so failed files do not move it.
                    int indexOfimport = 1;
                    CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL();
                    // One log object is reused for every file; ImportComprobante receives it by
                    // reference and may replace it, and each pass sets its file fields before
                    // saving.
                    CLS_BitacoraInfo bitacorainfo = new CLS_BitacoraInfo();

                    DirectoryInfo dirOrigen = new DirectoryInfo(folder);
                    CLS_IoXML_BAL ioXMLBAL = new CLS_IoXML_BAL();
                    List<CLS_gMaestraInfo> listaMaestro = new List<CLS_gMaestraInfo>();

                    CLS_gMaestraSAT_BAL maestraBAL = new CLS_gMaestraSAT_BAL();
                    CLS_gComproanteSAT_BAL comprobanteBAL = new CLS_gComproanteSAT_BAL();


                    // The filter 1 > 2 is never true, so no existing rows match it.
                    ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, maestraBAL.ConnectionString);
                    SuppliersDataset = new CLS_BookDataset("eSupplier", "1 > 2", null, maestraBAL.ConnectionString);
                    TrabajadorDataset = new CLS_BookDataset("eTrabajador", "1 > 2", null, maestraBAL.ConnectionString);
                    ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, maestraBAL.ConnectionString);
                    SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, maestraBAL.ConnectionString);
                    TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, maestraBAL.ConnectionString);

                    FileInfo[] filesimport = dirOrigen.GetFiles("*.xml");

                    // Columns are added only when missing, because adding a column name the table
                    // already has throws DuplicateNameException.
                    if (!ComprobantesSAT.Columns.Contains("Importado"))
                        ComprobantesSAT.Columns.Add("Importado", typeof(bool));
                    if (!ComprobantesSAT.Columns.Contains("Resultado"))
                        ComprobantesSAT.Columns.Add("Resultado", typeof(string));
                    foreach (var file in filesimport)
                    {
                        // The UUID is the file name up to its first dot, so ABC-123.xml looks up
                        // UUID = 'ABC-123'. When no row matches, importedRows[0] throws inside the
                        // try below, the failure is logged and no row is updated. An exception
                        // from this Select itself is outside that try and ends the whole loop
                        // through the outer catch.
                        DataRow[] importedRows = ComprobantesSAT.Select(string.Format("UUID = '{0}'", file.Name.Substring(0, file.Name.IndexOf('.'))), "", DataViewRowState.CurrentRows);
                        try
                        {
                            SplashScreenManager2.SetWaitFormDescription($" {indexOfimport} de {filesimport.Length} comprobantes");
                            // Lets the wait form repaint and keeps the window responsive, since
                            // the loop runs on the UI thread.
                            Application.DoEvents();
                            CLS_gMaestraInfo gMaestro = new CLS_gMaestraInfo();
                            // Builds the record from the portal row, using the generalConfig field
                            // loaded in the Load handler rather than the local generalConfigInfo.
                            gMaestro = CLS_SATBot.GetgMaestraInfoFromData(gMaestro, importedRows[0], generalConfig, companiainfo);
                            // Both the record and the log object are passed by reference and may
                            // come back replaced.
                            maestraBAL.ImportComprobante(ref gMaestro, ref bitacorainfo, companiainfo, file, importedRows[0]);
                            var additionalComponentsBAL = new CLS_AdditionalComponentsBAL();
                            // A failure while filling the book datasets does not stop the file:
                            // its message is appended to Resultado and the import still counts as
                            // done. A DBNull Resultado formats as an empty string, so it becomes '
                            // - message' and later ' - message - OK' once the file is marked.
                            try
                            {
                                additionalComponentsBAL.FillAdditionalBooks(gMaestro.Origen, file.FullName, ref ClientsDataset, ref SuppliersDataset, ref TrabajadorDataset, ref ProductDataset, ref SupplierProductDataset, ref TrabajadorProductDataset);
                            }
                            catch (Exception ex)
                            {
                                if (importedRows != null && importedRows.Length > 0)
                                    importedRows[0]["Resultado"] = string.Format("{0} - {1}", importedRows[0]["Resultado"], ex.Message);
                            }
                            bitacorainfo.FileName = file.Name;
                            bitacorainfo.FechaImportacion = DateTime.Now;
                            // Falls back to an empty string when there is no record or it has no
                            // XML.
                            bitacorainfo.XML = gMaestro != null ? string.IsNullOrEmpty(gMaestro.XML) ? "" : gMaestro.XML : "";
                            bitacorainfo.FullFileName = file.FullName;
                            // A record without Origen is logged as Desconocido.
                            bitacorainfo.Origen = string.IsNullOrEmpty(gMaestro.Origen) ? "Desconocido" : gMaestro.Origen;
                            bitacorainfo.FechaDeEvento = DateTime.Now;
                            bitacorainfo.Usuario = gUsuario.Login;
                            bitacorainfo.Evento = "Importación";
                            indexOfimport++;
                            if (bitacorainfo != null)
                                bitacoraBAL.Save(bitacorainfo);
                            // A successful file appends OK to Resultado; for example an untouched
                            // DBNull Resultado becomes ' - OK'.
                            if (importedRows != null && importedRows.Length > 0)
                            {
                                importedRows[0]["Importado"] = true;
                                importedRows[0]["Resultado"] = string.Format("{0} - {1}", importedRows[0]["Resultado"], "OK");
                            }
                        }
                        catch (Exception ex)
                        {
                            // On failure Resultado is overwritten with the message alone,
                            // discarding any text appended earlier for that row, and Importado is
                            // set to false.
                            if (importedRows != null && importedRows.Length > 0)
                            {
                                importedRows[0]["Importado"] = false;
                                importedRows[0]["Resultado"] = ex.Message;
                            }
                            // The failure is written to the log with its message and the current
                            // time.
                            if (bitacorainfo != null)
                            {
                                bitacorainfo.Message = ex.Message;
                                bitacorainfo.FechaImportacion = DateTime.Now;
                                bitacorainfo.FechaDeEvento = DateTime.Now;
                                bitacoraBAL.Save(bitacorainfo);
                            }
                        }
                    }
                }
                catch(Exception ex)
                {
                    // Reached for failures outside the per-file try, such as loading configuration
                    // or company data; the message is shown and not rethrown, so the V2 handler
                    // goes on to the import prompts.
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    // Closes the wait form on every exit from the try.
                    if (SplashScreenManager2.IsSplashFormVisible)
                    {
                        SplashScreenManager2.CloseWaitForm();
                    }
                }
            }
            else
                throw new Exception("No se pudo encontrar el directorio de origen");

        }

        /// <summary>
        /// Registers every row of FaltantesSAT: a UUID already stored is marked cancelled, any
        /// other row becomes a new record built from the portal's text columns. The first failure
        /// shows a message and skips the remaining rows; nothing happens when the table is null or
        /// empty.
        /// </summary>
        private void importFaltantes()
        {
            try
            {
                if (!SplashScreenManager2.IsSplashFormVisible)
                {
                    SplashScreenManager2.ShowWaitForm();
                }
                SplashScreenManager2.SetWaitFormCaption("Verificando Cancelados.");
                SplashScreenManager2.SetWaitFormDescription("");
                if (FaltantesSAT != null && FaltantesSAT.Rows.Count > 0)
                {
                    CLS_gMaestraSAT_BAL maestraBAL = new CLS_gMaestraSAT_BAL();

                    foreach (DataRow row in FaltantesSAT.Rows)
                    {
                        // An existing record is marked cancelled without reading the row's Estado;
                        // only new records take Cancelado from Estado.
                        if (maestraBAL.ExistComprobante(row["UUID"].ToString()))
                        {
                            var gmaestra = maestraBAL.GetEntityObjectsByUUID(row["UUID"].ToString(), new CLS_gMaestraSATFieldNames());
                            gmaestra.Cancelado = true;
                            maestraBAL.Save(gmaestra);
                        }
                        else
                        {
                            // The column names below must exist in the row's table; a missing
                            // column throws and stops the loop.
                            var gmaestra = new CLS_gMaestraInfo();
                            gmaestra.uuid = row["UUID"].ToString();
                            gmaestra.RFCEmisor = row["RFC Emisor"].ToString();
                            gmaestra.RFCReceptor = row["RFC Receptor"].ToString();
                            gmaestra.RazonSocialEmisor = row["Razón Social Emisor"].ToString();
                            gmaestra.RazonSocialReceptor = row["Razón Social Receptor"].ToString();
                            // Convert.ToDateTime parses text with the current culture, so the
                            // portal's date format must be readable in that culture.
                            gmaestra.FechaFacturacion = Convert.ToDateTime(row["Fecha de Emisión"]);
                            gmaestra.FechaTimbrado = Convert.ToDateTime(row["Fecha de Timbrado"]);
                            // The portal shows totals as currency text. "$" and the comma
                            // thousands separators are removed before parsing. For example,
                            // "$1,234.50" becomes "1234.50".
                            gmaestra.Total = Convert.ToDouble(row["Total"].ToString().Replace("$", "").Replace(",", ""));
                            // The type is stored upper-cased.
                            gmaestra.TipoComprobante = row["Tipo Comprobante"].ToString().ToUpper();
                            // Estado is compared after ToUpper, so Cancelado and CANCELADO both
                            // mark the record cancelled; any other value, including an empty one,
                            // leaves it active.
                            gmaestra.Cancelado = string.Equals( row["Estado"].ToString().ToUpper(), "CANCELADO")?true:false;
                            maestraBAL.Save(gmaestra);
                        }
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
        /// Registers rows that came with no XML: a UUID already stored is marked cancelled and
        /// flagged Importado, any other row is turned into a record by
        /// CLS_SATBot.GetgMaestraInfoFromData, saved, and flagged Importado with Resultado OK. The
        /// Importado and Resultado columns are added to the rows' table when missing. A failure
        /// shows a message and leaves the remaining rows untouched.
        /// </summary>
        private void importFaltantes(DataRow[] rows)
        {
            try
            {
                CLS_GeneralConfig_BAL configuRFC = new CLS_GeneralConfig_BAL();
                configuRFC.ConnectionString = CONFIG.SystemConnectionString;
                // The configuration loaded here is a local passed to GetgMaestraInfoFromData; the
                // field of the same name is not changed.
                var generalConfigInfo = configuRFC.GetGeneralConfigInfo();

                

                // Normally already visible when called from downloadComprobantes; the finally
                // below closes it either way.
                if (!SplashScreenManager2.IsSplashFormVisible)
                {
                    SplashScreenManager2.ShowWaitForm();
                }
                SplashScreenManager2.SetWaitFormCaption("Verificando Cancelados.");
                SplashScreenManager2.SetWaitFormDescription("");
                CLS_gMaestraSAT_BAL maestraBAL = new CLS_gMaestraSAT_BAL();
                CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo companiainfo = (LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo)companiaBAL.GetCompaniaInfo();

                foreach (DataRow row in rows)
                {
                    if (maestraBAL.ExistComprobante(row["UUID"].ToString()))
                    {
                        var gmaestra = maestraBAL.GetEntityObjectsByUUID(row["UUID"].ToString(), new CLS_gMaestraSATFieldNames());
                        gmaestra.Cancelado = true;
                        maestraBAL.Save(gmaestra);

                        // The rows array is a snapshot from Select, so adding a column to their
                        // table inside the loop does not disturb iteration; rows handled earlier
                        // hold DBNull in a newly added column.
                        if (!row.Table.Columns.Contains("Importado"))
                            row.Table.Columns.Add("Importado", typeof(bool));

                        // Existing records get Importado only; their Resultado stays as it was.
                        row["Importado"] = true;
                    }
                    else
                    {
                        var gMaestro = new CLS_gMaestraInfo();
                        gMaestro = CLS_SATBot.GetgMaestraInfoFromData(gMaestro, row, generalConfigInfo, companiainfo);
                        maestraBAL.Save(gMaestro);

                        if (!row.Table.Columns.Contains("Importado"))
                            row.Table.Columns.Add("Importado", typeof(bool));
                        if (!row.Table.Columns.Contains("Resultado"))
                            row.Table.Columns.Add("Resultado", typeof(string));

                        row["Importado"] = true;
                        row["Resultado"] = "OK";
                    }
                }
            }
            catch (Exception ex)
            {
                // Rows processed before the failure keep their flags and saved records.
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
        /// When ErroresSAT has rows, asks whether to list them and opens xANR120010 on that table
        /// only on Yes; otherwise it always shows the full ComprobantesSAT, with its Importado and
        /// Resultado columns, as the download summary. For example, 3 failed rows produce a
        /// question naming 3 comprobantes.
        /// </summary>
        private void showErrors()
        {
            if (ErroresSAT != null && ErroresSAT.Rows.Count > 0)
            {
                if (MessageBox.Show(string.Format("No se han podido descargar {0} comprobantes. Desea visualizarlos?", ErroresSAT.Rows.Count), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                {
                    using (var form = new xANR120010())
                    {
                        form.setDatasource(ErroresSAT);
                        form.ShowDialog();
                    }
                }
            }
            else
            {
                using (var form = new xANR120010() { Text = "RESUMEN DE LA DESCARGA" })
                {
                    form.setDatasource(ComprobantesSAT);
                    form.ShowDialog();
                }
            }
        }

        /// <summary>
        /// Does nothing when the client dataset is null or its HeaderTable is empty. When
        /// generalConfigInfo is null or AutoImmportClient is off, the user is asked first and
        /// xANC180010 receives the table through setDataSource; when the flag is on, the question
        /// is skipped and the table and flag go to the constructor. Failures show a message and are
        /// not rethrown, so the next prompt still runs.
        /// </summary>
        private void importClients()
        {
            try
            {
                if (ClientsDataset != null && ClientsDataset.HeaderTable.Rows.Count > 0)
                {
                    if (generalConfigInfo == null || !generalConfigInfo.AutoImmportClient)
                    {
                        if (MessageBox.Show(string.Format("Se han encontrado {0} nuevos Clientes. Desea guardarlos?", ClientsDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (var form = new xANC180010())
                            {
                                form.setDataSource(ClientsDataset.HeaderTable);
                                form.Text = "Clientes";
                                form.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (var form = new xANC180010(ClientsDataset.HeaderTable, generalConfigInfo.AutoImmportClient))
                        {
                            form.Text = "Clientes";
                            form.ShowDialog();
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
        /// Same steps as importClients for the supplier dataset, driven by AutoImmportSupplier and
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
                            using (var form = new xANC180010())
                            {
                                form.setDataSource(SuppliersDataset.HeaderTable);
                                form.Text = "Proveedores";
                                form.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (var form = new xANC180010(SuppliersDataset.HeaderTable, generalConfigInfo.AutoImmportSupplier))
                        {
                            form.Text = "Proveedores";
                            form.ShowDialog();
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
        /// Same steps for the worker dataset, driven by AutoImmportTrabajador and shown in
        /// xANC180010.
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
                            using (var form = new xANC180010())
                            {
                                form.setDataSource(TrabajadorDataset.HeaderTable);
                                form.Text = "Trabajadores";
                                form.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (var form = new xANC180010(TrabajadorDataset.HeaderTable, generalConfigInfo.AutoImmportTrabajador))
                        {
                            form.Text = "Trabajadores";
                            form.ShowDialog();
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
        /// Product books use xANC190010 instead of xANC180010; the flag here is AutoImmportProduct.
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
                            using (var form = new xANC190010())
                            {
                                form.setDataSource(ProductDataset.HeaderTable);
                                form.Text = "Productos";
                                form.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (var form = new xANC190010(ProductDataset.HeaderTable, generalConfigInfo.AutoImmportProduct))
                        {
                            form.Text = "Productos";
                            form.ShowDialog();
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
        /// Same product steps for supplier products, driven by AutoImportSupplierProduct.
        /// </summary>
        private void importSupplierProducts()
        {
            try {
                if (SupplierProductDataset != null && SupplierProductDataset.HeaderTable.Rows.Count > 0)
                {
                    if (generalConfigInfo == null || !generalConfigInfo.AutoImportSupplierProduct)
                    {
                        if (MessageBox.Show(string.Format("Se han encontrado {0} nuevos Productos de proveedor. Desea guardarlos?", SupplierProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (var form = new xANC190010())
                            {
                                form.setDataSource(SupplierProductDataset.HeaderTable);
                                form.Text = "Productos Proveedores";
                                form.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (var form = new xANC190010(SupplierProductDataset.HeaderTable, generalConfigInfo.AutoImportSupplierProduct))
                        {
                            form.Text = "Productos Proveedores";
                            form.ShowDialog();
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
        /// Same product steps for worker products, driven by AutoImportTrabajadorProduct.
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
                            using (var form = new xANC190010())
                            {
                                form.setDataSource(TrabajadorProductDataset.HeaderTable);
                                form.Text = "Productos Trabajador";
                                form.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (var form = new xANC190010(TrabajadorProductDataset.HeaderTable, generalConfigInfo.AutoImportTrabajadorProduct))
                        {
                            form.Text = "Productos Trabajador";
                            form.ShowDialog();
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
        /// Shows the runtime type name, which differs from the Name set in InitializeComponent.
        /// Company data and configuration are loaded before the first navigation because the
        /// completed-page handler reads both when the credential page appears.
        /// </summary>
        private void xANC100010_Load(object sender, EventArgs e)
        {
            FormNameBarStaticItem.Caption = GetType().Name;
            CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
            CompanyInfo = (CLS_CompaniaInfo)companiaBAL.GetCompaniaInfo();


            CLS_GeneralConfig_BAL configuRFC = new CLS_GeneralConfig_BAL();
            generalConfig = configuRFC.GetGeneralConfigInfo();
            SATwebBrowser.Navigate(portalSAT);
        }

        private void VolverbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // WebBrowser.GoBack returns false and stays on the page when there is no history.
            SATwebBrowser.GoBack();
        }

        private void HomebarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Once a page with exactly this address finishes loading, the completed-page handler
            // stores the browser and closes the form.
            SATwebBrowser.Navigate(portalSAT);
        }

        private void ActualizrButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Reloads completely, without using cached content.
            SATwebBrowser.Refresh(WebBrowserRefreshOption.Completely);
        }


        /// <summary>
        /// Sequential download and import in one method; InitializeComponent wires the Descargar
        /// button to DescargarbarButtonItem_ItemClickV2. Rows with an XML value are downloaded one
        /// by one into the folder from satBot.getFolder, failures go to ErroresSAT, and rows
        /// without one are kept by index. Every *.xml in that folder is then imported and deleted
        /// on success, the six book prompts always ask, the kept rows are registered, and the
        /// failure count and a final message follow.
        /// </summary>
        private void DescargarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                this.SetProgramMessage("Procesando");
                // Shown without checking visibility, unlike the V2 steps.
                SplashScreenManager2.ShowWaitForm();
                SplashScreenManager2.SetWaitFormCaption("Procesando.");

                CLS_SATBot satBot = new CLS_SATBot();
                XMLSATHandler xmlHandler = new XMLSATHandler();
                CLS_GeneralConfig_BAL configuRFC = new CLS_GeneralConfig_BAL();
                // Results go into the local dt1, not ComprobantesSAT, so the V2 steps and
                // showErrors do not see them.
                DataTable dt1 = CLS_SATBot.FormatTable();
                ErroresSAT = CLS_SATBot.FormatTable();
                satBot.getResultsDataTable(SATwebBrowser, dt1);

                if (dt1.Rows.Count > 0)
                {
                    SplashScreenManager2.SetWaitFormCaption("Descargando...");
                    string cookie = XMLSATHandler.getCookie(SATwebBrowser.Document.Url.ToString());
                    List<int> errorsList = new List<int>();
                    string ProcessedFolder = satBot.getFolder(SATwebBrowser);
                    for (int i = 0; i < dt1.Rows.Count; i++)
                    {
                        // DBNull.ToString gives an empty string, so rows with a null and with an
                        // empty XML both land in errorsList.
                        if (!string.IsNullOrEmpty(dt1.Rows[i]["XML"].ToString()))
                        {
                            try
                            {
                                xmlHandler.downloadXML(dt1.Rows[i]["UUID"].ToString(), ProcessedFolder, dt1.Rows[i]["XML"].ToString(), cookie);
                            }
                            catch (System.TimeoutException)
                            {
                                // A timeout or any other failure is recorded in ErroresSAT and
                                // skips that row. The progress text is not advanced for skipped rows.
                                add2Table(dt1.Rows[i], ErroresSAT);
                                continue;
                            }
                            catch (Exception)
                            {
                                add2Table(dt1.Rows[i], ErroresSAT);
                                continue;
                            }
                        }
                        else
                        {
                            // The index lets the block after the import read that row's portal
                            // columns from dt1.
                            errorsList.Add(i);
                        }
                        // Counts every row handled, including rows without XML; for example after
                        // row index 4 the text reads Descargados: 5.
                        SetProgramMessage($"Descargados: {i + 1}");
                        SplashScreenManager2.SetWaitFormDescription($" {i + 1} de {dt1.Rows.Count} comprobantes");
                        Application.DoEvents();
                    }
                    SplashScreenManager2.SetWaitFormCaption("Importando al sistema.");
                    SplashScreenManager2.SetWaitFormDescription("");

                    // The total in the progress text is dt1.Rows.Count while the loop runs over
                    // files, so 10 rows with 8 files reach at most 8 de 10.
                    int indexOfimport = 1;
                    CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL();
                    CLS_BitacoraInfo bitacorainfo = new CLS_BitacoraInfo();
                    try
                    {
                        CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
                        // Company data is read through the log BAL's connection string.
                        companiaBAL.ConnectionString = bitacoraBAL.ConnectionString;
                        LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo companiainfo = (LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo)companiaBAL.GetCompaniaInfo();

                        // Without company data the throw lands in the catch that shows message and
                        // stack trace, skipping the whole import; the failure count and final
                        // message after that catch still appear.
                        if (companiainfo == null)
                        {
                            throw new Exception("Primero debe establecer la configuración de la empresa.");
                        }

                        DirectoryInfo dirOrigen = new DirectoryInfo(ProcessedFolder);
                        CLS_IoXML_BAL ioXMLBAL = new CLS_IoXML_BAL();
                        List<CLS_gMaestraInfo> listaMaestro = new List<CLS_gMaestraInfo>();                        

                        CLS_gMaestraSAT_BAL maestraBAL = new CLS_gMaestraSAT_BAL();
                        CLS_gComproanteSAT_BAL comprobanteBAL = new CLS_gComproanteSAT_BAL();

                        

                        ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, maestraBAL.ConnectionString);
                        SuppliersDataset = new CLS_BookDataset("eSupplier", "1 > 2", null, maestraBAL.ConnectionString);
                        TrabajadorDataset = new CLS_BookDataset("eTrabajador", "1 > 2", null, maestraBAL.ConnectionString);
                        ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, maestraBAL.ConnectionString);
                        SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, maestraBAL.ConnectionString);
                        TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, maestraBAL.ConnectionString);

                        // The folder is not emptied first in this handler, so any *.xml already
                        // present is imported along with this run's files.
                        foreach (var file in dirOrigen.GetFiles("*.xml"))
                        {
                            try
                            {
                                SplashScreenManager2.SetWaitFormDescription($" {indexOfimport} de {dt1.Rows.Count} comprobantes");
                                Application.DoEvents();
                                // The file is parsed into a record; the log object passed by
                                // reference is then replaced by the one GetEntityObjects returns
                                // for idComprobanteGuardado.
                                CLS_gMaestraInfo gMaestro = ioXMLBAL.GetXMLInfo(file.FullName, ref bitacorainfo);
                                bitacorainfo = new CLS_BitacoraInfo();
                                bitacorainfo = bitacoraBAL.GetEntityObjects(idComprobanteGuardado);
                                // The file is also loaded as a cfdv3_2 Comprobante, whose
                                // Conceptos feed the payroll branch below.
                                LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante xmlInfo = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(file.FullName);

                                if (gMaestro == null)
                                {
                                    throw new Exception("No he podido crear el objeto gMaestraInfo");
                                }

                                CLS_ReciboSAT_BAL receiptBAL = new CLS_ReciboSAT_BAL();
                                // Payroll files are saved through CLS_ReciboSAT_BAL, which returns
                                // ClaveNomina and sets ComprobanteId; the first concept's
                                // description becomes TipoNomina, and ComprobanteId 1.2 selects
                                // FillgMaestraObjectWithRecibo12 while any other value selects
                                // FillgMaestraObjectWithRecibo.
                                if (gMaestro.Origen == "Recibos de Nómina")
                                {
                                    string ComprobanteId = "";
                                    gMaestro.ClaveNomina = receiptBAL.Save(file.FullName, xmlInfo, ref ComprobanteId, gMaestro.uuid);
                                    gMaestro.TipoNomina = xmlInfo.Conceptos[0].descripcion;
                                    if (ComprobanteId == "1.2")
                                    {
                                        receiptBAL.FillgMaestraObjectWithRecibo12(ref gMaestro, file.FullName);
                                    }
                                    else
                                    {
                                        receiptBAL.FillgMaestraObjectWithRecibo(ref gMaestro, file.FullName);
                                    }

                                }

                                // A new UUID is saved as a valid record with its book rows
                                // collected; a known UUID only has Cancelado refreshed and is
                                // logged as already existing.
                                if (!maestraBAL.ExistComprobante(gMaestro.uuid))
                                {
                                    gMaestro.IsValid = true;
                                    // Cancelado comes from the Estado of the dt1 row with this
                                    // UUID. When no row matches, indexing [0] throws, and the file
                                    // is logged with the message and not deleted.
                                    if (string.Equals(dt1.Select("UUID ='" + gMaestro.uuid.ToUpper() + "'")[0]["Estado"].ToString().ToUpper(), "CANCELADO"))
                                    {
                                        gMaestro.Cancelado = true;
                                    }
                                    else
                                    {
                                        gMaestro.Cancelado = false;
                                    }
                                    var additionalComponentsBAL = new CLS_AdditionalComponentsBAL();
                                    additionalComponentsBAL.FillAdditionalBooks(gMaestro.Origen, file.FullName, ref ClientsDataset, ref SuppliersDataset, ref TrabajadorDataset, ref ProductDataset, ref SupplierProductDataset, ref TrabajadorProductDataset);

                                    // A positive id means the record was stored; the CFDI detail
                                    // object is then built from the file for that id and saved,
                                    // and a null detail aborts this file.
                                    int idGmaestra = maestraBAL.Save(gMaestro);
                                    if (idGmaestra > 0)
                                    {
                                        CLS_gComprobanteInfo gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(file.FullName, idGmaestra, gMaestro.VersionCFDI);
                                        if (gComprobanteInfo == null)
                                        {
                                            throw new Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.");
                                        }
                                        comprobanteBAL.Save(gComprobanteInfo);

                                        bitacorainfo.IdgMaestra = idGmaestra;
                                        bitacorainfo.Message = "Importado ok";
                                    }
                                }
                                else
                                {
                                    // The stored record is reloaded and only its Cancelado is
                                    // refreshed from the portal Estado before saving again.
                                    gMaestro = maestraBAL.GetEntityObjectsByUUID(gMaestro.uuid, new CLS_gMaestraSATFieldNames());
                                    if (string.Equals(dt1.Select("UUID ='" + gMaestro.uuid.ToUpper() + "'")[0]["Estado"].ToString().ToUpper(), "CANCELADO"))
                                    {
                                        gMaestro.Cancelado = true;
                                    }
                                    else
                                    {
                                        gMaestro.Cancelado = false;
                                    }
                                    maestraBAL.Save(gMaestro);
                                    bitacorainfo.Message = string.Format("Ya existe el comprobante {0}-{1}", gMaestro.Serie, gMaestro.Folio);
                                }


                                string xml = gMaestro.XML;

                                bitacorainfo.FileName = file.Name;
                                bitacorainfo.FechaImportacion = DateTime.Now;
                                bitacorainfo.XML = string.IsNullOrEmpty(xml) ? "" : xml;
                                bitacorainfo.FullFileName = file.FullName;
                                bitacorainfo.Origen = string.IsNullOrEmpty(gMaestro.Origen) ? "Desconocido" : gMaestro.Origen;
                                bitacorainfo.FechaDeEvento = DateTime.Now;
                                bitacorainfo.Usuario = gUsuario.Login;
                                bitacorainfo.Evento = "Importación";

                                // Deleted only after all steps above succeed, so a failed file
                                // stays in the folder for the next run.
                                System.IO.File.Delete(file.FullName);
                                indexOfimport++;

                                if (bitacorainfo != null)
                                    bitacoraBAL.Save(bitacorainfo);
                            }
                            catch (Exception ex)
                            {
                                bitacorainfo.Message = ex.Message;
                                if (bitacorainfo != null)
                                    bitacoraBAL.Save(bitacorainfo);
                            }
                        }
                        // Each book prompt closes the wait form first so the question is not
                        // hidden; unlike the V2 prompts, no auto-import flag is consulted and the
                        // user is always asked.
                        if (ClientsDataset.HeaderTable != null && ClientsDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible)
                            {
                                SplashScreenManager2.CloseWaitForm();
                            }
                            if (MessageBox.Show(string.Format("Se han encontrado {0} Clientes. Desea guardarlos?", ClientsDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                            {
                                using (var form = new xANC180010())
                                {
                                    form.setDataSource(ClientsDataset.HeaderTable);
                                    form.Text = "Clientes";
                                    form.ShowDialog();
                                }
                            }
                        }
                        if (SuppliersDataset.HeaderTable != null && SuppliersDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible)
                            {
                                SplashScreenManager2.CloseWaitForm();
                            }
                            if (MessageBox.Show(string.Format("Se han encontrado {0} Proveedores. Desea guardarlos?", SuppliersDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                            {
                                using (var form = new xANC180010())
                                {
                                    form.setDataSource(SuppliersDataset.HeaderTable);
                                    form.Text = "Proveedores";
                                    form.ShowDialog();
                                }
                            }
                        }
                        if (TrabajadorDataset.HeaderTable != null && TrabajadorDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible)
                            {
                                SplashScreenManager2.CloseWaitForm();
                            }
                            if (MessageBox.Show(string.Format("Se han encontrado {0} Trabajadores. Desea guardarlos?", TrabajadorDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                            {
                                using (var form = new xANC180010())
                                {
                                    form.setDataSource(TrabajadorDataset.HeaderTable);
                                    form.Text = "Trabajadores";
                                    form.ShowDialog();
                                }
                            }
                        }
                        if (ProductDataset.HeaderTable != null && ProductDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible)
                            {
                                SplashScreenManager2.CloseWaitForm();
                            }
                            if (MessageBox.Show(string.Format("Se han encontrado {0} Productos. Desea guardarlos?", ProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                            {
                                using (var form = new xANC190010())
                                {
                                    form.setDataSource(ProductDataset.HeaderTable);
                                    form.Text = "Productos";
                                    form.ShowDialog();
                                }
                            }
                        }
                        if (SupplierProductDataset.HeaderTable != null && SupplierProductDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible)
                            {
                                SplashScreenManager2.CloseWaitForm();
                            }
                            if (MessageBox.Show(string.Format("Se han encontrado {0} Productos de proveedor. Desea guardarlos?", SupplierProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                            {
                                using (var form = new xANC190010())
                                {
                                    form.setDataSource(SupplierProductDataset.HeaderTable);
                                    form.Text = "Productos Proveedores";
                                    form.ShowDialog();
                                }
                            }
                        }
                        if (TrabajadorProductDataset.HeaderTable != null && TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible)
                            {
                                SplashScreenManager2.CloseWaitForm();
                            }
                            if (MessageBox.Show(string.Format("Se han encontrado {0} Productos de trabajadores. Desea guardarlos?", TrabajadorProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                            {
                                using (var form = new xANC190010())
                                {
                                    form.setDataSource(TrabajadorProductDataset.HeaderTable);
                                    form.Text = "Productos Trabajador";
                                    form.ShowDialog();
                                }
                            }
                        }
                        // Failures while registering rows without files are shown, and the final
                        // message still appears.
                        if (errorsList.Count > 0)
                        {
                            // Registers the rows that had no XML with the same steps as
                            // importFaltantes(): a stored UUID is marked cancelled, any other
                            // becomes a new record from dt1's portal columns.
                            try
                            {
                                if (!SplashScreenManager2.IsSplashFormVisible)
                                {
                                    SplashScreenManager2.ShowWaitForm();
                                }
                                SplashScreenManager2.SetWaitFormCaption("Verificando Cancelados.");
                                SplashScreenManager2.SetWaitFormDescription("");
                                foreach (var index in errorsList)
                                {
                                    if (maestraBAL.ExistComprobante(dt1.Rows[index]["UUID"].ToString()))
                                    {
                                        var gmaestra = maestraBAL.GetEntityObjectsByUUID(dt1.Rows[index]["UUID"].ToString(), new CLS_gMaestraSATFieldNames());
                                        gmaestra.Cancelado = true;
                                        maestraBAL.Save(gmaestra);
                                    }
                                    else
                                    {
                                        var gmaestra = new CLS_gMaestraInfo();
                                        gmaestra.uuid = dt1.Rows[index]["UUID"].ToString();
                                        gmaestra.RFCEmisor = dt1.Rows[index]["RFC Emisor"].ToString();
                                        gmaestra.RFCReceptor = dt1.Rows[index]["RFC Receptor"].ToString();
                                        gmaestra.RazonSocialEmisor = dt1.Rows[index]["Razón Social Emisor"].ToString();
                                        gmaestra.RazonSocialReceptor = dt1.Rows[index]["Razón Social Receptor"].ToString();
                                        gmaestra.FechaFacturacion = Convert.ToDateTime(dt1.Rows[index]["Fecha de Emisión"]);
                                        gmaestra.FechaTimbrado = Convert.ToDateTime(dt1.Rows[index]["Fecha de Timbrado"]);
                                        gmaestra.Total = Convert.ToDouble(dt1.Rows[index]["Total"].ToString().Replace("$", "").Replace(",", ""));
                                        gmaestra.TipoComprobante = dt1.Rows[index]["Tipo Comprobante"].ToString().ToUpper();
                                        gmaestra.Cancelado = string.Equals( dt1.Rows[index]["Estado"].ToString().ToUpper(), "CANCELADO") == true ? true : false;
                                        maestraBAL.Save(gmaestra);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                if (SplashScreenManager2.IsSplashFormVisible)
                                {
                                    SplashScreenManager2.CloseWaitForm();
                                }
                                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Unlike the other handlers, this message includes the stack trace.
                        MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    finally
                    {
                        if (SplashScreenManager2.IsSplashFormVisible)
                        {
                            SplashScreenManager2.CloseWaitForm();
                        }
                    }
                }
                // Runs after the import section whether it succeeded or not.
                this.SetProgramMessage("");

                // ErroresSAT holds the rows whose download failed in the loop above.
                if (ErroresSAT.Rows.Count > 0)
                {
                    MessageBox.Show(string.Format("No se han podido descargar {0} comprobantes.", ErroresSAT.Rows.Count), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }

                MessageBox.Show("Proceso Finalizado.");
            }
            catch (Exception ex)
            {
                // An error that occurs while the wait form is showing closes the form first. The
                // message is shown in every case.
                if (SplashScreenManager2.IsSplashFormVisible)
                {
                    SplashScreenManager2.CloseWaitForm();
                }
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Handler wired to the Descargar button. Order matters: downloadComprobantes fills
        /// ComprobantesSAT and returns the folder, import needs both and fills the book datasets,
        /// the six prompts read those datasets, and showErrors reads the tables. An exception at
        /// any step, including import's throw on an empty folder when no rows were found, skips the
        /// remaining steps and shows its message.
        /// </summary>
        private void DescargarbarButtonItem_ItemClickV2(object sender, ItemClickEventArgs e)
        {
            try
            {
                string folder = "";
                // folder is empty when the result page had no rows.
                downloadComprobantes(out folder);
                import(folder);
                importClients();
                importSuppliers();
                importWorkers();
                importProducts();
                importSupplierProducts();
                importWorkerProducts();
                showErrors();
                // Returning to the start page leads to the form closing once that page completes,
                // through SATwebBrowser_DocumentCompleted.
                SATwebBrowser.Navigate(portalSAT);
                // Takes the Fecha de Emisión of the last row in table order, not the latest date;
                // with no rows the extra line is empty.
                string date = ComprobantesSAT != null && ComprobantesSAT.Rows.Count > 0 ? string.Format("Fecha del último comprobante importado: {0}", Convert.ToDateTime(ComprobantesSAT.Rows[ComprobantesSAT.Rows.Count - 1]["Fecha de Emisión"])) : "";
                MessageBox.Show(string.Format("Proceso Finalizado.{0}{1}", Environment.NewLine, date), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                // Closes the wait form if a step left it open.
                if (SplashScreenManager2.IsSplashFormVisible)
                {
                    SplashScreenManager2.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Called on a watcher thread for each new XML. Under the lock it advances the count, shows
        /// the wait form if needed, updates the progress text and marks the ComprobantesSAT row
        /// whose UUID is the file name before its first dot; for example the third file of five
        /// shows 3 de 5 Comprobantes.
        /// </summary>
        private void onCreated(object sender, FileSystemEventArgs e)
        {
            lock (onCreatedLock)
            {
            rowIndex++;
            if (!SplashScreenManager2.IsSplashFormVisible)
            {
                SplashScreenManager2.ShowWaitForm();
            }
            SplashScreenManager2.SetWaitFormDescription($"{rowIndex} de {ArchivosDescargables} Comprobantes.");
            CLS_SATBot.ReportRowAsDownloaded(e.Name.Substring(0, e.Name.IndexOf('.')), ComprobantesSAT);
            }
        }


        /// <summary>
        /// Runs after each page load. Any exception is discarded by the empty catch, so a missing
        /// input on the credential page leaves the page as it is.
        /// </summary>
        private void SATwebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                if (SATwebBrowser.Document != null)
                {
                    // Reaching the start page publishes the browser through WebSAT before the form
                    // closes.
                    if (SATwebBrowser.Url == new Uri(portalSAT))
                    {
                        WebSAT = this.SATwebBrowser;
                        this.Close();
                    }
                    else if (SATwebBrowser.Url == new Uri("https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon&sid=0&option=credential&sid=0"))
                    {
                        // On the credential page the rfc and password inputs receive the company
                        // RFC and the stored password; the form is not submitted here.
                        SATwebBrowser.Document.GetElementById("rfc").SetAttribute("value", this.CompanyInfo.Rfc);
                        SATwebBrowser.Document.GetElementById("password").SetAttribute("value", generalConfig.ContrasenaSAT);
                    }
                }
            }
            catch { }
        }

        /// <summary>
        /// Releases the components container, which holds LargeImage, then lets the base form
        /// dispose the rest.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds one ribbon page with a Navegación group (Volver, Inicio, Actualizar) and a
        /// Procesos group (Descargar), sets that page's Visible to false, and fills the client
        /// panel with the browser. Descargar is wired to DescargarbarButtonItem_ItemClickV2, the
        /// browser's DocumentCompleted and the form's Load go to their handlers, and the wait form
        /// uses WaitForm1. Each LargeImageIndex points into LargeImage: 0 back, 2 home, 3
        /// Save-icon, 4 update.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC490010));
            this.SplashScreenManager2 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            this.OperacioribbonPage = new RibbonPage();
            this.NavegacionPageGroup = new RibbonPageGroup();
            this.VolverbarButtonItem = new BarButtonItem();
            this.HomebarButtonItem = new BarButtonItem();
            this.ActualizrButtonItem = new BarButtonItem();
            this.ProcesosPageGroup = new RibbonPageGroup();
            this.DescargarbarButtonItem = new BarButtonItem();
            this.SATwebBrowser = new WebBrowser();
            this.LargeImage = new ImageCollection(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImage)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new BarItem[] {
            this.VolverbarButtonItem,
            this.DescargarbarButtonItem,
            this.HomebarButtonItem,
            this.ActualizrButtonItem});
            this.RibbonControl.LargeImages = this.LargeImage;
            this.RibbonControl.MaxItemId = 13;
            this.RibbonControl.Pages.AddRange(new RibbonPage[] {
            this.OperacioribbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(780, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.SATwebBrowser);
            this.ClientPanel.Location = new System.Drawing.Point(0, 131);
            this.ClientPanel.Size = new System.Drawing.Size(780, 417);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(5, "Save-icon.png");
            // 
            // OperacioribbonPage
            // 
            this.OperacioribbonPage.Groups.AddRange(new RibbonPageGroup[] {
            this.NavegacionPageGroup,
            this.ProcesosPageGroup});
            this.OperacioribbonPage.Name = "OperacioribbonPage";
            this.OperacioribbonPage.Text = "A. Operación";
            this.OperacioribbonPage.Visible = false;
            // 
            // NavegacionPageGroup
            // 
            this.NavegacionPageGroup.ItemLinks.Add(this.VolverbarButtonItem);
            this.NavegacionPageGroup.ItemLinks.Add(this.HomebarButtonItem);
            this.NavegacionPageGroup.ItemLinks.Add(this.ActualizrButtonItem);
            this.NavegacionPageGroup.Name = "NavegacionPageGroup";
            this.NavegacionPageGroup.Text = "Navegación";
            // 
            // VolverbarButtonItem
            // 
            this.VolverbarButtonItem.Caption = "Volver";
            this.VolverbarButtonItem.Id = 9;
            this.VolverbarButtonItem.LargeImageIndex = 0;
            this.VolverbarButtonItem.Name = "VolverbarButtonItem";
            this.VolverbarButtonItem.ItemClick += new ItemClickEventHandler(this.VolverbarButtonItem_ItemClick);
            // 
            // HomebarButtonItem
            // 
            this.HomebarButtonItem.Caption = "Inicio";
            this.HomebarButtonItem.Id = 11;
            this.HomebarButtonItem.LargeImageIndex = 2;
            this.HomebarButtonItem.Name = "HomebarButtonItem";
            this.HomebarButtonItem.ItemClick += new ItemClickEventHandler(this.HomebarButtonItem_ItemClick);
            // 
            // ActualizrButtonItem
            // 
            this.ActualizrButtonItem.Caption = "Actualizar";
            this.ActualizrButtonItem.Id = 12;
            this.ActualizrButtonItem.LargeImageIndex = 4;
            this.ActualizrButtonItem.Name = "ActualizrButtonItem";
            this.ActualizrButtonItem.ItemClick += new ItemClickEventHandler(this.ActualizrButtonItem_ItemClick);
            // 
            // ProcesosPageGroup
            // 
            this.ProcesosPageGroup.ItemLinks.Add(this.DescargarbarButtonItem);
            this.ProcesosPageGroup.Name = "ProcesosPageGroup";
            this.ProcesosPageGroup.Text = "Procesos";
            // 
            // DescargarbarButtonItem
            // 
            this.DescargarbarButtonItem.Caption = "Descargar";
            this.DescargarbarButtonItem.Id = 10;
            this.DescargarbarButtonItem.LargeImageIndex = 3;
            this.DescargarbarButtonItem.Name = "DescargarbarButtonItem";
            this.DescargarbarButtonItem.ItemClick += new ItemClickEventHandler(this.DescargarbarButtonItem_ItemClickV2);
            // 
            // SATwebBrowser
            // 
            this.SATwebBrowser.Dock = DockStyle.Fill;
            this.SATwebBrowser.Location = new System.Drawing.Point(0, 0);
            this.SATwebBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this.SATwebBrowser.Name = "SATwebBrowser";
            this.SATwebBrowser.Size = new System.Drawing.Size(780, 417);
            this.SATwebBrowser.TabIndex = 0;
            this.SATwebBrowser.DocumentCompleted += new WebBrowserDocumentCompletedEventHandler(this.SATwebBrowser_DocumentCompleted);
            // 
            // LargeImage
            // 
            this.LargeImage.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImage.ImageStream = ((ImageCollectionStreamer)(resources.GetObject("LargeImage.ImageStream")));
            this.LargeImage.Images.SetKeyName(0, "back.png");
            this.LargeImage.Images.SetKeyName(1, "browser.png");
            this.LargeImage.Images.SetKeyName(2, "home.png");
            this.LargeImage.Images.SetKeyName(3, "Save-icon.png");
            this.LargeImage.Images.SetKeyName(4, "update.png");
            // 
            // xANC490010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(780, 579);
            this.Name = "xANC100010_NEW";
            this.Text = "SATBrowser";
            this.WindowState = FormWindowState.Maximized;
            this.Load += new EventHandler(this.xANC100010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImage)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
