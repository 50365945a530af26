/*
 * Shows the user's download requests in two read-only grids on tabs, one for active requests and
 * one for history, and opens follow-up dialogs for one checked request. Load creates the business
 * object, the background callback, the splash and the row check-box selector, sets the service
 * indicator and, in multi-company mode, reads the corporate settings before starting LoadData on a
 * new thread. LoadData and LoadHistoricalData never touch controls themselves: they fire tagged
 * responses through CallBack, and GralCallback switches on the tag to show or hide the splash,
 * bind a grid or show an error. While the splash is up, bEnableEvents is false, so most ribbon
 * handlers ignore clicks.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;

namespace AuditaNET.Forms.SATWSProcess
{
    /// <summary>
    ///  Descripcion: Formulario de Solicitudes
    /// </summary>
    /// 
    public partial class xANC710010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region DECLARACIONES 
        /// <summary>
        /// Business object that both loaders query; created in Load, so the loaders must not run
        /// before Load.
        /// </summary>
        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_SolicitudUsuario_BAL SolicitudesBAL;
        /// <summary>
        /// Carries messages from the loader thread to GralCallback; each StepCustom tag fired below
        /// needs a matching case there.
        /// </summary>
        CLS_BackgroundCallBack CallBack;
        CTRL_LoadingSplash Splash;
        /// <summary>
        /// Check-box selector bound only to the active-requests view, so SelectedCount and
        /// GetSelectedRow always refer to that grid and never to the history grid.
        /// </summary>
        GridCheckBoxRowSelector CheckMark;

        #endregion

        #region CONSTRUCTOR

        public xANC710010()
        {
            this.InitializeComponent();
            // Must follow InitializeComponent, which is where Name is assigned to the form.
            this.FormNameBarStaticItem.Caption = this.Name;
        }

        #endregion

        #region FORM EVENTS

        private void xANC710010_Load(object sender, EventArgs e)
        {
            if (this.bEnableEvents)
            {
                try
                {
                    // Created here rather than in the constructor, so it exists only once the form
                    // loads.
                    this.SolicitudesBAL = new CLS_SolicitudUsuario_BAL(string.Empty);

                    this.CallBack = new CLS_BackgroundCallBack();
                    this.CallBack.GralCallBack += new System.EventHandler<CLS_BackgroundResponse>(this.GralCallback);

                    this.Splash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Simple, DevExpress.Utils.HorzAlignment.Center);

                    // Adds the check-box column that the details and metadata handlers read to
                    // find the chosen request.
                    this.CheckMark = new GridCheckBoxRowSelector(this.SolicitudesGridView);

                    // Runs only at load, so the indicator shows the process state at that moment
                    // and is not refreshed later.
                    VeirficarAuditaNetService();

                    //MULTIEMPRESA
                    if (Global.Funciones.EsMultiEmpresa())
                    {
                        GLOBAL.CONFIG_CORP = new CLS_ConfigCorp("MinetraCorp", Application.StartupPath);
                        GLOBAL.CONFIG_CORP.LoadXMLSchema();
                        GLOBAL.CONFIG_CORP.Read();
                        // With an empty server name the method returns before LoadData is started,
                        // so both grids stay empty until the user presses a button that reloads.
                        if (string.IsNullOrWhiteSpace(GLOBAL.CONFIG_CORP.DbMinetraServer))
                        {
                            MessageBox.Show("El servidor de MinetraCorp no es valido.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);

                            return;
                        }
                    }

                    // LoadData runs on its own thread; the grids are filled later, when its
                    // LOAD_DATA responses reach GralCallback.
                    this.CallBack.RunMethod(new System.Threading.Thread(this.LoadData));

                }
                catch (Exception ex)
                {
                    MessageBox.Show("xANC710010_Load: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        #endregion

        #region RIBBON EVENTS

        private void NewRequestBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                try
                {
                    using (xANC720010 form = new xANC720010())
                    {
                        // ShowDialog blocks until the new-request dialog closes, so the reload
                        // below sees whatever that dialog saved; it reloads whatever way the
                        // dialog was closed.
                        form.ShowDialog();
                    };
                    ;
                    CallBack.RunMethod(new System.Threading.Thread(this.LoadData));

                }
                catch (Exception ex)
                {
                    MessageBox.Show("NewRequestBarButtonItem_ItemClick: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        private void UpdateProgressBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (this.bEnableEvents)
                {
                    this.CallBack.RunMethod(new System.Threading.Thread(this.LoadData));
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("UpdateProgressBarButtonItem_ItemClick: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        private void ShowDetailsBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {

                // Cleared for the length of the handler so clicks arriving during the modal
                // dialogs are ignored; the finally block turns it back on, including on the early
                // returns.
                bEnableEvents = false;


                try
                {
                    // Zero or several checked rows both stop here; exactly one request must be
                    // chosen.
                    if (this.CheckMark.SelectedCount != 1)
                    {
                        MessageBox.Show("Seleccione una solicitud", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                        return;
                    }

                    System.Data.DataRowView row = this.CheckMark.GetSelectedRow(0) as System.Data.DataRowView;

                    if (row == null)
                    {
                        return;
                    }

                    // idInterno identifies the request for the count query and for either detail
                    // dialog.
                    string idInterno = row[this.IdInternoGridColumn.FieldName].ToString();
                    string idSolicitud = row[this.IdGridColumn.FieldName].ToString();
                    // The value goes through ToString first, so a null cell becomes an empty
                    // string and Convert.ToDateTime throws FormatException, which the catch below
                    // shows as a message.
                    DateTime fechaInicial = Convert.ToDateTime(row[this.FechaInicialGridColumn.FieldName].ToString());
                    int idProyecto = 0;
                    DateTime fechaFinal = Convert.ToDateTime(row[this.FechaFinalGridColumn.FieldName].ToString());
                    int cantidad = 0;
                    if (Global.Funciones.EsMultiEmpresa())
                    {
                        // In multi-company mode the project id picks the connection used for the
                        // count; in single-company mode idProyecto stays 0 and is passed on as
                        // such.
                        idProyecto = Convert.ToInt32(row[this.ProjectIdGridColumn.FieldName].ToString());
                        cantidad = (new CLS_Solicitud_BAL(CLS_Solicitud_BAL.getConneccion(idProyecto))).GetCantidadSolicitudes(idInterno);
                    }
                    else
                    {
                        cantidad = (new CLS_Solicitud_BAL(String.Empty)).GetCantidadSolicitudes(idInterno);
                    }
                    // The count chooses the dialog: for example 3 matching requests opens the
                    // grouped view with the id and date range, while 0 or 1 opens the
                    // single-request view with only the id.
                    if (cantidad > 1)
                    {
                        using (xANC700011 form = new xANC700011())
                        {
                            form.idGenerico = idInterno;
                            form.fechaInicial = fechaInicial;
                            form.fechaFinal = fechaFinal;
                            form.idProject = idProyecto;
                            form.ShowDialog();
                        }
                    }
                    else
                    {
                        using (xANC730010 form = new xANC730010())
                        {
                            form.idSolicitud = idInterno;
                            form.IdProject = idProyecto;
                            form.ShowDialog();
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show("ShowDetailsBarButtonItem_ItemClick: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally
                {
                    // Runs on every path, so after any attempt the user must check a row again.
                    this.CheckMark.ClearSelection();
                    bEnableEvents = true;
                }
            }
        }

        private void ShowMetadataBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    // Same one-row rule as the details button.
                    if (this.CheckMark.SelectedCount != 1)
                    {
                        MessageBox.Show("Seleccione una solicitud", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                        return;
                    }

                    System.Data.DataRowView row = this.CheckMark.GetSelectedRow(0) as System.Data.DataRowView;

                    if (row == null)
                    {
                        return;
                    }

                    DateTime fechaInicial = Convert.ToDateTime(row[this.FechaInicialGridColumn.FieldName].ToString());
                    DateTime fechaFinal = Convert.ToDateTime(row[this.FechaFinalGridColumn.FieldName].ToString());
                    int idProyecto = 0;

                    if (Global.Funciones.EsMultiEmpresa())
                    {
                        // Outside multi-company mode the project id stays 0.
                        idProyecto = Convert.ToInt32(row[this.ProjectIdGridColumn.FieldName].ToString());
                    }

                    using (xANC510010 form = new xANC510010())
                    {
                        form.FechaInicial = fechaInicial;
                        form.FechaFinal = fechaFinal;
                        // Tells the metadata form it was opened from a user request, together with
                        // the date range of the checked row.
                        form.isSolicitudUsuario = true;
                        form.idProject = idProyecto;
                        form.ShowDialog();
                    }

                }
                catch (Exception ex)
                {
                    MessageBox.Show("ShowMetadataBarButtonItem_ItemClick: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally
                {
                    this.CheckMark.ClearSelection();
                    bEnableEvents = true;
                }
            }
        }

        #endregion

        #region EVENTOS BOTONES

        private void ConfigbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Opens the settings dialog modally; unlike the other ribbon handlers it does not
            // consult bEnableEvents, so it responds even while a load is running.
            using(xANC460011 form = new xANC460011())
            {
                form.ShowDialog();
            }
        }

        #endregion

        #region FUNCTIONS

        /// <summary>
        /// Eventos del objeto CallBack
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void GralCallback(object sender, CLS_BackgroundResponse  e)
        {
            try
            {
                // Dispatches on the tag fired by LoadData and LoadHistoricalData; unknown tags are
                // ignored by the default case.
                switch (e.Response.StepCustom)
                {
                    case "SHOW_LOADING":
                        // Blocking events while the splash is shown keeps the ribbon handlers from
                        // starting a second load or reading a grid that is being rebound.
                        this.bEnableEvents = false;
                        // A second SHOW_LOADING from LoadHistoricalData only changes the caption
                        // and description, because the splash is already visible.
                        if (!this.Splash.Visible)
                        {
                            this.Splash.Visible = true;
                        }
                        this.Splash.SetCaption(e.Response.MssgGral);
                        this.Splash.SetDescription(e.Response.MssgDet);
                        break;
                    // Can arrive twice in one refresh, from LoadHistoricalData and again from
                    // LoadData's finally; the Visible check makes the second one do nothing to the
                    // splash.
                    case "HIDE_LOADING":
                        this.bEnableEvents = true;
                        if (this.Splash.Visible)
                        {
                            this.Splash.Visible = false;
                        }
                        break;
                    case "ERROR":
                        // Re-enables events as well, although a HIDE_LOADING always follows from
                        // the loaders' finally blocks.
                        this.bEnableEvents = true;
                        System.Windows.Forms.MessageBox.Show(e.Response.MssgError, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        break;
                    case "LOAD_DATA":
                        SolicitudesGridControl.DataSource = e.Response.TableValue;
                        // Both views group on one column and sort by project name, so groups are
                        // expanded after each rebind to keep every row visible.
                        SolicitudesGridView.ExpandAllGroups();
                        break;
                    case "LOAD_DATA_HISTORICAL":
                        HistoricalGridControl.DataSource = e.Response.TableValue;
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("GralCallback: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }

        }
        /// <summary>
        /// 02072021 Valida si el servicio esta corriendo a través del proceso para mostrar una indicación al usuario
        /// </summary>
        private void VeirficarAuditaNetService()
        {

            // Any running process with that name, in any session, counts as running; the image
            // index picks one of two entries of the small image collection.
            if (Process.GetProcessesByName("AuditaNetService").Length != 0) {
                barButtonItemService.ImageIndex = 5;
                DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
                superToolTip1.Items.AddTitle("AuditaNet Service");
                superToolTip1.Items.Add("El servicio esta ejecutandose");
                superToolTip1.Items.AddSeparator();
                superToolTip1.Items.AddTitle("RalleNia");
                barButtonItemService.SuperTip = superToolTip1;
            } else {
                barButtonItemService.ImageIndex = 6;
                DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
                superToolTip1.Items.AddTitle("AuditaNet Service");
                superToolTip1.Items.Add("El servicio no se esta ejecutando");
                superToolTip1.Items.AddSeparator();
                superToolTip1.Items.AddTitle("RalleNia");
                barButtonItemService.SuperTip = superToolTip1;
            }

        }
        /// <summary>
        /// Llena el grid
        /// </summary>
        private void LoadData()
        {
            try
            {
                // Fired first so the splash is up and ribbon clicks are blocked before the query
                // starts.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Cargando solicitudes..."
                });
                DataTable dtData = null;
                // Multi-company mode filters by the initials of the current user; otherwise the
                // unfiltered query is used.
                if (!Global.Funciones.EsMultiEmpresa())
                {
                    dtData = SolicitudesBAL.GetSolicitudes();
                }
                else
                {
                    dtData = SolicitudesBAL.GetSolicitudesCorp(GLOBAL.gUsuario.Iniciales);
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "LOAD_DATA",
                    TableValue = dtData
                });

                // Runs on the same thread after the active list is sent, so the history loads only
                // when the first query succeeded; if GetSolicitudes throws, the catch reports it
                // and the history grid keeps its old data.
                LoadHistoricalData();
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "LoadData: " + ex.Message });
            }
            finally
            {
                // Sent after any error as well, so the splash closes and events come back even
                // when a query fails.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDE_LOADING" });
            }
        }

        /// <summary>
        /// Llena el grid de historial
        /// </summary>
        public void LoadHistoricalData()
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Cargando historial..."
                });
                DataTable dtData = null;
                if (!Global.Funciones.EsMultiEmpresa())
                {
                    // Same single versus multi-company split as in LoadData, with the history
                    // queries instead.
                    dtData = SolicitudesBAL.GetHistorial();
                }
                else
                {
                    dtData = SolicitudesBAL.GetHistorialCorp(GLOBAL.gUsuario.Iniciales);
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "LOAD_DATA_HISTORICAL",
                    TableValue = dtData
                });
            }
            catch (Exception ex)
            {
                // Errors here are caught locally, so a failing history query does not stop
                // LoadData from finishing.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "LoadHistoricalData: " + ex.Message });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDE_LOADING" });
            }

        }

        #endregion

    }
}
