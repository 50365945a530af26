/*
 * Queries documents for a date range and origin into a grid, then hands that table to a background
 * thread that saves taxes per product while the form shows progress and elapsed time. The load
 * handler creates the shared callback and loading splash, so it must run before either button is
 * used. The query binds a DataTable with an added "Procesado" column; "Procesar" passes that same
 * table to the worker. Both the query and the worker report through Callback, whose single handler
 * switches on StepCustom strings. The inherited bEnableEvents flag is cleared while work or help
 * runs, so other handlers ignore clicks until it is restored.
 */
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using System;
using System.Data;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;

namespace AuditaNET.Forms.Utilerias
{
    public partial class xANU210010 : eBookGeneralRibbonForm
    {

        #region [ Declarations ]

        /// <summary>
        /// Created in the load handler and shared by the query and the worker thread; every status
        /// change reaches the form through its GralCallBack event.
        /// </summary>
        CLS_BackgroundCallBack Callback;
        /// <summary>
        /// Shown on "SHOWLOADING", updated on "PROGRESS" and "MESSAGE", hidden on "HIDELOADING".
        /// </summary>
        CTRL_LoadingSplash LoadingSplash = null;
        /// <summary>
        /// Elapsed time of the current run, advanced by Progresstimer_Tick and reset when
        /// "Procesar" starts.
        /// </summary>
        int SecondCounter = 0, MinuteCounter = 0, HourCounter = 0;
        /// <summary>
        /// Replaced by a new instance on every query; the build uses its own instance that carries
        /// the callback.
        /// </summary>
        CLS_ImpuestoProductoBAL ImpuestoProductoBAL = null;

        #endregion

        #region [ Constructors ]

        public xANU210010()
        {
            InitializeComponent();
        }

        #endregion

        #region [ Metodos ]

        /// <summary>
        /// Runs on the UI thread from the "Consultar" click, and any exception is caught here and
        /// reported as an "ERROR" or "CANCELLED" event, so the click handler's catch does not see
        /// query failures.
        /// </summary>
        public void LoadDataSource()
        {
            try
            {
                ImpuestoProductoBAL = new CLS_ImpuestoProductoBAL();
                SetProgramMessage("Cargando datos...");

                // "SHOWLOADING" resets the splash to 0 and clears bEnableEvents until
                // "HIDELOADING" sets it again.
                Callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                // Both dates are sent as "yyyy/MM/dd" text, for example 2024/03/01. The invariant
                // culture keeps the slashes whatever the machine's date separator is.
                var fechaInicio = FhaInidateEdit.DateTime.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture);
                
                var fechaFin = FhaFindateEdit.DateTime.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture);
                // With no origin chosen, EditValue is null and ToString throws; the catch below
                // turns that into a "ProcessData: ..." error message.
                var Origen = OrigenbuttonEdit.EditValue.ToString(); 

                // The result must be a DataTable, because the build handler and the "PROGRESS"
                // case cast the grid's DataSource back to that type.
                var resultado = ImpuestoProductoBAL.GetXMLsRangoFecha(fechaInicio, fechaFin, Origen);

                // Add column "Procesado" if it does not exist.
                if (!resultado.Columns.Contains("Procesado"))
                {
                    // New cells start as DBNull; the worker's "UPDATEROW" events fill them with
                    // true or false per row.
                    resultado.Columns.Add("Procesado", typeof(bool));
                }

                // Update grid view.
                ProductsGridControl.DataSource = resultado;
                ProductsGridControl.RefreshDataSource();

                // Update "Procesado" column with sum summary.
                var Columna = ProductsGridView.Columns.ColumnByFieldName("Procesado");
                if (Columna != null)
                {
                    // Moves the flag to the first column and adds a Sum summary to its footer.
                    Columna.VisibleIndex = 0;
                    Columna.SummaryItem.FieldName = "Procesado";
                    Columna.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum;
                }

                // Update "NUM_DOC" column with record count summary.
                var RowCount = ProductsGridView.Columns.ColumnByFieldName("NUM_DOC");
                if (RowCount != null)
                {
                    // The Count summary shows the number of rows in the footer, for example
                    // "Registros: 42".
                    RowCount.SummaryItem.FieldName = "NUM_DOC";
                    RowCount.SummaryItem.DisplayFormat = "Registros: {0}";
                    RowCount.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Count;
                }

            }
            catch (Exception ex)
            {
                if (Callback.CancellationPending)
                {
                    Callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CANCELLED" });
                }
                else
                {
                    Callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", StrValue = string.Format("ProcessData: {0}", ex.Message) });
                }
            }
            finally
            {
                // Runs on success and failure alike, so the splash closes and the ribbon, layout
                // and bEnableEvents are restored either way.
                Callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDELOADING" });
            }
        }
        /// <summary>
        /// Carga la ayuda especificada en el control especificado.
        /// </summary>
        private void CargaAyuda(object ControlTextBox, string HelpName)
        {
            CLS_HELP objAyu = new CLS_HELP();
            // A non-positive id means the named help does not exist; both failures throw, and the
            // button handlers show the message.
            int HelpId = objAyu.GetHelpId(HelpName);

            if (HelpId <= 0)
            {
                throw new Exception(string.Format("No existe la ayuda [{0}] en el proyecto.", HelpName));
            }

            CLS_TabEstInfo objTab = objAyu.GetHelp(HelpId);

            if (objTab == null)
            {
                throw new Exception(string.Format("No fue posible encontrar la ayuda [{0}].", HelpName));
            }

            // Opens the help on the editor that raised the click, so the chosen value lands in
            // that control.
            CLS_PERFORMHELP objPerfhelp = new CLS_PERFORMHELP(ControlTextBox, objTab, false, "", 0);
            objPerfhelp.PerformHelp();
        }

        #endregion

        #region [ Event Handlers ]

        private void xANU200010_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    // Events are disabled while setup runs; the finally block turns them back on
                    // even when setup fails and the form closes.
                    FormNameBarStaticItem.Caption = Name;
                    bEnableEvents = false;
                    Cursor.Current = Cursors.WaitCursor;
                    Callback = new CLS_BackgroundCallBack();
                    // Subscribed once per load, so each event fired by the query or the worker
                    // reaches CallBack_GralCallBack a single time.
                    Callback.GralCallBack += new System.EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack);
                    LoadingSplash = new LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash(this);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("xANU210010_Load:{0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor.Current = Cursors.Default;
                }

            }
        }

        private void BuildBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    // Input is locked until "FINISHED" or "HIDELOADING" re-enables the ribbon and
                    // layout.
                    RibbonControl.Enabled = false;
                    layoutControl1.Enabled = false;
                    SecondCounter = 0; MinuteCounter = 0; HourCounter = 0;
                    Progresstimer.Start();
                    // The grid holds the table bound by the last query; rows are edited in place
                    // by "UPDATEROW" events.
                    var dt = (DataTable)ProductsGridControl.DataSource;
                    var ImpuestosxProductoBAL = new CLS_ImpuestoProductoBAL() { CallBack = Callback };
                    // The lambda reads BuffertextEdit (default "300") and converts it when the
                    // thread runs, so non-numeric text fails on the worker thread, outside this
                    // catch.
                    Callback.RunMethod(new Thread(() => ImpuestosxProductoBAL.GuardaImpuestosDeLosProductos(dt, Convert.ToInt32(BuffertextEdit.EditValue))));
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }

        private void DropBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {

            }
        }

        /// <summary>
        /// Unknown StepCustom values fall through the switch and do nothing; any exception is
        /// rethrown with this method's name prefixed.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "ERROR":
                        MessageBox.Show(string.Format("El proceso terminó con errores {0}", e.Response.StrValue), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        break;
                    case "SHOWLOADING":
                        bEnableEvents = false;
                        LoadingSplash.SetProgressValue(0);
                        LoadingSplash.Show("Espere un momento", "Procesando...");
                        break;
                    case "HIDELOADING":
                        LoadingSplash.Hide();
                        RibbonControl.Enabled = true;
                        layoutControl1.Enabled = true;
                        bEnableEvents = true;
                        break;
                    case "UPDATEROW":
                        {
                            // Only a DataRow whose table has the "Procesado" column is updated;
                            // any other payload is ignored.
                            if (e.Response.Obj is DataRow row && row.Table.Columns.Contains("Procesado"))
                            {
                                row["Procesado"] = e.Response.BoolValue;
                            }
                            break;
                        }
                    case "PROGRESS":
                        {
                            // IntValue is the zero-based index of the current row: with 10 rows
                            // and IntValue 4 the text reads "Procesando 5/10" and the bar reaches
                            // 400/10 = 40. With 3 rows and IntValue 1 the decimal 100/3 becomes
                            // 33. Math.Max keeps an empty table from dividing by zero.
                            var dt = (DataTable)ProductsGridControl.DataSource;
                            LoadingSplash.SetDescription(string.Format("Procesando {0}/{1}", e.Response.IntValue + 1, dt.Rows.Count));
                            LoadingSplash.SetProgressValue(Convert.ToInt32(Math.Round(100 * Convert.ToDecimal(e.Response.IntValue)) / Math.Max(1, dt.Rows.Count)));
                        }
                        break;
                    case "MESSAGE":
                        LoadingSplash.SetDescription(e.Response.StrValue);
                        SetProgramMessage(e.Response.StrValue);
                        break;
                    case "FINISHED":
                        // Stops the elapsed-time clock and re-enables input that the build handler
                        // disabled.
                        ProductsGridView.ExpandAllGroups();
                        Progresstimer.Stop();
                        bEnableEvents = true;
                        Cursor = Cursors.Default;
                        SetProgramMessage("");
                        RibbonControl.Enabled = true;
                        layoutControl1.Enabled = true;
                        MessageBox.Show("Proceso finalizado correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CallBack_GralCallBack:{0}", ex.Message));
            }
        }

        private void LoadDatasimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    // Only the cursor and status bar are reset here; the splash and controls are
                    // restored through the "HIDELOADING" event.
                    this.Cursor = Cursors.WaitCursor;
                    LoadDataSource();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.Cursor = Cursors.Default;
                    SetProgramMessage("");
                }
            }
        }

        private void AniobuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            if (bEnableEvents)
            {
                // Cleared while the help window is open so further clicks on any guarded handler
                // are ignored until it closes.
                bEnableEvents = false;
                try
                {
                    CargaAyuda(sender, "AYUDA-Anios-");
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void MesbuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    CargaAyuda(sender, "AYUDA-Meses-");
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void OrigenbuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    // Loads the origin help list into the button editor that raised the click; its
                    // EditValue is what LoadDataSource sends as the origin.
                    CargaAyuda(sender, "AYUDA-OrigenComprobante");
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void Progresstimer_Tick(object sender, EventArgs e)
        {
            // The counters are reset when a build starts, so each run counts from zero.
            SecondCounter++;
            if (SecondCounter == 60)
            {
                MinuteCounter++;
                SecondCounter = 0;
            }
            if (MinuteCounter == 60)
            {
                HourCounter++;
                MinuteCounter = 0;
            }
            // The timer fires every 1000 ms, so one tick is one second. "0#" pads to two digits,
            // so after 3661 ticks the box reads "01:01:01". Hours are not wrapped.
            TimertextEdit.EditValue = HourCounter.ToString("0#") + ":" + MinuteCounter.ToString("0#") + ":" + SecondCounter.ToString("0#");
        }





        #endregion
    }
}
