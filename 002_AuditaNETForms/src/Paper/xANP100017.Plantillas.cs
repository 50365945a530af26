/*
 * Ribbon button handlers that set boolean template columns (Plantilla1 to Plantilla6) or clear the
 * Notificar column on rows of ReporteComparativogridView. Each handler works from the rows checked
 * in TempGridCheckMarkSelection and takes the DoctodePago39 value of each one. It then scans every
 * data row of the grid and updates every row whose DoctodePago39 matches that value. Only rows
 * whose StatusP is "V" or "R" can receive a template. The Plantilla01 to Plantilla03 handlers also
 * check the integer Vencimiento column against a range and ask the user before assigning outside
 * it. The checkmark selection is read by all handlers but cleared only by the Desmarcar handler.
 */
using System;
using System.Data;
using System.Resources;
using System.Windows.Forms;
using ClosedXML.Excel;
using DevExpress.Data.Filtering;
using DevExpress.LookAndFeel;
using DevExpress.Utils;
using DevExpress.XtraEditors;
using DevExpress.XtraBars;
using DevExpress.XtraEditors.ButtonPanel;
using DevExpress.XtraEditors.ViewInfo;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraGrid.Views.Layout;
using DevExpress.Dashboard.Win.Native;
using DevExpress.XtraGrid.Views.Card;
using CrystalDecisions.Shared;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Card.ViewInfo;
using DevExpress.XtraPivotGrid;
using DevExpress.Xpo;
using DevExpress.Data.Entity;
using DevExpress.XtraGrid.Menu;
using DevExpress.XtraGrid.Repository;

namespace AuditaNET.Forms.Paper
{
    public partial class xANP100017 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Assigns Plantilla1 to each eligible row that matches a checked document number and sets
        /// the other five template flags to false, so that at most one of Plantilla1–Plantilla6
        /// ends up true on such a row. Vencimiento must be 3, 4 or 5 for an assignment without a
        /// question. Outside that range the user is asked once per click, and that one answer is
        /// applied to every out-of-range row.
        /// </summary>
        private void Plantilla01barButtonIte_ItemClick(object sender, ItemClickEventArgs e)
        {
            var columna = ReporteComparativogridView.Columns["DoctodePago39"];
            // The target flag is written through this column object, while the other five flags
            // are written by field name; both overloads of SetRowCellValue reach the same row
            // cells.
            var PlantillaColumn = ReporteComparativogridView.Columns["Plantilla1"];
            string Identificador = string.Empty;
            int Vencimiento = 0;
            bool Verdadero = true;
            // Mensaje keeps the user's answer across iterations of both loops. EditarMensaje
            // records that the question has already been asked, so later out-of-range rows reuse
            // the first answer instead of showing the dialog again.
            DialogResult Mensaje = DialogResult.None;
            bool EditarMensaje = false;
            // With a null selection object or zero checked rows, no cell is changed and the
            // message in the else branch is shown instead.
            if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
            {
                // Each checked entry supplies one DoctodePago39 value. Two checked rows with the
                // same value cause the same grid rows to be processed twice, which gives the same
                // flags because the dialog answer is cached.
                for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                {
                    // The cast requires the grid to be bound to a DataView or DataTable. Any other
                    // row type gives null from "as", and accessing .Row then throws. The
                    // identifier is read from the underlying DataRow, not from the grid cell.
                    Identificador = (TempGridCheckMarkSelection.GetSelectedRow(i) as DataRowView).Row["DoctodePago39"].ToString();
                    // Full scan of the grid's data rows for every checked entry, so the cost is
                    // SelectedCount × DataRowCount calls. Because rows are matched by value, every
                    // row that shares the checked row's DoctodePago39 is updated, not only the
                    // checked row itself.
                    for (int a = 0; a < ReporteComparativogridView.DataRowCount; a++)
                    {
                        var rowHandle = a;
                        if (ReporteComparativogridView.IsDataRow(rowHandle))
                        {
                            // ToString on the cell value throws if the cell returns null. Both
                            // sides are compared as exact, case-sensitive strings.
                            if (ReporteComparativogridView.GetRowCellValue(rowHandle, "DoctodePago39").ToString() == Identificador)
                            {
                                // Only status "V" or "R" qualifies for a template. A matching row
                                // with any other status goes to the final else branch, which sets
                                // all six flags to false.
                                if (ReporteComparativogridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "V" || ReporteComparativogridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "R")
                                {
                                    // The unboxing cast succeeds only when the cell holds a boxed
                                    // Int32. A DBNull, decimal, long or string value throws
                                    // InvalidCastException, and a null value throws
                                    // NullReferenceException, which ends the handler partway
                                    // through the rows.
                                    Vencimiento = (int)ReporteComparativogridView.GetRowCellValue(rowHandle, "Vencimiento");
                                    // Example: a Vencimiento of 3, 4 or 5 is accepted directly. A
                                    // value of 6 (the Plantilla02 value), 2 or 7 goes to the
                                    // confirmation path.
                                    if (Vencimiento >= 3 && Vencimiento < 6)
                                    {
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, Verdadero);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                    }
                                    else
                                    {
                                        if (Verdadero)
                                        {
                                            // Trace: two checked rows have Vencimiento 8 and 10.
                                            // The row with 8 shows the dialog and sets
                                            // EditarMensaje. The row with 10 skips the dialog and
                                            // reuses that same answer in Mensaje.
                                            if (!EditarMensaje)
                                            {
                                                Mensaje = MessageBox.Show("Los rangos de la plantilla seleccionada no coinciden," + Environment.NewLine + "la Fecha Vencimiento debe ser >= 3 y < 6 dias,Desea Usarlo?", "Error de seleccion", MessageBoxButtons.YesNo);
                                            }
                                            
                                            // When the dialog was skipped, Mensaje still holds the
                                            // first answer of this click, because it is declared
                                            // outside both loops.
                                            if (Mensaje == DialogResult.Yes)
                                            {
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, Verdadero);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                                // Setting EditarMensaje after either answer is what
                                                // suppresses the dialog for the rest of this click.
                                                EditarMensaje = true;
                                            }
                                            else
                                            {
                                                // On "No", only Plantilla1 is set to false. The
                                                // other five flags keep their earlier values, so a
                                                // row already assigned another template keeps it.
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, false);
                                                EditarMensaje = true;
                                            }
                                        }
                                        else
                                        {
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, Verdadero);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                        }
                                    }
                                }
                                else
                                {
                                    // A matching row whose status is not "V" or "R" has every
                                    // template flag set to false, even if it previously held one.
                                    // Applying a template to a mixed selection therefore also
                                    // resets the ineligible rows.
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Shown when nothing is checked. No grid value is changed in this case.
                MessageBox.Show("No se ha seleccionado ningun complemento", "Plantilla 01", MessageBoxButtons.OK);
            }
        }
        /// <summary>
        /// Same flow as the Plantilla01 handler, but it targets Plantilla2. Rows qualify without a
        /// question only when Vencimiento is exactly 6. The dialog answer is again cached for the
        /// whole click through Mensaje and EditarMensaje.
        /// </summary>
        private void Plantilla02barButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            var columna = ReporteComparativogridView.Columns["DoctodePago39"];
            var PlantillaColumn = ReporteComparativogridView.Columns["Plantilla2"];
            var focusedRowHandle = ReporteComparativogridView.FocusedRowHandle;
            string Identificador = string.Empty;
            int Vencimiento = 0;
            bool Verdadero = true;
            DialogResult Mensaje = DialogResult.None;
            bool EditarMensaje = false;
            // Without a usable selection, only the message in the else branch at the end runs.
            if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
            {
                for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                {
                    // Requires the checked rows to be DataRowView items, as in the Plantilla01
                    // handler.
                    Identificador = (TempGridCheckMarkSelection.GetSelectedRow(i) as DataRowView).Row["DoctodePago39"].ToString();
                    for (int a = 0; a < ReporteComparativogridView.DataRowCount; a++)
                    {
                        var rowHandle = a;
                        if (ReporteComparativogridView.IsDataRow(rowHandle))
                        {
                            // The match is by document number, so every grid row with this
                            // DoctodePago39 is processed.
                            if (ReporteComparativogridView.GetRowCellValue(rowHandle, "DoctodePago39").ToString() == Identificador)
                            {
                                if (ReporteComparativogridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "V" || ReporteComparativogridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "R")
                                {
                                    // The cell must hold a boxed Int32 for this cast to succeed.
                                    Vencimiento = (int)ReporteComparativogridView.GetRowCellValue(rowHandle, "Vencimiento");
                                    // Equality test: only 6 qualifies. Example: 5 falls in the
                                    // Plantilla01 range and 7 in the Plantilla03 range, so both
                                    // lead to the question here.
                                    if (Vencimiento == 6)
                                    {
                                        // Target flag set to true and the other five set to false,
                                        // keeping at most one template per row.
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, Verdadero);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                    }
                                    else
                                    {
                                        if (Verdadero)
                                        {
                                            // The dialog is shown only for the first out-of-range
                                            // row of this click.
                                            if (!EditarMensaje)
                                            {
                                                Mensaje = MessageBox.Show("Los rangos de la plantilla seleccionada no coinciden," + Environment.NewLine + "la Fecha Vencimiento debe ser = 6 dias,Desea Usarlo?", "Error de seleccion", MessageBoxButtons.YesNo);
                                            }

                                            if (Mensaje == DialogResult.Yes)
                                            {
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, Verdadero);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                                EditarMensaje = true;
                                            }
                                            else
                                            {
                                                // On "No", only Plantilla2 is cleared. Plantilla1
                                                // and Plantilla3–Plantilla6 keep whatever they held.
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, false);
                                                EditarMensaje = true;
                                            }
                                        }
                                        else
                                        {
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, Verdadero);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                        }
                                    }
                                }
                                else
                                {
                                    // An ineligible status has all six flags set to false,
                                    // including Plantilla2.
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Shown when no row is checked. No grid value is changed.
                MessageBox.Show("No se ha seleccionado ningun complemento", "Plantilla 02", MessageBoxButtons.OK);
            }
        }
        /// <summary>
        /// Plantilla03 variant of the same flow. Vencimiento must be from 7 to 9 (at least 7 and
        /// below 10) for a direct assignment. Any other value leads to the single cached
        /// confirmation dialog for this click.
        /// </summary>
        private void Plantilla03barButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            var columna = ReporteComparativogridView.Columns["DoctodePago39"];
            var PlantillaColumn = ReporteComparativogridView.Columns["Plantilla3"];
            var focusedRowHandle = ReporteComparativogridView.FocusedRowHandle;
            string Identificador = string.Empty;
            int Vencimiento = 0;
            bool Verdadero = true;
            DialogResult Mensaje = DialogResult.None;
            bool EditarMensaje = false;
            var info = (GridViewInfo)ReporteComparativogridView.GetViewInfo();
            // A null or empty selection leads only to the message at the end of the method.
            if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
            {
                for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                {
                    // The DataRowView cast requires a DataView or DataTable binding, as in the
                    // other handlers.
                    Identificador = (TempGridCheckMarkSelection.GetSelectedRow(i) as DataRowView).Row["DoctodePago39"].ToString();
                    for (int a = 0; a < ReporteComparativogridView.DataRowCount; a++)
                    {
                        var rowHandle = a;
                        if (ReporteComparativogridView.IsDataRow(rowHandle))
                        {
                            // Every grid row sharing this document number is updated, not just the
                            // checked one.
                            if (ReporteComparativogridView.GetRowCellValue(rowHandle, "DoctodePago39").ToString() == Identificador)
                            {
                                // Only "V" and "R" rows can receive Plantilla3. All other matching
                                // rows have all six flags set to false.
                                if (ReporteComparativogridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "V" || ReporteComparativogridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "R")
                                {
                                    // An unboxing cast: the value must be a boxed Int32, otherwise
                                    // it throws.
                                    Vencimiento = (int)ReporteComparativogridView.GetRowCellValue(rowHandle, "Vencimiento");
                                    // Example: Vencimiento 7, 8 or 9 is assigned directly. A value
                                    // of 10 or 6 goes through the confirmation dialog.
                                    if (Vencimiento >= 7 && Vencimiento <10)
                                    {
                                        // Sets the target to true and the other five to false, so
                                        // at most one template flag is true on the row.
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, Verdadero);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                        ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                    }
                                    else
                                    {
                                        if (Verdadero)
                                        {
                                            // The first out-of-range row asks the question. Later
                                            // ones reuse the stored answer.
                                            if (!EditarMensaje)
                                            {
                                                Mensaje = MessageBox.Show("Los rangos de la plantilla seleccionada no coinciden," + Environment.NewLine + "la Fecha Vencimiento debe ser >= 7 y < 10 dias,Desea Usarlo?", "Error de seleccion", MessageBoxButtons.YesNo);
                                            }

                                            if (Mensaje == DialogResult.Yes)
                                            {
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, Verdadero);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                                EditarMensaje = true;
                                            }
                                            else
                                            {
                                                // A "No" answer only clears Plantilla3 on the row
                                                // and leaves the other flags as they were.
                                                ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, false);
                                                EditarMensaje = true;
                                            }
                                        }
                                        else
                                        {
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, Verdadero);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                            ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                        }
                                    }
                                }
                                else
                                {
                                    // The six flags are set to false one after another. The order
                                    // does not affect the result because every one ends up false.
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Shown when nothing is checked in the selection.
                MessageBox.Show("No se ha seleccionado ningun complemento", "Plantilla 03", MessageBoxButtons.OK);
            }
        }
        /// <summary>
        /// Assigns Plantilla4 to matching "V" or "R" rows without any Vencimiento check, so no
        /// confirmation dialog exists here. Every eligible matching row receives the template,
        /// whatever its Vencimiento value.
        /// </summary>
        private void Plantilla04barButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            var columna = ReporteComparativogridView.Columns["DoctodePago39"];
            var PlantillaColumn = ReporteComparativogridView.Columns["Plantilla4"];
            var focusedRowHandle = ReporteComparativogridView.FocusedRowHandle;
            string Identificador = string.Empty;
            bool Verdadero = true;
            // Same guard as the other handlers: a null selection or zero checked rows only shows a
            // message.
            if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
            {
                for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                {
                    // The checked row must be a DataRowView. Its DoctodePago39 value is the key
                    // for the scan below.
                    Identificador = (TempGridCheckMarkSelection.GetSelectedRow(i) as DataRowView).Row["DoctodePago39"].ToString();
                    for (int a = 0; a < ReporteComparativogridView.DataRowCount; a++)
                    {
                        var rowHandle = a;
                        if (ReporteComparativogridView.IsDataRow(rowHandle))
                        {
                            // Matching by value means every grid row with this document number is
                            // updated.
                            if (ReporteComparativogridView.GetRowCellValue(rowHandle, "DoctodePago39").ToString() == Identificador)
                            {
                                // Status is the only condition for this template. Example: a "V"
                                // row with Vencimiento 2 and an "R" row with Vencimiento 15 both
                                // receive Plantilla4.
                                if (ReporteComparativogridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "V" || ReporteComparativogridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "R")
                                {
                                    // Target set to true and the other five set to false, so that
                                    // at most one template flag stays true on the row.
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, Verdadero);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                }
                                else
                                {
                                    // Rows with any other status have all six flags set to false,
                                    // including Plantilla4.
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Shown only when nothing is checked. No cell is changed.
                MessageBox.Show("No se ha seleccionado ningun complemento", "Plantilla 04", MessageBoxButtons.OK);
            }
        }
        /// <summary>
        /// Same as the Plantilla04 handler but for Plantilla5. It does not check Vencimiento, and
        /// it sets the other five template flags to false on every matching "V" or "R" row.
        /// </summary>
        private void Plantlla05barButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            var columna = ReporteComparativogridView.Columns["DoctodePago39"];
            var PlantillaColumn = ReporteComparativogridView.Columns["Plantilla5"];
            var focusedRowHandle = ReporteComparativogridView.FocusedRowHandle;
            string Identificador = string.Empty;
            bool Verdadero = true;
            // Without checked rows, only the message in the else branch runs.
            if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
            {
                for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                {
                    // Requires a DataRowView item, as in the other handlers.
                    Identificador = (TempGridCheckMarkSelection.GetSelectedRow(i) as DataRowView).Row["DoctodePago39"].ToString();
                    for (int a = 0; a < ReporteComparativogridView.DataRowCount; a++)
                    {
                        var rowHandle = a;
                        if (ReporteComparativogridView.IsDataRow(rowHandle))
                        {
                            // Updates every grid row with the checked document number, not just
                            // the checked row.
                            if (ReporteComparativogridView.GetRowCellValue(rowHandle, "DoctodePago39").ToString() == Identificador)
                            {
                                // Eligibility depends on StatusP alone here.
                                if (ReporteComparativogridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "V" || ReporteComparativogridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "R")
                                {
                                    // Keeps the one-template-per-row rule by setting the other
                                    // five flags to false.
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, Verdadero);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                }
                                else
                                {
                                    // An ineligible row loses all six template flags.
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Shown only when nothing is checked.
                MessageBox.Show("No se ha seleccionado ningun complemento", "Plantilla 05", MessageBoxButtons.OK);
            }
        }
        /// <summary>
        /// Sets Notificar to false on matching rows whose status is "V" or "R", then clears the
        /// checkmark selection. Template flags are not touched. Matching rows with any other status
        /// are left as they are, unlike the Plantilla handlers, which reset those rows.
        /// </summary>
        private void DesmarcarbarButtonItem_ItemClick_1(object sender, ItemClickEventArgs e)
        {
            // PostEditor saves any value still held in an active cell editor to the data source.
            // It runs first so that the reads and writes below work on committed values rather
            // than on a pending edit.
            ReporteComparativogridView.PostEditor();
            var columna = ReporteComparativogridView.Columns["DoctodePago39"];
            // Despite the variable name, the column written here is Notificar, not a template
            // column.
            var PlantillaColumn = ReporteComparativogridView.Columns["Notificar"];
            var focusedRowHandle = ReporteComparativogridView.FocusedRowHandle;
            string Identificador = string.Empty;
            string PlantillaName = string.Empty;
            // The value written into Notificar for every qualifying row. It is false throughout
            // this method.
            bool removeCheckMarks = false;
            if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
            {
                for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                {
                    // Requires DataRowView items, as in the template handlers. Every grid row with
                    // this DoctodePago39 value is affected.
                    Identificador = (TempGridCheckMarkSelection.GetSelectedRow(i) as DataRowView).Row["DoctodePago39"].ToString();
                    for (int a = 0; a < ReporteComparativogridView.DataRowCount; a++)
                    {
                        var rowHandle = a;
                        if (ReporteComparativogridView.IsDataRow(rowHandle))
                        {
                            if (ReporteComparativogridView.GetRowCellValue(rowHandle, "DoctodePago39").ToString() == Identificador)
                            {
                                // Two independent checks. A status equals at most one of "V" or
                                // "R", so each row is written at most once, and a row with any
                                // other status is not written at all.
                                if (ReporteComparativogridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "V")
                                {
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, removeCheckMarks);
                                }
                                if (ReporteComparativogridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "R")
                                {
                                    ReporteComparativogridView.SetRowCellValue(rowHandle, PlantillaColumn, removeCheckMarks);
                                }
                            }
                        }
                    }
                }
                // This call must come after the loops, because the loops read the selection
                // through GetSelectedRow by index. None of the template handlers clears the
                // selection.
                TempGridCheckMarkSelection.ClearSelection();
            }
            else
            {
                // Shown when nothing is checked. Neither the grid nor the selection is changed.
                MessageBox.Show("No se ha seleccionado ningun complemento", "Desmarcar", MessageBoxButtons.OK);
            }
        }
    }
}
