/*
 * Shows the filter fields for a search of imported SAT receipts and hands the chosen filter back
 * through its public properties. The caller sets anio, mes, Origenes, TipoDocumento and the three
 * frm properties before showing the form, and the Load handler copies them into the editors. The
 * Consultar button accepts exactly one of RFC Cliente, RFC Proveedor or UUID, writes those three
 * values back and closes the form, so the caller reads the result after it closes. The inherited
 * bEnableEvents flag makes each handler do nothing while another one, or a background step, is
 * running.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Procnasa = LORVAVEX.EVRERA;
using Consoft = LORVAVEX.MINETRA;
using Satelite = LORVAVEX.MINETRA.Satelites;
using DevExpress.XtraBars;
using LORVAVEX.EVRERA.BackgroundTask;

namespace AuditaNET.Forms.Utilerias
{
    public partial class xANR100010FF : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Miembros Públicos

        /// <summary>
        /// Propiedad que almacena el anio del cual se filtran los comprobantes
        /// </summary>
        public int anio { get; set; }

        /// <summary>
        /// Propiedad que almacena el mes del cual se filtran los comprobantes
        /// </summary>
        public string mes { get; set; }

        /// <summary>
        /// Propiedad que almacena el iden del tipo de documento  del cual se filtran los comprobantes
        /// </summary>
        public string TipoDocumento { get; set; }

        /// <summary>
        /// Propiedad que almacena el iden del  origen del cual se filtran los comprobantes
        /// </summary>
        public string Origenes { get; set; }
        /// <summary>
        /// Propiedad que almacena si no se tienen Filtros
        /// </summary>
        public bool noFilters { get; set; }

        /// <summary>
        /// Propiedad que almacena RFC Receptor especificado por el usuario final
        /// </summary>
        public string frmRFCReceptor { get; set; }

        ///<summary>
        /// Propiedad que almacena RFC Emisor especificado por el usuario final
        ///</summary>
        public string frmRFCEmisor { get; set; }

       ///<summary>
       /// Propiedad que almacena el UUID especificado por el usuario final
       ///</summary>
        public string frmUUID { get; set; }
        #endregion
        #region Miembros Privados
        //
        // Contadores para manejo del tiempo de ejecucion
        //
        private int SecondCounter = 0, MinuteCounter = 0, HourCounter = 0;
    
        #endregion

        #region Constructores
        /// <summary>
        /// Constructor que inicializa componentes
        /// </summary>
        public xANR100010FF()
        {
            // Builds the editors, ribbon and timer and wires the Load, ButtonClick, ItemClick and
            // Tick handlers below, so it must run before any of them can fire.
            InitializeComponent();
        }

        #endregion
        #region Metodos Publicos
        /// <summary>
        /// Realiza la carga del Origen de la aplicacion
        /// </summary>
        public void LoadDataSource()
        {
        }
        #endregion
        #region Metodos Privados
        /// <summary>
        /// Metodo que carga la ayuda en el formulario
        ///  </summary>
        ///  <param name="ControlTextBox">TextBox que se quiere cargar lavalue de la ayuda.</param>
        ///  <param name="HelpName">El nombre de la ayuda que se debe localizar.</param>
        private void CargaAyuda(object ControlTextBox, string HelpName)
        {
            // Resolves a help by name in two lookups, first the id and then its table, and lets
            // CLS_PERFORMHELP act on the given control.
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP HELPBL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP();

            int HelpId = HELPBL.GetHelpId(HelpName);

            // Any id of zero or below counts as a missing help; the exception goes to the caller's
            // catch, so nothing is shown on the control.
            if (HelpId <= 0)
                throw new Exception(string.Format("No existe la ayuda [{0}] en el proyecto.", HelpName));

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo HelpTable = HELPBL.GetHelp(HelpId);

            if (HelpTable == null)
                throw new Exception(string.Format("No fue posible encontrar la ayuda [{0}].", HelpName));

            // The control is passed untyped, so whatever editor the caller gives is handed
            // straight to the help runner.
            LORVAVEX.MINETRA.WinForms.eBOOK.CLS_PERFORMHELP PerformHelp = new LORVAVEX.MINETRA.WinForms.eBOOK.CLS_PERFORMHELP(ControlTextBox, HelpTable, false, "", 0);
            PerformHelp.PerformHelp();
        }




        #endregion
        #region Controladores de Eventos
        private void xANR100010FF_Load(object sender, EventArgs e)
        {
            // The handler ignores the event entirely while the flag is false.
            if (bEnableEvents)
            {
                try
                {
                    FormNameBarStaticItem.Caption = this.Name;
                    // Cleared while the editors are filled below, so changes to their Text do not
                    // run other guarded handlers; the finally block restores it even when loading
                    // fails.
                    bEnableEvents = false;

                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
                    //Asigno Evento al Completar trabajo en Hilo Secundario
                    Callback = new CLS_BackgroundCallBack();
                    // Subscribed before any background work can start, so every step message
                    // reaches CallBack_GralCallBack.
                    Callback.GralCallBack += CallBack_GralCallBack;

                    // Velo de espera
                    LoadingSplash = new Procnasa.Controls.CTRL_LoadingSplash(this);

                    // Cargando Opciones de filtros

                    AniotextEdit.Text = anio.ToString();
                    // mes is a string, so a null value makes ToString throw; that lands in the
                    // catch, which shows the message and closes the form.
                    MestextEdit.Text = mes.ToString();
                    // The Origen and Tipo Documento editors are read-only, and Año and Mes are
                    // disabled, so their values can only come from these properties.
                    OrigenbuttonEdit.Text = Origenes;
                    TipoDocumentobuttonEdit.Text = TipoDocumento;
                    RFCReceptortextEdit.Text = frmRFCReceptor;
                    RFCEmisortextEdit.Text = frmRFCEmisor;
                    UUIDtextEdit.Text = frmUUID;







                }
                catch (System.Exception ex)
                {

                    // The method name is prefixed so the user can tell that the failure happened
                    // while the form was opening.
                    System.Windows.Forms.MessageBox.Show(string.Format("xANR100010FF_Load:{0}", ex.Message), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                    this.Close();


                }
                finally
                {
                    // Runs on success and on failure, so the form never stays with events disabled
                    // or the wait cursor shown.
                    bEnableEvents = true;
                    System.Windows.Forms.Cursor.Current = Cursors.Default;
                }
            }

        }




        #region BotonesRibbon

        /// <summary>
        /// Metodo que valida el filtro especificado, lo guarda y cierra la ventana
        /// </summary>
        private void BuildBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {

               
                    // FormIsValid never returns false; an invalid filter throws, and its message
                    // is shown by the catch below.
                    if (FormIsValid())
                    {
                        // Once a valid filter exists, noFilters is cleared so the caller knows a
                        // filter was given.
                        if (noFilters == true)
                        {
                            noFilters = false;
                        
                        }
                        // Only the three free-text filters are written back; anio, mes, Origenes
                        // and TipoDocumento keep the values the caller passed in.
                        frmRFCReceptor = RFCReceptortextEdit.Text;
                        frmRFCEmisor = RFCEmisortextEdit.Text;
                        frmUUID = UUIDtextEdit.Text;
                   

                       
                   
                        // Closing is the only signal to the caller; no DialogResult is set here.
                        this.Close();
                    }
            
                }
                catch (Exception ex)
                {
                    // The form stays open after a validation message, so the user can correct the
                    // fields and press Consultar again.
                    MessageBox.Show(ex.Message, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);

                }

            }
        }

       
      
        private void DropBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                  

                }
                catch (Exception ex)
                {

                    MessageBox.Show(ex.Message, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);

                }

            }
        }



        #endregion

        #region Metodos del background
        /// <summary>
        /// Evento que es invocado cuando un proceso en segundo plano ejecuta algun CallBack hacia la ventana de usuario
        /// </summary>
        /// <param name="sender"> contiene la ventana que invoca el envío del mensaje hacia la ventana de usuario</param>
        /// <param name="e">Contiene el mensaje y el contenido que se retorno desde le proceso en background</param>
        private void CallBack_GralCallBack(object sender, LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponse e)
        {
            try
            {
                // The string match is exact and case-sensitive; any step not listed, and PROGRESS,
                // leaves the form unchanged.
                switch (e.Response.StepCustom)
                {
                    case "ERROR" :
                        MessageBox.Show(string.Format("El proceso terminó con errores {0}", e.Response.MssgDet), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        break;

                    case "SHOWLOADING":

                        // Disables the guarded handlers while the splash is up; HIDELOADING and
                        // FINISHED turn them back on.
                        bEnableEvents = false;

                        LoadingSplash.SetProgressValue(0);
                        LoadingSplash.Show("Espere un momento", "Procesando...");

                        break;
                    case "HIDELOADING":

                        // Ocultando Espere
                        LoadingSplash.Hide();

                        // Habilitar contoles
                        RibbonControl.Enabled = true;
                        // The ribbon and layout are enabled again here, since a background task
                        // may have disabled them before starting.
                        layoutControl1.Enabled = true;
                      
                        // activando eventos
                        bEnableEvents = true;
                        break;
                    case "UPDATEROW":

                        DataRow row;
                        row = e.Response.Obj as DataRow;

                        // A step object that is not a DataRow, or a row whose table has no
                        // Procesado column, is skipped without any message.
                        if (row != null && row.Table.Columns.Contains("Procesado"))
                            row["Procesado"] = e.Response.BoolValue;

                        break;

                    case "PROGRESS":

                        break;


                    case "MESSAGE":
                        // Sends the same text to the splash and to the program status message, so
                        // both show the current step.
                        LoadingSplash.SetDescription(e.Response.StrValue);
                        SetProgramMessage(e.Response.StrValue);
                        break;
                    case "FINISHED":
                        // FINISHED stops the timer, restores the cursor and controls and confirms
                        // success, but it does not hide the splash, which only HIDELOADING does.
                        Progresstimer.Stop();
                        bEnableEvents = true;
                        this.Cursor = Cursors.Default;
                        SetProgramMessage("");
                        RibbonControl.Enabled = true;
                        layoutControl1.Enabled = true;
                        MessageBox.Show("Proceso finalizado correctamente", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);

                        break;
                }
            }
            catch (System.Exception ex)
            {

                // Rethrown with the method name prefixed, so the failure reaches whatever raised
                // the callback instead of being shown here.
                throw new Exception(string.Format("CallBack_GralCallBack:{0}", ex.Message));

            }
        }
        #endregion

        private void LoadDatasimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    this.Cursor = Cursors.WaitCursor;

                    LoadDataSource();


                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);

                }
                finally
                {
                    // Resets the cursor and clears the status message whether LoadDataSource
                    // succeeds or throws.
                    this.Cursor = Cursors.Default;
                    SetProgramMessage("");
                }
            }

        }
      

       




        #region Automatics events
       

        private void AniobuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (bEnableEvents)
            {
                // Each button handler clears the flag for its own run and restores it in finally,
                // so a click can't start while another guarded handler is active.
                bEnableEvents = false;

                try
                {
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message);

                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void MesbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message);

                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void OrigenbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message);

                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }
        #endregion

        #region TimerOperations

        private void Progresstimer_Tick(object sender, EventArgs e)
        {
        }





        #endregion



        private bool FormIsValid()
        {
            // Counts how many of the three filter editors hold text; for example, RFC Proveedor
            // and UUID both filled gives 2, which raises the second exception.
            int Vamosanada = 0;

            // IsNullOrEmpty treats whitespace as text, so a field holding only spaces still counts
            // as a filter.
            if (!string.IsNullOrEmpty(RFCReceptortextEdit.Text))
            {
                Vamosanada++;
            }
            if (!string.IsNullOrEmpty(RFCEmisortextEdit.Text))
            {
                Vamosanada++;
            }
            if (!string.IsNullOrEmpty(UUIDtextEdit.Text))
            {
                Vamosanada++;
            }

            // Zero and more than one filter are rejected separately, so only a count of exactly 1
            // reaches the return.
            if (Vamosanada == 0)
            {
                throw new Exception(string.Format("Debe especificar uno de los filtros [RFC Receptor],[RFC Emisor] o [UUID]."));

            }
            else if (Vamosanada > 1)
            {
                throw new Exception(string.Format("Debe especificar solo un filtro [RFC Receptor], [RFC Emisor] o [UUID]."));

            }

            return true;

        }

        private void TipoDocumentobuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            // Same guard pattern as the other button handlers: the flag is cleared on entry and
            // restored in finally.
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message);

                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

       
        #endregion

       
    }

}
