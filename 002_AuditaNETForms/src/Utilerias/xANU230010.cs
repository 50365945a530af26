/*
 * Lets the user choose a year, month, origin and UUID, query the matching records into a grid, and
 * then run a processing pass over that same table on a background thread. LoadDataSource fills the
 * grid from CLS_ComplementosPagosSATBAL.GetXMLs. BuildBarButtonItem_ItemClick passes the bound
 * DataTable to actualizarComplementosPago on a thread started through Callback. The worker reports
 * back with step strings that CallBack_GralCallBack turns into splash updates, row marks and UI
 * re-enabling. The inherited bEnableEvents flag is shared by every handler to ignore input while
 * another action is running. Callback and LoadingSplash are created only in the Load handler, so
 * the handlers that use them depend on it having run first.
 */
using System;
using System.Data;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.Interfaces;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using DevExpress.XtraBars;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraGrid.Columns;


namespace AuditaNET.Forms.Utilerias
{
    public partial class xANU230010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Created in the Load handler. LoadDataSource and the processing thread both report
        /// through it, and its GralCallBack event is routed to CallBack_GralCallBack.
        /// </summary>
        CLS_BackgroundCallBack Callback;
        CTRL_LoadingSplash LoadingSplash;
        CLS_ComplementosPagosSATBAL ComplementoProductoBAL = null;

        /// <summary>
        /// Elapsed-time counters. Progresstimer_Tick advances them once per tick (Interval 1000),
        /// and BuildBarButtonItem_ItemClick resets them before each run.
        /// </summary>
        int SecondCounter = 0;
        int MinuteCounter = 0;
        int HourCounter = 0;

        public xANU230010()
        {
            InitializeComponent();
        }

        public void LoadDataSource()
        {
            try
            {
                ComplementoProductoBAL = new CLS_ComplementosPagosSATBAL();
                SetProgramMessage("Cargando datos...");
                Callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING" });
                // Year and month go through Convert.ToInt32, while origin and UUID are passed as
                // text. A null or non-numeric value throws here, and the catch below reports it as
                // an ERROR step.
                DataTable dt = ComplementoProductoBAL.GetXMLs(Convert.ToInt32(AniobuttonEdit.EditValue), Convert.ToInt32(MesbuttonEdit.EditValue.ToString()), OrigenbuttonEdit.EditValue.ToString(),UUIDTextEdit.Text.ToString());
                // The column is added only when the query did not return it. UPDATEROW later
                // writes into it and skips rows whose table lacks it.
                if (!dt.Columns.Contains("Procesado")) dt.Columns.Add("Procesado", typeof(bool));

                // Processing and the PROGRESS step both read this same DataTable back from
                // DataSource.
                ProductsGridControl.DataSource = dt;
                ProductsGridControl.RefreshDataSource();
                // Columns are looked up after binding because the grid creates them from the
                // table. Procesado is moved to the first position and given a Sum footer summary.
                GridColumn Procesadogc = ProductsGridView.Columns.ColumnByFieldName("Procesado");
                if (Procesadogc != null)
                {
                    Procesadogc.VisibleIndex = 0;
                    Procesadogc.SummaryItem.FieldName = "Procesado";
                    Procesadogc.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum;
                }

                // The footer shows the row count, for example "Registros: 25" for 25 rows. It is
                // skipped when the query returns no NUM_DOC column.
                GridColumn NUM_DOC = ProductsGridView.Columns.ColumnByFieldName("NUM_DOC");
                if (NUM_DOC != null)
                {
                    NUM_DOC.SummaryItem.FieldName = "NUM_DOC";
                    NUM_DOC.SummaryItem.DisplayFormat = "Registros: {0}";
                    NUM_DOC.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Count;
                }

            }
            catch (Exception ex)
            {
                // CancellationPending separates a cancelled run from a real failure, so only
                // failures carry the message text.
                if (Callback.CancellationPending) Callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "CANCELLED" });
                else Callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ProcessData: {0}", ex.Message) });
            }
            finally
            {
                // Sent after both success and failure, so the splash is hidden and bEnableEvents
                // is restored by the HIDELOADING step.
                Callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDELOADING" });
            }
        }

        /// <summary>
        /// Resolves the help name to an id and loads it, throwing when the id is not positive or
        /// nothing is found. It then shows the help against the control that raised the click. The
        /// callers catch these exceptions and display them.
        /// </summary>
        private void CargaAyuda(object ControlTextBox, string HelpName)
        {
            CLS_HELP BALHelp = new CLS_HELP();
            int HelpId = BALHelp.GetHelpId(HelpName);
            if (HelpId <= 0) throw new Exception(string.Format("No existe la ayuda [{0}] en el proyecto.", HelpName));
            CLS_TabEstInfo Help = BALHelp.GetHelp(HelpId);
            if (Help == null) throw new Exception(string.Format("No fue posible encontrar la ayuda [{0}].", HelpName));

            new CLS_PERFORMHELP(ControlTextBox, Help, false, "", 0).PerformHelp();
        }

        /// <summary>
        /// Builds the callback and the splash once. If either step fails, the form shows the error
        /// and closes.
        /// </summary>
        private void xANU230010_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    FormNameBarStaticItem.Caption = this.Name;
                    bEnableEvents = false;
                    Cursor.Current = Cursors.WaitCursor;

                    Callback = new CLS_BackgroundCallBack();
                    Callback.GralCallBack += new EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack);

                    LoadingSplash = new CTRL_LoadingSplash(this);

                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("xANU230010_Load:{0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor.Current = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Disables the ribbon and the layout, resets the clock and starts the timer. The FINISHED
        /// step undoes all of this. The BAL receives Callback so the worker thread can send
        /// progress steps, and exceptions thrown inside that thread are not caught by this catch.
        /// </summary>
        private void BuildBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    RibbonControl.Enabled = false;
                    layoutControl1.Enabled = false;
                    SecondCounter = 0;
                    MinuteCounter = 0;
                    HourCounter = 0;
                    Progresstimer.Start();

                    DataTable dt = (DataTable)ProductsGridControl.DataSource;
                   CLS_ComplementosPagosSATBAL ComplementosXProductoBAL = new CLS_ComplementosPagosSATBAL() { CallBack = Callback };
                    Callback.RunMethod(new Thread(new ThreadStart(() =>
                    {
                        ComplementosXProductoBAL.actualizarComplementosPago(dt);
                        return;
                    })));
                }
                catch(Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }

        private void DropBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
        }

        /// <summary>
        /// Dispatches on the StepCustom string, and unknown steps are ignored. Any exception is
        /// rethrown with the method name prefixed.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "ERROR":
                        MessageBox.Show($"El proceso terminó con errores {e.Response.StrValue} {e.Response.MssgDet}", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        break;
                    
                    case "SHOWLOADING":
                        // While the splash is shown, every guarded handler ignores clicks.
                        bEnableEvents = false;
                        LoadingSplash.SetProgressValue(0);
                        LoadingSplash.Show("Espere un momento", "Procesando...");
                        break;
                    case "HIDELOADING":
                        LoadingSplash.Hide();
                        bEnableEvents = true;
                        break;

                    // Writes BoolValue into Procesado for the DataRow carried in Obj. Any other
                    // kind of object is ignored.
                    case "UPDATEROW":
                        DataRow row = e.Response.Obj as DataRow;
                        if (row == null || !row.Table.Columns.Contains("Procesado")) break;
                        row["Procesado"] = e.Response.BoolValue;
                        break;

                    case "PROGRESS":

                        // IntValue is a zero-based index, and the percentage uses integer division
                        // after rounding. For example, IntValue 7 of 30 rows shows "Procesando
                        // 8/30" and a progress of 700/30 = 23. Math.Max keeps an empty table from
                        // dividing by zero.
                        DataTable dt = (DataTable)ProductsGridControl.DataSource;
                        
                        LoadingSplash.SetDescription($"Procesando {e.Response.IntValue + 1}/{dt.Rows.Count}");
                        LoadingSplash.SetProgressValue(Convert.ToInt32(Math.Round(100 * Convert.ToDecimal(e.Response.IntValue)) / Math.Max(1, dt.Rows.Count)));
                        break;
                     case "MESSAGE":
                        LoadingSplash.SetDescription(e.Response.StrValue);
                        SetProgramMessage(e.Response.StrValue);
                        break;
                    // Expands the grid groups, stops the timer, clears the status message and
                    // re-enables the controls disabled when the run started.
                    case "FINISHED":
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

        /// <summary>
        /// Runs the query synchronously on the UI thread under a wait cursor, then clears the
        /// status message.
        /// </summary>
        private void LoadDatasimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
               
                try
                {
                    Cursor = Cursors.WaitCursor;
                    LoadDataSource();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    Cursor = Cursors.Default;
                    SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Each of the three help buttons clears bEnableEvents while its help is open, so nested
        /// events are ignored, and restores the flag in finally even when the help lookup throws.
        /// </summary>
        private void AniobuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            if (bEnableEvents)
            {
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

        /// <summary>
        /// Same pattern, using the month help entry.
        /// </summary>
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

        /// <summary>
        /// Same pattern, using the origin help entry.
        /// </summary>
        private void OrigenbuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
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

        /// <summary>
        /// Carries 60 seconds into a minute and 60 minutes into an hour, and the "0#" format pads
        /// each part to two digits. For example, 3725 ticks display 01:02:05.
        /// </summary>
        private void Progresstimer_Tick(object sender, EventArgs e)
        {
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

            TimertextEdit.EditValue = HourCounter.ToString("0#") + ":" + MinuteCounter.ToString("0#") + ":" + SecondCounter.ToString("0#");
        }
    }
}
