/*
 * Builds the main ribbon window of an MDI application and runs two startup checks when it loads.
 * First it reads the last download date from the control log and raises a pinnable alert if it is
 * more than four whole days old. Then it validates the configuration and opens ConfigurationForm
 * modally when the settings are missing or either download folder is empty. The ribbon is
 * assembled in InitializeComponent from the ConfigurarBoton and CrearSuperTip helpers. Each
 * button's click handler passes one or two localized keys to MinetraNewMDIChild.
 */
using DevExpress.Utils.Frames;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Alerter;
using DevExpress.XtraBars.Ribbon;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.MinetraModules
{
    public sealed partial class MainForm : LORVAVEX.MINETRA.WinForms.MinetraMainMenuRibbonMDIForm
    {
        /// <summary>
        /// Container handed to the base form's disposal in Dispose; the check there tolerates it
        /// being null.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Each of the 16 buttons below is linked into exactly one ribbon group and has its own
        /// ItemClick handler.
        /// </summary>
        private DevExpress.XtraBars.BarButtonItem conBtnConfiguracionBl;
        private DevExpress.XtraBars.BarButtonItem btnSalir;
        private DevExpress.XtraBars.BarButtonItem conBtnRevisarListasInternas;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPageConfiguracion;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupConfiguracion;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPageRevision;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupRevision;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPagePrincipal;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupCatalogos;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPageListasInternas;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupListasInternas;
        private DevExpress.XtraBars.BarButtonItem btnRevisarListas;
        private DevExpress.XtraBars.BarButtonItem btnRevisarListasPEPs;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupProveedores;
        private DevExpress.XtraBars.BarButtonItem btnBancos;
        private DevExpress.XtraBars.BarButtonItem conBtnPoliticasAvisos;
        private DevExpress.XtraBars.BarButtonItem conBtnProveedoresOFAC;
        private DevExpress.XtraBars.BarButtonItem conBtnPersonaNatural;
        private DevExpress.XtraBars.BarButtonItem btnPFEPOFAC;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupPFEP;
        private DevExpress.XtraBars.BarButtonItem btnExceptions;
        private DevExpress.XtraBars.BarButtonItem btnExceptionsPEPs;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupExceptions;
        private DevExpress.XtraBars.BarButtonItem btnSoporte;
        private DevExpress.XtraBars.BarButtonItem btnNuevoCasoGestion;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPageSoporte;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupSoporte;
        private DevExpress.XtraBars.BarButtonItem btnAccion1;
        private DevExpress.XtraBars.BarButtonItem btnAccion2;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupAcciones;


        /// <summary>
        /// InitializeComponent also attaches MainFormLoad, so the startup checks run when the form
        /// is first loaded, not during construction.
        /// </summary>
        public MainForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Runs the stale-download alert and then the configuration check, in that order; the alert
        /// is shown even if the configuration dialog opens afterwards.
        /// </summary>
        private void MainFormLoad(object sender, EventArgs e)
        {
            // A null or empty result skips the alert entirely, which covers the case where no
            // download has been logged.
            String ultimaFechaDescarga = new CLS_BitacoraControl_LN_DAL().UltimaFechaDescarga();
            if (!String.IsNullOrEmpty(ultimaFechaDescarga))
            {
                AlertInfo info;
                // Convert.ToDateTime parses with the current culture and throws FormatException if
                // the logged text is not a date.
                DateTime fecha = Convert.ToDateTime(ultimaFechaDescarga);
                int dias = 0;
                // TimeSpan.Days truncates to whole days: 4 days 23 hours gives 4 and no alert,
                // while 5 days gives 5 and an alert; a future date gives a negative value and no
                // alert.
                dias = (DateTime.Now - fecha).Days;
                if (dias > 4)
                {
                    info = new AlertInfo(LocalizedText.a(966349739), string.Format(LocalizedText.a(966349704), dias));
                    info.Tag = 1;
                    // AlertControl delays are in milliseconds, so the alert stays up for 75
                    // seconds unless the user pins it.
                    MainAlertControl.AutoFormDelay = 75000;
                    MainAlertControl.ShowPinButton = true;
                    MainAlertControl.Show(this, info);
                }
            }

            CLS_ConfiguracionLNInfo info1 = new CLS_ConfiguracionLNInfo();
            CLS_ConfiguracionLNBAL obj = new CLS_ConfiguracionLNBAL();
            // If validation fails, only the information message box is shown and the stored
            // configuration is never read.
            bool resultado = obj.ValidateBook();
            if (resultado)
            {
                info1 = obj.GetGeneralConfigInfo();
                // A null configuration and a configuration missing either download folder are
                // handled the same way, by opening the modal configuration dialog.
                if (info1 == null)
                {
                    using (ConfigurationForm myForm = new ConfigurationForm())
                    {
                        myForm.ShowDialog();
                    }
                    return;
                }
                else
                {
                    // Both folders are required: for example, a set CSV folder with an empty XML
                    // folder still opens the dialog.
                    if ((string.IsNullOrEmpty(info1.DirDescargaCSV) || string.IsNullOrEmpty(info1.DirDescargaXML)))
                    {
                        using (ConfigurationForm myForm = new ConfigurationForm())
                        {
                            myForm.ShowDialog();
                        }
                        return;

                    }
                }
            }
            else
            {
                MessageBox.Show(LocalizedText.a(966349662), LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        private void conBtnConfiguracionBl_ItemClick(Object sender, ItemClickEventArgs e)
        {
            // Handlers that pass a single key open a child by that key alone; the two-key handlers
            // pass a shared first key and distinguish entries by the second.
            MinetraNewMDIChild(LocalizedText.a(966357971));
        }

        private void conBtnRevisarListasInternas_ItemClick(Object sender, ItemClickEventArgs e)
        {
            MinetraNewMDIChild(LocalizedText.a(966357991));
        }

        private void conBtnProveedoresOFAC_ItemClick(Object sender, ItemClickEventArgs e)
        {
            // The provider, natural-person, bank and policy buttons all pass the same first key
            // and differ only in the second.
            MinetraNewMDIChild(LocalizedText.a(966357958), LocalizedText.a(966349559));
        }

        private void conBtnPersonaNatural_ItemClick(Object sender, ItemClickEventArgs e)
        {
            MinetraNewMDIChild(LocalizedText.a(966357958), LocalizedText.a(966349515));
        }

        private void btnBancos_ItemClick(Object sender, ItemClickEventArgs e)
        {
            MinetraNewMDIChild(LocalizedText.a(966357958), LocalizedText.a(966349535));
        }

        private void conBtnPoliticasAvisos_ItemClick(Object sender, ItemClickEventArgs e)
        {
            MinetraNewMDIChild(LocalizedText.a(966357958), LocalizedText.a(966349491));
        }

        private void btnPFEPOFAC_ItemClick(Object sender, ItemClickEventArgs e)
        {
            MinetraNewMDIChild(LocalizedText.a(966357996), LocalizedText.a(966357304));
        }

        private void btnSalir_ItemClick(Object sender, ItemClickEventArgs e)
        {
            MinetraNewMDIChild(LocalizedText.a(966357948));
        }

        private void btnRevisarListas_ItemClick(Object sender, ItemClickEventArgs e)
        {
            MinetraNewMDIChild(LocalizedText.a(966357930));
        }

        private void btnRevisarListasPEPs_ItemClick(Object sender, ItemClickEventArgs e)
        {
            MinetraNewMDIChild(LocalizedText.a(966357943));
        }

        private void btnExceptions_ItemClick(Object sender, ItemClickEventArgs e)
        {
            MinetraNewMDIChild(LocalizedText.a(966357897));
        }

        private void btnExceptionsPEPs_ItemClick(Object sender, ItemClickEventArgs e)
        {
            MinetraNewMDIChild(LocalizedText.a(966357910));
        }

        private void btnSoporte_ItemClick(object sender, ItemClickEventArgs e)
        {
            MinetraNewMDIChild(LocalizedText.a(966357740), LocalizedText.a(966349447));
        }

        private void btnNuevoCasoGestion_ItemClick(object sender, ItemClickEventArgs e)
        {
            MinetraNewMDIChild(LocalizedText.a(966357740), LocalizedText.a(966349467));
        }

        private void btnAccion1_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Passes the same second key as btnPFEPOFAC_ItemClick, but with a different first key.
            MinetraNewMDIChild(LocalizedText.a(966357753), LocalizedText.a(966357304));
        }

        private void btnAccion2_ItemClick(object sender, ItemClickEventArgs e)
        {
            MinetraNewMDIChild(LocalizedText.a(966357753), LocalizedText.a(966357270));
        }

        private void MainRibbonControl_Click(Object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Releases the designer container only on explicit disposal, then always lets the base
        /// form release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Items are added in display order: title, indented body, an optional separator, then a
        /// footer whose text is the same for every tooltip. Every button passes true for the
        /// separator except btnNuevoCasoGestion.
        /// </summary>
        private static DevExpress.Utils.SuperToolTip CrearSuperTip(string titulo, string texto, bool conSeparador)
        {
            DevExpress.Utils.SuperToolTip superToolTip = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipFooterItem = new DevExpress.Utils.ToolTipTitleItem();
            toolTipTitleItem.Text = titulo;
            toolTipItem.LeftIndent = 6;
            toolTipItem.Text = texto;
            toolTipFooterItem.LeftIndent = 6;
            toolTipFooterItem.Text = LocalizedText.a(966350291);
            superToolTip.Items.Add(toolTipTitleItem);
            superToolTip.Items.Add(toolTipItem);
            if (conSeparador)
            {
                superToolTip.Items.Add(new DevExpress.Utils.ToolTipSeparatorItem());
            }
            superToolTip.Items.Add(toolTipFooterItem);
            return superToolTip;
        }

        /// <summary>
        /// Sets the caption, item Id, index into the LargeImage collection, name and Large ribbon
        /// style. A caller that needs another style must assign it afterwards, as
        /// conBtnProveedoresOFAC does with All. The Ids used, 49 to 64, each appear once and stay
        /// below the ribbon's MaxItemId of 65.
        /// </summary>
        private static void ConfigurarBoton(DevExpress.XtraBars.BarButtonItem boton, string caption, int id, int largeImageIndex, string name)
        {
            boton.Caption = caption;
            boton.Id = id;
            boton.ImageOptions.LargeImageIndex = largeImageIndex;
            boton.Name = name;
            boton.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        }

        /// <summary>
        /// Creates every page, group and button first, then configures them between
        /// BeginInit/SuspendLayout and EndInit/ResumeLayout, so the ribbon and image collections
        /// apply the whole setup at once. The order of pages in Pages.AddRange sets the tab order,
        /// with ribbonPagePrincipal and its five groups first. The LargeImageIndex values passed to
        /// ConfigurarBoton refer to positions in the LargeImage collection keyed here.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.ribbonPageConfiguracion = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroupConfiguracion = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.conBtnConfiguracionBl = new DevExpress.XtraBars.BarButtonItem();
            this.btnSalir = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageRevision = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroupRevision = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.btnRevisarListas = new DevExpress.XtraBars.BarButtonItem();
            this.btnRevisarListasPEPs = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPagePrincipal = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroupCatalogos = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.btnBancos = new DevExpress.XtraBars.BarButtonItem();
            this.conBtnPoliticasAvisos = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroupProveedores = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.conBtnProveedoresOFAC = new DevExpress.XtraBars.BarButtonItem();
            this.conBtnPersonaNatural = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroupPFEP = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.btnPFEPOFAC = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroupExceptions = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.btnExceptions = new DevExpress.XtraBars.BarButtonItem();
            this.btnExceptionsPEPs = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroupAcciones = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.btnAccion1 = new DevExpress.XtraBars.BarButtonItem();
            this.btnAccion2 = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageListasInternas = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroupListasInternas = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.conBtnRevisarListasInternas = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageSoporte = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroupSoporte = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.btnSoporte = new DevExpress.XtraBars.BarButtonItem();
            this.btnNuevoCasoGestion = new DevExpress.XtraBars.BarButtonItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SmallImageStatus)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MainApplicationMenu)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationCaption = LocalizedText.a(966357405);
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
                this.conBtnConfiguracionBl,
                this.btnSalir,
                this.conBtnRevisarListasInternas,
                this.btnRevisarListas,
                this.btnRevisarListasPEPs,
                this.btnBancos,
                this.conBtnPoliticasAvisos,
                this.conBtnProveedoresOFAC,
                this.conBtnPersonaNatural,
                this.btnPFEPOFAC,
                this.btnExceptions,
                this.btnExceptionsPEPs,
                this.btnSoporte,
                this.btnNuevoCasoGestion,
                this.btnAccion1,
                this.btnAccion2});
            this.RibbonControl.MaxItemId = 65;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
                this.ribbonPagePrincipal,
                this.ribbonPageConfiguracion,
                this.ribbonPageRevision,
                this.ribbonPageSoporte,
                this.ribbonPageListasInternas});
            this.RibbonControl.Size = new System.Drawing.Size(1004, 143);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            this.RibbonControl.Click += new System.EventHandler(this.MainRibbonControl_Click);
            // 
            // LargeImage
            // 
            this.LargeImage.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject(LocalizedText.a(966349423))));
            this.LargeImage.Images.SetKeyName(0, LocalizedText.a(966349386));
            this.LargeImage.Images.SetKeyName(1, LocalizedText.a(966349348));
            this.LargeImage.Images.SetKeyName(2, LocalizedText.a(966349320));
            this.LargeImage.Images.SetKeyName(3, LocalizedText.a(966349292));
            this.LargeImage.Images.SetKeyName(4, LocalizedText.a(966349260));
            this.LargeImage.Images.SetKeyName(5, LocalizedText.a(966349235));
            this.LargeImage.Images.SetKeyName(6, LocalizedText.a(966349212));
            this.LargeImage.Images.SetKeyName(7, LocalizedText.a(966349174));
            this.LargeImage.Images.SetKeyName(8, LocalizedText.a(966349129));
            this.LargeImage.Images.SetKeyName(9, LocalizedText.a(966349150));
            this.LargeImage.Images.SetKeyName(10, LocalizedText.a(966349115));
            this.LargeImage.Images.SetKeyName(11, LocalizedText.a(966349074));
            this.LargeImage.Images.SetKeyName(12, LocalizedText.a(966349043));
            this.LargeImage.Images.SetKeyName(13, LocalizedText.a(966349000));
            this.LargeImage.Images.SetKeyName(14, LocalizedText.a(966348971));
            this.LargeImage.Images.SetKeyName(15, LocalizedText.a(966348935));
            this.LargeImage.Images.SetKeyName(16, LocalizedText.a(966348911));
            this.LargeImage.Images.SetKeyName(17, LocalizedText.a(966348870));
            this.LargeImage.Images.SetKeyName(18, LocalizedText.a(966348890));
            this.LargeImage.Images.SetKeyName(19, LocalizedText.a(966348841));
            this.LargeImage.Images.SetKeyName(20, LocalizedText.a(966348860));
            this.LargeImage.Images.SetKeyName(21, LocalizedText.a(966348817));
            this.LargeImage.Images.SetKeyName(22, LocalizedText.a(966350825));
            this.LargeImage.Images.SetKeyName(23, LocalizedText.a(966350843));
            this.LargeImage.Images.SetKeyName(24, LocalizedText.a(966350788));
            this.LargeImage.Images.SetKeyName(25, LocalizedText.a(966350811));
            this.LargeImage.Images.SetKeyName(26, LocalizedText.a(966350763));
            this.LargeImage.Images.SetKeyName(27, LocalizedText.a(966350777));
            this.LargeImage.Images.SetKeyName(28, LocalizedText.a(966350734));
            this.LargeImage.Images.SetKeyName(29, LocalizedText.a(966350693));
            this.LargeImage.Images.SetKeyName(30, LocalizedText.a(966350659));
            this.LargeImage.Images.SetKeyName(31, LocalizedText.a(966350678));
            this.LargeImage.Images.SetKeyName(32, LocalizedText.a(966350659));
            this.LargeImage.Images.SetKeyName(33, LocalizedText.a(966350678));
            // 
            // SmallImageStatus
            // 
            this.SmallImageStatus.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject(LocalizedText.a(966350632))));
            this.SmallImageStatus.Images.SetKeyName(0, LocalizedText.a(966350605));
            this.SmallImageStatus.Images.SetKeyName(1, LocalizedText.a(966349129));
            this.SmallImageStatus.Images.SetKeyName(2, LocalizedText.a(966350566));
            this.SmallImageStatus.Images.SetKeyName(3, LocalizedText.a(966350581));
            this.SmallImageStatus.Images.SetKeyName(4, LocalizedText.a(966350536));
            this.SmallImageStatus.Images.SetKeyName(5, LocalizedText.a(966350505));
            this.SmallImageStatus.Images.SetKeyName(6, LocalizedText.a(966350466));
            // 
            // XtraMinetraToolBar1
            // 
            this.XtraMinetraToolBar1.Location = new System.Drawing.Point(957, 143);
            this.XtraMinetraToolBar1.Size = new System.Drawing.Size(47, 276);
            // 
            // ribbonPageConfiguracion
            // 
            this.ribbonPageConfiguracion.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
                this.ribbonPageGroupConfiguracion});
            this.ribbonPageConfiguracion.Name = LocalizedText.a(966352978);
            this.ribbonPageConfiguracion.Text = LocalizedText.a(966350483);
            // 
            // ribbonPageGroupConfiguracion
            // 
            this.ribbonPageGroupConfiguracion.ItemLinks.Add(this.conBtnConfiguracionBl);
            this.ribbonPageGroupConfiguracion.ItemLinks.Add(this.btnSalir);
            this.ribbonPageGroupConfiguracion.Name = LocalizedText.a(966352928);
            this.ribbonPageGroupConfiguracion.Text = LocalizedText.a(966350436);
            // 
            // conBtnConfiguracionBl
            // 
            ConfigurarBoton(this.conBtnConfiguracionBl, LocalizedText.a(966350401), 49, 20, LocalizedText.a(966350429));
            this.conBtnConfiguracionBl.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.conBtnConfiguracionBl_ItemClick);
            // 
            // btnSalir
            // 
            ConfigurarBoton(this.btnSalir, LocalizedText.a(966353423), 50, 13, LocalizedText.a(966350396));
            this.btnSalir.SuperTip = CrearSuperTip(LocalizedText.a(966353423), LocalizedText.a(966350360), true);
            this.btnSalir.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnSalir_ItemClick);
            // 
            // ribbonPageRevision
            // 
            this.ribbonPageRevision.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
                this.ribbonPageGroupRevision});
            this.ribbonPageRevision.Name = LocalizedText.a(966350242);
            this.ribbonPageRevision.Text = LocalizedText.a(966350256);
            // 
            // ribbonPageGroupRevision
            // 
            this.ribbonPageGroupRevision.ItemLinks.Add(this.btnRevisarListas);
            this.ribbonPageGroupRevision.ItemLinks.Add(this.btnRevisarListasPEPs);
            this.ribbonPageGroupRevision.Name = LocalizedText.a(966350213);
            this.ribbonPageGroupRevision.Text = LocalizedText.a(966350238);
            // 
            // btnRevisarListas
            // 
            ConfigurarBoton(this.btnRevisarListas, LocalizedText.a(966358729), 52, 6, LocalizedText.a(966350190));
            this.btnRevisarListas.SuperTip = CrearSuperTip(LocalizedText.a(966358729), LocalizedText.a(966350159), true);
            this.btnRevisarListas.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnRevisarListas_ItemClick);
            // 
            // btnRevisarListasPEPs
            // 
            ConfigurarBoton(this.btnRevisarListasPEPs, LocalizedText.a(966350120), 53, 6, LocalizedText.a(966350137));
            this.btnRevisarListasPEPs.SuperTip = CrearSuperTip(LocalizedText.a(966350120), LocalizedText.a(966350101), true);
            this.btnRevisarListasPEPs.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnRevisarListasPEPs_ItemClick);
            // 
            // ribbonPagePrincipal
            // 
            this.ribbonPagePrincipal.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
                this.ribbonPageGroupCatalogos,
                this.ribbonPageGroupProveedores,
                this.ribbonPageGroupPFEP,
                this.ribbonPageGroupExceptions,
                this.ribbonPageGroupAcciones});
            this.ribbonPagePrincipal.Name = LocalizedText.a(966350065);
            this.ribbonPagePrincipal.Text = LocalizedText.a(966350023);
            // 
            // ribbonPageGroupCatalogos
            // 
            this.ribbonPageGroupCatalogos.ItemLinks.Add(this.btnBancos);
            this.ribbonPageGroupCatalogos.ItemLinks.Add(this.conBtnPoliticasAvisos);
            this.ribbonPageGroupCatalogos.Name = LocalizedText.a(966350036);
            this.ribbonPageGroupCatalogos.Text = LocalizedText.a(966349997);
            // 
            // btnBancos
            // 
            ConfigurarBoton(this.btnBancos, LocalizedText.a(966349966), 54, 25, LocalizedText.a(966349935));
            this.btnBancos.SuperTip = CrearSuperTip(LocalizedText.a(966349901), LocalizedText.a(966349875), true);
            this.btnBancos.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnBancos_ItemClick);
            // 
            // conBtnPoliticasAvisos
            // 
            ConfigurarBoton(this.conBtnPoliticasAvisos, LocalizedText.a(966351754), 55, 24, LocalizedText.a(966351722));
            this.conBtnPoliticasAvisos.SuperTip = CrearSuperTip(LocalizedText.a(966351692), LocalizedText.a(966351667), true);
            this.conBtnPoliticasAvisos.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.conBtnPoliticasAvisos_ItemClick);
            // 
            // ribbonPageGroupProveedores
            // 
            this.ribbonPageGroupProveedores.ItemLinks.Add(this.conBtnProveedoresOFAC);
            this.ribbonPageGroupProveedores.ItemLinks.Add(this.conBtnPersonaNatural);
            this.ribbonPageGroupProveedores.Name = LocalizedText.a(966351497);
            this.ribbonPageGroupProveedores.Text = LocalizedText.a(966351458);
            // 
            // conBtnProveedoresOFAC
            // 
            ConfigurarBoton(this.conBtnProveedoresOFAC, LocalizedText.a(966349966), 56, 22, LocalizedText.a(966351481));
            this.conBtnProveedoresOFAC.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.False;
            this.conBtnProveedoresOFAC.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.All;
            this.conBtnProveedoresOFAC.SuperTip = CrearSuperTip(LocalizedText.a(966349966), LocalizedText.a(966351393), true);
            this.conBtnProveedoresOFAC.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.conBtnProveedoresOFAC_ItemClick);
            // 
            // conBtnPersonaNatural
            // 
            ConfigurarBoton(this.conBtnPersonaNatural, LocalizedText.a(966351255), 57, 23, LocalizedText.a(966351216));
            this.conBtnPersonaNatural.SuperTip = CrearSuperTip(LocalizedText.a(966351754), LocalizedText.a(966351199), true);
            this.conBtnPersonaNatural.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.conBtnPersonaNatural_ItemClick);
            // 
            // ribbonPageGroupPFEP
            // 
            this.ribbonPageGroupPFEP.ItemLinks.Add(this.btnPFEPOFAC);
            this.ribbonPageGroupPFEP.Name = LocalizedText.a(966350988);
            this.ribbonPageGroupPFEP.Text = LocalizedText.a(966350949);
            // 
            // btnPFEPOFAC
            // 
            ConfigurarBoton(this.btnPFEPOFAC, LocalizedText.a(966350968), 58, 21, LocalizedText.a(966350935));
            this.btnPFEPOFAC.SuperTip = CrearSuperTip(LocalizedText.a(966350898), LocalizedText.a(966350856), true);
            this.btnPFEPOFAC.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnPFEPOFAC_ItemClick);
            // 
            // ribbonPageGroupExceptions
            // 
            this.ribbonPageGroupExceptions.ItemLinks.Add(this.btnExceptions);
            this.ribbonPageGroupExceptions.ItemLinks.Add(this.btnExceptionsPEPs);
            this.ribbonPageGroupExceptions.Name = LocalizedText.a(966352820);
            this.ribbonPageGroupExceptions.Text = LocalizedText.a(966352781);
            // 
            // btnExceptions
            // 
            ConfigurarBoton(this.btnExceptions, LocalizedText.a(966352797), 59, 26, LocalizedText.a(966352760));
            this.btnExceptions.SuperTip = CrearSuperTip(LocalizedText.a(966352797), LocalizedText.a(966352728), true);
            this.btnExceptions.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnExceptions_ItemClick);
            // 
            // btnExceptionsPEPs
            // 
            ConfigurarBoton(this.btnExceptionsPEPs, LocalizedText.a(966352579), 60, 27, LocalizedText.a(966352599));
            this.btnExceptionsPEPs.SuperTip = CrearSuperTip(LocalizedText.a(966352579), LocalizedText.a(966352567), true);
            this.btnExceptionsPEPs.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnExceptionsPEPs_ItemClick);
            // 
            // ribbonPageGroupAcciones
            // 
            this.ribbonPageGroupAcciones.ItemLinks.Add(this.btnAccion1);
            this.ribbonPageGroupAcciones.ItemLinks.Add(this.btnAccion2);
            this.ribbonPageGroupAcciones.Name = LocalizedText.a(966352458);
            this.ribbonPageGroupAcciones.Text = LocalizedText.a(966352427);
            // 
            // btnAccion1
            // 
            ConfigurarBoton(this.btnAccion1, LocalizedText.a(966352443), 63, 30, LocalizedText.a(966352353));
            this.btnAccion1.SuperTip = CrearSuperTip(LocalizedText.a(966352323), LocalizedText.a(966352296), true);
            this.btnAccion1.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnAccion1_ItemClick);
            // 
            // btnAccion2
            // 
            ConfigurarBoton(this.btnAccion2, LocalizedText.a(966352204), 64, 31, LocalizedText.a(966352185));
            this.btnAccion2.SuperTip = CrearSuperTip(LocalizedText.a(966352154), LocalizedText.a(966352070), true);
            this.btnAccion2.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnAccion2_ItemClick);
            // 
            // ribbonPageListasInternas
            // 
            this.ribbonPageListasInternas.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
                this.ribbonPageGroupListasInternas});
            this.ribbonPageListasInternas.Name = LocalizedText.a(966351977);
            this.ribbonPageListasInternas.Text = LocalizedText.a(966351999);
            // 
            // ribbonPageGroupListasInternas
            // 
            this.ribbonPageGroupListasInternas.ItemLinks.Add(this.conBtnRevisarListasInternas);
            this.ribbonPageGroupListasInternas.Name = LocalizedText.a(966351949);
            this.ribbonPageGroupListasInternas.Text = LocalizedText.a(966351910);
            // 
            // conBtnRevisarListasInternas
            // 
            ConfigurarBoton(this.conBtnRevisarListasInternas, LocalizedText.a(966351916), 51, 7, LocalizedText.a(966351887));
            this.conBtnRevisarListasInternas.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.conBtnRevisarListasInternas_ItemClick);
            // 
            // ribbonPageSoporte
            // 
            this.ribbonPageSoporte.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
                this.ribbonPageGroupSoporte});
            this.ribbonPageSoporte.Name = LocalizedText.a(966345711);
            this.ribbonPageSoporte.Text = LocalizedText.a(966345670);
            // 
            // ribbonPageGroupSoporte
            // 
            this.ribbonPageGroupSoporte.ItemLinks.Add(this.btnSoporte);
            this.ribbonPageGroupSoporte.ItemLinks.Add(this.btnNuevoCasoGestion);
            this.ribbonPageGroupSoporte.Name = LocalizedText.a(966345684);
            this.ribbonPageGroupSoporte.Text = LocalizedText.a(966345654);
            // 
            // btnSoporte
            // 
            ConfigurarBoton(this.btnSoporte, LocalizedText.a(966345607), 61, 28, LocalizedText.a(966345581));
            this.btnSoporte.SuperTip = CrearSuperTip(LocalizedText.a(966345607), LocalizedText.a(966345555), true);
            this.btnSoporte.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnSoporte_ItemClick);
            // 
            // btnNuevoCasoGestion
            // 
            ConfigurarBoton(this.btnNuevoCasoGestion, LocalizedText.a(966345470), 62, 29, LocalizedText.a(966345380));
            this.btnNuevoCasoGestion.SuperTip = CrearSuperTip(LocalizedText.a(966345470), LocalizedText.a(966345353), false);
            this.btnNuevoCasoGestion.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnNuevoCasoGestion_ItemClick);
            // 
            // MainForm
            // 
            this.Appearance.Image = ((System.Drawing.Image)(resources.GetObject(LocalizedText.a(966345275))));
            this.Appearance.Options.UseImage = true;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1004, 450);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.Location = new System.Drawing.Point(0, 0);
            this.Name = LocalizedText.a(966345241);
            this.Text = LocalizedText.a(966345192);
            this.Load += new System.EventHandler(this.MainFormLoad);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImage)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SmallImageStatus)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MainApplicationMenu)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

    }
}
