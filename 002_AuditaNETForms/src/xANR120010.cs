/*
 * Shows a DataTable of records in a read-only grid whose columns bind by field name, so the table
 * needs columns such as "UUID", "Estado", "Resultado" and "Total". A caller loads it through
 * setDatasource. The designer wires the ribbon buttons to the find panel, Excel export and print
 * preview handlers, and the RowStyle handler colors each data row from its Estado and Resultado
 * values.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Data;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common.Classes;

namespace AuditaNET.Forms
{
    public partial class xANR120010 :
        eBookGeneralRibbonForm
    {
        public xANR120010()
        {
            InitializeComponent();
        }

        public void setDatasource(DataTable table)
        {
            ResultgridControl.DataSource = table;
            // Columns are resized after binding so their widths fit the loaded content instead of
            // the designer widths.
            ResultgridView.BestFitColumns();
        }

        private void xANR120010_Load( object sender, EventArgs e )
        {
            // The body runs only while the inherited bEnableEvents flag is set, and it clears that
            // flag, so later Load events leave the caption alone.
            if( bEnableEvents )
            {
                bEnableEvents = false;
                FormNameBarStaticItem.Caption = Name;
            } // if
        }

        private void bbiFind_ItemClick( object sender, ItemClickEventArgs e )
        {
            if( ResultgridView.IsFindPanelVisible )
            {
                ResultgridView.HideFindPanel();
            }
            else
            {
                ResultgridView.ShowFindPanel();
            }
        }

        private void bbiExcel_ItemClick( object sender, ItemClickEventArgs e )
        {
            CLS_Excel.ExportAndOpenExcelFile( ResultgridControl );
        }

        private void bbiPreview_ItemClick( object sender, ItemClickEventArgs e )
        {
            ResultgridView.ShowPrintPreview();
        }

        private void xvResult_RowStyle( object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e )
        {
            // Group rows and other non-data rows have negative handles and no Estado cell to read.
            if( e.RowHandle >= 0 )
            {
                string sEstado = ResultgridView.GetRowCellValue( e.RowHandle, ResultgridView.Columns[
                    "Estado" ]).ToString();
                // The comparison ignores case, so "CANCELADO" also matches. Besides the color, an
                // error is set on the Descargado field of the underlying DataRow.
                if( string.Compare( sEstado, "Cancelado", true ) == 0 )
                {
                    e.Appearance.BackColor = Color.Tomato;
                    ResultgridView.GetDataRow( e.RowHandle ).SetColumnError( DescargadogridColumn.FieldName, "Una factura cancelada no se puede descargar" );
                }
                if( !ResultgridView.GetRowCellValue( e.RowHandle, ResultgridView.Columns[
                    "Resultado" ] ).ToString().Contains( "OK" ) )
                {
                    // A cancelled row keeps Tomato. With Resultado "Error", Estado "Cancelado"
                    // stays Tomato, while any other Estado turns the row yellow.
                    if( string.Compare( sEstado, "Cancelado", true ) != 0 )
                    {
                        e.Appearance.BackColor = Color.Yellow;
                    }
                }
            }
        }
    }
}
