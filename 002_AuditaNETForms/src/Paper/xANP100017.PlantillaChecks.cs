/*
 * These handlers serve the Plantilla2 to Plantilla6 check-box columns of
 * ReporteComparativogridView and keep one template per row across every row of a payment document.
 * Each handler reads the document number from the focused row and walks all data rows. For each
 * row with that document and status "V" or "R", it writes the new checked state into the clicked
 * column and clears the other five template columns. Rows with any other status get all six
 * columns cleared. Plantilla2, Plantilla3 and Plantilla6 also test the row's Vencimiento value;
 * when a row is out of range and the box is being checked, the user is asked once per click, and
 * that one Yes/No answer applies to every out-of-range row.
 */
using System;

using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.DXErrorProvider;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraLayout;
using LORVAVEX.MINETRA.WinForms;

namespace AuditaNET.Forms.Paper
{
    public partial class xANP100017 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Handles a click on the Plantilla2 check box, whose valid Vencimiento value is exactly 6.
        /// All the state it uses lives in local variables and the grid cells, so each click starts
        /// with no earlier answer.
        /// </summary>
        private void Plantilla2repositoryItemCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            // The sender is the in-place check editor, and its Checked property already holds the
            // state the user just clicked to. That value is used for every matching row rather
            // than each row's old cell value.
            CheckEdit checkEdit = sender as CheckEdit;
            GridView gridView = this.ReporteComparativogridView;
            GridColumn doctoColumn = gridView.Columns["DoctodePago39"];
            GridColumn plantillaColumn = gridView.Columns["Plantilla2"];
            int focusedRowHandle = gridView.FocusedRowHandle;
            // The document key comes from the focused row, so the clicked cell must belong to the
            // focused row. ToString on the returned cell value throws if the cell holds a null
            // reference.
            string docto = gridView.GetRowCellValue(focusedRowHandle, doctoColumn).ToString();
            bool isChecked = checkEdit.Checked;
            // dialogResult and answered together make the mismatch prompt appear at most once per
            // click. The first out-of-range row stores the user's answer, and later out-of-range
            // rows reuse it.
            DialogResult dialogResult = DialogResult.None;
            bool answered = false;
            // Every data row of the view is visited, including rows of the same document that are
            // scrolled out of view or inside collapsed groups.
            for (int rowHandle = 0; rowHandle < gridView.DataRowCount; rowHandle++)
            {
                bool isDataRow = gridView.IsDataRow(rowHandle);
                if (isDataRow)
                {
                    string rowDocto = gridView.GetRowCellValue(rowHandle, "DoctodePago39").ToString();
                    // This is an exact, case-sensitive string comparison, so document numbers that
                    // differ only in spacing or case are treated as different documents.
                    if (rowDocto == docto)
                    {
                        // Only the status codes "V" and "R" can take a template. Any other status,
                        // including a lower-case "v", goes to the else branch, which clears all
                        // six columns.
                        bool isValidStatus = gridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "V" || gridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "R";
                        if (isValidStatus)
                        {
                            // This is an unboxing cast, so the cell must hold a boxed int. A null
                            // cell, or one holding a decimal or another numeric type, throws
                            // InvalidCastException.
                            int dias = (int)gridView.GetRowCellValue(rowHandle, "Vencimiento");
                            // For example, Vencimiento 6 is in range and Vencimiento 5 or 7 is
                            // not. Those values lead to the prompt when checking, or to a silent
                            // write when unchecking.
                            bool inRange = dias == 6;
                            if (inRange)
                            {
                                // The clicked column is written first, then the other five are
                                // forced to false. This keeps at most one template checked on the
                                // row, and unchecking leaves the row with none.
                                gridView.SetRowCellValue(rowHandle, plantillaColumn, isChecked);
                                gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                gridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                gridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                            }
                            else
                            {
                                if (isChecked)
                                {
                                    // The prompt is shown only if no out-of-range row has been
                                    // answered during this click. For example, with three
                                    // out-of-range rows of the same document, one dialog appears
                                    // and its answer covers all three.
                                    bool askUser = !answered;
                                    if (askUser)
                                    {
                                        dialogResult = MessageBox.Show("Los rangos de la plantilla seleccionada no coinciden," + Environment.NewLine + "la Fecha Vencimiento debe ser = 6 dias,Desea Usarlo?", "Error de seleccion", MessageBoxButtons.YesNo);
                                    }
                                    // On a later out-of-range row no dialog is shown, so
                                    // dialogResult still holds the first answer. If the first
                                    // answer was No, every later out-of-range row is refused too.
                                    bool accepted = dialogResult == DialogResult.Yes;
                                    if (accepted)
                                    {
                                        // After Yes, an out-of-range row is treated exactly like
                                        // an in-range row: the template is set and the other five
                                        // are cleared.
                                        gridView.SetRowCellValue(rowHandle, plantillaColumn, isChecked);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                        answered = true;
                                    }
                                    else
                                    {
                                        // After No, only the clicked column is set back to false.
                                        // Any other template already checked on that row is left
                                        // as it was.
                                        gridView.SetRowCellValue(rowHandle, plantillaColumn, false);
                                        answered = true;
                                    }
                                }
                                else
                                {
                                    // Unchecking never needs confirmation, so an out-of-range row
                                    // is written directly. Since isChecked is false here, the row
                                    // ends with all six templates unchecked.
                                    gridView.SetRowCellValue(rowHandle, plantillaColumn, isChecked);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                }
                            }
                        }
                        else
                        {
                            // Rows of the same document with a status other than "V" or "R" cannot
                            // hold any template. All six columns are cleared, including the one
                            // just clicked, whatever the new checked state.
                            gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Handles the Plantilla3 check box. The flow is the same as the Plantilla2 handler, but
        /// the valid Vencimiento range is 7 to 9 inclusive.
        /// </summary>
        private void Plantilla3repositoryItemCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            CheckEdit checkEdit = sender as CheckEdit;
            GridView gridView = this.ReporteComparativogridView;
            GridColumn doctoColumn = gridView.Columns["DoctodePago39"];
            GridColumn plantillaColumn = gridView.Columns["Plantilla3"];
            int focusedRowHandle = gridView.FocusedRowHandle;
            string docto = gridView.GetRowCellValue(focusedRowHandle, doctoColumn).ToString();
            bool isChecked = checkEdit.Checked;
            // dias is declared outside the loop but is reassigned from each row before it is
            // tested. A value left from an earlier row is never used in a range test.
            int dias = 0;
            DialogResult dialogResult = DialogResult.None;
            bool answered = false;
            for (int rowHandle = 0; rowHandle < gridView.DataRowCount; rowHandle++)
            {
                bool isDataRow = gridView.IsDataRow(rowHandle);
                if (isDataRow)
                {
                    string rowDocto = gridView.GetRowCellValue(rowHandle, "DoctodePago39").ToString();
                    if (rowDocto == docto)
                    {
                        bool isValidStatus = gridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "V" || gridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "R";
                        if (isValidStatus)
                        {
                            dias = (int)gridView.GetRowCellValue(rowHandle, "Vencimiento");
                            // The upper bound is exclusive. For example, 7, 8 and 9 pass, while 10
                            // fails here and falls in Plantilla6's range instead; 6 fails here and
                            // belongs to Plantilla2.
                            bool inRange = dias >= 7 && dias < 10;
                            if (inRange)
                            {
                                gridView.SetRowCellValue(rowHandle, plantillaColumn, isChecked);
                                gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                gridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                gridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                            }
                            else
                            {
                                if (isChecked)
                                {
                                    // As in the Plantilla2 handler, the dialog appears only for
                                    // the first out-of-range row of this click. Every later
                                    // out-of-range row reuses the stored answer.
                                    bool askUser = !answered;
                                    if (askUser)
                                    {
                                        dialogResult = MessageBox.Show("Los rangos de la plantilla seleccionada no coinciden," + Environment.NewLine + "la Fecha Vencimiento debe ser >= 7 y < 10 dias,Desea Usarlo?", "Error de seleccion", MessageBoxButtons.YesNo);
                                    }
                                    bool accepted = dialogResult == DialogResult.Yes;
                                    if (accepted)
                                    {
                                        gridView.SetRowCellValue(rowHandle, plantillaColumn, isChecked);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                        answered = true;
                                    }
                                    else
                                    {
                                        // A refusal clears only Plantilla3 on this row, so a
                                        // template checked earlier in another column survives.
                                        gridView.SetRowCellValue(rowHandle, plantillaColumn, false);
                                        answered = true;
                                    }
                                }
                                else
                                {
                                    // Unchecking an out-of-range row needs no prompt. It leaves
                                    // the row with no template set, because the other five columns
                                    // are also cleared.
                                    gridView.SetRowCellValue(rowHandle, plantillaColumn, isChecked);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                                }
                            }
                        }
                        else
                        {
                            // For statuses other than "V" and "R", the row's Plantilla3 is cleared
                            // along with the rest, so such rows never keep a template.
                            gridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Handles the Plantilla4 check box. This handler does not read Vencimiento, so every "V"
        /// or "R" row of the document takes the new state with no prompt.
        /// </summary>
        private void Plantilla4repositoryItemCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            CheckEdit checkEdit = sender as CheckEdit;
            GridView gridView = this.ReporteComparativogridView;
            GridColumn doctoColumn = gridView.Columns["DoctodePago39"];
            GridColumn plantillaColumn = gridView.Columns["Plantilla4"];
            int focusedRowHandle = gridView.FocusedRowHandle;
            string docto = gridView.GetRowCellValue(focusedRowHandle, doctoColumn).ToString();
            bool isChecked = checkEdit.Checked;
            for (int rowHandle = 0; rowHandle < gridView.DataRowCount; rowHandle++)
            {
                bool isDataRow = gridView.IsDataRow(rowHandle);
                if (isDataRow)
                {
                    string rowDocto = gridView.GetRowCellValue(rowHandle, "DoctodePago39").ToString();
                    if (rowDocto == docto)
                    {
                        // StatusP is read twice from the grid; both reads must give a non-null
                        // value because ToString is called on each.
                        bool isValidStatus = gridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "V" || gridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "R";
                        if (isValidStatus)
                        {
                            // Checking Plantilla4 on one row applies it to every qualifying row of
                            // the same document, and it clears whichever other template those rows
                            // had.
                            gridView.SetRowCellValue(rowHandle, plantillaColumn, isChecked);
                            gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                        }
                        else
                        {
                            // Rows of the document with another status are fully cleared. Checking
                            // Plantilla4 therefore never leaves a template on them.
                            gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Handles the Plantilla5 check box. Like Plantilla4 it has no Vencimiento range, so the
        /// change applies to all "V" or "R" rows of the focused row's document without asking.
        /// </summary>
        private void Plantilla5repositoryItemCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            CheckEdit checkEdit = sender as CheckEdit;
            GridView gridView = this.ReporteComparativogridView;
            GridColumn doctoColumn = gridView.Columns["DoctodePago39"];
            GridColumn plantillaColumn = gridView.Columns["Plantilla5"];
            int focusedRowHandle = gridView.FocusedRowHandle;
            string docto = gridView.GetRowCellValue(focusedRowHandle, doctoColumn).ToString();
            bool isChecked = checkEdit.Checked;
            for (int rowHandle = 0; rowHandle < gridView.DataRowCount; rowHandle++)
            {
                bool isDataRow = gridView.IsDataRow(rowHandle);
                if (isDataRow)
                {
                    string rowDocto = gridView.GetRowCellValue(rowHandle, "DoctodePago39").ToString();
                    if (rowDocto == docto)
                    {
                        bool isValidStatus = gridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "V" || gridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "R";
                        if (isValidStatus)
                        {
                            // The new Plantilla5 state is written first, and then the five other
                            // template columns are cleared. This keeps the columns mutually
                            // exclusive on each qualifying row.
                            gridView.SetRowCellValue(rowHandle, plantillaColumn, isChecked);
                            gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                        }
                        else
                        {
                            // Non-"V"/"R" rows lose every template, Plantilla5 included, even when
                            // the user is checking the box.
                            gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Handles the Plantilla6 check box. The flow is the same as the Plantilla2 and Plantilla3
        /// handlers, with an open-ended range of 10 days or more.
        /// </summary>
        private void Plantilla6repositoryItemCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            CheckEdit checkEdit = sender as CheckEdit;
            GridView gridView = this.ReporteComparativogridView;
            GridColumn doctoColumn = gridView.Columns["DoctodePago39"];
            GridColumn plantillaColumn = gridView.Columns["Plantilla6"];
            int focusedRowHandle = gridView.FocusedRowHandle;
            string docto = gridView.GetRowCellValue(focusedRowHandle, doctoColumn).ToString();
            bool isChecked = checkEdit.Checked;
            DialogResult dialogResult = DialogResult.None;
            bool answered = false;
            for (int rowHandle = 0; rowHandle < gridView.DataRowCount; rowHandle++)
            {
                bool isDataRow = gridView.IsDataRow(rowHandle);
                if (isDataRow)
                {
                    string rowDocto = gridView.GetRowCellValue(rowHandle, "DoctodePago39").ToString();
                    if (rowDocto == docto)
                    {
                        bool isValidStatus = gridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "V" || gridView.GetRowCellValue(rowHandle, "StatusP").ToString() == "R";
                        if (isValidStatus)
                        {
                            int dias = (int)gridView.GetRowCellValue(rowHandle, "Vencimiento");
                            // There is no upper bound. For example, 10 or 45 passes, while 9
                            // fails, triggers the prompt when checking, and falls in Plantilla3's
                            // range instead.
                            bool inRange = dias >= 10;
                            if (inRange)
                            {
                                gridView.SetRowCellValue(rowHandle, plantillaColumn, isChecked);
                                gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                gridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                gridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                            }
                            else
                            {
                                if (isChecked)
                                {
                                    // A single click produces at most one dialog. The first
                                    // out-of-range row sets answered, whether the reply was Yes or
                                    // No.
                                    bool askUser = !answered;
                                    if (askUser)
                                    {
                                        dialogResult = MessageBox.Show("Los rangos de la plantilla seleccionada no coinciden," + Environment.NewLine + "la Fecha Vencimiento debe ser >= 10 dias,Desea Usarlo?", "Error de seleccion", MessageBoxButtons.YesNo);
                                    }
                                    bool accepted = dialogResult == DialogResult.Yes;
                                    if (accepted)
                                    {
                                        // After Yes, the out-of-range row receives Plantilla6 and
                                        // loses the other five templates, just as an in-range row
                                        // would.
                                        gridView.SetRowCellValue(rowHandle, plantillaColumn, isChecked);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                        gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                        answered = true;
                                    }
                                    else
                                    {
                                        // After No, only Plantilla6 is cleared on this row. Later
                                        // out-of-range rows of the same document take this branch
                                        // as well, without another dialog.
                                        gridView.SetRowCellValue(rowHandle, plantillaColumn, false);
                                        answered = true;
                                    }
                                }
                                else
                                {
                                    // Unchecking bypasses the prompt even for rows below 10 days,
                                    // leaving the row with all six templates false.
                                    gridView.SetRowCellValue(rowHandle, plantillaColumn, isChecked);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                                    gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                                }
                            }
                        }
                        else
                        {
                            // Rows whose status is neither "V" nor "R" have all six template
                            // columns cleared. Plantilla6 is cleared first, then the other five.
                            gridView.SetRowCellValue(rowHandle, "Plantilla6", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla1", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla2", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla3", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla4", false);
                            gridView.SetRowCellValue(rowHandle, "Plantilla5", false);
                        }
                    }
                }
            }
        }
    }
}
