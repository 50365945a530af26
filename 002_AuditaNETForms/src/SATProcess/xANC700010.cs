/*
 * Logs into SAT and then searches for and downloads electronic accounting files through an
 * embedded web browser that the login dialog hands back. Load runs Login first, then creates the
 * callback and splash, fills the criteria combos and, for automatic runs, presets the month or
 * year. Clicking Iniciar validates the form and copies the criteria into static fields of
 * CLS_SATContabilidadElectronica. It then calls SearchData to fill dtResult and DownloadFiles to
 * pass dtResult and a cookie to a worker thread. The worker reports through CallBack, and its
 * handler updates counters, progress and splash; ERROR and FINISHED reset bEnableEvents and
 * re-enable the criteria.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Threading;
using System.Windows.Forms;

// Librerias del Sitema
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using AuditaNET.Classes;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using DevExpress.XtraEditors;
using static AuditaNET.Classes.CLS_SATContabilidadElectronica;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace AuditaNET.Forms.SATProcess
{
    public partial class xANC700010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region "Campos"
        // Navegador para SAT
        private WebBrowser SATWebBrowser;
        /// <summary>
        /// Set to true in Load whenever NumMesAtras or NumYearAtras is positive. When true, login
        /// runs as a tiny dialog with eFirma set, errors close the form without a message box, and
        /// FINISHED closes the form silently.
        /// </summary>
        public bool IsAuto { get; set; } // Controla si se ejecuta de forma automática el programa
        /// <summary>
        /// When positive, Load selects a month range that starts this many months before the
        /// current month and ends at the current month, within the current year.
        /// </summary>
        public int NumMesAtras { get; set; }
        /// <summary>
        /// When positive, Load sets the year combo to the current year minus this value; the month
        /// combos keep whatever else Load set.
        /// </summary>
        public int NumYearAtras { get; set; }
        /// <summary>
        /// Carries worker-thread responses to CallBack_GralCallBack; it is created in Load after
        /// Login, so a failed login leaves it null.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        private CTRL_LoadingSplash LoadingSplash;
        private CLS_SATContabilidadElectronica SATContabilidadElectronicaBAL;
        /// <summary>
        /// Result rows of the last search. SearchData sets it, and sets it to null when the search
        /// fails; DownloadFiles and its worker thread read it afterwards.
        /// </summary>
        private DataTable dtResult;
        #endregion

        #region "Constructores/Destructores/Cargar/Activar/Desactivar
        public xANC700010()
        {
            InitializeComponent();
        }

        private void xANC700010_Load(object sender, EventArgs e)
        {
            try
            {
                #region "Login"
                //Funcion para Logearse en Satws
                if (this.NumMesAtras > 0 || this.NumYearAtras > 0) IsAuto = true;
                // Runs before the rest of Load because it supplies SATWebBrowser, which Load uses
                // at the end. If it throws, the catch below shows the message and the remaining
                // setup is skipped.
                Login();
                #endregion

                #region "Configuracion Programa"
                FormNameBarStaticItem.Caption = Name; // Nombre de la clase
                // Responses raised through CallBack, from both the worker thread and this form,
                // are handled by CallBack_GralCallBack.
                CallBack = new CLS_BackgroundCallBack();
                CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack);
                LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Background, DevExpress.Utils.HorzAlignment.Default);
                CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
                CLS_CompaniaInfo compania = companiaBAL.GetCompaniaInfo();
                EmpresaLabelControl.Text = string.Format("Datos de la Empresa: {0} - {1}", compania.Rfc, compania.RazonSocial);

                #endregion

                #region "Llenar Criterios"
                // Llenar los campos de criterios
                string[] Meses = {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio",
                "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre","Diciembre" };
                // Both month combos share one list, so SelectedIndex 0 to 11 maps to month numbers
                // 1 to 12 when the click handler adds 1.
                MesInicialComboBoxEdit.Properties.Items.AddRange(Meses);
                MesFinalComboBoxEdit.Properties.Items.AddRange(Meses);
                MesInicialComboBoxEdit.SelectedIndex = 0; // Enero
                MesFinalComboBoxEdit.SelectedIndex = 0; // Enero

                // Lists years from 2014 through the current year inclusive; the current year is
                // preselected on the next line.
                for (int anio = 2014; anio <= DateTime.Now.Year; anio++)
                {
                    AnioComboBoxEdit.Properties.Items.Add(anio);
                }
                AnioComboBoxEdit.EditValue = DateTime.Now.Year;

                string[] Motivo = { "Todos", "AF - Acto de Fiscalización", "DE - Devolución", "CO - Compensación",
                 "FC - Fiscalización Compulsa", "Envío Mensual"};
                string[] Estatus = { "Todos", "Recibido", "Aceptado", "Rechazado" };
                string[] TipoArchivos = { "Todos", "CT -Catálogos de Cuentas", "B - Balanzas de Comprobación","PL -Pólizas del Periodo",
                "XF - Auxiliares de Folios", "XC - Auxiliares de Cuentas"};
                string[] TipoEnvio = { "Todos", "N - Normal", "C - Complementaria" };
                MotivoComboBoxEdit.Properties.Items.AddRange(Motivo);
                EstatusComboBoxEdit.Properties.Items.AddRange(Estatus);
                TipoEnvioComboBoxEdit.Properties.Items.AddRange(TipoEnvio);
                TipoArchivoscheckedComboBoxEdit.Properties.Items.AddRange(TipoArchivos);
                MotivoComboBoxEdit.SelectedIndex = 0; // Todos
                EstatusComboBoxEdit.SelectedIndex = 0; // Todos
                TipoEnvioComboBoxEdit.SelectedIndex = 0; // Todos
                TipoArchivoscheckedComboBoxEdit.Select(0, 1);
                TipoArchivoscheckedComboBoxEdit.EditValue = "Todos";

                // Configurar barra de progreso
                StepsProgressBarControl.Properties.ShowTitle = true;
                StepsProgressBarControl.Properties.Minimum = 0;
                StepsProgressBarControl.Properties.Maximum = 100;

                #endregion

                #region "Ejecutar solo un mes"
                if (this.NumMesAtras > 0)
                {
                    IsAuto = true;
                    this.AnioComboBoxEdit.EditValue = DateTime.Now.Year;
                    // Example: with NumMesAtras = 2 in March, AddMonths(-2) gives January, so the
                    // initial index is 0 and the final index is 2.
                    this.MesInicialComboBoxEdit.SelectedIndex = DateTime.Now.AddMonths(this.NumMesAtras * -1).Month - 1;
                    this.MesFinalComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
                }
                #endregion

                #region "Ejecutar solo un año"
                if (this.NumYearAtras > 0)
                {
                    IsAuto = true;
                    this.AnioComboBoxEdit.EditValue = DateTime.Now.AddYears(this.NumYearAtras * -1).Year;
                }
                #endregion


                // Se agrega evento para saber cuando la página web termina de cargar
                SATWebBrowser.DocumentCompleted += SATWebBrowser_DocumentCompleted;

            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("xANC700010_Load: {0}", ex.Message));
            }
        }

        /// <summary>
        /// The Iniciar ribbon button. It copies the criteria, searches, and then starts the
        /// download. Each step reports errors either by throwing into the catch below or by firing
        /// an ERROR callback.
        /// </summary>
        private void SearchBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // This flag blocks a second click while a run is in progress. It is cleared by
                // the ERROR and FINISHED callbacks, or here when the run stops before reaching
                // them.
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    if (IsValidForm())
                    {
                        //Metodo para limpiar cajas de texto
                        EncontradosLabel.Text = string.Format("Encontrados: {0}", 0);
                        Descargadoslabel.Text = string.Format("Descargados: {0}", 0);
                        Importadoslabel.Text = string.Format("Importados: {0}", 0);
                        //Ventana de "Cargando... Por favor espere un momento"
                        LoadingSplash.Show("Por favor, espere un momento...", "Realizando busqueda");
                        //Definir criterios de busqueda
                        CLS_SATContabilidadElectronica.TipoBusqueda = Convert.ToInt32(TipoRadioGroup.EditValue);
                        // The folio and the period criteria are both copied whatever TipoBusqueda
                        // is; TipoBusqueda comes from the radio value, "1" Criterio or "0" Folio.
                        CLS_SATContabilidadElectronica.NoFolio = (NoFolioTextEdit.Text);
                        CLS_SATContabilidadElectronica.Anio = Convert.ToInt32(AnioComboBoxEdit.EditValue);
                        // Converts the zero-based combo index to a month number; for example,
                        // "Marzo" at index 2 is sent as 3.
                        CLS_SATContabilidadElectronica.MesInicial = (MesInicialComboBoxEdit.SelectedIndex + 1);
                        CLS_SATContabilidadElectronica.MesFinal = (MesFinalComboBoxEdit.SelectedIndex + 1);
                        CLS_SATContabilidadElectronica.Motivo = MotivoComboBoxEdit.SelectedIndex;
                        // Text of the checked combo, which holds the captions of the checked items
                        // rather than indexes.
                        CLS_SATContabilidadElectronica.TipoArchivos = (TipoArchivoscheckedComboBoxEdit.Text);
                        CLS_SATContabilidadElectronica.Estatus = (EstatusComboBoxEdit.SelectedIndex);
                        CLS_SATContabilidadElectronica.TipoEnvio = 0;
                        PanelProcessLayoutControlGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
                        ProgramMessageBarStaticItem.Caption = "Realizando busqueda...";
                        SearchData();
                        // A null result means SearchData failed and has already fired ERROR, which
                        // resets bEnableEvents, so the download is skipped.
                        if (dtResult == null) return;
                        ProgramMessageBarStaticItem.Caption = "Descargando archivos...";
                        LoadingSplash.Show("Por favor, espere un momento...", "Realizando descarga");
                        DownloadFiles();
                    }
                    else
                    {
                        bEnableEvents = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Releases the click guard and hides the splash so that another run can be started
                // after an exception thrown here.
                bEnableEvents = true;
                // Esconder ventana
                if (LoadingSplash.Visible)
                    LoadingSplash.Hide();

                MessageBox.Show(string.Format("{0}", ex.Message));
            }
        }
        #endregion

        #region "Métodos"
        private void TipoArchivoComboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Runs on every navigation completion of the login browser. It throws when the landed URL
        /// contains "Error" and otherwise pauses and pumps messages.
        /// </summary>
        private void SATWebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                Console.WriteLine(SATWebBrowser.Url.ToString()); // Obtener url de la página web
                // Skips events fired before a document exists.
                if (SATWebBrowser.Document == null)
                    return;

                // Verificar que haya terminado de cargar la página
                if (SATWebBrowser.ReadyState != WebBrowserReadyState.Complete ||
                    e.Url.AbsolutePath != (sender as WebBrowser).Url.AbsolutePath)
                    return;

                if (SATWebBrowser.Url.ToString().Contains("Error"))
                {
                    throw new Exception("La sesión con el SAT expiró, el SAT no respondió.");
                }
                else
                {
                    // Esperar a que cargue la página
                    Thread.Sleep(1000);
                    // Processes pending window messages during the one-second pause so the UI
                    // keeps painting.
                    Application.DoEvents();
                }
            }
            catch (Exception ex)
            {
                // The exception leaves this event handler, so it reaches whatever code is pumping
                // messages at that moment.
                throw new Exception(string.Format("SATWebBrowser_DocumentCompleted: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Valida que los campos estén llenos o seleccionados
        /// </summary>
        /// <returns></returns>
        public bool IsValidForm()
        {
            // Only folio searches are checked: the folio must be non-blank. Criterio searches are
            // always valid. Failure shows an information box and returns false instead of
            // throwing.
            try
            {
                // Revisar que no haya información vacia
                if (Convert.ToInt32(TipoRadioGroup.EditValue) == (Convert.ToInt32(SATType.NoFolio)))
                {
                    if (string.IsNullOrWhiteSpace(Convert.ToString(NoFolioTextEdit.EditValue)))
                    {
                        throw new Exception("El número de folio es obligatorio");
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return false;
            }
        }

        /// <summary>
        /// Hace la búsqueda con los criterios
        /// </summary>
        public void SearchData()
        {
            // On success dtResult holds the rows found and the progress bar is advanced by 100,
            // its maximum. On failure the criteria are re-enabled, dtResult is set to null and an
            // ERROR response is fired.
            try
            {
                // Inhabilitar busqueda
                CriterioGroupControl.Enabled = false;
                //Metodo para limpiar la tabla de resultados de busqueda
                dtResult = CLS_SATContabilidadElectronica.FormatTable();
                //Enviar a realizar busqueda al SAT
                CLS_SATContabilidadElectronica.Search(SATWebBrowser, dtResult);
                //Asignar a la barra de encontrados del programa el numero de filas de resultado busqueda
                if(dtResult != null) EncontradosLabel.Text = string.Format("Encontrados: {0}", dtResult.Rows.Count);
                //Mandar detener la ventana
                CLS_SATContabilidadElectronica.EndWait();
                
                // Maximum was set to 100 in Load, so this advances the bar by its full range after
                // the search.
                StepsProgressBarControl.Increment(100);
                if (dtResult != null) EncontradosLabel.Text = string.Format("Encontrados: {0}", dtResult.Rows.Count);
            }
            catch (Exception ex)
            {
                // Habilitar busqueda
                CriterioGroupControl.Enabled = true;
                StepsProgressBarControl.Increment(0);
                dtResult = null;
                // The ERROR handler hides the splash, resets bEnableEvents and either closes the
                // form or shows the message, depending on IsAuto.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = ex.Message });
            }
        }

        /// <summary>
        /// Método para descargar los archivos
        /// </summary>
        public void DownloadFiles()
        {
            // Read from the browser's current document URL before the thread starts, so the worker
            // uses the session as it stood after the search.
            string cookie;
            try
            {
                //Metodo para obtener el cookie
                cookie = XMLSATHandler.getCookie(this.SATWebBrowser.Document.Url.ToString());
                //Si los resultados son igual a 0 mostrar mensaje de finalizado
                if (dtResult != null && dtResult.Rows.Count <= 0)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", MssgGral = "No se encontraron resultados" });
                }
                else
                {
                    //Inicializar barra de carga
                    LoadingSplash.Show("Por favor, espere un momento...", "Importando archivos");
                    //Variable hilo que hace los llamado a funciones
                    CallBack.RunMethod(new Thread(delegate ()
                    {
                        //Metodo de donde se descargan e importan los archivos
                        CLS_SATContabilidadElectronica.DownloadFiles(CallBack, dtResult, cookie);

                    }));

                }

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DownloadFiles: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Metodo para ingresar al SAT en la seccion de Contabilidad Electronica
        /// </summary>
        public void Login()
        {
            // Shows the login dialog up to three times. Closing it by the user exits the
            // application; success keeps the dialog's hidden browser for all later SAT requests.
            try
            {
                // Iniciar espera
                CLS_SATContabilidadElectronica.StartWait();
                int Intentos = 0;

                while (true)
                {
                    try
                    {
                        // A new dialog is created for each attempt because a failed one is
                        // disposed below.
                        xANC690010 Login = new xANC690010();
                        // Modo automático
                        if (IsAuto)
                        {
                            Login.Size = new System.Drawing.Size(20, 20);
                            Login.eFirma = IsAuto;
                        }

                        Login.ShowDialog();

                        // Example: two failed attempts raise Intentos to 2, and a successful third
                        // attempt breaks out before the count check is reached.
                        if (!Login.LoginComplete)
                        {
                            if (Login.isClosedByUser)
                            {
                                Login.Dispose();
                                // Breaking after Exit lets EndWait below run before the
                                // application shuts down.
                                Application.Exit();
                                break;
                            }
                            else
                            {
                                // Guardar intentos
                                Intentos = Intentos + 1;
                                Login.Dispose();
                            }
                        }
                        else
                        {
                            CLS_SATContabilidadElectronica.LoginComplete = true;
                            SATWebBrowser = Login.HideSATWebBrowser;
                            break;
                        }

                        if (Intentos == 3)
                        {
                            throw new Exception("No se pudo iniciar sesión en SAT");
                        }
                    }
                    catch
                    {
                        // Exceptions before the third failed attempt are swallowed and the loop
                        // retries. From the third on they are rethrown, and the outer catch
                        // prefixes them with "Login: ".
                        if (Intentos >= 3) throw;
                    }
                }

                CLS_SATContabilidadElectronica.EndWait();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Login: {0}", ex.Message));
            }
        }
        #endregion

        #region "Eventos CallBack"
        /// <summary>
        /// Handles responses by their StepCustom text; any other value does nothing. PROGRESS picks
        /// which counter to update from the shared Process_tep value. ERROR and FINISHED are the
        /// only steps that reset bEnableEvents and re-enable the criteria.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "BEGIN":
                        bEnableEvents = false;
                        LoadingSplash.Show();
                        break;
                    case "SHOWSPLASH":
                        LoadingSplash.SetCaption(e.Response.MssgGral);
                        LoadingSplash.SetDescription(e.Response.MssgDet);
                        break;
                    case "MESSAGE":
                        ProgramMessageBarStaticItem.Caption = e.Response.MssgGral;
                        break;
                    case "PROGRESS":
                        if (CLS_SATContabilidadElectronica.Process_tep == ProcessStep.Download)
                        {
                            // DoubleValue carries the running count for the step currently
                            // recorded in Process_tep.
                            Descargadoslabel.Text = string.Format("Descargados: {0}", e.Response.DoubleValue);
                        }
                        if (CLS_SATContabilidadElectronica.Process_tep == ProcessStep.Import)
                        {
                            Importadoslabel.Text = string.Format("Importados: {0}", e.Response.DoubleValue);
                        }
                        LoadingSplash.Show("Por favor, espere un momento...", e.Response.MssgGral);
                        StepsProgressBarControl.Text = e.Response.MssgGral;
                        // Advances the bar by IntValue relative to its current position rather
                        // than setting an absolute value.
                        StepsProgressBarControl.Increment(e.Response.IntValue);
                        StepsProgressBarControl.Properties.ShowTitle = true;
                        break;
                    case "ERROR":
                        CriterioGroupControl.Enabled = true;
                        this.bEnableEvents = true;
                        LoadingSplash.Hide();

                        if (IsAuto)
                        {
                            // In automatic runs the error is not shown; the form simply closes.
                            this.Close();
                        }
                        else
                        {
                            MessageBox.Show(string.Format("El proceso termino con errores: {0}", e.Response.MssgError), "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                        break;
                    case "FINISHED":
                        CriterioGroupControl.Enabled = true;
                        this.bEnableEvents = true;
                        LoadingSplash.Hide();

                        if (!IsAuto)
                        {
                            MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                        // The form closes after every finished run, and the summary message is
                        // shown first only in interactive runs.
                        this.Close();
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #endregion
        private void StepsProgressBarControl_EditValueChanged(object sender, EventArgs e)
        {

        }

        private void NoFolioTextEdit_EditValueChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Makes the folio box and the period criteria mutually exclusive: a radio value equal to
        /// SATType.NoFolio enables only the folio box, and any other value enables only the
        /// criteria.
        /// </summary>
        private void TipoRadioGroup_SelectedIndexChanged_1(object sender, EventArgs e)
        {
            if (Convert.ToInt32(TipoRadioGroup.EditValue) == (Convert.ToInt32(SATType.NoFolio)))
            {
                NoFoliogroupControl.Enabled = true;
                CriterioGroupControl.Enabled = false;
            }
            else
            {
                NoFoliogroupControl.Enabled = false;
                CriterioGroupControl.Enabled = true;
            }
        }
    }
}
