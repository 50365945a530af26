/*
 * Part of the xANP200111 form that prints the checked RFC grid, adds extra columns to grids and
 * tables, and fills in extra values from the SAT status query. FindExtraColumns queries each
 * result RFC, merges the replies, and then calls CreateNewColumnsInTable, which adds the missing
 * columns and records them through SetNewColumns. RowSetValuesFromRow then copies the values row
 * by row. The column helpers all skip the same fixed list of bookkeeping field names and compare
 * names in upper case. A small modal text prompt, a history dialog for the checked RFCs and the
 * Dispose override complete the file.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Drawing;

using DevExpress.XtraGrid.Columns;
using DevExpress.XtraEditors;

using DevExpress.XtraGrid.Views.Base;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraPrinting;
using DevExpress;

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP200111 : XtraForm
    {
        /// <summary>
        /// ExportarRegistrosPDF permite exportar los registros en un "pdf"
        /// </summary>
        /// <param name="Tipo">Tipo de exportación</param>
        /// <param name="Todos">Todos o solo los seleccionados</param>
        public void ExportarRegistrosPDF(string Tipo, bool Todos)
        {
            // Only the Articulo69 case gives "Articulo 69"; every other CurrentArticle value falls
            // to the default label "Articulo 69B".
            string Articulo = string.Empty;
            switch (this.CurrentArticle)
            {
                case ArticleType.Articulo69:
                    Articulo = "Articulo 69";
                    break;
                default:
                    Articulo = "Articulo 69B";
                    break;
            }

            string stxtNombre = @"{\rtf1\deff0{\fonttbl{\f0 Calibri;}{\f1 Times New Roman;}}{\colortbl ;\red0\green0\blue255 ;}{\*\defchp \f1\fs24}{\stylesheet {\ql\f1\fs24 Normal;}{\*\cs1\f1\fs24 Default Paragraph Font;}{\*\cs2\sbasedon1\f1\fs24 Line Number;}{\*\cs3\ul\f1\fs24\cf1 Hyperlink;}{\*\ts4\tsrowd\f1\fs24\ql\tscellpaddfl3\tscellpaddl108\tscellpaddfb3\tscellpaddfr3\tscellpaddr108\tscellpaddft3\tsvertalt\cltxlrtb Normal Table;}{\*\ts5\tsrowd\sbasedon4\f1\fs24\ql\trbrdrt\brdrs\brdrw10\trbrdrl\brdrs\brdrw10\trbrdrb\brdrs\brdrw10\trbrdrr\brdrs\brdrw10\trbrdrh\brdrs\brdrw10\trbrdrv\brdrs\brdrw10\tscellpaddfl3\tscellpaddl108\tscellpaddfr3\tscellpaddr108\tsvertalt\cltxlrtb Table Simple 1;}}{\*\listoverridetable}{\info{\creatim\yr2019\mo10\dy11\hr12\min13}{\version1}}\nouicompat\splytwnine\htmautsp\sectd\marglsxn0\margrsxn0\pard\plain\qc\sl480\slmult1{\lang2058\langfe2058\b\f1\fs28\cf0 Verificaci\u243\'f3n de Lista Negra (@TipoArt)}\lang2058\langfe2058\b\f1\fs28\par\pard\plain\qc{\lang2058\langfe2058\b\f1\fs24\cf0 Fecha Ultima \lang2058\langfe2058\b\f1\fs24\cf0 Verificaci\u243\'f3n: }\lang2058\langfe2058\b\f1\fs24\par\pard\plain\qc\sl480\slmult1{\lang2058\langfe2058\f1\fs24\cf0 @F_Ult}\lang2058\langfe2058\b\f1\fs28\par\pard\plain\qc{\lang2058\langfe2058\b\f1\fs24\cf0 Lista de RFC's en las listas negras}\lang2058\langfe2058\b\f1\fs24\par{\*\themedata";

            stxtNombre = stxtNombre.Replace("@F_Ult", labelControlDateVerification.Text);
            stxtNombre = stxtNombre.Replace("@TipoArt", Articulo);

            string stxtNombre2 = string.Empty;
            string LRFC_TMP2 = string.Empty;
            if (Tipo == "Individual")
            {
                // Only the "Individual" path changes the grid and opens a preview. This RTF header
                // has the same title and date placeholders as the one above, plus @NOENLISTA and
                // @NOENLISTARFC lines for RFCs not found in the lists.
                stxtNombre2 = @"{\rtf1\deff0{\fonttbl{\f0 Calibri;}{\f1 Times New Roman;}}{\colortbl ;\red0\green0\blue255 ;}{\*\defchp \f1\fs24}{\stylesheet {\ql\f1\fs24 Normal;}{\*\cs1\f1\fs24 Default Paragraph Font;}{\*\cs2\sbasedon1\f1\fs24 Line Number;}{\*\cs3\ul\f1\fs24\cf1 Hyperlink;}{\*\ts4\tsrowd\f1\fs24\ql\tscellpaddfl3\tscellpaddl108\tscellpaddfb3\tscellpaddfr3\tscellpaddr108\tscellpaddft3\tsvertalt\cltxlrtb Normal Table;}{\*\ts5\tsrowd\sbasedon4\f1\fs24\ql\trbrdrt\brdrs\brdrw10\trbrdrl\brdrs\brdrw10\trbrdrb\brdrs\brdrw10\trbrdrr\brdrs\brdrw10\trbrdrh\brdrs\brdrw10\trbrdrv\brdrs\brdrw10\tscellpaddfl3\tscellpaddl108\tscellpaddfr3\tscellpaddr108\tsvertalt\cltxlrtb Table Simple 1;}}{\*\listoverridetable}{\info{\creatim\yr2019\mo10\dy11\hr12\min13}{\version1}}\nouicompat\splytwnine\htmautsp\sectd\marglsxn0\margrsxn0\pard\plain\qc\sl480\slmult1{\lang2058\langfe2058\b\f1\fs28\cf0 Verificaci\u243\'f3n de Lista Negra (@TipoArt)}\lang2058\langfe2058\b\f1\fs28\par\pard\plain\qc{\lang2058\langfe2058\b\f1\fs24\cf0 Fecha Ultima \lang2058\langfe2058\b\f1\fs24\cf0 Verificaci\u243\'f3n: }\lang2058\langfe2058\b\f1\fs24\par\pard\plain\qc\sl480\slmult1{\lang2058\langfe2058\f1\fs24\cf0 @F_Ult}\lang2058\langfe2058\f1\fs24\par\pard\plain\qc{\lang2058\langfe2058\b\f1\fs24\cf0 @NOENLISTA}\lang2058\langfe2058\b\f1\fs24\par\pard\plain\qc\sl480\slmult1{\lang2058\langfe2058\f1\fs24\cf0 @NOENLISTARFC}\lang2058\langfe2058\f1\fs24\par\pard\plain\qc{\lang2058\langfe2058\b\f1\fs24\cf0 Lista de RFC's en las listas negras}\lang2058\langfe2058\b\f1\fs24\par{\*\themedata ";
                LRFC_TMP2 = "RFC's que no se encontraron en las listas negras: ";

                // @NOENLISTARFC must be replaced before @NOENLISTA. @NOENLISTA is a prefix of the
                // longer placeholder, so doing it first would leave a stray "RFC" after the
                // inserted label.
                stxtNombre2 = stxtNombre2.Replace("@NOENLISTARFC", LRFC_TMP);
                stxtNombre2 = stxtNombre2.Replace("@NOENLISTA", LRFC_TMP2);
                stxtNombre2 = stxtNombre2.Replace("@F_Ult", labelControlDateVerification.Text);
                stxtNombre2 = stxtNombre2.Replace("@TipoArt", Articulo);
                // The header is set on the grid's print options before the preview, so it is
                // printed above the grid rows.
                this.RFCSgridView.OptionsPrint.RtfReportHeader = stxtNombre2;

                if (!Todos)
                    this.RFCSgridView.ActiveFilter.Add(this.RFCSgridView.Columns["Marcar"], new ColumnFilterInfo("Marcar = 'True'"));
                else
                    this.RFCSgridView.ActiveFilter.Remove(this.RFCSgridView.Columns["Marcar"]);

                // The grid is grouped by gridColumn3 and all groups are expanded, so the preview
                // shows every row and not collapsed group headers.
                gridColumn3.Group();
                this.RFCSgridView.ExpandAllGroups();

                // These two date columns are shown only for printing and are hidden again once
                // ShowPrintPreview returns.
                this.FechaListaSATgridColumn.Visible = true;
                this.FechaActualizacionListagridColumn.Visible = true;

                // Pending window messages are processed so that the grouping and column changes
                // are applied before the preview is built.
                Application.DoEvents();
                this.RFCSgridView.ShowPrintPreview();

                // Grouping, column visibility and the Marcar filter are undone after the preview,
                // so the on-screen grid goes back to its normal layout.
                gridColumn3.UnGroup();

                this.FechaListaSATgridColumn.Visible = false;
                this.FechaActualizacionListagridColumn.Visible = false;

                // ColumnByFieldName is checked for null before removing the filter, so a grid
                // without a Marcar field does not fail here.
                GridColumn gridColumn1 = this.RFCSgridView.Columns.ColumnByFieldName("Marcar");

                if (gridColumn1 != null)
                {
                    this.RFCSgridView.ActiveFilter.Remove(gridColumn1);
                }
            }
        }

        /// <summary>
        /// Configura la página para la impresión de los registros
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void gridViewBoletinados_PrintInitialize(object sender, PrintInitializeEventArgs e)
        {
            // The margins are set in both their integer and float forms. The report is printed
            // landscape on Legal paper, with a 50 top margin to fit the RTF header and 5 on the
            // other sides.
            PrintingSystemBase systemBase = e.PrintingSystem as PrintingSystemBase;
            
            systemBase.PageSettings.Landscape = true;
            systemBase.PageSettings.BottomMargin = 5;
            systemBase.PageSettings.BottomMarginF = 5;
            systemBase.PageSettings.LeftMargin = 5;
            systemBase.PageSettings.LeftMarginF = 5;
            systemBase.PageSettings.RightMargin = 5;
            systemBase.PageSettings.RightMarginF = 5;
            systemBase.PageSettings.TopMargin = 50;
            systemBase.PageSettings.TopMarginF = 50;
            systemBase.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.Legal;
        }

        /// <summary>
        /// Agrega al gridview las columnas extras que se encontraron en su datatable
        /// </summary>
        /// <param name="gv">GridView origen</param>
        /// <returns>List string de las columnas que se agregaron</returns>
        public static List<string> CreateNewColumnsInGrid(GridView gv)
        {
            // Returns an empty list when gv is null or its DataSource is not a DataView, because
            // the table columns can only be reached through that view.
            List<string> NewColumns = new List<string>();
            if (gv != null)
            {
                DataView dv = gv.DataSource as DataView;
                if (dv != null && dv.Table != null && dv.Table.Columns != null)
                {
                    // Existing field names are stored in upper case so the match ignores case. For
                    // example, a table column "Estatus" is not added again if the grid already has
                    // "ESTATUS".
                    List<string> ColumnsActuales = new List<string>();
                    foreach (GridColumn gc in gv.Columns)
                        ColumnsActuales.Add(gc.FieldName.ToUpper());

                    // Bookkeeping fields that are never turned into grid columns, even when
                    // present in the data.
                    List<string> ColumnEliminar = new List<string>();
                    ColumnEliminar.AddRange(new string[] { "CVE_ENC",
                        "CVE_BLOQ",
                        "NUM_DOC",
                        "FHA_ALTA",
                        "FHA_CAMBIO",
                        "USUARIO",
                        "ULTIMOUSR",
                        "ACTUALIZADO",
                        "NUMDOCPADRE",
                        "BLQPADRE",
                        "CONT_ENC"});

                    // Each new column is added hidden and read-only, with the column name as its
                    // caption. The returned list keeps the original casing of the names.
                    foreach (DataColumn dc in dv.Table.Columns)
                    {
                        if (!ColumnsActuales.Contains(dc.ColumnName.ToUpper()) && !ColumnEliminar.Contains(dc.ColumnName.ToUpper()))
                        {
                            GridColumn NewColumn = new GridColumn();
                            NewColumn.Visible = false;
                            NewColumn.FieldName = dc.ColumnName;
                            NewColumn.Caption = dc.ColumnName;
                            NewColumn.OptionsColumn.AllowEdit = false;
                            NewColumn.OptionsColumn.ReadOnly = true;
                            gv.Columns.Add(NewColumn);
                            NewColumns.Add(dc.ColumnName);
                        }
                    }
                }
            }
            return NewColumns;
        }

        /// <summary>
        /// Agrega al gridview todas las columnas extras que se han agregado anteriormente
        /// </summary>
        /// <param name="gv1">GridView origen</param>
        /// <param name="gv2">GridView a agregar</param>
        /// <returns>List string de las columnas que se agregaron</returns>
        public List<string> CreateNewColumnsInGrid(GridView gv1, GridView gv2)
        {
            // No null check is made on gv1 or gv2. Names already in gv2 and names in the
            // bookkeeping list are skipped, and the comparison ignores case.
            List<string> ColumnsActuales = new List<string>();
            foreach (GridColumn gc in gv2.Columns)
                ColumnsActuales.Add(gc.FieldName.ToUpper());

            List<string> ColumnEliminar = new List<string>();
            ColumnEliminar.AddRange(new string[] { "CVE_ENC",
                    "CVE_BLOQ",
                    "NUM_DOC",
                    "FHA_ALTA",
                    "FHA_CAMBIO",
                    "USUARIO",
                    "ULTIMOUSR",
                    "ACTUALIZADO",
                    "NUMDOCPADRE",
                    "BLQPADRE",
                    "CONT_ENC"});


            // Each copied column keeps gv1's visibility but uses the field name as its caption,
            // not gv1's caption, and is read-only in gv2.
            List<string> ColumnsCopiadas = new List<string>();
            foreach (GridColumn gc in gv1.Columns)
            {
                if (!ColumnsActuales.Contains(gc.FieldName.ToUpper()) && !ColumnEliminar.Contains(gc.FieldName.ToUpper()))
                {
                    GridColumn NewColumn = new GridColumn();
                    NewColumn.FieldName = gc.FieldName;
                    NewColumn.Caption = gc.FieldName;
                    NewColumn.Visible = gc.Visible;
                    NewColumn.OptionsColumn.AllowEdit = false;
                    NewColumn.OptionsColumn.ReadOnly = true;
                    gv2.Columns.Add(NewColumn);
                    ColumnsCopiadas.Add(gc.FieldName);
                }
            }
            return ColumnsCopiadas;
        }

        /// <summary>
        /// Agrega al datatable destino las columnas extras del datatable origen
        /// </summary>
        /// <param name="dt1">Datatable origen</param>
        /// <param name="dt2">Datatable destino</param>
        /// <param name="IsIndividual">Si es verificación individual</param>
        /// <returns>List string de las columnas que se agregaron</returns>
        public List<string> CreateNewColumnsInTable(DataTable dt1, DataTable dt2, bool IsIndividual)
        {
            // Returns null when either table is null. Otherwise, every dt1 column missing from
            // dt2, and not in the bookkeeping list, is added to dt2 with the same DataType but no
            // values.
            if (dt1 != null && dt2 != null)
            {
                List<string> ColumnsActuales = new List<string>();
                foreach (DataColumn dc in dt2.Columns)
                    ColumnsActuales.Add(dc.ColumnName.ToUpper());

                List<string> ColumnEliminar = new List<string>();
                ColumnEliminar.AddRange(new string[] { "CVE_ENC",
                        "CVE_BLOQ",
                        "NUM_DOC",
                        "FHA_ALTA",
                        "FHA_CAMBIO",
                        "USUARIO",
                        "ULTIMOUSR",
                        "ACTUALIZADO",
                        "NUMDOCPADRE",
                        "BLQPADRE",
                        "CONT_ENC"});

                List<string> ColumnsCopiadas = new List<string>();

                foreach (DataColumn dc in dt1.Columns)
                {
                    if (!ColumnsActuales.Contains(dc.ColumnName.ToUpper()) && !ColumnEliminar.Contains(dc.ColumnName.ToUpper()))
                    {
                        dt2.Columns.Add(dc.ColumnName, dc.DataType);
                        ColumnsCopiadas.Add(dc.ColumnName);
                    }
                }
                // The result is the full list stored under the INDIVIDUAL or GENERAL key by
                // SetNewColumns. It can hold names added by earlier calls, not only the ones added
                // now.
                return SetNewColumns(IsIndividual, ColumnsCopiadas);
            }
            return null;
        }

        /// <summary>
        /// Agrega al diccionario de columnas extras las nuevas columnas para mantener el registro
        /// </summary>
        /// <param name="IsIndividual">Si son de tipo individual</param>
        /// <param name="NewColumns">Nuevas columnas</param>
        /// <returns>List string de las columnas que se agregaron</returns>
        public List<string> SetNewColumns(bool IsIndividual, List<string> NewColumns)
        {
            // Returns null for a null list. Otherwise the key "INDIVIDUAL" or "GENERAL" picks one
            // list in GridNewColumns, and that list is created on first use.
            if (NewColumns != null)
            {
                string Key = (IsIndividual) ? "INDIVIDUAL" : "GENERAL";

                if (!this.GridNewColumns.ContainsKey(Key))
                {
                    this.GridNewColumns.Add(Key, new List<string>());
                }

                // Duplicates are skipped with a case-sensitive Contains, unlike the upper-case
                // checks used elsewhere. For example, "Estatus" and "ESTATUS" would both be
                // stored.
                foreach (string Col in NewColumns)
                {
                    if (!this.GridNewColumns[Key].Contains(Col))
                    {
                        this.GridNewColumns[Key].Add(Col);
                    }
                }
                // The stored list itself is returned, so a caller that changes it also changes
                // what GridNewColumns holds.
                return this.GridNewColumns[Key];
            }
            return null;
        }

        /// <summary>
        /// Fija los valores extras de la consulta SAT al resultado de la verificación
        /// </summary>
        /// <param name="dtRFCResult">Resultado de la verificación</param>
        public void FindExtraColumns(DataTable dtRFCResult)
        {
            CLS_Articulo69BAL cls_ConsultaSAT = new CLS_Articulo69BAL();
            CLS_Articulo69B_BAL cls_ConsultaSATB = new CLS_Articulo69B_BAL();

            DataTable dtRFCConsulta = null;

            // One query is made per result row. It goes to the Articulo69 or the 69B business
            // class, chosen by CurrentArticle, and also passes the selected index of the
            // individual-origin combo.
            foreach (DataRow dr1 in dtRFCResult.Rows)
            {
                //Se hace la llamada a la BBDD para traer la consulta registrada
                DataTable DtEstatusRFC = CurrentArticle == ArticleType.Articulo69 ? cls_ConsultaSAT.ValidarEstatusRFC(dr1["RFC"].ToString(), this.comboBoxEditorigenindividual.SelectedIndex) : cls_ConsultaSATB.ValidarEstatusRFC(dr1["RFC"].ToString(), this.comboBoxEditorigenindividual.SelectedIndex);
                if (DtEstatusRFC != null)
                {
                    // The first non-null reply becomes the combined table, and later replies are
                    // merged into that same object. Rows with no reply are skipped.
                    if (dtRFCConsulta == null)
                    {
                        dtRFCConsulta = DtEstatusRFC;
                    }
                    else
                    {
                        dtRFCConsulta.Merge(DtEstatusRFC);
                    }
                }
            }

            // If no RFC returned data, dtRFCResult is left unchanged.
            if (dtRFCConsulta != null)
            {
                // Passing false records the added columns under the GENERAL key, whatever kind of
                // check produced dtRFCResult.
                List<string> temsp = CreateNewColumnsInTable(dtRFCConsulta,
                                                              dtRFCResult, false);
                if (temsp != null)
                {
                    foreach (DataRow dr in dtRFCResult.Rows)
                    {
                        // Single quotes in the RFC are doubled so the DataTable filter stays
                        // valid. For example, O'R becomes RFC='O''R'. Only the first matching
                        // reply row supplies the values.
                        DataRow[] drows = dtRFCConsulta.Select(string.Format("RFC='{0}'", dr["RFC"].ToString().Replace("'", "''")));
                        if (drows != null && drows.Length > 0)
                        {
                            this.RowSetValuesFromRow(drows[0], dr, temsp);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Establece los nuevos valores desde una fila
        /// </summary>
        /// <param name="RowSource">Fila de origen</param>
        /// <param name="RowDestiny">Fila a asignar valores</param>
        /// <param name="Columns">Columnas añadidas</param>
        public void RowSetValuesFromRow(DataRow RowSource, DataRow RowDestiny, List<string> Columns)
        {
            // Nothing is copied when RowSource or Columns is null.
            if (RowSource != null && Columns != null)
            {
                foreach (string Col in Columns)
                {
                    // A value is copied only when the column exists in both rows with the same
                    // DataType. For example, a string column in one table and an Int32 column in
                    // the other is skipped without error. Names from earlier calls that are
                    // missing here are also skipped.
                    if (RowDestiny.Table.Columns.Contains(Col) &&
                        RowSource.Table.Columns.Contains(Col) &&
                        RowDestiny.Table.Columns[Col].DataType == RowSource.Table.Columns[Col].DataType)
                    {
                        RowDestiny[Col] = RowSource[Col];
                    }
                }
            }
        }

        /// <summary>
        /// Builds a modal prompt with a label, a text box prefilled with value, and OK and Cancel
        /// buttons. Enter maps to OK and Escape to Cancel.
        /// </summary>
        public static DialogResult InputBox(string title, string promptText, ref string value)
        {
            Form form = new Form();
            Label label = new Label();
            TextBox textBox = new TextBox();
            Button buttonOk = new Button();
            Button buttonCancel = new Button();

            form.Text = title;
            label.Text = promptText;
            textBox.Text = value;

            buttonOk.Text = "OK";
            buttonCancel.Text = "Cancel";
            buttonOk.DialogResult = DialogResult.OK;
            buttonCancel.DialogResult = DialogResult.Cancel;

            label.SetBounds(9, 20, 372, 13);
            textBox.SetBounds(12, 36, 372, 20);
            buttonOk.SetBounds(228, 72, 75, 23);
            buttonCancel.SetBounds(309, 72, 75, 23);

            label.AutoSize = true;
            // The anchors are set before the form is resized, so the text box stretches and the
            // buttons move with the right edge.
            textBox.Anchor = textBox.Anchor | AnchorStyles.Right;
            buttonOk.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            buttonCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;

            form.ClientSize = new Size(396, 107);
            form.Controls.AddRange(new Control[] { label, textBox, buttonOk, buttonCancel });
            // The width becomes the larger of 300 and the auto-sized label's right edge plus 10.
            // For a short prompt the form shrinks from 396 to 300. The text box then narrows by 96
            // to 276, and the buttons shift left from 228 and 309 to 132 and 213.
            form.ClientSize = new Size(Math.Max(300, label.Right + 10), form.ClientSize.Height);
            form.FormBorderStyle = FormBorderStyle.FixedDialog;
            form.StartPosition = FormStartPosition.CenterScreen;
            form.MinimizeBox = false;
            form.MaximizeBox = false;
            form.AcceptButton = buttonOk;
            form.CancelButton = buttonCancel;

            DialogResult dialogResult = form.ShowDialog();

            // value receives the text box contents whether the user pressed OK or Cancel. Callers
            // must check the returned DialogResult to tell which.
            value = textBox.Text;
            // The text is read before Dispose, because the controls are released with the form.
            form.Dispose();

            return dialogResult;
        }

        /// <summary>
        /// Despliega en un info dialog un control con el resultado del historial del empresas del 69 o 69B
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void HistorialButton_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                
                string RFC = string.Empty;
                string RFCs = string.Empty;

                // Collects the RFCs whose Marcar column is true in dtRFCsInternos and shows their
                // history in a ResultControl inside an XtraDialog. Any exception is reported only
                // by its message.
                var HistorialEstatus = new CLS_HistorialEstatusInvestigacionArticulo69BAL();
                // Formatting true produces "Marcar = True", which the DataTable filter syntax
                // accepts as a boolean.
                string Filter = string.Format("Marcar = {0}", true);

                DataRow[] drs = this.dtRFCsInternos.Select(Filter);
                // With no checked rows, a message is shown and nothing is queried.
                if (drs.Length == 0)
                {
                    MessageBox.Show("No se ha seleccionado ningun RFC para mostrar su historial");
                    return;
                }

                // Builds a comma-separated list of quoted RFCs with inner quotes doubled. For
                // example, rows AAA and B'C give 'AAA','B''C'.
                foreach (DataRow dr in drs)
                {
                    RFC = dr["RFC"].ToString().Replace("'", "''");
                    if (string.IsNullOrEmpty(RFCs))
                    {
                        RFCs = string.Format("'{0}'", RFC);
                    }
                    else
                    {
                        RFCs += "," + string.Format("'{0}'", RFC);
                    }
                }

                XtraDialog.Show(new ResultControl(HistorialEstatus.GetHistorialEmpresas(RFCs)), "Resultados",
                    MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
            
        }

        /// <summary>
        /// Disposes the components container when called from Dispose, not from a finalizer, and
        /// then lets the base form release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
