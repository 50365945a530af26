/*
 * Handles the ribbon button clicks of the high-volume invoice form: checking selected invoices
 * against SAT, unmarking policies, opening group and classification dialogs, showing an invoice's
 * XML or cancellation acknowledgment, printing a format report, opening or attaching a PDF, and
 * exporting XML files. Every handler reads the checked rows from TempGridCheckMarkSelection, casts
 * each one to CLS_gMaestraInfo, and passes them to business objects held by CurrentSettings or to
 * a modal dialog. The shared bEnableEvents flag works as a reentrancy guard: each handler skips
 * its work while the flag is false, sets it false while it runs, and sets it back to true in a
 * finally block. Many handlers also clear the grid selection and reset the cursor afterwards, so a
 * failure still leaves the form usable. Each handler catches its exceptions and shows them in a
 * MessageBox instead of rethrowing them.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;
using DevExpress.XtraBars;
using DevExpress.XtraReports.UI;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;

namespace AuditaNET.Forms
{
    public partial class xANC110012_AltoVolumen : eBookGeneralRibbonForm
    {
        #region Eventos

        #region Validar VS SAT BarButtonItem Clicked

        /// <summary>
        /// Checks each selected invoice against SAT and brings the stored cancelled flag in line
        /// with SAT's answer. It does nothing while bEnableEvents is false, clears it while it runs,
        /// and the finally block sets it back to true.
        /// </summary>
        private void ValidarVsSATBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (!bEnableEvents) return;
            bEnableEvents = false;
            try
            {
                // These three counters feed the summary message: invoices SAT reports as
                // cancelled, invoices already flagged cancelled in the system before the check,
                // and invoices whose SAT answer was neither VIGENTE nor CANCELADO.
                var canceladosEnSat = 0;
                var canceladosEnSistema = 0;
                var comprobantesNoEncontradosEnSat = 0;

                // An empty selection throws here, so the catch shows this text and the finally
                // still clears state and runs the search refresh.
                if (TempGridCheckMarkSelection.SelectedCount == 0)
                    throw new Exception("No se ha seleccionado ningún comprobante para validar.");

                var comprobanteBAL = new CLS_ComprobanteBAL();
                for (var i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                {
                    // The wait form is shown inside the loop, and shown again if it has been
                    // closed. The description uses a 1-based position, so i = 2 of 10 selected
                    // rows reads "Validando 3 de 10".
                    if (!splashScreenManager1.IsSplashFormVisible) splashScreenManager1.ShowWaitForm();
                    splashScreenManager1.SetWaitFormDescription(
                        string.Format("Validando {0} de {1}", (i + 1).ToString(),
                            TempGridCheckMarkSelection.SelectedCount.ToString()));
                    // DoEvents lets the wait form repaint while this loop holds the UI thread.
                    Application.DoEvents();

                    // A selected row that is not a CLS_gMaestraInfo becomes null here and goes to
                    // the else branch, which only updates the wait text and touches no counter.
                    var CLS_gMaestraInfo =
                        TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                    if (CLS_gMaestraInfo != null)
                    {
                        // This is counted before any update, so it reflects the stored flag as it
                        // was when the loop reached this row, not the result after SAT's answer.
                        if (CLS_gMaestraInfo.Cancelado)
                            canceladosEnSistema++;

                        // The XML is reloaded from storage by ID. The ID goes through ToString and
                        // int.Parse, so a value outside the int range throws and ends the whole
                        // run in the catch. Rows with an empty XML are skipped and change no
                        // counter.
                        CLS_gMaestraInfo.XML =
                            CurrentSettings.m_gMaestraBAL.GetXML(int.Parse(CLS_gMaestraInfo.ID.ToString()));
                        if (!string.IsNullOrEmpty(CLS_gMaestraInfo.XML))
                        {
                            // This flag is set below to true when SAT answers VIGENTE and false
                            // when it answers CANCELADO. It is only read inside that branch.
                            var errorValidamdoXML = true;

                            var xmlDocument = new XmlDocument();
                            var dataset = new DataSet();
                            xmlDocument.LoadXml(CLS_gMaestraInfo.XML);

                            XmlReader reader;
                            var ioIOXMLBAL = new CLS_IoXMLBAL();
                            // When the CFDI has an addenda node, that node is removed from its
                            // parent. The reader is then built over that parent node, so ReadXml
                            // never sees the addenda's elements. Without an addenda the whole
                            // document is read.
                            var addendaNode = ioIOXMLBAL.GetAddendaNode(xmlDocument.InnerXml);
                            if (addendaNode != null)
                            {
                                var padre = addendaNode.ParentNode;
                                var xmlDocument2 = padre.OwnerDocument;
                                padre.RemoveChild(addendaNode);
                                var stringWriter = new StringWriter();
                                var xmlTextWriter = new XmlTextWriter(stringWriter);
                                xmlDocument2.WriteTo(xmlTextWriter);
                                reader = new XmlNodeReader(padre);
                            }
                            else
                            {
                                reader = new XmlNodeReader(xmlDocument);
                            }

                            // DataSetCounter is reset and Relations_CollectionChanged is attached
                            // before ReadXml, so the handler sees every relation that ReadXml
                            // infers for this document.
                            DataSetCounter = 0;
                            dataset.Relations.CollectionChanged += Relations_CollectionChanged;
                            dataset.ReadXml(reader);

                            // The total is read from the first row of the first inferred table. If
                            // that table has no "total" column, or no rows, the lookup throws and
                            // the run stops in the catch.
                            var datatable = dataset.Tables[0];

                            var montoTotal = Convert.ToDouble(datatable.Rows[0]["total"].ToString());

                            // UUIDs longer than the standard 36 characters lose a trailing dash
                            // followed by 1 to 5 digits. For example,
                            // "0A1B2C3D-1111-2222-3333-444455556666-12" (39 characters) becomes
                            // its first 36 characters. UUIDs of 36 characters or fewer pass
                            // unchanged.
                            var uuid = CLS_gMaestraInfo.uuid.Length > 36
                                ? Regex.Replace(CLS_gMaestraInfo.uuid, "-[0-9]{1,5}$", "")
                                : CLS_gMaestraInfo.uuid;

                            // EstatusAnteSAT receives both RFCs, the parsed total and the trimmed
                            // UUID. Only the exact strings "VIGENTE" and "CANCELADO" count as an
                            // answer; any other result counts as not found and leaves the row
                            // untouched.
                            var estatusTemp = comprobanteBAL.EstatusAnteSAT(
                                CLS_gMaestraInfo.RFCEmisor,
                                CLS_gMaestraInfo.RFCReceptor,
                                montoTotal, uuid
                            );

                            if (estatusTemp != "VIGENTE" && estatusTemp != "CANCELADO")
                                comprobantesNoEncontradosEnSat++;

                            if (estatusTemp == "VIGENTE" || estatusTemp == "CANCELADO")
                            {
                                errorValidamdoXML = estatusTemp == "VIGENTE";
                                if (!errorValidamdoXML) canceladosEnSat++;
                                // The row is updated only when the stored flag disagrees with SAT.
                                // For example, stored Cancelado = true while SAT says VIGENTE
                                // makes both sides true: Cancelado becomes false and Informacion
                                // becomes "Documento Válido". Stored false while SAT says
                                // CANCELADO flips the other way.
                                if (CLS_gMaestraInfo.Cancelado == errorValidamdoXML)
                                {
                                    CLS_gMaestraInfo.Cancelado = !errorValidamdoXML;
                                    CLS_gMaestraInfo.Informacion = errorValidamdoXML ? "Documento Válido" : "Cancelado";
                                    // CancelOnSatellite persists the change using the Maestra
                                    // field list. Only a true return shows the saving text; a
                                    // false return leaves the in-memory row changed and gives no
                                    // notice.
                                    if (CurrentSettings.m_gMaestraBAL.CancelOnSatellite(CLS_gMaestraInfo,
                                        CurrentSettings.FieldsMaestra))
                                    {
                                        splashScreenManager1.SetWaitFormDescription(string.Format(
                                            "Guardando Estatus de Factura {0} de {1}",
                                            (i + 1).ToString(),
                                            TempGridCheckMarkSelection.SelectedCount.ToString()));
                                        Application.DoEvents();
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // The position in this text is also 1-based, matching the validation
                        // description above.
                        splashScreenManager1.SetWaitFormDescription(string.Format("No se encontró Factura {0} de {1}",
                            (i + 1).ToString(),
                            TempGridCheckMarkSelection.SelectedCount.ToString()));
                        Application.DoEvents();
                    }
                }

                // The wait form is closed before the summary dialog so that it cannot cover the
                // message box.
                if (splashScreenManager1.IsSplashFormVisible) splashScreenManager1.CloseWaitForm();

                // Each chained string.Format appends one line to the text built so far. The {2}{2}
                // placeholder adds a blank line before the second section of the message.
                var message = string.Format("El proceso de validación ha finalizado, se encontraron: {0}",
                    Environment.NewLine);
                message = string.Format("{0}{1} comprobantes cancelados en SAT.{2}", message, canceladosEnSat,
                    Environment.NewLine);
                message = string.Format("{0}{1} comprobantes cancelados en el Sistema.{2}", message,
                    canceladosEnSistema, Environment.NewLine);
                message = string.Format("{0}{1} comprobantes NO encontrados en el SAT.{2}{2}", message,
                    comprobantesNoEncontradosEnSat, Environment.NewLine);
                message = string.Format("{0}Los comprobantes han sido actualizados en base a la información del SAT, " +
                                        "de la siguiente manera: {1}", message, Environment.NewLine);
                message = string.Format("{0}{1} comprobantes cancelados en SAT.{2}", message, canceladosEnSat,
                    Environment.NewLine);
                message = string.Format("{0}{1} comprobantes cancelados en el Sistema.{2}", message, canceladosEnSat,
                    Environment.NewLine);

                MessageBox.Show(
                    message, "Información",
                    MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (Exception ex)
            {
                // Any exception ends the whole run at the row that failed. Rows processed before
                // it keep the changes already saved through CancelOnSatellite.
                MessageBox.Show(ex.Message, "Informacion ", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                // The finally clears the checks, resets the status text and cursor, and re-enables
                // events. It then clicks search so the grid reloads with the updated flags.
                // bEnableEvents is set back to true before PerformClick, so the search runs with
                // events enabled.
                TempGridCheckMarkSelection.ClearSelection();
                SetProgramMessage(string.Empty);
                bEnableEvents = true;
                Cursor = Cursors.Default;
                if (splashScreenManager1.IsSplashFormVisible) splashScreenManager1.CloseWaitForm();
                SearchbarButtonItem.PerformClick();
            }
        }

        #endregion

        #region Desmarcar Poliza BarButtonItem Clicked

        /// <summary>
        /// Collects the IDs of the checked rows as strings and passes them to DesmarcarPoliza in a
        /// single call. Rows that are not CLS_gMaestraInfo are left out, and with no selection
        /// nothing is called at all.
        /// </summary>
        private void DesmarcarPolizaBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    Cursor = Cursors.WaitCursor;
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        var ids = new List<string>();
                        for (var i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            var CLS_gMaestraInfo =
                                TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                            if (CLS_gMaestraInfo != null) ids.Add(CLS_gMaestraInfo.ID.ToString());
                        }

                        CurrentSettings.m_gMaestraBAL.DesmarcarPoliza(ids);
                        // The selection is cleared only after DesmarcarPoliza returns. If it
                        // throws, the checks stay in place and the user can retry.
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
                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
        }
        }
        #endregion

        #region Ver Grupos BarButtonItem Clicked

        /// <summary>
        /// Opens the group viewer modally and hands it the current satellite and settings. No rows
        /// are read, and neither the selection nor the cursor is changed.
        /// </summary>
        private void VerGruposBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    var cXANC290008 = new Grupos.xANC290010();
                    // CurrentSatellite is cast to xANC110012.SatelliteType, the type the dialog's
                    // property uses.
                    cXANC290008.CurrentSatellite = (xANC110012.SatelliteType)CurrentSatellite;
                    cXANC290008.CurrentSettings = CurrentSettings;
                    cXANC290008.ShowDialog();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("VerGruposBarButtonItem_ItemClick: {0}", ex.Message),
                        "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        #endregion

        #region Crear Grupo BarButtonItem Clicked

        /// <summary>
        /// Opens the group creation dialog with the checked rows, the chosen month and the chosen
        /// year. The selection is cleared after the dialog closes.
        /// </summary>
        private void CrearGrupoBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    // A null selection and an empty selection raise the same message, which the
                    // catch then shows.
                    if (TempGridCheckMarkSelection == null)
                        throw new Exception("Debe seleccionar al menos un Comprobante para hacer el Grupo.");

                    if (!(TempGridCheckMarkSelection.SelectedCount > 0))
                        throw new Exception("Debe seleccionar al menos un Comprobante para hacer el Grupo.");


                    var output = new List<CLS_gMaestraInfo>();
                    // The as cast adds null for any row of another type, so output.Count always
                    // equals SelectedCount.
                    for (var i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        output.Add(TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);

                    if (output.Count > 0)
                    {
                        var cXG032 = new Grupos.xANC300010();
                        cXG032.CurrentSatellite = (xANC110012.SatelliteType)CurrentSatellite;
                        cXG032.CurrentSettings = CurrentSettings;
                        cXG032.gMaestraList = output;
                        // The month combo is zero-based, so January at index 0 becomes month 1.
                        // The year is the spin editor's value converted to int.
                        cXG032.MesProceso = MonthComboBoxEdit.SelectedIndex + 1;
                        cXG032.AnioProceso = Convert.ToInt32(AnioSpinEdit.EditValue);
                        cXG032.ShowDialog();
                        TempGridCheckMarkSelection.ClearSelection();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        #endregion

        #region Reportes BarButtonItem Clicked

        /// <summary>
        /// Does its work only when exactly one grouping is chosen in ctrL_GeneralAgrupacion1. With
        /// none or several chosen, the click only flips the cursor and resets the status text.
        /// </summary>
        private void ReportesBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    Cursor = Cursors.WaitCursor;
                    if (ctrL_GeneralAgrupacion1.AgrupacionIdList != null &&
                        ctrL_GeneralAgrupacion1.AgrupacionIdList.Count == 1)
                    {
                        // Loads the grouping entity by its single ID. The classification dialog
                        // then gets its Id and Nombre, the selected year and 1-based month, hidden
                        // configuration buttons, and a program name chosen from CurrentSatellite.
                        var entityObject =
                            CurrentSettings.AgrupacionesBAL.GetEntityObjects(ctrL_GeneralAgrupacion1
                                .AgrupacionIdList[0]);
                        using (var xANC320010 = new Clasificaciones.xANC320010
                               {
                                   AgrupacionId = entityObject.Id,
                                   GroupName = entityObject.Nombre,
                                   ShowConfigurationButtons = false,
                                   Anio = Convert.ToInt32(AnioSpinEdit.EditValue),
                                   Mes = MonthComboBoxEdit.SelectedIndex + 1,
                                   _ProgramName = CurrentSatellite == SatelliteType.AuditaNET
                                       ? "AuditaNET"
                                       : "Guardata"
                               })
                        {
                            // The dialog is modal and owned by this form. After it closes, the
                            // selection is cleared and loadActualDate runs while the using block
                            // is still open.
                            xANC320010.ShowDialog(this);
                            TempGridCheckMarkSelection.ClearSelection();
                            loadActualDate();
                        }
                    }
                }
                catch (Exception ex)
                {
                    // The stack trace is appended directly after the message, with no separator
                    // between them.
                    MessageBox.Show(ex.Message + ex.StackTrace, "Informacion", MessageBoxButtons.OK,
                        MessageBoxIcon.Information);
                }
                finally
                {
                    SetProgramMessage("");
                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }
        }

        #endregion

        #region Select SINF BarButtonItem Clicked

        /// <summary>
        /// Hands one selected invoice back to a calling session. Its ID, issuer RFC, UUID and total
        /// are written as session variables under SesionId using the SINF connection string, and
        /// the form then closes.
        /// </summary>
        private void SelectSINFBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                // Negating the flag has the same effect as setting it to false, because the if
                // above has already established that it was true.
                bEnableEvents = !bEnableEvents;

                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        // When more than one row is checked, the handler shows a message and
                        // returns. The return still runs the finally, which restores the flag and
                        // the cursor.
                        if (TempGridCheckMarkSelection.SelectedCount > 1)
                        {
                            MessageBox.Show("Solo se puede seleccionar un XML, favor de verificar.", "",
                                MessageBoxButtons.OK, MessageBoxIcon.Information);
                            return;
                        }

                        // When SesionId is zero or less, or the row is not a CLS_gMaestraInfo, no
                        // session variable is written and the code falls through to the search
                        // below.
                        if (SesionId > 0)
                        {

                            var CLS_gMaestraInfo =
                                TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                            if (CLS_gMaestraInfo != null)
                            {
                                var sessionVars = new CLS_SESS_VARS(SesionId.ToString())
                                {
                                    ConnectionString = stringConexionSINF
                                };
                                // All four values are stored as strings. The total goes through
                                // ToString, so its format follows the current culture.
                                sessionVars.putVar("ID_FIELD", CLS_gMaestraInfo.ID.ToString());
                                sessionVars.putVar("RFCEmisor_FIELD", CLS_gMaestraInfo.RFCEmisor);
                                sessionVars.putVar("UUID_FIELD", CLS_gMaestraInfo.uuid);
                                sessionVars.putVar("TOTAL_FIELD", CLS_gMaestraInfo.Total.ToString());

                                // The form closes before the return. The finally still runs
                                // afterwards and restores the cursor and the flag.
                                Close();
                                return;
                            }
                        }

                        // bEnableEvents is set to true around PerformClick and back to false after
                        // it, so the search runs with events enabled; the finally then leaves the
                        // flag true.
                        bEnableEvents = true;
                        SearchSimpleButton.PerformClick();
                        bEnableEvents = false;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Infromación",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        #endregion

        #region Ver XML BarButtonItem Clicked

        /// <summary>
        /// Shows the XML of exactly one checked invoice in the viewer dialog. Any other count
        /// throws the single-selection message, which the catch shows.
        /// </summary>
        private void VerXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount == 1)
                        using (var ANV100012 = new xANV100010())
                        {
                            var CLS_gMaestraInfo =
                                TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                            // The XML is fetched by UUID through GetGenericXML and stored on the
                            // row object, which the viewer then receives.
                            CLS_gMaestraInfo.XML = CurrentSettings.m_gMaestraBAL.GetGenericXML(CLS_gMaestraInfo.uuid);
                            // The second test catches XML made only of whitespace, because the
                            // trimmed text then equals string.Empty. For example, "   " passes the
                            // first test and fails the second.
                            if (string.IsNullOrEmpty(CLS_gMaestraInfo.XML) ||
                                string.Compare(CLS_gMaestraInfo.XML.Trim(), string.Empty, true) == 0)
                                throw new Exception(
                                    "El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verifique el UUID seleccionado en el portal de contribuyente del SAT.");

                            ANV100012.gMaestraInfo = CLS_gMaestraInfo;
                            ANV100012.ShowDialog();
                        }
                    else
                        throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    // The checks are cleared whether the viewer was shown or an error was
                    // reported.
                    TempGridCheckMarkSelection.ClearSelection();
                }
        }
        }
        #endregion

        #region BarButtonItem AC Clicked

        /// <summary>
        /// Reuses the XML viewer to show the cancellation acknowledgment. The single checked row
        /// must be flagged cancelled and must have a non-empty AcuseCancelado; otherwise a message
        /// explains which condition failed.
        /// </summary>
        private void VerACBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount == 1)
                        using (var ANV100012 = new xANV100010())
                        {
                            var CLS_gMaestraInfo =
                                TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                            if (!CLS_gMaestraInfo.Cancelado)
                                throw new Exception("Este comprobante no está cancelado");

                            var cXmlAcuse = CLS_gMaestraInfo.AcuseCancelado;
                            if (string.IsNullOrEmpty(cXmlAcuse))
                                throw new Exception("Este comprobante no tiene Acuse de Cancelación");

                            // The acknowledgment text replaces the row's XML property, so the
                            // viewer, which reads gMaestraInfo, displays the acknowledgment
                            // instead of the invoice.
                            CLS_gMaestraInfo.XML = cXmlAcuse;
                            ANV100012.gMaestraInfo = CLS_gMaestraInfo;
                            ANV100012.ShowDialog();
                        }
                    else
                        throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    TempGridCheckMarkSelection.ClearSelection();
                }
            }
        }

        #endregion

        #region Ver Print Format BarButtonItem Clicked

        /// <summary>
        /// Prints the format for all checked rows in one report run. The first row's Origen picks
        /// the report, a QR code is inserted for each row, the report runs with the comma-separated
        /// ID list, and the QR codes are deleted afterwards.
        /// </summary>
        private void VerPrintFormatBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        var CLS_gMaestraInfo =
                            TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                        var cReportBAL = new CLS_ReportBAL();
                        // Only the first row chooses the layout. A selection that mixes payroll
                        // receipts with other vouchers is therefore printed with a single report.
                        if (string.Equals(CLS_gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                            ReportInfo = cReportBAL.GetReport(CurrentSettings.ReportNamegRecibos);
                        else
                            ReportInfo = cReportBAL.GetReport(CurrentSettings.ReportNamegComprobante);

                        // ReportInfo is shared form state. It is replaced on every click before it
                        // is checked here.
                        if (ReportInfo == null)
                            throw new Exception("No se ha encontrado el reporte.");

                        var reportParameters = new ArrayList();
                        var ids = string.Empty;
                        var qrCodeBAL = new CLS_QRCodeBAL();
                        // The type ID is 99 for AuditaNET and 98 otherwise. The same value is used
                        // both to insert the codes and to delete them.
                        var tipoPolizaId = CurrentSatellite == SatelliteType.AuditaNET ? 99 : 98;
                        for (var i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            CLS_gMaestraInfo = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;

                            // The IDs accumulate without spaces. For example, rows with IDs 15, 22
                            // and 37 give "15,22,37", and the same string is used for the
                            // deletion.
                            if (string.IsNullOrEmpty(ids)) ids = CLS_gMaestraInfo.ID.ToString();
                            else
                                ids = string.Format("{0},{1}", ids, CLS_gMaestraInfo.ID);

                            var gComprobanteInfo =
                                CurrentSettings.ComprobanteBAL.GetEntityObject(CLS_gMaestraInfo.ID);
                            // A QR code is built only when the voucher entity exists. Its SelloCFD
                            // goes into the code together with the total, exchange rate, CFDI
                            // version, both RFCs and the UUID.
                            if (gComprobanteInfo != null)
                                qrCodeBAL.BuildAndInsertQRCode(tipoPolizaId, CLS_gMaestraInfo.ID, CLS_gMaestraInfo.Total,
                                    CLS_gMaestraInfo.TipoDeCambio,
                                    CLS_gMaestraInfo.VersionCFDI, gComprobanteInfo.SelloCFD,
                                    CLS_gMaestraInfo.RFCEmisor, CLS_gMaestraInfo.RFCReceptor,
                                    CLS_gMaestraInfo.uuid, 2);
                        }

                        // The whole ID list is passed as the report's only parameter.
                        reportParameters.Add(ids);

                        try
                        {
                            var report = new CLS_Report();
                            report.PerformReport(
                                ReportInfo.Id,
                                reportParameters,
                                0);
                        }
                        finally
                        {
                            // QR codes are temporary and exist only for the duration of the report.
                            qrCodeBAL.DeleteQRCode(tipoPolizaId, ids);
                        }
                        // The selection is cleared only when the report ran without throwing.
                        // Otherwise the checks stay in place for a retry.
                        TempGridCheckMarkSelection.ClearSelection();
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                }

                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        #endregion

        #region Ver PDF BarButtonItem Clicked

        /// <summary>
        /// Opens the PDF attached to exactly one checked invoice. When no PDF is linked, it offers
        /// to attach one from disk instead.
        /// </summary>
        private void VerPDFBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection == null) throw new Exception("Debe seleccionar al menos un comprobante");
                    if (TempGridCheckMarkSelection.SelectedCount == 0) throw new Exception("Debe seleccionar al menos un comprobante");
                    if (TempGridCheckMarkSelection.SelectedCount != 1) throw new Exception("Solamente se puede seleccionar un comprobante");

                    var CLS_gMaestraInfo = TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;

                    if (CLS_gMaestraInfo == null) throw new Exception("El comprobante no existe");

                    // An IdPDF greater than zero points to an attachment record. GetFileAttach
                    // loads that record, and a null result is reported as an error.
                    if (CLS_gMaestraInfo.IdPDF > 0)
                    {
                        var CLS_FileAttachInfo = new CLS_FileAttachInfo();
                        var CLS_FileAttach = new CLS_FileAttach();
                        CLS_FileAttachInfo = CLS_FileAttach.GetFileAttach(CLS_gMaestraInfo.IdPDF, true);

                        if (CLS_FileAttachInfo == null)
                            throw new Exception("No se puede obtener el archivo adjunto");

                        // The file is written to a Temp folder under the application's startup
                        // path, which is created if missing. The file keeps the attachment's own
                        // name.
                        var path = Path.Combine(Application.StartupPath, "Temp");

                        if (!Directory.Exists(path)) Directory.CreateDirectory(path);

                        var sourcefile = Path.Combine(path, CLS_FileAttachInfo.FileName);
                        CLS_FileAccess.WriteFile(sourcefile, CLS_FileAttachInfo.FileData);

                        // The process is started with the file path as its FileName. WaitForExit
                        // then blocks this handler until that process ends.
                        using (var pProcess = new Process())
                        {
                            pProcess.StartInfo.FileName = sourcefile;
                            pProcess.Start();
                            try
                            {
                                // WaitForExit can throw when no process is associated with the
                                // component. That exception is ignored, and the code goes on to
                                // the pause and the delete.
                                pProcess.WaitForExit();
                            }
                            catch
                            {
                                // No se puede esperar hasta cerrar el PDF
                            }

                            // The three-second pause gives the viewer time to open the file before
                            // the delete below runs.
                            System.Threading.Thread.Sleep(3000);
                        }

                        try
                        {
                            // Deletion errors, such as a viewer still holding the file open, are
                            // ignored. In that case the temporary copy stays in the Temp folder.
                            File.Delete(sourcefile);
                        }
                        catch
                        {
                            // No se puede eliminar el archivo temporal
                        }
                    }
                    else
                    {
                        if (MessageBox.Show("Este documento no tiene un PDF adjunto, ¿desea agregar uno?", "Información",
                                MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (var ofdLogo = new OpenFileDialog())
                            {
                            ofdLogo.Filter = "Pdf files (*.pdf)|*.pdf";
                            ofdLogo.RestoreDirectory = true;

                            // The chosen PDF is read fully into memory and saved as a new
                            // attachment dated today, linked to the invoice ID under program
                            // "GuardataPDF". Its name is Serie plus Folio, so Serie "A" with Folio
                            // "123" gives "A123.pdf".
                            if (ofdLogo.ShowDialog() == DialogResult.OK)
                            {
                                var CLS_FileAttachInfo = new CLS_FileAttachInfo();
                                var CLS_FileAttach = new CLS_FileAttach();
                                CLS_FileAttach.ConnectionString = CONFIG.SystemConnectionString;
                                CLS_FileAttachInfo.AttachDate = DateTime.Today;
                                CLS_FileAttachInfo.IdSec = CLS_gMaestraInfo.ID;
                                CLS_FileAttachInfo.ProgramSec = "GuardataPDF";
                                CLS_FileAttachInfo.FileName = string.Format("{0}{1}.pdf", CLS_gMaestraInfo.Serie, CLS_gMaestraInfo.Folio);
                                CLS_FileAttachInfo.FileData = File.ReadAllBytes(ofdLogo.FileName);
                                CLS_FileAttachInfo.ContentType = "PDF";
                                var itemrecordid = CLS_FileAttach.Save(CLS_FileAttachInfo);

                                // The new record ID is stored in IdPDF and the invoice is saved,
                                // so the next click takes the open-file branch.
                                CLS_gMaestraInfo.IdPDF = itemrecordid;
                                CurrentSettings.m_gMaestraBAL.Save(CLS_gMaestraInfo);
                            }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
        }
        }

        #endregion

        #region DownloadXMLBarButtonItem Clicked

        /// <summary>
        /// Exports the stored XML of each checked row into a folder the user picks, writing one
        /// file per row. Each file name comes from GetMaestraOutputFileName with OutputNameFormat,
        /// plus ".xml".
        /// </summary>
        private void DownloadXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    var messageError = "";
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        // The wait form is shown before the folder dialog opens and is closed
                        // again in the finally.
                        if (!splashScreenManager1.IsSplashFormVisible) splashScreenManager1.ShowWaitForm();
                        splashScreenManager1.SetWaitFormDescription("Iniciando la exportacion...");

                        var fileBasePath = "";
                        var fbd = new FolderBrowserDialog();
                        // When the license serial equals this fixed value, the folder dialog
                        // starts at the user profile. Otherwise it uses the dialog's default root
                        // folder.
                        if (CONFIG.LicenseSerial == "AAAA-BBBB-CCCC-0000")
                        {
                            fbd.RootFolder = Environment.SpecialFolder.UserProfile;
                        }
                        var res = fbd.ShowDialog();

                        // Cancelling the dialog leaves SelectedPath empty. In that case no file is
                        // written, no message is shown, and the finally closes the wait form.
                        fileBasePath = fbd.SelectedPath;
                        if (!string.IsNullOrEmpty(fileBasePath))
                        {
                            for (var i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                var CLS_gMaestraInfo =
                                    TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                                if (CLS_gMaestraInfo != null)
                                {
                                    try
                                    {
                                        // i is zero-based, so one is added and the caption counts from 1.
                                        splashScreenManager1.SetWaitFormCaption(string.Format("Exportando [{0} de {1}]", i + 1,
                                            TempGridCheckMarkSelection.SelectedCount));
                                        splashScreenManager1.SetWaitFormDescription(
                                            string.Format("Exportando [{0}] ...", CLS_gMaestraInfo.uuid));
                                        var xml = CurrentSettings.m_gMaestraBAL.GetGenericXML(CLS_gMaestraInfo.uuid);
                                        // Whitespace between tags is removed, so ">\n  <" becomes
                                        // "><". Text inside elements is left unchanged.
                                        xml = Regex.Replace(xml, @">\s+<", @"><", RegexOptions.None);

                                        // StreamWriter writes UTF-8 by default. A file of the same
                                        // name in the chosen folder is overwritten.
                                        using (var file =
                                               new StreamWriter(Path.Combine(fileBasePath,
                                                   string.Format("{0}.xml",
                                                       CurrentSettings.m_gMaestraBAL.GetMaestraOutputFileName(
                                                           CLS_gMaestraInfo,
                                                           CurrentSettings.OutputNameFormat)))))
                                        {
                                            file.Write(xml);
                                            file.Close();
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // A failing row does not stop the loop. messageError is
                                        // overwritten on each failure, so only the last failure's
                                        // text is reported once all rows have been tried.
                                        messageError =
                                            string.Format(
                                                "La factura con UUID [{0}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. {1} {2}",
                                                CLS_gMaestraInfo.uuid, ex.Message, ex.StackTrace);
                                    }
                                }
                            }

                            // Any failure turns into an exception that the catch below shows. The
                            // success message appears only when every row was written.
                            if (!string.IsNullOrEmpty(messageError))
                            {
                                throw new Exception(messageError);
                            }
                            else
                            {
                                if (splashScreenManager1.IsSplashFormVisible) splashScreenManager1.CloseWaitForm();
                                MessageBox.Show(
                                "Archivos descargados correctamente.", "Información",
                                MessageBoxButtons.OK, MessageBoxIcon.Information);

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
                    // The null check lets the finally run even when the selection object was never
                    // created.
                    if (TempGridCheckMarkSelection != null) TempGridCheckMarkSelection.ClearSelection();
                    if (splashScreenManager1.IsSplashFormVisible) splashScreenManager1.CloseWaitForm();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        #endregion

        #endregion
    }
}
