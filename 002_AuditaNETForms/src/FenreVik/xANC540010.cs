/*
 * Shows a grid of saved export connection settings and acts on the rows the user ticks. Load
 * checks that a company is configured, shapes the grid for the multi-company mode in
 * m_MultiEmpresa, binds the table from LoadConf_FenreVik and then attaches the check-mark
 * selection that every ribbon handler reads. Add and modify open xANC550010 modally and reload the
 * grid afterwards. Delete removes each ticked row by its NUM_DOC value. Export copies the ticked
 * rows into entity objects and passes them to a non-modal xANC530010.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

namespace AuditaNET.Forms.FenreVik
{
    public partial class xANC540010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Multi-company mode flag, to be set before the form loads. Load hides columns only when
        /// it is 0 and adds the title suffix for any other value, while the add, modify and export
        /// handlers treat only 1 as multi-company.
        /// </summary>
        public int m_MultiEmpresa { get; set; }
        /// <summary>
        /// Created at the end of Load, after the grid is bound. Every button handler reads the
        /// ticked rows through it, using indexes from 0 to SelectedCount - 1.
        /// </summary>
        LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection TempGridCheckMarkSelection;
        public xANC540010()
        {
            InitializeComponent();
        }
        //carga
        private void xANC540010_Load(object sender, EventArgs e)
        {
            //deshabilitar botones
            if (LORVAVEX.EVRERA.GLOBAL.gUsuario.Login != "LORVAVEX")
            {
                // Only the "LORVAVEX" login keeps add, modify and delete enabled. Export is never
                // disabled here.
                AgregarbarButtonItem.Enabled = false;
                ModificarbarButtonItem.Enabled = false;
                EliminarbarButtonItem.Enabled = false;
            }

            // configuracion inicial////////////////////
            CLS_CompaniaBAL VCLS_CompaniaBAL = new CLS_CompaniaBAL();
            CLS_CompaniaInfo VCLS_CompaniaInfo = new CLS_CompaniaInfo();
            
            // The returned company record is only tested for null; none of its values are used on
            // this form.
            VCLS_CompaniaInfo = VCLS_CompaniaBAL.GetCompaniaInfo();
        
            if (VCLS_CompaniaInfo == null)
            {
                MessageBox.Show("No se ha Configurado la Empresa", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                // Closing and returning here means the grid is never bound and the selection
                // helper is never created.
                this.Close();
                return;
            }
            /////////////////////////////////////////////

            if (m_MultiEmpresa == 0)
            {
                // These lookups use the bound field names, not the designer column names. For
                // example, "Id_Proyecto" is GridColumn1.
                ListaGridView.Columns["Id_Proyecto"].Visible = false;
                ListaGridView.Columns["MultiEmpresa"].Visible = false;
                ListaGridView.Columns["LicenciaM"].Visible = false;
            }
            else
            {
                this.Text = this.Text + " MultiEmpresa";
            }
            // Shows the form's Name, "xANC540010", in the status item.
            FormNameBarStaticItem.Caption = this.Name;
            // Binding comes before the selection helper is created, so the helper attaches to a
            // view that already holds data.
            ListaGridControl.DataSource = LoadConf_FenreVik();
            TempGridCheckMarkSelection = new LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(ListaGridView);
        }
        /// <summary>
        /// carga la informacion de Conexiones de exportacion a FenreVik
        /// </summary>
        /// <returns></returns>
        private DataTable LoadConf_FenreVik()
        {
            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_Conf_Import_SPBAL VCLS_Conf_Import_SPBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_Conf_Import_SPBAL();
            try
            {
                // The multi-company flag is passed through, so the rows returned depend on the
                // mode.
                return VCLS_Conf_Import_SPBAL.GetEntityObjectListCancelados(m_MultiEmpresa);
            }
            catch (Exception ex)
            {
                // Callers receive a base Exception that keeps only the original message, not the
                // original exception type.
                throw new Exception(ex.Message);
            }

        }
        //Agregar
        private void AgregarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            xANC550010 TempForm = new xANC550010();

            // The multi-company check box starts ticked for a new connection in either mode.
            TempForm.Nuevo = true;
            TempForm.MultiEmpresa = m_MultiEmpresa;
            TempForm.CheckEditMultiEmpresa.Checked = true;
            
            if (m_MultiEmpresa == 1)
            {
                // Multi-company mode widens the dialog to 702 pixels, presumably to show the extra
                // licence and project fields. Single mode uses a width of 390. Both modes use a
                // height of 467.
                TempForm.Height = 467;
                TempForm.Width = 702;
            }
            else
            {
                TempForm.Height = 467;
                TempForm.Width = 390;
            }

            // The grid is reloaded after the modal dialog closes, whatever result the dialog
            // returns.
            TempForm.ShowDialog();
            ListaGridControl.DataSource = LoadConf_FenreVik();
        }
        //Modificar
        private void ModificarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Zero ticked rows only warns. More than one warns and also clears the ticks, as
            // handled at the end of this method.
            if (TempGridCheckMarkSelection.SelectedCount == 0)
            {
                MessageBox.Show("No se ha seleccionado Conexion a Modificar", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            if (TempGridCheckMarkSelection.SelectedCount == 1)
            {
                xANC550010 TempForm = new xANC550010();
                TempForm.Nuevo = false;
                // Row columns are read as "SERVIDOR", "PASSWORD", "DATABASE" and so on, while the
                // grid binds "Servidor", "Password" and "DataBase". DataRow name lookup falls back
                // to a case-insensitive match, so both spellings reach the same column.
                TempForm.txtservidor.Text = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["SERVIDOR"].ToString();
                TempForm.txtUsuario.Text = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["USR"].ToString();
                TempForm.txtpassword.Text = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["PASSWORD"].ToString();
                TempForm.DBComboBoxEdit.Text = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["DATABASE"].ToString();
                TempForm.txtNombreServicio.Text = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["SERVICE_NAME"].ToString();
                TempForm.txtPuerto.Text = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["PUERTO"].ToString();
                TempForm.txtProtocolo.Text = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["PROTOCOLO"].ToString();
                // NUM_DOC goes through ToString and Convert.ToInt32, so the value must be numeric
                // text. An empty or non-numeric value raises FormatException.
                TempForm.IDConexion = Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["NUM_DOC"].ToString());
                TempForm.TipoComprobante = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["ORIGEN"].ToString();
                TempForm.txtTabla.Text = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["TablaCancelaciones"].ToString();
                if (m_MultiEmpresa == 1)
                {
                    TempForm.Height = 467;
                    TempForm.Width = 702;
                    // The flag is compared as text. A Boolean true gives "True", while false or
                    // DBNull gives "False" or "", which leaves the box unticked.
                    if (((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["MultiEmpresa"].ToString() == "True")
                    {
                        TempForm.CheckEditMultiEmpresa.Checked = true;
                    }
                    else
                    {
                        TempForm.CheckEditMultiEmpresa.Checked = false;
                    }
                    
                    TempForm.TextEditLicencia.EditValue = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["LicenciaM"].ToString();
                    // The project id is handed to the lookup as a string, not as an integer.
                    TempForm.ProyectosLookUpEdit1.EditValue = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["Id_Proyecto"].ToString();
                }
                else
                {
                    TempForm.Height = 467;
                    TempForm.Width = 390;
                }
                // The mode is set on the dialog after the fields are filled and before ShowDialog.
                TempForm.MultiEmpresa = m_MultiEmpresa;
                TempForm.ShowDialog();
                ListaGridControl.DataSource = LoadConf_FenreVik();

                // The ticks are cleared after the reload, so no stale ticks remain against the
                // refreshed rows.
                TempGridCheckMarkSelection.ClearSelection();
            }
            else
            {
                MessageBox.Show("Solo se Puede Modificar un registro ala vez", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                TempGridCheckMarkSelection.ClearSelection();

            }
        }
        //eliminar
        private void EliminarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_Conf_Import_SPBAL VCLS_Conf_Import_SPBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_Conf_Import_SPBAL();
            // One confirmation covers every ticked row. If the user answers No, the ticks are
            // kept.
            if (TempGridCheckMarkSelection.SelectedCount >= 1)
            {
                if (MessageBox.Show("Desea eliminar las Conexiones Seleccionados?", "Información", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    // Every ticked row is deleted by its NUM_DOC before the grid is reloaded. The
                    // selection indexes are therefore read while the selection is still unchanged.
                    for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                    {
                        int liID = Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["NUM_DOC"].ToString());
                        VCLS_Conf_Import_SPBAL.Delete(liID);
                    }
                    ListaGridControl.DataSource = LoadConf_FenreVik();
                    MessageBox.Show("Conexiones Eliminadas", "Eliminar", MessageBoxButtons.OK);
                    TempGridCheckMarkSelection.ClearSelection();
                }
            }
            else
            {
                MessageBox.Show("No se ha seleccionado Conexion a Eliminar", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                
            }
        }

        private void ExportarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            List<LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Conf_Import_SPInfo> VListConfModulos = new List<LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Conf_Import_SPInfo>();

            LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Conf_Import_SPInfo VCLS_Conf_Import_SPInfo = new LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Conf_Import_SPInfo();
            if (TempGridCheckMarkSelection.SelectedCount >= 1)
            {
                // One new entity is built for each ticked row. For example, three ticked rows give
                // a list of three entities.
                for (int i = 0; i <= TempGridCheckMarkSelection.SelectedCount - 1; i++)
                {
                    VCLS_Conf_Import_SPInfo = new LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Conf_Import_SPInfo();
                    VCLS_Conf_Import_SPInfo.Id = Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["NUM_DOC"].ToString());
                    VCLS_Conf_Import_SPInfo.Servidor = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["SERVIDOR"].ToString();
                    VCLS_Conf_Import_SPInfo.USR = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["USR"].ToString();
                    VCLS_Conf_Import_SPInfo.Password = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["PASSWORD"].ToString();
                    VCLS_Conf_Import_SPInfo.DataBase = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["DATABASE"].ToString();
                    VCLS_Conf_Import_SPInfo.Service_Name = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["SERVICE_NAME"].ToString();
                    VCLS_Conf_Import_SPInfo.Puerto = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["PUERTO"].ToString();
                    VCLS_Conf_Import_SPInfo.Protocolo = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["PROTOCOLO"].ToString();
                    VCLS_Conf_Import_SPInfo.Origen = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ORIGEN"].ToString();
                    VCLS_Conf_Import_SPInfo.TablaCancelaciones = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["TablaCancelaciones"].ToString();
                    // In single-company mode the multi-company fields get fixed defaults: false,
                    // an empty licence and project 0.
                    if (m_MultiEmpresa == 1)
                    {
                        if (((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["MultiEmpresa"].ToString() == "True")
                        {
                            VCLS_Conf_Import_SPInfo.MultiEmpresa = true;
                        }
                        else
                        {
                            VCLS_Conf_Import_SPInfo.MultiEmpresa = false;
                        }
                        VCLS_Conf_Import_SPInfo.LicenciaM = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["LicenciaM"].ToString();
                        // In multi-company mode, each ticked row needs numeric text in
                        // Id_Proyecto, or Convert.ToInt32 throws.
                        VCLS_Conf_Import_SPInfo.Id_Proyecto = Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["Id_Proyecto"].ToString());
                    }

                    else
                    {
                        VCLS_Conf_Import_SPInfo.MultiEmpresa = false;
                        VCLS_Conf_Import_SPInfo.LicenciaM = string.Empty;
                        VCLS_Conf_Import_SPInfo.Id_Proyecto = 0;
                    }
                    VListConfModulos.Add(VCLS_Conf_Import_SPInfo);
                }
                xANC530010 frm = new xANC530010();
                frm.MultiEmpresa = m_MultiEmpresa;
                frm.List_dbConf = VListConfModulos;
                // Show is not modal, so the ticks are cleared at once and the grid is not
                // reloaded. The export form keeps its own copy of the built list.
                frm.Show();
                TempGridCheckMarkSelection.ClearSelection();
            }
            else
            {
                MessageBox.Show("No se ha seleccionado Conexion para iniciar Exportacion", "Exportar", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                // The ticks are cleared here even though none were selected.
                TempGridCheckMarkSelection.ClearSelection();
            }
        }

    }
}
