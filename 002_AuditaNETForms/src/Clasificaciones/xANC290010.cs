/*
 * Shows classification groupings as a tree and lets the user add, edit, delete, attach a print
 * format to, or open reports for the focused grouping. Load fills the tree through
 * LoadAgrupaciones, and each focus change stores the focused record in m_SelectedAgrupation. The
 * add, edit, delete, format and report handlers all read that field. Add always reloads the tree,
 * edit reloads it after its dialog, and delete reloads it only after a delete or reset has run.
 * The inherited flags bStart and bEnableEvents keep Load and the reports handler from running
 * twice at once.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using DevExpress.XtraEditors;
using DevExpress.XtraBars;
using DevExpress.XtraTreeList;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;


namespace AuditaNET.Forms.Clasificaciones
{

    public partial class xANC290010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Starts as a new record rather than null, so Add can read Origen and TipoComprobante
        /// before any node has been focused; afterwards it holds whatever record the tree returns
        /// for the focused node.
        /// </summary>
        private CLS_AgrupacionesInfo m_SelectedAgrupation = new CLS_AgrupacionesInfo();
        public xANC290010()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Both flags are cleared while loading and restored in finally, so a failed load still
        /// shows its message and leaves the form able to handle events afterwards.
        /// </summary>
        private void xANC290010_Load(object sender, EventArgs e)
        {
            if (bStart)
            {
                bStart = false;
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    try
                    {
                        FormNameBarStaticItem.Caption = this.Name;
                        SetProgramMessage("");
                        LoadAgrupaciones();
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    finally
                    {
                        bStart = true;
                        bEnableEvents = true;
                        SetProgramMessage("");
                    }

                }

            }
        }
        private void ExpandirbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            TreeList1.ExpandAll();
        }
        private void ContraerbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            TreeList1.CollapseAll();
        }

        /// <summary>
        /// The new grouping inherits Origen and TipoComprobante from the focused one, or gets empty
        /// strings when the field is null; the tree is reloaded whether or not the dialog saved
        /// anything.
        /// </summary>
        private void AgregarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            string strOrigen = string.Empty;
            string strTipoComprobante = string.Empty;
            if (m_SelectedAgrupation != null)
            {
                strOrigen = m_SelectedAgrupation.Origen;
                strTipoComprobante = m_SelectedAgrupation.TipoComprobante;
            }
            Grupos.xANC300010 f = new Grupos.xANC300010() { Origen = strOrigen, TipoComprobante=strTipoComprobante };
            f.ShowDialog();
            LoadAgrupaciones();
        }
        /// <summary>
        /// Default records are refused by throwing, and the catch below turns that into an
        /// information box rather than an error; a null selection does nothing.
        /// </summary>
        private void EditarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (m_SelectedAgrupation != null)
                {
                    if (m_SelectedAgrupation.IsDefault == false)
                    {
                        Grupos.xANC300010 f = new Grupos.xANC300010();
                        f.AgrupacionInfo = m_SelectedAgrupation;
                        f.ShowDialog();
                        LoadAgrupaciones();

                    }
                    else
                    {
                        throw new Exception("No puede modificar este registro.");
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        private void EliminarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // The Id check skips a record that has no positive key, such as the initial
                // unbound one, so no delete call is made for it.
                if (m_SelectedAgrupation != null && m_SelectedAgrupation.Id > 0)
                {
                    if (m_SelectedAgrupation.IsDefault == false)
                    {
                        // Deletion takes one of two paths: when invoices exist for the grouping, a
                        // dedicated dialog must return Yes and the grouping is reset; otherwise a
                        // plain Yes/No box leads to a direct delete.
                        CLS_gMaestraSAT_BAL oBal = new CLS_gMaestraSAT_BAL();
                        if (oBal.ExistenFacturas(m_SelectedAgrupation.Id))
                        {
                            xANC340010 oForm = new xANC340010();
                            oForm.AgrupacionInfo = m_SelectedAgrupation;
                            if (oForm.ShowDialog() == System.Windows.Forms.DialogResult.Yes)
                            {
                                oBal.resetAgrupacionByIdAgrupacion(m_SelectedAgrupation.Id);
                                // Logs the same entry as a plain delete, so the log does not show
                                // which path was taken.
                                CLS_BitacoraBAL.PushBitacora("Eliminar agrupación", m_SelectedAgrupation.Nombre, "", 0, "Eliminar OK", m_SelectedAgrupation.Origen, "");
                                LoadAgrupaciones();
                            }
                        }
                        else
                        {
                            if (MessageBox.Show("Confirma que desea eliminar la clasificación seleccionada?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                            {
                                CLS_AgrupacionesSAT_BAL oAgrupacionBAL = new CLS_AgrupacionesSAT_BAL();
                                // Only a positive count from Delete counts as success; with zero,
                                // nothing is logged and the tree is not reloaded.
                                if (oAgrupacionBAL.Delete(m_SelectedAgrupation.Id) > 0)
                                {
                                    CLS_BitacoraBAL.PushBitacora("Eliminar agrupación", m_SelectedAgrupation.Nombre, "", 0, "Eliminar OK", m_SelectedAgrupation.Origen, "");
                                    LoadAgrupaciones();
                                }

                            }
                        }
                    }
                    else
                    {
                        throw new Exception("Esta clasificación no se puede eliminar.");
                    }


                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        private void TreeList1_FocusedNodeChanged(object sender, FocusedNodeChangedEventArgs e)
        {
            // The cast relies on the tree being bound to CLS_AgrupacionesInfo objects, as
            // LoadAgrupaciones does.
            m_SelectedAgrupation = (CLS_AgrupacionesInfo)TreeList1.GetDataRecordByNode(e.Node);
        }
        private void AsignarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (m_SelectedAgrupation != null)
                {
                    if (m_SelectedAgrupation.IsDefault == false)
                    {
                        // The format dialog takes a list, so the single focused grouping is
                        // wrapped in one; the tree is not reloaded afterwards, so a changed format
                        // column shows only after a later reload.
                        xANC310010 o = new xANC310010();
                        List<CLS_AgrupacionesInfo> lstAgrupacioInfo = new List<CLS_AgrupacionesInfo>();
                        lstAgrupacioInfo.Add(m_SelectedAgrupation);
                        o.AgrupacionInfo = lstAgrupacioInfo;
                        o.ShowDialog();
                    }
                    else
                    {
                        throw new Exception("Solo puede adjuntarles formato a las clasificaciones de 3er nivel");
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        /// <summary>
        /// bEnableEvents ignores repeated clicks while the report dialog is open; the finally block
        /// restores the cursor and the flag even when the dialog throws.
        /// </summary>
        private void ReportesbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    if (m_SelectedAgrupation != null)
                    {
                        xANC320010 f = new xANC320010();
                        f.AgrupacionId = m_SelectedAgrupation.Id;
                        f.GroupName = m_SelectedAgrupation.Nombre;
                        f._ProgramName = "AuditaNET";
                        // Passing this makes the form the dialog's owner, unlike the other dialogs
                        // here, which are shown without one.
                        f.ShowDialog(this);
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("ProcessBarButtonItem_ItemClick: {0}", ex.Message));
                }
                finally
                {
                    SetProgramMessage("");
                    this.Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }
        }
        /// <summary>
        /// A new business object is created on each call; assigning the fresh list rebinds the
        /// whole tree, then column widths are fitted and every node is expanded, so any collapse
        /// state is lost.
        /// </summary>
        private void LoadAgrupaciones()
        {
            CLS_AgrupacionesSAT_BAL oAgrupacionesBAL = new CLS_AgrupacionesSAT_BAL();
            List<CLS_AgrupacionesInfo> oAgrupacionesInfo = new List<CLS_AgrupacionesInfo>();
            oAgrupacionesInfo = oAgrupacionesBAL.GetEntityObjects();
            TreeList1.DataSource = oAgrupacionesInfo;
            TreeList1.BestFitColumns();
            TreeList1.ExpandAll();
        }
    }
}
