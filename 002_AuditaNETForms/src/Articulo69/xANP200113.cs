/*
 * Edits a list of companies and their branches that is kept in EmpresasAuditaNETConfig.xml in the
 * process's current directory. On load, two DataTables are given fixed schemas and filled from
 * that file, which is first created from an embedded resource if it is missing. The tables go into
 * one DataSet, linked by a DataRelation on ID_Empresa, so the grid shows branches as detail rows
 * under each company. The ribbon handlers add, modify and delete rows in memory only and clear the
 * Guardado flag; the save handler writes the tables back through GenerarXML and sets the flag
 * again, and closing the form asks for confirmation while the flag is false. The branch that was
 * last focused in the detail view is tracked in SucursalSeleccionada, and the branch modify and
 * delete handlers read it.
 */
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.WinForms;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Security;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP200113 : eBookGeneralRibbonForm
    {
        //Declaración de Variables Globales
        private int Id_Empresa = 0;
        /// <summary>
        /// Together with Id_Empresa, this holds the company last picked up by a handler, for use in
        /// dialogs and messages; deleting a company resets both to 0 and empty.
        /// </summary>
        private string NombreEmpresa = string.Empty;        
        /// <summary>
        /// Holds both tables and the relation named "Sucursales"; that name must match the
        /// RelationName of the grid's level node for the detail view to bind.
        /// </summary>
        DataSet dsVALIDATIONS;
        
        //Se crean las DataTable para Empresas y Sucursales
        private DataTable dtSucursales = new DataTable();
        /// <summary>
        /// Both initial instances are replaced by CreateTableEmpresas and CreateTableSucursales on
        /// load.
        /// </summary>
        private DataTable dtEmpresas = new DataTable();
        
        //Se crean las variables tipo DataRow para guardar la empresa o sucursal segun se seleccione en los grids
        DataRow SucursalEliminar;
        /// <summary>
        /// Each company handler reloads this from the master view's focused row before using it.
        /// </summary>
        DataRow EmpresaSeleccionada;
        DataRow SucursalAModificar;
        /// <summary>
        /// Set only by gridViewSucursal_FocusedRowObjectChanged, so it stays null until a branch
        /// row has been focused; the branch handlers then fail inside their try blocks.
        /// </summary>
        DataRow SucursalSeleccionada;

        /// <summary>
        /// True means the tables match the file on disk; it starts true because the data has just
        /// been read from it.
        /// </summary>
        bool Guardado = true;
        public xANP200113()
        {
            InitializeComponent();
        }
        private void xANP200113_Load(object sender, EventArgs e)
        {
            ProgramMessageBarStaticItem.Caption = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName;

            // The schemas must exist before GetEmpresasAuditaNET runs, because it builds rows with
            // NewRow on these fields.
            CreateTableEmpresas();
            CreateTableSucursales();

            // GetEmpresasAuditaNET fills and returns the same dtEmpresas instance, so this
            // assignment keeps the reference the other methods use.
            dtEmpresas = GetEmpresasAuditaNET();            
            dsVALIDATIONS = new DataSet("EmpresasAndSucursales");
            // These names are what the Compute calls use to find the tables through
            // dsVALIDATIONS.Tables.
            dtEmpresas.TableName = "Empresas";
            dsVALIDATIONS.Tables.Add(dtEmpresas);
            dtSucursales.TableName = "Sucursales";
            dsVALIDATIONS.Tables.Add(dtSucursales);


            // relacion id empresa
            DataRelation relation = new DataRelation("Sucursales", dtEmpresas.Columns["ID_Empresa"], dtSucursales.Columns["ID_Empresa"], false);
            dsVALIDATIONS.Relations.Add(relation);
            // Tables[0] is Empresas, the master level; branches are reached only through the
            // relation.
            gridControl1.DataSource = dsVALIDATIONS.Tables[0];
            gridControl1.RefreshDataSource();
            gridViewEmpresas.ExpandAllGroups();
            gridViewSucursal.ExpandAllGroups();
            FormNameBarStaticItem.Caption = this.Name;
        }

        private void barButtonItemEmpresas_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                DataRow drNewrow;
                Int32 iMaxId = 0;
                // The row is built from the table schema up front but is added only if the dialog
                // returns data.
                drNewrow = dtEmpresas.NewRow();
                

                // Compute returns DBNull on an empty table, and DBNull prints as an empty string,
                // so the else branch applies and the first company gets id 1; with ids 1, 2 and 5
                // the proposed id is 6.
                object ObId = dsVALIDATIONS.Tables["Empresas"].Compute("MAX(ID_Empresa)", string.Empty);
                xANP200114 frmAgregarEmpresa = new xANP200114();
                frmAgregarEmpresa.Text = "Agregar Empresa";
                // se agrega el valor obtenido del id. Aqui se toma el id maximo de empresas + 1          
                if (!string.IsNullOrEmpty(ObId.ToString()))
                {
                    // The unboxing cast works because ID_Empresa is typed Int32 in
                    // CreateTableEmpresas.
                    iMaxId = (int)ObId;
                }
                else
                {
                    iMaxId = 0;
                }
                frmAgregarEmpresa.TextEditID.Text = (iMaxId + 1).ToString();
                frmAgregarEmpresa.textEditEmpresa.Focus();
                // ShowDialog blocks until the dialog closes; a null nRow afterwards is taken as
                // nothing to add.
                frmAgregarEmpresa.ShowDialog();
                //// si se retorno valor se agregara a la tabla de datos Empresas
                if (frmAgregarEmpresa.nRow != null)
                {
                    // Copied by position, where 0 is ID_Empresa and 1 is Empresa in
                    // CreateTableEmpresas order; the id is whatever the dialog returns and is not
                    // checked for duplicates here.
                    drNewrow[0] = frmAgregarEmpresa.nRow[0];
                    drNewrow[1] = frmAgregarEmpresa.nRow[1];                    
                    dtEmpresas.Rows.Add(drNewrow);

                    Guardado = false;
                }

                // The grid does not track these manual table edits on its own, so it is refreshed
                // and re-expanded after each change.
                gridControl1.RefreshDataSource();
                gridViewEmpresas.ExpandAllGroups();
                gridViewSucursal.ExpandAllGroups();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "barButtonItemEmpresas_ItemClick", MessageBoxButtons.OK);
            }
        }
        private void barButtonItemAgregarSucursal_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                //// si es diferente de 0 Empresas
                if (gridViewEmpresas.RowCount > 0)
                {
                    //// obtenemos la fila que se selecciono en el grid Empresas
                    EmpresaSeleccionada = gridViewEmpresas.GetFocusedDataRow();
                    // se obtiene el valor del Id_Empresa
                    Id_Empresa = (int)EmpresaSeleccionada["ID_Empresa"];
                    NombreEmpresa = EmpresaSeleccionada["Empresa"].ToString();

                    DataRow drNewrow;
                    drNewrow = dtSucursales.NewRow();
                    Int32 iMaxId = 0;

                    // The maximum is filtered by company, so branch ids count up per company: for
                    // company 3 with branches 1 and 2 the proposal is 3, and for a company with no
                    // branches DBNull gives 1.
                    object ObId = dsVALIDATIONS.Tables["Sucursales"].Compute("MAX(ID_Sucursal)", string.Format("ID_Empresa={0}", Id_Empresa));

                    xANP200115 frmAgregarSucursal = new xANP200115();
                    frmAgregarSucursal.Text = "Agregar Sucursal";
                    //// se agrega el valor obtenido del id. Aqui se toma el id maximo de sucursales de la empresa + 1          
                    if (!string.IsNullOrEmpty(ObId.ToString()))
                    {
                        iMaxId = (int)ObId;
                    }
                    else
                    {
                        iMaxId = 0;
                    }
                    // The dialog receives the parent id and name as fixed context along with the
                    // proposed branch id.
                    frmAgregarSucursal.TextEditID.Text = Id_Empresa.ToString();
                    frmAgregarSucursal.textEditEmpresa.Text = NombreEmpresa;
                    frmAgregarSucursal.textEditIDSucursal.Text = (iMaxId + 1).ToString();
                    frmAgregarSucursal.ShowDialog();
                    //// si se retorno valor se agregara a la tabla de datos Sucursales
                    if (frmAgregarSucursal.nRow != null)
                    {
                        // Copied by column name, so the column order of the dialog's row does not
                        // matter here.
                        drNewrow["ID_Empresa"] = frmAgregarSucursal.nRow["ID_Empresa"];
                        drNewrow["ID_Sucursal"] = frmAgregarSucursal.nRow["ID_Sucursal"];
                        drNewrow["Sucursal"] = frmAgregarSucursal.nRow["Sucursal"];
                        drNewrow["Proyecto"] = frmAgregarSucursal.nRow["Proyecto"];
                        drNewrow["Division"] = frmAgregarSucursal.nRow["Division"];
                        dtSucursales.Rows.Add(drNewrow);

                        Guardado = false;
                    }

                    gridControl1.RefreshDataSource();
                    gridViewEmpresas.ExpandAllGroups();
                    gridViewSucursal.ExpandAllGroups();
                }
                else
                {
                    MessageBox.Show("No Existen Empresas, para agregar Sucursal", "Agregar Sucursal", MessageBoxButtons.OK);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "barButtonItemAgregarSucursal_ItemClick", MessageBoxButtons.OK);
            }
        }
        private void barButtonItemEliminarSucursal_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // se obtiene la sucursal seleccionada en el grid
                SucursalEliminar = SucursalSeleccionada;
                // Index 2 is the Sucursal column in CreateTableSucursales order.
                if (System.Windows.Forms.MessageBox.Show("Desea Eliminar la Sucursal: " + SucursalEliminar[2].ToString(), "Eliminar Sucursal", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    // se elimina la fila
                    dtSucursales.Rows.Remove(SucursalEliminar);
                    this.gridControl1.RefreshDataSource();                    
                    // se limpia la variable de sucursal eliminar
                    SucursalEliminar = null;
                    Guardado = false;
                }
            }
            catch { }
        }
        private void barButtonItemEliminarEmpresa_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // se obtiene row de la empresa seleccionada
                EmpresaSeleccionada = gridViewEmpresas.GetFocusedDataRow();
                // obtenemos el id y el nombre para utilizar en mensajes
                Id_Empresa = (int)EmpresaSeleccionada["ID_Empresa"];
                NombreEmpresa = EmpresaSeleccionada["Empresa"].ToString();

                if (MessageBox.Show("Desea Eliminar la Empresa: " + NombreEmpresa, "Eliminar Empresa", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    // se obtienen todas las filas que correspondan a las sucursales de las empresa
                    foreach (DataRow row in dtSucursales.Select(string.Format("ID_Empresa={0}", Id_Empresa)))
                    {
                        dtSucursales.Rows.Remove(row);
                        // Guardado is set again after the loop, so a company with no branches is
                        // still marked as changed.
                        Guardado = false;
                    }
                    // se elimina la fila de la empresa
                    dtEmpresas.Rows.Remove(EmpresaSeleccionada);                    
                    gridControl1.RefreshDataSource();                    
                    Id_Empresa = 0;
                    NombreEmpresa = string.Empty;
                    Guardado = false;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "barButtonItemEliminarEmpresa_ItemClick", MessageBoxButtons.OK);
            }
        }
        private void barButtonItemGuardar_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Counts only the master view's rows; with no companies there is nothing to write.
                if (gridViewEmpresas.RowCount > 0)
                {
                    // The file is written to the current working directory, the same place
                    // GetEmpresasAuditaNET reads from, so both depend on the process's working
                    // directory.
                    string carpetaActual = string.Format("{0}\\", Environment.CurrentDirectory);
                    // se llama la funcion que genera el XML con los datos de las sucursales
                    string sLayoutBuilder = GenerarXML();
                    if (string.IsNullOrEmpty(sLayoutBuilder))
                    {
                        MessageBox.Show("No se pudo generar el archivo XML", "Guardar", MessageBoxButtons.OK);
                        return;
                    }
                    // se eliminan los espacios entre etiquetas del xml antes de guardarlo
                    sLayoutBuilder = Regex.Replace(sLayoutBuilder, ">\\s+<", "><", RegexOptions.None);
                    // Writes UTF-8 without a byte order mark, which agrees with the encoding in
                    // the XML declaration, and replaces any existing file.
                    StreamWriter streamWriter = new StreamWriter(Path.Combine(carpetaActual, "EmpresasAuditaNETConfig.xml"));
                    streamWriter.Write(sLayoutBuilder);
                    streamWriter.Close();
                    Guardado = true;
                    MessageBox.Show("Datos Guardados", "Guardar", MessageBoxButtons.OK);
                    
                }
                else
                {
                    MessageBox.Show("No Existen Datos a Guardar", "Guardar", MessageBoxButtons.OK);
                }
            }
            catch (Exception ex)
            {
                // Shows the full exception text, stack trace included, unlike the other handlers.
                MessageBox.Show(ex.ToString(), "Error", MessageBoxButtons.OK);
            }
        }
        private void xANP200113_FormClosing(object sender, FormClosingEventArgs e)
        {
            // si se registraron cambios sin guardar, el guardar es false
            // no guardo deberemos preguntarle para salir o no 
            if (Guardado == false)
            {
                // Answering No cancels the close and the form stays open; Yes drops the unsaved
                // changes.
                if (MessageBox.Show("Desea salir sin guardar cambios", "Salir", MessageBoxButtons.YesNo) == DialogResult.No)
                {
                    e.Cancel = true;
                }
            }
        }

        private void barButtonItemModificarSucursal_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                //// si es diferente de 0 Empresas
                if (gridViewEmpresas.RowCount > 0)
                {
                    //// obtenemos la fila que se selecciono en el grid Sucursales
                    SucursalAModificar = SucursalSeleccionada;
                    // se obtiene el valor del Id_Empresa                    
                    Id_Empresa = (int)SucursalAModificar["ID_Empresa"];
                    int ID_Sucursal = (int)SucursalAModificar["ID_Sucursal"];
                    string Sucursal = SucursalAModificar["Sucursal"].ToString();
                    int Proyecto = (int)SucursalAModificar["Proyecto"];
                    string Division = SucursalAModificar["Division"].ToString();
                    // obtenmos el nombre de la empresa
                    DataRow[] FilaEmpresa = dtEmpresas.Select(string.Format("ID_Empresa={0}", Id_Empresa));                

                    xANP200115 frmModificarSucursal = new xANP200115();
                    frmModificarSucursal.Text = "Modificar Sucursal" + Sucursal;

                    // se mandan datos a modificar
                    frmModificarSucursal.ID_Empresa_Actual = Id_Empresa;
                    frmModificarSucursal.ID_Sucursal_Actual = ID_Sucursal;
                    frmModificarSucursal.Sucursal_Actual = Sucursal;
                    frmModificarSucursal.Proyecto_Actual = Proyecto.ToString();
                    frmModificarSucursal.Division_Actual = Division;
                    frmModificarSucursal.textEditEmpresa.Text = FilaEmpresa[0]["Empresa"].ToString();
                    frmModificarSucursal.ShowDialog();
                    //// si se retorno valor, se modificará... aun se queda en memoria de la aplicación
                    if (frmModificarSucursal.nRow != null)
                    {
                        // The existing row is edited in place; if the dialog returns another
                        // ID_Empresa, the branch moves under that company through the relation.
                        SucursalAModificar["ID_Empresa"] = frmModificarSucursal.nRow["ID_Empresa"];
                        SucursalAModificar["ID_Sucursal"] = frmModificarSucursal.nRow["ID_Sucursal"];
                        SucursalAModificar["Sucursal"] = frmModificarSucursal.nRow["Sucursal"];
                        SucursalAModificar["Proyecto"] = frmModificarSucursal.nRow["Proyecto"];
                        SucursalAModificar["Division"] = frmModificarSucursal.nRow["Division"];
                        
                        Guardado = false;
                    }

                    gridControl1.RefreshDataSource();
                    gridViewEmpresas.ExpandAllGroups();
                    gridViewSucursal.ExpandAllGroups();             
                }
                else
                {
                    MessageBox.Show("No Existen Empresas, para agregar Sucursal", "Agregar Sucursal", MessageBoxButtons.OK);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "barButtonItemAgregarSucursal_ItemClick", MessageBoxButtons.OK);
            }
        }

        #region Grid Empresa y Sucursal
        private void gridViewSucursal_FocusedRowChanged(object sender, DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs e)
        {
                            
        }
        private void gridViewSucursal_Click(object sender, EventArgs e)
        {
                           
        }
        private void gridViewSucursal_RowClick(object sender, DevExpress.XtraGrid.Views.Grid.RowClickEventArgs e)
        {
            
        }
        private void gridViewSucursal_SelectionChanged(object sender, DevExpress.Data.SelectionChangedEventArgs e)
        {

        }
        private void gridViewSucursal_FocusedRowObjectChanged(object sender, DevExpress.XtraGrid.Views.Base.FocusedRowObjectChangedEventArgs e)
        {
            // The sender is used instead of gridViewSucursal because in a master-detail grid the
            // events come from the detail view that is displayed for the expanded master row;
            // GetDataRow returns null for handles that are not data rows.
            GridView view = sender as GridView;
            SucursalSeleccionada = view.GetDataRow(e.RowHandle);
        }
        private void barButtonItemModificarEmpresa_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // If no company is focused this is null, and the indexer throws into the catch
                // below.
                EmpresaSeleccionada = gridViewEmpresas.GetFocusedDataRow();
                Id_Empresa = (int)EmpresaSeleccionada["ID_Empresa"];
                NombreEmpresa = EmpresaSeleccionada["Empresa"].ToString();
                xANP200114 frmEmpresaModificar = new xANP200114();
                frmEmpresaModificar.Text = "Modificar Empresa" + NombreEmpresa;
                frmEmpresaModificar.TextEditID.Text = Id_Empresa.ToString();
                frmEmpresaModificar.textEditEmpresa.Text = NombreEmpresa;
                frmEmpresaModificar.textEditEmpresa.Focus();
                frmEmpresaModificar.ShowDialog();
                if (frmEmpresaModificar.nRow != null)
                {
                    // Positions 0 and 1 are ID_Empresa and Empresa. A changed id is also carried
                    // over to that company's branches.
                    EmpresaSeleccionada[0] = frmEmpresaModificar.nRow[0];
                    EmpresaSeleccionada[1] = frmEmpresaModificar.nRow[1];
                    // Id_Empresa still holds the id from before the edit, so the old branches are
                    // found and given the new id: if company 4 becomes 7, every branch with
                    // ID_Empresa=4 becomes 7.
                    foreach (DataRow rowSucursal in dtSucursales.Select(string.Format("ID_Empresa={0}", Id_Empresa)))
                    {
                        rowSucursal["ID_Empresa"] = EmpresaSeleccionada[0];
                    }
                    Guardado = false;
                }

                gridControl1.RefreshDataSource();
                gridViewEmpresas.ExpandAllGroups();
                gridViewSucursal.ExpandAllGroups();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "barButtonItemEmpresas_ItemClick", MessageBoxButtons.OK);
            }

        }
        #endregion

        #region Metodos

        public DataTable GetEmpresasAuditaNET()
        {
            string pathFile = string.Empty;
            try
            {
                // The path is joined with a backslash, so it follows Windows path rules.
                pathFile = string.Format("{0}\\EmpresasAuditaNETConfig.xml", Environment.CurrentDirectory);
                
                // si no existe se crea el archivo
                if (!File.Exists(pathFile))
                {
                   StreamWriter objFile = new StreamWriter(pathFile);
                   objFile.Write(AuditaNET.Properties.Resources.EmpresasAuditaNETConfig);
                   objFile.Close();                   
                }

                //// leemos el archivo con los datos de las empresas y sucursales
                DataSet data = new DataSet();
                // Without a schema, ReadXml infers tables Empresa and Sucursal from the elements,
                // with string columns for the attributes and an Int32 Empresa_Id column linking
                // each nested Sucursal to its parent Empresa.
                data.ReadXml(pathFile);
                DataRow drSucursal;
                DataRow drEmpresa;
                // The first matching branch of a company reuses the drSucursal made with the
                // company row, and each later pass gets a new row; the counter goes back to 1 for
                // each company.
                int sucursal_contador = 1;

                if (data != null && data.Tables.Count > 0 && data.Tables.Contains("Empresa"))
                {
                    foreach (DataRow rwEmpresa in data.Tables["Empresa"].Rows)
                    {
                        // drSucursal is created for every company but added only when a matching
                        // branch is found.
                        drSucursal = dtSucursales.NewRow();
                        drEmpresa = dtEmpresas.NewRow();
                        // tenes que verificar que la estructura sea la que estamos esperando
                        if (data.Tables["Empresa"].Columns.Contains("Descripcion"))
                        {
                            // se guarda el ID de la empresa
                            drSucursal["ID_Empresa"] = rwEmpresa["Id"];

                            // se guarda la Descripcion de la EMpresa
                            drEmpresa["Empresa"] = rwEmpresa["Descripcion"];
                            drEmpresa["ID_Empresa"] = rwEmpresa["Id"];
                        }

                        if (data.Tables.Contains("Sucursal") && data.Tables["Sucursal"].Rows.Count > 0)
                        {
                            // Empresa_Id is the inferred nesting key, not the Id attribute; it
                            // ties branches to their parent element.
                            int empresa_id = (int)rwEmpresa["Empresa_Id"];
                            // Every branch is scanned for every company and only those with the
                            // same Empresa_Id are kept.
                            foreach (DataRow rwSucursal in data.Tables["Sucursal"].Rows)
                            {
                                // se crea nueva fila, cuando son mas de una sucursal
                                if (sucursal_contador > 1)
                                {
                                    drSucursal = dtSucursales.NewRow();
                                    drSucursal["ID_Empresa"] = rwEmpresa["Id"];
                                }

                                // The unboxing cast works because the inferred nesting column is
                                // Int32.
                                if ((int)rwSucursal["Empresa_Id"] == empresa_id)
                                {
                                    // tenes que verificar que la estructura sea la que estamos esperando
                                    if (data.Tables["Sucursal"].Columns.Contains("Descripcion"))
                                    {
                                        // se guarda la Descripcion de la Sucursal
                                        drSucursal["Sucursal"] = rwSucursal["Descripcion"];
                                    }
                                    if (data.Tables["Sucursal"].Columns.Contains("Proyecto"))
                                    {
                                        // se guarda el Proyecto de la Sucursal
                                        drSucursal["Proyecto"] = rwSucursal["Proyecto"];
                                    }
                                    // Id is inferred as a string and converts to the Int32 column
                                    // when assigned.
                                    if (data.Tables["Sucursal"].Columns.Contains("Id"))
                                    {
                                        // se guarda el ID de la Sucursal
                                        drSucursal["ID_Sucursal"] = rwSucursal["Id"];
                                    }
                                    if (data.Tables["Sucursal"].Columns.Contains("Division"))
                                    {
                                        // se guarda la Division de la Sucursal
                                        drSucursal["Division"] = rwSucursal["Division"];
                                    }
                                    // Each optional column is copied only when present, so a
                                    // missing attribute leaves DBNull in the row.
                                    dtSucursales.Rows.Add(drSucursal);
                                    sucursal_contador++;
                                }
                            }
                            sucursal_contador = 1;
                        }

                        // A company is added even when it has no branches.
                        dtEmpresas.Rows.Add(drEmpresa);
                    }
                }
            }
            catch (Exception ex)
            {
                // On error the message is shown and the rows added so far are returned, so the
                // grid may show a partial list.
                MessageBox.Show(ex.Message.ToString(), "GetEmpresasAuditaNET", MessageBoxButtons.OK);
               
            }

            return dtEmpresas;
        }

        /// <summary>
        /// Column order matters: the delete handler reads Sucursal by position 2.
        /// </summary>
        public void CreateTableSucursales()
        {
            dtSucursales = new DataTable("Sucursales");
            dtSucursales.Columns.Add("ID_Empresa", typeof(int));
            dtSucursales.Columns.Add("ID_Sucursal", typeof(int));
            dtSucursales.Columns.Add("Sucursal", typeof(string));
            dtSucursales.Columns.Add("Proyecto", typeof(int));                        
            dtSucursales.Columns.Add("Division", typeof(string));
        }
        /// <summary>
        /// Column order matters: the company handlers access ID_Empresa and Empresa by positions 0
        /// and 1.
        /// </summary>
        public void CreateTableEmpresas()
        {
            dtEmpresas = new DataTable("Empresas");
            dtEmpresas.Columns.Add("ID_Empresa", typeof(Int32));
            dtEmpresas.Columns.Add("Empresa", typeof(string));
        }
        
        // metodo que se utilizara para generar el xml
        public string GenerarXML()
        {
            try
            {
                // ShowWaitForm is called only when no wait form is visible, so it is not opened a
                // second time.
                if (!splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.ShowWaitForm();
                }
                // Mostrar mensaje mientras se genera el archivo
                splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                this.Cursor = Cursors.WaitCursor;
                // The loop runs on the UI thread, so DoEvents lets the wait form and cursor
                // repaint before the work starts.
                Application.DoEvents();
                StringBuilder xmlTexto = new StringBuilder();
                xmlTexto.AppendFormat("<?xml version=\"1.0\" encoding=\"UTF-8\"?>{0}", Environment.NewLine);
                xmlTexto.AppendFormat("<Empresas>{0}", Environment.NewLine);
                // longitud de las sucursales
                foreach (DataRow row in dtEmpresas.Rows)
                {
                    // SecurityElement.Escape turns &, <, >, quotes and apostrophes into entities
                    // so a name cannot break the attribute; "A&B" becomes "A&amp;B". Id and
                    // Proyecto are integers and are written as is.
                    xmlTexto.AppendFormat("<Empresa Id=\"{0}\" Descripcion=\"{1}\">{2}", row["ID_Empresa"].ToString(), SecurityElement.Escape(row["Empresa"].ToString()), Environment.NewLine);
                    // Ids are compared as strings, and each company collects all its branches
                    // whatever their order in the table.
                    foreach (DataRow rw in dtSucursales.Rows)
                    {
                        if ((row["ID_Empresa"].ToString()) == (rw["ID_Empresa"].ToString()))
                        {
                            splashScreenManager1.SetWaitFormDescription("Generando Archivo XML......");
                            xmlTexto.AppendFormat("<Sucursal Id=\"{0}\" Descripcion=\"{1}\" Proyecto=\"{2}\" Division=\"{3}\" />{4}", rw["ID_Sucursal"].ToString(), SecurityElement.Escape(rw["Sucursal"].ToString()), rw["Proyecto"].ToString(), SecurityElement.Escape(rw["Division"].ToString()), Environment.NewLine);

                        }
                    }
                    // The format string has no placeholder, so the NewLine argument is not
                    // written; the later regex removes whitespace anyway.
                    xmlTexto.AppendFormat("</Empresa>", Environment.NewLine);
                }
                xmlTexto.AppendFormat("</Empresas>", Environment.NewLine);
                return xmlTexto.ToString();
            }
            catch
            {
                // Any exception yields an empty string, which the save handler reports as a failed
                // generation.
                return string.Empty;
            }
            finally
            {
                //Ocultar el SpashScreenManager
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
                this.Cursor = Cursors.Default;
            }
        }
        #endregion

    }


}
