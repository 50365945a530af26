/*
 * A three-page setup wizard that prepares and installs a Windows service, then can start it when
 * the wizard finishes. Moving forward from the configuration page starts ProcessService on a
 * background thread while FirstInstall is true. That method stops the installed service, closes
 * running monitor windows, checks existing requests, saves the settings from the embedded control,
 * copies files to the install folder, and reinstalls the service. Each step sends a step code
 * through _CallBack to CallBack_GralCallBack, which drives the loading splash and jumps to the
 * completion page on FINISHED. _Monitor and FirstInstall are shared between the UI handlers and
 * the background steps.
 */
using AuditaNET.Classes;
using AuditaNET.Controls;
using AuditaNET.Properties;
using DevExpress.Utils;
using DevExpress.Utils.Svg;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraWizard;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Windows.Forms;

namespace AuditaNET.Forms.SATWSProcess
{
    public class xANC740010 : eBookGeneralRibbonForm
    {
        #region Variables
        /// <summary>
        /// Loaded from the saved config file during the copy step, then reused by InstallService
        /// and StartService to read the install folder.
        /// </summary>
        MonitorSAT _Monitor;
        /// <summary>
        /// Compared with the part of each AuditaNET process window title before the first '|' to
        /// find running monitor windows that must be closed.
        /// </summary>
        string Tag = "Monitor Solicitudes SAT (WS)";
        CLS_BackgroundCallBack _CallBack;
        CTRL_LoadingSplash _Splash;
        /// <summary>
        /// Copied from the config control at load. While it is true, going forward from the config
        /// page is refused and starts setup instead. FINISHED clears it, so later forward moves
        /// pass.
        /// </summary>
        bool FirstInstall;
        #endregion

        #region Constructor
        public xANC740010()
        {
            InitializeComponent();
        }
        #endregion

        #region Eventos
        /// <summary>
        /// Must run before the config page validates, because that handler uses _CallBack and
        /// _Splash created here.
        /// </summary>
        private void xANC740010_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = Name;
                _CallBack = new CLS_BackgroundCallBack();
                _CallBack.GralCallBack += CallBack_GralCallBack;
                _Splash = new CTRL_LoadingSplash(this);
                FirstInstall = ctrL_ConfigMonitor1.IsFirstInstall;
            }
            catch (Exception ex)
            {
                MessageBox.Show("xANC740010_Load: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }

        }
        #region CallBack
        /// <summary>
        /// Translates background step codes into UI state. Unknown codes are ignored.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "SHOW_LOADING":
                        {
                            bEnableEvents = false;
                            // Only non-blank texts replace the splash texts. A later SHOW_LOADING
                            // that carries only MssgDet keeps the caption "Espere un momento" set
                            // by the first step.
                            if (!string.IsNullOrWhiteSpace(e.Response.MssgGral))
                                _Splash.SetCaption(e.Response.MssgGral);
                            if (!string.IsNullOrWhiteSpace(e.Response.MssgDet))
                                _Splash.SetDescription(e.Response.MssgDet);

                            if (!_Splash.Visible)
                                _Splash.Visible = true;
                            break;
                        }
                    case "HIDE_LOADING":
                        {
                            bEnableEvents = true;
                            if (_Splash.Visible)
                                _Splash.Visible = false;
                            break;
                        }
                    case "ERROR":
                        {
                            bEnableEvents = true;
                            // A null error text shows an empty message box instead of failing.
                            MessageBox.Show(e.Response.MssgError ?? "", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            if (_Splash.Visible)
                                _Splash.Visible = false;
                            break;
                        }
                    case "FINISHED":
                        {
                            // bEnableEvents is not restored here. The HIDE_LOADING that
                            // ProcessService sends afterwards in its finally block resets it and
                            // hides the splash.
                            MessageBox.Show(e.Response.MssgGral ?? "", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            FirstInstall = false;
                            // Changes the page in code because the forward move that started setup
                            // was rejected.
                            WizardControl.SelectedPage = (CompletionWizardPage)completionWizardPage1;
                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("CallBack_GralCallBack: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
        #endregion
        /// <summary>
        /// For example, when FirstInstall is true, pressing Next starts the setup thread and sets
        /// e.Valid to false, so the page stays put until FINISHED moves on. When FirstInstall is
        /// false, Next passes without any setup. Moving back is never checked.
        /// </summary>
        private void ConfigWizardPage_PageValidating(object sender, WizardPageValidatingEventArgs e)
        {
            try
            {
                if (e.Direction == Direction.Forward)
                {
                    if (FirstInstall)
                        _CallBack.RunMethod(new Thread(() => ProcessService()));
                    e.Valid = !FirstInstall;
                }
            }
            catch { throw; }
        }
        /// <summary>
        /// The check box defaults to checked in the designer. If StartService throws, the success
        /// message is skipped and the error text is shown instead.
        /// </summary>
        private void WizardControl_FinishClick(object sender, CancelEventArgs e)
        {
            try
            {
                if (StartServiceCheckEdit.Checked)
                {
                    StartService();
                    MessageBox.Show("Servicio iniciado correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("WizardControl_FinishClick: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
        #endregion

        #region Functions
        //Instalar el servicio
        private void InstallService()
        {
            // Reloads the config only if the file exists. Otherwise it keeps the _Monitor loaded
            // in CopiarArchivosServicio.
            string cStrPathConfigFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Resources.ConfigMonitorSatFileName);
            if (File.Exists(cStrPathConfigFile))
                _Monitor = MonitorSAT.LoadFromFile(cStrPathConfigFile);
            // The static servicePath is assigned before each service operation, here and in
            // StartService.
            CLS_GeneralFunctions_BAL.servicePath = _Monitor.Configuracion.RutaInstalacion;
            CLS_GeneralFunctions_BAL.InstallService();
        }
        /// <summary>
        /// Starts the installed service using the install folder from the config.
        /// </summary>
        private void StartService()
        {
            // _Monitor is set by an earlier ProcessService run; otherwise it is loaded from the saved file.
            if (_Monitor == null)
                _Monitor = MonitorSAT.LoadFromFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Resources.ConfigMonitorSatFileName));
            CLS_GeneralFunctions_BAL.servicePath = _Monitor.Configuracion.RutaInstalacion;
            CLS_GeneralFunctions_BAL.StartService();
        }
        #region BackGround
        /// <summary>
        /// The order matters: the config is saved before files are copied, and files are copied
        /// before the service is reinstalled, so the installed folder holds the current settings.
        /// Any exception becomes an ERROR event, and HIDE_LOADING is always sent last, even after
        /// FINISHED or an early return.
        /// </summary>
        private void ProcessService()
        {
            try
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgGral = "Espere un momento", MssgDet = "Deteniendo servicios..." });
                // Stops the service only when it is both installed and running.
                if (CLS_GeneralFunctions_BAL.IsServiceInstalled() && CLS_GeneralFunctions_BAL.IsServiceRunning())
                    CLS_GeneralFunctions_BAL.StopService();
                
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgDet = "Cerrando Monitor SAT" });
                VerificarSiExistMonitorRunning();

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgDet = "Verificando solicitudes existentes..." });
                CLS_SolicitudUsuario_BAL.ValidarSolicitudesSatExistentes();

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgDet = "Guardando configuración..." });
                // If saving fails, setup ends without FINISHED. FirstInstall stays true, so the
                // user stays on the config page and can press Next again.
                if (!ctrL_ConfigMonitor1.Save(false))
                    return;

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgDet = "Copiando archivos..." });
                CopiarArchivosServicio();

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgDet = "Instalando servicio..." });
                // An existing service is uninstalled first, so the new registration uses the
                // current install folder.
                if (CLS_GeneralFunctions_BAL.IsServiceInstalled())
                {
                    CLS_GeneralFunctions_BAL.UninstallService();
                    InstallService();
                }
                else
                {
                    InstallService();
                }
                
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", MssgGral = "Configuración completa" });
            }
            catch (Exception ex)
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError =ex.Message});
            }
            finally
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDE_LOADING" });
            }
        }
        /// <summary>
        /// Copies the DLLs listed for this program, matched by name without regard to case, plus
        /// two fixed system files and the config file, from the application folder into the install
        /// folder. It creates the folder first if needed. Any failure is rethrown with the method
        /// name as a prefix.
        /// </summary>
        private void CopiarArchivosServicio()
        {
            try
            {
                string CurrentPath = AppDomain.CurrentDomain.BaseDirectory;
                List<CLS_ProductsDLL.SateliteInfo> Lstsatelite = CLS_ProductsDLL.LoadXML().FindAll(x => x.NameSatelite.Equals(Properties.Resources.ProgramName, StringComparison.CurrentCultureIgnoreCase));

                if (Lstsatelite != null && Lstsatelite.Count >= 0)
                {
                    string cStrPathConfigFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Resources.ConfigMonitorSatFileName);
                    // Loaded after ctrL_ConfigMonitor1.Save, so it reflects the settings just
                    // saved.
                    _Monitor = MonitorSAT.LoadFromFile(cStrPathConfigFile);

                    if (!Directory.Exists(_Monitor.Configuracion.RutaInstalacion))
                        Directory.CreateDirectory(_Monitor.Configuracion.RutaInstalacion);

                    foreach (CLS_ProductsDLL.SateliteInfo cSatelite in Lstsatelite)
                    {
                        string PathOrigin = Path.Combine(CurrentPath, cSatelite.NameDll);
                        CopiarArchivo(cSatelite.NameDll, PathOrigin, _Monitor.Configuracion.RutaInstalacion);
                    }

                    string PathOriginLorvavex = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Lorvavex.sys");
                    CopiarArchivo("Lorvavex.sys", PathOriginLorvavex, _Monitor.Configuracion.RutaInstalacion);

                    string PathOriginMinetraCorp = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MinetraCorp.sys");
                    CopiarArchivo("MinetraCorp.sys", PathOriginMinetraCorp, _Monitor.Configuracion.RutaInstalacion);

                    string PathOriginConfig = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Resources.ConfigMonitorSatFileName);
                    // The install folder gets its own copy of the config file.
                    CopiarArchivo(Resources.ConfigMonitorSatFileName, PathOriginConfig, _Monitor.Configuracion.RutaInstalacion);
                }
            }
            catch (Exception ex) { throw new Exception("CopiarArchivosServicio: " + ex.Message); }
        }
        /// <summary>
        /// A missing source file is skipped without error. An existing target file is overwritten.
        /// </summary>
        private void CopiarArchivo(string FileName, string PathOrigin, string PathDestiny)
        {
            if (File.Exists(PathOrigin))
            {
                string Archivo = Path.Combine(PathDestiny, FileName);
                File.Copy(PathOrigin, Archivo, true);
            }
        }
        /// <summary>
        /// For example, a window titled "Monitor Solicitudes SAT (WS)|x" matches Tag. A title
        /// without '|' is compared as a whole, since Split always returns at least one element.
        /// </summary>
        private void VerificarSiExistMonitorRunning()
        {
            Process[] Procesos = Process.GetProcessesByName("AuditaNET");
            foreach (Process Proceso in Procesos)
            {
                string[] caption_proc = Proceso.MainWindowTitle.Split('|');
                if (Tag == caption_proc[0])
                {
                    Proceso.Kill();
                    // Each match is waited on until it exits before the next process is checked.
                    Proceso.WaitForExit();
                }
            }
        }
        #endregion
        #endregion

        #region Designer
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the welcome, config and completion pages. It also wires PageValidating,
        /// FinishClick and Load, and checks StartServiceCheckEdit by default.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC740010));
            this.WizardControl = new DevExpress.XtraWizard.WizardControl();
            this.welcomeWizardPage1 = new DevExpress.XtraWizard.WelcomeWizardPage();
            this.ConfigWizardPage = new DevExpress.XtraWizard.WizardPage();
            this.ctrL_ConfigMonitor1 = new AuditaNET.Controls.CTRL_ConfigMonitor();
            this.completionWizardPage1 = new DevExpress.XtraWizard.CompletionWizardPage();
            this.StartServiceCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.WizardControl)).BeginInit();
            this.WizardControl.SuspendLayout();
            this.ConfigWizardPage.SuspendLayout();
            this.completionWizardPage1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.StartServiceCheckEdit.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Left;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(800, 58);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.WizardControl);
            this.ClientPanel.Size = new System.Drawing.Size(800, 434);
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
            // WizardControl
            // 
            this.WizardControl.Controls.Add(this.welcomeWizardPage1);
            this.WizardControl.Controls.Add(this.ConfigWizardPage);
            this.WizardControl.Controls.Add(this.completionWizardPage1);
            this.WizardControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.WizardControl.Name = "WizardControl";
            this.WizardControl.Pages.AddRange(new DevExpress.XtraWizard.BaseWizardPage[] {
            this.welcomeWizardPage1,
            this.ConfigWizardPage,
            this.completionWizardPage1});
            this.WizardControl.Size = new System.Drawing.Size(800, 434);
            this.WizardControl.Text = "Configuración basica";
            this.WizardControl.FinishClick += new System.ComponentModel.CancelEventHandler(this.WizardControl_FinishClick);
            // 
            // welcomeWizardPage1
            // 
            this.welcomeWizardPage1.IntroductionText = "El asistente le ayudara a configurar el servicio de AuditaNet";
            this.welcomeWizardPage1.Name = "welcomeWizardPage1";
            this.welcomeWizardPage1.Size = new System.Drawing.Size(583, 302);
            // 
            // ConfigWizardPage
            // 
            this.ConfigWizardPage.Controls.Add(this.ctrL_ConfigMonitor1);
            this.ConfigWizardPage.DescriptionText = "Configure los parametros para el funcionamiento del servicio";
            this.ConfigWizardPage.Name = "ConfigWizardPage";
            this.ConfigWizardPage.Size = new System.Drawing.Size(768, 291);
            this.ConfigWizardPage.Text = "Configuracion basica.";
            this.ConfigWizardPage.PageValidating += new DevExpress.XtraWizard.WizardPageValidatingEventHandler(this.ConfigWizardPage_PageValidating);
            // 
            // ctrL_ConfigMonitor1
            // 
            this.ctrL_ConfigMonitor1.Location = new System.Drawing.Point(131, 3);
            this.ctrL_ConfigMonitor1.Name = "ctrL_ConfigMonitor1";
            this.ctrL_ConfigMonitor1.Size = new System.Drawing.Size(464, 285);
            this.ctrL_ConfigMonitor1.TabIndex = 0;
            // 
            // completionWizardPage1
            // 
            this.completionWizardPage1.Controls.Add(this.StartServiceCheckEdit);
            this.completionWizardPage1.Name = "completionWizardPage1";
            this.completionWizardPage1.Size = new System.Drawing.Size(583, 302);
            // 
            // StartServiceCheckEdit
            // 
            this.StartServiceCheckEdit.EditValue = true;
            this.StartServiceCheckEdit.Location = new System.Drawing.Point(19, 241);
            this.StartServiceCheckEdit.MenuManager = this.RibbonControl;
            this.StartServiceCheckEdit.Name = "StartServiceCheckEdit";
            this.StartServiceCheckEdit.Properties.Caption = "Iniciar servicio";
            this.StartServiceCheckEdit.Size = new System.Drawing.Size(264, 20);
            this.StartServiceCheckEdit.TabIndex = 0;
            // 
            // xANC740010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(800, 516);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANC740010.IconOptions.Icon")));
            this.Name = "xANC740010";
            this.Text = "Asistente de servicio";
            this.Load += new System.EventHandler(this.xANC740010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.WizardControl)).EndInit();
            this.WizardControl.ResumeLayout(false);
            this.ConfigWizardPage.ResumeLayout(false);
            this.completionWizardPage1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.StartServiceCheckEdit.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private DevExpress.XtraWizard.WizardControl WizardControl;
        private DevExpress.XtraWizard.WelcomeWizardPage welcomeWizardPage1;
        private DevExpress.XtraWizard.WizardPage ConfigWizardPage;
        private DevExpress.XtraWizard.CompletionWizardPage completionWizardPage1;
        private AuditaNET.Controls.CTRL_ConfigMonitor ctrL_ConfigMonitor1;
        private DevExpress.XtraEditors.CheckEdit StartServiceCheckEdit;
        #endregion
    }
}
