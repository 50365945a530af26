/*
 * Configures a DevExpress grid view of imported records and keeps it in step with its data.
 * SetupGrid hides columns, groups rows by origin and then by document type, formats money columns
 * as currency, adds per-group and grand-total sums, and sets header captions. Every column is
 * looked up by its configured CurrentSettings.FieldsMaestra name in upper case, so the grid's
 * field names must match those upper-cased names. The other methods restore a saved XML layout,
 * sync grid columns with a DataTable schema, and convert amounts by exchange rate with a sign
 * chosen by origin and type. The Activated handler uses the shared bStart and bEnableEvents flags
 * so its work runs once.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.WinForms;

namespace AuditaNET.Forms
{
    partial class xANC110312
    {
        /// <summary>
        /// Each lookup uses the configured field name upper-cased as the column key. If any of
        /// these columns is missing from ImportGrid1View, the property access on the lookup result
        /// fails and the remaining setup never runs. The grid should already hold its data columns,
        /// for example after addAndRemoveColumns, before this is called.
        /// </summary>
        private void SetupGrid()
        {

            // Hides the generation date, issuer and bookkeeping columns from the default view.
            // They stay in the grid, so their values can still be summed, sorted or shown again.
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.FechaGeneracionPoliza.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.RFCEmisor.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.RazonSocialEmisor.ToUpper()}"].Visible = false;

            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.AgrupacionId.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Año.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Cancelado.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.CanceladoContabilizado.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.ClaveNomina.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.IdPDF.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Informacion.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.IsValid.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Iva.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Mes.ToUpper()}"].Visible = false;
            // Origen is set visible explicitly, even though it is grouped below, so the column
            // keeps a visible state while it acts as the outer grouping level.
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Origen.ToUpper()}"].Visible = true;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.PeriodicidadPago.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.PolizaGenerada.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Subtotal.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.TipoNomina.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.AcuseCancelado.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.ISHPorcentaje.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.ISHImporte.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Observaciones1.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Observaciones2.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Observaciones3.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Observaciones4.ToUpper()}"].Visible = false;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Observaciones5.ToUpper()}"].Visible = false;


            // The call order sets the nesting: Origen becomes the outer group level and
            // TipoComprobante the inner one. Swapping these two lines would nest origins inside
            // document types.
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Origen.ToUpper()}"].Group();
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.TipoComprobante.ToUpper()}"].Group();

            // The footer row must be shown for the column summaries added further down to be
            // displayed at all.
            ImportGrid1View.OptionsView.ShowFooter = true;
            // "C2" is the standard .NET currency format with two decimals, using the current
            // culture's symbol and separators. For example, 1234.5 shows as "$1,234.50" under an
            // en-US culture.
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Total.ToUpper()}"].DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Total.ToUpper()}"].DisplayFormat.FormatString = "C2";

            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Subtotal.ToUpper()}"].DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Subtotal.ToUpper()}"].DisplayFormat.FormatString = "C2";

            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Iva.ToUpper()}"].DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Iva.ToUpper()}"].DisplayFormat.FormatString = "C2";

            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.MontoPago.ToUpper()}"].DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.MontoPago.ToUpper()}"].DisplayFormat.FormatString = "C2";

            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Descuento.ToUpper()}"].DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Descuento.ToUpper()}"].DisplayFormat.FormatString = "C2";


            // Counts rows through the ID column's footer summary, which gives the number of
            // records shown in the footer.
            ImportGrid1View.Columns["ID"].SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Count;

            // Group summaries sum each money column over the rows of one group and show the result
            // under that same column in the group footer. For example, a group whose Total values
            // are 100 and 250.5 shows "Total $350.50", with the currency symbol depending on
            // culture.
            GridGroupSummaryItem item = new GridGroupSummaryItem();

            item.FieldName = CurrentSettings.FieldsMaestra.Total.ToUpper();
            item.SummaryType = SummaryItemType.Sum;
            item.DisplayFormat = "Total {0:c2}";
            item.ShowInGroupColumnFooter = ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Total.ToUpper()];
            ImportGrid1View.GroupSummary.Add(item);


            // Same pattern as the Total group sum, applied to Subtotal and shown in its column's
            // group footer.
            GridGroupSummaryItem item2 = new GridGroupSummaryItem();

            item2.FieldName = CurrentSettings.FieldsMaestra.Subtotal.ToUpper();
            item2.SummaryType = SummaryItemType.Sum;
            item2.DisplayFormat = "Total {0:c2}";
            item2.ShowInGroupColumnFooter = ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Subtotal.ToUpper()];
            ImportGrid1View.GroupSummary.Add(item2);


            // Same pattern, applied to the Iva column's group footer.
            GridGroupSummaryItem item3 = new GridGroupSummaryItem();

            item3.FieldName = CurrentSettings.FieldsMaestra.Iva.ToUpper();
            item3.SummaryType = SummaryItemType.Sum;
            item3.DisplayFormat = "Total {0:c2}";
            item3.ShowInGroupColumnFooter = ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Iva.ToUpper()];
            ImportGrid1View.GroupSummary.Add(item3);


            // Same pattern, applied to the MontoPago column's group footer.
            GridGroupSummaryItem item4 = new GridGroupSummaryItem();

            item4.FieldName = CurrentSettings.FieldsMaestra.MontoPago.ToUpper();
            item4.SummaryType = SummaryItemType.Sum;
            item4.DisplayFormat = "Total {0:c2}";
            item4.ShowInGroupColumnFooter = ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.MontoPago.ToUpper()];
            ImportGrid1View.GroupSummary.Add(item4);



            // Same pattern, applied to the Descuento column's group footer.
            GridGroupSummaryItem item5 = new GridGroupSummaryItem();

            item5.FieldName = CurrentSettings.FieldsMaestra.Descuento.ToUpper();
            item5.SummaryType = SummaryItemType.Sum;
            item5.DisplayFormat = "Total {0:c2}";
            item5.ShowInGroupColumnFooter = ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Descuento.ToUpper()];
            ImportGrid1View.GroupSummary.Add(item5);




            // Column summaries are grand totals over all rows, shown in the view footer enabled
            // above. The FieldName is set to the same upper-cased name as the owning column, so
            // the sum covers that column's own values.
            GridColumnSummaryItem item6 = ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Total.ToUpper()}"].Summary.Add();
            item6.SummaryType = SummaryItemType.Sum;
            item6.FieldName = CurrentSettings.FieldsMaestra.Total.ToUpper();
            item6.DisplayFormat = "Total = {0:c2}";

            // Grand total for Subtotal, built with the same pattern as the Total footer sum.
            GridColumnSummaryItem item7 = ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Subtotal.ToUpper()}"].Summary.Add();
            item7.SummaryType = SummaryItemType.Sum;
            item7.FieldName = CurrentSettings.FieldsMaestra.Subtotal.ToUpper();
            item7.DisplayFormat = "Total = {0:c2}";


            // Grand total for Iva, built with the same pattern as the Total footer sum.
            GridColumnSummaryItem item8 = ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Iva.ToUpper()}"].Summary.Add();
            item8.SummaryType = SummaryItemType.Sum;
            item8.FieldName = CurrentSettings.FieldsMaestra.Iva.ToUpper();
            item8.DisplayFormat = "Total = {0:c2}";

            // Grand total for MontoPago, built with the same pattern as the Total footer sum.
            GridColumnSummaryItem item9 = ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.MontoPago.ToUpper()}"].Summary.Add();
            item9.SummaryType = SummaryItemType.Sum;
            item9.FieldName = CurrentSettings.FieldsMaestra.MontoPago.ToUpper();
            item9.DisplayFormat = "Total = {0:c2}";

            // Grand total for Descuento, built with the same pattern as the Total footer sum.
            GridColumnSummaryItem item10 = ImportGrid1View.Columns[$"{CurrentSettings.FieldsMaestra.Descuento.ToUpper()}"].Summary.Add();
            item10.SummaryType = SummaryItemType.Sum;
            item10.FieldName = CurrentSettings.FieldsMaestra.Descuento.ToUpper();
            item10.DisplayFormat = "Total = {0:c2}";




            #region Headers

            #region Maestra



            // Captions replace the upper-case field names as header text. Hidden columns get
            // captions too, so they read properly if a user or a restored layout makes them
            // visible.
            ImportGrid1View.Columns["ID"].Caption = "Id";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.TipoComprobante.ToUpper()].Caption = "Tipo Comprobante";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Serie.ToUpper()].Caption = "Serie";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Folio.ToUpper()].Caption = "Folio";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.FechaGeneracionPoliza.ToUpper()].Caption = "Fecha GeneracionPoliza";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.FechaTimbrado.ToUpper()].Caption = "Fecha Timbrado";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.FechaFacturacion.ToUpper()].Caption = "Fecha Facturacion";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.FechaPago.ToUpper()].Caption = "Fecha Pago";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.RFCEmisor.ToUpper()].Caption = "RFC Emisor";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.RFCReceptor.ToUpper()].Caption = "RFC Receptor";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.RazonSocialEmisor.ToUpper()].Caption = "Razon Social Emisor";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.RazonSocialReceptor.ToUpper()].Caption = "Razon Social Receptor";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.uuid.ToUpper()].Caption = "uuid";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.MontoPago.ToUpper()].Caption = "Monto Pago";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Descuento.ToUpper()].Caption = "Descuento";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Total.ToUpper()].Caption = "Total";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Moneda.ToUpper()].Caption = "Moneda";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.TipoDeCambio.ToUpper()].Caption = "Tipo DeCambio";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Version.ToUpper()].Caption = "Version";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.FormaDePago.ToUpper()].Caption = "Forma De Pago";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.MetodoDePago.ToUpper()].Caption = "Metodo De Pago";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.AgrupacionId.ToUpper()].Caption = "Agrupacion Id";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Año.ToUpper()].Caption = "Año";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Cancelado.ToUpper()].Caption = "Cancelado";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.CanceladoContabilizado.ToUpper()].Caption = "Cancelado Contabilizado";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.ClaveNomina.ToUpper()].Caption = "Clave Nomina";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.IdPDF.ToUpper()].Caption = "Id PDF";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Informacion.ToUpper()].Caption = "Informacion";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.IsValid.ToUpper()].Caption = "Is Valid";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Iva.ToUpper()].Caption = "Iva";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Mes.ToUpper()].Caption = "Mes";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Origen.ToUpper()].Caption = "Origen";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.PeriodicidadPago.ToUpper()].Caption = "Periodicidad Pago";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.PolizaGenerada.ToUpper()].Caption = "Poliza Generada";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Subtotal.ToUpper()].Caption = "Subtotal";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.TipoNomina.ToUpper()].Caption = "TipoNomina";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.AcuseCancelado.ToUpper()].Caption = "AcuseCancelado";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.ISHPorcentaje.ToUpper()].Caption = "ISHPorcentaje";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.ISHImporte.ToUpper()].Caption = "ISHImporte";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Observaciones1.ToUpper()].Caption = "Observaciones1";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Observaciones2.ToUpper()].Caption = "Observaciones2";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Observaciones3.ToUpper()].Caption = "Observaciones3";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Observaciones4.ToUpper()].Caption = "Observaciones4";
            ImportGrid1View.Columns[CurrentSettings.FieldsMaestra.Observaciones5.ToUpper()].Caption = "Observaciones5";

            #endregion

            #endregion
        }
        /// <summary>
        /// Looks for the file Temp\v&lt;name&gt;.xml under Environment.CurrentDirectory, with the
        /// name in lower case. For example, LayoutName "Import" gives "Temp\vimport.xml". The
        /// folder therefore depends on the process working directory at call time. If the file is
        /// absent, nothing changes.
        /// </summary>
        private void RestoreDevexpressLayout(string LayoutName, ref GridView gv)
        {
            try
            {
                string layoutFile = Path.Combine(Path.Combine(Environment.CurrentDirectory, "Temp"), $"v{LayoutName.ToLower()}.xml");
                if (File.Exists(layoutFile))
                {
                    // Restores the full saved layout, then turns off auto width so columns keep
                    // individual widths. It then sets a best-fit row limit of -1 and best-fits
                    // every column to its content.
                    gv.RestoreLayoutFromXml(layoutFile, DevExpress.Utils.OptionsLayoutBase.FullLayout);
                    gv.OptionsView.ColumnAutoWidth = false;
                    gv.BestFitMaxRowCount = -1;
                    gv.BestFitColumns(true);
                }

            }
            catch (Exception ex)
            {
                // Errors are only shown, never rethrown. The first argument to MessageBox.Show is
                // the message text and the second is the title, so the dialog shows the exception
                // message as its text and the method name as its caption.
                MessageBox.Show(ex.Message, "RestoreDevexpressLayout");
            }
        }

        /// <summary>
        /// Makes the grid's column set match the DataTable's columns in two passes. Given table
        /// columns A and B and grid columns B and C, A is added as a hidden column and C is
        /// removed. The same view instance that was changed is returned.
        /// </summary>
        private GridView addAndRemoveColumns(DataTable dtCopronabtesImportados, GridView GVComprobantesImportados)
        {



            foreach (DataColumn dc in dtCopronabtesImportados.Columns)
            {
                // New columns are created hidden, so columns that appear in the data don't change
                // what the user sees until they are shown.
                if (GVComprobantesImportados.Columns.ColumnByFieldName(dc.ColumnName) == null)
                {
                    GridColumn column = new GridColumn();
                    column.FieldName = dc.ColumnName;
                    column.Caption = dc.Caption;
                    column.Visible = false;
                    GVComprobantesImportados.Columns.Add(column);
                }
            }

            // Columns to drop are collected first and removed afterwards, because removing items
            // from Columns while enumerating it would break the foreach.
            var toDelete = new List<GridColumn>();
            foreach (GridColumn gc in GVComprobantesImportados.Columns)
            {
                // DataColumnCollection.Contains compares names case-insensitively, so a grid
                // column differing from a table column only in case is kept.
                if (!dtCopronabtesImportados.Columns.Contains(gc.FieldName))
                {
                    toDelete.Add(gc);
                }
            }

            foreach (var dc in toDelete)
            {
                GVComprobantesImportados.Columns.Remove(dc);
            }

            return GVComprobantesImportados;
        }
        /// <summary>
        /// Converts an amount by the exchange rate and signs it by origin and document type. If
        /// anything throws inside the try, the unconverted input is returned. That happens with a
        /// null ORIGEN, or a null TIPOCOMPROBANTE when the origin is "Clientes" or "Proveedores".
        /// </summary>
        private double ToCurrency2(double _value, double TIPOCAMBIO, string MONEDA, string ORIGEN, string TIPOCOMPROBANTE)
        {
            try
            {

                // A rate of 0, 1, 10, 100 or 1000, or a currency listed in MonedasList (compared
                // trimmed and upper-cased), is treated as no conversion. For example, 100 with
                // rate 1000 stays 100 before the sign rule. A null MONEDA skips the list check.
                TIPOCAMBIO = TIPOCAMBIO == 0 || TIPOCAMBIO == 1 || TIPOCAMBIO == 10 || TIPOCAMBIO == 100 || TIPOCAMBIO == 1000 || (MONEDA != null && MonedasList.Contains(MONEDA.Trim().ToUpper()))
                                                                                                 ? 1
                                                                                                 : TIPOCAMBIO;

                // && binds tighter than ||, so this is true for customer income or supplier
                // expense. The comparisons are case-sensitive, and the amount keeps its own sign.
                // For example, 100 at rate 20.5 gives 2050.
                if (ORIGEN.Trim().Equals("Clientes".Trim()) && TIPOCOMPROBANTE.Equals("ingreso") || ORIGEN.Trim().Equals("Proveedores".Trim()) && TIPOCOMPROBANTE.Equals("egreso"))
                {
                    _value *= TIPOCAMBIO;
                }
                else if ((string.Compare(ORIGEN.Trim(), "Recibos de Nómina".Trim(), true) == 0) && (string.Compare(TIPOCOMPROBANTE, "egreso", true) == 0))
                {
                    // Payroll-receipt expenses are matched case-insensitively, and the converted
                    // amount is always negated. For example, 100 at rate 20.5 gives -2050, and
                    // -100 gives 2050.
                    _value = _value * TIPOCAMBIO * -1;
                }
                else
                {

                    // In every other case, a negative input is only scaled and a non-negative one
                    // is scaled and negated. With a positive rate, the result is therefore never
                    // positive. For example, 100 or -100 at rate 20.5 both give -2050.
                    _value = _value < 0 ? _value * TIPOCAMBIO : _value * TIPOCAMBIO * -1;
                }
                return _value;
            }
            catch
            {
                return _value;
            }
        }

        private void xANC110010_Activated(object sender, EventArgs e)
        {
            // bStart is cleared on the first activation, so later activations of the form skip
            // this block entirely.
            if (bStart)
            {
                bStart = false;
                // bEnableEvents is switched off around the work so that handlers checking the flag
                // do not react to changes made here.
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    try
                    {
                    }
                    finally
                    {
                        // The finally block restores bEnableEvents to true even if the guarded
                        // work throws, so events are never left disabled.
                        bStart = false;
                        bEnableEvents = true;
                    }
                }
            }
        }

    }
}
