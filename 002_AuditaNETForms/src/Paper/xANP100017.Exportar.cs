/*
 * Exports and reports on the comparison grid ReporteComparativogridView and its source table
 * dt_grid. The grid goes to Excel through DevExpress export, the table goes to CSV through
 * WriteDataTable and QuoteValue, and a print preview uses Ledger page settings. For mailing,
 * dt_Errores gets its columns from CrearTablaErrores, and it must have them before
 * InsertarCorreosErroresyExistosos fills rows by position; ActualizarEnvio raises the mail count,
 * while GetErroresComplemento and ListaCorresosCC build the HTML error list and the CC address
 * list. The Resumen and second export handlers share the bEnableEvents flag, the cursor and
 * splashScreenManager1, setting them busy at the start and restoring them after success or error.
 * GetExcel reads a workbook by having BorderTemp save an autofitted copy through Excel automation,
 * loading that copy with ClosedXML and deleting it afterwards.
 */
using ClosedXML.Excel;
using DevExpress.Utils;
using DevExpress.Utils.Menu;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Card;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraGrid.Views.Layout;
using DevExpress.XtraPrinting;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.Catalogos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Excel = Microsoft.Office.Interop.Excel;

namespace AuditaNET.Forms.Paper
{
    public partial class xANP100017 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Metos Publicos

        
        /// <summary>
        /// Writes the given view to an .xlsx file at FileName, whatever extension the name has,
        /// then asks the shell to open the result; the existence of the file afterwards is the only
        /// success test.
        /// </summary>
        private void ExportToExceltoPdf(string FileName, DevExpress.XtraGrid.Views.Grid.GridView DataView, GridControl GridC, bool AutoSize)
        {
            string Extension;
            FileInfo info = new FileInfo(FileName);
            Extension = info.Extension;

            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.UsePrintStyles = false;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;
            // Lets the view create columns for every field of its data source when it has none of
            // its own.
            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;
            // Sizes each column to its content before export, so the WYSIWYG export carries those
            // widths into the workbook.
            DataView.BestFitColumns();

            // DefaultExportType is a static setting, so it stays in force for every later export
            // in the process, including ExportToExceltoPdf2.
            DevExpress.Export.ExportSettings.DefaultExportType = DevExpress.Export.ExportType.WYSIWYG;

            // Exports the view itself, not GridC, so the file reflects this view's layout,
            // grouping and print options set above.
            DataView.ExportToXlsx(FileName);

            if (System.IO.File.Exists(FileName))
            {
                try
                {
                    // Opening the file through its associated program may fail (for example, when
                    // no program is registered); the catch reports that and the completion message
                    // is still shown.
                    System.Diagnostics.Process.Start(FileName);
                }
                catch
                {
                    MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                // Returning here skips the completion message, which appears only when the file
                // exists.
                return;
            }
            // Shown once the file is saved, even after a failed open.
            MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK);
        }

        /// <summary>
        /// Defines the nine columns of dt_Errores. InsertarCorreosErroresyExistosos writes by index
        /// 0 to 8, so this order must match its parameter order; calling this twice throws because
        /// the column names repeat. Only StatusEnvio is typed as Boolean, and the rest default to
        /// string.
        /// </summary>
        private void CrearTablaErrores()
        {
            dt_Errores.Columns.Add("StatusEnvio", typeof(Boolean));
            dt_Errores.Columns.Add("DoctodePago39");
            dt_Errores.Columns.Add("RFC");
            dt_Errores.Columns.Add("Proveedor");
            dt_Errores.Columns.Add("Nivel");
            dt_Errores.Columns.Add("Error");
            dt_Errores.Columns.Add("Comentarios");
            dt_Errores.Columns.Add("EnviadoA");
            dt_Errores.Columns.Add("Estatus");
        }
        /// <summary>
        /// Appends one row to dt_Errores from the arguments, in the column order set by
        /// CrearTablaErrores, so that method must have run first.
        /// </summary>
        private void InsertarCorreosErroresyExistosos(Boolean? StatusCorreo, string DoctodePago39, string RFC, string Proveedor, string Nivel, string Error, string Comentarios, string EnviadoA, string Estatus )
        {
            var dt_aux = this.dt_Errores.NewRow();
            var auxRow= dt_Errores.NewRow();
            // A null status is stored as DBNull.Value, so the Boolean cell reads as empty rather
            // than false.
            if (StatusCorreo == null)
            {
                auxRow[0] = DBNull.Value;
            }
            else
            {
                auxRow[0] = StatusCorreo;
            }
            auxRow[1] = DoctodePago39;
            auxRow[2] = RFC;
            auxRow[3] = Proveedor;
            auxRow[4] = Nivel;
            auxRow[5] = Error;
            auxRow[6] = Comentarios;
            auxRow[7] = EnviadoA;
            auxRow[8] = Estatus;
            // The row exists in the table only from this Add onward; NewRow alone builds a
            // detached row.
            dt_Errores.Rows.Add(auxRow);
        }

        /// <summary>
        /// Returns the label of the highest-numbered template flag that is true, because each later
        /// check overwrites the earlier result. For example, Plantilla2 and Plantilla5 both true
        /// gives "Plantilla 5"; all six false gives an empty string. A DBNull in any of the six
        /// columns makes the Boolean cast throw.
        /// </summary>
        private string SelecciondePlantilla(DataRow nRow)
        {
            string PlantillaSeleccionada = string.Empty;

                if ((Boolean)nRow["Plantilla1"] == true)
                {
                    PlantillaSeleccionada="Plantilla 1";
                }
                if ((Boolean)nRow["Plantilla2"] == true)
                {
                    PlantillaSeleccionada = "Plantilla 2";
                }
                if ((Boolean)nRow["Plantilla3"] == true)
                {
                    PlantillaSeleccionada = "Plantilla 3";
                }
                if ((Boolean)nRow["Plantilla4"] == true)
                {
                    PlantillaSeleccionada = "Plantilla 4";
                }
                if ((Boolean)nRow["Plantilla5"] == true)
                {
                    PlantillaSeleccionada = "Plantilla 5";
                }
                if ((Boolean)nRow["Plantilla6"] == true)
                {
                    PlantillaSeleccionada = "Plantilla 6";
                }
            
            return PlantillaSeleccionada;
        }
        /// <summary>
        /// Builds a ';'-separated address list from the contacts loaded for the level, company code
        /// and PC. The list is built only if at least one loaded row has NivelDeEscalacion equal to
        /// the requested level; otherwise the result is empty, even when Correo is given.
        /// </summary>
        private string ListaCorresosCC(string Correo, int NivelEscalacionContacto, string CompanyCode, string PC)
        {
            DataTable dt = new DataTable();
            string ListaCorreos =string.Empty;
            CLS_PDirectorio_BAL BC = new CLS_PDirectorio_BAL();
            dt = BC.CargarListaContactosbyNiveles(NivelEscalacionContacto, CompanyCode, PC);

            // The filter text is built from the integer level; for example, level 2 gives
            // "NivelDeEscalacion =2".
            if (dt.Select("NivelDeEscalacion =" + NivelEscalacionContacto).Length > 0)
            {
                // Takes the fourth column (index 3) of every loaded row, not only the rows that
                // matched the level filter.
                foreach (DataRow item in dt.Rows)
                {
                    if (ListaCorreos == "")
                    {
                        ListaCorreos = item[3].ToString();
                    }
                    else
                    {
                        ListaCorreos = ListaCorreos + ";" + item[3].ToString();
                    }
                }
                // Correo goes last. For example, rows with a and b plus Correo c give "a;b;c".
                if (Correo!="")
                {
                    ListaCorreos = ListaCorreos + ";" + Correo;
                }
                
            }
            return ListaCorreos;
        }


        /// <summary>
        /// Colors data rows whose Definicion is exactly "Complementos De Pagos Erroneos" pale
        /// yellow; group rows are never read, so they keep the default style.
        /// </summary>
        private void ReporteComparativogridView_RowStyle(object sender, RowStyleEventArgs e)
        {
            string Definicion = string.Empty;
            // Any failure reading the cell (a missing column or a null value) is swallowed, which
            // leaves Definicion empty and the row unstyled.
            try
            {
                if ((sender as DevExpress.XtraGrid.Views.Grid.GridView).IsDataRow(e.RowHandle))
                {
                    Definicion = ReporteComparativogridView.GetRowCellValue(e.RowHandle, ReporteComparativogridView.Columns["Definicion"]).ToString();
                }
            }
            catch
            { }
            if (Definicion== "Complementos De Pagos Erroneos")
            {
                e.Appearance.BackColor = Color.FromArgb(255, 255, 183);
            }
        }

        /// <summary>
        /// Adds one to CantidadeMail on every data row whose DoctodePago39 equals the given
        /// document, so several rows of one document all advance together; for example, a count of
        /// 2 becomes 3.
        /// </summary>
        private void ActualizarEnvio(string DoctoPago39Envio)
        {
            // Commits any value still in the active cell editor to the data source before counts
            // are read and written.
            ReporteComparativogridView.PostEditor();
            GridColumn ValorCount;
            ValorCount= ReporteComparativogridView.Columns["CantidadeMail"];
            int FRowHandle = ReporteComparativogridView.FocusedRowHandle;
            string DoctodePago39 = string.Empty;
            string Definicion = string.Empty;
            int Cnt = 0;

            // Data row handles run from 0 to DataRowCount - 1, so this visits each data row,
            // including rows inside collapsed groups.
            for (int rowhandle = 0; rowhandle < ReporteComparativogridView.DataRowCount; rowhandle++)
            {
               if (ReporteComparativogridView.IsDataRow(rowhandle))
                {
                   if (ReporteComparativogridView.GetRowCellValue(rowhandle, "DoctodePago39").ToString()== DoctoPago39Envio)
                    {
                        // An empty or non-numeric CantidadeMail cell makes the conversion throw,
                        // which propagates to the caller.
                        Cnt = Convert.ToInt32(ReporteComparativogridView.GetRowCellValue(rowhandle, "CantidadeMail").ToString()) + 1;
                        ReporteComparativogridView.SetRowCellValue(rowhandle, ValorCount, Cnt);
                    }
                    
                }

            }
        }
        /// <summary>
        /// Opens the xANP100027 summary dialog over dt_grid. The bEnableEvents check makes a click
        /// do nothing while a previous run has the flag cleared; the catch restores the flag, the
        /// cursor and the wait form before showing the exception text.
        /// </summary>
        private void barButtonItemResumen_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    if (!splashScreenManager1.IsSplashFormVisible)
                    {
                        Cursor = Cursors.WaitCursor;
                        splashScreenManager1.ShowWaitForm();
                        splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                        // Pumps pending messages so the wait form paints before the dialog is
                        // built on the UI thread.
                        Application.DoEvents();
                    }
                    xANP100027 Resumen = new xANP100027();
                    // Clone copies only the schema of dt_grid, so dt_Aux starts with the same
                    // columns and no rows.
                    dt_Aux = dt_grid.Clone();

                    DataView dvitems = new DataView(dt_grid);
                    // ToTable with distinct set to true keeps one row per unique combination of
                    // the four columns; for example, two rows with the same document, month,
                    // definition and amount become one.
                    DataTable Datataux = dvitems.ToTable(true, new string[] { "DoctodePago39", "Mes", "Definicion", "MontoMN" });
                    
                    Resumen.SP = splashScreenManager1;
                    Resumen.DtAux1 = dt_grid;
                    Resumen.DtPrin =  Datataux;

                    // ShowDialog blocks until the summary closes, so the cleanup below runs only
                    // afterwards.
                    Resumen.ShowDialog();
                    Resumen.Dispose();

                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                        Cursor = Cursors.Default;
                    }
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
            catch (Exception exc)
            {
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                    Cursor = Cursors.Default;
                }
                bEnableEvents = true;
                Cursor = Cursors.Default;
                MessageBox.Show(exc.ToString(), "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Builds an HTML list of distinct error texts from the childCount child rows of the group
        /// row currentRowHandle, leaving out error 013. A child counts if it belongs to DoctoPago39
        /// with StatusP "R", or has StatusP "V" with a non-empty Errores that is not the 013 text;
        /// both cases also need Notificar "True". The result is an empty string when nothing is
        /// collected.
        /// </summary>
        public string GetErroresComplemento(string DoctoPago39, int childCount, int currentRowHandle)
        {
            DevExpress.XtraGrid.Views.Grid.GridView view = ReporteComparativogridView;
            string Message = string.Empty;
            string StatusP = string.Empty;
            string Notificar = string.Empty;
            string DoctoPago39aux = string.Empty;
            string Errores = string.Empty;
            string ErroresSep = string.Empty;
            int cnt = 0;
            StringBuilder MensajeError = new StringBuilder();
            ArrayList list = new ArrayList();

            /*Obtencion del error 013 para que no se presente en la visualización del error.*/
            CLS_Errores_Paper_BAL _Error_Paper_BAL = new CLS_Errores_Paper_BAL();
            CLS_Errores_Paper_Info Error_Paper_Info = new CLS_Errores_Paper_Info();
            Error_Paper_Info = _Error_Paper_BAL.GetEntityObject("013");
            string ErrorP40sinPDF = string.Empty;
            // The excluded text is "Descripcion(Motivo)" of error 013, and it is compared with
            // whole error strings and with each ';'-separated part.
            ErrorP40sinPDF = string.Format("{0}({1})", Error_Paper_Info.Descripcion, Error_Paper_Info.Motivo);

            for (int i = 0; i <= childCount - 1; i++)
            {
                int rh2 = view.GetChildRowHandle(currentRowHandle, i);
                list.Add(view.GetRow(rh2));
                // The list holds only the row just added: this inner loop handles it once, and
                // RemoveAt(0) empties the list again before the next child.
                for (int x = 0; x < list.Count; x++)
                {
                    DataRow currentRow = (list[x] as DataRowView).Row;

                    StatusP = currentRow["StatusP"].ToString();
                    Notificar = currentRow["Notificar"].ToString();
                    DoctoPago39aux = currentRow["DoctodePago39"].ToString();
                    Errores = currentRow["Errores"].ToString();

                    // The "V" branch does not compare the document number, so validated children
                    // with other errors contribute regardless of DoctoPago39.
                    if ((DoctoPago39aux == DoctoPago39 && StatusP == "R" && Notificar == "True") ||
                        (StatusP == "V"  && Notificar == "True" && !string.IsNullOrEmpty(currentRow["Errores"].ToString()) && Errores != ErrorP40sinPDF))
                    {
                        if (Errores.Contains(";"))
                        {
                            char[] delimitador = { ';' };
                            string[] valores = Errores.Split(delimitador);

                            for (int cntS = 0; cntS < valores.Length; cntS++)
                            {
                                // Duplicate removal is a substring test on the text collected so
                                // far, and each kept error is followed by ';'.
                                if (valores[cntS] != ErrorP40sinPDF && !ErroresSep.Contains(valores[cntS]))
                                {
                                    ErroresSep = ErroresSep + valores[cntS] + ";";
                                }
                            }
                        }
                        else
                        {
                            if (Errores != ErrorP40sinPDF && !ErroresSep.Contains(Errores))
                            {
                                ErroresSep = ErroresSep + Errores + ";";
                            }
                        }
                    }
                    cnt = cnt + 1;
                    list.RemoveAt(0);
                }
            }
            if (!string.IsNullOrEmpty(ErroresSep))
            {
                // Drops the trailing ';'. For example, children with "A;B" and "B" give "A;B;",
                // then "A;B", then two list items.
                ErroresSep = ErroresSep.Substring(0, ErroresSep.Length - 1);
                MensajeError.AppendLine("Lista Errores Encontrados: ");
                // The fragment is HTML: a heading line, an empty paragraph, and an unordered list
                // with one <li> per error.
                MensajeError.AppendLine("<p></p>");
                MensajeError.AppendLine("<ul>");

                if (ErroresSep.Contains(";"))
                {
                    char[] delimitador = { ';' };
                    string[] valores = ErroresSep.Split(delimitador);

                    for (int i = 0; i < valores.Length; i++)
                    {
                        MensajeError.AppendLine(string.Format("<li>{0}", valores[i]));
                    }
                }
                else
                {
                    MensajeError.AppendLine(string.Format("<li>{0}", ErroresSep));
                }
                MensajeError.AppendLine("</ul>");
            }
            if (string.IsNullOrEmpty(ErroresSep))
            {
                return string.Empty;
            }
            return MensajeError.ToString();
        }


        /// <summary>
        /// The preview uses the page setup applied by ReporteComparativogridView_PrintInitialize.
        /// </summary>
        private void barButtonItemPreview_ItemClick(object sender, ItemClickEventArgs e)
        {
            gridControl1.ShowPrintPreview();
        }

        /// <summary>
        /// Sets a portrait Ledger page with 5-unit side and bottom margins and a 50-unit top
        /// margin; the integer and float margin properties are both set to the same values.
        /// </summary>
        private void ReporteComparativogridView_PrintInitialize(object sender, PrintInitializeEventArgs e)
        {
            PrintingSystemBase ps = e.PrintingSystem as PrintingSystemBase;
            ps.PageSettings.Landscape = false;
            ps.PageSettings.BottomMargin = 5;
            ps.PageSettings.BottomMarginF = 5;
            ps.PageSettings.LeftMargin = 5;
            ps.PageSettings.LeftMarginF = 5;
            ps.PageSettings.RightMargin = 5;
            ps.PageSettings.RightMarginF = 5;
            ps.PageSettings.TopMargin = 50;
            ps.PageSettings.TopMarginF = 50;
            ps.PageSettings.PaperKind = PaperKind.Ledger;
        }

        /// <summary>
        /// Copies all rows of the comparison grid to the clipboard, keeps that text in
        /// CadenaCopiada, and exports the grid to a file chosen by the user. Unlike the summary
        /// handler, it runs without first checking bEnableEvents. The finally block restores the
        /// wait form, the flag and the cursor on every path, in addition to the same steps in the
        /// try and catch.
        /// </summary>
        private void barButtonItemExportar2_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {


            bEnableEvents = false;
            Cursor = Cursors.WaitCursor;
            if (!splashScreenManager1.IsSplashFormVisible)
            {
                splashScreenManager1.ShowWaitForm();
            }
            splashScreenManager1.SetWaitFormCaption("Por favor espere...");

            if (ReporteComparativogridView.RowCount > 0)
            {
                // Expanding groups first lets SelectAll and CopyToClipboard include the data rows
                // inside collapsed groups.
                ReporteComparativogridView.ExpandAllGroups();
                ReporteComparativogridView.SelectAll();
                // Clearing first makes ContainsText reflect only this copy; if no text arrives,
                // CadenaCopiada becomes empty.
                Clipboard.Clear();
                ReporteComparativogridView.CopyToClipboard();
                CadenaCopiada = Clipboard.ContainsText() ? Clipboard.GetText(TextDataFormat.Text) : string.Empty;
                // The save dialog opens while the wait form is still shown.
                ExportarExcel2(ReporteComparativogridView);
                ReporteComparativogridView.ClearSelection();
                }
            else
            {
                MessageBox.Show("No hay registros", "Exportar", MessageBoxButtons.OK);
            }
            if (splashScreenManager1.IsSplashFormVisible)
            {
                splashScreenManager1.CloseWaitForm();
            }
            bEnableEvents = true;
            Cursor = Cursors.Default;
        }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), "Error al Exportar", MessageBoxButtons.OK);
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }

            finally
            {
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// The second export: asks for the workbook's path and exports the grid there through ExportToExceltoPdf2, as the
        /// first export button does through ExportToExceltoPdf.
        /// </summary>
        private void ExportarExcel2(DevExpress.XtraGrid.Views.Grid.GridView DataView)
        {
            using (SaveFileDialog sfd = new SaveFileDialog() { Filter = "Excel (2010) (.xlsx)|*.xlsx" })
            {
                // Any result except Cancel proceeds with the chosen path; AutoSize false turns off
                // the print AutoWidth option, so columns keep their own widths.
                if (sfd.ShowDialog() != DialogResult.Cancel)
                    ExportToExceltoPdf2(sfd.FileName, DataView, gridControl1, false);
            }
        }

        /// <summary>
        /// Exports the whole GridControl and picks the format from the file extension. Unlike
        /// ExportToExceltoPdf, it does not best-fit columns or let the view create its own columns.
        /// </summary>
        private void ExportToExceltoPdf2(string FileName, DevExpress.XtraGrid.Views.Grid.GridView DataView, GridControl GridC, bool AutoSize)
        {
            string Extension;
            FileInfo info = new FileInfo(FileName);
            Extension = info.Extension;

            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.UsePrintStyles = false;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;

            DevExpress.Export.ExportSettings.DefaultExportType = DevExpress.Export.ExportType.WYSIWYG;

            // The match is case-sensitive and covers only ".xls" and ".xlsx". Any other extension
            // writes nothing, and the Exists check then reports a save failure unless a file is
            // already at that path.
            switch (Extension)
            {
                case ".xls":
                    GridC.ExportToXls(FileName);
                    break;
                case ".xlsx":
                    GridC.ExportToXlsx(FileName);
                    break;
            }

            if (System.IO.File.Exists(FileName))
            {
                try
                {
                    System.Diagnostics.Process.Start(FileName);
                }
                catch
                {
                    MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK);
        }

        /// <summary>
        /// Writes dt_grid, the whole source table rather than what the grid shows after filtering,
        /// to a CSV file with a header row, then opens it. StreamWriter replaces any existing file
        /// and writes UTF-8.
        /// </summary>
        private void barButtonItem2_ItemClick(object sender, ItemClickEventArgs e)
        {
            using (var sfd = new SaveFileDialog() {Filter = "Csv(.csv)|*.csv" })
            {
                if (sfd.ShowDialog() != DialogResult.Cancel)
                {
                    using (var sw = new StreamWriter(sfd.FileName))
                    {
                        // The using block closes the writer before the file is checked and opened,
                        // so the content is complete on disk.
                        WriteDataTable(dt_grid, sw, true);
                    }

                    if (System.IO.File.Exists(sfd.FileName))
                    {
                        try
                        {
                            System.Diagnostics.Process.Start(sfd.FileName);
                        }
                        catch
                        {
                            MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + sfd.FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                    else
                    {
                        MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + sfd.FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
            }
        }
        /// <summary>
        /// Writes the table as comma-separated lines, quoting every header and every field so that
        /// commas and line breaks inside values stay within one field. DBNull values become ""
        /// because their ToString is empty. Numbers and dates use the current culture's ToString.
        /// The method flushes but does not close the writer, which stays owned by the caller.
        /// </summary>
        public static void WriteDataTable(DataTable sourceTable, TextWriter writer, bool includeHeaders)
        {
            if (includeHeaders)
            {
                IEnumerable<String> headerValues = sourceTable.Columns
                    .OfType<DataColumn>()
                    .Select(column => QuoteValue(column.ColumnName));

                writer.WriteLine(String.Join(",", headerValues));
            }

            IEnumerable<String> items = null;

            foreach (DataRow row in sourceTable.Rows)
            {
                items = row.ItemArray.Select(o => QuoteValue(o != null ? o.ToString() : String.Empty));
                writer.WriteLine(String.Join(",", items));
            }

            writer.Flush();
        }

        /// <summary>
        /// Wraps the value in double quotes and doubles any quote inside it; for example, a"b
        /// becomes "a""b". A null value throws, and callers here pass only column names and
        /// ToString results.
        /// </summary>
        private static string QuoteValue(string value)
        {
            return String.Concat("\"", value.Replace("\"", "\"\""), "\"");
        }

        /// <summary>
        /// Reads every sheet of a workbook into a DataSet. The first row of each sheet becomes the column
        /// names, and each later row is loaded by cell position as text. For cells that contain a
        /// formula, the cached result is used.
        /// </summary>
        public System.Data.DataSet GetExcel(string FileName, string Direccion, string NombreArchivo)
        {
            // Declared outside the try so the finally block can delete the copy; if Path.Combine
            // throws first, it stays null and File.Exists returns false.
            string rutaArchivotemp = null;
            try
            {

                bool iQ = true;
                // The copy sits next to the original, named with a "Temp" prefix, and an existing
                // file of that name is overwritten by Excel's save.
                string nombrearchivoTemp = "Temp" + NombreArchivo;
                string rutaArchivo = Path.Combine(Direccion, NombreArchivo);
                rutaArchivotemp = Path.Combine(Direccion, nombrearchivoTemp);
                // Reading is done on the copy that Excel saved, so the original file is never
                // opened by ClosedXML.
                BorderTemp(rutaArchivo, rutaArchivotemp);

                using (var wb = new XLWorkbook(rutaArchivotemp))
                {
                    var Hojastotales = wb.Worksheets.Count();
                    int contador2 = 1;
                    var ds = new DataSet();
                    for (int ij = 1; ij <= Hojastotales; ij++)
                    {
                        var ws = wb.Worksheet(ij);
                        var dt = new DataTable();
                        // Resetting the flag per sheet makes each sheet's first row its header.
                        iQ = true;
                        int primeraColumna = 1;
                        foreach (IXLRow row in ws.Rows())
                        {
                            contador2 = contador2 + 1;
                            if (contador2 == 20)
                            {
                                contador2 = 12;
                            }
                            // iQ is reset for each sheet, so the first row of every sheet is used
                            // as headers.
                            if (iQ)
                            {
                                foreach (IXLCell cell in row.Cells())
                                {
                                    if (dt.Columns.Count == 0)
                                    {
                                        // The header's first used cell fixes where data columns
                                        // start. For example, headers in C through F give
                                        // primeraColumna 3 and four columns, so each data row
                                        // reads cells 3 to 6.
                                        primeraColumna = cell.Address.ColumnNumber;
                                    }
                                    // Each header text becomes a column name; an empty header gets
                                    // a generated name, and a repeated header throws.
                                    dt.Columns.Add(cell.Value.ToString());
                                }

                                iQ = false;
                            }
                            else
                            {
                                // Adds a blank row first, then fills it by index i, which maps to
                                // cell primeraColumna + i.
                                dt.Rows.Add();
                                int i = 0;
                                foreach (IXLCell cell in row.Cells(primeraColumna, primeraColumna + dt.Columns.Count - 1))
                                {
                                    if (cell.HasFormula)
                                    {
                                        // Uses the result stored in the file for formula cells
                                        // instead of having ClosedXML evaluate the formula.
                                        dt.Rows[dt.Rows.Count - 1][i] = cell.CachedValue;
                                    }
                                    else
                                    {
                                        dt.Rows[dt.Rows.Count - 1][i] = cell.Value.ToString();
                                    }

                                    i++;
                                }
                            }
                        }

                        // One DataTable per sheet, added in sheet order.
                        ds.Tables.Add(dt);
                    }
                    return ds;
                }
            }
            catch (Exception ex)
            {
                string message = string.Format("CLS_Excel.GetExcelDataXLSX: {0}", ex.Message);
                Console.WriteLine(message);
                // The original exception is replaced by a plain Exception carrying only the
                // prefixed message, which is also written to the console.
                throw new Exception(message);
            }
            finally
            {
                // Runs on success and on failure, so the copy is removed either way.
                if (File.Exists(rutaArchivotemp))
                { File.Delete(rutaArchivotemp); }
            }
        }

        /// <summary>
        /// Opens FileName read-only in a new Excel instance, autofits the columns of the active
        /// sheet only, and saves the result as FileDestino. On failure, the workbook is closed
        /// without saving and the exception is rethrown. The finally block releases the COM objects
        /// and quits Excel so no instance stays running.
        /// </summary>
        public void BorderTemp(string FileName, string FileDestino)
        {
            Excel.Application objApp;
            Excel.Workbook objWorkbook = null;
            objApp = new Excel.Application();
            try
            {
                objWorkbook = objApp.Workbooks.Open(FileName, 0, true, 5, "", "", true, Excel.XlPlatform.xlWindows, "\t", false, false, 0, true, 1, 0);
                ((Excel.Worksheet)objWorkbook.ActiveSheet).Columns.AutoFit();
                objWorkbook.SaveAs(FileDestino, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Excel.XlSaveAsAccessMode.xlNoChange, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing);
                // Closes the workbook once the copy is saved; the finally block still releases it
                // and quits Excel.
                objApp.Workbooks.Close();
            }
            catch
            {
                if (objWorkbook != null)
                {
                    objWorkbook.Close(false);
                }
                throw;
            }
            finally
            {
                if (objWorkbook != null)
                {
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkbook);
                }
                objApp.Quit();
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objApp);
            }
        }

        /// <summary>
        /// Disposes the designer's component container only when called from Dispose (disposing
        /// true), then lets the base form release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion
    }
}
