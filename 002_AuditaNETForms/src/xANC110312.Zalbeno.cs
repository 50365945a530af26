using System;
using System.Windows.Forms;
using DevExpress.Utils.Extensions;
using DevExpress.XtraGrid.Columns;

namespace AuditaNET.Forms
{
    public partial class xANC110312: LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {

        //Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void DescargarACBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if ((TempGridCheckMarkSelection != null) && (TempGridCheckMarkSelection.SelectedCount > 0))
                    {
                        string carpeta = "";
                        string mensajeError = "";
                        FolderBrowserDialog objFolder = new FolderBrowserDialog();
                        objFolder.ShowDialog();
                        carpeta = objFolder.SelectedPath;
                        if (!string.IsNullOrEmpty(carpeta))
                        {
                            for (int i = 0, loopTo = TempGridCheckMarkSelection.SelectedCount - 1; i <= loopTo; i++)
                            {
                                var objGuardataInfo = GetSelectedRecord(i);
                                if (objGuardataInfo != null)
                                {
                                    try
                                    {
                                        objGuardataInfo.AcuseCancelado = CurrentSettings.m_gMaestraBAL.GetAcuseCancelado(objGuardataInfo.ID);
                                        string contenidoXML = objGuardataInfo.AcuseCancelado.Trim();
                                        if (!string.IsNullOrEmpty(contenidoXML))
                                        {
                                            contenidoXML = System.Text.RegularExpressions.Regex.Replace(contenidoXML, @">\s+<", "><", System.Text.RegularExpressions.RegexOptions.None);
                                            using (var theFile = new System.IO.StreamWriter(System.IO.Path.Combine(carpeta, string.Format("{0}.xml", CurrentSettings.m_gMaestraBAL.GetMaestraOutputFileName(objGuardataInfo, CurrentSettings.OutputNameFormat)))))
                                            {
                                                theFile.Write(contenidoXML);
                                            }
                                            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", objGuardataInfo.Serie, objGuardataInfo.Folio), "", 0, "Descarga OK", objGuardataInfo.Origen, "");
                                        }
                                        else
                                        {
                                            mensajeError = string.Format("La factura con UUID [{0}] no contiene Acuse de Cancelación.{1}Verifique si el comprobante fue Importado de Facturak a Guardata", objGuardataInfo.uuid, Environment.NewLine);
                                            MessageBox.Show(mensajeError);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        throw new Exception(ex.Message);
                                    }
                                }
                            }
                            if (string.IsNullOrEmpty(mensajeError))
                            {
                                MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    TempGridCheckMarkSelection?.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        private void ExpandbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ImportGrid1View.ExpandAllGroups();
        }

        private void ColapsebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ImportGrid1View.CollapseAllGroups();
        }

        private void FilterbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ImportGrid1View.OptionsView.ShowAutoFilterRow = !ImportGrid1View.OptionsView.ShowAutoFilterRow;
        }

        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (ImportGrid1View.IsFindPanelVisible)
            {
                ImportGrid1View.HideFindPanel();
            }
            else
            {
                ImportGrid1View.ShowFindPanel();
            }
        }

        private void ExportExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(this.ImportGrid2Control1);
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ImportGrid1View.ShowPrintPreview();
        }

        private void ImportGrid1View_CustomColumnDisplayText(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs e)
        {
            var nfi = (System.Globalization.NumberFormatInfo)System.Globalization.CultureInfo.CreateSpecificCulture("en-US").NumberFormat.Clone();
            nfi.CurrencyNegativePattern = 14;
            string montoPorMostrar = string.Format(nfi, "{0:c2}", e.Value);
            if (((e.Column.FieldName == "Total") || (e.Column.FieldName == "Subtotal")) || (e.Column.FieldName == "Iva") || (e.Column.FieldName == "Descuento"))
            {
                e.DisplayText = montoPorMostrar;
            }
        }

        private void ImportGrid1View_CustomUnboundColumnData(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs e)
        {
            if (columnasNuevas.Contains(e.Column.FieldName) && e.IsGetData)
            {
                var objInfo = (LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo)e.Row;
                if ((objInfo != null) && (dtFacturasImpuestos != null) && (dtFacturasImpuestos.Rows.Count > 0))
                {
                    var resultados = dtFacturasImpuestos.Select(string.Format("ID={0} AND IMP='{1}'", objInfo.ID, e.Column.FieldName.Trim()));
                    if (resultados.Length > 0)
                    {
                        double monto = (System.Convert.ToDouble(resultados[0]["IMPORTE"].ToString()));
                        e.Value = ToCurrency(monto, objInfo);
                    }
                }
            }
        }

        private void ImportGrid1View_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            if (e.RowHandle >= 0)
            {
                bool cancelado = System.Convert.ToBoolean(ImportGrid1View.GetRowCellValue(e.RowHandle, ImportGrid1View.Columns["CANCELADO"]));
                string razoSocial = System.Convert.ToString(ImportGrid1View.GetRowCellValue(e.RowHandle, ImportGrid1View.Columns["RAZONSOCIALEMISOR"]));
                if (cancelado)
                {
                    e.Appearance.BackColor = System.Drawing.Color.Salmon;
                    e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
                }

                if ((razoSocial == "No se encontro el RFC") || (razoSocial == "No se encontro el UUID"))
                {
                    e.Appearance.BackColor = System.Drawing.Color.LightYellow;
                    e.Appearance.BackColor2 = System.Drawing.Color.Yellow;
                }
            }
        }

        private void ImportGrid1View_Layout(object sender, EventArgs e)
        {
            try
            {
                var objImportGrid1View = new LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_xtraGridControl();

                objImportGrid1View.SaveDevexpressLayout(GetNameLayout(OrigenSeleccionado), ImportGrid1View);
            }
            catch
            { }
        }

        private void ExportarZalbenobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
        }

        private string BuscaConexionZalbeno(int IDproy)
        {
            try
            {
                var objSocket_BAL = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                var objSocket_BAL2 = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();

                // Comprueba servicio activo
                objSocket_BAL2.LicenseServiceActive();
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo Registro_Info = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                Registro_Info = objSocket_BAL2.GetProject(IDproy);
                if (Registro_Info != null)
                {
                    var m_Config99_BAL = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99();

                    return objSocket_BAL.GetConnectionStringsObject(Registro_Info).SystemConnectionString;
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

        private string BuscaBaseDatosZalbeno(int IDproy)
        {
            try
            {
                var objSocket_BAL = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                var objSocket_BAL2 = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();

                // Comprueba servicio activo
                objSocket_BAL2.LicenseServiceActive();
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo Registro_Info = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                Registro_Info = objSocket_BAL2.GetProject(IDproy);
                if (Registro_Info != null)
                {
                    var m_Config99_BAL = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99();

                    return objSocket_BAL.GetConnectionStringsObject(Registro_Info).DbSystem;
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

        private bool VerificaConexionZalbeno(string StringConexionZalbeno)
        {
            var objOpeartion_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ExportarZalbeno_BAL();
            return objOpeartion_BAL.VerificaConexionZalbeno(StringConexionZalbeno);
        }

        private bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno)
        {
            var objOpeartion_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ExportarZalbeno_BAL();
            return objOpeartion_BAL.CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
        }

        private void BusquedaPorcomboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {
            habilitacontoles();
        }

        private void UsarRangoFechascheckBox_Click(object sender, EventArgs e)
        {
            habilitacontoles();
        }

        private void btnLimpiar_Click(object sender, EventArgs e)
        {
            this.textBoxListaEFC.Text = string.Empty;
        }

        private void ImportGrid1View_CustomSummaryCalculate(object sender, DevExpress.Data.CustomSummaryEventArgs e)
        {
        }

        private void ImportGrid2Control1_Click(object sender, EventArgs e)
        {
        }

        private void TrabajadoresZalbenobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
        }

        private void ClientPanel_Paint(object sender, PaintEventArgs e)
        {
        }
    }
}
