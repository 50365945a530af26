/*
 * Shows a supplier's history from two lists in two grids and exports both grids to an Excel file.
 * On load, the form passes a background thread that runs GetHistory to a callback object.
 * GetHistory fetches both tables for RFCProveedor and reports each stage as a step string, in the
 * order LOAD, LOADGRID69, LOADGRID69B, then FINISHED. CallBack_GralCallBack acts on each step: it
 * binds the grids, shows or hides the splash, and turns bEnableEvents off at LOAD and on at
 * FINISHED, which keeps the Excel button idle while loading. Export turns each grid's view into a
 * table, renames its columns through DataSource69 or DataSource69B, and saves both tables as one
 * workbook.
 */
using DevExpress.XtraEditors;
using System;
using System.Data;
using System.Threading;
using System.Windows.Forms;
using AuditaNET.Properties;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Controls;

namespace AuditaNET.Forms.Articulo69
{
    /// <summary>
    /// Forma de historial de lista negra del proveedor
    /// </summary>
    public partial class xANC290110 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// RFC del proveedor
        /// </summary>
        public string RFCProveedor { get; set; }

        /// <summary>
        /// Created in Load. GetHistory raises progress steps on it, and CallBack_GralCallBack
        /// receives them.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Loading overlay shown at the LOAD step. It is hidden at ERROR or FINISHED, and only if
        /// it is still visible.
        /// </summary>
        private CTRL_LoadingSplash Splash;

        /// <summary>
        /// Constructor
        /// </summary>
        public xANC290110()
        {
            InitializeComponent();
        }

        #region Events
        /// <summary>
        /// Form Load
        /// </summary>
        /// <param name="sender">Object</param>
        /// <param name="e">EventArgs</param>
        private void xANC290110_Load(object sender, EventArgs e)
        {
            try
            {
                // Puts the form's Name in the ribbon's status item.
                FormNameBarStaticItem.Caption = Name;

                CallBack = new CLS_BackgroundCallBack();
                Splash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.oLoadingLines, DevExpress.Utils.HorzAlignment.Default);
                // The handler is subscribed before the work is handed to RunMethod, so the first
                // LOAD step already has a listener.
                CallBack.GralCallBack += CallBack_GralCallBack;
                // GetHistory reads RFCProveedor on the background thread, so the caller must set
                // the property before the form loads.
                CallBack.RunMethod(new Thread(() => GetHistory()));
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("ExcelBarButtonItem_ItemClick: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }


        /// <summary>
        /// Excel
        /// </summary>
        /// <param name="sender">Object</param>
        /// <param name="e">ItemClickEventArgs</param>
        private void ExcelBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (!bEnableEvents)
            {
                return;
            }
            try
            {
                // bEnableEvents works as a re-entrancy guard. Clicks during a background load, or
                // during a running export, return above without entering this try, so only the
                // click that runs the export has the finally block set it back to true.
                if (bEnableEvents)
                {
                    // Clearing the flag first makes a second click return at the guard above while
                    // this export is still running.
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    using (SaveFileDialog oSaveFileDialog = new SaveFileDialog())
                    {
                        // Only the .xls pattern is offered, so the chosen name normally ends in
                        // .xls.
                        oSaveFileDialog.Filter = "Excel (2010) (.xls)|*.xls";

                        // Any result other than Cancel continues to the export.
                        if (oSaveFileDialog.ShowDialog() != DialogResult.Cancel)
                        {
                            DataSet oDataSetExcel = new DataSet();
                            // ToTable copies the rows the view exposes, with its current filter
                            // and sort. If the grid has no DataView yet, the cast gives null and
                            // the call throws; the catch below then shows that message.
                            DataTable dt = (Art69gridView.DataSource as DataView).ToTable();
                            oDataSetExcel.Tables.Add(DataSource69(dt));
                            DataTable dtb = (Art69BGridView.DataSource as DataView).ToTable();
                            oDataSetExcel.Tables.Add(DataSource69B(dtb));
                            // The saver gets the folder and the bare name separately. For a chosen
                            // path like reports\hist.xls, it receives "reports" and "hist".
                            CLS_Excel.Save2ExcelFile(oDataSetExcel, System.IO.Path.GetDirectoryName(oSaveFileDialog.FileName), System.IO.Path.GetFileNameWithoutExtension(oSaveFileDialog.FileName));

                            // Success is judged only by a file existing at the full path the
                            // dialog returned.
                            if (System.IO.File.Exists(oSaveFileDialog.FileName))
                            {
                                try
                                {
                                    // Opens the saved file with the application the system
                                    // associates with .xls.
                                    System.Diagnostics.Process.Start(oSaveFileDialog.FileName);
                                }
                                catch
                                {
                                    MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + oSaveFileDialog.FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                }
                            }
                            else
                            {
                                MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + oSaveFileDialog.FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                // Leaving here skips the completion message. The finally block
                                // still resets the cursor and the flag.
                                return;
                            }
                            // This message is shown after the open error message as well,
                            // since the file was saved in that case.
                            MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("ExcelBarButtonItem_ItemClick: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Runs on every path through the try, including the early return after a failed
                // save.
                Cursor = Cursors.Default;
                bEnableEvents = true;
            }
        }


        /// <summary>
        /// Builds the "Articulo 69" sheet by copying each grid row into a new table with export
        /// headers. For example, source "Nombre" becomes "RazonSocial", and "Fha_Cambio_SAT"
        /// becomes "FechaListaSAT". Every target column is typed string, so values are converted on
        /// assignment, and DBNull stays DBNull. A null or empty input gives a table that has only
        /// the headers.
        /// </summary>
        public DataTable DataSource69(DataTable dt)
        {
            try
            {
                DataTable getDataTable = new DataTable();
                getDataTable.TableName = "Articulo 69";
                getDataTable.Columns.Add("RFC", typeof(string));
                getDataTable.Columns.Add("RazonSocial", typeof(string));
                getDataTable.Columns.Add("Tipo", typeof(string));
                getDataTable.Columns.Add("Persona", typeof(string));
                getDataTable.Columns.Add("FechaInicial", typeof(string));
                getDataTable.Columns.Add("FechaPublicacion", typeof(string));
                getDataTable.Columns.Add("FechaListaSAT", typeof(string));
                getDataTable.Columns.Add("FechaActualizacionLista", typeof(string));
                getDataTable.Columns.Add("FechaValidacionRFC", typeof(string));

                if (dt != null)
                {
                    if (dt.Rows.Count > 0)
                    {
                        foreach (DataRow dr in dt.Rows)
                        {
                            DataRow drNew = getDataTable.NewRow();
                            // DataRow lookups by name ignore case when only one column matches. So
                            // "Fha_Cambio" here can match a grid column named "FHA_CAMBIO". A name
                            // with no match throws and is rewrapped below.
                            drNew["RFC"] = dr["RFC"];
                            drNew["RazonSocial"] = dr["Nombre"];
                            drNew["Tipo"] = dr["Tipo"];
                            drNew["Persona"] = dr["Persona"];
                            drNew["FechaInicial"] = dr["FechaIni"];
                            drNew["FechaPublicacion"] = dr["FechaPub"];
                            drNew["FechaListaSAT"] = dr["Fha_Cambio_SAT"];
                            drNew["FechaActualizacionLista"] = dr["Fha_Cambio_Doc"];
                            drNew["FechaValidacionRFC"] = dr["Fha_Cambio"];
                            getDataTable.Rows.Add(drNew);
                            // Runs once per row, so each added row ends up in the Unchanged state.
                            getDataTable.AcceptChanges();
                        }
                    }
                }
                return getDataTable;
            }
            catch (Exception ex)
            {
                // The new exception carries only the prefixed message text. The original stack and
                // type are not kept.
                throw new Exception(string.Format("DataSource69: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same copy for the "Articulo 69B" sheet. It maps the sixteen 69B source columns,
        /// including the SAT and DOF info and date pairs, to export names, with the same string
        /// typing and null or empty behaviour.
        /// </summary>
        public DataTable DataSource69B(DataTable dt)
        {
            try
            {
                DataTable getDataTable = new DataTable();
                getDataTable.TableName = "Articulo 69B";
                getDataTable.Columns.Add("RFC", typeof(string));
                getDataTable.Columns.Add("RazonSocial", typeof(string));
                getDataTable.Columns.Add("Tipo", typeof(string));
                getDataTable.Columns.Add("InfoSATpresunto", typeof(string));
                getDataTable.Columns.Add("InfoDOFpresunto", typeof(string));
                getDataTable.Columns.Add("InfoDesvirtuaron", typeof(string));
                getDataTable.Columns.Add("InfoDefinitivo", typeof(string));
                getDataTable.Columns.Add("FechaSATpresunto", typeof(string));
                getDataTable.Columns.Add("FechaDOFpresunto", typeof(string));
                getDataTable.Columns.Add("FechaSATdesvirtuaron", typeof(string));
                getDataTable.Columns.Add("FechaDOFdesvirtuaron", typeof(string));
                getDataTable.Columns.Add("FechaSATdefinitivo", typeof(string));
                getDataTable.Columns.Add("FechaDOFdefinitivo", typeof(string));
                getDataTable.Columns.Add("FechaListaSAT", typeof(string));
                getDataTable.Columns.Add("FechaActualizacionLista", typeof(string));
                getDataTable.Columns.Add("FechaValidacionRFC", typeof(string));

                if (dt != null)
                {
                    if (dt.Rows.Count > 0)
                    {
                        foreach (DataRow dr in dt.Rows)
                        {
                            DataRow drNew = getDataTable.NewRow();
                            drNew["RFC"] = dr["RFC"];
                            drNew["RazonSocial"] = dr["Nombre"];
                            drNew["Tipo"] = dr["Tipo"];
                            drNew["InfoSATpresunto"] = dr["Infosatpresunto"];
                            drNew["InfoDOFpresunto"] = dr["Infodofpresunto"];
                            drNew["InfoDesvirtuaron"] = dr["Infodesvirtuaron"];
                            drNew["InfoDefinitivo"] = dr["Infodefinitivo"];
                            drNew["FechaSATpresunto"] = dr["fhasatpresunto"];
                            drNew["FechaDOFpresunto"] = dr["fhadofpresunto"];
                            drNew["FechaSATdesvirtuaron"] = dr["fhasatdesvirtuaron"];
                            drNew["FechaDOFdesvirtuaron"] = dr["fhadofdesvirtuaron"];
                            // The source names read here end in "s". A source table without those
                            // columns makes the lookup throw, and the export reports the wrapped
                            // message.
                            drNew["FechaSATdefinitivo"] = dr["fhasatdefinitivos"];
                            drNew["FechaDOFdefinitivo"] = dr["fhadofdefinitivos"];
                            drNew["FechaListaSAT"] = dr["FHA_CAMBIO_SAT"];
                            drNew["FechaActualizacionLista"] = dr["FHA_CAMBIO_DOC"];
                            drNew["FechaValidacionRFC"] = dr["FHA_CAMBIO"];
                            getDataTable.Rows.Add(drNew);
                            getDataTable.AcceptChanges();
                        }
                    }
                }
                return getDataTable;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DataSource69: {0}", ex.Message));
            }
        }

        #endregion

        /// <summary>
        /// Get info from WS
        /// </summary>
        private void GetHistory()
        {
            // Sent before any service call, so the handler disables events and shows the splash
            // before the grids change.
            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOAD" });
            try
            {
                DalvatixService oService = new DalvatixService();
                // The 69 call comes first. If it throws, the 69B call below never runs and control
                // goes straight to ERROR.
                DataTable dt69 = oService.GetHistorialArticulo69Ex(RFCProveedor);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID69", TableValue = dt69 });

                DataTable dt69b = oService.GetHistorialArticulo69BEx(RFCProveedor);
                // Each table is sent as soon as it arrives, so the 69 grid can fill before the 69B
                // fetch ends.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID69B", TableValue = dt69b });

            }
            catch (Exception ex)
            {
                // Only the message text of the failure is passed on, with a "GetHistory:" prefix.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = String.Format("GetHistory: {0}", ex.Message) });
            }
            finally
            {
                // FINISHED is sent on success and on failure alike. It is the only step that turns
                // bEnableEvents back on.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", });
            }
        }

        /// <summary>
        /// Background task progress
        /// </summary>
        /// <param name="sender">Object</param>
        /// <param name="e">CLS_BackgroundResponse</param>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                // Step strings that match no case are ignored.
                switch (e.Response.StepCustom)
                {
                    case "LOAD":
                        bEnableEvents = false;
                        Splash.Show("Por favor, espere un momento...", "Obteniendo información");
                        break;
                    // Shows the splash with texts taken from the response instead of the fixed
                    // LOAD texts.
                    case "SWOWLOADING":
                        Splash.Show(e.Response.MssgGral, e.Response.MssgDet);
                        break;
                    case "LOADGRID69":
                        {
                            // The table goes straight into the grid. The designer's columns bind
                            // by FieldName, so source column names must match those field names.
                            Art69GridControl.DataSource = e.Response.TableValue;
                            Art69GridControl.RefreshDataSource();
                            // Column widths are fitted after binding, because they depend on the
                            // loaded data.
                            Art69gridView.OptionsCustomization.AllowColumnResizing = true;
                            Art69gridView.BestFitColumns();
                        }
                        break;
                    case "LOADGRID69B":
                        {
                            Art69BGridControl.DataSource = e.Response.TableValue;
                            Art69BGridControl.RefreshDataSource();
                            Art69BGridView.OptionsCustomization.AllowColumnResizing = true;
                            Art69BGridView.BestFitColumns();
                        }
                        break;
                    case "ERROR":
                        // The splash is hidden before the message box so the box is not shown
                        // behind the overlay.
                        if (Splash.Visible)
                        {
                            Splash.Hide();
                        }

                        MessageBox.Show(e.Response.MssgError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        break;
                    case "FINISHED":
                        // Re-enables the Excel button only after the load has ended, whether it
                        // succeeded or failed.
                        bEnableEvents = true;
                        if (Splash.Visible)
                        {
                            Splash.Hide();
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                // Wraps any handler failure in an exception whose message carries the
                // "CallBack_GralCallBack:" prefix.
                throw new Exception(string.Format("CallBack_GralCallBack: {0}", ex.Message));
            }
        }
    }
}
