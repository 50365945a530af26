/*
 * A ribbon form that lets the user pick a folder and then runs work on a background thread through
 * CLS_BackgroundCallBack, which reports progress as string step codes that CallBack_GralCallBack
 * turns into splash, message box and close actions. The Importación button runs Importacion, which
 * counts the folder's top-level XML files and sets up a CLS_ImportarCFDISATv2 instance. The hidden
 * Correo button runs ConteoArchivos, which writes every XML file, loose or inside .zip archives,
 * with its size in MB into a dated Excel workbook. Ruta carries the folder path from the UI
 * handlers to the worker methods, and the Load handler must run before either button because both
 * use CallBack.
 */
using ClosedXML.Excel;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraLayout.Utils;
using Ionic.Zip;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;

namespace AuditaNET.Forms.Utilerias
{
    public class xANU310010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Set up in the Load handler; every step code sent through FireEvent reaches
        /// CallBack_GralCallBack.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Progress-bar splash attached to this form; shown on BEGIN, hidden on ERROR, FINISHED and
        /// FINISHEDALL.
        /// </summary>
        private CTRL_LoadingSplash LoadingSplash;
        private IContainer components = null;
        private string MssgImport = string.Empty;
        private System.Windows.Forms.Timer ImportTimer = new System.Windows.Forms.Timer();
        /// <summary>
        /// Folder to scan, set only by the folder dialogs; it is read on the worker thread once the
        /// run starts.
        /// </summary>
        public string Ruta { get; set; }
        /// <summary>
        /// Replaced with a new instance on each Importacion run.
        /// </summary>
        CLS_ImportarCFDISATv2 ImportBAL;
        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup Root;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraBars.BarButtonItem barButtonItem2;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage2;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.XtraLayout.LayoutControl layoutControl2;
        private DevExpress.XtraEditors.ButtonEdit DirectoriobuttonEdit;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private System.Windows.Forms.SaveFileDialog saveFileDialog1;
        private DevExpress.XtraBars.BarButtonItem barButtonItem3;

        public xANU310010()
        {
            InitializeComponent();
        }

        private void xANU310010_Load_1(object sender, EventArgs e)
        {
            try
            {
                // Both objects are created here and not in the constructor, so any button handler
                // that runs before Load would find CallBack null.
                CallBack = new CLS_BackgroundCallBack();
                CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack);
                LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.ltProgressBar, DevExpress.Utils.HorzAlignment.Default);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

       
        private void barButtonItem1_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            
        }

        /// <summary>
        /// It is wired to EditValueChanged but has no body, so typing a path into the editor does
        /// not change Ruta; only the folder dialogs set it.
        /// </summary>
        private void DirectoriobuttonEdit_EditValueChanged(object sender, EventArgs e)
        {

        }

        private void DirectoriobuttonEdit_ButtonPressed(object sender, ButtonPressedEventArgs e)
        {

        }

        private void DirectoriobuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            // The dialog result is not checked: on cancel SelectedPath is an empty string, which
            // clears Ruta and makes the next button click prompt again.
            FolderBrowserDialog Buscar = new FolderBrowserDialog();
            Buscar.ShowDialog();
            DirectoriobuttonEdit.Text = Buscar.SelectedPath;
            Ruta = Buscar.SelectedPath;
        }

        private void barButtonItem2_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
               
                // Prompts only when no folder has been chosen yet; otherwise the earlier Ruta is
                // reused.
                if (String.IsNullOrEmpty(Ruta))
                {
                    FolderBrowserDialog Buscar = new FolderBrowserDialog();
                    Buscar.ShowDialog();
                    Ruta = Buscar.SelectedPath;
                    DirectoriobuttonEdit.Text = Ruta;
                }

                // BEGIN turns events off and shows the splash on this thread before the worker
                // starts, so the form is blocked during the run.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere..." });
                CallBack.RunMethod(new System.Threading.Thread(new System.Threading.ThreadStart(() => Importacion())));
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Runs on the worker thread. An empty or missing Ruta makes the DirectoryInfo or GetFiles
        /// call throw, which lands in the catch below and reports ERROR, and the handler then
        /// closes the form.
        /// </summary>
        private void Importacion()
        {
            try
            {


                ImportBAL = new CLS_ImportarCFDISATv2("");
                DirectoryInfo files = new DirectoryInfo(Ruta);

                // GetFiles with a pattern searches only the top directory, so XML files in
                // subfolders or inside archives are not counted here.
                int NoXMLs = files.GetFiles("*.xml").Count();
                CLS_SolicitudInfo sltInfo = new CLS_SolicitudInfo();
                if (NoXMLs > 0)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = String.Format("Se Encontraron: {0} XML ", NoXMLs.ToString()) });
                    ImportBAL.PathXMLs = Ruta;
                    // The progress counter is reset and a new empty CLS_SolicitudInfo is attached
                    // before each run.
                    ImportBAL.ProgressImport = 0;
                    ImportBAL.WSSolicitudInfo = sltInfo;
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Importando" });

                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", MssgGral = "Por favor espere..." });
                }
                else
                {
                    // With no XML found the run still ends with FINISHED, so the splash is hidden
                    // and the end message is shown.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "No se encontraro Archivos XML" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", MssgGral = "Por favor espere..." });
                }

            }
            catch (Exception ex)
            {
                // The method name is prefixed so the message box shows which worker failed.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("importar(): {0}", ex.Message) });
            }
        }

        /// <summary>
        /// Runs on the worker thread. Any exception reports ERROR and sets HuboError, so the
        /// finally block does not also send FINISHED.
        /// </summary>
        private void ConteoArchivos()
        {
            bool HuboError = false;
            try
            {
                ClosedXML.Excel.XLWorkbook xlw = null;
                DirectoryInfo Folder = new DirectoryInfo(Ruta);
       
                // tFiles holds every top-level file and drives the loop, while NoXMLs only gates
                // it: a folder with .zip archives but no loose .xml file takes the else branch and
                // its archives are not read.
                FileInfo[] tFiles = Folder.GetFiles();
                int NoXMLs = Folder.GetFiles("*.xml").Count();
                CLS_SolicitudInfo sltInfo = new CLS_SolicitudInfo();
                if (NoXMLs > 0)
                {
                    Log(String.Format("ConteoArchivos(Proceso): Inicio de proceso..."), EventLogEntryType.Information);
                    // The report goes to FilesCount under the application base folder, named by
                    // the current day, so every run on the same day targets the same file name.
                    string PathDirectoyReportes = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FilesCount");
                    string NameFile = String.Format("{0}.xlsx", DateTime.Now.ToString("yyyyMMdd"));
                    string SaveFile = Path.Combine(PathDirectoyReportes, NameFile);
                    if (!Directory.Exists(PathDirectoyReportes))
                        Directory.CreateDirectory(PathDirectoyReportes);
                    try
                    {

                        // BEGIN is sent here and not by the button handler, so the splash appears
                        // only when there is something to list.
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = String.Format("Se Encontraron: {0} XML ", NoXMLs.ToString()) });
                        // sheets counts the rows in the current table, part is the suffix for the
                        // next sheet name, NoPart counts the sheets already flushed, and index
                        // counts only the top-level .xml files seen so far.
                        int NoPart = 0;
                        int sheets = 0;
                        int index = 1;
                        int part = 1;
                        DataTable M_datos = new DataTable();
                        xlw = new ClosedXML.Excel.XLWorkbook();
                        DataTable XLSX_datos = new DataTable();
                        XLSX_datos.Columns.Add("Archivo");
                        XLSX_datos.Columns.Add("SizeMbs", typeof(double));
                        // Rows per sheet, which stays under Excel's limit of 1,048,576 rows. For
                        // example, 1,300,000 XML entries give Parte1 and Parte2 with 600,000 rows
                        // each, and the final block after the loop adds Parte3 with 100,000.
                        int NoEXCELs = 600000;
                        foreach (var file in tFiles)
                        {
                            switch (file.Extension.ToLower())
                            {
                                case ".zip":
                                    // Each archive is opened and released inside the using block.
                                    // Only entries whose extension is .xml in any letter case are
                                    // listed, and the entry name keeps any folder path it has
                                    // inside the archive.
                                    using (ZipFile zip = ZipFile.Read((file.FullName)))
                                    {
                                        int count = 1;
                                        foreach (ZipEntry zfile in zip)
                                        {
                                            string extension = Path.GetExtension(zfile.FileName).ToLower();
                                            if (string.Equals(extension, ".xml"))
                                            {
                                                DataRow NewRow = XLSX_datos.NewRow();
                                                NewRow["Archivo"] = zfile.FileName;
                                                // The size comes from the uncompressed length, not
                                                // from the compressed size stored in the archive.
                                                double Size = ConvertSize(zfile.UncompressedSize, "MB");
                                                NewRow["SizeMbs"] = Size;
                                                XLSX_datos.Rows.Add(NewRow);
                                                sheets += 1;
                                                if (sheets == NoEXCELs)
                                                {
                                                    // Worksheets.Add takes its sheet name from
                                                    // TableName.
                                                    XLSX_datos.TableName = String.Format("ListadoFilesandsizes-Parte{0}", part);
                                                    xlw.Worksheets.Add(XLSX_datos);
                                                    // A new table with the same two columns starts the
                                                    // next part, so row counting restarts at zero.
                                                    XLSX_datos = new System.Data.DataTable();
                                                    XLSX_datos.Columns.Add("Archivo");
                                                    XLSX_datos.Columns.Add("SizeMbs", typeof(double));
                                                    sheets = 0;
                                                    part += 1;
                                                    NoPart += 1;
                                                }
                                                count += 1;
                                            }
                                        }
                                    }

                                    break;
                                case ".xml":
                                    DataRow NewRowxml = XLSX_datos.NewRow();
                                    NewRowxml["Archivo"] = file.Name;
                                    double Sizexml = ConvertSize(file.Length, "MB");
                                    NewRowxml["SizeMbs"] = Sizexml;
                                    XLSX_datos.Rows.Add(NewRowxml);
                                    sheets += 1;
                                    // Because index grows only for .xml files while tFiles.Count()
                                    // counts every file, the second test matches only when all
                                    // files up to this one are .xml and this is the last file. In
                                    // that case the final block after the loop finds zero rows and
                                    // adds nothing.
                                    if (sheets == NoEXCELs || (index == tFiles.Count()))
                                    {
                                        XLSX_datos.TableName = String.Format("ListadoFilesandsizes-Parte{0}", part);
                                        xlw.Worksheets.Add(XLSX_datos);
                                        XLSX_datos = new System.Data.DataTable();
                                        XLSX_datos.Columns.Add("Archivo");
                                        XLSX_datos.Columns.Add("SizeMbs", typeof(double));
                                        sheets = 0;
                                        part += 1;
                                        NoPart += 1;
                                    }
                                    index += 1;
                                    break;
                            }
                        }
                        // Writes the remaining rows. A top-level .xml is required to reach this
                        // branch, so at least one row exists and the workbook always has a sheet
                        // when it is saved.
                        if (XLSX_datos.Rows.Count > 0)
                        {
                            XLSX_datos.TableName = String.Format("ListadoFilesandsizes-Parte{0}", part);
                            xlw.Worksheets.Add(XLSX_datos);
                        }
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Guardando información en disco" });

                        xlw.SaveAs(SaveFile);
                        xlw = null;
                        SaveFile = null;

                    }
                    catch (Exception ex)
                    {
                        HuboError = true;
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("ConteoArchivos(): {0}", ex.Message) });
                    }

                }
                else
                {
                    // No BEGIN was sent on this path; FINISHED from the finally block still closes
                    // out the run.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "No se encontraro Archivos XML" });
                }
            }
            catch (Exception ex)
            {
                HuboError = true;
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("ConteoArchivos(): {0}", ex.Message) });
            }
            finally
            {
                // FINISHED is raised on every path except after an ERROR, including when no XML
                // was found.
                if (!HuboError)
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", MssgGral = "Por favor espere..." });
            }
        }
        /// <summary>
        /// Appends one line per call to a daily file under LOG-Import, for example
        /// "&lt;timestamp&gt; - Information(0): ConteoArchivos(Proceso): Inicio de proceso...".
        /// Write failures are caught and printed to the console, and the finally block echoes every
        /// message to the console in either case.
        /// </summary>
        public static void Log(string msg, EventLogEntryType EntryType, int EventId = 0)
        {
            try
            {
                string sevent = string.Format("{0} - {1}({2}): {3}{4}",
                    DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"),
                    Enum.GetName(EntryType.GetType(), EntryType),
                    EventId,
                    msg.Trim(),
                    Environment.NewLine
                    );
                string PathDirectoyReportes = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LOG-Import");
                string NameFile = String.Format("{0}.CSV", DateTime.Now.ToString("yyyyMMdd"));
                string SaveFile = Path.Combine(PathDirectoyReportes, NameFile);
                if (!Directory.Exists(PathDirectoyReportes))
                    Directory.CreateDirectory(PathDirectoyReportes);
                // Retries for up to the default 10,000 ms if another writer holds the file.
                FileAppendAllText(SaveFile, sevent);
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("Log: {0}", ex.Message));
            }
            finally
            {
                Console.WriteLine(string.Format("Log: {0}. {1}", EntryType.ToString(), msg));
            }

        }
        /// <summary>
        /// Divides by powers of 1024 picked by the unit code, which is case-sensitive. For example,
        /// 5,242,880 bytes with "MB" gives 5,242,880 / 1,048,576 = 5.0. An unknown code returns the
        /// byte count unchanged.
        /// </summary>
        public static double ConvertSize(double bytes, string type)
        {
            try
            {
                switch (type)
                {
                    case "BY":
                        return bytes;
                    case "KB":
                        return bytes / 1024;
                    case "MB":
                        return bytes / CalculateSquare(1024);
                    case "GB":
                        return bytes / CalculateCube(1024);
                    default:
                        return bytes;
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return 0;
            }
        }
        /// <summary>
        /// Math.Pow returns a double, so 1024 gives 1,048,576 here and CalculateCube gives
        /// 1,073,741,824 without any int overflow.
        /// </summary>
        public static double CalculateSquare(int number)
        {
            return Math.Pow(number, 2);
        }
        public static double CalculateCube(int number)
        {
            return Math.Pow(number, 3);
        }
        /// <summary>
        /// Keeps trying to append about once per millisecond until TimeOut milliseconds have passed
        /// since the first try, then throws the last exception it caught. A negative TimeOut is
        /// clamped to 0, which still allows at least one attempt because the loop test is &lt;= and
        /// elapsedTime starts at 0.
        /// </summary>
        public static void FileAppendAllText(string FilePath, string Content, double TimeOut = 10000)
        {
            double elapsedTime = 0;

            if (TimeOut < 0) TimeOut = 0;

            DateTime StartTime = DateTime.Now;
            Exception exception = new Exception(string.Format("No fue posible escribir en el archivo: {0}", FilePath));

            while (elapsedTime <= TimeOut)
            {
                try
                {
                    File.AppendAllText(FilePath, Content);
                    return;
                }
                catch (Exception ex)
                {
                    exception = ex;
                    Thread.Sleep(1);
                }
                finally
                {
                    // Measured in the finally block so the time is updated after both success and
                    // failure; on success the return has already been decided.
                    elapsedTime = (DateTime.Now - StartTime).TotalMilliseconds;
                }
            }
            throw exception;
        }
        /// <summary>
        /// Maps each step code to UI actions. bEnableEvents is off from BEGIN until ERROR, FINISHED
        /// or FINISHEDALL. ERROR and FINISHEDALL also close the form, FINISHED leaves it open with
        /// a message, and an unrecognized code does nothing.
        /// </summary>
        void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "BEGIN":
                        this.bEnableEvents = false;
                        LoadingSplash.Show();
                        break;
                    case "SHOWSPLASH":
                        LoadingSplash.SetCaption(e.Response.MssgGral);
                        LoadingSplash.SetDescription(e.Response.MssgDet);
                        break;
                    case "ERROR":
                        this.bEnableEvents = true;
                        LoadingSplash.Hide();
                        MessageBox.Show(string.Format("El proceso termino con errores: {0}", e.Response.MssgError), "Error", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        base.Close();
                        break;
                    case "FINISHED":
                        this.bEnableEvents = true;
                        this.Cursor = Cursors.Default;
                        LoadingSplash.Hide();
                        base.SetProgramMessage("");
                        MessageBox.Show("Processo Finalizado");
                        break;
                    case "FINISHEDALL":
                        this.bEnableEvents = true;
                        this.Cursor = Cursors.Default;
                        LoadingSplash.Hide();
                        base.SetProgramMessage("");
                        base.Close();
                        break;
                    case "PROGRAMMESSAGE":
                        base.SetProgramMessage(e.Response.MssgGral);
                        break;

                }
            }
            catch (Exception ex)
            {
                // Exceptions raised while handling a step are shown in a message box rather than
                // passed back to the code that called FireEvent.
                MessageBox.Show(string.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }

        private void RibbonControl_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// The handler for the Correo button, which is created with Visibility Never. Unlike the
        /// Importación handler it sends no BEGIN itself, because ConteoArchivos sends its own once
        /// it finds XML files.
        /// </summary>
        private void barButtonItem3_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (String.IsNullOrEmpty(Ruta))
                {
                    FolderBrowserDialog Buscar = new FolderBrowserDialog();
                    Buscar.ShowDialog();
                    Ruta = Buscar.SelectedPath;
                    DirectoriobuttonEdit.Text = Ruta;
                }


                CallBack.RunMethod(new System.Threading.Thread(new System.Threading.ThreadStart(() => ConteoArchivos())));
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the Herramientas ribbon page with an Importar group holding the Importación and
        /// Correo buttons, and places the Ruta editor in ClientPanel. The editor's button opens the
        /// folder dialog, and the form's Load event is wired here.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANU310010));
            this.ribbonPage2 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem3 = new DevExpress.XtraBars.BarButtonItem();
            this.layoutControl2 = new DevExpress.XtraLayout.LayoutControl();
            this.DirectoriobuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).BeginInit();
            this.layoutControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.DirectoriobuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barButtonItem2,
            this.barButtonItem3});
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage2});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(780, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            this.RibbonControl.Click += new System.EventHandler(this.RibbonControl_Click);
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl2);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(780, 132);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            // 
            // ribbonPage2
            // 
            this.ribbonPage2.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup2});
            this.ribbonPage2.Name = "ribbonPage2";
            this.ribbonPage2.Text = "Herramientas";
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.barButtonItem2);
            this.ribbonPageGroup2.ItemLinks.Add(this.barButtonItem3);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.Text = "Importar";
            // 
            // barButtonItem2
            // 
            this.barButtonItem2.Caption = "Importación";
            this.barButtonItem2.Id = 9;
            this.barButtonItem2.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("barButtonItem2.ImageOptions.Image")));
            this.barButtonItem2.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("barButtonItem2.ImageOptions.LargeImage")));
            this.barButtonItem2.Name = "barButtonItem2";
            this.barButtonItem2.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem2_ItemClick);
            // 
            // barButtonItem3
            // 
            this.barButtonItem3.Caption = "Correo";
            this.barButtonItem3.Id = 10;
            this.barButtonItem3.ImageOptions.SvgImage = ((DevExpress.Utils.Svg.SvgImage)(resources.GetObject("barButtonItem3.ImageOptions.SvgImage")));
            this.barButtonItem3.Name = "barButtonItem3";
            this.barButtonItem3.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.barButtonItem3.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem3_ItemClick);
            // 
            // layoutControl2
            // 
            this.layoutControl2.Controls.Add(this.DirectoriobuttonEdit);
            this.layoutControl2.Dock = System.Windows.Forms.DockStyle.Top;
            this.layoutControl2.Location = new System.Drawing.Point(0, 0);
            this.layoutControl2.Name = "layoutControl2";
            this.layoutControl2.Root = this.layoutControlGroup1;
            this.layoutControl2.Size = new System.Drawing.Size(780, 120);
            this.layoutControl2.TabIndex = 0;
            this.layoutControl2.Text = "layoutControl2";
            // 
            // DirectoriobuttonEdit
            // 
            this.DirectoriobuttonEdit.Location = new System.Drawing.Point(45, 12);
            this.DirectoriobuttonEdit.MenuManager = this.RibbonControl;
            this.DirectoriobuttonEdit.Name = "DirectoriobuttonEdit";
            this.DirectoriobuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.DirectoriobuttonEdit.Size = new System.Drawing.Size(723, 20);
            this.DirectoriobuttonEdit.StyleController = this.layoutControl2;
            this.DirectoriobuttonEdit.TabIndex = 4;
            this.DirectoriobuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.DirectoriobuttonEdit_ButtonClick);
            this.DirectoriobuttonEdit.EditValueChanged += new System.EventHandler(this.DirectoriobuttonEdit_EditValueChanged);
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(780, 120);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.DirectoriobuttonEdit;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(760, 100);
            this.layoutControlItem1.Text = "Ruta :";
            this.layoutControlItem1.TextSize = new System.Drawing.Size(30, 13);
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";
            // 
            // xANU310010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.ClientSize = new System.Drawing.Size(780, 295);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANU310010.IconOptions.Icon")));
            this.IconOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("xANU310010.IconOptions.LargeImage")));
            this.Name = "xANU310010";
            this.Load += new System.EventHandler(this.xANU310010_Load_1);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).EndInit();
            this.layoutControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.DirectoriobuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
