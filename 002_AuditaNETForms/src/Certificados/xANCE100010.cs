/*
 * Lists FIEL records in a grid and lets the user add one or fill in missing validity dates. Slow
 * work runs on new threads handed to CLS_BackgroundCallBack. The worker methods report progress by
 * firing step strings (BEGIN, SHOWSPLASH, REFRESHSOURCE, FINISHED, ERROR), and
 * CallBack_GralCallBack turns each step into splash, grid or message-box changes. The Load handler
 * must create the callback and the splash before any worker runs. Closing the add form reloads the
 * grid. The update button writes the certificate and key to a Temp folder, reads their validity
 * dates, saves them and deletes the files.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using System.IO;
using LORVAVEX.EVRERA.Controls;

namespace AuditaNET.Forms.Certificados
{

    public class xANCE100010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Created in the Load handler; every worker and handler goes through it, so calling them
        /// before Load runs would throw a NullReferenceException.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Shown on BEGIN, captioned on SHOWSPLASH and hidden on FINISHED or ERROR.
        /// </summary>
        private CTRL_LoadingSplash LoadingSplash;

        private IContainer components;

        public xANCE100010()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Shared by InitData and the final reload in BuscarFechaVigencia; BuscarFechaVigencia
        /// creates its own instances for the other calls.
        /// </summary>
        CLS_FielTemporal_BAL Fielbal = new CLS_FielTemporal_BAL();

        #region "Events"

        /// <summary>
        /// The handler is subscribed before RunMethod starts InitData, so the first events InitData
        /// fires already reach CallBack_GralCallBack.
        /// </summary>
        private void xANCE100001_Load(object sender, EventArgs e)
        {
            FormNameBarStaticItem.Caption = Name;
            CallBack = new CLS_BackgroundCallBack();
            CallBack.GralCallBack += CallBack_GralCallBack;

            LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Nubes, DevExpress.Utils.HorzAlignment.Default);

            CallBack.RunMethod(new System.Threading.Thread(() => InitData()));
        }

        /// <summary>
        /// The form opens non-modally; its FormClosed handler reloads the grid, so records added
        /// there appear without a manual refresh.
        /// </summary>
        private void barButtonItem1_ItemClick(object sender, ItemClickEventArgs e)
        {
            xANCE110010 frm = new xANCE110010();
            frm.FormClosed += frm_FormClosed;
            frm.Show();
        }

        private void barButtonItem2_ItemClick(object sender, ItemClickEventArgs e)
        {
            // BEGIN and SHOWSPLASH are fired here, before the thread starts, because
            // BuscarFechaVigencia does not fire BEGIN itself, unlike InitData.
            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Revisando fechas de vigencia Fiel" });
            CallBack.RunMethod(new System.Threading.Thread(() => BuscarFechaVigencia()));
        }

        void frm_FormClosed(object sender, FormClosedEventArgs e)
        {
            CallBack.RunMethod(new System.Threading.Thread(() => InitData()));
        }
        #endregion

        #region "Methods"
        /// <summary>
        /// Loads all FIEL rows and enables the update button if any row lacks a ValidoDe value. For
        /// example, with three rows where one has a blank ValidoDe, the flag becomes true. A null
        /// or empty table skips the scan and is still sent on as the grid source.
        /// </summary>
        public void InitData()
        {
            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Obteniendo Datos de la FIEL" });

            try
            {
                DataTable Tabla = new DataTable();

                Tabla = Fielbal.GetData();

                bool registrosFecha = false;

                if (Tabla != null)
                    if (Tabla.Rows.Count > 0)
                        foreach (DataRow dr in Tabla.Rows)
                        {
                            // DBNull.ToString() returns an empty string, so null dates count as
                            // missing, and Trim makes whitespace-only values count too. DataTable
                            // column lookup ignores case when the name is unambiguous, so this
                            // matches the VALIDODE field the grid binds to.
                            if (string.IsNullOrEmpty(dr["ValidoDe"].ToString().Trim()))
                                registrosFecha = true;
                        }

                // The button is only ever enabled here, never disabled, so it stays enabled until
                // a date update runs. It is set on the UI thread.
                if (registrosFecha)
                    Invoke((MethodInvoker)(() => barButtonItem2.Enabled = true));

                // The grid is refreshed before FINISHED, so the new data is in place before the
                // splash hides.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "REFRESHSOURCE", TableValue = Tabla });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
            catch (Exception ex)
            {
                // Any failure becomes an ERROR step prefixed with the method name; the handler
                // hides the splash and shows the message.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = String.Format("InitData:{0}", ex.Message) });
            }
        }

        /// <summary>
        /// Gets one FIEL record, fetches its certificate and key file names and bytes from the
        /// attachments of the Aud_FielTemporal book, and writes them to disk. It then reads the
        /// validity dates from those files, saves them onto the record and reloads the grid.
        /// </summary>
        public void BuscarFechaVigencia()
        {
            try
            {
                CLS_FielTemporalInfo InfoFIEL = null;
                CLS_FielTemporalInfo InfoFIELVigenciaNotoficar = null;
                CLS_FielTemporal_BAL FielTemporalBal = new CLS_FielTemporal_BAL();

                InfoFIEL = new CLS_FielTemporal_BAL().GetFIELInfo();

                // A null record becomes an exception, so the catch below reports it as an ERROR
                // step.
                if (InfoFIEL == null)
                    throw new Exception("No fué posible obtener la FIEL");

                CLS_Book _bookbal = new CLS_Book();
                CLS_BookInfo Infobook = new CLS_BookInfo();

                Infobook = _bookbal.GetBook("Aud_FielTemporal");

                CLS_FileFieldAttachmentBAL Attachmentbal = new CLS_FileFieldAttachmentBAL();

                //Obtengo los nombres de los archivos
                string FileNameCer = Attachmentbal.GetFileName(Infobook.Id, "E", InfoFIEL.Id, "RutaCertificado");
                string FileNameKey = Attachmentbal.GetFileName(Infobook.Id, "E", InfoFIEL.Id, "RutaKey");

                // The folder is relative to Environment.CurrentDirectory, which can differ from
                // the executable's folder.
                string TempFile = System.IO.Path.Combine(Environment.CurrentDirectory, "Temp");

                if (!Directory.Exists(TempFile))
                    Directory.CreateDirectory(TempFile);

                //Obtengo la data de los archivos en un byte[] y escribo los archivos
                byte[] FileDataCER = Attachmentbal.GetFileData(Infobook.Id, "E", InfoFIEL.Id, "RutaCertificado");
                // The finally block deletes both files even if reading the key, parsing the dates
                // or saving fails. File.Delete does not throw when a file was never written.
                try
                {
                    System.IO.File.WriteAllBytes(System.IO.Path.Combine(TempFile, FileNameCer), FileDataCER);

                    byte[] FileDataKey = Attachmentbal.GetFileData(Infobook.Id, "E", InfoFIEL.Id, "RutaKey");
                    System.IO.File.WriteAllBytes(System.IO.Path.Combine(TempFile, FileNameKey), FileDataKey);

                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Guardando fechas de vigencia Fiel" });
                    // Only the two dates from the returned info are copied onto InfoFIEL; all its
                    // other values are saved unchanged.
                    InfoFIELVigenciaNotoficar = new CLS_FielTemporal_BAL().GetFIELInfoByTempFile(InfoFIEL.Id, System.IO.Path.Combine(TempFile, FileNameCer), System.IO.Path.Combine(TempFile, FileNameKey), InfoFIEL.ClavePrivada);
                    InfoFIEL.ValidoDe = InfoFIELVigenciaNotoficar.ValidoDe;
                    InfoFIEL.ValidoHasta = InfoFIELVigenciaNotoficar.ValidoHasta;

                    FielTemporalBal.Save(InfoFIEL);
                }
                finally
                {
                    // Elimino los archivos temporales
                    System.IO.File.Delete(System.IO.Path.Combine(TempFile, FileNameKey));
                    System.IO.File.Delete(System.IO.Path.Combine(TempFile, FileNameCer));
                }

                // Reached only after a successful save; on any error the button stays enabled so
                // the user can retry.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "REFRESHSOURCE", TableValue = Fielbal.GetData() });
                // This runs on the background thread, so the button is disabled through the
                // UI thread.
                Invoke((MethodInvoker)(() => barButtonItem2.Enabled = false));
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = String.Format("BuscarFechaVigencia:{0}", ex.Message) });
            }
        }

        #endregion

        #region "CallBack"

        /// <summary>
        /// BEGIN clears the inherited bEnableEvents flag, and ERROR and FINISHED set it again. Step
        /// strings not listed here are ignored.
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
                    case "REFRESHSOURCE":
                        gridControl1.DataSource = e.Response.TableValue;
                        gridView1.RefreshData();
                        break;
                    case "ERROR":
                        bEnableEvents = true;

                        // The splash is hidden only if it is showing, so an ERROR with no splash
                        // up still reaches the message box.
                        if (LoadingSplash.Visible)
                            LoadingSplash.Hide();

                        MessageBox.Show(String.Format("El proceso termino con errores: {0}", e.Response.MssgError), "Error", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        break;
                    case "FINISHED":
                        bEnableEvents = true;
                        LoadingSplash.Hide();
                        break;
                    case "PROGRAMMESSAGE":
                        SetProgramMessage(e.Response.MssgGral);
                        break;
                }
            }
            catch (Exception ex)
            {
                // Failures while updating the UI are shown directly, since they cannot be reported
                // through the callback again.
                MessageBox.Show(String.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }
        #endregion

        /// <summary>
        /// The components container owns the gallery drop-downs created with it in
        /// InitializeComponent.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// The grid columns bind to RFC, FHA_ALTA, VALIDODE, VALIDOHASTA and Notificar, which must
        /// match the columns of the table from GetData. barButtonItem2 starts disabled.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANCE100010));
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.galleryDropDown1 = new DevExpress.XtraBars.Ribbon.GalleryDropDown(this.components);
            this.galleryDropDown2 = new DevExpress.XtraBars.Ribbon.GalleryDropDown(this.components);
            this.gridControl1 = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.RFC = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FhaAlta = new DevExpress.XtraGrid.Columns.GridColumn();
            this.VALIDODE = new DevExpress.XtraGrid.Columns.GridColumn();
            this.VALIDOHASTA = new DevExpress.XtraGrid.Columns.GridColumn();
            this.NOTIFICAR = new DevExpress.XtraGrid.Columns.GridColumn();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.galleryDropDown1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.galleryDropDown2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barButtonItem1,
            this.barButtonItem2});
            this.RibbonControl.MaxItemId = 14;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(778, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.gridControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(778, 421);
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
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Principal";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItem1);
            this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItem2);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Opciones";
            // 
            // barButtonItem1
            // 
            this.barButtonItem1.Caption = "Agregar";
            this.barButtonItem1.Id = 10;
            this.barButtonItem1.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.if_application_get_35652;
            this.barButtonItem1.Name = "barButtonItem1";
            this.barButtonItem1.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem1_ItemClick);
            // 
            // barButtonItem2
            // 
            this.barButtonItem2.Caption = "Actualizar Fecha Vigencia";
            this.barButtonItem2.Enabled = false;
            this.barButtonItem2.Id = 11;
            this.barButtonItem2.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.update;
            this.barButtonItem2.Name = "barButtonItem2";
            this.barButtonItem2.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem2_ItemClick);
            // 
            // galleryDropDown1
            // 
            this.galleryDropDown1.Name = "galleryDropDown1";
            this.galleryDropDown1.Ribbon = this.RibbonControl;
            // 
            // galleryDropDown2
            // 
            this.galleryDropDown2.Name = "galleryDropDown2";
            this.galleryDropDown2.Ribbon = this.RibbonControl;
            // 
            // gridControl1
            // 
            this.gridControl1.Location = new System.Drawing.Point(0, 0);
            this.gridControl1.MainView = this.gridView1;
            this.gridControl1.MenuManager = this.RibbonControl;
            this.gridControl1.Name = "gridControl1";
            this.gridControl1.Size = new System.Drawing.Size(778, 421);
            this.gridControl1.TabIndex = 0;
            this.gridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView1});
            // 
            // gridView1
            // 
            this.gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.RFC,
            this.FhaAlta,
            this.VALIDODE,
            this.VALIDOHASTA,
            this.NOTIFICAR});
            this.gridView1.GridControl = this.gridControl1;
            this.gridView1.Name = "gridView1";
            this.gridView1.OptionsView.ShowGroupPanel = false;
            // 
            // RFC
            // 
            this.RFC.Caption = "RFC";
            this.RFC.FieldName = "RFC";
            this.RFC.Name = "RFC";
            this.RFC.OptionsColumn.AllowEdit = false;
            this.RFC.Visible = true;
            this.RFC.VisibleIndex = 0;
            // 
            // FhaAlta
            // 
            this.FhaAlta.Caption = "Fecha de Alta";
            this.FhaAlta.FieldName = "FHA_ALTA";
            this.FhaAlta.Name = "FhaAlta";
            this.FhaAlta.OptionsColumn.AllowEdit = false;
            this.FhaAlta.Visible = true;
            this.FhaAlta.VisibleIndex = 1;
            // 
            // VALIDODE
            // 
            this.VALIDODE.Caption = "Valido De";
            this.VALIDODE.FieldName = "VALIDODE";
            this.VALIDODE.Name = "VALIDODE";
            this.VALIDODE.OptionsColumn.AllowEdit = false;
            this.VALIDODE.Visible = true;
            this.VALIDODE.VisibleIndex = 2;
            // 
            // VALIDOHASTA
            // 
            this.VALIDOHASTA.Caption = "Valido Hasta";
            this.VALIDOHASTA.FieldName = "VALIDOHASTA";
            this.VALIDOHASTA.Name = "VALIDOHASTA";
            this.VALIDOHASTA.OptionsColumn.AllowEdit = false;
            this.VALIDOHASTA.Visible = true;
            this.VALIDOHASTA.VisibleIndex = 3;
            // 
            // NOTIFICAR
            // 
            this.NOTIFICAR.Caption = "Notificar";
            this.NOTIFICAR.FieldName = "Notificar";
            this.NOTIFICAR.Name = "NOTIFICAR";
            this.NOTIFICAR.Visible = true;
            this.NOTIFICAR.VisibleIndex = 4;
            // 
            // xANCE100010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(778, 582);
            this.Name = "xANCE100010";
            this.Text = "Configuración FIEL";
            this.Load += new System.EventHandler(this.xANCE100001_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.galleryDropDown1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.galleryDropDown2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.Ribbon.GalleryDropDown galleryDropDown1;
        private BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.Ribbon.GalleryDropDown galleryDropDown2;
        private GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private GridColumn RFC;
        private GridColumn FhaAlta;
        private BarButtonItem barButtonItem2;
        private GridColumn VALIDODE;
        private GridColumn VALIDOHASTA;
        /// <summary>
        /// This is the only grid column without AllowEdit set to false, so it is the one the user
        /// can edit.
        /// </summary>
        private GridColumn NOTIFICAR;
    }
}
