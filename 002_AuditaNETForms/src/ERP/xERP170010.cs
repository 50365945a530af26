/*
 * Edits the list of exclusion conditions for a book, turning each condition into a SQL filter
 * fragment that is saved through CLS_ExclusionesREP_BAL. Load builds the operator and conditional
 * lookup tables, loads the header and detail table schemas of the book, and binds the stored
 * conditions to the grid. Ok then writes either a new row or the row chosen by Edit, and calls
 * getQuery to rebuild that row's SQL text. Rows change only in dtExceptionsList until Save, which
 * first deletes the ids that Delete queued in listOfIds and then saves every remaining row. Most
 * handlers share the base bEnableEvents flag as a reentrancy guard: they clear it on entry and
 * restore it in finally.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Globalization;
using System.Windows.Forms;

using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraLayout;
using DevExpress.XtraLayout.Utils;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;

namespace AuditaNET.Forms.ERP
{
    /// <summary>
    /// Clase para el control de excepciones de los reportes
    /// </summary>
    /// <remarks>Fecha creacion: 19/01/2023.<br />
    /// Fecha modificacion: 19/01/2023.</remarks>
    public partial class xERP170010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Bound to the grid. Each row holds NUM_DOC, Condicional, Campo, Operador, Valor, SQL,
        /// Seccion, BookName and Estatus. Condicional and Operador are stored as display names such
        /// as "Y" or "Igual", not as SQL symbols.
        /// </summary>
        private DataTable dtExceptionsList;
        /// <summary>
        /// Operator catalog built by GetOperators. Rows store Nombre, Simbolo is the lookup value
        /// and the text written into the SQL, and Tipo drives the filtering by column type.
        /// </summary>
        private DataTable dtOperators;
        /// <summary>
        /// Conditional catalog built by GetConditionals. It maps the shown name to the SQL keyword.
        /// </summary>
        private DataTable dtConditionals;
        /// <summary>
        /// Column layout of the book's header table (schema "1"). getBookColumns lists its column
        /// names, and getQuery and the field handler read each column's DataType from it.
        /// </summary>
        private DataTable dtSchema;
        /// <summary>
        /// Column layout of the detail table (schema "2"). It is used whenever TypeRadioGroup holds
        /// anything other than "Encabezado".
        /// </summary>
        private DataTable dtSchemaDetails;
        /// <summary>
        /// Book list from GetSimpleHelpTable. des_bloq is both the shown text and the lookup value,
        /// so BookName in each row holds that text.
        /// </summary>
        private DataTable dtBooks;
        /// <summary>
        /// NUM_DOC ids of stored rows deleted in the grid. borrarRegistros deletes them at Save
        /// time. Rows with NUM_DOC 0 never enter this list.
        /// </summary>
        private List<int> listOfIds;
        /// <summary>
        /// Set before Load to fix the book. The book selector is then hidden, and getData selects
        /// the conditions for this value.
        /// </summary>
        public string BookNameToValidate { get; set; }
        private CLS_Book BookBAL;
        /// <summary>
        /// Chosen or fixed book. getQuery takes the table name from its HeaderTableName or
        /// DetailTableName.
        /// </summary>
        private CLS_BookInfo BookInfo;
        private CLS_ExclusionesREP_BAL ExclusionesREPBAL;
        private CLS_ExclusionesREP_Info ExclusionesREPInfo;
        private CLS_gMaestraSAT_BAL maestraBal;
        /// <summary>
        /// Grid row handle being edited, set by Edit. A value of -1 means Ok appends a new row; Ok
        /// and Cancel both return it to -1.
        /// </summary>
        private int rowActive = -1;
        /// <summary>
        /// Operator symbols that take a list of values. They switch value entry to the multi-value
        /// editor, and the SQL wraps their values in parentheses.
        /// </summary>
        private string[] multipleValor = new string[] { "In", "Not In" };
        /// <summary>
        /// Symbols that getQuery turns into a contains pattern, '%value%'.
        /// </summary>
        private string[] CoincidenciaValor  = new string[] { "Like", "Not Like" };
        public xERP170010()
        {
            InitializeComponent();
            // Created here so that Delete can queue ids before any Save.
            this.listOfIds = new List<int>();
        }
       

        #region Eventos

        private void xERP170010_Load(object sender, EventArgs e)
        {
            try
            {
                // The guard stays cleared for the whole load. Handlers that check bEnableEvents,
                // such as the operator and field handlers, therefore do nothing while the editors
                // are filled. finally restores the guard even when a step throws.
                if (base.bEnableEvents)
                {
                    base.bEnableEvents = false;
                    this.FormNameBarStaticItem.Caption = base.Name;
                    this.ProgramMessageBarStaticItem.Caption = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName;

                    BookBAL = new CLS_Book();
                    maestraBal = new CLS_gMaestraSAT_BAL();
                    BooksLayoutControlItem.Visibility = LayoutVisibility.Always;
                    dtBooks = BookBAL.GetSimpleHelpTable();
                    BooksGridLookUpEdit.Properties.DataSource = dtBooks;
                    BooksGridLookUpEdit.Properties.DisplayMember = "des_bloq";
                    BooksGridLookUpEdit.Properties.ValueMember = "des_bloq";
                    // ESCENARIO: Cuando se requiere filtrar por campo o condicional principalmente usados desde catalogo donde se especifica el book
                    if (!string.IsNullOrEmpty(BookNameToValidate))
                    {
                        // With a fixed book, the selector is set and then hidden. The schemas are
                        // loaded here directly as well; the selector's change handler does not
                        // check bEnableEvents and also loads them.
                        BooksGridLookUpEdit.EditValue = BookNameToValidate;
                        BooksLayoutControlItem.Visibility = LayoutVisibility.Never;
                        BookInfo = BookBAL.GetBook(BookNameToValidate);
                        dtSchema = maestraBal.GetTableSchema(BookInfo.Name, "1");
                        dtSchemaDetails = maestraBal.GetTableSchema(BookInfo.Name, "2");
                    }
                    // ESCENARIO: Cuando se puede cambiar el bloque
                    else
                    {
                        // With no fixed book, the radio items are rebuilt so that each caption
                        // matches its value. The values stay "Encabezado" and "Detalle", which
                        // getQuery, getBookColumns and the field handler compare against.
                        TypeRadioGroup.Properties.Items.Clear();
                        TypeRadioGroup.Properties.Items.Add(new RadioGroupItem() { Description = "Encabezado", Value = "Encabezado" });
                        TypeRadioGroup.Properties.Items.Add(new RadioGroupItem() { Description = "Detalle", Value = "Detalle" });
                    }

                    ExclusionesREPBAL = new CLS_ExclusionesREP_BAL();
                    // Both catalogs must exist before any row is edited or any SQL is built. Edit
                    // and getQuery map the stored names back to symbols through these tables.
                    GetOperators();
                    GetConditionals();

                    getData();
                }
            }
            catch (Exception ex)
            {
                // Helper failures are rethrown with the helper's name as a prefix; this catch
                // shows them in a message box, so the form still opens.
                MessageBox.Show(string.Format("xERP170010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                base.bEnableEvents = true;
            }
        }
        private void BooksGridLookUpEdit_EditValueChanged(object sender, EventArgs e)
        {
            try
            {
                // Runs on every book change and does not check bEnableEvents. It reloads both
                // schemas for the chosen book, then refills the field list for the current
                // section. A failure stops at that step and is only reported, so the schemas
                // loaded before it are kept.
                BookInfo = BookBAL.GetBook(Convert.ToString(this.BooksGridLookUpEdit.EditValue));
                dtSchema = maestraBal.GetTableSchema(BookInfo.Name, "1");
                dtSchemaDetails = maestraBal.GetTableSchema(BookInfo.Name, "2");
                getBookColumns();

            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("BooksGridLookUpEdit_EditValueChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

            }
        }
        private void SaveBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Nothing is written unless the user answers Yes.
                if (MessageBox.Show("¿Desea Guardar los cambios?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    if (base.bEnableEvents)
                    {
                        ExclusionesREPInfo = new CLS_ExclusionesREP_Info();
                        base.bEnableEvents = false;

                        // Deletes run before saves, so rows removed in the grid are deleted from
                        // storage before the remaining rows are written.
                        borrarRegistros();

                        if (dtExceptionsList.Rows.Count > 0)
                        {
                            // One info object is filled and passed to Save for each row in turn.
                            // NUM_DOC 0 marks a row added in this session; any other value carries
                            // the stored id.
                            foreach (DataRow dr in dtExceptionsList.Rows)
                            {
                                if (Convert.ToInt32(dr["NUM_DOC"])!= 0)
                                {
                                    ExclusionesREPInfo.Id = Convert.ToInt32(dr["NUM_DOC"]);
                                }
                                else
                                {
                                    ExclusionesREPInfo.Id = 0;
                                }
                               
                                ExclusionesREPInfo.condicional = dr["Condicional"].ToString();
                                ExclusionesREPInfo.campo = dr["Campo"].ToString();
                                ExclusionesREPInfo.operador = dr["Operador"].ToString();
                                ExclusionesREPInfo.valor = dr["Valor"].ToString();
                                ExclusionesREPInfo.sql = dr["SQL"].ToString();
                                ExclusionesREPInfo.seccion = dr["Seccion"].ToString();
                                ExclusionesREPInfo.BookName = dr["BookName"].ToString();
                                // The grid holds Estatus as the text "Activado" or
                                // "Deshabilitado", and only "Activado" maps to true.
                                ExclusionesREPInfo.Estatus = dr["Estatus"].ToString()=="Activado"? true:false;
                                ExclusionesREPBAL.Save(ExclusionesREPInfo);
                            }
                        }
                    }
                    // The form closes after a confirmed save, so listOfIds and the in-memory table
                    // are not used again.
                    MessageBox.Show("Guardado correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                }
               
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("SaveBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                base.bEnableEvents = true;
            }
        }
        private void OkSimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (base.bEnableEvents)
                {
                    base.bEnableEvents = false;
                    string valor = string.Empty;
                    // The value is read from whichever editor the operator uses: the multi-value
                    // editor for In and Not In, the text editor otherwise.
                    // OperatorGridLookUpEdit.EditValue is the symbol, for example "In", not the
                    // display name.
                    if (multipleValor.Contains(Convert.ToString(OperatorGridLookUpEdit.EditValue)))
                    {
                        valor = this.ValorButtonEdit.Text;
                    }
                    else
                    {
                        valor = this.ValorTextEdit.Text;
                    }

                    // A rowActive set by Edit means that row is overwritten. Cells take the
                    // editors' display text, so Operador receives a name such as "Mayor que",
                    // which getQuery maps back to ">".
                    if (rowActive >= 0)
                    {
                        ExceptionsGridView.SetRowCellValue(rowActive, "Condicional", ConditionalGridLookUpEdit.Text);
                        ExceptionsGridView.SetRowCellValue(rowActive, "Campo", FieldComboBoxEdit.Text);
                        ExceptionsGridView.SetRowCellValue(rowActive, "Operador", OperatorGridLookUpEdit.Text);
                        ExceptionsGridView.SetRowCellValue(rowActive, "Valor", valor);
                        // SQL is set last because getQuery reads Condicional, Campo, Operador and
                        // Valor from the row that the lines above just updated. It also uses the
                        // form's current section and book.
                        ExceptionsGridView.SetRowCellValue(rowActive, "SQL", getQuery(ExceptionsGridView.GetDataRow(rowActive)));
                        ExceptionsGridView.SetRowCellValue(rowActive, "Seccion", TypeRadioGroup.EditValue);
                        ExceptionsGridView.SetRowCellValue(rowActive, "BookName", Convert.ToString(BooksGridLookUpEdit.EditValue));
                        ExceptionsGridView.SetRowCellValue(rowActive, "Estatus", Convert.ToBoolean(EstatuscheckEdit.Checked)?"Activado":"Deshabilitado");
                        rowActive = -1;
                    }
                    else
                    {
                        // A new row gets NUM_DOC 0, so Save stores it as new and Delete never
                        // queues it.
                        DataRow dr = dtExceptionsList.NewRow();
                        dr["NUM_DOC"] = 0;
                        dr["Condicional"] = this.ConditionalGridLookUpEdit.Text;
                        dr["Campo"] = this.FieldComboBoxEdit.Text;
                        dr["Operador"] = this.OperatorGridLookUpEdit.Text;
                        dr["Valor"] = valor;
                        dr["Seccion"] = this.TypeRadioGroup.EditValue;
                        dr["BookName"] = Convert.ToString(BooksGridLookUpEdit.EditValue);
                        dr["Estatus"] = Convert.ToBoolean(EstatuscheckEdit.Checked)?"Activado":"Deshabilitado";
                        dtExceptionsList.Rows.Add(dr);
                        // getQuery reads from the row itself, so the row is added first and its
                        // SQL is then written into the last row of the table.
                        dtExceptionsList.Rows[dtExceptionsList.Rows.Count - 1]["SQL"] = getQuery(dtExceptionsList.Rows[dtExceptionsList.Rows.Count - 1]);

                    }
                    // Resets the editors and hides the panel, whether a row was added or updated.
                    ClearForm();
                    NewLayoutControlItem.Visibility = LayoutVisibility.Never;
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("OkSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                base.bEnableEvents = true;
            }
        }
        private void CancelSimpleButton_Click(object sender, EventArgs e)
        {
            // Cancelling leaves the grid row untouched, and the next Ok appends instead of
            // overwriting.
            rowActive = -1;
            ClearForm();
            NewLayoutControlItem.Visibility = LayoutVisibility.Never;
        }
        private void AddSimpleButton_Click(object sender, EventArgs e)
        {
            // Shows the editor panel with the status preset to active. The other editors keep
            // whatever values ClearForm last set.
            EstatuscheckEdit.Checked = true;
            NewLayoutControlItem.Visibility = LayoutVisibility.Always;
        }
        private void DeleteSimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (base.bEnableEvents)
                {
                    base.bEnableEvents = false;
                    int handle = this.ExceptionsGridView.FocusedRowHandle;
                    int numDock = Convert.ToInt32(this.ExceptionsGridView.GetRowCellValue(this.ExceptionsGridView.FocusedRowHandle, "NUM_DOC"));
                    if (handle >= 0)
                    {
                        // Only stored rows, with a positive NUM_DOC, are queued for deletion at
                        // Save. Rows added in this session are simply dropped from the table.
                        if (numDock > 0)
                        {
                            this.listOfIds.Add(numDock);
                        }
                        // Removing the row from the bound table also removes it from the grid.
                        // Storage is not touched until Save.
                        dtExceptionsList.Rows.Remove(this.ExceptionsGridView.GetDataRow(handle));
                    }
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("DeleteSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                base.bEnableEvents = true;
            }
        }
        private void EditSimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (base.bEnableEvents)
                {
                    base.bEnableEvents = false;
                    int handle = this.ExceptionsGridView.FocusedRowHandle;
                    // A negative handle means no data row is focused, and nothing is loaded.
                    if (handle >= 0)
                    {
                        DataRow dr = ExceptionsGridView.GetDataRow(handle);
                        // Remembering the handle makes the next Ok overwrite this row instead of
                        // appending.
                        rowActive = handle;
                        // The stored names are turned back into symbols because the lookups use
                        // Simbolo as their value; for example, "Y" becomes "And".
                        ConditionalGridLookUpEdit.Text = getClaveCondicional(Convert.ToString(dr["Condicional"]));
                        OperatorGridLookUpEdit.Text = getClaveOperador(Convert.ToString(dr["Operador"]));
                        // Section and book are set before Campo. Their change handlers call
                        // getBookColumns, which clears the field list and its value, so a Campo
                        // set earlier would be lost.
                        TypeRadioGroup.EditValue = dr["Seccion"].ToString();
                        EstatuscheckEdit.Checked = dr["Estatus"].ToString() == "Activado" ? true : false;

                        if (dtBooks != null && dtBooks.Rows.Count > 0)
                        {
                            BooksGridLookUpEdit.EditValue = dr["BookName"].ToString();
                        }



                        BooksGridLookUpEdit.EditValue = dr["BookName"].ToString();
                        FieldComboBoxEdit.Text = dr["Campo"].ToString();

                        // Shows the value editor that matches the loaded operator, as the operator
                        // handler does, and places the stored value in it.
                        if (multipleValor.Contains(Convert.ToString(this.OperatorGridLookUpEdit.EditValue)))
                        {
                            MultiValorLayoutControlItem.Visibility = LayoutVisibility.Always;
                            ValorLayoutControlItem.Visibility = LayoutVisibility.Never;
                            ValorButtonEdit.Text = Convert.ToString(dr["Valor"]);
                        }
                        else
                        {
                            MultiValorLayoutControlItem.Visibility = LayoutVisibility.Never;
                            ValorLayoutControlItem.Visibility = LayoutVisibility.Always;
                            ValorTextEdit.Text = Convert.ToString(dr["Valor"]);
                        }
                        NewLayoutControlItem.Visibility = LayoutVisibility.Always;

                    }
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("EditSimpleButton: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                base.bEnableEvents = true;
            }
        }
        private void OperatorGridLookUpEdit_EditValueChanged(object sender, EventArgs e)
        {
            try
            {
                if (base.bEnableEvents)
                {
                    base.bEnableEvents = false;
                    // Switching between list and single-value operators clears the editor being
                    // hidden and shows the other one, so a value entered for the other kind is not
                    // kept.
                    if (multipleValor.Contains(Convert.ToString(this.OperatorGridLookUpEdit.EditValue)))
                    {
                        this.ValorTextEdit.Text = string.Empty;
                        MultiValorLayoutControlItem.Visibility = LayoutVisibility.Always;
                        ValorLayoutControlItem.Visibility = LayoutVisibility.Never;
                    }   
                    else
                    {
                        this.ValorButtonEdit.Text = string.Empty;
                        MultiValorLayoutControlItem.Visibility = LayoutVisibility.Never;
                        ValorLayoutControlItem.Visibility = LayoutVisibility.Always;
                    }
                   
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("OperatorGridLookUpEdit_EditValueChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                base.bEnableEvents = true;
            }
        }
        private void ValorButtonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            try
            {
                if (base.bEnableEvents)
                {
                    base.bEnableEvents = false;
                    // Opens xERP160010 prefilled from the current text. The quotes are stripped
                    // and the text is split on commas, so "'A','B'" becomes A and B.
                    xERP160010 searchGenericValues = new xERP160010();
                    searchGenericValues.RFCList = ValorButtonEdit.Text.Replace("'","").Split(',');
                
                    searchGenericValues.Title = "Ingrese los valores";
                    searchGenericValues.ShowDialog();

                    if (searchGenericValues.RFCList != null && searchGenericValues.RFCList.Length > 0)
                    {
                        // After the modal dialog returns, the list is quoted again with each value
                        // escaped: A and O'B become 'A','O''B'. A null or empty RFCList leaves the
                        // text unchanged.
                        ValorButtonEdit.Text = string.Format("'{0}'", string.Join("','", searchGenericValues.RFCList.Select(v => escapeSqlLiteral(v))));
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ValorButtonEdit_ButtonClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                base.bEnableEvents = true;
            }
        }
        private void TypeRadioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Switching between header and detail refills the field list from the matching
                // schema. There is no guard check, so this runs on every change of selection.
                getBookColumns();
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("TypeRadioGroup_SelectedIndexChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        private void FieldComboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    int indexColumn = -1;
                    DataTable schemaTable = dtSchema;
                    // A blank field returns early. finally still runs and restores the guard.
                    if (string.IsNullOrWhiteSpace(FieldComboBoxEdit.Text))
                    {
                        return;
                    }

                    // The section picks the schema. A name that is not a column gives IndexOf -1,
                    // so Columns[-1] throws and the error is reported.
                    if (Convert.ToString(TypeRadioGroup.EditValue) == "Encabezado")
                    {
                        indexColumn = dtSchema.Columns.IndexOf(FieldComboBoxEdit.Text);
                    }
                    else
                    {
                        schemaTable = dtSchemaDetails;
                        indexColumn = dtSchemaDetails.Columns.IndexOf(FieldComboBoxEdit.Text);
                    }

                    // Narrows the operators by column type. Text columns get Texto and General
                    // operators, so "<>" is offered but the ordering operators are not; dates and
                    // numbers get Numerico and General. Every filter matches the General rows, so
                    // CopyToDataTable, which throws on an empty set, always has rows. Any other
                    // type leaves the current list in place.
                    switch (schemaTable.Columns[indexColumn].DataType.FullName)
                    {
                        case "System.String":
                            {
                                OperatorGridLookUpEdit.Properties.DataSource = dtOperators.Select("Tipo = 'Texto' OR Tipo = 'General' ").CopyToDataTable();
                            }
                            break;
                        case "System.Date":
                        case "System.DateTime":
                            {
                                OperatorGridLookUpEdit.Properties.DataSource = dtOperators.Select("Tipo = 'Numerico' OR Tipo = 'General' ").CopyToDataTable();
                            }
                            break;
                        case "System.Decimal":
                        case "System.Double":
                        case "System.Int32":
                            {
                                OperatorGridLookUpEdit.Properties.DataSource = dtOperators.Select("Tipo = 'Numerico' OR Tipo = 'General' ").CopyToDataTable();
                            }
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("FieldComboBoxEdit_SelectedIndexChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                base.bEnableEvents = true;
            }
        }
        #endregion

        #region Metodos
        private void GetOperators()
        {
            try
            {
                dtOperators = new DataTable();
                dtOperators.Columns.Add("Nombre", typeof(string));
                dtOperators.Columns.Add("Simbolo", typeof(string));
                dtOperators.Columns.Add("Tipo", typeof(string));
                // Simbolo is written into the SQL. In "Like A%" and "Like %A", the A marks where
                // getQuery puts the value, and only the % is kept.
                dtOperators.Rows.Add(new object[] { "Igual", "=", "General" });
                dtOperators.Rows.Add(new object[] { "Mayor que", ">", "Numerico" });
                dtOperators.Rows.Add(new object[] { "Mayor Igual que", ">=", "Numerico" });
                dtOperators.Rows.Add(new object[] { "Menor que", "<", "Numerico" });
                dtOperators.Rows.Add(new object[] { "Menor Igual que", "<=", "Numerico" });
                dtOperators.Rows.Add(new object[] { "Diferente", "<>", "Texto" });
                dtOperators.Rows.Add(new object[] { "Es cualquier valor de", "In", "General" });
                dtOperators.Rows.Add(new object[] { "No sea igual a", "Not In", "General" });
                dtOperators.Rows.Add(new object[] { "Contiene", "Like","General" });
                dtOperators.Rows.Add(new object[] { "No contiene", "Not Like", "General" });
                dtOperators.Rows.Add(new object[] { "Inicia con", "Like A%", "General" });
                dtOperators.Rows.Add(new object[] { "No Inicie con", "Not Like A%", "General" });
                dtOperators.Rows.Add(new object[] { "Termina Con", "Like %A", "General" });
                dtOperators.Rows.Add(new object[] { "No termine con", "Not Like %A", "General" });

                // The lookup shows Nombre and stores Simbolo. "=" is the default, the same value
                // ClearForm restores.
                OperatorGridLookUpEdit.Properties.DataSource = dtOperators;
                OperatorGridLookUpEdit.Properties.DisplayMember = "Nombre";
                OperatorGridLookUpEdit.Properties.ValueMember = "Simbolo";
                OperatorGridLookUpEdit.EditValue = "=";
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetOperators: {0}", ex.Message));
            }
        }
        private void GetConditionals()
        {
            try
            {
                dtConditionals = new DataTable();
                dtConditionals.Columns.Add("Nombre", typeof(string));
                dtConditionals.Columns.Add("Simbolo", typeof(string));
                // Y and O are shown to the user, while And and Or go into the SQL. "And" is the
                // default.
                dtConditionals.Rows.Add(new object[] { "Y", "And" });
                dtConditionals.Rows.Add(new object[] { "O", "Or" });

                ConditionalGridLookUpEdit.Properties.DataSource = dtConditionals;
                ConditionalGridLookUpEdit.Properties.DisplayMember = "Nombre";
                ConditionalGridLookUpEdit.Properties.ValueMember = "Simbolo";
                ConditionalGridLookUpEdit.EditValue = "And";

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetOperators: {0}", ex.Message));
            }
        }
        private void getData()
        {
            try
            {
                ExclusionesREPBAL = new CLS_ExclusionesREP_BAL();
                // Loads the conditions for BookNameToValidate and binds them to the grid.
                // Replacing dtExceptionsList here also replaces what Save and Ok work on.
                dtExceptionsList = ExclusionesREPBAL.Select(BookNameToValidate);
                ExceptionsGridControl.DataSource = dtExceptionsList;
                ExceptionsGridView.RefreshData();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("getData: {0}", ex.Message));
            }
        }
        private void borrarRegistros()
        {
            try
            {
                ExclusionesREPBAL = new CLS_ExclusionesREP_BAL();
                ExclusionesREPInfo = new CLS_ExclusionesREP_Info();

                // Deletes each queued id in order. An exception stops the loop and is rethrown
                // with the method name, so Save stops before writing any row.
                for (int i = 0; i < this.listOfIds.Count; i++)
                {
                    ExclusionesREPBAL.Borrar(this.listOfIds[i]);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("borrarRegistros: {0}", ex.Message));
            }
        }
        private void ClearForm()
        {
            // Clears the editors, then restores the defaults: header section, "=", And, and the
            // first field. Changing the section can refill the field list through the radio
            // handler before SelectedIndex 0 picks the first field.
            ConditionalGridLookUpEdit.EditValue = null;
            FieldComboBoxEdit.EditValue = null;
            OperatorGridLookUpEdit.EditValue = null;
            ValorTextEdit.Text = string.Empty;

            TypeRadioGroup.EditValue = "Encabezado";
            OperatorGridLookUpEdit.EditValue = "=";
            ConditionalGridLookUpEdit.EditValue = "And";
            FieldComboBoxEdit.SelectedIndex = 0;
        }

        private String getQuery(DataRow row)
        {
            // Builds "<And|Or> <table>.<field> <operator><value>" for one row, taking Condicional,
            // Campo, Operador and Valor from the row.
            int indexColumn;
            string valueOperator;
            DataTable schemaTable;
            try
            {
                indexColumn = -1;
                // The table and column come from the form's current section, not from the row's
                // Seccion. The column's .NET type decides how the value is quoted.
                if (Convert.ToString(this.TypeRadioGroup.EditValue) == "Encabezado")
                {
                    schemaTable = dtSchema;
                    indexColumn = dtSchema.Columns.IndexOf(row["Campo"].ToString());
                }
                else
                {
                    schemaTable = dtSchemaDetails;
                    indexColumn = dtSchemaDetails.Columns.IndexOf(row["Campo"].ToString());
                }
                Console.WriteLine(schemaTable.Columns[indexColumn].DataType.FullName);
            
                valueOperator = string.Empty;
                switch (schemaTable.Columns[indexColumn].DataType.FullName)
                {
                    // Text and date columns. A blank value leaves valueOperator empty, so the
                    // result is just the conditional, table and field.
                    case "System.String":
                    case "System.Date":
                    case "System.DateTime":
                        string valueFilter = row["Valor"].ToString();
                        if (!string.IsNullOrWhiteSpace(valueFilter))
                        {
                            // For list operators, the stored value from the multi-value editor is
                            // used as one entry when it has no line breaks. For example, In with
                            // 'A','B' gives In('A','B').
                            if (multipleValor.Contains(getClaveOperador(row["Operador"].ToString())))
                            {
                                valueFilter = string.Format("{0}({1})",getClaveOperador(row["Operador"].ToString()), string.Join("'',''", getListValues(valueFilter)));
                                valueOperator = valueFilter;
                            }
                            else
                            {
                                // Contains and not contains: "Contiene" with abc gives Like
                                // '%abc%'.
                                if (CoincidenciaValor.Contains(getClaveOperador(row["Operador"].ToString())))
                                {
                                    valueFilter = string.Format("{0} '%{1}%'", getClaveOperador(row["Operador"].ToString()), escapeSqlLiteral(valueFilter));
                                    valueOperator = valueFilter;
                                }
                                else
                                {
                                    // "Termina Con" maps to "Like %A", and removing "%A" leaves
                                    // "Like ", so the result is Like '%abc'. "Not Like %A" also
                                    // contains "Like %A" and gives Not Like '%abc'.
                                    if (getClaveOperador(row["Operador"].ToString()).Contains("Like %A"))
                                    {
                                        valueFilter = string.Format("{0}'%{1}'", getClaveOperador(row["Operador"].ToString()).Replace("%A", ""), escapeSqlLiteral(valueFilter));
                                        valueOperator = valueFilter;
                                    }
                                    else
                                    {
                                        // Same approach for starts-with: "Inicia con" with abc
                                        // gives Like 'abc%', and "No Inicie con" gives Not Like
                                        // 'abc%'.
                                        if (getClaveOperador(row["Operador"].ToString()).Contains("Like A%"))
                                        {
                                            valueFilter = string.Format("{0}'{1}%'", getClaveOperador(row["Operador"].ToString()).Replace("A%", ""), escapeSqlLiteral(valueFilter));
                                            valueOperator = valueFilter;
                                        }
                                        else
                                        {
                                            // Every other operator gets a quoted, escaped value:
                                            // "Igual" with O'B gives = 'O''B'.
                                            valueOperator = string.Format("{0} '{1}'", getClaveOperador(row["Operador"].ToString()), escapeSqlLiteral(valueFilter));
                                        }
                                    }
                                }
                            }
                        }
                        break;
                    case "System.Decimal":
                    case "System.Double":
                    case "System.Int32":

                        // Numeric columns. The Like patterns are quoted as for text; other
                        // operators go through getLiteralValue, so "Mayor que" with 1,000.50 gives
                        // >1000.50 and In with 1,2 gives In(1,2).
                        string valorNumerico = row["Valor"].ToString();
                        if (!string.IsNullOrWhiteSpace(valorNumerico))
                        {
                            if (CoincidenciaValor.Contains(getClaveOperador(row["Operador"].ToString())))
                            {
                                valueOperator = string.Format("{0} '%{1}%'", getClaveOperador(row["Operador"].ToString()), escapeSqlLiteral(valorNumerico));

                            }
                            else
                            {
                                if (getClaveOperador(row["Operador"].ToString()).Contains("Like %A"))
                                {
                                    valueOperator = string.Format("{0}'%{1}'", getClaveOperador(row["Operador"].ToString()).Replace("%A", ""), escapeSqlLiteral(valorNumerico));
                                }
                                else
                                {
                                    if (getClaveOperador(row["Operador"].ToString()).Contains("Like A%"))
                                    {
                                        valueOperator = string.Format("{0}'{1}%'", getClaveOperador(row["Operador"].ToString()).Replace("A%", ""), escapeSqlLiteral(valorNumerico));
                                    }
                                    else
                                    {
                                        valueOperator = string.Format("{0}{1}", getClaveOperador(row["Operador"].ToString()), getLiteralValue(getClaveOperador(row["Operador"].ToString()), valorNumerico));
                                    }
                                }
                            }


                        }
                        break;
                    default:
                        // Other column types skip the blank check. getLiteralValue returns a blank
                        // value unchanged.
                        valueOperator = string.Format("{0}{1}", getClaveOperador(row["Operador"].ToString()), getLiteralValue(getClaveOperador(row["Operador"].ToString()), row["Valor"].ToString()));
                        break;
                }
                Console.WriteLine(valueOperator);
                // Adds the prefix. For example, "Y", field Total and >1000.50 give "And <header
                // table>.Total >1000.50".
                if (Convert.ToString(this.TypeRadioGroup.EditValue) == "Encabezado")
                {
                    valueOperator = string.Format("{0} {1}.{2} {3}", getClaveCondicional(row["Condicional"].ToString()), BookInfo.HeaderTableName, row["Campo"], valueOperator);
                }
                else
                {
                    valueOperator = string.Format("{0} {1}.{2} {3}", getClaveCondicional(row["Condicional"].ToString()), BookInfo.DetailTableName, row["Campo"], valueOperator);
                }
            }
            catch(Exception ex)
            {
                // Rethrown with the method name as a prefix, so the Ok handler's message shows
                // where building the SQL failed.
                throw new Exception(string.Format("getQuery: {0}", ex.Message));
            }
            return valueOperator;
        }
        private static string escapeSqlLiteral(string value)
        {
            // Doubles each single quote so the value stays inside a SQL string literal: O'B
            // becomes O''B. null becomes empty.
            return value == null ? string.Empty : value.Replace("'", "''");
        }
        private string getLiteralValue(string operador, string valor)
        {
            // A blank value is returned unchanged.
            if (string.IsNullOrWhiteSpace(valor))
            {
                return valor;
            }
            // List operators get the value wrapped in parentheses as it is, so the value must
            // already be a valid list, such as 1,2.
            if (multipleValor.Contains(operador))
            {
                return string.Format("({0})", valor);
            }
            decimal numero;
            // Parsing uses the invariant culture, so 1,000.50 becomes 1000.50 and is written
            // without quotes. Text that does not parse, such as abc, becomes 'abc'.
            if (decimal.TryParse(valor, NumberStyles.Number, CultureInfo.InvariantCulture, out numero))
            {
                return numero.ToString(CultureInfo.InvariantCulture);
            }
            return string.Format("'{0}'", escapeSqlLiteral(valor));
        }
        private string[] getListValues(string UUIDs)
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(UUIDs))
                {
                    // Splits only on "\r\n" and drops empty entries: "A\r\n\r\nB" gives A and B. A
                    // blank input gives an empty array.
                    string[] lineSplit = new string[] { "\r\n" };
                    return UUIDs.Split(lineSplit, StringSplitOptions.RemoveEmptyEntries);
                }

                return new string[] { };
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("getListValues: {0}", ex.Message));
            }
        }
        private string getClaveOperador(string NombreOperador)
        {
            try
            {
                // Finds the catalog row by display name and returns its symbol: "Mayor que" gives
                // ">". If no row matches, indexing [0] throws, and the error is rethrown with the
                // method name.
                return Convert.ToString(dtOperators.Select(string.Format("Nombre = '{0}'", NombreOperador))[0]["Simbolo"]);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("getClaveOperador: {0}", ex.Message));
            }
        }
        private string getClaveCondicional(string nombreCondicional)
        {
            try
            {
                // Same lookup for conditionals: "Y" gives "And" and "O" gives "Or". An unknown
                // name throws.
                return Convert.ToString(dtConditionals.Select(string.Format("Nombre = '{0}'", nombreCondicional))[0]["Simbolo"]);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("getClaveCondicional: {0}", ex.Message));
            }
        }
        private void getBookColumns()
        {
            try
            {
                // Clears both the items and the value before refilling, so no field from the other
                // schema or book remains.
                FieldComboBoxEdit.Properties.Items.Clear();
                FieldComboBoxEdit.EditValue = null;
                if (Convert.ToString(TypeRadioGroup.EditValue) == "Encabezado")
                {
                    // The items are DataColumn objects, which display their ColumnName. getQuery
                    // later finds the column by that text.
                    FieldComboBoxEdit.Properties.Items.AddRange(dtSchema.Columns);
                }
                else
                {
                    FieldComboBoxEdit.Properties.Items.AddRange(dtSchemaDetails.Columns);
                }
                // Selects the first column. Through the field handler, this can narrow the
                // operator list to that column's type.
                FieldComboBoxEdit.SelectedIndex = 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("getBookColumns: {0}", ex.Message));
            }
        }
        #endregion
    }
}
