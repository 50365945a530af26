/*
 * Loads SAT payroll data for a chosen date range into a grid and starts an export into a
 * per-company folder, running the slow work on background threads through CallBack. The execute
 * button checks the dates, maps the combo text through getEntFed and starts LoadInfo, which
 * queries the range one day at a time through CargaReporte until a day returns rows. The
 * background methods report progress by raising step strings through CallBack.FireEvent, and
 * EventCallBackGral, subscribed in the Load handler, turns each step into grid, splash, cursor,
 * page-box or timer changes. The inherited bEnableEvents flag gates the button handlers: WAITGRID
 * clears it, and ERROR, FINISHED, FINALLY and SHOWLOADING set it again. CurrentSatellite selects
 * the permission indices, stored procedure and data source, and Load reads it for the permission
 * check.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using System.IO;
using System.Diagnostics;
using System.Threading;

using DevExpress.XtraGrid.Views.Grid;

using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common;

using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.Controls;
using static LORVAVEX.EVRERA.GLOBAL;

using LORVAVEX.MINETRA.WinForms;
using DevExpress.XtraGrid.Columns;
using DevExpress.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using System.Xml.Serialization;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.WinForms.eBook;


using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace AuditaNET.Forms.Talvatec
{
    public partial class xANC740010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Filled again on each export click; only its Rfc value is used, as the name of the
        /// subfolder the export writes into.
        /// </summary>
        CLS_CompaniaBAL CompanyBALConcentrado;
        CLS_CompaniaInfo CompanyInfoConcentrado;

        private CLS_gMaestraBAL m_gMaestraBAL;        
        /// <summary>
        /// Created in the Load handler, so both button handlers depend on Load having run; it
        /// starts the worker threads and delivers their steps to EventCallBackGral.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Created in Load with an offline progress bar; it is shown, hidden and updated only from
        /// EventCallBackGral steps.
        /// </summary>
        private CTRL_LoadingSplash Splash;

        /// <summary>
        /// Copied from the date pickers when Execute is clicked; the LoadInfo lambda reads these
        /// fields when the thread runs, not when the lambda is built.
        /// </summary>
        private DateTime Glob_F_Inicial = new DateTime();
        private DateTime Glob_F_Final = new DateTime();
        /// <summary>
        /// Set by LoadInfo to the first day in the range whose query returned rows.
        /// </summary>
        private DateTime glob_FechaActual;

        /// <summary>
        /// Attached to gridView1 in the Load handler to add a check-box row selector.
        /// </summary>
        private GridCheckBoxRowSelector TempGridCheckMarkSelection;
        private GridCheckMarksSelection TempGridCheckMarkSelection2;

        /// <summary>
        /// Started by the STARTTIMER step and stopped and zeroed by STOPTIMER, together with
        /// timer1.
        /// </summary>
        System.Diagnostics.Stopwatch sTpW = new Stopwatch();
        int TotalRows = 1000;
        /// <summary>
        /// Written by LoadInfo on the worker thread and handed to the grid through a LOADGRID step;
        /// it keeps the last table CargaReporte returned.
        /// </summary>
        DataTable Datos = new DataTable();
        string ReportNamegComprobante = "GetComprobantesSAT";
        string ReportNamegRecibos = "GetRecibosSAT";
        private string ProyectIdConcentrador;

        private System.ComponentModel.IContainer components = null;
        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem barButtonItem2;
        private DevExpress.XtraEditors.DateEdit LastDate;
        private DevExpress.XtraEditors.DateEdit FirstDate;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraLayout.LayoutControlGroup Root;
        private DevExpress.XtraLayout.LayoutControlItem FechaIniciallayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraEditors.SimpleButton ExecsimpleButton;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
        private System.Windows.Forms.Timer timer1;
        private DevExpress.XtraEditors.SimpleButton PrevsimpleButton;
        private DevExpress.XtraEditors.TextEdit PagetextEdit;
        private DevExpress.XtraEditors.TextEdit TotalTextEdit;
        private DevExpress.XtraEditors.SimpleButton NextsimpleButton;
        private DevExpress.XtraLayout.SimpleLabelItem simpleLabelItem1;
        private DevExpress.XtraLayout.SimpleLabelItem simpleLabelItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem7;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem8;
        private DevExpress.XtraBars.BarButtonItem ViewXMLbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup3;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup4;
        private DevExpress.XtraBars.BarButtonItem ViewRPTbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup5;
        private DevExpress.XtraBars.BarButtonItem XMLbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DownloadPDFBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup6;
        private DevExpress.XtraBars.BarButtonItem SearchByUUIDbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExportRsbFbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem barButtonItem3;
        private DevExpress.XtraEditors.ComboBoxEdit EntFedbuttonEdit;
        private DevExpress.XtraEditors.CheckEdit FhaEmisionCheckEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem12;

        //opción de uso del Satelite
        public enum SatelliteType { [DescriptionAttribute("Rutina 5.3 Guardata")] Guardata, [DescriptionAttribute("Rutina 20 de AuditaNET")] AuditaNET };
        /// <summary>
        /// Defaults to Guardata because it is the first enum member; it picks the permission
        /// indices, the combo items, the stored procedure and the data source, so it must be set
        /// before Load runs for the permission check to use it.
        /// </summary>
        public SatelliteType CurrentSatellite { get; set; } 

        /// <summary>
        /// Only builds the designer controls; the splash, the callback and the row selector are
        /// created in the Load handler.
        /// </summary>
        public xANC740010()
        {

            InitializeComponent();
        }

        /// <summary>
        /// Export handler: checks the dates, reads the company RFC, asks for a folder, creates an
        /// RFC-named subfolder and starts ExportToExcel on a background thread with "1", false,
        /// false and 0 as its remaining arguments.
        /// </summary>
        private void barButtonItem2_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (!bEnableEvents) return;
            try
            {
                // Tests EditValue for null before FormIsValid, which tests only the editors' text.
                if (FirstDate.EditValue == null || LastDate.EditValue == null)
                {
                    MessageBox.Show("Debe seleccionar un periodo valido.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                // FormIsValid throws instead of returning false, so a bad range reaches the catch
                // below and is shown as a message.
                if (!FormIsValid()) return;
                CompanyBALConcentrado = new CLS_CompaniaBAL();
                CompanyInfoConcentrado = new CLS_CompaniaInfo();
                // The instance built on the previous line is replaced by the one GetCompaniaInfo
                // returns; its Rfc is appended to the chosen path, so choosing C:\Out with RFC X
                // gives C:\Out\X.
                CompanyInfoConcentrado = CompanyBALConcentrado.GetCompaniaInfo();
                string RFC = CompanyInfoConcentrado.Rfc;

                FolderBrowserDialog fbd = new FolderBrowserDialog();
                // The dialog result is not read; a cancelled dialog leaves SelectedPath empty
                // unless it was preset, and the whitespace test below then ends the handler before
                // anything is created.
                fbd.ShowDialog();
                string FinalFileName = Path.Combine(fbd.SelectedPath, RFC);
                //* salir si no se selecciona un directorio
                if (string.IsNullOrWhiteSpace(fbd.SelectedPath))
                {
                    return;
                }
                // The dates and filter are copied into locals so the thread lambda captures the
                // values read at click time.
                DateTime _F_Inicial = FirstDate.DateTime;
                DateTime _F_Final = LastDate.DateTime;
                // An empty combo passes an empty filter; any other text goes through getEntFed, so
                // a name it does not know becomes the string "no existe".
                string EntFed = EntFedbuttonEdit.Text;

                if (!string.IsNullOrEmpty(EntFed))
                {
                    EntFed = getEntFed(EntFed);
                }

                // Creation errors are rethrown to the outer catch, which shows them and puts the
                // form back into its idle state.
                if (!Directory.Exists(FinalFileName))
                {
                    try
                    {
                        Directory.CreateDirectory(FinalFileName);
                    }
                    catch (Exception ex)
                    {
                        throw ex;
                    }
                }

                //crear proceso para exportar
                CallBack.RunMethod(new Thread(() => ExportToExcel(FinalFileName, _F_Inicial, _F_Final,
                EntFed, "1", RFC, false, false, 0)));
            }
            catch (Exception ex)
            {
                // Resets the status message, bEnableEvents and the cursor so the form accepts
                // clicks again after a failure before the thread starts.
                System.Windows.Forms.MessageBox.Show(ex.Message, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                base.SetProgramMessage("");
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Returns false only when a permission record exists and its payroll flag is false: index
        /// 2 for AuditaNET and index 4 for Guardata, the same indices cargarItems uses for "Recibos
        /// de Nómina". A null record counts as allowed, and any exception is rethrown with a
        /// "Cargar Items" prefix.
        /// </summary>
        private bool PermissionsNomina()
        {
            try
            {
                CLS_PermissionBAL gPermisionBAL = new CLS_PermissionBAL();
                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    CLS_PERMISOS USP_AUDITANET = gPermisionBAL.GetUserPermissionsOverAuditaNet();
                    if (USP_AUDITANET != null)
                    {
                        if (!USP_AUDITANET[2]) return false;
                    }
                }

                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    CLS_PERMISOS USP_GUARDATA = gPermisionBAL.GetUserPermissionsOverGuardata();
                    if (USP_GUARDATA != null)
                    {
                        if (!USP_GUARDATA[4]) return false;
                    }
                }
                return true;
            }
            catch (Exception EX)
            {
                throw new Exception("Cargar Items " + EX.Message);
            }
        }
        /// <summary>
        /// Sets up the splash, callback and row selector before anything can run, then sets the
        /// range from the first of the current month to today, so on the 17th the pickers show the
        /// 1st through the 17th.
        /// </summary>
        private void xANC740010_Load(object sender, EventArgs e)
        {
            FormNameBarStaticItem.Caption = this.Name;
            Splash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.OfflineProgressBar);
            CallBack = new CLS_BackgroundCallBack();
            CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(EventCallBackGral);

            TempGridCheckMarkSelection = new GridCheckBoxRowSelector(this.gridView1);

            FirstDate.DateTime = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1);
            // Built from year, month and day only, so LastDate carries no time of day.
            LastDate.DateTime = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);
            try
            {
                DateTime FechaMinima = new DateTime(1999, 1, 1);
                // A denied check closes the form; an exception from the check is caught and
                // ignored, and the form then stays open.
                if (!PermissionsNomina())
                {
                    MessageBox.Show("No tiene Permiso para visualizar Nómina");
                    Close();
                }
            }
            catch (Exception)
            {

            }

        }

        /// <summary>
        /// Runs each step raised through CallBack.FireEvent, chosen by its StepCustom string; a
        /// null Response and any step string without a case are ignored.
        /// </summary>
        private void EventCallBackGral(object sender, CLS_BackgroundResponse e)
        {
            if (e.Response == null) return;
            switch (e.Response.StepCustom)
            {
                case "PROGRAMMESSAGE":
                    base.SetProgramMessage(e.Response.MssgGral);
                    break;
                // A null TableValue clears the grid; when the new source has an ID column, its
                // footer shows a row count, so 1234 rows display as "1,234" in an en-US style
                // culture.
                case "LOADGRID":
                    gridControl1.DataSource = e.Response.TableValue;

                    GridColumn colTotales = gridView1.Columns["ID"];
                    if (colTotales != null)
                    {
                        colTotales.SummaryItem.SummaryType = SummaryItemType.Count;
                        colTotales.SummaryItem.DisplayFormat = "{0:N0}";
                        colTotales = null;
                    }
                    break;
                // Clears bEnableEvents so both button handlers return at once until an ERROR,
                // FINISHED, FINALLY or SHOWLOADING step sets it again.
                case "WAITGRID":
                    bEnableEvents = false;
                    Splash.Show("Espere un momento", e.Response.StrValue);
                    break;
                case "NOWAITGRID":
                    Splash.Hide();
                    break;
                case "SHOWMSSG":
                    base.SetProgramMessage(e.Response.MssgGral);
                    MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    break;
                case "SHOWSPLASH":
                    Splash.Show(e.Response.MssgGral, e.Response.MssgDet);
                    break;
                case "HIDESPLASH":
                    Splash.Hide();
                    break;
                // Sets the wait cursor but also sets bEnableEvents to true, and restarts the
                // splash progress at zero.
                case "SHOWLOADING":
                    this.Cursor = Cursors.WaitCursor;
                    bEnableEvents = true;
                    Splash.SetProgressValue(0);
                    Splash.Show("Espere un momento", "Procesando...");
                    break;
                case "PROGRESS":
                    Splash.SetDescription(string.Format("Procesando registros: {0}", e.Response.StrValue));
                    break;
                case "ERROR":
                    bEnableEvents = true;
                    Splash.Hide();
                    MessageBox.Show(e.Response.StrValue, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    break;
                case "MSSGBX":
                    MessageBox.Show(e.Response.StrValue, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    break;
                case "FINISHED":
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    Splash.Hide();
                    break;
                // Starts the stopwatch and timer1 together; STOPTIMER below resets the stopwatch
                // to zero and disables the timer.
                case "STARTTIMER":
                    sTpW.Start();
                    timer1.Enabled = true;
                    break;
                case "STOPTIMER":
                    sTpW.Reset();
                    timer1.Enabled = false;
                    break;
                // The closing step raised from the workers' finally blocks: it re-enables events,
                // restores the cursor, hides the splash and clears the status text.
                case "FINALLY":
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    Splash.Hide();
                    base.SetProgramMessage("");
                    break;
                // SETPAGE and SETTOTALPAG write the worker's values into the page and total boxes;
                // LoadInfo sends only SETTOTALPAG, through Paginado.
                case "SETPAGE":
                    PagetextEdit.Text = e.Response.StrValue;
                    break;
                case "SETTOTALPAG":
                    TotalTextEdit.Text = e.Response.StrValue;
                    break;
                case "PROGRESS2":
                    Splash.SetDescription(string.Format("{0}", e.Response.StrValue));
                    break;

            }
        }

        /// <summary>
        /// Adds combo entries from the permission flags, indices 0, 1 and 2 for AuditaNET and 2, 3
        /// and 4 for Guardata. Items are appended without clearing the list first, and errors are
        /// rethrown with a "Cargar Items" prefix.
        /// </summary>
        private void cargarItems()
        {
            try
            {
                CLS_PermissionBAL gPermisionBAL = new CLS_PermissionBAL();
                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    CLS_PERMISOS USP_AUDITANET = gPermisionBAL.GetUserPermissionsOverAuditaNet();
                    if (USP_AUDITANET != null)
                    {
                        if (USP_AUDITANET[0])
                            EntFedbuttonEdit.Properties.Items.Add(EntFedbuttonEdit.Text != string.Empty ? "Clientes" : "Clientes");
                        if (USP_AUDITANET[1])
                            EntFedbuttonEdit.Properties.Items.Add(EntFedbuttonEdit.Text != string.Empty ? "Proveedores" : "Proveedores");
                        if (USP_AUDITANET[2])
                            EntFedbuttonEdit.Properties.Items.Add(EntFedbuttonEdit.Text != string.Empty ? "Recibos de Nómina" : "Recibos de Nómina");
                    }
                }

                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    CLS_PERMISOS USP_GUARDATA = gPermisionBAL.GetUserPermissionsOverGuardata();
                    if (USP_GUARDATA != null)
                    {
                        if (USP_GUARDATA[2])
                            EntFedbuttonEdit.Properties.Items.Add(EntFedbuttonEdit.Text != string.Empty ? "Clientes" : "Clientes");
                        if (USP_GUARDATA[3])
                            EntFedbuttonEdit.Properties.Items.Add(EntFedbuttonEdit.Text != string.Empty ? "Proveedores" : "Proveedores");
                        if (USP_GUARDATA[4])
                            EntFedbuttonEdit.Properties.Items.Add(EntFedbuttonEdit.Text != string.Empty ? "Recibos de Nómina" : "Recibos de Nómina");
                    }
                }
            }
            catch (Exception EX)
            {
                throw new Exception("Cargar Items " + EX.Message);
            }
        }

        /// <summary>
        /// Looks the help up by name, throws when the id is zero or less or no help record comes
        /// back, and then lets CLS_PERFORMHELP apply the record to the given control.
        /// </summary>
        private void CargaAyuda(object ControlTextBox, string HelpName)
        {
            //cargar ayuda dependdiendo de cual ayuda sea
            CLS_HELP EbookHelp = new CLS_HELP();
            int HelpId = EbookHelp.GetHelpId(HelpName);
            if (HelpId <= 0)
                throw new Exception(string.Format("No existe la ayuda [{0}] en el proyecto.", HelpName));

            CLS_TabEstInfo WepAppHelp = EbookHelp.GetHelp(HelpId);
            if (WepAppHelp == null)
                throw new Exception(string.Format("No fue posible encontrar la ayuda [{0}].", HelpName));

            CLS_PERFORMHELP WForm = new CLS_PERFORMHELP(ControlTextBox, WepAppHelp);
            WForm.PerformHelp();
        }

        /// <summary>
        /// Returns the chosen .xlsx path, or an empty string when the dialog is cancelled, because
        /// the result of ShowDialog is not checked.
        /// </summary>
        public string CreateNameAndSelectPathFile()
        {
            //metodo de exportacion
            SaveFileDialog saveFile = new SaveFileDialog();
            saveFile.Filter = "Documentos de Excel(*.xlsx)|*.xlsx";
            saveFile.FilterIndex = 1;
            saveFile.RestoreDirectory = true;
            saveFile.Title = "Ingrese el nombre del archivo";
            saveFile.ShowDialog();
            return saveFile.FileName;
        }

        /// <summary>
        /// Asks only when the file exists; on Yes, CLS_Excel opens it, and any failure is rethrown
        /// as a new exception with the same message.
        /// </summary>
        public void ShowFileExport(string FinalFileName)
        {
            if (File.Exists(FinalFileName))
            {
                if (MessageBox.Show(string.Format("Información exportada, ¿Desea abrir el archivo Excel?"), "Seleccione una opción", MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                {
                    try
                    {
                        CLS_Excel.OpenExcelFile(FinalFileName);
                    }
                    catch (Exception EX)
                    {
                        throw new Exception(EX.Message);
                    }
                }
            }
        }

        /// <summary>
        /// Resets both page boxes to "1", copies the dates into the globals and starts LoadInfo
        /// with "1" as its last argument. No new thread starts while an earlier one is still alive,
        /// so a second click during a load does nothing.
        /// </summary>
        private void ExecsimpleButton_Click(object sender, EventArgs e)//botom (ejecutar)
        {
            if (!bEnableEvents) return;
            try
            {
                if (FormIsValid())
                {
                    PagetextEdit.Text = "1";
                    TotalTextEdit.Text = "1";
                    Glob_F_Inicial = FirstDate.DateTime;
                    Glob_F_Final = LastDate.DateTime;
                    int Pagina = Convert.ToInt32(PagetextEdit.Text);
                    string EntFed = EntFedbuttonEdit.Text;

                    if (!string.IsNullOrEmpty(EntFed))
                    {
                        EntFed = getEntFed(EntFed);
                    }

                    // ThreadToRun is null before the first run, which is why it is tested before
                    // IsAlive.
                    if (CallBack.ThreadToRun == null || !CallBack.ThreadToRun.IsAlive)
                    {
                              CallBack.RunMethod(new Thread(() => LoadInfo(Glob_F_Inicial, Glob_F_Final,
                              EntFed, "1")));
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
        }

        /// <summary>
        /// Maps a display name to its three-letter code, so "Nuevo León" gives "NLE". The match is
        /// exact, case and accents included, so "Nuevo Leon" falls to the default and returns "no
        /// existe", which callers pass on as the filter.
        /// </summary>
        private string getEntFed(string entFed)
        {
            try
            {
                switch (entFed)
                {
                    case "Aguascalientes": return "AGU";
                    case "Baja California": return "BCN";
                    case "Baja California Sur": return "BCS";
                    case "Campeche": return "CAM";
                    case "Chiapas": return "CHP";
                    case "Chihuahua": return "CHH";
                    case "Coahuila": return "COA";
                    case "Colima": return "COL";
                    case "Circunscripción 1": return "CR1";
                    case "Circunscripción 2": return "CR2";
                    case "Circunscripción 3": return "CR3";
                    case "Circunscripción 4": return "CR4";
                    case "Circunscripción 5": return "CR5";
                    case "Ciudad de México": return "DIF";
                    case "Durango": return "DUR";
                    case "Guanajuato": return "GUA";
                    case "Guerrero": return "GRO";
                    case "Hidalgo": return "HID";
                    case "Jalisco": return "JAL";
                    case "México": return "MEX";
                    case "Michoacán": return "MIC";
                    case "Morelos": return "MOR";
                    case "Nacional": return "NAC";
                    case "Nayarit": return "NAY";
                    case "Nuevo León": return "NLE";
                    case "Oaxaca": return "OAX";
                    case "Puebla": return "PUE";
                    case "Querétaro": return "QUE";
                    case "Quintana Roo": return "ROO";
                    case "San Luis Potosí": return "SLP";
                    case "Sinaloa": return "SIN";
                    case "Sonora": return "SON";
                    case "Tabasco": return "TAB";
                    case "Tamaulipas": return "TAM";
                    case "Tlaxcala": return "TLA";
                    case "Veracruz": return "VER";
                    case "Yucatán": return "YUC";
                    case "Zacatecas": return "ZAC";
                    default: return "no existe";
                }
            }
            catch (Exception)
            {
                throw;
            }
        }
        /// <summary>
        /// Removes each listed column that exists and can be removed, skips the rest, and returns
        /// the same table it was given. On an exception it shows a message and returns null.
        /// </summary>
        private DataTable RemoveColumnByName(string[] columnNames, DataTable DtToRemove)
        {
            try
            {
                DataColumnCollection dTC = DtToRemove.Columns;
                foreach (string name in columnNames)
                {
                    if (dTC.Contains(name))
                        if (dTC.CanRemove(dTC[name]))
                            dTC.Remove(name);
                }
                return DtToRemove;
            }
            catch (Exception EX)
            {
                MessageBox.Show(EX.Message + " No se actualizo información.", "",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Information);
            }
            return null;
        }

        /// <summary>
        /// Returns true or throws, never false: blank text throws the first message, a start after
        /// the end throws the second, and equal dates pass.
        /// </summary>
        private bool FormIsValid()
        {
            int Ind = 0;//validacion de periodo
            ////Validacion Fechas
            if (string.IsNullOrWhiteSpace(FirstDate.Text) || string.IsNullOrWhiteSpace(LastDate.Text))
            {
                throw new Exception("Debe establecer una Fecha inicial y Fecha final correcta.");
            }
            else if (FirstDate.DateTime > LastDate.DateTime || LastDate.DateTime < FirstDate.DateTime)
            {
                throw new Exception("Fecha inicial y Fecha final incorrecta.");
            }

            return true;
        }

        /// <summary>
        /// Loads the whole range in a single stored-procedure call; the grid is cleared and the
        /// wait splash shown first, and the finally block sends the closing steps whether the call
        /// succeeds or fails.
        /// </summary>
        private void LoadNomiExcel(DateTime F_Inicial, DateTime F_Final)
        {
            try
            {

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo los datos de comprobantes..." });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = null });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "WAITGRID", StrValue = "Obteniendo Información..." });
                CLS_MAESTRA DBACCESO = new CLS_MAESTRA();
                string ProcName = "";
                // With two enum members, exactly one of these branches sets ProcName.
                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    ProcName = "usp_RPT_AUDITANET_NOMIEXCEL";
                }
                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    ProcName = "usp_RPT_GUARDATA_NOMIEXCEL";
                }

                // The procedure receives the range as @FECHA_I and @FECHA_F, with the pickers'
                // dates passed unchanged.
                Hashtable ItemListParams = new Hashtable();
                ItemListParams.Add("@FECHA_I", F_Inicial);
                ItemListParams.Add("@FECHA_F", F_Final);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "STARTTIMER"
                });
                // 900 is passed to SqlHelper as the timeout argument for this call.
                DataTable ResultsData = SqlHelper.GetTableFromStoredProcedure(ProcName, ItemListParams, CONFIG.SystemConnectionString, 900);

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = ResultsData });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NOWAITGRID" });

            }
            catch (Exception EX)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    StrValue = EX.Message
                });
            }
            finally
            {
                // The status message is cleared on every path, and STOPTIMER and FINALLY are raised
                // on every path so the timer stops and events are turned back on.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "PROGRAMMESSAGE",
                    MssgGral = string.Empty
                });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "STOPTIMER"
                });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINALLY"
                });
            }
        }

        /// <summary>
        /// Runs on the worker thread. It clears the grid, queries one day at a time and stops at
        /// the first day that has rows, then shows that day's table. If the range is 1 to 10 and
        /// day 4 is the first with rows, it sends "7" as the total page count and records day 4 in
        /// glob_FechaActual.
        /// </summary>
        private void LoadInfo(DateTime Fecha_inicial, DateTime fecha_final, string EntFed, string FhaPago)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo los datos de comprobantes..." });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = null });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "WAITGRID", StrValue = "Obteniendo Información..." });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "STARTTIMER"
                });

                CLS_MAESTRA DBACCESO = new CLS_MAESTRA();
                // Each pass asks CargaReporte for a single day, FI to FI; FormIsValid keeps the
                // start on or before the end, so the loop runs at least once.
                for (DateTime FI = Fecha_inicial; FI <= fecha_final; FI = FI.AddDays(1))
                {
                    Datos = CargaReporte(FI, FI, EntFed, FhaPago);
                    if (Datos != null && Datos.Rows.Count > 0)
                    {
                        Paginado(FI, fecha_final);
                        glob_FechaActual = FI;
                        break;
                    }
                }
                // When no day has rows, Datos holds the last day's result, null or empty, and
                // LOADGRID below still sends it after the message.
                if (Datos == null || Datos.Rows.Count <= 0)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() {
                        StepCustom = "MSSGBX", StrValue = "El periodo seleccionado no contiene registros" });
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = Datos });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NOWAITGRID" });
            }
            catch (Exception EX)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    StrValue = EX.Message
                });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "STOPTIMER"
                });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINALLY"

                });
            }
        }

        /// <summary>
        /// Counts the days from the first day with rows to the end, both included: from day 4 to
        /// day 10, Days is 6 and the count is 7. Errors are sent as an ERROR step, not thrown.
        /// </summary>
        private void Paginado(DateTime Fecha_inicial, DateTime fecha_final)
        {
            try
            {
                DateTime start = Fecha_inicial;
                DateTime end = fecha_final;
                TimeSpan diff = end - start;
                int days = diff.Days;
                days = days + 1;
                string _TotalTextEdit = days.ToString();
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETTOTALPAG", StrValue = _TotalTextEdit });
            }
            catch (Exception EX)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    StrValue = EX.Message
                });
            }
        }

        /// <summary>
        /// Chooses the source: AuditaNET with FhaEmisionCheckEdit checked uses
        /// CLS_gMaestraSAT_BAL.GetNominaSAT, and every other case uses GetNominaSATFhaPago.
        /// Failures are rethrown with a "CargaReporte:" prefix, which LoadInfo sends on as an ERROR
        /// step.
        /// </summary>
        private DataTable CargaReporte(DateTime Fecha_inicial, DateTime fecha_final, string EndFed, string FhaPago)
        {
            try
            {
                // This local shadows the Datos field; LoadInfo stores the returned table in the
                // field.
                DataTable Datos = new DataTable();//reiniciar
                Datos = null;
                // Reads the check box state from the worker thread at the moment each day is
                // queried.
                if (CurrentSatellite == SatelliteType.AuditaNET && FhaEmisionCheckEdit.Checked)
                {
                    CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                    Datos = gMaestraSAT_BAL.GetNominaSAT(Fecha_inicial, fecha_final, EndFed, FhaPago);
                }
                else
                {
                Datos = GetNominaSATFhaPago(Fecha_inicial, fecha_final, EndFed, FhaPago);
                }
                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    m_gMaestraBAL = new CLS_gMaestraBAL();
                }
                return Datos;
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("CargaReporte:{0}", EX.Message));
            }
        }
    }
}
