/*
 * Sends a CFDI download request to the SAT web service and records accepted requests both locally
 * and on the server. The submit handler checks the form, builds a CLS_SolicitudInfo from the
 * controls and passes it by ref to ExecEnviarSolicitud. ExecEnviarSolicitud loads the PFX
 * certificate, turns two text fields into request options and calls the SAT connector. If the
 * returned status code is "5000", the request is saved locally, its daily records are updated and
 * it is sent to the server. The bEnableEvents flag is shared by the handlers to block reentry
 * while one of them runs, and every handler resets it to true when it ends.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.WinForms;

using DevExpress.XtraEditors;
using DevExpress.XtraBars;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC340017 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// The outer finally runs on every path: failed validation, a blocked reentry or an
        /// exception. It clears the controls, launches the verify form, reloads the data and
        /// re-enables events, so the form is reset after every click.
        /// </summary>
        private void SubmitBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                Cursor = Cursors.WaitCursor;
                MessageToSplash("Enviando solicitud", string.Empty);

                // If bEnableEvents is already false, nothing is sent, but the finally block still
                // runs and sets the flag back to true.
                if (bEnableEvents == true)
                {
                    bEnableEvents = false;
                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");

                    // Both checks must pass; otherwise the request is silently skipped and only
                    // the finally reset happens.
                    if (IsFormValid() && IsRankValid())
                    {
                        int Serie = 0;
                        bool SeriecContinua = true;
                        CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL();
                        CLS_SolicitudInfo SATWSSolicitudInfo = new CLS_SolicitudInfo();
                        SATWSSolicitudInfo.FechaSolicitud = DateTime.Now;
                        SATWSSolicitudInfo.FechaInicial = (DateTime)this.InicialDateEdit.DateTime;

                        // Moves the final date to the last second of the chosen day, so a day D at
                        // 00:00:00 becomes D plus one day at 00:00:00, minus one second, which is
                        // D at 23:59:59.
                        SATWSSolicitudInfo.FechaFinal = (DateTime)this.FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1);
                        // The emitter and receptor text boxes are filled by
                        // TypeRadioGroup_SelectedIndexChanged, which puts the company RFC in one
                        // of them.
                        SATWSSolicitudInfo.RFCSolicitante = CompanyInfo.Rfc;
                        SATWSSolicitudInfo.RFCEmisor = EmisorTextEdit.Text;
                        SATWSSolicitudInfo.RFCReceptor = ReceptorTextEdit.Text;
                        SATWSSolicitudInfo.TipoSolicitud = "CFDI";
                        // The status starts as Nueva and changes to Aceptada only when the SAT
                        // returns code "5000".
                        SATWSSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Nueva;
                        SATWSSolicitudInfo.ImportClients = ClientescheckEdit.Checked;
                        SATWSSolicitudInfo.ImportEmployes = TrabajadorescheckEdit.Checked;
                        SATWSSolicitudInfo.ImportProducts = ProductoscheckEdit.Checked;
                        SATWSSolicitudInfo.ImportSuppliers = ProovedorescheckEdit.Checked;
                        SATWSSolicitudInfo.ImportEmployesProduct = TrabProcheckEdit.Checked;
                        SATWSSolicitudInfo.ImportSuplierProduct = ProvProdcheckEdit.Checked;
                        SATWSSolicitudInfo.Overwrite = SobrescribirCompcheckEdit.Checked;
                        SATWSSolicitudInfo.KeepFiles = MantenerXMLcheckEdit.Checked;
                        SATWSSolicitudInfo.VerReporte = VisualizarcheckEdit.Checked;

                        CLS_SatCfdiDiario_BAL _SatCfdiDiario_BAL = new CLS_SatCfdiDiario_BAL();
                        // Reads the daily records that match the date range and the selected radio
                        // index (0 for emitted, 1 for received).
                        List<CLS_SatCfdiDiarioInfo> Eliminar = _SatCfdiDiario_BAL.GetEntityObjectByRankStatus(SATWSSolicitudInfo.FechaInicial, SATWSSolicitudInfo.FechaFinal, TypeRadioGroup.SelectedIndex);

                        string ExecResult, Detail = string.Empty;
                        bool SAT_ResponseOK = true;
                        MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");
                        // ExecEnviarSolicitud fills SATWSSolicitudInfo through ref and returns an
                        // empty string on success. A non-empty result is thrown as an exception,
                        // so its text ends up in the catch message box.
                        ExecResult = ExecEnviarSolicitud(ref SATWSSolicitudInfo, UUIDTextEdit.Text);
                        if (!string.IsNullOrEmpty(ExecResult))
                            throw new Exception(ExecResult);

                        // Detail gathers the SAT id, status code and message. It is shown only
                        // when _resultadoFinal ends up false, so a fully successful request shows
                        // no dialog.
                        Detail += string.Format("IdSolicitud: {0} {1}", SATWSSolicitudInfo.IdSolicitud, Environment.NewLine);
                        Detail += string.Format("CodEstatus: {0} {1}", SATWSSolicitudInfo.CodEstatus, Environment.NewLine);
                        Detail += string.Format("Mensaje: {0} {1}", SATWSSolicitudInfo.Mensaje, Environment.NewLine);
                        bool _resultadoFinal = true;
                        // "5000" is the only code handled as accepted. Any other code leaves the
                        // request unsaved and adds a warning to Detail.
                        if (SATWSSolicitudInfo.CodEstatus == "5000")
                        {
                            SATWSSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;
                            MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");
                            // Se recupera el ID de la solicitud insertado en la base
                            SATWSSolicitudInfo.Id = SolicitudBAL.Save(SATWSSolicitudInfo);

                            // This runs after Save, so the request it receives already carries the
                            // new local Id.
                            new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(SATWSSolicitudInfo);

                            MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
                            // The return value is read as a count of saved rows. Zero or a
                            // negative value marks the result as failed, but the local save made
                            // above is kept.
                            int registrosGuardadosSolicitud = SaveRequestOnServer(SATWSSolicitudInfo);

                            if (registrosGuardadosSolicitud <= 0)
                            {
                                _resultadoFinal = false;
                                Detail += $"La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{Environment.NewLine}";
                            }
                        }
                        else
                        {
                            _resultadoFinal = false;
                            Detail += $"Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.{Environment.NewLine}";
                        }


                        // The splash is closed before the warning box so the box is not covered by
                        // it.
                        CloseSplash();
                        if (!_resultadoFinal)
                            MessageBox.Show(Detail, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        bEnableEvents = false;
                    }
                }
            }
            catch (Exception x)
            {
                // Errors from validation, the SAT call or the saves all arrive here. Errors thrown
                // by ExecEnviarSolicitud arrive with a chained prefix, such as
                // "SubmitBarButtonItem_ItemClick: ExecEnviarSolicitud: ...".
                CloseSplash();
                MessageBox.Show("SubmitBarButtonItem_ItemClick: " + x.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                CloseSplash();
                ClearControls();
                LaunchVerifyForm();
                LoadData();
                Cursor = Cursors.Default;
                bEnableEvents = true;
                CloseSplash();

                // In automatic mode the form closes after one attempt, whether it succeeded or
                // not.
                if (IsAuto)
                    Close();
            }
        }

        /// <summary>
        /// Builds the certificate from the PFX path returned by GetOrCreatePFX and its password,
        /// and creates the requester with both values and an empty third argument. It then maps
        /// _Complementos and EstatusTextEdit to enum values and calls SendRequestWSSATNew with the
        /// CFDI download type. The connector's string result is returned unchanged to the caller.
        /// </summary>
        private string ExecEnviarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo, string _Complementos)
        {
            try
            {
                ConnectorSATCore.BusinessLayer.Certificado Certificate = new ConnectorSATCore.BusinessLayer.Certificado();
                string ArchivoPFX = Classes.CLS_SATWSProcess.GetOrCreatePFX();
                Certificate.FullNamePFX = ArchivoPFX;
                Certificate.PasswordPfx = Classes.CLS_SATWSProcess.PasswordPfx;
                ConnectorSATCore.BusinessLayer.CLS_SATWS_Peticiones Peticion_BAL = new ConnectorSATCore.BusinessLayer.CLS_SATWS_Peticiones(Certificate.FullNamePFX, Certificate.PasswordPfx, "");

                ConnectorSATCore.BusinessLayer.CLS_SATWS_Peticiones.Complemento CFDIComplemento = ConnectorSATCore.BusinessLayer.CLS_SATWS_Peticiones.Complemento.Ninguno;
                // Both starting values are replaced by the branches below before they are used.
                ConnectorSATCore.BusinessLayer.CLS_SATWS_Peticiones.Estado_Comprobante Estado_Comprobante = ConnectorSATCore.BusinessLayer.CLS_SATWS_Peticiones.Estado_Comprobante.Cancelado;


                if (!string.IsNullOrEmpty(_Complementos)) //Esto es para tomar los cfdis con complemento Nomina11 y Nomina12
                {
                    // Only the exact text "Nomina11" selects Nomina11. Any other non-empty text,
                    // such as "abc", selects Nomina12.
                    if (_Complementos == "Nomina11")
                        CFDIComplemento = ConnectorSATCore.BusinessLayer.CLS_SATWS_Peticiones.Complemento.Nomina11;
                    else
                        CFDIComplemento = ConnectorSATCore.BusinessLayer.CLS_SATWS_Peticiones.Complemento.Nomina12;
                }
                else
                {
                    CFDIComplemento = ConnectorSATCore.BusinessLayer.CLS_SATWS_Peticiones.Complemento.Ninguno;
                }

                //Para tomar solo vigentes o cancelados
                if (!string.IsNullOrEmpty(EstatusTextEdit.Text))
                {
                    if (EstatusTextEdit.Text == "Vigente") 
                        Estado_Comprobante = ConnectorSATCore.BusinessLayer.CLS_SATWS_Peticiones.Estado_Comprobante.Vigente;
                    else
                        Estado_Comprobante = ConnectorSATCore.BusinessLayer.CLS_SATWS_Peticiones.Estado_Comprobante.Cancelado;
                }
                else
                {
                    Estado_Comprobante = ConnectorSATCore.BusinessLayer.CLS_SATWS_Peticiones.Estado_Comprobante.Todos;

                }

                return Peticion_BAL.SendRequestWSSATNew(SATWSSolicitudInfo, ConnectorSATCore.Requester.TipoDescargaMasivaTerceros.CFDI, Estado_Comprobante, CFDIComplemento, null);
            }
            catch (Exception x)
            {
                // Only the inner message is carried into the new exception, with the method name
                // added as a prefix.
                throw new Exception(string.Format("ExecEnviarSolicitud: {0}", x.Message));
            }
        }
       
        /// <summary>
        /// Builds a SQL query for the trimmed UUIDs in DBMetadatos whose issue date falls within
        /// the range and that have no match in gMaestraSAT. It returns a DataTable with a single
        /// UUID column, or null when the query returns no rows.
        /// </summary>
        private DataTable GetRfcAndFhaEmision(
            DateTime FhaIni,
            DateTime FhaFin)
        {
            try
            {
                string RFCs = "";
                // Doubles single quotes so the RFC can sit inside the SQL string literals below. A
                // null RFC becomes an empty string.
                string rfcSql = (CompanyInfo.Rfc ?? string.Empty).Replace("'", "''");
                // When the emitter box holds the company RFC, rows are filtered by the company as
                // issuer. Otherwise they are filtered by the company as receptor, with its own
                // issued rows and inactive rows left out.
                if (EmisorTextEdit.Text == CompanyInfo.Rfc)
                {
                    if (GlobalesCheckEdit.Checked == false)
                    {
                        // This receptor RFC is left out unless GlobalesCheckEdit is checked.
                        RFCs = " and RFCReceptor <> 'XAXX010101000' ";
                    }

                    RFCs += (" AND M.RfcEmisor = '" + rfcSql + "' ");
                }
                else
                {

                    RFCs += " and M.Estatus =1 " +
                        " AND M.RfcReceptor = '" + rfcSql + "' " +
                        " AND M.RfcEmisor <> '" + rfcSql + "'" +
                        " AND ISNULL(Estatus, 1) = 1  ";
                }

                var query = "select  ltrim(rtrim(UUID)) as 'UUID'   " + Environment.NewLine;
                query = query + " FROM DBMetadatos M ";
                query = query + " LEFT OUTER JOIN  ";
                query = query + " gMaestraSAT GM ON GM.UUIDSAT = M.UUID ";
                query = query + " WHERE  ";
                query = query + " M.ID_NUM_DOC > 0  ";
                query = query + " " + RFCs + " ";
                // Casting both sides to DATE compares whole days, so both ends of the range are
                // inclusive whatever time parts FhaIni and FhaFin carry.
                query = query + " AND CAST(M.FechaEmision AS DATE) BETWEEN CAST('" + FhaIni.ToString("yyyy-MM-dd") + "' AS DATE) AND CAST('" + FhaFin.ToString("yyyy-MM-dd") + "' AS DATE)  ";
                // Together with the left join, this keeps only UUIDs that have no row in
                // gMaestraSAT.
                query = query + " AND GM.UUIDSAT IS NULL  " + Environment.NewLine;
                // Grouping merges UUIDs that appear in several metadata rows into one result row.
                query = query + " group by UUID " + Environment.NewLine;
                DataTable Dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(query, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 999);
                // An empty result gives null rather than an empty table, so callers must check for
                // null.
                if (Dt.Rows.Count > 0)
                {
                    return Dt;
                }
                else
                {
                    return null;
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Splits a comma-separated string into a one-column UUID table without trimming, so "a, b"
        /// gives the rows "a" and " b". Split returns at least one element, so an empty string
        /// gives one empty row. A null input throws, and the exception is rethrown.
        /// </summary>
        private DataTable GetListUUIDs(string listUUIDs)
        {
            try
            {
                DataTable Dt = new DataTable();
                Dt.Columns.Add("UUID");

                string[] datos = listUUIDs.Split(',');
                foreach (var UUID in datos)
                {
                    DataRow dr = Dt.NewRow();
                    dr["UUID"] = UUID;
                    Dt.Rows.Add(dr);
                }



                if (Dt.Rows.Count > 0)
                {
                    return Dt;
                }
                else
                {
                    return null;
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        private void ActualizarbarButtonItem1_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Reloads the form data. Any error is reported in a message box instead of being
                // propagated.
                LoadData();
            }
            catch (Exception y)
            {
                MessageBox.Show(string.Format("ActualizarbarButtonItem1_ItemClick: {0}", y.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        private void TypeRadioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The sender is assumed to be the RadioGroup. Index 0 makes the company the emitter
            // and index 1 makes it the receptor. Any other index leaves both boxes unchanged.
            RadioGroup _RadioGroup = sender as RadioGroup;
            if(_RadioGroup.SelectedIndex == 0)
            {
                EmisorTextEdit.Text = CompanyInfo.Rfc;
                ReceptorTextEdit.Text = string.Empty;
            }
            else if(_RadioGroup.SelectedIndex == 1)
            {
                EmisorTextEdit.Text = string.Empty;
                ReceptorTextEdit.Text = CompanyInfo.Rfc;
            }
        }

        /// <summary>
        /// Opens xANC440010 as a modal dialog with Tipo 0. The guard stops a second dialog from
        /// opening while this handler runs, and the finally block re-enables events after the
        /// dialog closes.
        /// </summary>
        private void ConsultadasEbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents == true)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    xANC440010 xANC440010 = new xANC440010();
                    xANC440010.Tipo = 0; //Emitidos
                    xANC440010.Text = $"{xANC440010.Text} [Emitidos]";
                    xANC440010.ShowDialog();
                }
            }
            catch (Exception x)
            {
                MessageBox.Show(string.Format("ConsultadasbarButtonItem_ItemClick: {0}", x.Message));
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Opens the xANC420010 dialog modally with no settings, using the same guard and cursor
        /// handling as the other dialog buttons.
        /// </summary>
        private void CantidadesbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents == true)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    xANC420010 xANC420010 = new xANC420010();
                    xANC420010.ShowDialog();
                }
            }
            catch (Exception x)
            {
                MessageBox.Show(string.Format("CantidadesbarButtonItem_ItemClick: {0}", x.Message));
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Works the same as the emitted query button, but sets Tipo to 1 and adds the received
        /// label to the title.
        /// </summary>
        private void ConsultadasRbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents == true)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    xANC440010 xANC440010 = new xANC440010();
                    xANC440010.Tipo = 1; //Recibidos
                    xANC440010.Text = $"{xANC440010.Text} [Recibidos]";
                    xANC440010.ShowDialog();
                }
            }
            catch (Exception x)
            {
                MessageBox.Show(string.Format("ConsultadasRbarButtonItem_ItemClick: {0}", x.Message));
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        private void XMetadatosCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            // While XMetadatosCheckEdit is checked, the UUID box is disabled. Unchecking it
            // enables the box again.
            if(XMetadatosCheckEdit.Checked == true)
            {
                UUIDTextEdit.Enabled = false;
            }
            else
            {
                UUIDTextEdit.Enabled = true;
            }
        }

        private void UUIDTextEdit_FormatEditValue(object sender, DevExpress.XtraEditors.Controls.ConvertEditValueEventArgs e)
        {

        }
        #region Dispose
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Designer components are released only during an explicit dispose. The base class is
            // always called so it can release its own resources.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
    }
}
