/*
 * Shows payment-complement detail rows from DtPrin in a grid, colours two validation columns and
 * exports the view to an .xlsx file. The caller sets the properties before the form loads; Load
 * then closes the caller's wait form, binds DtPrin and fits the columns. RowCellStyle colours
 * StatusP and ValidarMonto cells by their "V" or "R" value. The Excel button asks for a path and
 * runs the export under the bEnableEvents flag, which blocks a second export while one is running.
 */
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.WinForms;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace AuditaNET.Forms.Paper
{
    public partial class xANP100029 : eBookGeneralRibbonForm
    {
        public xANP100029() => InitializeComponent();

        /// <summary>
        /// Bound to the grid in Load; later changes to this property do not rebind the grid.
        /// </summary>
        public DataTable DtPrin { get; set; }
        public DataTable DtAux { get; set; }
        public string ClaveFiltro { get; set; }
        /// <summary>
        /// Must be assigned before the form loads, since Load reads IsSplashFormVisible without a
        /// null check.
        /// </summary>
        public SplashScreenManager SP { get; set; }

        private void xANP100029_Load(object sender, EventArgs e)
        {
            // A null ClaveFiltro concatenates as empty, giving " Detalles De  (Project)".
            Text = " Detalles De " + ClaveFiltro + " (" + LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName + ")";

            ((BarItem)FormNameBarStaticItem).Caption = Name;
            if (SP.IsSplashFormVisible)
            {
                SP.CloseWaitForm();
                Cursor = Cursors.Default;
            }

            // Opening the flag here enables the Excel export, which checks it before running.
            bEnableEvents = true;
            Cursor = Cursors.Default;

            gridControlDetalles.DataSource = DtPrin;

            // Resizing is on only for the best-fit pass, so users cannot drag column widths
            // afterwards.
            gridViewDetalles.OptionsCustomization.AllowColumnResizing = true;
            gridViewDetalles.BestFitColumns();
            gridViewDetalles.OptionsCustomization.AllowColumnResizing = false;
            gridViewDetalles.ExpandAllGroups();
        }

        private void gridViewDetalles_RowCellStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs e)
        {
            GridView GV = sender as GridView;

            if (e.Column.FieldName == "StatusP")
            {
                var status = gridViewDetalles.GetRowCellValue(e.RowHandle, GV.Columns["StatusP"]).ToString();
                // Values other than "V" and "R" keep the grid's default appearance.
                if (status == "V")
                {
                    ValidarStatusColores(e, Color.Green);
                }
                else if (status == "R")
                {
                    ValidarStatusColores(e, Color.Red);
                }
            };

            if (e.Column.FieldName == "ValidarMonto")
            {
                var validarMonto = gridViewDetalles.GetRowCellValue(e.RowHandle, GV.Columns["ValidarMonto"]).ToString();
                if (validarMonto == "V")
                {
                    ValidarStatusColores(e, Color.Green);
                }
                else if (validarMonto == "R")
                {
                    ValidarStatusColores(e, Color.Red);
                }
            };
        }

        private void barButtonItemExcel_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            using (SaveFileDialog SFD = new SaveFileDialog())
            {
                SFD.Filter = "Excel (2010) (.xlsx)|*.xlsx";
                if (SFD.ShowDialog() != DialogResult.Cancel)
                {
                    // A click that arrives while an export is running finds the flag false and
                    // does nothing.
                    if (bEnableEvents)
                    {
                        bEnableEvents = false;
                        Cursor = Cursors.WaitCursor;

                        try
                        {
                            ExportToExceltoPdf(SFD.FileName, gridViewDetalles, false);
                        }
                        finally
                        {
                            bEnableEvents = true;
                            Cursor = Cursors.Default;
                        }
                    }
                }

            }
        }

        private void ValidarStatusColores(DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs e, Color ColorSatus)
        {
            // Background and text share one colour, so the "V"/"R" text is hidden and the cell
            // shows as a solid block.
            e.Appearance.BackColor = ColorSatus;
            e.Appearance.ForeColor = ColorSatus;
        }

        /// <summary>
        /// Prepares the passed view's print options, best-fits its columns and writes
        /// gridViewDetalles to FileName, then opens the file in its associated application.
        /// </summary>
        private void ExportToExceltoPdf(string FileName, DevExpress.XtraGrid.Views.Grid.GridView DataView, bool AutoSize)
        {
            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.UsePrintStyles = false;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;
            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;
            DataView.BestFitColumns();
            // This static setting applies to every later grid export in the process, not only this
            // form.
            DevExpress.Export.ExportSettings.DefaultExportType = DevExpress.Export.ExportType.WYSIWYG;
            gridViewDetalles.ExportToXlsx(FileName);

            // The file's existence is the only check that the export wrote anything.
            if (System.IO.File.Exists(FileName))
            {
                try
                {
                    Process.Start(FileName);
                }
                catch
                {
                    MessageBox.Show("El archivo no se pudo abrir." + System.Environment.NewLine + System.Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                MessageBox.Show("El archivo no se pudo guardar." + System.Environment.NewLine + System.Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                // Returning here skips the completion message, which is shown only after a
                // successful save.
                return;
            }
            // Shown once the file is saved, even after a failed open.
            MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK);



        }
    }
}
