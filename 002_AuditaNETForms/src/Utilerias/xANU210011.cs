/*
 * Lets the user pick a year, month, origin and optional comma-separated UUIDs, query the matching
 * documents into a grid, then run a background job over those rows and export the grid to an xlsx
 * file. All feedback goes through one CLS_BackgroundCallBack: both the query and the job fire step
 * messages such as SHOWLOADING, PROGRESS, UPDATEROW, ERROR, HIDELOADING and FINISHED, and
 * CallBack_GralCallBack turns each into splash, grid or message-box updates. The form's Load
 * handler must run first, because it creates the callback and the splash that every later handler
 * uses. The bEnableEvents flag blocks re-entry while a query, a help lookup or a job is under way,
 * and a one-second timer shows the job's elapsed time.
 */
using System;
using System.Collections;
using System.Data;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using DevExpress.Export;
using DevExpress.XtraPrinting;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;

namespace AuditaNET.Forms.Utilerias
{
    public partial class xANU210011 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region - Atributos

        /// <summary>
        /// Shared step channel: set up in Load, subscribed to CallBack_GralCallBack, and handed to
        /// the business object in the Procesar handler so the worker can report its progress.
        /// </summary>
        CLS_BackgroundCallBack Callback;
        CTRL_LoadingSplash LoadingSplash;

        /// <summary>
        /// Replaced with a new instance on each query, so no state carries over from one query to
        /// the next.
        /// </summary>
        CLS_ImpuestoProductoBAL ImpuestoProductoBAL;

        #endregion

        #region - Constructor

        public xANU210011() => InitializeComponent();

        #endregion

        #region - Métodos privados

        /// <summary>
        /// Splits on commas and drops empty entries, so "a,,b" gives ["a","b"]. Entries are not
        /// trimmed, and null or whitespace-only input gives an empty array.
        /// </summary>
        private string[] getUUIDs(string UUIDs)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(UUIDs))
                {
                    return new string[0];
                }

                return UUIDs.Split(new string[] { ","}, StringSplitOptions.RemoveEmptyEntries);
            }
            catch (Exception ex)
            {

                // Rethrows with only the method name prefixed to the message.
                throw new Exception($"getUUIDs: {ex.Message}");
            }
        }

        /// <summary>
        /// Runs on the calling thread rather than through Callback.RunMethod. Errors are not thrown
        /// to the caller: they are fired as ERROR, or as CANCELLED when the callback is pending
        /// cancellation. HIDELOADING is fired in the finally block, so the splash is hidden and the
        /// controls are re-enabled on every path.
        /// </summary>
        public void LoadDataSource()
        {

            try
            {
                ImpuestoProductoBAL = new CLS_ImpuestoProductoBAL();

                this.SetProgramMessage("Cargando datos...");
                // SHOWLOADING also clears bEnableEvents in the handler, and HIDELOADING in the
                // finally block restores it.
                this.Callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWLOADING"
                });


                Hashtable ht = new Hashtable();
                ht.Add("@ANIO", AniobuttonEdit.EditValue);
                ht.Add("@MES", MesbuttonEdit.EditValue);
                ht.Add("@Origen", OrigenbuttonEdit.EditValue);

                // An empty month is sent as 0. The year goes through Convert.ToInt32, which turns
                // a null EditValue into 0.
                int Mes = 0;
                if (MesbuttonEdit.EditValue != null && !string.IsNullOrEmpty(Convert.ToString(MesbuttonEdit.EditValue)))
                {
                    Mes = Convert.ToInt32(MesbuttonEdit.EditValue);
                }

                string UUIDs = string.Empty;
                if (!string.IsNullOrWhiteSpace(UUIDtextEdit.Text))
                {
                    // Doubles each single quote, splits on commas, wraps every entry in quotes and
                    // joins them. The next line then strips all spaces, so the input "a, b" ends
                    // up as 'a','b'.
                    UUIDs = $@"'{string.Join("','", getUUIDs(UUIDtextEdit.Text.Replace("'", "''")))}'";
                    UUIDs = UUIDs.Replace(" ", "");
                }

                // OrigenbuttonEdit.EditValue.ToString() throws when no origin is chosen, and that
                // exception is reported through the ERROR step.
                var dt = this.ImpuestoProductoBAL.GetXMLImport(Convert.ToInt32(AniobuttonEdit.EditValue), Mes, OrigenbuttonEdit.EditValue.ToString(), UUIDs);
                
                // UPDATEROW writes into Procesado, so the column is added here when the query does
                // not return it. Rows start with no value in it.
                if (!dt.Columns.Contains("Procesado"))
                {
                    dt.Columns.Add("Procesado", typeof(bool));
                }

                // The grid builds its columns from the table, so the column lookups below only
                // work after this binding.
                ProductsGridControl.DataSource = dt;
                ProductsGridControl.RefreshDataSource();

                // FooterColumn Summary Procesado
                DevExpress.XtraGrid.Columns.GridColumn ProcesadoCol = ProductsGridView.Columns.ColumnByFieldName("Procesado");
                if (ProcesadoCol != null)
                {
                    // Moves Procesado to the first visible position and gives it a Sum summary in
                    // the footer, which ShowFooter displays.
                    ProcesadoCol.VisibleIndex = 0;
                    ProcesadoCol.SummaryItem.FieldName = "Procesado";
                    ProcesadoCol.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum;
                }
                
                DevExpress.XtraGrid.Columns.GridColumn UUIDCol = ProductsGridView.Columns.ColumnByFieldName("NUM_DOC");
                if (UUIDCol != null)
                {
                    // Counts NUM_DOC values in the footer, shown for example as "Registros: 12".
                    UUIDCol.SummaryItem.FieldName = "NUM_DOC";
                    UUIDCol.SummaryItem.DisplayFormat = "Registros: {0}";
                    UUIDCol.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Count;
                }

            }
            catch (Exception ex)
            {
                if (Callback.CancellationPending)
                {
                    Callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "CANCELLED",
                    });
                }
                else
                {
                    Callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "ERROR",
                        StrValue = $"ProcessData: {ex.Message}"
                    });
                }
            }
            finally
            {
                Callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "HIDELOADING"
                });
            }
        }

        /// <summary>
        /// Looks up a help entry by name and opens it against the given editor control. A missing
        /// id (zero or less) or a missing entry throws, and each button handler catches that and
        /// shows the message.
        /// </summary>
        private void CargaAyuda(object ControlTextBox, string HelpName)
        {
            CLS_HELP ClsHelp = new CLS_HELP();
            int HelpId = ClsHelp.GetHelpId(HelpName);

            if (HelpId <= 0)
            {
                throw new Exception($"No existe la ayuda [{HelpName}] en el proyecto.");
            }

            CLS_TabEstInfo EntityHelp = ClsHelp.GetHelp(HelpId);

            if (EntityHelp is null)
            {
                throw new Exception($"No fue posible encontrar la ayuda [{HelpName}].");
            }

            CLS_PERFORMHELP ObjHelp = new CLS_PERFORMHELP(ControlTextBox, EntityHelp, false, "", 0);
            ObjHelp.PerformHelp();
        }

        #endregion

        #region - Métodos de Catálogos

        /// <summary>
        /// Creates the callback and the splash that the query, the job and CallBack_GralCallBack
        /// all depend on. If this fails, the form shows the message and closes.
        /// </summary>
        private void xANU200010_Load(object sender, EventArgs e)
        {
            if (!this.bEnableEvents)
            {
                return;
            }

            try
            {
                // The status-bar caption takes the form's Name.
                this.FormNameBarStaticItem.Caption = this.Name;

                this.bEnableEvents = false;
                Cursor.Current = Cursors.WaitCursor;

                this.Callback = new CLS_BackgroundCallBack();
                this.Callback.GralCallBack += this.CallBack_GralCallBack;

                this.LoadingSplash = new CTRL_LoadingSplash(this);
               
            }
            catch (Exception ex)
            {
                MessageBox.Show($"xANU210010_Load:{ex.Message}",
                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                this.Close();
            }
            finally
            {
                this.bEnableEvents = true;
                Cursor.Current = Cursors.Default;
            }
        }

        #endregion

        #region - Eventos de Controles

        /// <summary>
        /// Locks the ribbon and the layout, starts the elapsed timer and starts the job on a new
        /// thread. The controls are unlocked only when HIDELOADING or FINISHED arrives through the
        /// callback.
        /// </summary>
        private void BuildBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (!this.bEnableEvents)
            {
                return;
            }

            try
            {
                #region - Validaciones 

                this.RibbonControl.Enabled = false;
                this.layoutControl1.Enabled = false;
                // The timer runs until FINISHED stops it. Its counters are reset here, so each run
                // counts from zero.
                SecondCounter = 0; MinuteCounter = 0; HourCounter = 0;
                this.Progresstimer.Start();

                // Uses whatever table the last query bound to the grid, so the job works on
                // exactly the rows shown.
                DataTable dt = (DataTable)this.ProductsGridControl.DataSource;

                // Giving the business object the form's callback is what routes its PROGRESS,
                // UPDATEROW and FINISHED steps back to this form.
                CLS_ImpuestoProductoBAL ImpuestosxProductoBAL = new CLS_ImpuestoProductoBAL
                {
                    CallBack = this.Callback
                };

                Callback.RunMethod(new Thread(() =>
                {
                    // The buffer text field, 300 by default, is converted to an int when the
                    // thread runs, not when the button is clicked.
                    ImpuestosxProductoBAL.GuardaImpuestosPorConcepto(dt, Convert.ToInt32(BuffertextEdit.EditValue));
                }));
                #endregion

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message,
                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
        }

        private void DropBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (!this.bEnableEvents)
            {
                return;
            }
        }

        #endregion

        #region - Eventos
        /// <summary>
        /// Handles each step that the query or the job fires. Any exception raised while handling a
        /// step is rethrown with the handler's name prefixed to the message, and unknown steps are
        /// ignored.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "ERROR":
                        MessageBox.Show($"El proceso terminó con errores {e.Response.StrValue}",
                                "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        break;

                    case "SHOWLOADING":

                        this.bEnableEvents = false;

                        LoadingSplash.SetProgressValue(0);
                        LoadingSplash.Show("Espere un momento", "Procesando...");

                        break;
                    case "HIDELOADING":

                        LoadingSplash.Hide();

                        this.RibbonControl.Enabled = true;
                        this.layoutControl1.Enabled = true;

                        this.bEnableEvents = true;
                        break;
                    case "UPDATEROW":

                        #region -  UPDATE STATUS

                        // Skips the step unless Obj is a DataRow. The status is written only to
                        // tables that have Procesado, and Mensaje is written in the same branch.
                        if (!(e.Response.Obj is DataRow dr)) break;
                        if (dr.Table.Columns.Contains("Procesado"))
                        {
                            dr["Procesado"] = e.Response.BoolValue;
                            dr["Mensaje"] = e.Response.MssgGral;
                        }

                        #endregion
                        break;

                    case "PROGRESS":

                        #region -  Actualiza ProgresBar
                        // IntValue is the zero-based index of the row just reached. With index 4
                        // in 10 rows, the text reads "Procesando 5/10" and the bar is
                        // round(100*4/10) = 40. Math.Max keeps an empty table from dividing by
                        // zero.
                        DataTable dt = (DataTable)this.ProductsGridControl.DataSource;
                        this.LoadingSplash.SetDescription($"Procesando {e.Response.IntValue + 1}/{(dt.Rows.Count)}");
                        this.LoadingSplash.SetProgressValue(Convert.ToInt32(Math.Round((100 * Convert.ToDecimal(e.Response.IntValue)) / (Math.Max(1, dt.Rows.Count)))));
                        #endregion

                        break;

                    case "MESSAGE":

                        #region -  Mensaje

                        LoadingSplash.SetDescription(e.Response.StrValue);
                        this.SetProgramMessage(e.Response.StrValue);

                        #endregion

                        break;

                    // The only step that stops the timer, so the elapsed time shown stays at the
                    // job's total.
                    case "FINISHED":

                        #region -  FINISHED
                        ProductsGridView.ExpandAllGroups();
                        this.Progresstimer.Stop();

                        this.bEnableEvents = true;
                        this.Cursor = System.Windows.Forms.Cursors.Default;
                        this.SetProgramMessage("");

                        this.RibbonControl.Enabled = true;
                        this.layoutControl1.Enabled = true;

                        MessageBox.Show("Proceso finalizado correctamente",
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);


                        #endregion

                        break;

                    default:
                        break;
                }

            }
            catch (Exception ex)
            {
                throw new Exception($"CallBack_GralCallBack:{ex.Message}");
            }

        }
        #endregion

        /// <summary>
        /// Runs the query with a wait cursor, and afterwards always restores the cursor and clears
        /// the status message.
        /// </summary>
        private void LoadDatasimpleButton_Click(object sender, EventArgs e)
        {
            if (!bEnableEvents)
            {
                return;
            }

            try
            {
                this.Cursor = Cursors.WaitCursor;
                this.LoadDataSource();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message,
                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            finally
            {
                this.Cursor = Cursors.Default;
                this.SetProgramMessage("");
            }
        }

        private void AniobuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (!bEnableEvents) return;
            // Clearing the flag keeps other guarded handlers from running while the help lookup is
            // open. The finally block always restores it.
            bEnableEvents = false;
            try
            {
                this.CargaAyuda(sender, "AYUDA-Anios-");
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

        private void MesbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (!bEnableEvents) return;
            bEnableEvents = false;
            try
            {
                this.CargaAyuda(sender, "AYUDA-Meses-");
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

        private void OrigenbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (!bEnableEvents) return;
            bEnableEvents = false;
            try
            {
                this.CargaAyuda(sender, "AYUDA-OrigenComprobante");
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

        /// <summary>
        /// Elapsed-time counters for the job. They are reset when Procesar starts the timer and
        /// advanced once per tick.
        /// </summary>
        int SecondCounter = 0;
        int MinuteCounter = 0;
        int HourCounter = 0;
        /// <summary>
        /// Fires every 1000 ms while running. At 60 the seconds roll into minutes and the minutes
        /// into hours. The "0#" format pads to two digits, so 3725 ticks show 01:02:05.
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
            
            TimertextEdit.EditValue = HourCounter.ToString("0#") + ":"
                + MinuteCounter.ToString("0#") + ":" + SecondCounter.ToString("0#");
        }

        private void ExcelBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // The dialog's result is tested for an empty string below. Nothing is exported
                // when it is empty.
                string FileName = CLS_FileAccess.PerformSaveFileDialog("Guardar Excel", "Excel (2010) (.xlsx)|*.xlsx", ".xlsx");

                #region - Exportación a Excel
                if (!string.IsNullOrEmpty(FileName))
                {
                    // Print options make the export include expanded groups and details, and
                    // BestFitColumns sizes the columns before the grid is written out.
                    this.ProductsGridView.OptionsPrint.UsePrintStyles = true;
                    this.ProductsGridView.OptionsPrint.ExpandAllDetails = true;
                    this.ProductsGridView.OptionsPrint.ExpandAllGroups = true;
                    this.ProductsGridView.BestFitColumns();

                    XlsxExportOptionsEx advOptions = new XlsxExportOptionsEx()
                    {
                        ExportMode = XlsxExportMode.SingleFile,
                        TextExportMode= TextExportMode.Value,
                        ExportType = ExportType.WYSIWYG
                    };
                    // The file is written as xlsx content, matching the extension the dialog
                    // offers.
                    this.ProductsGridView.ExportToXlsx(FileName, advOptions);


                    // Opens the saved file through the shell. A failure to open or a missing file
                    // gets its own error box, and "Exportación Terminada" is then shown in either
                    // case.
                    if (File.Exists(FileName))
                    {
                        try
                        {
                            System.Diagnostics.Process.Start(FileName);
                        }
                        catch
                        {
                            MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                    else
                    {
                        MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }


                #endregion
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
