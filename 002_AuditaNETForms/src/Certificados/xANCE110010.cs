/*
 * Collects a certificate (.cer) path, a private key (.key) path and a password, then stores them
 * as the FIEL record. Aceptar checks that all three fields are filled, sends BEGIN and SHOWSPLASH
 * through the shared CallBack, and passes UploadFiel to CallBack.RunMethod on a new thread.
 * UploadFiel attaches both files to the Aud_FielTemporal book, reads the validity dates from them
 * and saves the record with the company RFC. Each stage reports back as a StepCustom string, which
 * CallBack_GralCallBack turns into splash, message box or close actions. CallBack and
 * LoadingSplash are created in the Load handler, and the button handlers use both.
 */
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.EVRERA.BackgroundTask;
using System.Threading;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
namespace AuditaNET.Forms.Certificados
{
    /// <summary>
    /// The base form supplies RibbonControl, ClientPanel, FormNameBarStaticItem, bEnableEvents and
    /// SetProgramMessage, which are used below.
    /// </summary>
    public class xANCE110010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Relays StepCustom messages from both the click handler and the UploadFiel thread to
        /// CallBack_GralCallBack. It stays null until the Load handler runs.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_FielTemporal_BAL Fielbal = new CLS_FielTemporal_BAL();
        /// <summary>
        /// Shown on BEGIN, and hidden on ERROR (when visible) or on FINISHED.
        /// </summary>
        LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash LoadingSplash;
        /// <summary>
        /// Holds the last path picked in the key dialog. UploadFiel reads ebtnKeyFile.Text instead,
        /// so the text box decides what is uploaded.
        /// </summary>
        string FilePathKey = string.Empty;
        string FilePathCer = string.Empty;
        string Pass = string.Empty;
        private System.ComponentModel.IContainer components;
        private PanelControl panelControl1;
        internal LabelControl LabelControl4;
        internal SimpleButton btnCancelar;
        internal SimpleButton btnAceptar;
        internal ButtonEdit ebtnCertificateFile;
        internal ButtonEdit ebtnKeyFile;
        internal TextEdit txtPassword;
        internal CheckEdit chkHide;
        internal LabelControl LabelControl6;
        internal LabelControl LabelControl2;
        internal LabelControl LabelControl5;
        internal LabelControl LabelControl1;

        public xANCE110010()
        {
            InitializeComponent();
        }

        #region "Eventos"

        private void xANCE110001_Load(object sender, EventArgs e)
        {
            FormNameBarStaticItem.Caption = (string)this.Name;

            // Must run before any button is used, since every handler below reports through
            // CallBack.
            CallBack = new CLS_BackgroundCallBack();
            CallBack.GralCallBack += this.CallBack_GralCallBack;
            LoadingSplash = new LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash(this);
        }


        private void ebtnKeyFile_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            FilePathKey = CLS_FileAccess.PerformOpenFileDialog("Cargar archivos", "Archivo key (*.key)|*.key", ".key");
            // A null or empty dialog result leaves the box's current text in place.
            if (FilePathKey != null && FilePathKey.Length > 0)
            {
                ebtnKeyFile.Text = FilePathKey;
            }
        }

        private void ebtnCertificateFile_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            // Same rule as the key picker: only a non-empty path replaces the text.
            var FilePathCer = CLS_FileAccess.PerformOpenFileDialog("Cargar archivos", "Archivo cer (*.cer)|*.cer", ".cer");
            if (FilePathCer != null)
            {
                if (FilePathCer.Length > 0)
                {
                    ebtnCertificateFile.Text = FilePathCer;
                }
            }
        }

        private void btnAceptar_Click(object sender, EventArgs e)
        {
            // Only checks for non-empty text. Whether the files exist or the password fits is
            // found out in UploadFiel and comes back as ERROR.
            if (ebtnKeyFile.Text != "" && ebtnCertificateFile.Text != "" && txtPassword.Text != "")
            {
                //Mostrar ProgressBar
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                // BEGIN disables events and shows the splash, and SHOWSPLASH then sets its
                // caption, so the order matters.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Verificando archivo FIEL" });

                // The handler returns at once. The outcome arrives later as FINISHED plus CLOSE,
                // or as ERROR.
                CallBack.RunMethod(new System.Threading.Thread(() => UploadFiel()));
            }
            else
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = "Todos los campos son obligatorios" });
            }
        }

        private void btnCancelar_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Runs on the background thread. It reads the three inputs, attaches both files to one
        /// FIEL record, and fills and saves that record from the certificate data. It reports only
        /// through CallBack and never returns a result.
        /// </summary>
        public void UploadFiel()
        {
            CLS_FielTemporalInfo InfoTemp = null;
            CLS_FielTemporalInfo InfoFiel = null;
            CLS_FielTemporal_BAL balFiel = new CLS_FielTemporal_BAL();
            CLS_CertificadoBAL Certibal = new CLS_CertificadoBAL();
            CLS_CertificadoInfo Infobal = new CLS_CertificadoInfo();

            try
            {
                Infobal.KeyFile = ebtnKeyFile.Text;
                Infobal.CetificateFile = ebtnCertificateFile.Text;
                Infobal.Password = txtPassword.Text;
                if (Infobal != null)
                {
                    this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Actualizando archivo FIEL" });

                    // This is the existing FIEL record, or null when none has been saved yet.
                    InfoTemp = new CLS_FielTemporal_BAL().GetFIELInfo();

                    // With no record, the files go to record 1; with a saved record whose Id is 7,
                    // they go to record 7, and that same object is filled and saved.
                    int id = (InfoTemp == null) ? 1 : InfoTemp.Id;

                    CLS_Book FielBook = new CLS_Book();
                    CLS_BookInfo info_fiel = new CLS_BookInfo();
                    {
                        // The book id, entity type "E", record id and field name together address
                        // each attachment slot.
                        info_fiel = FielBook.GetBook("Aud_FielTemporal");
                    }
                    CLS_FileFieldAttachmentBAL FFBAL;
                    string FileName;

                    //Obtener Rutas
                    FFBAL = new CLS_FileFieldAttachmentBAL();
                    FileName = FFBAL.GetFileName(info_fiel.Id, "E", id, "RutaCertificado");
                    FileName = FFBAL.GetFileName(info_fiel.Id, "E", id, "RutaKey");

                    //Actualizar Archivos
                    bool Resultado = FFBAL.UploadFile(info_fiel.Id, "E", id, "RutaCertificado", "LORVAVEX", Infobal.CetificateFile.ToString());
                    // Both uploads always run. If either returns false, ERROR is sent and the
                    // method returns, so FINISHED and CLOSE never fire and the form stays open.
                    bool Result = FFBAL.UploadFile(info_fiel.Id, "E", id, "RutaKey", "LORVAVEX", Infobal.KeyFile.ToString());


                    // Example: certificate true and key false makes this false, so the error
                    // branch runs.
                    if (Resultado && Result)
                    {
                        CLS_CompaniaBAL ComBAL = new CLS_CompaniaBAL();
                        CLS_CompaniaInfo InfoCom = ComBAL.GetCompaniaInfo();

                        //Obtener Datos del certificado
                        InfoFiel = new CLS_FielTemporal_BAL().GetFIELInfoByTempFile(id, Infobal.CetificateFile, Infobal.KeyFile, Infobal.Password);

                        //Actualizar Registro 

                        if (InfoTemp == null)
                        {
                            InfoTemp = new CLS_FielTemporalInfo();
                        }
                        // InfoFiel comes from reading the chosen files with the password. Its
                        // dates replace any earlier ones.
                        InfoTemp.ValidoDe = InfoFiel.ValidoDe;
                        InfoTemp.ValidoHasta = InfoFiel.ValidoHasta;
                        // The password is kept in ClavePrivada together with both paths.
                        InfoTemp.ClavePrivada = Infobal.Password;
                        InfoTemp.RutaCertificado = Infobal.CetificateFile;
                        InfoTemp.RutaKey = Infobal.KeyFile;
                        // The RFC is taken from the company info, not from the certificate.
                        InfoTemp.RFC = InfoCom.Rfc;
                        balFiel.Save(InfoTemp);
                    }
                    else
                    {
                        this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = "UploadFiel: No fue posible cargar los archivos FIEL" });
                        return;
                    }

                    //SPLASH Finaliza
                    this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
                    // FINISHED hides the splash and re-enables events before CLOSE closes the
                    // form.
                    this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "CLOSE" });
                }
            }
            catch (Exception ex)
            {
                // Any exception above ends here as an ERROR prefixed with "UploadFiel:", and the
                // form stays open for another attempt.
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("UploadFiel:{0}", ex.Message) });
            }
        }


        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                // Step strings not listed below do nothing.
                switch (e.Response.StepCustom)
                {
                    case "BEGIN":
                        // bEnableEvents stays false from BEGIN until ERROR or FINISHED sets it
                        // back to true.
                        bEnableEvents = false;
                        LoadingSplash.Show();
                        break;

                    case "SHOWSPLASH":
                        LoadingSplash.SetCaption(e.Response.MssgGral);
                        LoadingSplash.SetDescription(e.Response.MssgDet);
                        break;

                    case "ERROR":
                        bEnableEvents = true;
                        // The check matters because the validation branch in btnAceptar_Click
                        // sends ERROR without BEGIN, when the splash was never shown.
                        if (LoadingSplash.Visible)
                        {
                            LoadingSplash.Hide();
                        }
                        System.Windows.Forms.MessageBox.Show(string.Format("{0}", e.Response.MssgError), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                        break;
                    case "FINISHED":
                        bEnableEvents = true;
                        LoadingSplash.Hide();
                        break;
                    case "PROGRAMMESSAGE":
                        SetProgramMessage(e.Response.MssgGral);
                        break;

                    case "CLOSE":
                        this.Close();
                        break;
                }
            }
            catch (Exception er)
            {
                // Errors inside this handler are shown in a message box, not rethrown.
                System.Windows.Forms.MessageBox.Show(string.Format("CallBack_GralCallBack: {0}", er.Message), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        #endregion

        private void chkHide_CheckedChanged(object sender, System.EventArgs e)
        {
            // Checked masks the input with '*', and '\0' shows it as typed. The designer starts
            // with the box checked and '*' set, so the two agree at startup.
            if (chkHide.Checked == true)
            {
                txtPassword.Properties.PasswordChar = '*';
            }
            else
            {
                txtPassword.Properties.PasswordChar = '\0';
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the panel's controls and wires the Click, ButtonClick, CheckedChanged and Load
        /// handlers. Layout is suspended while the controls are added and resumed at the end.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANCE110010));
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.btnCancelar = new DevExpress.XtraEditors.SimpleButton();
            this.btnAceptar = new DevExpress.XtraEditors.SimpleButton();
            this.ebtnCertificateFile = new DevExpress.XtraEditors.ButtonEdit();
            this.ebtnKeyFile = new DevExpress.XtraEditors.ButtonEdit();
            this.txtPassword = new DevExpress.XtraEditors.TextEdit();
            this.chkHide = new DevExpress.XtraEditors.CheckEdit();
            this.LabelControl6 = new DevExpress.XtraEditors.LabelControl();
            this.LabelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.LabelControl5 = new DevExpress.XtraEditors.LabelControl();
            this.LabelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.LabelControl4 = new DevExpress.XtraEditors.LabelControl();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ebtnCertificateFile.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebtnKeyFile.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPassword.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkHide.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.MdiMergeStyle = DevExpress.XtraBars.Ribbon.RibbonMdiMergeStyle.Always;
            this.RibbonControl.Size = new System.Drawing.Size(566, 49);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.panelControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 49);
            this.ClientPanel.Size = new System.Drawing.Size(566, 314);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.btnCancelar);
            this.panelControl1.Controls.Add(this.btnAceptar);
            this.panelControl1.Controls.Add(this.ebtnCertificateFile);
            this.panelControl1.Controls.Add(this.ebtnKeyFile);
            this.panelControl1.Controls.Add(this.txtPassword);
            this.panelControl1.Controls.Add(this.chkHide);
            this.panelControl1.Controls.Add(this.LabelControl6);
            this.panelControl1.Controls.Add(this.LabelControl2);
            this.panelControl1.Controls.Add(this.LabelControl5);
            this.panelControl1.Controls.Add(this.LabelControl1);
            this.panelControl1.Controls.Add(this.LabelControl4);
            this.panelControl1.Location = new System.Drawing.Point(0, 0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(563, 314);
            this.panelControl1.TabIndex = 0;
            // 
            // btnCancelar
            // 
            this.btnCancelar.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("btnCancelar.ImageOptions.Image")));
            this.btnCancelar.Location = new System.Drawing.Point(404, 262);
            this.btnCancelar.Name = "btnCancelar";
            this.btnCancelar.Size = new System.Drawing.Size(102, 24);
            this.btnCancelar.TabIndex = 33;
            this.btnCancelar.Text = "&Cancelar";
            this.btnCancelar.Click += new System.EventHandler(this.btnCancelar_Click);
            // 
            // btnAceptar
            // 
            this.btnAceptar.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("btnAceptar.ImageOptions.Image")));
            this.btnAceptar.Location = new System.Drawing.Point(296, 262);
            this.btnAceptar.Name = "btnAceptar";
            this.btnAceptar.Size = new System.Drawing.Size(102, 24);
            this.btnAceptar.TabIndex = 32;
            this.btnAceptar.Text = "&Aceptar ";
            this.btnAceptar.Click += new System.EventHandler(this.btnAceptar_Click);
            // 
            // ebtnCertificateFile
            // 
            this.ebtnCertificateFile.Location = new System.Drawing.Point(116, 72);
            this.ebtnCertificateFile.Name = "ebtnCertificateFile";
            this.ebtnCertificateFile.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.ebtnCertificateFile.Size = new System.Drawing.Size(409, 20);
            this.ebtnCertificateFile.TabIndex = 31;
            this.ebtnCertificateFile.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.ebtnCertificateFile_ButtonClick);
            // 
            // ebtnKeyFile
            // 
            this.ebtnKeyFile.Location = new System.Drawing.Point(116, 181);
            this.ebtnKeyFile.Name = "ebtnKeyFile";
            this.ebtnKeyFile.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.ebtnKeyFile.Size = new System.Drawing.Size(409, 20);
            this.ebtnKeyFile.TabIndex = 30;
            this.ebtnKeyFile.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.ebtnKeyFile_ButtonClick);
            // 
            // txtPassword
            // 
            this.txtPassword.EditValue = "";
            this.txtPassword.Location = new System.Drawing.Point(268, 217);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.Properties.PasswordChar = '*';
            this.txtPassword.Size = new System.Drawing.Size(130, 20);
            this.txtPassword.TabIndex = 29;
            // 
            // chkHide
            // 
            this.chkHide.EditValue = true;
            this.chkHide.Location = new System.Drawing.Point(404, 218);
            this.chkHide.Name = "chkHide";
            this.chkHide.Properties.Caption = "Ocultar caracteres.";
            this.chkHide.Size = new System.Drawing.Size(121, 19);
            this.chkHide.TabIndex = 28;
            this.chkHide.CheckedChanged += new System.EventHandler(this.chkHide_CheckedChanged);
            // 
            // LabelControl6
            // 
            this.LabelControl6.Appearance.Options.UseTextOptions = true;
            this.LabelControl6.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap;
            this.LabelControl6.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical;
            this.LabelControl6.Location = new System.Drawing.Point(39, 216);
            this.LabelControl6.Name = "LabelControl6";
            this.LabelControl6.Size = new System.Drawing.Size(223, 20);
            this.LabelControl6.TabIndex = 27;
            this.LabelControl6.Text = "Indique la contraseña asignada al Certificado.";
            // 
            // LabelControl2
            // 
            this.LabelControl2.Location = new System.Drawing.Point(39, 184);
            this.LabelControl2.Name = "LabelControl2";
            this.LabelControl2.Size = new System.Drawing.Size(71, 13);
            this.LabelControl2.TabIndex = 26;
            this.LabelControl2.Text = "Llave Privada :";
            // 
            // LabelControl5
            // 
            this.LabelControl5.Appearance.Options.UseTextOptions = true;
            this.LabelControl5.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap;
            this.LabelControl5.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical;
            this.LabelControl5.Location = new System.Drawing.Point(39, 127);
            this.LabelControl5.Name = "LabelControl5";
            this.LabelControl5.Size = new System.Drawing.Size(486, 37);
            this.LabelControl5.TabIndex = 25;
            this.LabelControl5.Text = "Seleccione el archivo de llave privada para el certificado seleccionado. Archivo de llave privada con extensión (.key)";
            // 
            // LabelControl1
            // 
            this.LabelControl1.Location = new System.Drawing.Point(39, 75);
            this.LabelControl1.Name = "LabelControl1";
            this.LabelControl1.Size = new System.Drawing.Size(59, 13);
            this.LabelControl1.TabIndex = 24;
            this.LabelControl1.Text = "Certificado :";
            // 
            // LabelControl4
            // 
            this.LabelControl4.Appearance.Options.UseTextOptions = true;
            this.LabelControl4.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap;
            this.LabelControl4.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical;
            this.LabelControl4.Location = new System.Drawing.Point(39, 29);
            this.LabelControl4.Name = "LabelControl4";
            this.LabelControl4.Size = new System.Drawing.Size(486, 37);
            this.LabelControl4.TabIndex = 23;
            this.LabelControl4.Text = "Seleccione el archivo de Certificado de Sello Digital proporcionado por el SAT. Archivo de certificado con extensión (.cer)";
            // 
            // xANCE110010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(566, 394);
            this.Name = "xANCE110010";
            this.Text = "Alta FIEL";
            this.Load += new System.EventHandler(this.xANCE110001_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.panelControl1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ebtnCertificateFile.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebtnKeyFile.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPassword.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkHide.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
