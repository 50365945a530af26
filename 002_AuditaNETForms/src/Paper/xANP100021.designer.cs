using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Base;

namespace AuditaNET.Forms.Paper
{
    using AuditaNET.Properties;
    using DevExpress.XtraEditors;
    using DevExpress.XtraEditors.Controls;
    using DevExpress.XtraEditors.Repository;
    using DevExpress.XtraPrinting;
    using LORVAVEX.MINETRA.WinForms;
    using System;
    using System.ComponentModel;
    using System.IO;
    using System.Diagnostics;


    public class xANP100021 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private GridView ErroresgridView;
        private GridColumn DoctodePago39Errores;
        private GridColumn RFCErrores;
        private GridColumn ProveedorErrores;
        private GridColumn Error;
        public DevExpress.XtraGrid.GridControl ErroresgridControl;
        private BarButtonItem ExportarbarButtonItem;
        internal DevExpress.Utils.ImageCollection LargeImageCollection;
        private DevExpress.XtraBars.Ribbon.RibbonPage OpcionesribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup HerramientasribbonPageGroup;
        private GridColumn Nivel;
        private GridColumn Comentarios;
        private GridColumn Estatus;
        private GridColumn EnviadoA;
        private GridColumn StatusEnvio;
        private RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private RepositoryItemPictureEdit repositoryItemPictureEdit1;
        private RepositoryItemCheckEdit repositoryItemCheckEdit2;

        public xANP100021()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP100021));
            this.ErroresgridControl = new DevExpress.XtraGrid.GridControl();
            this.ErroresgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.StatusEnvio = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.DoctodePago39Errores = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCErrores = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ProveedorErrores = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Nivel = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Error = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Comentarios = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EnviadoA = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Estatus = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemPictureEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit();
            this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.LargeImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            this.OpcionesribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.HerramientasribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ExportarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ErroresgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ErroresgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemPictureEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ExportarbarButtonItem});
            this.RibbonControl.LargeImages = this.LargeImageCollection;
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OpcionesribbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(1079, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.ErroresgridControl);
            this.ClientPanel.Location = new System.Drawing.Point(0, 131);
            this.ClientPanel.Size = new System.Drawing.Size(1079, 396);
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
            // ErroresgridControl
            // 
            this.ErroresgridControl.Location = new System.Drawing.Point(0, 0);
            this.ErroresgridControl.MainView = this.ErroresgridView;
            this.ErroresgridControl.Name = "ErroresgridControl";
            this.ErroresgridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEdit1,
            this.repositoryItemPictureEdit1,
            this.repositoryItemCheckEdit2});
            this.ErroresgridControl.Size = new System.Drawing.Size(1078, 396);
            this.ErroresgridControl.TabIndex = 2;
            this.ErroresgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ErroresgridView});
            // 
            // ErroresgridView
            // 
            this.ErroresgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.StatusEnvio,
            this.DoctodePago39Errores,
            this.RFCErrores,
            this.ProveedorErrores,
            this.Nivel,
            this.Error,
            this.Comentarios,
            this.EnviadoA,
            this.Estatus});
            this.ErroresgridView.GridControl = this.ErroresgridControl;
            this.ErroresgridView.Name = "ErroresgridView";
            this.ErroresgridView.OptionsView.ColumnAutoWidth = false;
            this.ErroresgridView.PaintStyleName = "Web";
            // 
            // StatusEnvio
            // 
            this.StatusEnvio.AppearanceHeader.BackColor = System.Drawing.Color.Silver;
            this.StatusEnvio.AppearanceHeader.Options.UseBackColor = true;
            this.StatusEnvio.Caption = "Estatus Envio";
            this.StatusEnvio.ColumnEdit = this.repositoryItemCheckEdit1;
            this.StatusEnvio.FieldName = "StatusEnvio";
            this.StatusEnvio.Name = "StatusEnvio";
            this.StatusEnvio.OptionsColumn.AllowEdit = false;
            this.StatusEnvio.Visible = true;
            this.StatusEnvio.VisibleIndex = 0;
            this.StatusEnvio.Width = 96;
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.AutoHeight = false;
            this.repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            this.repositoryItemCheckEdit1.PictureChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
            this.repositoryItemCheckEdit1.PictureGrayed = global::AuditaNET.Properties.Resources.warning1;
            this.repositoryItemCheckEdit1.PictureUnchecked = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            // 
            // DoctodePago39Errores
            // 
            this.DoctodePago39Errores.AppearanceHeader.BackColor = System.Drawing.Color.Silver;
            this.DoctodePago39Errores.AppearanceHeader.Options.UseBackColor = true;
            this.DoctodePago39Errores.Caption = "DoctodePago39";
            this.DoctodePago39Errores.FieldName = "DoctodePago39";
            this.DoctodePago39Errores.Name = "DoctodePago39Errores";
            this.DoctodePago39Errores.OptionsColumn.AllowEdit = false;
            this.DoctodePago39Errores.Visible = true;
            this.DoctodePago39Errores.VisibleIndex = 1;
            this.DoctodePago39Errores.Width = 116;
            // 
            // RFCErrores
            // 
            this.RFCErrores.AppearanceHeader.BackColor = System.Drawing.Color.Silver;
            this.RFCErrores.AppearanceHeader.Options.UseBackColor = true;
            this.RFCErrores.Caption = "RFC";
            this.RFCErrores.FieldName = "RFC";
            this.RFCErrores.Name = "RFCErrores";
            this.RFCErrores.OptionsColumn.AllowEdit = false;
            this.RFCErrores.Visible = true;
            this.RFCErrores.VisibleIndex = 2;
            this.RFCErrores.Width = 148;
            // 
            // ProveedorErrores
            // 
            this.ProveedorErrores.AppearanceHeader.BackColor = System.Drawing.Color.Silver;
            this.ProveedorErrores.AppearanceHeader.Options.UseBackColor = true;
            this.ProveedorErrores.Caption = "Proveedor";
            this.ProveedorErrores.FieldName = "Proveedor";
            this.ProveedorErrores.Name = "ProveedorErrores";
            this.ProveedorErrores.OptionsColumn.AllowEdit = false;
            this.ProveedorErrores.Visible = true;
            this.ProveedorErrores.VisibleIndex = 3;
            this.ProveedorErrores.Width = 312;
            // 
            // Nivel
            // 
            this.Nivel.AppearanceHeader.BackColor = System.Drawing.Color.Silver;
            this.Nivel.AppearanceHeader.Options.UseBackColor = true;
            this.Nivel.Caption = "Nivel";
            this.Nivel.FieldName = "Nivel";
            this.Nivel.Name = "Nivel";
            this.Nivel.OptionsColumn.AllowEdit = false;
            this.Nivel.Visible = true;
            this.Nivel.VisibleIndex = 4;
            // 
            // Error
            // 
            this.Error.AppearanceHeader.BackColor = System.Drawing.Color.Silver;
            this.Error.AppearanceHeader.Options.UseBackColor = true;
            this.Error.Caption = "Error";
            this.Error.FieldName = "Error";
            this.Error.Name = "Error";
            this.Error.OptionsColumn.AllowEdit = false;
            this.Error.Visible = true;
            this.Error.VisibleIndex = 5;
            this.Error.Width = 500;
            // 
            // Comentarios
            // 
            this.Comentarios.AppearanceHeader.BackColor = System.Drawing.Color.Silver;
            this.Comentarios.AppearanceHeader.Options.UseBackColor = true;
            this.Comentarios.Caption = "Comentarios";
            this.Comentarios.FieldName = "Comentarios";
            this.Comentarios.Name = "Comentarios";
            this.Comentarios.OptionsColumn.AllowEdit = false;
            this.Comentarios.Visible = true;
            this.Comentarios.VisibleIndex = 6;
            this.Comentarios.Width = 300;
            // 
            // EnviadoA
            // 
            this.EnviadoA.AppearanceHeader.BackColor = System.Drawing.Color.Silver;
            this.EnviadoA.AppearanceHeader.Options.UseBackColor = true;
            this.EnviadoA.Caption = "Enviado a:";
            this.EnviadoA.FieldName = "EnviadoA";
            this.EnviadoA.Name = "EnviadoA";
            this.EnviadoA.OptionsColumn.AllowEdit = false;
            this.EnviadoA.Visible = true;
            this.EnviadoA.VisibleIndex = 7;
            this.EnviadoA.Width = 500;
            // 
            // Estatus
            // 
            this.Estatus.AppearanceHeader.BackColor = System.Drawing.Color.Silver;
            this.Estatus.AppearanceHeader.Options.UseBackColor = true;
            this.Estatus.Caption = "Estatus";
            this.Estatus.FieldName = "Estatus";
            this.Estatus.Name = "Estatus";
            this.Estatus.OptionsColumn.AllowEdit = false;
            this.Estatus.Visible = true;
            this.Estatus.VisibleIndex = 8;
            this.Estatus.Width = 250;
            // 
            // repositoryItemPictureEdit1
            // 
            this.repositoryItemPictureEdit1.Name = "repositoryItemPictureEdit1";
            // 
            // repositoryItemCheckEdit2
            // 
            this.repositoryItemCheckEdit2.AutoHeight = false;
            this.repositoryItemCheckEdit2.Name = "repositoryItemCheckEdit2";
            // 
            // LargeImageCollection
            // 
            this.LargeImageCollection.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImageCollection.ImageStream")));
            this.LargeImageCollection.Images.SetKeyName(0, "Reports-icon.png");
            this.LargeImageCollection.Images.SetKeyName(1, "excel.png");
            this.LargeImageCollection.Images.SetKeyName(2, "PDF.png");
            this.LargeImageCollection.Images.SetKeyName(3, "Notificar.png");
            // 
            // OpcionesribbonPage
            // 
            this.OpcionesribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.HerramientasribbonPageGroup});
            this.OpcionesribbonPage.Name = "OpcionesribbonPage";
            this.OpcionesribbonPage.Text = "Opciones";
            // 
            // HerramientasribbonPageGroup
            // 
            this.HerramientasribbonPageGroup.ItemLinks.Add(this.ExportarbarButtonItem);
            this.HerramientasribbonPageGroup.Name = "HerramientasribbonPageGroup";
            this.HerramientasribbonPageGroup.Text = "Herramientas";
            // 
            // ExportarbarButtonItem
            // 
            this.ExportarbarButtonItem.Caption = "Exportar Errores";
            this.ExportarbarButtonItem.Id = 9;
            this.ExportarbarButtonItem.LargeImageIndex = 1;
            this.ExportarbarButtonItem.Name = "ExportarbarButtonItem";
            this.ExportarbarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.ExportarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportarbarButtonItem_ItemClick);
            // 
            // xANP100021
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1079, 558);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "xANP100021";
            this.Text = "Detalles de Envio";
            this.Load += new System.EventHandler(this.xANP100021_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ErroresgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ErroresgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemPictureEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        private void xANP100021_Load(object sender, EventArgs e)
        {
            FormNameBarStaticItem.Caption = this.Name;
        }


        private void ExportarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (MessageBox.Show("Desea Generar Archivo de Errores de Envio", "Errores Envio", MessageBoxButtons.OKCancel) == DialogResult.OK)
            {
                string filetosave = Environment.CurrentDirectory + $@"\eFactTMP\ReporteErrores.xlsx";
                ExportToExceltoPdf(filetosave, ErroresgridView, ErroresgridControl, false);
            }
        }

        private void ExportToExceltoPdf(string FileName, GridView DataView, DevExpress.XtraGrid.GridControl GridC, bool AutoSize)
        {

            string FileExtension = new FileInfo(FileName).Extension.ToLowerInvariant();

            // Default export parameters used
            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.UsePrintStyles = false;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;
            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.BestFitColumns();

            XlsxExportOptions xlsxOptions = new DevExpress.XtraPrinting.XlsxExportOptions(DevExpress.XtraPrinting.TextExportMode.Text);
            xlsxOptions.ExportMode = DevExpress.XtraPrinting.XlsxExportMode.SingleFile;

            switch (FileExtension)
            {
                case ".xls": { GridC.ExportToXls(FileName); break; }
                case ".xlsx": { GridC.ExportToXlsx(FileName, xlsxOptions); break; }
                case ".pdf": { GridC.ExportToPdf(FileName); break; }
            }

            if (File.Exists(FileName))
            {
                try
                {

                    System.Diagnostics.Process.Start(FileName);
                }
                catch
                {
                    MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Hand);  // No application is associated with the specific file for opening

                }
            }
            else
            {
                MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Hand);                //Specific file not found on the system
                return;
            }
            MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK);
        }
    }
}
