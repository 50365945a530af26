/*
 * Edits the stored general configuration in one form. On load it reads the configuration record
 * into text, check, spin and combo editors. It then requires a company record with an RFC, or
 * closes itself. Every folder editor uses SetPath, which opens one folder dialog and copies the
 * chosen folder back. Saving first checks server-backup permission and asks for confirmation if
 * the date type changed. It then copies every editor onto the cached configuration object,
 * creating one if none was stored, writes it, logs the change for the current user and reports
 * success. changegMaestra re-applies a changed date type to every record from CLS_gMaestraSAT_BAL,
 * behind a wait form.
 */
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraLayout;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace AuditaNET.Forms
{
    public partial class xANC130010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Configuration read by LoadConfiguration; null when nothing is stored. The save handler
        /// creates it on first save and then keeps reusing the same object, so values it assigns
        /// stay in memory even if the write fails.
        /// </summary>
        CLS_GeneralConfig_Info generalConfig = null;
        /// <summary>
        /// Company record loaded in the Load handler. Once loading succeeds it is non-null and has
        /// a non-empty Rfc, which the save handler needs for the server-backup check.
        /// </summary>
        CLS_CompaniaInfo CompanyInfo = null;

        private System.ComponentModel.IContainer components;
        internal LayoutControlGroup LayoutControlGroup3;
        internal LayoutControlGroup layoutControlGroup1;

        /// <summary>
        /// Only builds the designer controls. Editors are filled later, in the Load handler, once
        /// the form is shown.
        /// </summary>
        public xANC130010()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Obtiene la ruta de una fichero.
        /// </summary>
        private string GetPath()
        {
            // An empty string means the dialog was cancelled or failed. SetPath then keeps the
            // path already shown in the editor.
            try
            {
                // SelectedPath is not seeded from the editor's text. The dialog is one shared
                // instance for all folder editors, so it starts from whatever folder it last
                // returned, whichever editor asked.
                if (this.folderBrowserDialog1.ShowDialog() == DialogResult.OK)
                    return this.folderBrowserDialog1.SelectedPath;
                return String.Empty;
            }
            catch (Exception ex)
            {
                // The error is shown with its stack trace and execution falls through to the empty
                // return. The caller sees a failure exactly like a cancel.
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

            return String.Empty;
        }
        /// <summary>
        /// Puts the folder chosen in the dialog in the editor; a cancelled dialog keeps its path.
        /// </summary>
        private void SetPath(ButtonEdit editor)
        {
            // Example: if the user picks a folder, the editor text becomes that folder. If the
            // user cancels, GetPath returns "", the length is 0, and the editor keeps its old
            // text.
            string path = GetPath();
            if (path.Length > 0)
                editor.Text = path;
        }
        /// <summary>
        /// Obtiene la información de la configuración guardda.
        /// </summary>
        private void LoadConfiguration()
        {
            // Loading the values happens only inside the null check. The enum combo boxes are
            // always filled; with no stored configuration only the defaults further down are applied.
            CLS_GeneralConfig_BAL generalConfigBAL = new CLS_GeneralConfig_BAL();
            // The result is stored in the field rather than a local, because the save handler and
            // changegMaestra both compare against and update this same object.
            this.generalConfig = generalConfigBAL.GetGeneralConfigInfo();
            if (this.generalConfig != null)
            {
                ContrasenaSATtextEdit.Text = this.generalConfig.ContrasenaSAT;
                FEmitidasPathbuttonEdit.Text = this.generalConfig.FolderFacturasEmitidas;
                FRecibidasPathbuttonEdit.Text = this.generalConfig.FolderFacturasRecibidas;
                REmitidasPathbuttonEdit.Text = this.generalConfig.FolderRetencionesEmitidas;
                RRecibidasPathbuttonEdit.Text = this.generalConfig.FolderRetencionesRecibidas;
                TipoFechaComboBoxEdit.SelectedItem = this.generalConfig.TipoFecha;

                ImportXmlPathbuttonEdit.Text = this.generalConfig.ImportXMLPath;
                ImportProcessedPathbuttonEdit.Text = this.generalConfig.ImportProcessedPath;
                ImportErrorPathbuttonEdit.Text = this.generalConfig.ImportErrorPath;
                ClientcheckEdit.Checked = this.generalConfig.AutoImmportClient;
                SuppliercheckEdit.Checked = this.generalConfig.AutoImmportSupplier;
                TrabajadorcheckEdit.Checked = this.generalConfig.AutoImmportTrabajador;
                ProductcheckEdit.Checked = this.generalConfig.AutoImmportProduct;
                SupplierProductcheckEdit.Checked = this.generalConfig.AutoImportSupplierProduct;
                trabajadorProductcheckEdit.Checked = this.generalConfig.AutoImportTrabajadorProduct;
                MostrarImpuestoscheckEdit.Checked = this.generalConfig.MostrarImpuestos;
                ImpSumRadioButton.Checked = this.generalConfig.MostrarImpuestosSum;
                impDetRadioButton.Checked = this.generalConfig.MostrarImpuestosDet;
                FormatOutputButtonEdit.Text = this.generalConfig.FormatOutputName;
                chkImportarZalbeno.Checked = this.generalConfig.ImportarZalbeno;
                txtIDProyZalbeno.Text = this.generalConfig.IDProyZalbeno;

                IntervalDayspinEdit1.Text = this.generalConfig.IntervalDays.ToString();
                chkTryMonth.Checked = this.generalConfig.TryMonth;
                // A stored PartDay1 of 10 is replaced by 12 both in the combo and on the cached
                // object. A later save therefore writes 12 unless the user chooses another value.
                if (this.generalConfig.PartDay1 == 10)
                    this.generalConfig.PartDay1 = 12;
                cbePartDay1.Text = this.generalConfig.PartDay1.ToString();
                cbePartDay2.Text = this.generalConfig.PartDay2.ToString();

                // The two tax-display radios are usable only while showing taxes is checked. Here
                // the state is set once from the loaded value.
                if (MostrarImpuestoscheckEdit.Checked)
                {
                    ImpSumRadioButton.Enabled = true;
                    impDetRadioButton.Enabled = true;
                }
                else
                {
                    ImpSumRadioButton.Enabled = false;
                    impDetRadioButton.Enabled = false;
                }

                // Example: stored values MostrarImpuestos=true, Sum=false, Det=false. Both radios
                // end up enabled, and the summed option is checked, so a save never stores "show
                // taxes" with neither mode chosen.
                if (MostrarImpuestoscheckEdit.Checked && !ImpSumRadioButton.Checked && !impDetRadioButton.Checked)
                    ImpSumRadioButton.Checked = true;
            }

                // Items are appended, never cleared, so this method is meant to run once per form.
                // The four enum lists must be filled before the SelectedIndex assignments below,
                // which would otherwise point past an empty list.
                foreach (string item in Enum.GetNames(typeof(CLS_GeneralConfig_Info.TipoDescarga)))
                {
                    DescargacomboBoxEdit.Properties.Items.Add(item);
                }

                foreach (string item in Enum.GetNames(typeof(CLS_GeneralConfig_Info.TipoImportacion)))
                {
                    TipoImportacionComboBoxEdit.Properties.Items.Add(item);
                }

                foreach (string item in Enum.GetNames(typeof(CLS_GeneralConfig_Info.TipoMonitor)))
                {
                    MonitorComboBoxEdit.Properties.Items.Add(item);
                }
                foreach (string item in Enum.GetNames(typeof(CLS_GeneralConfig_Info.TipoRespaldo)))
                {
                    RespaldocomboBoxEdit.Properties.Items.Add(item);
                }

            if (this.generalConfig != null)
            {
                // Selecting by casting the enum to int works because GetNames lists names in value
                // order. With values numbered from 0, value 2 selects the third name. The save
                // handler relies on the same mapping when it turns the index back into the enum.
                DescargacomboBoxEdit.SelectedIndex = (int)this.generalConfig.descargaAutomatica;
                TipoImportacionComboBoxEdit.SelectedIndex = (int)this.generalConfig.ImportacionAutomatica;
                MonitorComboBoxEdit.SelectedIndex = (int)this.generalConfig.MonitorAutomatico;
                RespaldocomboBoxEdit.SelectedIndex = (int)this.generalConfig.TypeBackupZip;
                FrecuenciaspinEdit.Value = (decimal)this.generalConfig.frecuenciaDescarga;
                VisualizarcheckEdit.Checked = this.generalConfig.VisualizarInmediatamente;
                DescargaDirectoriobuttonEdit.Text = this.generalConfig.DownloadZipPath;
                ForceAnalysisCheckEdit.Checked = this.generalConfig.ForceAnalysis;
                LimpiarBitacoracheckEdit.Checked = this.generalConfig.LimpiarBitacora;
                DiasAntiguedadspinEdit.Value = (decimal)this.generalConfig.DiasAntiguedad;
                PathOutputbuttonEdit.Text = this.generalConfig.OutputPath;
                VerResumencheckEdit.Checked = this.generalConfig.VisualizarResumen;
                // TipoMigracion is stored as a plain index into this combo's designer-defined
                // items, not as an enum.
                comboBoxEditTipoMigracion.SelectedIndex = this.generalConfig.TipoMigracion;


            }
            // This block of fallbacks also runs when no configuration was stored. Each combo then
            // starts on its first entry and the interval on 30 days. The save handler's casts and
            // parses therefore see a selection and a number, unless the user clears them.
            if (this.TipoFechaComboBoxEdit.SelectedItem == null)
            {
                this.TipoFechaComboBoxEdit.SelectedIndex = 0;
            }                
            if (this.cbePartDay1.SelectedItem == null)
                this.cbePartDay1.SelectedItem = 0;
            if (this.cbePartDay2.SelectedItem == null)
                this.cbePartDay2.SelectedItem = 0;
            if (this.DescargacomboBoxEdit.SelectedIndex < 0)
                this.DescargacomboBoxEdit.SelectedIndex = 0;
            if (this.TipoImportacionComboBoxEdit.SelectedIndex < 0)
                this.TipoImportacionComboBoxEdit.SelectedIndex = 0;
            if (this.MonitorComboBoxEdit.SelectedIndex < 0)
                this.MonitorComboBoxEdit.SelectedIndex = 0;
            if (this.RespaldocomboBoxEdit.SelectedIndex < 0)
                this.RespaldocomboBoxEdit.SelectedIndex = 0;
            if (String.IsNullOrEmpty(this.IntervalDayspinEdit1.Text))
                this.IntervalDayspinEdit1.Text = "30";
            // Applied after the defaults, and only when a configuration exists. Otherwise the
            // checkbox keeps its designer state.
            if (this.generalConfig != null)
                EstadoDeCuentaCombustible.Checked = generalConfig.EstadoDeCuentaCombustible;
        }
        /// <summary>
        /// Actualiza los comprobantes cuando el tipo de fecha cambia.
        /// </summary>
        private void changegMaestra()
        {
            // Nothing happens when no configuration is loaded, because there is no previous date
            // type to compare against.
            if (this.generalConfig != null && !String.IsNullOrEmpty(this.TipoFechaComboBoxEdit.SelectedItem.ToString()))
            {
                // A null stored type becomes "", so the comparison below treats any non-empty
                // selection as a change. Example: stored null, selected text non-empty, and every
                // record is rewritten.
                if (String.IsNullOrEmpty(this.generalConfig.TipoFecha))
                {
                    this.generalConfig.TipoFecha = "";
                }

                if (this.TipoFechaComboBoxEdit.SelectedItem.ToString() != this.generalConfig.TipoFecha)
                {
                    try
                    {
                        // The wait form is shown only if it is not already up, so a caller that
                        // already opened it is not disturbed. The finally block closes it either
                        // way.
                        if (!this.splashScreenManager1.IsSplashFormVisible)
                            this.splashScreenManager1.ShowWaitForm();
                        this.splashScreenManager1.SetWaitFormCaption("Espere un momento por favor...");
                        this.splashScreenManager1.SetWaitFormDescription("Actualizando información de comprobantes.");
                        CLS_gMaestraSAT_BAL maestraBAL = new CLS_gMaestraSAT_BAL();
                        List<CLS_gMaestraInfo> lst = maestraBAL.GetEntityObjects();
                        // An empty or null list skips the loop. Each record is passed to
                        // ChangeDatetype together with the selected text, one call per record.
                        if (lst != null && lst.Count > 0)
                            foreach (var map in lst)
                            {
                                maestraBAL.ChangeDatetype(map, this.TipoFechaComboBoxEdit.SelectedItem.ToString());
                            }

                    }
                    catch (Exception ex)
                    {
                        // Only the message of the original exception is carried, prefixed with the
                        // form and method name. The wait form is still closed by the finally block
                        // before the new exception leaves.
                        throw new Exception(String.Format("xANC130010.ChangegMaestra: {0}", ex.Message));
                    }
                    finally
                    {
                        if (this.splashScreenManager1.IsSplashFormVisible)
                            this.splashScreenManager1.CloseWaitForm();
                    }
                }
            }



        }
        private void ShowFormCustom()
        {
            // The current editor text is handed to the dialog, so it opens with the existing
            // format.
            xANC230010 frm = new xANC230010();
            // si ya tenemos un valor predefinido se lo asignamos.
            frm.FormatOutput = this.FormatOutputButtonEdit.Text;
            // After the modal dialog closes, its value is copied back only if it is non-empty. An
            // empty result leaves the previous format in place.
            frm.ShowDialog();
            // si tuvimos un cambio de valor lo asignamos.
            if (!string.IsNullOrEmpty(frm.FormatOutput))
                this.FormatOutputButtonEdit.Text = frm.FormatOutput;
        }
        /// <summary>
        /// Each folder editor's button runs the same SetPath on its own editor. Adding another
        /// folder setting only needs one more such handler.
        /// </summary>
        private void FEmitidasPathbuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            SetPath(FEmitidasPathbuttonEdit);
        }

        private void FRecibidasPathbuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            SetPath(FRecibidasPathbuttonEdit);

        }

        private void REmitidasPathbuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            SetPath(REmitidasPathbuttonEdit);

        }

        private void RRecibidasPathbuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            SetPath(RRecibidasPathbuttonEdit);
        }

        private void xANC130010_Load(object sender, EventArgs e)
        {
            try
            {
                // The status bar shows the form's Name, not its caption.
                this.FormNameBarStaticItem.Caption = this.Name;
                // The configuration is loaded before the company check, so the editors are already
                // filled even when the form is about to close for missing company data.
                LoadConfiguration();
                CLS_CompaniaBAL objCompany = new CLS_CompaniaBAL();
                this.CompanyInfo = objCompany.GetCompaniaInfo();
                // A missing company or RFC is raised as an exception only so that the catch below
                // shows it and closes the form. The save handler then never runs with a null
                // CompanyInfo.
                if (this.CompanyInfo == null)
                    throw new Exception("Debe configurar los datos de la empresa.");
                if (String.IsNullOrEmpty(this.CompanyInfo.Rfc))
                    throw new Exception("Debe configurar el RFC de la empresa.");
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                this.Close();
            }

        }

        private void SavebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // bEnableEvents blocks a second save while one is running. It is cleared here and
            // restored in the finally block, which also runs on each early return inside the try.
            if (bEnableEvents == true)
            {
                bEnableEvents = false;
                try
                {
                    // The combo index is cast straight to the backup enum, using the same
                    // index-to-value mapping as LoadConfiguration.
                    CLS_GeneralConfig_Info.TipoRespaldo backUpOnserver = (CLS_GeneralConfig_Info.TipoRespaldo)this.RespaldocomboBoxEdit.SelectedIndex;
                    if (backUpOnserver == CLS_GeneralConfig_Info.TipoRespaldo.Centralizada
                        || backUpOnserver == CLS_GeneralConfig_Info.TipoRespaldo.Ambas)
                    {
                        // The central and both-locations backup types need the service to approve
                        // this company's RFC. If it does not, nothing is written and the finally
                        // block re-enables saving.
                        if (!Classes.CLS_RequestService.CanBackupOnServer(this.CompanyInfo.Rfc))
                        {
                            MessageBox.Show("No puede seleccionar el tipo de respaldo Centralizada o Ambas.\nContacte soporte técnico.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            return;
                        }
                    }

                    SetProgramMessage("Guardando Información");
                    CLS_GeneralConfig_BAL generalConfigBAL = new CLS_GeneralConfig_BAL();
                    // On the first save no configuration exists yet, so a new one is created and
                    // cached for later saves.
                    if (this.generalConfig == null)
                        this.generalConfig = new CLS_GeneralConfig_Info();
                    // The question is asked only when a non-empty date type was stored and the
                    // selection differs from it. On the first save, or when the type is unchanged,
                    // no confirmation is needed. Answering No returns before any field is copied.
                    if (!String.IsNullOrEmpty(this.generalConfig.TipoFecha) && this.generalConfig.TipoFecha != this.TipoFechaComboBoxEdit.SelectedItem.ToString())
                        if (MessageBox.Show("Se ha modificado la forma en que se almacenan los comprobantes, esto afectará la forma en que serán mostrados durante su visualización. ¿Desea continuar?",
                            "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                            return;

                    // The password goes in plain text: the configuration's data class encrypts it on
                    // storing and decrypts it on reading. If EditValue is null, the ToString call
                    // throws here and the catch reports it before anything is saved.
                    this.generalConfig.ContrasenaSAT = this.ContrasenaSATtextEdit.EditValue.ToString();
                    this.generalConfig.FolderFacturasEmitidas = FEmitidasPathbuttonEdit.Text;
                    this.generalConfig.FolderFacturasRecibidas = FRecibidasPathbuttonEdit.Text;
                    this.generalConfig.FolderRetencionesEmitidas = REmitidasPathbuttonEdit.Text;
                    this.generalConfig.FolderRetencionesRecibidas = RRecibidasPathbuttonEdit.Text;
                    // Convert.ToString is used here so a null selection stores null instead of
                    // throwing. The comparison above, however, already called ToString on the
                    // selection.
                    this.generalConfig.TipoFecha = Convert.ToString(TipoFechaComboBoxEdit.SelectedItem);


                    this.generalConfig.ImportErrorPath = ImportErrorPathbuttonEdit.Text;
                    this.generalConfig.ImportProcessedPath = ImportProcessedPathbuttonEdit.Text;
                    this.generalConfig.ImportXMLPath = ImportXmlPathbuttonEdit.Text;
                    this.generalConfig.AutoImmportClient = ClientcheckEdit.Checked;
                    this.generalConfig.AutoImmportProduct = ProductcheckEdit.Checked;
                    this.generalConfig.AutoImmportSupplier = SuppliercheckEdit.Checked;
                    this.generalConfig.AutoImmportTrabajador = TrabajadorcheckEdit.Checked;
                    this.generalConfig.AutoImportSupplierProduct = SupplierProductcheckEdit.Checked;
                    this.generalConfig.AutoImportTrabajadorProduct = trabajadorProductcheckEdit.Checked;
                    this.generalConfig.MostrarImpuestos = this.MostrarImpuestoscheckEdit.Checked;
                    this.generalConfig.MostrarImpuestosSum = this.ImpSumRadioButton.Checked;
                    this.generalConfig.MostrarImpuestosDet = this.impDetRadioButton.Checked;
                    this.generalConfig.FormatOutputName = this.FormatOutputButtonEdit.Text;
                    this.generalConfig.ImportarZalbeno = this.chkImportarZalbeno.Checked;
                    this.generalConfig.IDProyZalbeno = this.txtIDProyZalbeno.Text;

                    // int.Parse throws on empty or non-numeric text. The catch reports it before
                    // Save runs, so nothing reaches storage, although fields already assigned
                    // above keep their new values on the cached object.
                    this.generalConfig.IntervalDays = int.Parse(this.IntervalDayspinEdit1.Text);
                    this.generalConfig.TryMonth = chkTryMonth.Checked;
                    this.generalConfig.PartDay1 = int.Parse(cbePartDay1.Text);
                    this.generalConfig.PartDay2 = int.Parse(cbePartDay2.Text);
                    // Spin values are decimals truncated to int. Example: 2.7 stores 2.
                    this.generalConfig.frecuenciaDescarga = (int)FrecuenciaspinEdit.Value;
                    // Enum.Parse receives the combo index as a numeric string. It accepts any
                    // number, even one with no matching member; LoadConfiguration selects an entry
                    // in each combo, so the index is never -1 here.
                    this.generalConfig.descargaAutomatica = (CLS_GeneralConfig_Info.TipoDescarga)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoDescarga), DescargacomboBoxEdit.SelectedIndex.ToString());
                    this.generalConfig.ImportacionAutomatica = (CLS_GeneralConfig_Info.TipoImportacion)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoImportacion), TipoImportacionComboBoxEdit.SelectedIndex.ToString());
                    this.generalConfig.MonitorAutomatico = (CLS_GeneralConfig_Info.TipoMonitor)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoMonitor), MonitorComboBoxEdit.SelectedIndex.ToString());
                    this.generalConfig.VisualizarInmediatamente = VisualizarcheckEdit.Checked;
                    this.generalConfig.DownloadZipPath = DescargaDirectoriobuttonEdit.Text;
                    this.generalConfig.TypeBackupZip = (CLS_GeneralConfig_Info.TipoRespaldo)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoRespaldo), RespaldocomboBoxEdit.SelectedIndex.ToString());
                    this.generalConfig.ForceAnalysis = ForceAnalysisCheckEdit.Checked;
                    this.generalConfig.LimpiarBitacora = LimpiarBitacoracheckEdit.Checked;
                    this.generalConfig.DiasAntiguedad = (int)DiasAntiguedadspinEdit.Value;
                    // Only the output path is trimmed. The other folder paths are stored exactly
                    // as typed.
                    this.generalConfig.OutputPath = PathOutputbuttonEdit.Text.Trim();
                    this.generalConfig.VisualizarResumen = VerResumencheckEdit.Checked;
                    this.generalConfig.TipoMigracion = comboBoxEditTipoMigracion.SelectedIndex;
                    this.generalConfig.EstadoDeCuentaCombustible = EstadoDeCuentaCombustible.Checked;

                    // The whole configuration object is written in one call, after every field has
                    // been copied.
                    generalConfigBAL.Save(this.generalConfig);

                    CLS_Bitacora bObj = new CLS_Bitacora();
                    // The log entry records the user's ID and initials. If logging throws, the
                    // configuration is already saved, but the catch shows the error and the
                    // success message is skipped.
                    bObj.PushBitacora(GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.User, string.Format("Usuario: {0} modificó la configuración General de AuditaNet.", GLOBAL.gUsuario.Iniciales));


                    MessageBox.Show("Configuración actualizada.", "", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                catch (Exception ex)
                {
                    // Any failure, including the parse and permission-service errors, is shown
                    // with its stack trace. The form stays open so the user can correct the
                    // values.
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    // Saving is re-enabled and the status message cleared on every path, success
                    // or failure.
                    bEnableEvents = true;
                    SetProgramMessage("");
                }
            }

        }

        /// <summary>
        /// Import folders use the same SetPath flow as the invoice folders.
        /// </summary>
        private void ImportXmlPathbuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            SetPath(ImportXmlPathbuttonEdit);
        }

        private void ImportProcessedPathbuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            SetPath(ImportProcessedPathbuttonEdit);
        }



        private void ImportErrorPathbuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            SetPath(ImportErrorPathbuttonEdit);
        }

        private void TipoFechaComboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {
        }
    }
}
