/*
 * Shows, in a fixed dialog, the invoices returned for a payment UUID from one of two satellite
 * data sources, lets the user tick rows, and opens a report for the ticked documents. On Load,
 * CurrentSatellite chooses which field-name objects go to GetFacturasPagosGeneric; the resulting
 * DataTable is bound to the grid and a check-mark selection helper is attached to the view. The
 * ribbon button joins the ticked IdDocumento values with commas and passes them to
 * PerformVerPDFFactura. That method looks each UUID up again, writes "Factura no encontrada" into
 * the Mensaje column for misses, chooses the report from the first found document's Origen, and
 * sends the found IDs as one comma-separated parameter. CurrentSatellite and UUID are read in
 * Load, so they need to be set before the form is shown.
 */
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.eBook;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
namespace AuditaNET.Forms
{
    public class xANC500010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        public xANC500010() : base()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Converted with Convert.ToInt32 and passed as the satellite identifier, so Guardata is
        /// sent as 0 and AuditaNET as 1; reordering these members changes the numbers sent.
        /// </summary>
        public enum SatelliteType
        {
            Guardata,
            AuditaNET
        }

        /// <summary>
        /// Read both on Load and when producing the report; if it is never assigned it holds
        /// Guardata, the enum's zero value.
        /// </summary>
        public SatelliteType CurrentSatellite { get; set; }

        /// <summary>
        /// Passed to GetFacturasPagosGeneric during Load to pick which invoices fill the grid;
        /// assigning it after Load has no effect on the grid.
        /// </summary>
        public string UUID { get; set; }

        /// <summary>
        /// Created in Load over GridViewFacturas; the button handler reads ticked rows from it and
        /// clears it afterwards.
        /// </summary>
        private GridCheckMarksSelection TempGridCheckMarksSelection;
        /// <summary>
        /// Grid data source; PerformVerPDFFactura writes into its Mensaje column, and the binding
        /// makes those messages visible in the grid.
        /// </summary>
        private DataTable DtFacturas;
        private System.ComponentModel.IContainer components;
        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.Ribbon.RibbonPage HerramientasribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup OpcionesribbonPageGroup;
        internal DevExpress.XtraGrid.GridControl GridControlFacturas;
        internal DevExpress.XtraGrid.Views.Grid.GridView GridViewFacturas;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn1;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn2;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn3;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn4;
        private DevExpress.Utils.ImageCollection imageCollection1;

        private void xANC500010_Load(object sender, EventArgs e)
        {
            CLS_gMaestraSAT_BAL objBAL = new CLS_gMaestraSAT_BAL();

            FormNameBarStaticItem.Caption = this.Name;

            // If CurrentSatellite held a value outside both cases, DtFacturas would stay
            // unassigned and the grid would be bound to null.
            switch (this.CurrentSatellite)
            {
                case SatelliteType.Guardata:
                    LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames current = new CLS_gMaestraInfo.FieldNames();
                    LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago.FieldNames field = new CLS_Pago.FieldNames();
                    LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado.FieldNames docto = new CLS_DoctoRelacionado.FieldNames();
                    this.DtFacturas = objBAL.GetFacturasPagosGeneric(Convert.ToInt32(SatelliteType.Guardata), this.UUID, field, docto, current);
                    break;

                case SatelliteType.AuditaNET:
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gMaestraSATFieldNames nameds = new CLS_gMaestraSATFieldNames();
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATFieldsName field1 = new CLS_PagoSATFieldsName();
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName docto1 = new CLS_DoctoRelacionadoSATFieldsName();
                    this.DtFacturas = objBAL.GetFacturasPagosGeneric(Convert.ToInt32(SatelliteType.AuditaNET), this.UUID, field1, docto1, nameds);
                    break;
            }

            GridControlFacturas.DataSource = this.DtFacturas;
            // The helper wraps the view after the data source is bound, so the ticked rows it
            // reports come from DtFacturas.
            this.TempGridCheckMarksSelection = new GridCheckMarksSelection(GridViewFacturas);
            GridViewFacturas.OptionsCustomization.AllowColumnResizing = true;
            // Sizes columns to the loaded content, which is why it runs after binding rather than
            // in the designer setup.
            GridViewFacturas.BestFitColumns();
        }

        protected override void Dispose(bool disposing)
        {
            // components owns designer-created items such as imageCollection1, so they are
            // disposed along with the form.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: the Folio column carries a count summary shown in the footer, all four
        /// columns are read-only, and the Mensaje column is created without being made visible, so
        /// it appears only when a lookup fails. The button's large image comes from index 0 of
        /// imageCollection1.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC500010));
            this.GridControlFacturas = new DevExpress.XtraGrid.GridControl();
            this.GridViewFacturas = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.GridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn2 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn3 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn4 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.HerramientasribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.OpcionesribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.imageCollection1 = new DevExpress.Utils.ImageCollection(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridControlFacturas)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridViewFacturas)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imageCollection1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barButtonItem1});
            this.RibbonControl.LargeImages = this.imageCollection1;
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.HerramientasribbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(576, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.GridControlFacturas);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(576, 438);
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
            // GridControlFacturas
            // 
            this.GridControlFacturas.Dock = System.Windows.Forms.DockStyle.Fill;
            this.GridControlFacturas.Location = new System.Drawing.Point(0, 0);
            this.GridControlFacturas.MainView = this.GridViewFacturas;
            this.GridControlFacturas.MenuManager = this.RibbonControl;
            this.GridControlFacturas.Name = "GridControlFacturas";
            this.GridControlFacturas.Size = new System.Drawing.Size(576, 438);
            this.GridControlFacturas.TabIndex = 1;
            this.GridControlFacturas.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.GridViewFacturas});
            // 
            // GridViewFacturas
            // 
            this.GridViewFacturas.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.GridColumn1,
            this.GridColumn2,
            this.GridColumn3,
            this.GridColumn4});
            this.GridViewFacturas.GridControl = this.GridControlFacturas;
            this.GridViewFacturas.Name = "GridViewFacturas";
            this.GridViewFacturas.OptionsFind.AlwaysVisible = true;
            this.GridViewFacturas.OptionsView.ColumnAutoWidth = false;
            this.GridViewFacturas.OptionsView.ShowFooter = true;
            // 
            // GridColumn1
            // 
            this.GridColumn1.Caption = "Folio";
            this.GridColumn1.FieldName = "Folio";
            this.GridColumn1.Name = "GridColumn1";
            this.GridColumn1.OptionsColumn.AllowEdit = false;
            this.GridColumn1.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "Folio", "{0}")});
            this.GridColumn1.Visible = true;
            this.GridColumn1.VisibleIndex = 0;
            this.GridColumn1.Width = 132;
            // 
            // GridColumn2
            // 
            this.GridColumn2.Caption = "Serie";
            this.GridColumn2.FieldName = "Serie";
            this.GridColumn2.Name = "GridColumn2";
            this.GridColumn2.OptionsColumn.AllowEdit = false;
            this.GridColumn2.Visible = true;
            this.GridColumn2.VisibleIndex = 1;
            this.GridColumn2.Width = 125;
            // 
            // GridColumn3
            // 
            this.GridColumn3.Caption = "UUID";
            this.GridColumn3.FieldName = "IdDocumento";
            this.GridColumn3.Name = "GridColumn3";
            this.GridColumn3.OptionsColumn.AllowEdit = false;
            this.GridColumn3.Visible = true;
            this.GridColumn3.VisibleIndex = 2;
            this.GridColumn3.Width = 291;
            // 
            // GridColumn4
            // 
            this.GridColumn4.AppearanceCell.ForeColor = System.Drawing.Color.Blue;
            this.GridColumn4.AppearanceCell.Options.UseForeColor = true;
            this.GridColumn4.Caption = "Mensaje";
            this.GridColumn4.FieldName = "Mensaje";
            this.GridColumn4.Name = "GridColumn4";
            this.GridColumn4.OptionsColumn.AllowEdit = false;
            // 
            // HerramientasribbonPage
            // 
            this.HerramientasribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.OpcionesribbonPageGroup});
            this.HerramientasribbonPage.Name = "HerramientasribbonPage";
            this.HerramientasribbonPage.Text = "Herramientas";
            // 
            // OpcionesribbonPageGroup
            // 
            this.OpcionesribbonPageGroup.ItemLinks.Add(this.barButtonItem1);
            this.OpcionesribbonPageGroup.Name = "OpcionesribbonPageGroup";
            this.OpcionesribbonPageGroup.Text = "Opciones";
            // 
            // barButtonItem1
            // 
            this.barButtonItem1.Caption = "Ver Facturas";
            this.barButtonItem1.Id = 9;
            this.barButtonItem1.ImageOptions.LargeImageIndex = 0;
            this.barButtonItem1.Name = "barButtonItem1";
            this.barButtonItem1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.barButtonItem1.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem1_ItemClick);
            // 
            // imageCollection1
            // 
            this.imageCollection1.ImageSize = new System.Drawing.Size(32, 32);
            this.imageCollection1.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("imageCollection1.ImageStream")));
            this.imageCollection1.Images.SetKeyName(0, "Reports-icon.png");
            // 
            // xANC500010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(576, 599);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "xANC500010";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Visor Facturas";
            this.Load += new System.EventHandler(this.xANC500010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridControlFacturas)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridViewFacturas)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imageCollection1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// Collects the ticked rows into one comma-separated UUID string; with nothing ticked it
        /// only warns the user.
        /// </summary>
        private void barButtonItem1_ItemClick(object sender, ItemClickEventArgs e)
        {
            string UUID = string.Empty;
            if (this.TempGridCheckMarksSelection.SelectedCount > 0)
            {
                // Each pass appends the row's IdDocumento and a comma, e.g. ticking A and B yields
                // "A,B,", and the trailing comma is cut off on the next step to give "A,B".
                for (int x = 0; x <= this.TempGridCheckMarksSelection.SelectedCount - 1; x++)
                {
                    DataRowView row = (DataRowView)this.TempGridCheckMarksSelection.GetSelectedRow(x);
                    UUID = UUID + row["IdDocumento"].ToString() + ",";
                }
                UUID = UUID.Substring(0, UUID.Length - 1);
                this.PerformVerPDFFactura(UUID);
                // Runs whether or not the report succeeded, because PerformVerPDFFactura catches
                // its own exceptions, so the ticks are always reset after an attempt.
                this.TempGridCheckMarksSelection.ClearSelection();
            }
            else
            {
                MessageBox.Show("No se ha seleccionado factura para visualizar", "Visualizar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Validates each requested UUID against the catalog, records misses in the grid, then runs
        /// one report covering every found document.
        /// </summary>
        private void PerformVerPDFFactura(string UUID)
        {
            try
            {
                string catalog = string.Empty;
                CLS_gMaestraSAT_BAL catSATbal = new CLS_gMaestraSAT_BAL();
                CLS_gMaestraBAL catGDbal = new CLS_gMaestraBAL();
                LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo objInfoGuardata;
                int count = 0;
                string[] listUUDI = null;
                string reportRecibos = string.Empty;
                string reportComprobantes = string.Empty;
                CLS_gMaestraSATFieldNames entitiesGDSat = new CLS_gMaestraSATFieldNames();
                CLS_gMaestraInfo.FieldNames entitiesGD = new CLS_gMaestraInfo.FieldNames();
                // The catalog name is "gMaestra" for Guardata and "gMaestraSAT" for AuditaNET,
                // matching the business object used in the lookups below.
                switch (this.CurrentSatellite)
                {
                    case SatelliteType.Guardata:
                        catalog = "gMaestra";
                        break;

                    case SatelliteType.AuditaNET:
                        catalog = string.Format("{0}SAT", "gMaestra");
                        break;
                }

                // A comma means several documents were ticked; in the single-UUID branch count
                // stays 0, so the partial-miss check further down only applies to multi-document
                // requests.
                if (UUID.Contains(","))
                {
                    List<string> listUUID = new List<string>();
                    char[] delimiters = new char[] { ',' };
                    string[] stringUUIDs = UUID.Split(delimiters);
                    // count keeps the number requested, later compared with the number found.
                    count = stringUUIDs.Length;
                    listUUDI = new string[stringUUIDs.Length];

                    for (int i = 0; i < stringUUIDs.Length; i++)
                    {
                        switch (this.CurrentSatellite)
                        {
                            case SatelliteType.Guardata:
                                objInfoGuardata = catGDbal.GetEntityObjectsByUUID(Convert.ToInt32(SatelliteType.Guardata), catalog, stringUUIDs[i], entitiesGD);
                                break;

                            case SatelliteType.AuditaNET:
                                objInfoGuardata = catSATbal.GetEntityObjectsByUUID(Convert.ToInt32(SatelliteType.AuditaNET), catalog, stringUUIDs[i], entitiesGDSat);
                                break;

                            default:
                                objInfoGuardata = null;
                                break;
                        }
                        if (objInfoGuardata != null)
                        {
                            listUUID.Add(stringUUIDs[i]);
                        }
                        else
                        {
                            // The UUID is placed in a DataTable filter string with single quotes
                            // doubled, which is that syntax's escape, and the message goes into
                            // the first matching row.
                            this.DtFacturas.Select(string.Format("IdDocumento='{0}'", stringUUIDs[i].Replace("'", "''")))[0]["Mensaje"] = "Factura no encontrada";
                        }
                    }

                    // Copies the found UUIDs into the array, or leaves it zero-length when none
                    // were found, so the check below sees only found documents.
                    if (listUUID.Count > 0)
                    {
                        listUUDI = new string[listUUID.Count];
                        for (int i = 0; i < listUUID.Count; i++)
                        {
                            listUUDI[i] = listUUID[i];
                        }
                    }
                    else
                    {
                        listUUDI = new string[0];
                    }
                }
                else
                {
                    listUUDI = new string[0];
                    switch (this.CurrentSatellite)
                    {
                        case SatelliteType.Guardata:
                            objInfoGuardata = catGDbal.GetEntityObjectsByUUID(Convert.ToInt32(SatelliteType.Guardata), catalog, UUID, entitiesGD);
                            break;

                        case SatelliteType.AuditaNET:
                            objInfoGuardata = catSATbal.GetEntityObjectsByUUID(Convert.ToInt32(SatelliteType.AuditaNET), catalog, UUID, entitiesGDSat);
                            break;

                        default:
                            objInfoGuardata = null;
                            break;
                    }
                    if (objInfoGuardata != null)
                    {
                        listUUDI = new string[1];
                        listUUDI[0] = UUID;
                    }
                    else
                    {
                        this.DtFacturas.Select(string.Format("IdDocumento='{0}'", UUID.Replace("'", "''")))[0]["Mensaje"] = "Factura no encontrada";
                    }
                }

                // When nothing was found, the user is told, the Mensaje column is shown with the
                // per-row messages, and no report runs.
                if (listUUDI.Length == 0)
                {
                    MessageBox.Show("El comprobante relacionado no está importado", "Visualizar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.GridViewFacturas.OptionsCustomization.AllowColumnResizing = true;
                    this.GridViewFacturas.Columns["Mensaje"].Visible = true;
                    this.GridViewFacturas.BestFitColumns();
                    return;
                }
                else
                {
                    // Partial result, e.g. three requested and two found: the Mensaje column is
                    // revealed for the missing one, but the report still runs for the two found.
                    if (listUUDI.Length < count)
                    {
                        this.GridViewFacturas.OptionsCustomization.AllowColumnResizing = true;
                        this.GridViewFacturas.Columns["Mensaje"].Visible = true;
                        this.GridViewFacturas.BestFitColumns();
                    }
                    // Only the first found document is fetched here; its Origen decides the report
                    // for the whole batch, and the satellite decides which pair of report names is
                    // used.
                    switch (this.CurrentSatellite)
                    {
                        case SatelliteType.Guardata:
                            objInfoGuardata = catGDbal.GetEntityObjectsByUUID(Convert.ToInt32(SatelliteType.Guardata), catalog, listUUDI[0].ToString(), entitiesGD);
                            reportRecibos = "GetRecibos";
                            reportComprobantes = "GetComprobantes";
                            break;

                        case SatelliteType.AuditaNET:
                            objInfoGuardata = catSATbal.GetEntityObjectsByUUID(Convert.ToInt32(SatelliteType.AuditaNET), catalog, listUUDI[0].ToString(), entitiesGDSat);
                            reportRecibos = "GetRecibosSAT";
                            reportComprobantes = "GetComprobantesSAT";
                            break;

                        default:
                            objInfoGuardata = null;
                            break;
                    }

                    CLS_ReportBAL reportBAL = new CLS_ReportBAL();
                    CLS_ReportInfo report;

                    // Both sides are trimmed, then compared exactly and case-sensitively; any
                    // other Origen selects the comprobantes report.
                    if (string.Equals(objInfoGuardata.Origen.Trim(), "Recibos de Nómina".Trim()))
                    {
                        report = reportBAL.GetReport(reportRecibos);
                    }
                    else
                    {
                        report = reportBAL.GetReport(reportComprobantes);
                    }

                    // A missing report raises an exception that the catch below turns into a
                    // message box.
                    if (report == null)
                    {
                        throw new Exception("No se ha encontrado el reporte.");
                    }

                    // Generamos la colección de parámetros del reporte.
                    ArrayList reportParameters = new ArrayList();
                    string parameters = string.Empty;
                    // Each found UUID is fetched again to read its ID, building a list such as
                    // "12,57" from the IDs in selection order.
                    for (int i = 0; i < listUUDI.Length; i++)
                    {
                        switch (this.CurrentSatellite)
                        {
                            case SatelliteType.Guardata:
                                objInfoGuardata = catGDbal.GetEntityObjectsByUUID(Convert.ToInt32(SatelliteType.Guardata), catalog, listUUDI[i], entitiesGD);
                                break;

                            case SatelliteType.AuditaNET:
                                objInfoGuardata = catSATbal.GetEntityObjectsByUUID(Convert.ToInt32(SatelliteType.AuditaNET), catalog, listUUDI[i], entitiesGDSat);
                                break;

                            default:
                                objInfoGuardata = null;
                                break;
                        }
                        if (string.IsNullOrEmpty(parameters))
                        {
                            parameters = objInfoGuardata.ID.ToString();
                        }
                        else
                        {
                            parameters = string.Format("{0},{1}", parameters, objInfoGuardata.ID);
                        }
                    }
                    // All IDs travel as a single parameter entry rather than one entry per
                    // document.
                    reportParameters.Add(parameters);

                    //Enviamos la colección de parámetros y el reporte al WinForm para que se ejecute el reporte.
                    CLS_Report clsReport = new CLS_Report
                    {
                        connectionString = CONFIG.SystemConnectionString
                    };

                    // Runs the report identified by report.Id with the collected parameter,
                    // passing 0 as the last argument.
                    clsReport.PerformReport(report.Id, reportParameters, 0);
                }
            }
            catch (Exception ex)
            {
                // Any failure in the lookups or the report call is shown with its message and
                // stack trace instead of propagating out of the click handler.
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
    }
}
