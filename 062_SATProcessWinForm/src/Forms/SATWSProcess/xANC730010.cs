/*
 * Shows one SAT request's details and its control history in a read-only form, and lets the user
 * reset the request so it can be processed again. On load the form builds its business objects
 * from the project's connection string and the central system connection string. It then reads the
 * request by idSolicitud and fills the text boxes and the history grid. The retry path reads the
 * request, its local and central user-request records and the last central control record, then
 * writes new statuses back and refreshes the display whether or not the writes succeed. Callers
 * must set IdProject and idSolicitud before the form loads, because Load reads both.
 */
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.WinForms;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.EntityObjects.Enums;
using System;
using System.Data;
using System.Windows.Forms;
using Status = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status;

namespace SATProcessWinForm.Forms.SATWSProcess
{
    /// <summary>
    /// Form that allows to display information on the current solicitude
    /// </summary>
    public partial class xANC730010 : eBookGeneralRibbonForm
    {
        #region Business layer class objects
        /// <summary>
        /// Global business object to call the functions within the business layer
        /// </summary>
        CLS_verificacionsolicitudesBAL verificacionsolicitudesBAL;
        /// <summary>
        /// Global business object to call the functions within the business layer
        /// </summary>
        CLS_Solicitud_BAL solicitudbal;
        /// <summary>
        /// Business Object to call methods in the AuditaNET.Core business layer
        /// </summary>
        CLS_SolicitudUsuario_BAL CentralUserRequestBAL;
        /// <summary>
        /// Business Object to call methods in the AuditaNET.Core business layer
        /// </summary>
        CLS_SolicitudUsuario_BAL LocalUserRequestBAL;
        /// <summary>
        /// Business Object to call methods in the AuditaNET.Core business layer
        /// </summary>
        CLS_controlsolicitudBAL CentralRequestControlBAL;
        #endregion

        #region
        /// <summary>
        /// Filled by InicializarInstancias only when IdProject is positive; otherwise it stays
        /// empty and the business objects are built without it.
        /// </summary>
        string ConnectionString = string.Empty;
        #endregion
        /// <summary>
        /// Id of the current solicitude
        /// </summary>
        public string idSolicitud { get; set; }
        /// <summary>
        /// Current status of the solicitude
        /// </summary>
        public string estatus { get; set; }

        /// <summary>
        /// Id of the current project
        /// </summary>
        public int IdProject { get; set; }
        /// <summary>
        /// Constructor of the class where all the components are initialise
        /// </summary>
        public xANC730010()
        {
            // InitializeComponent assigns Name ("xANC730010"), so it has to run before the caption
            // copy below for the status bar to show that name.
            InitializeComponent();
            //Name of the current form
            FormNameBarStaticItem.Caption = this.Name;
        }
        /// <summary>
        /// Event where all the process will be initialise before the user can interact with the form
        /// </summary>
        /// <param name="sender">reference object which invokes method</param>
        /// <param name="e">contains event parameters</param>
        private void xANC700011cs_Load(object sender, EventArgs e)
        {
            // The three steps run in order. InicializarInstancias creates solicitudbal, which
            // GetAndSetRequestInfo needs. InitUserRequestObjects creates the user-request and
            // control objects that only the retry path uses. A failure in any step skips the steps
            // after it.
            try
            {
                InicializarInstancias();
                InitUserRequestObjects();
                GetAndSetRequestInfo();
            }
            catch (Exception ex)
            {
                // Load errors are shown but do not close the form, so it stays open with whatever
                // fields were filled before the failure. Messages from inner methods arrive
                // prefixed, e.g. "xANC700011cs_Load: InicializarInstancias: No se ha logrado
                // generar la cadena de conexion".
                MessageBox.Show("xANC700011cs_Load: " + ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        /// <summary>
        /// Event used to display confirmation to call function to perform action
        /// </summary>
        /// <param name="sender">reference object which invokes method</param>
        /// <param name="e">contains event parameters</param>
        private void barButtonAcciones_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // The button's caption is both the prompt text and, below, the action name passed
                // to the business layer; answering No returns with nothing executed.
                if (MessageBox.Show("Desea realizar la accion de " + barButtonAcciones.Caption, "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                    return;

                string AccionAplicar = barButtonAcciones.Caption;
                // Execute returning 1 counts as success, and any other value is reported as not
                // completed. Both outcomes close the form, while an exception leaves it open
                // behind an error box.
                if (verificacionsolicitudesBAL.Execute(AccionAplicar) == 1)
                {
                    MessageBox.Show("Se ha realizado la accion correctamente", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                }
                else
                {
                    MessageBox.Show("La accion no ha sido completada", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("barButtonAcciones_ItemClick: " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        /// <summary>
        /// Event allows to retry the request from its last control status
        /// </summary>
        /// <param name="sender">reference object which invokes method</param>
        /// <param name="e">contains event parameters</param>
        private void ReintentButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                ReintentRequest();
            }
            catch (Exception ex)
            {
                // Exceptions from the retry are shown in a message box here. The display has
                // already been refreshed by ReintentRequest's finally block.
                MessageBox.Show("ReintentButtonItem_ItemClick: " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #region Auxiliar methods
        /// <summary>
        /// Method to initialize class objects
        /// </summary>
        private void InicializarInstancias()
        {
            try
            {
                // A positive IdProject selects the project's own connection string; zero or a
                // negative value falls through to the constructors in the else branch.
                if (IdProject > 0)
                {
                    SATProcessCore.EntityObjects.Permissions.Project currentProjectInfo = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetProjectById(IdProject, "");
                    //get connection string for the business layer classes;
                    ConnectionString = currentProjectInfo.EbookConnectionString;
                    if (string.IsNullOrWhiteSpace(ConnectionString))
                    {
                        // An empty or whitespace connection string is rejected before any business
                        // object is created, so neither business field is assigned on this path.
                        throw new Exception("No se ha logrado generar la cadena de conexion");
                    }
                    //business object initialized to call methods
                    verificacionsolicitudesBAL = new CLS_verificacionsolicitudesBAL(ConnectionString);
                    solicitudbal = new CLS_Solicitud_BAL(ConnectionString);
                }
                else
                {
                    verificacionsolicitudesBAL = new CLS_verificacionsolicitudesBAL();
                    solicitudbal = new CLS_Solicitud_BAL("");
                }

            }
            catch (Exception ex)
            {
                // Wrapping puts the method name before the message; the inner exception is not
                // attached, so only the message text reaches the Load handler.
                throw new Exception("InicializarInstancias: " + ex.Message);
            }

        }
        /// <summary>
        /// This method allows to set data on the controls
        /// </summary>
        private void GetAndSetRequestInfo()
        {
            try
            {
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo solicitudinfo = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo();
                // If no request matches idSolicitud, the method returns quietly and leaves the
                // controls and grid as they were, including values from an earlier call.
                solicitudinfo = solicitudbal.GetByIdGenerico(idSolicitud);
                if (solicitudinfo == null)
                {
                    return;
                }

                textEditIdSolicitud.Text = solicitudinfo.IdSolicitud;
                // The presence of an issuer RFC decides the label: any non-empty RFCEmisor shows
                // "Emitidos", and null or empty shows "Recibidos".
                textEditFactura.Text = !string.IsNullOrEmpty(solicitudinfo.RFCEmisor) ? "Emitidos" : "Recibidos";
                textEditFechaInicial.Text = solicitudinfo.FechaInicial.ToString();
                textEditFechaFinal.Text = solicitudinfo.FechaFinal.ToString();
                // Cast to int so ConvertToEstatusCorrespondientes can match it. For example,
                // Status.Finalizado becomes "(Finalizado)", and a status with no case leaves the
                // box empty.
                textEditEstatus.Text = ConvertToEstatusCorrespondientes((int)solicitudinfo.EstatusAuditaNET);
                textEditCodigo.Text = solicitudinfo.CodEstatus;
                textEditTipoSolicitud.Text = solicitudinfo.TipoSolicitud;
                memoEditResultado.Text = solicitudinfo.Mensaje;
                // The public estatus property receives the displayed text with its parentheses,
                // such as "(Finalizado)", not the enum name.
                estatus = textEditEstatus.Text;
                // The grid binds the history table by column name: Fecha, Resultado, Estatus,
                // Intentos, Mensaje and Accion match the grid columns' FieldName values. Accion
                // has no visible index, so that column stays hidden.
                DataTable dt = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_controlsolicitudBAL("").GetHistoryControlByIdSolicitud(solicitudinfo.IdSolicitud);
                //We check that a control has been created to display in case of not have any, the current user request status could be created
                if (dt.Rows.Count == 0 && solicitudinfo.EstatusAuditaNET == Status.Finalizado)
                {
                    // Only a finished request with no history gets this single synthetic row. The
                    // returned table must already define all six columns, because assigning to an
                    // unknown column name throws. The row holds Fecha = FechaSolicitud, Estatus
                    // "Finalizado", Accion "Dividir" and Intentos 1.
                    DataRow dr = dt.NewRow();
                    dr["Fecha"] = solicitudinfo.FechaSolicitud;
                    dr["Resultado"] = solicitudinfo.CodEstatus;
                    dr["Estatus"] = solicitudinfo.EstatusAuditaNET.ToString();
                    dr["Accion"] = Acciones.Dividir.ToString();
                    dr["Intentos"] = 1;
                    dr["Mensaje"] = "La solicitud se completo correctamente";
                    dt.Rows.Add(dr);
                }
                // Rebinding replaces the previous table, so each refresh after a retry shows the
                // newly read history.
                ControlGridControl.DataSource = dt;
            }
            catch (Exception)
            {

                throw;
            }


        }

        private void InitUserRequestObjects()
        {
            try
            {
                // Unlike InicializarInstancias, this looks up the project even when IdProject is
                // not positive, and it requires a non-empty connection string either way.
                string connectionString = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetProjectById(IdProject, "").EbookConnectionString;
                if (string.IsNullOrWhiteSpace(connectionString))
                {
                    throw new Exception("No se logro obtener la cadena de conexion del proyecto");
                }
                // The central connection comes from global configuration rather than from the
                // project. The two user-request objects share one class and differ only in the
                // connection string they are given.
                string CentralConnectionstring = CONFIG.SystemConnectionString;
                if (string.IsNullOrWhiteSpace(CentralConnectionstring))
                {
                    throw new Exception("No se logro obtener la cadena de conexion del proyecto central");
                }
                CentralUserRequestBAL = new CLS_SolicitudUsuario_BAL(CentralConnectionstring);
                LocalUserRequestBAL = new CLS_SolicitudUsuario_BAL(connectionString);
                // Control records are read only through the central connection; no local control
                // object is created here.
                CentralRequestControlBAL = new CLS_controlsolicitudBAL(CentralConnectionstring);
            }
            catch (Exception)
            {

                throw;
            }
        }

        private void ReintentRequest()
        {
            try
            {
                //1.- Get current solicitud info
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo solicitudInfo = solicitudbal.GetByIdGenerico(idSolicitud);
                // Each lookup that returns null aborts the retry with an exception before any
                // record is changed, so a missing local, central or control record leaves all
                // stored statuses as they were.
                if (solicitudInfo == null)
                {
                    throw new Exception("No se encontro ninguna solicitud SAT");
                }
                //2.- Get associated solicitud usuario
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info LocalSolicitudUsuarioInfo = LocalUserRequestBAL.getSolicitudUsuarioInfobyId(solicitudInfo.IdSolicitudUsuario);
                if (LocalSolicitudUsuarioInfo == null)
                {
                    throw new Exception("No se encontro registro de la solicitud de usuario especificada");
                }
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info CentralSolicitudUsuarioInfo = CentralUserRequestBAL.getSolicitudUsuarioInfobyId(solicitudInfo.IdSolicitudUsuario);
                if (CentralSolicitudUsuarioInfo == null)
                {
                    throw new Exception("No se encontro registro de la solicitud de usuario especificada");
                }
                //3.- Get the last solicitud control info
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo controlInfo = CentralRequestControlBAL.GetLastControlSolicitudInfo(solicitudInfo.IdSolicitudUsuario, solicitudInfo.IdSolicitud);
                if (controlInfo == null)
                {
                    throw new Exception("No se encontro el ultimo registro de control de la solicitud SAT especificada");
                }

                //4.- Change the Solicitud de usuario status to Nothing for allowing to be requested by monitor
                CentralSolicitudUsuarioInfo.EstatusSolicitud = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud.Nada;
                // Both user-request copies are reset to Nada, central first and then local, before
                // the SAT request's status changes. The saves are separate calls, and nothing here
                // rolls back an earlier save if a later one throws.
                CentralUserRequestBAL.Save(CentralSolicitudUsuarioInfo);

                LocalSolicitudUsuarioInfo.EstatusSolicitud = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud.Nada;
                LocalUserRequestBAL.Save(LocalSolicitudUsuarioInfo);
                //5.- Update the Solicitud SAT AuditaNET status with the last control status
                solicitudInfo.EstatusAuditaNET = controlInfo.EstatusA;
                solicitudbal.Save(solicitudInfo);
                return;

            }
            catch (Exception)
            {
                // Rethrowing lets ReintentButtonItem_ItemClick report the error after the finally
                // block has refreshed the display. If that refresh itself throws, its exception
                // replaces the original one.
                throw;
            }
            finally
            {
                //Finally update the display
                GetAndSetRequestInfo();
            }
        }

        public string ConvertToEstatusCorrespondientes(int numberstatus)
        {
            // Starts empty, so any value without a matching case, including a number outside the
            // enum, returns "" instead of failing.
            string descripcion = string.Empty;
            try
            {
                switch (numberstatus)
                {
                    case (int)Status.Nueva:
                        descripcion = "(Nueva)";
                        break;
                    case (int)Status.Aceptada:
                        descripcion = "(Aceptada)";
                        break;
                    case (int)Status.EnProceso:
                        descripcion = "(En proceso)";
                        break;
                    case (int)Status.Terminada:
                        descripcion = "(Terminada)";
                        break;
                    case (int)Status.Error:
                        descripcion = "(Error)";
                        break;
                    case (int)Status.Rechazada:
                        descripcion = "(Rechazada)";
                        break;
                    case (int)Status.Vencida:
                        descripcion = "(Vencida)";
                        break;
                    case (int)Status.Descargando:
                        descripcion = "(Descargando)";
                        break;
                    case (int)Status.Extrayendo:
                        descripcion = "(Extrayendo)";
                        break;
                    case (int)Status.Importando:
                        descripcion = "(Importando)";
                        break;
                    case (int)Status.EsperaDescarga:
                        descripcion = "(Espera Descarga)";
                        break;
                    case (int)Status.Importada:
                        descripcion = "(Importada)";
                        break;
                    case (int)Status.DescargaFallida:
                        descripcion = "(Descarga Fallida)";
                        break;
                    case (int)Status.ExtraccionFallida:
                        descripcion = "(Extraccion Fallida)";
                        break;
                    case (int)Status.ImportacionFallida:
                        descripcion = "(Importacion Fallida)";
                        break;
                    case (int)Status.Recuperacion:
                        descripcion = "(Recuperacion)";
                        break;
                    case (int)Status.Recuperando:
                        descripcion = "(Recuperando)";
                        break;
                    case (int)Status.EsperaRecuperacion:
                        descripcion = "(Espera Recuperacion)";
                        break;
                    case (int)Status.RecuperacionFallida:
                        descripcion = "(Recuperacion Fallida)";
                        break;
                    case (int)Status.Descargada:
                        descripcion = "(Descargada)";
                        break;
                    case (int)Status.NoRespondida:
                        descripcion = "(No respondida)";
                        break;
                    case (int)Status.Detenido:
                        descripcion = "(Detenido)";
                        break;
                    case (int)Status.NoLogrado:
                        descripcion = "(No Logrado)";
                        break;
                    case (int)Status.Dividida:
                        // Dividida is shown with a new-request label instead of its own name, in
                        // line with ConvertToAccionCorrespondiente mapping "Dividir" to "Solicitud
                        // Nueva".
                        descripcion = "(Solictud Nueva)";
                        break;
                    case (int)Status.Desconocido:
                        descripcion = "(Desconocido)";
                        break;
                    case (int)Status.EnColaDescarga:
                        descripcion = "(En cola)";
                        break;
                    case (int)Status.PorDescargar:
                        descripcion = "(Por Descargar)";
                        break;
                    case (int)Status.Extraido:
                        descripcion = "(Extraido)";
                        break;
                    case (int)Status.Finalizado:
                        descripcion = "(Finalizado)";
                        break;
                    case (int)Status.PorExtraer:
                        descripcion = "(PorExtraer)";
                        break;
                    case (int)Status.PorImportar:
                        descripcion = "(PorImportar)";
                        break;
                    case (int)Status.DetenidoPorEntorno:
                        descripcion = "(Detenido Por Entorno)";
                        break;
                    case (int)Status.DetenidoPorSAT:
                        descripcion = "(Detenido Por SAT)";
                        break;
                    case (int)Status.ExtraccionDetenidaPorEntorno:
                        descripcion = "(Extraccion Detenido)";
                        break;
                    case (int)Status.PaqueteIcompleto:
                        descripcion = "(Paquete Incompleto)";
                        break;
                    case (int)Status.ImportacionDetenidaPorEntorno:
                        descripcion = "(Importacion Detenida)";
                        break;
                    case (int)Status.aFinalizar:
                        descripcion = "(Finalizando)";
                        break;
                };
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ConvertToEstatusCorrespondiente: {0}", ex.Message));
            }
            return descripcion;
        }

        public string ConvertToAccionCorrespondiente(string accion)
        {
            try
            {
                // Matching is exact and case-sensitive on the action's enum-style name. For
                // example, "Dividir" returns "Solicitud Nueva", and "dividir" returns "".
                switch (accion)
                {
                    case "ReintentarDescarga":
                        return "Reintentar Descarga";
                    case "ReintentarExtraccion":
                        return "Reintentar Extraccion";
                    case "ReintentarImportacion":
                        return "Reintentar Importacion";
                    case "Dividir":
                        return "Solicitud Nueva";
                    case "Reintentar":
                        return "Reintentar el envio de la solicitud";
                    // A null argument also lands here, because a switch on a null string matches
                    // no constant case.
                    default:
                        return "";
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("ConverToAccionCorrespondiente: " + ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return "";
            }

        }
        #endregion

    }
}
