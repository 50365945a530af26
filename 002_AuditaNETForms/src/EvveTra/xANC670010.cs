/*
 * Shows a report in a grid, filtered by a date range and/or an RFC, loading it off the UI thread.
 * The search click checks the filters and starts `LoadData` on a new thread. `LoadData` reports
 * its progress as a chain of step names (BEGIN, SHOWSPLASH, then SHOWFORM or ERROR, then
 * FINISHED). `CallBack_GralCallBack` turns each step into a UI change. The inherited
 * `bEnableEvents` flag is shared by the handlers so that events arriving while one is busy are
 * ignored. The Load handler must have run first, because it creates `CallBack` and
 * `LoadingSplash`.
 */
using DevExpress.XtraGrid;
using DevExpress.Utils;
using DevExpress.Data;
using System;
using System.Data;
using System.Windows.Forms;
using LORVAVEX.MINETRA;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using System.Threading;

namespace AuditaNET.Forms.EvveTra
{
    public partial class xANC670010 : eBookGeneralRibbonForm
    {
        #region Declaraciones
        /// <summary>
        /// Created and wired to `CallBack_GralCallBack` in the Load handler. `LoadData` and the
        /// search click use it to send steps and start the thread.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Shown on the BEGIN step and hidden again on ERROR and on FINISHED.
        /// </summary>
        private CTRL_LoadingSplash LoadingSplash;
        #endregion
        #region Constructor

        public xANC670010()
        {
            InitializeComponent();
        }
        #endregion
        #region Metodos
        /// <summary>
        /// Runs on the worker thread and talks to the form only through `CallBack` steps. Only the
        /// first table of the returned set is shown. A null or table-less result is turned into an
        /// exception so that it follows the same ERROR path as a failed query.
        /// </summary>
        private void LoadData()
        {
            try
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Cargando", MssgDet = "Por favor espere..." });
                CLS_Reportes_EvveTra_BAL InfoReporte = new CLS_Reportes_EvveTra_BAL();
                // When only an RFC was entered, these edits may be empty. Whatever `DateTime` they
                // then report is passed to the query unchanged.
                DateTime FechaInicial = this.InitialdateEdit.DateTime;
                DateTime FechaFinal = this.EnddateEdit.DateTime;
                String RFC = this.RFCtextEdit.Text.Trim();
                var ds = InfoReporte.GetReporteEgresos(FechaInicial, FechaFinal, RFC);
                if (ds != null && ds.Tables.Count > 0)
                {
                    this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWFORM", Obj = ds.Tables[0] });
                }
                else
                    throw new Exception("Consulta no regreso datos");
            }
            catch(Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgGral = String.Format("LoadData: {0}", ex.Message) });
            }
            finally
            {
                // Sent from `finally`, so it arrives after SHOWFORM or ERROR alike and is what
                // restores the cursor, the flag and the splash.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
        }
        #endregion
        #region EventControls

        private void xANC670010_Load(object sender, EventArgs e)
        {
            try
            {
                // Each guarded handler clears this flag while it works and sets it back in
                // `finally`, so a second click during the work does nothing.
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    FormNameBarStaticItem.Caption = this.Name;
                    //Asigna los eventos a las clases CallBack y LodingSplash.
                    this.CallBack = new CLS_BackgroundCallBack();
                    this.CallBack.GralCallBack += CallBack_GralCallBack;
                    this.LoadingSplash = new CTRL_LoadingSplash(this);
                    CLS_Reportes_EvveTra_BAL bc = new CLS_Reportes_EvveTra_BAL();
                    // Run once per form load, after the callback is wired. If it throws, the
                    // message box below reports it and the cursor and flag are still reset.
                    bc.VerifyStoreProcedureEgresos();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("xANC610010_Load: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }
        #endregion

        #region Eventos de Controles
        private void SearchsimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    // The search runs with an RFC alone or with both dates. For example, an empty
                    // RFC with only the start date set gives the message instead. An RFC with no
                    // dates runs the query.
                    if (!string.IsNullOrEmpty(this.RFCtextEdit.Text.Trim()) || (!string.IsNullOrEmpty(this.InitialdateEdit.Text.Trim()) && !string.IsNullOrEmpty(this.EnddateEdit.Text.Trim())))
                    {
                        // The click handler returns once the thread is handed off, and its
                        // `finally` resets the flag and cursor. The BEGIN step from `LoadData`
                        // then sets them again for the length of the query.
                        this.CallBack.RunMethod(new Thread(() =>
                        {
                            this.LoadData();
                        }));
                    }
                    else
                        MessageBox.Show("Favor de agregar un rango de fechas o RFC para generar el reporte", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                   
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("SearchsimpleButton_Click: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        private void ExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    if (this.ReportgridControl != null)
                    {
                        // Exports whatever the grid holds, which may be nothing if no search has
                        // run yet.
                        CLS_Excel.ExportAndOpenExcelFile(this.ReportgridControl);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("ExcelbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Not guarded by `bEnableEvents`, so the find panel can be opened even while a
                // load is running.
                this.gridView1.ShowFindPanel();
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("SearchbarButtonItem_ItemClick: {0}", ex.Message));
            }
        }
        #endregion
        #region EventosClasses

        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                // Steps are matched by exact string. A step name not listed here is silently
                // ignored.
                switch (e.Response.StepCustom)
                {
                    case "BEGIN":
                        this.bEnableEvents = false;
                        this.Cursor = Cursors.WaitCursor;
                        this.LoadingSplash.Show(); //Muestra el control modal.
                        break;
                    case "SHOWSPLASH":
                        LoadingSplash.SetCaption(e.Response.MssgGral);
                        LoadingSplash.SetDescription(e.Response.MssgDet);
                        break;
                    case "SHOWFORM":
                        // The detail level set up in the designer uses the relation name
                        // "Impuestos". Tax rows under each record appear only if the table's data
                        // exposes a relation by that name.
                        this.ReportgridControl.DataSource = (DataTable)e.Response.Obj;
                        this.ReportgridControl.Refresh();
                        break;
                    case "ERROR":
                        // The splash is hidden before the message so the user can read and close
                        // it. The wait cursor stays until FINISHED follows.
                        bEnableEvents = true;
                        //Controla los mensajes de error y hace que se oculte el controlModal para permitir que el usuario lea,
                        // interactue con el mensaje.
                        this.LoadingSplash.Hide();
                        MessageBox.Show(e.Response.MssgGral, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "FINISHED":
                        bEnableEvents = true;
                        this.Cursor = Cursors.Default;
                        this.LoadingSplash.Hide(); //Oculta el controlModal.
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #endregion
    }
}
