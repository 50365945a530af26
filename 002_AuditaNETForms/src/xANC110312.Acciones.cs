/*
 * Ribbon commands of the xANC110312 form that act on the rows ticked in the grid's check-mark
 * selection. They move records to another ejercicio, cancel them, check their status with the SAT,
 * unmark pólizas and build groups, and they open XML, acuse, report and group dialogs. Most
 * handlers share one pattern: bEnableEvents is lowered on entry so a second click is ignored, and
 * a finally block raises it again. Ticked rows are usually read with GetSelectedRecord by
 * selection index, and changes are saved through CurrentSettings.m_gMaestraBAL. Several handlers
 * refresh the grid by clicking the search button, and every handler shows its own errors in a
 * message box.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using System.IO;
using System.Text.RegularExpressions;
using System.Xml;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using DevExpress.XtraGrid.Localization;
using AuditaNET.Classes;
using System.Collections.Generic;
using System.Data.Sql;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using AuditaNET.Forms.Clasificaciones;
using AuditaNET.Forms.Grupos;

namespace AuditaNET.Forms
{
    public partial class xANC110312 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Moves the ticked records to another ejercicio. The records are handed to the xANC150010
        /// dialog together with the BAL and satellite type, so the actual move happens inside that
        /// dialog.
        /// </summary>
        private void CambiarañoBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                // Lowering the flag makes this handler, and any other handler guarded by
                // bEnableEvents, ignore clicks until the finally block raises it again.
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    // With no selection object or nothing ticked, the early return still passes
                    // through finally, which restores the flag and the cursor.
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {

                        if (System.Windows.Forms.MessageBox.Show("Confirma que desea mover los registros seleccionados a otro ejercicio?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == System.Windows.Forms.DialogResult.Yes)
                        {
                            // Each ticked row of the DataTable is loaded by its ID; a row with
                            // none adds a null entry, so the dialog has to cope with nulls.
                            List<CLS_gMaestraInfo> gMaestraInfoList = new List<CLS_gMaestraInfo>();
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                gMaestraInfoList.Add(GetSelectedRecord(i));
                            }
                            // The list holds one entry per ticked row, nulls included, so it is
                            // non-empty whenever the selection check above passed.
                            if (gMaestraInfoList.Count > 0)
                            {
                                using (xANC150010 form = new xANC150010())
                                {
                                    form.gMaestraInfoList = gMaestraInfoList;
                                    form.gMaestraBal = CurrentSettings.m_gMaestraBAL;
                                    form.CurrentSatellite = CurrentSatellite;
                                    form.ShowDialog();
                                }

                                // The grid is reloaded once the dialog closes, whatever result the
                                // dialog returned.
                                this.reloadData();
                            }
                        }
                    }
                    else { return; }
                }
                catch (Exception ex)
                {
                    // Any failure, including one thrown inside the dialog, is shown with its stack
                    // trace, and the finally block still runs.
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Toggles the preview section that the DevExpress grid view draws under each row of
        /// ImportGrid1View. Each click flips ShowPreview to its opposite value.
        /// </summary>
        private void ShowInfobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (ImportGrid1View.OptionsView.ShowPreview)
            {
                ImportGrid1View.OptionsView.ShowPreview = false;
            }
            else
            {
                ImportGrid1View.OptionsView.ShowPreview = true;
            }
        }

        /// <summary>
        /// Marks each ticked record as cancelled, saves it through CancelOnSatellite and logs every
        /// successful save to the bitácora. The grid is then refreshed through the search button.
        /// </summary>
        private void CancelarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    // The command is refused when the whole grid is selected (IsSelectedAll), and
                    // then returns without any message, just as it does for an empty selection.
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && !TempGridCheckMarkSelection.IsSelectedAll)
                    {

                        if (System.Windows.Forms.MessageBox.Show("Confirma que desea cancelar los documentos seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == System.Windows.Forms.DialogResult.Yes)
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                // Rows whose ID has no record are skipped without a message.
                                CLS_gMaestraInfo gMaestraInfo = GetSelectedRecord(i);
                                if (gMaestraInfo != null)
                                {
                                    // All three fields are set before the save, so
                                    // CancelOnSatellite receives the cancelled state, the
                                    // "Cancelado" text and the time of the change together.
                                    gMaestraInfo.Cancelado = true;
                                    gMaestraInfo.Informacion = "Cancelado";
                                    gMaestraInfo.FechaCambioEstatus = System.DateTime.Now;
                                    // The bitácora entry is written only when the save returns
                                    // true, so a failed save leaves no log line and no message.
                                    if (CurrentSettings.m_gMaestraBAL.CancelOnSatellite(gMaestraInfo, CurrentSettings.FieldsMaestra))
                                    {
                                        if (CurrentSatellite == xANC110012.SatelliteType.AuditaNET)
                                        {
                                            // The file name is Serie followed by Folio: Serie "A"
                                            // and Folio "15" give "A15.xml". Both satellite
                                            // branches push the same entry.
                                            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_BitacoraBAL.PushBitacora("Canceladas", string.Format("{0}{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, "Cancelada OK", gMaestraInfo.Origen, "");
                                        }
                                        else
                                        {
                                            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_BitacoraBAL.PushBitacora("Canceladas", string.Format("{0}{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, "Cancelada OK", gMaestraInfo.Origen, "");
                                        }
                                    }
                                }

                            }
                            // The flag is raised only for the programmatic click, so a handler
                            // guarded by bEnableEvents can run, and it is lowered again before
                            // finally restores it.
                            bEnableEvents = true;
                            this.SearchSimpleButton.PerformClick();
                            bEnableEvents = false;
                        }
                    }
                    else { return; }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Flips m_IsCancelledVisible and the button caption, then shows the wait form with a
        /// description. The finally block closes that wait form straight away, and no search is run
        /// afterwards.
        /// </summary>
        private void ShowCancelledbarButtonItem_ItemClick_OLD(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (m_IsCancelledVisible)
                {
                    m_IsCancelledVisible = false;
                    ShowCancelledbarButtonItem.Caption = "Mostrar canceladas";
                }
                else
                {
                    m_IsCancelledVisible = true;
                    ShowCancelledbarButtonItem.Caption = "Ocultar canceladas";
                }
                this.Cursor = Cursors.WaitCursor;
                if (!splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.ShowWaitForm();
                }
                splashScreenManager1.SetWaitFormDescription("Obteniendo el resumen mensual...");

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                if (splashScreenManager1.IsSplashFormVisible) splashScreenManager1.CloseWaitForm();
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Flips whether cancelled records are shown and re-runs the search so the grid reflects
        /// the new setting.
        /// </summary>
        private void ShowCancelledbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    m_IsCancelledVisible = !m_IsCancelledVisible;
                    // When the flag becomes true the caption reads "Ocultar canceladas"; when it
                    // becomes false it reads "Mostrar canceladas".
                    ShowCancelledbarButtonItem.Caption = (m_IsCancelledVisible ? "Ocultar" : "Mostrar") + " canceladas";
                    // The guard is raised before calling SearchSimpleButton_Click directly, so
                    // that handler is not turned away by the flag this method lowered.
                    bEnableEvents = true;

                    SearchSimpleButton_Click(sender, e);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    // This closes any wait form the search may have left open, including when the
                    // search threw an exception.
                    if (splashScreenManager1.IsSplashFormVisible != false)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Runs for each relation that DataSet.ReadXml adds while inferring nested tables. It
        /// appends the running DataSetCounter to the child table's name and to the relation's name,
        /// so each inferred relation and child table gets a distinct suffix. For example, with the
        /// counter at 0 a child table Concepto becomes Concepto0, and the next relation added gets
        /// suffix 1.
        /// </summary>
        private void Relations_CollectionChanged(object sender, System.EventArgs e)
        {
            DataRelation rel = (DataRelation)((System.ComponentModel.CollectionChangeEventArgs)e).Element;
            rel.ChildTable.TableName += DataSetCounter.ToString();
            rel.RelationName += DataSetCounter.ToString();
            DataSetCounter++;
        }

        /// <summary>
        /// Checks each ticked comprobante against the SAT and brings the local Cancelado state into
        /// line with the SAT answer. It ends with a summary message and a new search. Unlike most
        /// handlers here, it does not check bEnableEvents on entry.
        /// </summary>
        private void ValidarVsSATBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // The counters are I_cancelado_sat for SAT answers of CANCELADO, I_cancelado_sis
                // for records already cancelled locally before the check, and I_sin_encontrar_sat
                // for any other SAT answer.
                int I_cancelado_sat = 0;
                int I_cancelado_sis = 0;
                int I_sin_encontrar_sat = 0;
                // An empty selection throws, so the catch shows the message and the finally block
                // still clears the selection and repeats the search.
                if (TempGridCheckMarkSelection.SelectedCount == 0)
                    throw new Exception(string.Format("No se ha seleccionado ningún comprobante para validar."));

                CLS_ComprobanteBAL comprobanteBAL = new CLS_ComprobanteBAL();

                for (int I = 0; I < TempGridCheckMarkSelection.SelectedCount; I++)
                {
                    if (!splashScreenManager1.IsSplashFormVisible) splashScreenManager1.ShowWaitForm();
                    splashScreenManager1.SetWaitFormDescription(string.Format("Validando {0} de {1}", (I + 1).ToString(), TempGridCheckMarkSelection.SelectedCount.ToString()));
                    // DoEvents lets the wait form repaint its progress text, for example
                    // "Validando 3 de 10", during this long loop on the UI thread.
                    System.Windows.Forms.Application.DoEvents();

                    CLS_gMaestraInfo info = GetSelectedRecord(I);
                    if (info != null)
                    {
                        if (info.Cancelado)
                            I_cancelado_sis += 1;
                        // The XML is fetched by ID. A record whose XML is null or empty is skipped
                        // entirely: it is not sent to the SAT and is not counted as not found.
                        info.XML = CurrentSettings.m_gMaestraBAL.GetXML(info.ID);
                        if (!string.IsNullOrEmpty(info.XML))
                        {
                            bool I_valid_sat = true;
                            XmlDocument xmlDoc = new XmlDocument();
                            xmlDoc.LoadXml(info.XML);

                            System.Data.DataSet ds = new DataSet();
                            System.Xml.XmlReader xmlR;
                            xmlR = new XmlNodeReader(xmlDoc);
                            // Verificar si el XML tiene addenda para no tomarla en cuenta.
                            CLS_IoXMLBAL xmlBAL = new CLS_IoXMLBAL();
                            XmlNode addendaNode = xmlBAL.GetAddendaNode(xmlDoc.InnerXml);
                            // The addenda node is removed from its parent in the loaded document,
                            // and the reader is rebuilt over that parent node, so the DataSet is
                            // read without the addenda.
                            if (addendaNode != null)
                            {
                                XmlNode srcParent = addendaNode.ParentNode;
                                XmlDocument srcDoc = srcParent.OwnerDocument;
                                srcParent.RemoveChild(addendaNode);
                                StringWriter sw = new StringWriter();
                                XmlTextWriter xw = new XmlTextWriter(sw);
                                srcDoc.WriteTo(xw);
                                xmlR = new XmlNodeReader(srcParent);
                            }

                            // The counter starts again at 0 for each document, and the handler is
                            // attached to this fresh DataSet, so suffixes restart at 0 for every
                            // comprobante.
                            DataSetCounter = 0;
                            ds.Relations.CollectionChanged += new System.ComponentModel.CollectionChangeEventHandler(Relations_CollectionChanged);

                            ds.ReadXml(xmlR);
                            // The total is taken from the "total" column of the first row of the
                            // first inferred table and parsed with the current culture. A missing
                            // column or an unparsable value throws, which ends the whole loop
                            // through the catch.
                            double total = Convert.ToDouble(ds.Tables[0].Rows[0]["total"].ToString());
                            string estatus = comprobanteBAL.EstatusAnteSAT(info.RFCEmisor, info.RFCReceptor, total, info.uuid);

                            // Any status other than VIGENTE or CANCELADO, an empty one included,
                            // counts as not found and changes nothing locally.
                            if (estatus != "VIGENTE" && estatus != "CANCELADO")
                            {
                                I_sin_encontrar_sat += 1;
                            }

                            if (estatus == "VIGENTE" || estatus == "CANCELADO")
                            {
                                I_valid_sat = estatus == "VIGENTE";
                                if (!I_valid_sat)
                                {
                                    I_cancelado_sat += 1;
                                }
                                // The record is saved only when the states differ. For example, a
                                // local Cancelado of false with a SAT answer of CANCELADO gives
                                // !I_valid_sat = true, so it becomes cancelled. A local cancelled
                                // record that the SAT reports as VIGENTE goes back to false with
                                // the text "Documento Válido".
                                if (info.Cancelado != !I_valid_sat)
                                {
                                    info.Cancelado = !I_valid_sat;
                                    info.Informacion = I_valid_sat ? "Documento Válido" : "Cancelado";
                                    if (CurrentSettings.m_gMaestraBAL.CancelOnSatellite(info, CurrentSettings.FieldsMaestra))
                                    {
                                        splashScreenManager1.SetWaitFormDescription(string.Format("Guardando Estatus de Factura {0} de {1}", (I + 1).ToString(), TempGridCheckMarkSelection.SelectedCount.ToString()));
                                        System.Windows.Forms.Application.DoEvents();
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // A ticked row with no record only changes the progress text and is left
                        // out of every counter.
                        splashScreenManager1.SetWaitFormDescription(string.Format("No se encontró Factura {0} de {1}", (I + 1).ToString(), TempGridCheckMarkSelection.SelectedCount.ToString()));
                        System.Windows.Forms.Application.DoEvents();
                    }

                }
                if (splashScreenManager1.IsSplashFormVisible) splashScreenManager1.CloseWaitForm();

                // The summary is built up one line at a time from the three counters, and it is
                // shown only after the wait form has closed.
                string alerta = string.Format("El proceso de validación ha finalizado, se encontraron: {0}", System.Environment.NewLine);
                alerta = string.Format("{0}{1} comprobantes cancelados en SAT.{2}", alerta, I_cancelado_sat, System.Environment.NewLine);
                alerta = string.Format("{0}{1} comprobantes cancelados en el Sistema.{2}", alerta, I_cancelado_sis, System.Environment.NewLine);
                alerta = string.Format("{0}{1} comprobantes NO encontrados en el SAT.{2}{2}", alerta, I_sin_encontrar_sat, System.Environment.NewLine);
                alerta = string.Format("{0}Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: {1}", alerta, System.Environment.NewLine);
                alerta = string.Format("{0}{1} comprobantes cancelados en SAT.{2}", alerta, I_cancelado_sat, System.Environment.NewLine);
                alerta = string.Format("{0}{1} comprobantes cancelados en el Sistema.{2}", alerta, I_cancelado_sat, System.Environment.NewLine);

                MessageBox.Show(alerta, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            catch (Exception ex)
            {
                // Unlike the other handlers, this one shows only the exception message, without
                // the stack trace.
                MessageBox.Show(ex.Message, "Informacion ", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                // The finally block always clears the ticks, resets the program message, raises
                // the guard and repeats the search, whether validation succeeded or failed.
                TempGridCheckMarkSelection.ClearSelection();
                SetProgramMessage(string.Empty);
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
                if (splashScreenManager1.IsSplashFormVisible) splashScreenManager1.CloseWaitForm();
                this.SearchbarButtonItem.PerformClick();

            }
        }

        /// <summary>
        /// Collects the IDs of the ticked records as strings and passes them all in a single
        /// DesmarcarPoliza call. Rows without a record are skipped, so the list may be empty.
        /// </summary>
        private void DesmarcarPolizaBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        List<string> lsIds = new List<string>();
                        for (int I = 0; I < TempGridCheckMarkSelection.SelectedCount; I++)
                        {
                            CLS_gMaestraInfo info = GetSelectedRecord(I);
                            if (info != null)
                            {
                                lsIds.Add(info.ID.ToString());
                            }
                        }
                        CurrentSettings.m_gMaestraBAL.DesmarcarPoliza(lsIds);
                        // The ticks are cleared only after DesmarcarPoliza returns, so on an
                        // exception they stay and the user can retry.
                        TempGridCheckMarkSelection.ClearSelection();
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("DesmarcarPolizaBarButtonItem_ItemClick: {0}", ex.Message));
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
        /// Opens the group list dialog with this form's satellite type and settings. The dialog is
        /// modal, so the guard stays lowered until it closes.
        /// </summary>
        private void VerGruposBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    Grupos.xANC290010 form = new Grupos.xANC290010();
                    form.CurrentSatellite = this.CurrentSatellite;
                    form.CurrentSettings = this.CurrentSettings;
                    form.ShowDialog();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("VerGruposBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Builds a group from the ticked records by passing them to the xANC300010 dialog, then
        /// clears the ticks once the dialog closes.
        /// </summary>
        private void CrearGrupoBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // The guard check sits inside the try, so the finally block below resets the flag
                // and cursor even on a click that the guard turned away.
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    // A null selection and an empty selection both throw the same message, which
                    // the catch below shows to the user.
                    if (TempGridCheckMarkSelection == null) throw new Exception("Debe seleccionar al menos un Comprobante para hacer el Grupo.");
                    if (TempGridCheckMarkSelection.SelectedCount <= 0) throw new Exception("Debe seleccionar al menos un Comprobante para hacer el Grupo.");

                    List<CLS_gMaestraInfo> gMaestraList = new List<CLS_gMaestraInfo>();
                    for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                    {
                        // Each ticked row is loaded by its ID; a row with none adds a null entry.
                        gMaestraList.Add(GetSelectedRecord(i));
                    }
                    if (gMaestraList.Count > 0)
                    {
                        xANC300010 form = new xANC300010();
                        form.CurrentSatellite = this.CurrentSatellite;
                        form.CurrentSettings = this.CurrentSettings;
                        form.gMaestraList = gMaestraList;
                        form.ShowDialog();
                        TempGridCheckMarkSelection.ClearSelection();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Opens the report dialog without its configuration buttons, and sets its program name to
        /// "AuditaNET" for that satellite and to "Guardata" for any other. After the dialog closes
        /// it clears the ticks and calls loadActualDate.
        /// </summary>
        private void ReportesBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    using (xANC320010 form = new xANC320010() { ShowConfigurationButtons = false })
                    {
                        form._ProgramName = CurrentSatellite == xANC110012.SatelliteType.AuditaNET ? "AuditaNET" : "Guardata";
                        form.ShowDialog(this);
                        TempGridCheckMarkSelection.ClearSelection();
                        loadActualDate();
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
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
        /// Sends the single ticked record back to a calling session. It writes the record's ID, RFC
        /// emisor, UUID and total as session variables under SesionId, stored through
        /// stringConexionSINF, and then closes this form.
        /// </summary>
        private void SelectSINFBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        // More than one tick is refused with a message. The return still passes
                        // through finally, so the flag and cursor are restored.
                        if (TempGridCheckMarkSelection.SelectedCount > 1)
                        {
                            MessageBox.Show("Solo se puede seleccionar un XML, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            return;
                        }
                        else
                        {
                            // With no positive SesionId, or no record for the tick, nothing is
                            // written and the form stays open. Execution falls through to the
                            // search refresh below.
                            if (SesionId > 0)
                            {
                                CLS_gMaestraInfo gInfo = GetSelectedRecord(0);
                                if (gInfo != null)
                                {
                                    LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_SESS_VARS SESS_VARS = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_SESS_VARS(SesionId.ToString());
                                    SESS_VARS.ConnectionString = stringConexionSINF;
                                    SESS_VARS.putVar("ID_FIELD", gInfo.ID.ToString());
                                    SESS_VARS.putVar("RFCEmisor_FIELD", gInfo.RFCEmisor);
                                    SESS_VARS.putVar("UUID_FIELD", gInfo.uuid);
                                    SESS_VARS.putVar("TOTAL_FIELD", gInfo.Total.ToString());


                                    // Close does not stop the method, so the refresh after the if
                                    // block still runs on a form that is closing.
                                    this.Close();
                                }
                            }
                        }

                        bEnableEvents = true;
                        this.SearchSimpleButton.PerformClick();
                        bEnableEvents = false;
                    }
                    else { return; }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Shows the stored XML of exactly one ticked row in the xANV100010 viewer. The emisor name
        /// and UUID are read straight from the grid's DataRowView, and the XML is then fetched by
        /// UUID.
        /// </summary>
        private void VerXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount == 1)
                    {
                        using (xANV100010 xANV100010Form = new xANV100010())
                        {
                            var sr = TempGridCheckMarkSelection.GetSelectedRow(0);
                            var table = ((System.Data.DataRowView)sr).Row;

                            CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();
                            gMaestraInfo.RazonSocialEmisor = table["RAZONSOCIALEMISOR"].ToString();
                            gMaestraInfo.uuid = table["UUID"].ToString();

                            // These two emisor texts act as markers for rows that have no XML
                            // behind them, so both cases stop with the same error.
                            if (gMaestraInfo.RazonSocialEmisor == "No se encontro el UUID")
                                throw new Exception("El registro seleccionado no contiene el XML.");
                            if (gMaestraInfo.RazonSocialEmisor == "No se encontro el RFC")
                                throw new Exception("El registro seleccionado no contiene el XML.");

                            gMaestraInfo.XML = CurrentSettings.m_gMaestraBAL.GetGenericXML(gMaestraInfo.uuid);

                            // Null, empty and whitespace-only XML are all rejected, so the viewer
                            // never opens on a blank document.
                            if (string.IsNullOrEmpty(gMaestraInfo.XML) || string.Compare(gMaestraInfo.XML.Trim(), string.Empty, true)==0)
                                throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verifique el UUID seleccionado en el portal de contribuyente del SAT.");


                            xANV100010Form.gMaestraInfo = gMaestraInfo;

                            xANV100010Form.ShowDialog();

                        }
                    }
                    else
                    {
                        throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    // The ticks are cleared on every path, and the null-conditional call avoids a
                    // second error when there is no selection object.
                    TempGridCheckMarkSelection?.ClearSelection();
                }
            }
        }
        /// <summary>
        /// Shows the cancellation acuse of the single ticked record in the same xANV100010 viewer
        /// used for the XML. The record must already be marked as cancelled.
        /// </summary>
        private void VerACBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount == 1)
                    {
                        using (xANV100010 xANV100010Form = new xANV100010())
                        {

                            CLS_gMaestraInfo info = GetSelectedRecord(0);

                            // A record that is not cancelled ends the method with a message. The
                            // using block disposes the unshown viewer, and finally restores the
                            // flag and clears the ticks.
                            if (!info.Cancelado)
                            {
                                System.Windows.Forms.MessageBox.Show("Este comprobante no está cancelado");
                                return;
                            }

                            // The acuse is looked up by record ID. An empty result means there is
                            // none to show, and the message points the user to a Facturak import.
                            string xml_acuse = CurrentSettings.m_gMaestraBAL.GetAcuseCancelado(info.ID);

                            if (string.IsNullOrEmpty(xml_acuse))
                            {
                                System.Windows.Forms.MessageBox.Show(string.Format("Este comprobante no tiene Acuse de Cancelación.{0}Verifique si el comprobante fue Importado de Facturak a Guardata", System.Environment.NewLine));
                                return;
                            }

                            // The pattern removes whitespace between adjacent tags: "<a>\n  <b/>"
                            // becomes "<a><b/>". Text inside elements is left as it is.
                            xml_acuse = Regex.Replace(xml_acuse, @">\s+<", "><");
                            // The acuse replaces the record's XML field only on this in-memory
                            // object, so the viewer can display it through its usual gMaestraInfo
                            // property.
                            info.XML = xml_acuse;
                            xANV100010Form.gMaestraInfo = info;

                            xANV100010Form.ShowDialog();

                        }
                    }
                    else
                    {
                        throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    TempGridCheckMarkSelection?.ClearSelection();
                }
            }
        }
    }
}
