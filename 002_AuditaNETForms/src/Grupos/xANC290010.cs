/*
 * Lets the user pick a year and month and loads the groups of comprobantes for that period into a
 * grid. The data comes from CurrentSettings.GruposBAL.GetGruposInfoBySatellite. The grid groups
 * its rows by Origen, TipoComprobante and Nombre. The first search that returns a non-null data
 * source creates one check-mark selection over GridView1. Every ribbon action that works on rows
 * reads its DataRowView items: renaming a group, excluding comprobantes from their group, and
 * showing a comprobante's XML, PDF or report format. CurrentSatellite and CurrentSettings must be
 * set before the form loads, and a search must run before any row action can find a selection.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;

namespace AuditaNET.Forms.Grupos
{
    public partial class xANC290010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Compared against AuditaNET and Guardata and cast to int for the group query. It also
        /// picks the QR satellite id used when showing the report format.
        /// </summary>
        public xANC110012.SatelliteType CurrentSatellite { get; set; }
        /// <summary>
        /// Supplies every data object this form uses: GruposBAL, m_gMaestraBAL, ComprobanteBAL and
        /// the two report names. If it is unset, the search throws and the error is shown in a
        /// message box.
        /// </summary>
        public xANC110012.GeneralSettings CurrentSettings { get; set; }

        public xANC110010_MISATIX.SatelliteType CurrentSatellite_Misatix { get; set; }
        public xANC110010_MISATIX.GeneralSettings CurrentSettings_Misatix { get; set; }

        /// <summary>
        /// Stays null until a search returns a non-null data source, which is why every action
        /// checks it first. It is created only once, so later searches keep the same instance bound
        /// to GridView1.
        /// </summary>
        private GridCheckMarksSelection TempGridCheckMarkSelection;
        public xANC290010()
        {
            InitializeComponent();
        }

        private void VistaPreviaBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            GridControl1.ShowPrintPreview();
        }

        private void ExportarExcelBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1);
        }

        private void BusquedaGrupoBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (GridView1.IsFindPanelVisible)
            {
                GridView1.HideFindPanel();
            }
            else
            {
                GridView1.ShowFindPanel();
            }
        }

        /// <summary>
        /// Renames the group of the first checked row by opening the book editor for the
        /// "gGruposNombre" book, with that group id as the document number. After the dialog
        /// closes, it re-runs the period query with the current month and year so the new name
        /// appears in the grid.
        /// </summary>
        private void EditaNombreBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                {
                    // Only the first checked row is used. If several rows are checked, the others
                    // are ignored.
                    int m_IdGrupos = Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0))["idGrupo"]);
                    CLS_Book DAL = new CLS_Book();
                    CLS_BookInfo CURRENTENTITY = DAL.GetBook("gGruposNombre");
                    //mostrar el xEb110014
                    using (xEBC110014 xeb110014 = new xEBC110014())
                    {
                        xeb110014.BookId = CURRENTENTITY.Id;
                        xeb110014.DocumentNumber = m_IdGrupos;
                        // Limits the editor to this one document and disables its delete button,
                        // so the group record can be renamed here but not removed.
                        xeb110014.OnlyOneDocument = true;
                        xeb110014.DeleteDocumentBarButtonItem.Enabled = false;
                        xeb110014.ShowDialog(this);
                    }
                    // Repeats the search query directly instead of calling
                    // SearchSimpleButton_Click. The existing selection object is kept, and no
                    // empty-result message is shown.
                    GridControl1.DataSource = CurrentSettings.GruposBAL.GetGruposInfoBySatellite(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), (int)CurrentSatellite);
                    GridView1.ExpandAllGroups();
                }
                else
                {
                    MessageBox.Show("Debe seleccionar un Grupo para poder editar su nombre.", "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("EditarNombreGrupoBarButtonItem_ItemClick: " + ex.Message,"", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Removes each checked comprobante from its group by calling Delete with the row's
        /// gMaestraID and idGrupo pair. If a delete throws partway through, the loop stops and the
        /// rows already processed stay excluded.
        /// </summary>
        private void ExluirBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount>0)
                {
                    for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                    {
                        DataRowView drv = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                        int gMaestraID = Convert.ToInt32(drv["gMaestraID"]);
                        int idGrupo=Convert.ToInt32(drv["idGrupo"]);
                        this.CurrentSettings.GruposBAL.Delete(gMaestraID,idGrupo);
                    }
                    MessageBox.Show("Los comprobantes seleccionados han sido excluidos del grupo correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                else
                {
                    MessageBox.Show("Ninguna factura seleccionada","Aviso",MessageBoxButtons.OK,MessageBoxIcon.Asterisk);
                }
                
            }

            catch (Exception ex)
            {

                MessageBox.Show("QuitarBarButtonItem_ItemClick: " + ex.Message);

            }
            finally
            {
                // Runs in every case, including when nothing was checked or a delete failed, so
                // the grid always reloads from the store after this action.
                SearchSimpleButton.PerformClick();
            }

            
        }

        /// <summary>
        /// Sets up the title, the PDF button and the default period before the first search.
        /// </summary>
        private void xANC290010_Load(object sender, EventArgs e)
        {
            try
            {
                // For the AuditaNET satellite, it appends " SAT" to the title and makes the PDF
                // button visible.
                if (CurrentSatellite == xANC110012.SatelliteType.AuditaNET)
                {
                    Text = string.Format("{0} {1}", Text, "SAT");
                    VerPDFBarButtonItem.Visibility = BarItemVisibility.Always;
                }

                FormNameBarStaticItem.Caption = Name;
                AnioSpinEdit.EditValue = DateTime.Today.Year;
                // Month indexes are zero-based in the same order as the twelve designer items. For
                // example, March (month 3) selects index 2, which is "Marzo".
                MonthComboBoxEdit.SelectedIndex = DateTime.Today.Month - 1;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Loads the groups for the chosen period. A validation failure is raised as an exception
        /// so the shared catch shows its text as the message.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if(string.IsNullOrEmpty(AnioSpinEdit.EditValue.ToString()))
                {
                    AnioSpinEdit.Focus();
                    throw new Exception("Debe establecer un año");
                }
                if(string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                {
                    MonthComboBoxEdit.Focus();
                    throw new Exception("Debe estblecer un mes");
                }
                // The month is passed as its combo text, for example "Marzo", not as a number. The
                // satellite is passed as its integer enum value.
                GridControl1.DataSource = CurrentSettings.GruposBAL.GetGruposInfoBySatellite(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), (int)CurrentSatellite);

                // Expands every group at once, so the three grouping levels (Origen,
                // TipoComprobante, Nombre) show their rows without extra clicks.
                GridView1.ExpandAllGroups();

                // Only a null result counts as an empty period. An empty result set still passes
                // and creates the selection.
                if (GridControl1.DataSource == null)
                {
                    MessageBox.Show("No hay Grupos almacenados en este periodo.", "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return;
                }

                if (TempGridCheckMarkSelection == null)
                {
                    TempGridCheckMarkSelection = new GridCheckMarksSelection(GridView1);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
        
        
        /// <summary>
        /// Shows the stored XML of the first checked row's comprobante. If nothing is checked, the
        /// method does nothing and shows no message.
        /// </summary>
        private void VerXMLBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                {
                    DataRowView dr = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);
                    int m_IdGrupos = Convert.ToInt32(dr["idGrupo"]);
                    int m_gMaestraId = Convert.ToInt32(dr["gMaestraId"]);
                    //mostrar la forma del xml
                    using (xANV100010 xAnv100010 = new xANV100010())
                    {
                        CLS_gMaestraInfo _CurrentgMaestra = new CLS_gMaestraInfo();
                        // Only the XML text is fetched, and the viewer receives a new info object
                        // that carries just that text.
                        _CurrentgMaestra.XML = CurrentSettings.m_gMaestraBAL.GetXML(m_gMaestraId);
                        // A whitespace-only XML counts as missing, because the trimmed text is
                        // compared with an empty string ignoring case.
                        if (string.IsNullOrEmpty(_CurrentgMaestra.XML) || string.Compare(_CurrentgMaestra.XML.Trim(),string.Empty,true)==0)
                        {
                            throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verique el UUID seleccionado en el portal de contribuyente del SAT.");
                        }
                        xAnv100010.gMaestraInfo = _CurrentgMaestra;
                        xAnv100010.ShowDialog();
                    }                    
                }
                
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                #region Events Enabled
                // Runs on every exit path, restoring event handling and the default cursor even
                // when a message was shown.
                bEnableEvents = true;
                #endregion Events Enabled
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Shows the PDF attached to the first checked row's comprobante. It writes the attachment
        /// to a Temp folder and opens it with the file path as the process to start.
        /// </summary>
        private void VerPDFBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {                
                if (TempGridCheckMarkSelection == null)
                {
                    throw new Exception("Debe seleccionar un Comprobante para poder ver su PDF.");
                }
                if (TempGridCheckMarkSelection.SelectedCount <= 0)
                {
                    throw new Exception("Debe seleccionar un Comprobante para poder ver su PDF.");
                }

                DataRowView dr = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);
                int m_IdGrupos = Convert.ToInt32(dr["idGrupo"]);
                int m_gMaestraId = Convert.ToInt32(dr["gMaestraId"]);

                CLS_gMaestraInfo _CurrentgMaestra = CurrentSettings.m_gMaestraBAL.GetEntityObjects(m_gMaestraId);
                if (_CurrentgMaestra != null)
                {
                    // An IdPDF of zero or less means no attachment, and this is reported as an
                    // error message.
                    if (_CurrentgMaestra.IdPDF <= 0)
                    {
                        throw new Exception("No tiene un pdf adjunto");
                    }

                    CLS_FileAttachInfo _CurrentPDF = new CLS_FileAttachInfo();
                    // The first assignment is replaced immediately. Only the attachment returned
                    // here is used, and it must have an Id above zero to be written out.
                    _CurrentPDF = new CLS_FileAttach().GetFileAttach(_CurrentgMaestra.IdPDF,true);
                    if (_CurrentPDF != null)
                    {
                        if (_CurrentPDF.Id > 0)
                        {
                            // The Temp folder sits under the process's current working directory
                            // and is created when missing. The file keeps its stored name there.
                            string _PathTemp = Path.Combine(Environment.CurrentDirectory, "Temp");
                            if (!Directory.Exists(_PathTemp)) { Directory.CreateDirectory(_PathTemp); }
                            string _NewImagePath = string.Empty;
                            _NewImagePath = Path.Combine(_PathTemp, _CurrentPDF.FileName);

                            //Grabo el archivo
                            LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(_NewImagePath, _CurrentPDF.FileData);

                            //Abro el archivo
                            using (Process process = new Process())
                            {
                            process.StartInfo.FileName = _NewImagePath;
                            // Blocks the form until the viewer process exits, so the temporary
                            // file can be deleted afterwards; a viewer already running gives no
                            // process to wait for, and the file is left to it. A failed delete is
                            // ignored, for example when the viewer still holds the file.
                            if (process.Start())
                            {
                                process.WaitForExit();
                                //Borro el archivo temporal
                                try { File.Delete(_NewImagePath); }
                                catch { }
                            }
                            }
                        }
                    }                    
                }
                
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                #region Events Enabled
                bEnableEvents = true;
                #endregion Events Enabled
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Runs a report for all checked comprobantes. The report name is chosen from the first
        /// checked row: "Recibos de Nómina" in Origen selects ReportNamegRecibos, and any other
        /// value selects ReportNamegComprobante.
        /// </summary>
        private void VerFormatoBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (TempGridCheckMarkSelection == null)
                {
                    throw new Exception("Debe seleccionar un Comprobante para poder ver su Formato.");
                }
                if (TempGridCheckMarkSelection.SelectedCount <= 0)
                {
                    throw new Exception("Debe seleccionar un Comprobante para poder ver su Formato.");
                }


                CLS_FileAttach _CurrentFileBAL = new CLS_FileAttach();
                CLS_FileAttachInfo _CurrentFile = new CLS_FileAttachInfo();
                CLS_ReportBAL _CURRENTREPORTBAL = new CLS_ReportBAL();
                CLS_ReportInfo _CurrentReport = new CLS_ReportInfo();
                System.Collections.ArrayList _Params = new System.Collections.ArrayList();
                string _gCondicionGeneral = string.Empty;
                DataRowView drv = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);
                int m_IdGrupos = Convert.ToInt32(drv["idGrupo"]);
                int m_gMaestraId = Convert.ToInt32(drv["gMaestraId"]);

                // Only the Guardata satellite looks up a "GuardataRPT" attachment, keyed by the
                // first row's group id. For other satellites, _CurrentFile stays the freshly
                // constructed object.
                if (CurrentSatellite == xANC110012.SatelliteType.Guardata)
                {
                    _CurrentFile = _CurrentFileBAL.GetFileAttach("GuardataRPT", m_IdGrupos, false);    
                }
                CLS_gMaestraInfo _CurrentgMaestra = new CLS_gMaestraInfo();

                _CurrentgMaestra = CurrentSettings.m_gMaestraBAL.GetEntityObjects(m_gMaestraId);

                _CurrentReport
                    = _CURRENTREPORTBAL.GetReport(string.Compare(_CurrentgMaestra.Origen, "Recibos de Nómina") == 0
                                                      ? CurrentSettings.ReportNamegRecibos
                                                      : CurrentSettings.ReportNamegComprobante);
                //Construyo el parámetro
                for (int m_iXML = 0; m_iXML < this.TempGridCheckMarkSelection.SelectedCount; m_iXML++)
			    {
                    DataRowView dr = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(m_iXML);                    
                    int _gMaestraID = Convert.ToInt32(dr["gMaestraId"]);
                    if(string.IsNullOrEmpty(_gCondicionGeneral))
                    {                        
                        _gCondicionGeneral = _gMaestraID.ToString();                        
                    }
                    else
                    {                        
                        _gCondicionGeneral += string.Format(",{0}", _gMaestraID.ToString());
                    }
			    }
                //Agrego el parámetro
                _Params.Add(_gCondicionGeneral);
                CLS_Report _CURRENTREPORT = new CLS_Report();
                // A found attachment with a positive Id is passed to the report as its file. In
                // that case no QR code is built.
                if (_CurrentFile != null && _CurrentFile.Id > 0)
                {
                    _CURRENTREPORT.PerformReport(_CurrentReport.Id, _Params, 0, _CurrentFile.Id);
                }
                else
                {
                    // The same id is used both to insert and to delete the QR record, so both
                    // calls must use this value.
                    int SatelliteID = (this.CurrentSatellite == xANC110012.SatelliteType.AuditaNET) ? 99 : 98;
                    //Primero agrego el qr
                    CLS_QRCodeBAL QRCodeBAL = new CLS_QRCodeBAL();
                    // The QR is built only for the first checked row's comprobante, and only when
                    // its comprobante entity is found.
                    CLS_gComprobanteInfo _Currentgcomprobanteinfo = CurrentSettings.ComprobanteBAL.GetEntityObject(_CurrentgMaestra.ID);
                    if(_Currentgcomprobanteinfo!= null)
                    {
                        QRCodeBAL.BuildAndInsertQRCode(
                            SatelliteID,
                            _CurrentgMaestra.ID,
                            _CurrentgMaestra.Total,
                            _CurrentgMaestra.TipoDeCambio,
                            _CurrentgMaestra.VersionCFDI,
                            _Currentgcomprobanteinfo.SelloCFD,
                            _CurrentgMaestra.RFCEmisor,
                            _CurrentgMaestra.RFCReceptor,
                            _CurrentgMaestra.uuid,2
                            );
                    }
                    
                    //Sólo la llamada a report
                    CLS_Report _CURRENTd = new CLS_Report();
                    _CURRENTd.connectionString = CONFIG.SystemConnectionString;
                    // The finally block deletes the QR even if the report fails. The exception
                    // then reaches the outer catch and is shown as a message.
                    try
                    {
                        _CURRENTREPORT.PerformReport(_CurrentReport.Id, _Params, 0);
                    }
                    finally
                    {
                        //Borro el QR
                        QRCodeBAL.DeleteQRCode(SatelliteID, _CurrentgMaestra.ID);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                #region Events Enabled
                bEnableEvents = true;
                #endregion Events Enabled
                Cursor = Cursors.Default;
            }

        }
    }
}
