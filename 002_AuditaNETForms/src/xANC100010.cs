/*
 * Reads the invoice list from the tax portal page shown in the form's browser and turns it into
 * records in the system. The ribbon's download button runs DescargarbarButtonItem_ItemClickV2.
 * That method calls downloadComprobantes, which reads the page into ComprobantesSAT, fetches the
 * XML files in parallel through downloadParallel while onCreated marks rows as their files appear,
 * and registers rows without XML through importFaltantes. The returned folder then goes to a batch
 * importer, and its per-UUID summary is merged back into ComprobantesSAT and shown.
 * DescargarbarButtonItem_ItemClick follows another path: it downloads one row at a time, imports
 * each file itself, then offers the clients, suppliers, workers and products it collected.
 * ComprobantesSAT, ErroresSAT, the six book datasets and the two configuration fields are shared
 * between these methods, and each run rebuilds the ones it uses before reading them.
 */
using AuditaNET.Classes;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;

namespace AuditaNET.Forms
{
    public partial class xANC100010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Home address of the portal. Load and the home button navigate to it, and the V2 download
        /// handler returns to it once its import has finished.
        /// </summary>
        public const string portalSAT = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
        /// <summary>
        /// Collects the new clients found while importing. Each run replaces it with a dataset
        /// built with the condition 1 &gt; 2, which is never true, and FillAdditionalBooks then
        /// adds the clients found in each file; its HeaderTable is what the saving screens receive.
        /// </summary>
        private CLS_BookDataset ClientsDataset;
        /// <summary>
        /// Same role as ClientsDataset for suppliers; the next four fields do the same for workers,
        /// products, supplier products and worker products, each filled by the same
        /// FillAdditionalBooks call.
        /// </summary>
        private CLS_BookDataset SuppliersDataset;
        private CLS_BookDataset TrabajadorDataset;
        private CLS_BookDataset ProductDataset;
        private CLS_BookDataset SupplierProductDataset;
        private CLS_BookDataset TrabajadorProductDataset;
        /// <summary>
        /// Configuration loaded in Load. import passes it to GetgMaestraInfoFromData, and the login
        /// page handler reads the stored portal password from it, so both depend on Load having
        /// run.
        /// </summary>
        private CLS_GeneralConfig_Info generalConfig;
        /// <summary>
        /// Rows listed on the portal page for the current V2 run, rebuilt by downloadComprobantes.
        /// onCreated marks rows as their files land, and the Importado and Resultado columns are
        /// added to it on demand to hold each row's import outcome.
        /// </summary>
        DataTable ComprobantesSAT;
        /// <summary>
        /// Portal rows read by the parameterless importFaltantes; downloadComprobantes only resets
        /// it to an empty table with the common layout.
        /// </summary>
        DataTable FaltantesSAT;
        /// <summary>
        /// Rows whose download failed. The sequential handler resets and fills it, and showErrors
        /// decides from its row count which of the two lists to show.
        /// </summary>
        DataTable ErroresSAT;
        /// <summary>
        /// Number of files the watcher has seen in the current parallel download, shown as progress
        /// by onCreated and reset to 0 when the download ends or throws.
        /// </summary>
        int rowIndex;
        /// <summary>
        /// Number of rows with a non-empty XML link, used as the denominator of the progress text
        /// in onCreated.
        /// </summary>
        int ArchivosDescargables;
        int idComprobanteGuardado;

        double ivaTotal;

        /// <summary>
        /// Configuration given to the second constructor. downloadComprobantes overwrites it with a
        /// fresh load, and the importX methods read their auto-import flags from it, treating null
        /// as flag off.
        /// </summary>
        CLS_GeneralConfig_Info generalConfigInfo;

        /// <summary>
        /// Designer constructor; with it generalConfigInfo stays null until a download reloads it.
        /// </summary>
        public xANC100010()
        {
            InitializeComponent();
        }
        
        /// <summary>
        /// Chains to the parameterless constructor, so the controls exist before the configuration
        /// is stored.
        /// </summary>
        public xANC100010(CLS_GeneralConfig_Info generalConfigInfo)
            : this()
        {
            this.generalConfigInfo = generalConfigInfo;
        }
        

        /// <summary>
        /// For each column of the target table, reads that column from the given row into a new row
        /// of table, then appends the new row; the sequential handler uses it to record a failed
        /// download in ErroresSAT.
        /// </summary>
        private void add2Table(DataRow row,DataTable table)
        {
            DataRow newRow=table.NewRow();
            foreach(DataColumn d in table.Columns)
            {
                newRow[d] = row[d];
            }
            table.Rows.Add(newRow);  
        }

        /// <summary>
        /// Downloads every linked row of dt into folder while a watcher reports each created .xml
        /// file to onCreated. The checks run in order: the folder must exist, then the cookie must
        /// be non-empty, then dt must have rows, and each failing case throws (the last two with
        /// the same message).
        /// </summary>
        void downloadParallel(string folder,string cookie,DataTable dt)
        {
            if (Directory.Exists(folder))
            {
                // Runs before the cookie and row checks, so the folder is emptied even when the
                // method then throws. It also means onCreated only counts files written by this
                // download.
                Array.ForEach(Directory.GetFiles(folder), File.Delete);

                if (!String.IsNullOrEmpty(cookie))
                {
                    if(dt.Rows.Count>0)
                    {
                        // Attached before the download starts, so no created file is missed;
                        // Created is raised on a thread-pool thread, which is why onCreated takes
                        // a lock.
                        var fileWatcher = new FileSystemWatcher { Path = folder, Filter = "*.xml" };
                        fileWatcher.Created += onCreated;
                        fileWatcher.EnableRaisingEvents = true;

                        // Only rows with a link can produce a file, e.g. 12 listed rows of which
                        // 10 have an XML value set ArchivosDescargables to 10.
                        var rows2Download = dt.Select("XML is not null and XML <> ''", "",DataViewRowState.CurrentRows);
                        if(rows2Download != null)
                        {
                            ArchivosDescargables=rows2Download.Length;
                        }

                        XMLSATHandler handler = new XMLSATHandler();
                        try
                        {
                            // Blocks until the parallel download returns. In the shown call dt is
                            // ComprobantesSAT, the same table onCreated updates from the watcher
                            // thread during this call.
                            handler.ParallelDownload(dt, folder, cookie);
                        }
                        finally
                        {
                            // The watcher is detached when ParallelDownload returns or throws.
                            // Files created in this folder later no longer touch ComprobantesSAT
                            // or the counter.
                            fileWatcher.EnableRaisingEvents = false;
                            fileWatcher.Created -= onCreated;
                            fileWatcher.Dispose();
                            // Resets the progress counter for the next run, also when
                            // ParallelDownload threw.
                            rowIndex = 0;
                        }
                    }
                    else
                    {
                        throw new Exception("No se pudo comprobar la conexión al SAT");
                    }
                }
                else
                {
                    // Reached when no cookie could be read from the page.
                    throw new Exception("No se pudo comprobar la conexión al SAT");
                }
            }
            else
            {
                throw new Exception("El directorio especificado no existe");
            }
        }

        /// <summary>
        /// Runs the download stage of the V2 flow and hands back, through folder, the place the
        /// files went, or an empty string when the page listed nothing. Exceptions from any step
        /// propagate to the caller; the finally block only clears the status text and closes the
        /// wait form.
        /// </summary>
        void downloadComprobantes(out string folder)
        {
            // Assigned first, so the caller's variable holds an empty string even if a later step
            // throws.
            folder = "";
            try
            {
                // Guarded so a wait form that is already open is reused rather than shown again.
                if (!SplashScreenManager2.IsSplashFormVisible)
                {
                    SplashScreenManager2.ShowWaitForm();
                }
                SetProgramMessage("Procesando");
                SplashScreenManager2.SetWaitFormCaption("Procesando.");

                CLS_SATBot bot = new CLS_SATBot();
                XMLSATHandler handler = new XMLSATHandler();
                CLS_GeneralConfig_BAL gconfigBal = new CLS_GeneralConfig_BAL();

                // Reloaded on each run, so the folder paths here and the auto-import flags read
                // later come from the stored configuration.
                generalConfigInfo = gconfigBal.GetGeneralConfigInfo();

                // Both invoice folders are created if missing; the download folder itself comes
                // from bot.getFolder below.
                if (!Directory.Exists(generalConfigInfo.FolderFacturasEmitidas))
                {
                    Directory.CreateDirectory(generalConfigInfo.FolderFacturasEmitidas);

                }

                if (!Directory.Exists(generalConfigInfo.FolderFacturasRecibidas))
                {
                    Directory.CreateDirectory(generalConfigInfo.FolderFacturasRecibidas);
                }

                // Three tables with the same column layout: ComprobantesSAT receives the page
                // rows, the other two start empty.
                ComprobantesSAT = CLS_SATBot.FormatTable();
                FaltantesSAT = CLS_SATBot.FormatTable();
                ErroresSAT = CLS_SATBot.FormatTable();

                // Reads the results from the page currently shown in the browser into
                // ComprobantesSAT.
                bot.getResultsDataTable(SATwebBrowser, ComprobantesSAT);

                if (ComprobantesSAT.Rows.Count > 0)
                {
                    SplashScreenManager2.SetWaitFormCaption("Descargando...");
                    // The cookie is taken for the document's current address and passed to every
                    // file request in downloadParallel.
                    string cookie = XMLSATHandler.getCookie(SATwebBrowser.Document.Url.ToString());

                    folder = bot.getFolder(SATwebBrowser);

                    downloadParallel(folder, cookie, ComprobantesSAT);

                    // Rows whose XML column is null have no file and are registered from their
                    // portal columns instead. A row holding an empty string is matched neither by
                    // this filter nor by the download filter.
                    var rFaltantes = ComprobantesSAT.Select("[XML] is null");

                    if (rFaltantes != null && rFaltantes.Length != 0)
                    {
                        this.importFaltantes(rFaltantes);
                    }
                }
                else
                {
                    folder = "";   // no hay nada que descargar
                }
            }
            finally
            {
                // Runs on success and on failure, so the wait form is closed whether the steps
                // succeed or throw.
                SetProgramMessage("");
                if (SplashScreenManager2.IsSplashFormVisible)
                {
                    SplashScreenManager2.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Imports every .xml file in folder, matching each file to its ComprobantesSAT row by the
        /// name before the first dot, and writes the outcome to that row's Importado and Resultado
        /// columns. A failure on one file is recorded on its row and in the log, and the loop moves
        /// on to the next file. A failure outside the loop ends the import with a message, and an
        /// empty folder argument throws before anything is shown.
        /// </summary>
        void import(string folder)
        {
            if (!String.IsNullOrEmpty(folder))
            {
                try
                {
                    if (!SplashScreenManager2.IsSplashFormVisible)
                    {
                        SplashScreenManager2.ShowWaitForm();
                    }
                    SplashScreenManager2.SetWaitFormCaption("Importando al sistema.");
                    SplashScreenManager2.SetWaitFormDescription("");

                    CLS_GeneralConfig_BAL gconfigBal = new CLS_GeneralConfig_BAL()
                    {
                        ConnectionString = CONFIG.SystemConnectionString
                    };
                    gconfigBal.GetGeneralConfigInfo();

                    CLS_CompaniaBAL compaBal = new CLS_CompaniaBAL();
                    CLS_CompaniaInfo compaInfo = compaBal.GetCompaniaInfo();

                    // 1-based count of files handled, shown as progress; it advances only when a
                    // file gets through all the import steps.
                    int pasada = 1;

                    CLS_Bitacora_BAL BitacoraBal = new CLS_Bitacora_BAL();
                    // One log object serves the whole loop, so values set for one file stay in it
                    // for the next unless they are overwritten.
                    CLS_BitacoraInfo bitacoraData = new CLS_BitacoraInfo();

                    DirectoryInfo dir = new DirectoryInfo(folder);
                    CLS_IoXML_BAL ioxml = new CLS_IoXML_BAL();
                    List<CLS_gMaestraInfo> invoices = new List<CLS_gMaestraInfo>();
                    CLS_gMaestraSAT_BAL gmaestraSATBal = new CLS_gMaestraSAT_BAL();
                    CLS_gComproanteSAT_BAL gcomprobanteBal = new CLS_gComproanteSAT_BAL();

                    // Fresh collectors for this run, filled file by file by FillAdditionalBooks.
                    ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, gmaestraSATBal.ConnectionString);
                    SuppliersDataset = new CLS_BookDataset("eSupplier", "1 > 2", null, gmaestraSATBal.ConnectionString);
                    TrabajadorDataset = new CLS_BookDataset("eEmployee", "1 > 2", null, gmaestraSATBal.ConnectionString);
                    ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, gmaestraSATBal.ConnectionString);
                    SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, gmaestraSATBal.ConnectionString);
                    TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, gmaestraSATBal.ConnectionString);

                    FileInfo[] files = dir.GetFiles("*.xml");

                    // The result columns are added only when absent, so repeated imports over the
                    // same ComprobantesSAT reuse them.
                    if (!ComprobantesSAT.Columns.Contains("Importado"))
                    {
                        ComprobantesSAT.Columns.Add("Importado", typeof(Boolean));
                    }

                    if (!ComprobantesSAT.Columns.Contains("Resultado"))
                    {
                        ComprobantesSAT.Columns.Add("Resultado", typeof(String));
                    }

                    foreach (FileInfo file in files)
                    {
                        // The file name up to the first dot is the UUID, e.g. ABC.xml looks up
                        // UUID = 'ABC'.
                        var res = ComprobantesSAT.Select(String.Format("UUID = '{0}'", file.Name.Substring(0, file.Name.IndexOf('.'))), "", DataViewRowState.CurrentRows);
                        try
                        {
                            SplashScreenManager2.SetWaitFormDescription(String.Format(" {0} de {1} comprobantes", pasada, files.Length));
                            // Lets the wait form repaint between files, since this loop runs on
                            // the UI thread.
                            Application.DoEvents();
                            CLS_gMaestraInfo invoiceData = new CLS_gMaestraInfo();

                            #region Fill Invoice Data From DataRow
                            // res[0] throws when no row has this UUID. The inner catch then only
                            // writes the log, because there is no row to mark.
                            invoiceData = CLS_SATBot.GetgMaestraInfoFromData(invoiceData, res[0], generalConfig, compaInfo);
                            #endregion Fill Invoice Data From DataRow

                            if (!String.IsNullOrEmpty(file.FullName))
                            {
                                try
                                {
                                    // Payment form and method are read from the Comprobante
                                    // element. A missing attribute gives an empty string, and any
                                    // read error keeps the values already set from the row.
                                    DataSet xdoc = new DataSet();
                                    xdoc.ReadXml(file.FullName);
                                    invoiceData.FormaDePago = !xdoc.Tables["Comprobante"].Columns.Contains("FormaPago") ? string.Empty : xdoc.Tables["Comprobante"].Rows[0]["FormaPago"].ToString();
                                    invoiceData.MetodoDePago = !xdoc.Tables["Comprobante"].Columns.Contains("MetodoPago") ? string.Empty : xdoc.Tables["Comprobante"].Rows[0]["MetodoPago"].ToString();
                                }
                                catch (Exception)
                                {

                                }
                            }

                            #region Import [.xml] to database
                            // Stores the invoice from the file and its row; bitacoraData is passed
                            // by reference, so this call can fill in the log entry.
                            gmaestraSATBal.ImportComprobante(ref invoiceData, ref bitacoraData, compaInfo, file, res[0]);
                            #endregion Import [.xml] to database

                            #region Create [AdditionalBooks .xml]                            
                            // Errors here are appended to the row's Resultado and do not stop the
                            // file from counting as imported.
                            var additionalBooks = new CLS_AdditionalComponentsBAL();
                            try
                            {
                                additionalBooks.FillAdditionalBooks(invoiceData.Origen, file.FullName, ref ClientsDataset, ref SuppliersDataset, ref TrabajadorDataset,
                                    ref ProductDataset, ref SupplierProductDataset, ref TrabajadorProductDataset);
                            }
                            catch (Exception e)
                            {
                                if (res != null && res.Length != 0)
                                {
                                    // Appends to the existing text, e.g. a null Resultado and
                                    // message X give " - X".
                                    res[0]["Resultado"] = String.Format("{0} - {1}", res[0]["Resultado"], e.Message);
                                }
                            }
                            #endregion Create [AdditionalBooks .xml]

                            bitacoraData.FileName = file.Name;
                            bitacoraData.FechaImportacion = DateTime.Now;
                            bitacoraData.XML = invoiceData == null || String.IsNullOrEmpty(invoiceData.XML) ? "" : invoiceData.XML;
                            bitacoraData.FullFileName = file.FullName;
                            bitacoraData.Origen = String.IsNullOrEmpty(invoiceData.Origen) ? "Desconocido" : invoiceData.Origen;
                            bitacoraData.FechaDeEvento = DateTime.Now;
                            bitacoraData.Usuario = gUsuario.Login;
                            bitacoraData.Evento = "Importación";
                            pasada++;                            

                            if (bitacoraData != null)
                            {
                                BitacoraBal.Save(bitacoraData);
                            }
                            if (res != null && res.Length != 0)
                            {
                                res[0]["Importado"] = true;
                                // Appended after any book error, e.g. " - X - OK" when
                                // FillAdditionalBooks failed with X, and " - OK" otherwise.
                                res[0]["Resultado"] = String.Format("{0} - {1}", res[0]["Resultado"], "OK");
                            }
                        }
                        catch (Exception e)
                        {
                            // Any failure before this point marks the row as not imported, with
                            // only the error text.
                            if (res != null && res.Length != 0)
                            {
                                res[0]["Importado"] = false;
                                res[0]["Resultado"] = e.Message;
                            }
                            // The log entry is saved with the error message and the current times.
                            if (bitacoraData != null)
                            {
                                bitacoraData.Message = e.Message;
                                bitacoraData.FechaImportacion = DateTime.Now;
                                bitacoraData.FechaDeEvento = DateTime.Now;
                                BitacoraBal.Save(bitacoraData);
                            }
                        }
                    }
                }
                catch (Exception e)
                {
                    // Errors outside the per-file handling, such as a failing company lookup, end
                    // the import with a message.
                    MessageBox.Show(e.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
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
                // Reached when the caller passes no folder, e.g. the empty string that
                // downloadComprobantes returns when nothing was listed.
                throw new Exception("No se pudo encontrar el directorio de origen");
            }
        }

        /// <summary>
        /// Registers each row of FaltantesSAT. A UUID already stored is marked cancelled, and an
        /// unknown one is created from the portal's columns, with its cancellation taken from
        /// Estado. The first failing row stops the loop and its message is shown.
        /// </summary>
        void importFaltantes()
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
                    CLS_gMaestraSAT_BAL gmaestraSATBal = new CLS_gMaestraSAT_BAL();
                    foreach (DataRow fRow in FaltantesSAT.Rows)
                    {
                        // Stored records are marked cancelled whatever their Estado says.
                        if (gmaestraSATBal.ExistComprobante(fRow["UUID"].ToString()))
                        {
                            CLS_gMaestraInfo invoiceData = gmaestraSATBal.GetEntityObjectsByUUID(fRow["UUID"].ToString(), new CLS_gMaestraSATFieldNames());

                            invoiceData.Cancelado = true;

                            gmaestraSATBal.Save(invoiceData);
                        }
                        else
                        {
                            CLS_gMaestraInfo invoiceData = new CLS_gMaestraInfo();
                            invoiceData.uuid = fRow["UUID"].ToString();
                            invoiceData.RFCEmisor = fRow["RFC Emisor"].ToString();
                            invoiceData.RFCReceptor = fRow["RFC Receptor"].ToString();
                            invoiceData.RazonSocialEmisor = fRow["Razón Social Emisor"].ToString();
                            invoiceData.RazonSocialReceptor = fRow["Razón Social Receptor"].ToString();
                            // Convert.ToDateTime parses with the current culture, so the portal's
                            // date text must be in that format.
                            invoiceData.FechaFacturacion = Convert.ToDateTime(fRow["Fecha de Emisión"]);
                            invoiceData.FechaTimbrado = Convert.ToDateTime(fRow["Fecha de Timbrado"]);
                            // The "$" sign and the comma thousands separators are stripped before
                            // conversion, e.g. "$1,150.25" becomes "1150.25".
                            invoiceData.Total = Convert.ToDouble(fRow["Total"].ToString().Replace("$", "").Replace(",", ""));
                            // Upper-cased, e.g. Ingreso becomes INGRESO.
                            invoiceData.TipoComprobante = fRow["Tipo Comprobante"].ToString().ToUpper();
                            // Compared after ToUpper, so Cancelado and cancelado both set the
                            // flag.
                            invoiceData.Cancelado = String.Equals(fRow["Estado"].ToString().ToUpper(), "CANCELADO") ? true : false;

                            gmaestraSATBal.Save(invoiceData);
                        }
                    }
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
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
        /// Does the same registration as the parameterless overload, but for the given rows, which
        /// downloadComprobantes passes as the ComprobantesSAT rows without XML. New records are
        /// filled by GetgMaestraInfoFromData. Each handled row is marked Importado, and only new
        /// ones get Resultado OK.
        /// </summary>
        void importFaltantes(DataRow[] rows)
        {
            try
            {
                // Read once before the loop from the system connection and shared by every new
                // record.
                CLS_GeneralConfig_Info generalcfg = new CLS_GeneralConfig_BAL()
                {
                    ConnectionString = CONFIG.SystemConnectionString
                }.GetGeneralConfigInfo();
                if (!SplashScreenManager2.IsSplashFormVisible)
                {
                    SplashScreenManager2.ShowWaitForm();
                }
                SplashScreenManager2.SetWaitFormCaption("Verificando Cancelados.");
                SplashScreenManager2.SetWaitFormDescription("");

                CLS_gMaestraSAT_BAL gmaestraSATBal = new CLS_gMaestraSAT_BAL();
                CLS_CompaniaBAL compaBal = new CLS_CompaniaBAL();
                CLS_CompaniaInfo compaInfo = compaBal.GetCompaniaInfo();
                
                foreach (DataRow row in rows)
                {
                    // Se verifica si el Comprobante Existe en el Sistema
                    if (gmaestraSATBal.ExistComprobante(row["UUID"].ToString()))
                    {
                        CLS_gMaestraInfo invoiceData = gmaestraSATBal.GetEntityObjectsByUUID(row["UUID"].ToString(), new CLS_gMaestraSATFieldNames());

                        invoiceData.Cancelado = true;

                        gmaestraSATBal.Save(invoiceData);
                        // Columns are added to the row's own table on demand, so the first row
                        // handled creates them for all later rows.
                        if (!row.Table.Columns.Contains("Importado"))
                        {
                            row.Table.Columns.Add("Importado", typeof(bool));
                        }
                        // Resultado is left as it was for rows that already existed.
                        row["Importado"] = true;
                    }
                    else
                    {
                        // No se Encuentra en el Sistema el comprobante (Ingresar)
                        CLS_gMaestraInfo invoiceData = new CLS_gMaestraInfo();
                        // Filled from the portal row with the configuration and company read
                        // above, instead of the columns copied field by field in the other
                        // overload.
                        invoiceData = CLS_SATBot.GetgMaestraInfoFromData(invoiceData, row, generalcfg, compaInfo);
                        gmaestraSATBal.Save(invoiceData);

                        if (!row.Table.Columns.Contains("Importado"))
                        {
                            row.Table.Columns.Add("Importado", typeof(bool));
                        }
                        if (!row.Table.Columns.Contains("Resultado"))
                        {
                            row.Table.Columns.Add("Resultado", typeof(string));
                        }
                        row["Importado"] = true;
                        row["Resultado"] = "OK";
                    }
                }
            }
            catch (Exception e)
            {
                // A failing row stops the rest; rows already handled keep their marks.
                MessageBox.Show(e.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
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
        /// Offers the failed downloads when ErroresSAT has rows; otherwise it shows the whole
        /// ComprobantesSAT list as a summary.
        /// </summary>
        void showErrors()
        {
            if (ErroresSAT != null && ErroresSAT.Rows.Count > 0)
            {
                // With 3 failures, for example, the prompt asks whether to view 3 comprobantes.
                if (MessageBox.Show(String.Format("No se han podido descargar {0} comprobantes. Desea visualizarlos?", ErroresSAT.Rows.Count), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                {
                    using (xANR120010 errors = new xANR120010())
                    {
                        errors.setDatasource(ErroresSAT);
                        errors.ShowDialog();
                    }
                }
            }
            else
            {
                using (xANR120010 errors = new xANR120010() { Text = "RESUMEN DE LA DESCARGA" })
                {
                    errors.setDatasource(ComprobantesSAT);
                    errors.ShowDialog();
                }
            }        
        }
        
        /// <summary>
        /// Lets the user save the clients collected in ClientsDataset. When there is no
        /// configuration or its auto-import flag is off, the user is asked first and the list opens
        /// for review. With the flag on, the list opens at once through the constructor that takes
        /// the table and the flag. Errors are shown as a message.
        /// </summary>
        void importClients()
        {
            try 
            {
                if (ClientsDataset != null && ClientsDataset.HeaderTable.Rows.Count > 0)
                {
                    // A null configuration counts as auto-import off, so the prompt path is taken.
                    if (generalConfigInfo == null || !generalConfigInfo.AutoImmportClient)
                    {
                        if (MessageBox.Show(String.Format("Se han encontrado {0} nuevos Clientes. Desea guardarlos?", ClientsDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                        {
                            using (xANC180010 screen = new xANC180010())
                            {
                                screen.setDataSource(ClientsDataset.HeaderTable);
                                screen.Text = "Clientes";
                                screen.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        // The flag is true on this branch, so the screen always receives true
                        // here.
                        using (xANC180010 screen = new xANC180010(ClientsDataset.HeaderTable, generalConfigInfo.AutoImmportClient))
                        {
                            screen.Text = "Clientes";
                            screen.ShowDialog();
                        }
                    }
                }
            }
            catch(Exception e)
            {
                MessageBox.Show(e.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Same flow as importClients for SuppliersDataset, decided by AutoImmportSupplier.
        /// </summary>
        void importSuppliers()
        {            
            try
            {
                if (SuppliersDataset != null && SuppliersDataset.HeaderTable.Rows.Count > 0)
                {
                    if (generalConfigInfo == null || !generalConfigInfo.AutoImmportSupplier)
                    {
                        if (MessageBox.Show(String.Format("Se han encontrado {0} nuevos Proveedores. Desea guardarlos?", SuppliersDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                        {
                            using (xANC180010 screen = new xANC180010())
                            {
                                screen.setDataSource(SuppliersDataset.HeaderTable);
                                screen.Text = "Proveedores";
                                screen.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (xANC180010 screen = new xANC180010(SuppliersDataset.HeaderTable, generalConfigInfo.AutoImmportSupplier))
                        {
                            screen.Text = "Proveedores";
                            screen.ShowDialog();
                        }
                    }
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Same flow as importClients for TrabajadorDataset, decided by AutoImmportTrabajador.
        /// </summary>
        void importWorkers()
        {
            try
            {
                if (TrabajadorDataset != null && TrabajadorDataset.HeaderTable.Rows.Count > 0)
                {
                    if (generalConfigInfo == null || !generalConfigInfo.AutoImmportTrabajador)
                    {
                        if (MessageBox.Show(String.Format("Se han encontrado {0} nuevos Trabajadores. Desea guardarlos?", TrabajadorDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                        {
                            using (xANC180010 screen = new xANC180010())
                            {
                                screen.setDataSource(TrabajadorDataset.HeaderTable);
                                screen.Text = "Trabajadores";
                                screen.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (xANC180010 screen = new xANC180010(TrabajadorDataset.HeaderTable, generalConfigInfo.AutoImmportTrabajador))
                        {
                            screen.Text = "Trabajadores";
                            screen.ShowDialog();
                        }
                    }
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Same flow as importClients for ProductDataset, but with the product screen xANC190010
        /// and the AutoImmportProduct flag.
        /// </summary>
        void importProducts()
        {
            
            try
            {
                if (ProductDataset != null && ProductDataset.HeaderTable.Rows.Count > 0)
                {
                    if (generalConfigInfo == null || !generalConfigInfo.AutoImmportProduct)
                    {
                        if (MessageBox.Show(String.Format("Se han encontrado {0} nuevos Productos. Desea guardarlos?", ProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                        {
                            using (xANC190010 screen = new xANC190010())
                            {
                                screen.setDataSource(ProductDataset.HeaderTable);
                                screen.Text = "Productos";
                                screen.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (xANC190010 screen = new xANC190010(ProductDataset.HeaderTable, generalConfigInfo.AutoImmportProduct))
                        {
                            screen.Text = "Productos";
                            screen.ShowDialog();
                        }
                    }
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Same flow as importProducts for SupplierProductDataset, decided by
        /// AutoImportSupplierProduct.
        /// </summary>
        void importSupplierProducts()
        {
            try
            {
                if (SupplierProductDataset != null && SupplierProductDataset.HeaderTable.Rows.Count > 0)
                {
                    if (generalConfigInfo == null || !generalConfigInfo.AutoImportSupplierProduct)
                    {
                        if (MessageBox.Show(String.Format("Se han encontrado {0} nuevos Productos de proveedor. Desea guardarlos?", SupplierProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                        {
                            using (xANC190010 screen = new xANC190010())
                            {
                                screen.setDataSource(SupplierProductDataset.HeaderTable);
                                screen.Text = "Productos Proveedores";
                                screen.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (xANC190010 screen = new xANC190010(SupplierProductDataset.HeaderTable, generalConfigInfo.AutoImportSupplierProduct))
                        {
                            screen.Text = "Productos Proveedores";
                            screen.ShowDialog();
                        }
                    }
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Same flow as importProducts for TrabajadorProductDataset, decided by
        /// AutoImportTrabajadorProduct.
        /// </summary>
        void importWorkerProducts()
        {
            try
            {
                if (TrabajadorProductDataset != null && TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
                {
                    if (generalConfigInfo == null || !generalConfigInfo.AutoImportTrabajadorProduct)
                    {
                        if (MessageBox.Show(String.Format("Se han encontrado {0} nuevos Productos de proveedor. Desea guardarlos?", TrabajadorProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                        {
                            using (xANC190010 screen = new xANC190010())
                            {
                                screen.setDataSource(TrabajadorProductDataset.HeaderTable);
                                screen.Text = "Productos Trabajador";
                                screen.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        using (xANC190010 screen = new xANC190010(TrabajadorProductDataset.HeaderTable, generalConfigInfo.AutoImportTrabajadorProduct))
                        {
                            screen.Text = "Productos Trabajador";
                            screen.ShowDialog();
                        }
                    }
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        #region Events

        /// <summary>
        /// Shows the form's type name in the status bar, loads the configuration that import and
        /// the login page handler read, and opens the portal home.
        /// </summary>
        private void xANC100010_Load(object sender, EventArgs e)
        {
            FormNameBarStaticItem.Caption = GetType().Name;

            CLS_GeneralConfig_BAL BalGral = new CLS_GeneralConfig_BAL();
            generalConfig = BalGral.GetGeneralConfigInfo();
            SATwebBrowser.Navigate(portalSAT);
        }

        /// <summary>
        /// Steps back in the browser's history.
        /// </summary>
        private void VolverbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            SATwebBrowser.GoBack();
        }

        private void HomebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            SATwebBrowser.Navigate(portalSAT);
        }

        /// <summary>
        /// Completely reloads the page without using cached content.
        /// </summary>
        private void ActualizrButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            SATwebBrowser.Refresh(WebBrowserRefreshOption.Completely);
        }


        /// <summary>
        /// Downloads and imports in one pass on the UI thread. Each listed row with a link is
        /// fetched one at a time into the folder from bot.getFolder. Every .xml file found there is
        /// imported and deleted, the collected books are offered for saving, and rows without a
        /// link are registered from their portal columns. Failed downloads go to ErroresSAT and are
        /// counted in a closing message.
        /// </summary>
        private void DescargarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {                
                SetProgramMessage("Procesando");
                SplashScreenManager2.ShowWaitForm();
                SplashScreenManager2.SetWaitFormCaption("Procesando.");

                CLS_SATBot bot = new CLS_SATBot();
                XMLSATHandler handler = new XMLSATHandler();                
                CLS_GeneralConfig_BAL gconfigBal = new CLS_GeneralConfig_BAL();

                // Results are kept in a local table, so onCreated and the methods working on
                // ComprobantesSAT do not see this run's rows.
                DataTable Resultados = CLS_SATBot.FormatTable();
                ErroresSAT = CLS_SATBot.FormatTable();

                bot.getResultsDataTable(SATwebBrowser, Resultados);

                if (Resultados.Rows.Count > 0)
                {                    
                    SplashScreenManager2.SetWaitFormCaption("Descargando...");
                    string cookie = XMLSATHandler.getCookie(SATwebBrowser.Document.Url.ToString());                    
                    // Indices into Resultados of the rows that have no XML link.
                    List<int> offlineComprobantes = new List<int>();

                    string folderName = bot.getFolder(SATwebBrowser);

                    // Rows without an XML link are remembered by index and registered later from
                    // portal data. A failed download is recorded in ErroresSAT and skipped with
                    // continue, which also skips the progress update for that row.
                    for (int i = 0; i < Resultados.Rows.Count; i++)
                    {
                        // ToString turns a null cell into an empty string, so null and empty links
                        // both count as offline.
                        if (!String.IsNullOrEmpty(Resultados.Rows[i]["XML"].ToString()))
                        {
                            try
                            {
                                handler.downloadXML(Resultados.Rows[i]["UUID"].ToString(), folderName, Resultados.Rows[i]["XML"].ToString(), cookie);
                            }
                            catch (System.TimeoutException)
                            {
                                add2Table(Resultados.Rows[i], ErroresSAT);
                                continue;
                            }
                            catch (Exception)
                            {
                                add2Table(Resultados.Rows[i], ErroresSAT);
                                continue;
                            }
                        }
                        else
                        {
                            offlineComprobantes.Add(i);
                        }
                        // For row index 4 of 20, for example, this shows Descargados: 5 and 5 de
                        // 20.
                        SetProgramMessage(String.Format("Descargados: {0}", i + 1));
                        SplashScreenManager2.SetWaitFormDescription(String.Format(" {0} de {1} comprobantes",(i+1), Resultados.Rows.Count));
                        Application.DoEvents();
                    }

                    SplashScreenManager2.SetWaitFormCaption("Importando al sistema.");
                    SplashScreenManager2.SetWaitFormDescription("");

                    // Counts imported files against the row count of Resultados, e.g. 3 de 20 even
                    // when only 18 files are in the folder.
                    int pasada = 1;

                    CLS_Bitacora_BAL BitacoraBal = new CLS_Bitacora_BAL();
                    CLS_BitacoraInfo bitacoraData = new CLS_BitacoraInfo();

                    try
                    {
                        // Stops the import before any file is read when no company is configured;
                        // the catch below shows the message.
                        if (new CLS_CompaniaBAL { ConnectionString = BitacoraBal.ConnectionString }.GetCompaniaInfo() == null)
                        {
                            throw new Exception("Primero debe establecer la configuración de la empresa.");
                        }                        

                        // All .xml files present in the folder are processed.
                        DirectoryInfo dir = new DirectoryInfo(folderName);
                        CLS_IoXML_BAL ioxml = new CLS_IoXML_BAL();
                        List<CLS_gMaestraInfo> invoices = new List<CLS_gMaestraInfo>();
                        CLS_gMaestraSAT_BAL gmaestraSATBal = new CLS_gMaestraSAT_BAL();
                        CLS_gComproanteSAT_BAL gcomprobanteBal = new CLS_gComproanteSAT_BAL();
                        // Holds the XML text of the last processed invoice for its log entry.
                        string lastGuid = "";

                        ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, gmaestraSATBal.ConnectionString);
                        SuppliersDataset = new CLS_BookDataset("eSupplier", "1 > 2", null, gmaestraSATBal.ConnectionString);
                        TrabajadorDataset = new CLS_BookDataset("eEmployee", "1 > 2", null, gmaestraSATBal.ConnectionString);
                        ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, gmaestraSATBal.ConnectionString);
                        SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, gmaestraSATBal.ConnectionString);
                        TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, gmaestraSATBal.ConnectionString);

                        foreach (FileInfo fi in dir.GetFiles("*.xml"))
                        {
                            try
                            {
                                SplashScreenManager2.SetWaitFormDescription(String.Format(" {0} de {1} comprobantes", pasada, Resultados.Rows.Count));

                                Application.DoEvents();
                                // invoiceData comes from the XML file. Each file starts with a
                                // fresh log object, which GetXMLInfo may fill in.
                                bitacoraData = new CLS_BitacoraInfo();
                                CLS_gMaestraInfo invoiceData = ioxml.GetXMLInfo(fi.FullName, ref bitacoraData);

                                // Loaded as a cfdv3_2 Comprobante for the payroll branch, which
                                // reads its first concept.
                                LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante cmp = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(fi.FullName);                                

                                if (invoiceData == null)
                                {
                                    throw new Exception("No he podido crear el objeto gMaestraInfo");
                                }

                                CLS_ReciboSAT_BAL factura = new CLS_ReciboSAT_BAL();
                                // Payroll receipts are saved as receipts first. The returned key
                                // and the version written to vers decide how the invoice is
                                // completed: 1.2 uses the 1.2 filler and any other value uses the
                                // default one.
                                if (invoiceData.Origen == "Recibos de Nómina")
                                {
                                    String vers = "";

                                    invoiceData.ClaveNomina = factura.Save(fi.FullName, cmp, ref vers, invoiceData.uuid);

                                    // Conceptos[0] throws when the receipt has no concepts, and
                                    // the per-file catch then logs the file.
                                    invoiceData.TipoNomina = cmp.Conceptos[0].descripcion;

                                    if (vers == "1.2")
                                    {
                                        factura.FillgMaestraObjectWithRecibo12(ref invoiceData, fi.FullName);
                                    }
                                    else
                                    {
                                        factura.FillgMaestraObjectWithRecibo(ref invoiceData, fi.FullName);
                                    }
                                }

                                // New UUIDs are created and their books collected; existing ones
                                // only get their cancellation state refreshed from the portal.
                                if (!gmaestraSATBal.ExistComprobante(invoiceData.uuid))
                                {
                                    invoiceData.IsValid = true;
                                    // Matched against Resultados by upper-cased UUID. If no row
                                    // matches, [0] throws and the file is logged as failed and
                                    // stays in the folder.
                                    if (String.Equals(Resultados.Select("UUID ='" + invoiceData.uuid.ToUpper() + "'")[0]["Estado"].ToString().ToUpper(), "CANCELADO"))
                                    {
                                        invoiceData.Cancelado = true;
                                    }
                                    else
                                    {
                                        invoiceData.Cancelado = false;
                                    }

                                    #region Create [AdditionalBooks .xml]
                                    var additionalBooks = new CLS_AdditionalComponentsBAL();
                                    // Books are filled before saving, so an error here also leaves
                                    // the invoice unsaved.
                                    additionalBooks.FillAdditionalBooks(invoiceData.Origen, fi.FullName, ref ClientsDataset, ref SuppliersDataset, ref TrabajadorDataset, 
                                        ref ProductDataset, ref SupplierProductDataset, ref TrabajadorProductDataset);
                                    #endregion Create [AdditionalBooks .xml]
                                    int newIdgMaestra = gmaestraSATBal.Save(invoiceData);
                                    // Only a positive id leads to the comprobante record and the
                                    // success message; otherwise the log keeps whatever GetXMLInfo
                                    // put in it.
                                    if (newIdgMaestra > 0)
                                    {

                                        CLS_gComprobanteInfo comprobante = CLS_IoXMLBAL.CreategComprobanteObject(fi.FullName, newIdgMaestra, invoiceData.VersionCFDI, "");

                                        if (comprobante == null)
                                        {
                                            throw new Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.");
                                        }
                                        gcomprobanteBal.Save(comprobante);

                                        bitacoraData.IdgMaestra = newIdgMaestra;
                                        bitacoraData.Message = "Importado ok";
                                    }
                                }
                                else
                                {
                                    // Reloads the stored record, so only its cancellation flag
                                    // changes before saving.
                                    invoiceData = gmaestraSATBal.GetEntityObjectsByUUID(invoiceData.uuid, new CLS_gMaestraSATFieldNames());
                                    if (String.Equals(Resultados.Select("UUID ='" + invoiceData.uuid.ToUpper() + "'")[0]["Estado"].ToString().ToUpper(), "CANCELADO"))
                                    {
                                        invoiceData.Cancelado = true;
                                    }
                                    else
                                    {
                                        invoiceData.Cancelado = false;
                                    }
                                    gmaestraSATBal.Save(invoiceData);
                                    bitacoraData.Message = String.Format("Ya existe el comprobante {0}-{1}", invoiceData.Serie, invoiceData.Folio);
                                }

                                lastGuid = invoiceData.XML;
                                bitacoraData.FileName = fi.Name;
                                bitacoraData.FechaImportacion = DateTime.Now;
                                bitacoraData.XML = String.IsNullOrEmpty(lastGuid) ? "" : lastGuid;
                                bitacoraData.FullFileName = fi.FullName;
                                bitacoraData.Origen = String.IsNullOrEmpty(invoiceData.Origen) ? "Desconocido" : invoiceData.Origen;
                                bitacoraData.FechaDeEvento = DateTime.Now;
                                bitacoraData.Usuario = gUsuario.Login;
                                bitacoraData.Evento = "Importación";
                                // Deleted only after all earlier steps succeeded, so a failing
                                // file stays in the folder.
                                File.Delete(fi.FullName);
                                pasada++;

                                if (bitacoraData != null)
                                {
                                    BitacoraBal.Save(bitacoraData);
                                }
                            }
                            catch (Exception exi)
                            {
                                // Logs the failing file with its message; the file is not deleted
                                // and pasada does not advance.
                                if (bitacoraData != null)
                                {
                                    bitacoraData.Message = exi.Message;
                                    BitacoraBal.Save(bitacoraData);
                                }
                            }
                        }

                        // Each collected book is offered in turn. The wait form is closed before
                        // the first prompt and stays closed for the rest, unless the offline block
                        // reopens it.
                        if (ClientsDataset.HeaderTable != null && ClientsDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible)
                            {
                                SplashScreenManager2.CloseWaitForm();
                            }
                            if (MessageBox.Show(String.Format("Se han encontrado {0} Clientes. Desea guardarlos?", ClientsDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                            {
                                using (xANC180010 screen = new xANC180010())
                                {
                                    screen.setDataSource(ClientsDataset.HeaderTable);
                                    screen.Text = "Clientes";
                                    screen.ShowDialog();
                                }
                            }
                        }

                        if (SuppliersDataset.HeaderTable != null && SuppliersDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible)
                            {
                                SplashScreenManager2.CloseWaitForm();
                            }
                            if (MessageBox.Show(String.Format("Se han encontrado {0} Proveedores. Desea guardarlos?", SuppliersDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                            {
                                using (xANC180010 screen = new xANC180010())
                                {
                                    screen.setDataSource(SuppliersDataset.HeaderTable);
                                    screen.Text = "Proveedores";
                                    screen.ShowDialog();
                                }
                            }
                        }

                        if (TrabajadorDataset.HeaderTable != null && TrabajadorDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible)
                            {
                                SplashScreenManager2.CloseWaitForm();
                            }
                            if (MessageBox.Show(String.Format("Se han encontrado {0} Trabajadores. Desea guardarlos?", TrabajadorDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                            {
                                using (xANC180010 screen = new xANC180010())
                                {
                                    screen.setDataSource(TrabajadorDataset.HeaderTable);
                                    screen.Text = "Trabajadores";
                                    screen.ShowDialog();
                                }
                            }
                        }

                        // Product lists open in xANC190010 instead of xANC180010.
                        if (ProductDataset.HeaderTable != null && ProductDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible)
                            {
                                SplashScreenManager2.CloseWaitForm();
                            }
                            if (MessageBox.Show(String.Format("Se han encontrado {0} Productos. Desea guardarlos?", ProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                            {
                                using (xANC190010 screen = new xANC190010())
                                {
                                    screen.setDataSource(ProductDataset.HeaderTable);
                                    screen.Text = "Productos";
                                    screen.ShowDialog();
                                }
                            }
                        }

                        if (SupplierProductDataset.HeaderTable != null && SupplierProductDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible)
                            {
                                SplashScreenManager2.CloseWaitForm();
                            }
                            if (MessageBox.Show(String.Format("Se han encontrado {0} Productos de proveedor. Desea guardarlos?", SupplierProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                            {
                                using (xANC190010 screen = new xANC190010())
                                {
                                    screen.setDataSource(SupplierProductDataset.HeaderTable);
                                    screen.Text = "Productos Proveedores";
                                    screen.ShowDialog();
                                }
                            }
                        }

                        if (TrabajadorProductDataset.HeaderTable != null && TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
                        {
                            if (SplashScreenManager2.IsSplashFormVisible)
                            {
                                SplashScreenManager2.CloseWaitForm();
                            }
                            if (MessageBox.Show(String.Format("Se han encontrado {0} Productos de trabajadores. Desea guardarlos?", TrabajadorProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                            {
                                using (xANC190010 screen = new xANC190010())
                                {
                                    screen.setDataSource(TrabajadorProductDataset.HeaderTable);
                                    screen.Text = "Productos Trabajador";
                                    screen.ShowDialog();
                                }
                            }
                        }

                        #region Importar Comprobantes que no vienen en formato XML
                        // Invoices without XML are registered here from the portal columns. Any
                        // error in this block stops the rest of the list and is shown to the
                        // user.
                        if (offlineComprobantes.Count > 0)
                        {
                            try
                            {
                                if (!SplashScreenManager2.IsSplashFormVisible)
                                {
                                    SplashScreenManager2.ShowWaitForm();
                                }
                                SplashScreenManager2.SetWaitFormCaption("Verificando Cancelados.");
                                SplashScreenManager2.SetWaitFormDescription("");
                                foreach (int offlineRow in offlineComprobantes)
                                {
                                    // Same rule as importFaltantes: a stored UUID is marked
                                    // cancelled and an unknown one is created from its row.
                                    if (gmaestraSATBal.ExistComprobante(Resultados.Rows[offlineRow]["UUID"].ToString()))
                                    {
                                        CLS_gMaestraInfo invoiceData = gmaestraSATBal.GetEntityObjectsByUUID(Resultados.Rows[offlineRow]["UUID"].ToString(), new CLS_gMaestraSATFieldNames());

                                        invoiceData.Cancelado = true;

                                        gmaestraSATBal.Save(invoiceData);
                                    }
                                    else
                                    {
                                        CLS_gMaestraInfo invoiceData = new CLS_gMaestraInfo();
                                        invoiceData.uuid = Resultados.Rows[offlineRow]["UUID"].ToString();
                                        invoiceData.RFCEmisor = Resultados.Rows[offlineRow]["RFC Emisor"].ToString();
                                        invoiceData.RFCReceptor = Resultados.Rows[offlineRow]["RFC Receptor"].ToString();
                                        invoiceData.RazonSocialEmisor = Resultados.Rows[offlineRow]["Razón Social Emisor"].ToString();
                                        invoiceData.RazonSocialReceptor = Resultados.Rows[offlineRow]["Razón Social Receptor"].ToString();
                                        invoiceData.FechaFacturacion = Convert.ToDateTime(Resultados.Rows[offlineRow]["Fecha de Emisión"]);
                                        invoiceData.FechaTimbrado = Convert.ToDateTime(Resultados.Rows[offlineRow]["Fecha de Timbrado"]);
                                        invoiceData.Total = Convert.ToDouble(Resultados.Rows[offlineRow]["Total"].ToString().Replace("$", "").Replace(",", ""));
                                        invoiceData.TipoComprobante = Resultados.Rows[offlineRow]["Tipo Comprobante"].ToString().ToUpper();
                                        invoiceData.Cancelado = String.Equals(Resultados.Rows[offlineRow]["Estado"].ToString().ToUpper(), "CANCELADO") ? true : false;

                                        gmaestraSATBal.Save(invoiceData);
                                    }
                                }                          
                            }
                            catch (Exception exo)
                            {
                                if (SplashScreenManager2.IsSplashFormVisible)
                                {
                                    SplashScreenManager2.CloseWaitForm();
                                }
                                MessageBox.Show(exo.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }
                        #endregion Importar Comprobantes que no vienen en formato XML
                    }
                    catch (Exception ct)
                    {
                        // Also shows the stack trace for errors in the import stage.
                        MessageBox.Show(ct.Message + Environment.NewLine + ct.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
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
                    // Nothing was listed, so only the status text is cleared; the closing messages
                    // still appear.
                    SetProgramMessage("");
                }

                // Shown after the import stage, e.g. for 2 entries in ErroresSAT the message
                // reports 2 comprobantes.
                if (ErroresSAT != null && ErroresSAT.Rows.Count > 0)
                {
                    MessageBox.Show(String.Format("No se han podido descargar {0} comprobantes.", ErroresSAT.Rows.Count), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }

                MessageBox.Show("Proceso Finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (Exception ex)
            {
                // When the wait form was still visible, it is closed first, and the error text is
                // shown in every case.
                if (SplashScreenManager2.IsSplashFormVisible)
                {
                    SplashScreenManager2.CloseWaitForm();
                }
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Handles the ribbon's download button. It downloads through downloadComprobantes, then
        /// hands the folder to CLS_ImportarCFDISATv2 with Overwrite and KeepFiles off and every
        /// book import on. It then copies each UUID's import result onto ComprobantesSAT and shows
        /// that table as the download summary.
        /// </summary>
        private void DescargarbarButtonItem_ItemClickV2(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                String folder = "";

                // An empty folder comes back when nothing was listed, and a failed download throws.
                // The folder is passed on to StartImport unchanged.
                downloadComprobantes(out folder);
                // Procesar el XML
                //IMPORT
                CLS_ImportarCFDISATv2 importer = new CLS_ImportarCFDISATv2("");
                CLS_SolicitudInfo solicitud = new CLS_SolicitudInfo() { Overwrite = false, KeepFiles = false, ImportClients = true, ImportEmployes = true, ImportEmployesProduct = true, ImportProducts = true, ImportSuplierProduct = true, ImportSuppliers = true };

                importer.ActiveResume = true;
                importer.StartImport(solicitud, folder);
                // Summary rows are matched to ComprobantesSAT by UUID below.
                DataTable resumen_import = importer.GetResumenImport();

                // Needed because on the download path these columns exist only if importFaltantes
                // created them.
                if (!ComprobantesSAT.Columns.Contains("Importado"))
                {
                    ComprobantesSAT.Columns.Add("Importado", typeof(bool));
                }

                if (!ComprobantesSAT.Columns.Contains("Resultado"))
                {
                    ComprobantesSAT.Columns.Add("Resultado", typeof(string));
                }

                //Fusion dataTable ResumenImport with ResumenDescarga
                foreach (DataRow myrow in ComprobantesSAT.Rows)
                {
                    // The first matching summary row decides: its Resultado is copied, and
                    // Importado is set true only when the result equals OK; otherwise Importado
                    // keeps its earlier value.
                    DataRow[] resultados = resumen_import.Select(String.Format("UUID = '{0}' ", myrow["UUID"]));
                    if (resultados.Length != 0)
                    {
                        myrow["Resultado"] = resultados[0]["Resultado"];
                        if (resultados[0]["Resultado"].Equals("OK"))
                        {
                            myrow["Importado"] = true;
                        }
                    }
                    else
                    {
                        // Rows with no summary row get this text, overwriting any text set
                        // earlier, such as the OK from importFaltantes.
                        myrow["Resultado"] = "Error en Importacion";
                    }
                }

                // Returns the browser to the portal home after the import.
                SATwebBrowser.Navigate(portalSAT);

                MessageBox.Show(String.Format("Proceso Finalizado." ,Environment.NewLine), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                using (xANR120010 errors = new xANR120010() { Text = "RESUMEN DE LA DESCARGA" })
                {
                    errors.setDatasource(ComprobantesSAT);
                    errors.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                // Closes a wait form left open by any failed step.
                if (SplashScreenManager2.IsSplashFormVisible)
                {
                    SplashScreenManager2.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Serialises onCreated, whose calls come from watcher threads and may overlap.
        /// </summary>
        readonly object onCreatedLock = new object();

        /// <summary>
        /// Handles each new .xml file during the parallel download. It counts the file, opens or
        /// updates the wait form, and marks the matching ComprobantesSAT row through
        /// ReportRowAsDownloaded, using the name before the first dot as the UUID.
        /// </summary>
        void onCreated(object sender, FileSystemEventArgs e)
        {
            lock (onCreatedLock)
            {
                rowIndex++;
                if (!SplashScreenManager2.IsSplashFormVisible)
                {
                    // Runs on a watcher thread, so showing the form is posted to the UI thread
                    // with BeginInvoke. The visibility check is repeated there because another
                    // event may have queued the same call.
                    this.BeginInvoke(new MethodInvoker(() => { if (!SplashScreenManager2.IsSplashFormVisible) SplashScreenManager2.ShowWaitForm(); }));
                }
                else SplashScreenManager2.SetWaitFormDescription(String.Format("{0} de {1} Comprobantes.", rowIndex, ArchivosDescargables));

                // File ABC.xml, for example, marks UUID ABC; with rowIndex 3 and
                // ArchivosDescargables 10 the text reads 3 de 10 Comprobantes.
                CLS_SATBot.ReportRowAsDownloaded(e.Name.Substring(0, e.Name.IndexOf('.')), ComprobantesSAT);
            }
        }

        /// <summary>
        /// When the browser finishes loading the portal's login page, fills its rfc field with the
        /// company RFC and its password field with the password stored in generalConfig. Any error,
        /// such as a missing field or a null configuration, is swallowed, so navigation carries on.
        /// </summary>
        private void SATwebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                // Compared against one fixed login address; any other page is left untouched.
                if (SATwebBrowser.Document != null
                    && SATwebBrowser.Url == new Uri("https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon&sid=0&option=credential&sid=0"))
                {
                    CLS_CompaniaBAL compaBal = new CLS_CompaniaBAL();
                    CLS_CompaniaInfo compaInfo = compaBal.GetCompaniaInfo();
                    // Without a company record, neither field is filled.
                    if (compaInfo != null)
                    {
                        SATwebBrowser.Document.GetElementById("rfc").SetAttribute("value", compaInfo.Rfc);
                        SATwebBrowser.Document.GetElementById("password").SetAttribute("value", generalConfig.ContrasenaSAT);
                    }
                }
            }
            catch
            {

            }
        }

        #endregion
        
    }
}
