/*
 * Grid row styling, grid layout saving and two export commands for this ribbon form. Both export
 * handlers look up the project named by CurrentSettings_MISATIX.IdZalbeno through the license
 * service to get a connection string. They then check that the connection works and that the
 * target database is empty. Only after both checks pass do they run index step "C", their export
 * steps and index step "B", in that order. The fields ExisteConexion and BaseVacia are overwritten
 * on every run. A failed check shows an error box and stops the command, and only the workers
 * command makes ExportarZalbenobarButtonItem visible and enabled.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using DevExpress.XtraBars;
using DevExpress.XtraBars.Docking;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Layout;
using DevExpress.XtraPrinting;
using DevExpress.Utils;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;

using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;

namespace AuditaNET.Forms
{
    public partial class xANC110010_MISATIX : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        private void ImportGrid1View_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            // Data rows have non-negative handles, so group and other special rows with negative
            // handles keep their default appearance.
            if (e.RowHandle >= 0)
            {
                // Convert.ToBoolean turns the Cancelado cell into a flag, and a null cell counts
                // as false, so only rows marked cancelled get the highlight.
                if (Convert.ToBoolean(ImportGrid1View.GetRowCellValue(e.RowHandle, ImportGrid1View.Columns["Cancelado"])))
                {
                    e.Appearance.BackColor = System.Drawing.Color.Salmon;
                    // BackColor2 is the second colour of the appearance's gradient, running from
                    // salmon to seashell.
                    e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
                }
            }
        }

        /// <summary>
        /// Runs on every layout change of the grid view and stores the current layout under the
        /// name GetNameLayout builds from OrigenSeleccionado.
        /// </summary>
        private void ImportGrid1View_Layout(object sender, EventArgs e)
        {
            try
            {
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_xtraGridControl cgrid = new LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_xtraGridControl();

                cgrid.SaveDevexpressLayout(this.GetNameLayout(this.OrigenSeleccionado), ImportGrid1View);
            }
            catch
            {
            }
        }

        private void ExportarZalbenobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            System.String MinetraZalbeno = "";
            // An empty result means GetProject found no project for this id, which leads to the
            // last error message below.
            MinetraZalbeno = BuscaConexionZalbeno(Convert.ToInt32(this.CurrentSettings_MISATIX.IdZalbeno));
            if (!string.IsNullOrEmpty(MinetraZalbeno))
            {
                // The result is kept in the field ExisteConexion, which the workers command also
                // writes.
                ExisteConexion = VerificaConexionZalbeno(MinetraZalbeno);
                if (ExisteConexion == true)
                {
                    // The emptiness check runs only on a connection that has already been
                    // verified, so the two error messages tell a connection failure apart from a
                    // non-empty database.
                    BaseVacia = CompruebaBaseVaciaZalbeno(MinetraZalbeno);
                    if (BaseVacia == true)
                    {
                        String DbZalbeno;
                        // The database name comes from a second license-service lookup of the same
                        // project id, which reads DbSystem instead of SystemConnectionString.
                        DbZalbeno = BuscaBaseDatosZalbeno(Convert.ToInt32(this.CurrentSettings_MISATIX.IdZalbeno));
                        // Index step "C" runs before the data export and step "B" after it, the
                        // same bracketing used in TrabajadoresZalbenobarButtonItem_ItemClick.
                        ProcesoCreaIndices(MinetraZalbeno, "C");
                        ProcesoExportarZalbeno(MinetraZalbeno, DbZalbeno);
                        ProcesoCreaIndices(MinetraZalbeno, "B");
                    }
                    else
                    {
                        MessageBox.Show("Error la Base de Datos Zalbeno no Esta Vacia o no es la Base para Exportar XML.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                else
                {
                    MessageBox.Show("Error en Conexion a Base de Datos Zalbeno.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                MessageBox.Show("No fue Posible Obtener la Información del Proyecto Zalbeno.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void ProcesoCreaIndices(String StringConexionZalbeno, string Operacion)
        {

        }

        private void ProcesoExportarZalbeno(String StringConexionZalbeno, String BaseDatosZalbeno)
        {

        }

        /// <summary>
        /// Creates a license-service proxy, activates it, fetches the project by id and returns
        /// SystemConnectionString from the project's connection-strings object, or an empty string
        /// when no project is returned.
        /// </summary>
        private string BuscaConexionZalbeno(int IDproy)
        {
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project cProy = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy License;
                License = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();
                // LicenseServiceActive is called before GetProject on the same proxy instance.
                License.LicenseServiceActive();
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo prj = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                prj = License.GetProject(IDproy);
                if (prj != null)
                {
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 _Config = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99();
                    return cProy.GetConnectionStringsObject(prj).SystemConnectionString;
                }
                else
                {
                    return "";
                }
            }
            catch (Exception ex)
            {
                // Any failure reaches the calling click handler as a plain Exception carrying the
                // original message, and the handlers do not catch it.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Same lookup as BuscaConexionZalbeno, but returns the project's DbSystem value; an empty
        /// string means no project was found.
        /// </summary>
        private string BuscaBaseDatosZalbeno(int IDproy)
        {
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project cProy = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy License;
                License = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();
                License.LicenseServiceActive();
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo prj = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                prj = License.GetProject(IDproy);
                if (prj != null)
                {
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 _Config = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99();
                    // Both lookups build the connection-strings object from the same project
                    // instance, and only the property read differs.
                    return cProy.GetConnectionStringsObject(prj).DbSystem;
                }
                else
                {
                    return "";
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Delegates to a new CLS_ExportarZalbeno_BAL instance on every call, so no state is kept
        /// between checks.
        /// </summary>
        private bool VerificaConexionZalbeno(String StringConexionZalbeno)
        {
            CLS_ExportarZalbeno_BAL oProcesaZalbeno = new CLS_ExportarZalbeno_BAL();
            return oProcesaZalbeno.VerificaConexionZalbeno(StringConexionZalbeno);
        }

        private bool CompruebaBaseVaciaZalbeno(String StringConexionZalbeno)
        {
            CLS_ExportarZalbeno_BAL oProcesaZalbeno = new CLS_ExportarZalbeno_BAL();
            // The result decides whether any export step runs, because both click handlers proceed
            // only when it is true.
            return oProcesaZalbeno.CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
        }

        /// <summary>
        /// Follows the same lookup and check sequence as the export handler but runs the catalogue
        /// and worker steps, and it needs no database name.
        /// </summary>
        private void TrabajadoresZalbenobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            System.String MinetraZalbeno = "";
            MinetraZalbeno = BuscaConexionZalbeno(Convert.ToInt32(this.CurrentSettings_MISATIX.IdZalbeno));
            if (!string.IsNullOrEmpty(MinetraZalbeno))
            {
                ExisteConexion = VerificaConexionZalbeno(MinetraZalbeno);
                if (ExisteConexion == true)
                {
                    BaseVacia = CompruebaBaseVaciaZalbeno(MinetraZalbeno);
                    if (BaseVacia == true)
                    {
                        ProcesoCreaIndices(MinetraZalbeno, "C");
                        // Catalogues are exported before workers, and both run between index steps
                        // "C" and "B".
                        ProcesoExportarCatalogos(MinetraZalbeno);
                        ProcesoExportarTrabajadores(MinetraZalbeno);
                        ProcesoCreaIndices(MinetraZalbeno, "B");
                        // The export command is made visible and enabled only on this success
                        // path, after all four steps have returned without throwing.
                        this.ExportarZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                        this.ExportarZalbenobarButtonItem.Enabled = true;
                    }
                    else
                    {
                        MessageBox.Show("Error la Base de Datos Zalbeno no Esta Vacia o no es la Base para Exportar XML.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                else
                {
                    MessageBox.Show("Error en Conexion a Base de Datos Zalbeno.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                MessageBox.Show("No fue Posible Obtener la Información del Proyecto Zalbeno.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void ProcesoExportarTrabajadores(String StringConexionZalbeno)
        {
        }

        private void ProcesoExportarCatalogos(String StringConexionZalbeno)
        {

        }
             #region dispose

        /// <summary>
        /// Disposes the designer components container only when called with disposing true and the
        /// container exists, then always passes the call to the base form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion


    }
}
