/*
 * Handles the submit click of a ribbon form that sends download requests to the SAT web service
 * and records each request locally and on a central server. One handler runs a series of
 * independent blocks in a fixed order: a single metadata request, a single CFDI request, a
 * cancellation check, per-day CFDI requests split into hour or minute slices, per-row requests
 * from a table of RFCs or UUIDs, and a payroll-complement request. The metadata, CFDI and
 * cancellation requests share one path. The handler builds a CLS_SolicitudInfo from the form
 * controls, may offer to show overlapping earlier requests, and checks for a duplicate locally and
 * then on the server. It then sends the request and, on a CodEstatus of "5000", saves it locally,
 * updates the daily table and saves it centrally. The counters ExecMonitor and cont and the string
 * messageMetadata are shared across the blocks, and they decide what the final message shows and
 * whether the finally block opens the verification form.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Security.Cryptography.X509Certificates;
using System.Linq;

using System.Security.Cryptography;

using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using DevExpress.XtraPivotGrid;
using DevExpress.Data;
using DevExpress.Data.PivotGrid;





using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;



using static LORVAVEX.EVRERA.GLOBAL;


using AuditaNET.Requester;
using AuditaNET.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;




using System.Xml.Serialization;

using System.Data.SqlClient;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC340112 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Each block is gated by its own control, so a single click can send several requests. Any
        /// exception from a send ends the whole click in the catch. Any return inside the try still
        /// runs the finally block, so cleanup happens however the click ends.
        /// </summary>
        private void SubmitBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // cont counts requests saved after a "5000" status in the RFC loop, the UUID loop and
            // the payroll block. In the finally block a value above zero opens the verification
            // form even when ExecMonitor is still zero.
            int cont = 0;
            try
            {
                // One log writer serves every block, including both loops, so every entry of this
                // click is pushed through the same instance under gUsuario.ID.
                CLS_Bitacora bitacora = new CLS_Bitacora();
                // The wait cursor stays until the finally block restores the default, which
                // happens on every exit path, including early returns and exceptions.
                this.Cursor = Cursors.WaitCursor;
                // Num_Errors is shared by the RFC loop and the UUID loop, so failed sends in the
                // first loop count toward the limit checked in the second.
                int Num_Errors = 0;
                int Num_Errors1 = 0;



                // The splash opens before the validation below; if validation fails, the finally
                // block closes it again.
                MessageToSplash("Enviando solicitud", string.Empty);
                // All later work needs events enabled and both validations to pass. When this is
                // false nothing is sent, but the finally block still clears the controls, reloads
                // the data and sets bEnableEvents back to true.
                if (bEnableEvents && IsFormValid() && IsRankValid())
                {
                    // Clearing the flag first means any code that tests bEnableEvents, this
                    // handler included, skips its work while the run is in progress. Only the
                    // finally block turns it back on.
                    bEnableEvents = false;
                    //cuando se hace click a una solicitud.      
                                       
                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");


                    #region Solicitud de metadata de ANFAECode3 y 4
                    #region MetaData
                    // The single metadata request runs only when its check box is ticked and
                    // ISANFA1() returns true. The CFDI block below uses the same pair of
                    // conditions.
                    if (MetadatacheckEdit.Checked && ISANFA1())
                    {
                        CLS_Solicitud_BAL cLS_Solicitud_BAL = new CLS_Solicitud_BAL();
                        // FechaFinal extends the chosen end day to its last second. For an end
                        // value of day D at 00:00 it becomes D at 23:59:59, so the whole final day
                        // is covered by the range.
                        CLS_SolicitudInfo cLS_Solicitud_Info = new CLS_SolicitudInfo()
                        {
                            FechaSolicitud = DateTime.Now,
                            FechaInicial = InicialDateEdit.DateTime,
                            FechaFinal = FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1),
                            RFCSolicitante = CompanyInfo.Rfc,
                            RFCEmisor = EmisorTextEdit.Text,
                            RFCReceptor = ReceptorTextEdit.Text,
                            TipoSolicitud = "Metadata",
                            EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Solicitada_SAT,
                            ImportClients = ClientescheckEdit.Checked,
                            ImportEmployes = TrabajadorescheckEdit.Checked,
                            ImportProducts = ProductoscheckEdit.Checked,
                            ImportSuppliers = ProovedorescheckEdit.Checked,
                            ImportEmployesProduct = TrabProcheckEdit.Checked,
                            ImportSuplierProduct = ProvProdcheckEdit.Checked,
                            Overwrite = SobrescribirCompcheckEdit.Checked,
                            KeepFiles = MantenerXMLcheckEdit.Checked,
                            VerReporte = VisualizarcheckEdit.Checked
                        };
                        CLS_SatCfdiDiario_BAL cFDI_DIARIO_BLL = new CLS_SatCfdiDiario_BAL();
                        // The overlap lookup takes the range and TypeRadioGroup.SelectedIndex, the
                        // same index that later picks the Emitidos or Recibidos title. Any
                        // non-empty result counts as an overlap.
                        List<CLS_SatCfdiDiarioInfo> cFDI_DIARIOInfos = cFDI_DIARIO_BLL.GetEntityObjectByRankStatus(cLS_Solicitud_Info.FechaInicial, cLS_Solicitud_Info.FechaFinal, TypeRadioGroup.SelectedIndex);
                        // The prompt is skipped in automatic mode and, inside, when
                        // UsarHorasCheckEdit is ticked. In both cases the flow goes straight on to
                        // the duplicate check.
                        if (!IsAuto && cFDI_DIARIOInfos.Count > 0) 
                        {                         
                            if (!UsarHorasCheckEdit.Checked)
                            {
                                CloseSplash();
                                string msg = "Algunas fechas se encuentran inmersas en solicitudes previas. ¿Desea visualizarlo?\n\nPulse Si para mostrarlas\nPulse No para omitir el mensaje y continuar con el envio de la solicitud";
                                // Only Yes leaves the send path: the overlapping requests are
                                // shown in a modal window and the click ends. No falls through,
                                // and the request is still checked and sent.
                                if (MessageBox.Show(msg, "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                                {
                                    xANC440010 view = new xANC440010();
                                    view.SolicitudInfo = cLS_Solicitud_Info;
                                    view.Tipo = TypeRadioGroup.SelectedIndex;
                                    // Index 0 gives the [Emitidos] suffix, and any other index
                                    // gives [Recibidos].
                                    if (view.Tipo == 0) view.Text += " [Emitidos]"; else view.Text += " [Recibidos]";
                                    view.ShowDialog();
                                    // Setting IsAuto before returning changes the finally block.
                                    // It then opens the verification form and closes this form,
                                    // because both of those steps are conditioned on IsAuto.
                                    IsAuto = true;
                                    return;                                  
                                }
                            }
                        }

                        MessageToSplash("Enviando solicitud", "Verificando su existencia");
                        // These defaults matter when the local lookup finds nothing and the server
                        // call leaves the ref values as they are. The message then shows an empty
                        // IdSolicitud, and the empty Estatus takes the first message branch below.
                        int SolicitudId = 0;
                        string Estatus = string.Empty;
                        string IdSolicitud = string.Empty;
                        bool resultado = true;

                        // SolicitudExist returns a local key, with 0 meaning that no matching
                        // local request was found. Only then is the central server asked, so a
                        // local match never triggers a server call.
                        SolicitudId = cLS_Solicitud_BAL.SolicitudExist(cLS_Solicitud_Info);
                        if (SolicitudId == 0)
                        {
                            // ExistRequestOnServer returns true when the server already holds the
                            // request, and it gets SolicitudId, Estatus and IdSolicitud by ref for
                            // the message below. Negating it makes resultado true only when the
                            // request is new both locally and centrally.
                            resultado = !ExistRequestOnServer(cLS_Solicitud_Info, ref SolicitudId, ref Estatus, ref IdSolicitud);
                        }
                        else
                        {
                            resultado = false;
                            // For a local match the stored record supplies the IdSolicitud for the
                            // message. GetEstatusEquivalent turns its EstatusAuditaNET into the
                            // status text that is compared below.
                            CLS_SolicitudInfo solicitudInfoLocal = cLS_Solicitud_BAL.GetEntityObject(SolicitudId);
                            IdSolicitud = solicitudInfoLocal.IdSolicitud;
                            Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(solicitudInfoLocal.EstatusAuditaNET);
                        }
                        // In this branch a duplicate logs, shows a message and ends the click, so
                        // the same parameters are not submitted to SAT again.
                        if (!resultado)//ya existe la que se le está pidiendo en la bd
                        {
                            string msg = String.Format("Ya se ha solicitado previamente esta descarga [ IdSolicitud = {0} ], no se pueden enviar nuevamente los mismos parámetros. {1}", IdSolicitud, Environment.NewLine);
                            bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Mensaje, msg);
                            // The status decides only whether a box is shown. "Aceptada" or an
                            // empty status shows it unless the run is automatic, "Descargada" or
                            // "Importada" also shows it unless automatic, and any other status is
                            // only logged. The return applies to every status.
                            if (Estatus == "Aceptada" || Estatus == "")
                            {
                                if (!IsAuto) MessageBox.Show(msg, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                            else if (!IsAuto && (Estatus == "Descargada" || Estatus == "Importada"))
                            {
                                MessageBox.Show(msg, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                            return;
                        }
                        #region Envio y Respuesta de Solicitud Metadata
                        MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");
                        // The send reports through its ref argument: afterwards the object carries
                        // IdSolicitud, CodEstatus and Mensaje, which the log lines read. A
                        // non-empty return string is treated as an error and thrown, which skips
                        // every later block and lands in the catch.
                        string result = CLS_SATWSProcess.SendRequestWSSAT(ref cLS_Solicitud_Info, TipoDescargaMasivaTerceros.Metadata);
                        if (!string.IsNullOrEmpty(result))
                            throw new Exception(result);
                       
                        string mensajeMetadataLog = string.Empty;
                        mensajeMetadataLog += string.Format("IdSolicitud: {0} {1}", cLS_Solicitud_Info.IdSolicitud, Environment.NewLine);
                        mensajeMetadataLog += string.Format("CodEstatus: {0} {1}", cLS_Solicitud_Info.CodEstatus, Environment.NewLine);
                        mensajeMetadataLog += string.Format("Mensaje: {0} {1}", cLS_Solicitud_Info.Mensaje, Environment.NewLine);
                        mensajeMetadataLog += string.Format("Tipo de Solicitud: {0} {1}", cLS_Solicitud_Info.TipoSolicitud, Environment.NewLine);
                        mensajeMetadataLog += string.Format(" {0}", Environment.NewLine); //salto de linea

                        bool reglaLoteDiario = true;
                        // Only the exact string "5000" leads to saving. Any other code, including
                        // null, takes the else branch, which logs the reply and saves nothing.
                        if (cLS_Solicitud_Info.CodEstatus == "5000")
                        {
                            cLS_Solicitud_Info.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Solicitada_SAT;
                            MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");
                            // Save returns the local key, which is stored on the object before the
                            // daily-table update and the central save receive it.
                            cLS_Solicitud_Info.Id = cLS_Solicitud_BAL.Save(cLS_Solicitud_Info);
                            bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Mensaje, string.Format("La solicitud {0} de Tipo {1} tiene el Estatus {2}",
                                cLS_Solicitud_Info.IdSolicitud, cLS_Solicitud_Info.TipoSolicitud, cLS_Solicitud_Info.EstatusAuditaNET));

                            // The daily table is updated only for a request that was sent and
                            // saved, so a rejected reply leaves those records as they were.
                            new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(cLS_Solicitud_Info);
                            MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
                            // A central save that returns zero or less does not undo the local
                            // save. It only adds a warning to the summary text and to the log.
                            int idServer = SaveRequestOnServer(cLS_Solicitud_Info);
                            if (idServer <= 0)
                            {
                                reglaLoteDiario = false;
                                mensajeMetadataLog += String.Format("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                                bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Mensaje, mensajeMetadataLog);
                            }
                        }
                        else
                        {
                            // The reply is logged. With no exception, this branch still counts
                            // toward ExecMonitor below, so the summary box also shows this
                            // not-accepted message.
                            reglaLoteDiario = false;
                            mensajeMetadataLog += String.Format("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                            bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Mensaje, mensajeMetadataLog);
                        }
                        #endregion
                        CloseSplash();
                        // Plain assignment replaces any earlier text, while the later blocks append
                        // with +=. The final summary therefore holds metadata, CFDI and
                        // cancellation text in that order.
                        messageMetadata = mensajeMetadataLog;
                        // ExecMonitor counts the single-request blocks that got past sending in
                        // this click. It suppresses the CFDI overlap prompt, enables the final
                        // summary and, in finally, opens the verification form.
                        ExecMonitor++;
                    }
                    #endregion

                    #region INICIO CFDI
                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                    // The CFDI block runs after the metadata block even when metadata was already
                    // sent, so one click can send both request types for the same form values.
                    if (CFDIcheckEdit.Checked && ISANFA1())
                    {
                        CLS_Solicitud_BAL cLS_Solicitud_BAL = new CLS_Solicitud_BAL();
                        CLS_SolicitudInfo cLS_Solicitud_Info = new CLS_SolicitudInfo()
                        {
                            FechaSolicitud = DateTime.Now,
                            FechaInicial = GetFechaInicial(UsarHorasCheckEdit.Checked),
                            FechaFinal = GetFechaFinal(UsarHorasCheckEdit.Checked),
                            RFCSolicitante = CompanyInfo.Rfc,
                            RFCEmisor = EmisorTextEdit.Text,
                            RFCReceptor = ReceptorTextEdit.Text,
                            TipoSolicitud = "CFDI",
                            EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Solicitada_SAT,
                            ImportClients = ClientescheckEdit.Checked,
                            ImportEmployes = TrabajadorescheckEdit.Checked,
                            ImportProducts = ProductoscheckEdit.Checked,
                            ImportSuppliers = ProovedorescheckEdit.Checked,
                            ImportEmployesProduct = TrabProcheckEdit.Checked,
                            ImportSuplierProduct = ProvProdcheckEdit.Checked,
                            Overwrite = SobrescribirCompcheckEdit.Checked,
                            KeepFiles = MantenerXMLcheckEdit.Checked,
                            VerReporte = VisualizarcheckEdit.Checked
                        };
                        CLS_SatCfdiDiario_BAL cFDI_DIARIO_BLL = new CLS_SatCfdiDiario_BAL();
                        List<CLS_SatCfdiDiarioInfo> cFDI_DIARIOInfos = cFDI_DIARIO_BLL.GetEntityObjectByRankStatus(cLS_Solicitud_Info.FechaInicial, cLS_Solicitud_Info.FechaFinal, TypeRadioGroup.SelectedIndex);
                        // ExecMonitor == 0 adds a rule the other single requests lack. When the
                        // metadata block already ran in this click, the overlap prompt is not
                        // shown a second time.
                        if (!IsAuto && cFDI_DIARIOInfos.Count > 0 && ExecMonitor == 0)
                        {
                            if (!UsarHorasCheckEdit.Checked)
                            {
                                CloseSplash();
                                string msg = "Algunas fechas se encuentran inmersas en solicitudes previas. ¿Desea visualizarlo?\n\nPulse Si para mostrarlas\nPulse No para omitir el mensaje y continuar con el envio de la solicitud";
                                if (MessageBox.Show(msg, "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                                {
                                    xANC440010 view = new xANC440010();
                                    view.SolicitudInfo = cLS_Solicitud_Info;
                                    view.Tipo = TypeRadioGroup.SelectedIndex;
                                    if (view.Tipo == 0) view.Text += " [Emitidos]"; else view.Text += " [Recibidos]";
                                    view.ShowDialog();
                                    // Here IsAuto stays false. This prompt only appears with
                                    // ExecMonitor at zero, and cont is still zero at this point,
                                    // so the finally block does not open the verification form.
                                    return;
                                }
                            } 
                        
                        }

                        MessageToSplash("Enviando solicitud", "Verificando su existencia");
                        int SolicitudId = 0;
                        string Estatus = string.Empty;
                        string IdSolicitud = string.Empty;
                        bool resultado = true;

                        SolicitudId = cLS_Solicitud_BAL.SolicitudExist(cLS_Solicitud_Info);
                        if (SolicitudId == 0)
                        {
                            resultado = !ExistRequestOnServer(cLS_Solicitud_Info, ref SolicitudId, ref Estatus, ref IdSolicitud);
                        }
                        else
                        {
                            resultado = false;
                            CLS_SolicitudInfo solicitudInfoLocal = cLS_Solicitud_BAL.GetEntityObject(SolicitudId);
                            IdSolicitud = solicitudInfoLocal.IdSolicitud;
                            Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(solicitudInfoLocal.EstatusAuditaNET);
                        }
                        if (!resultado)//ya existe la que se le está pidiendo en la bd
                        {
                            string msg = String.Format("Ya se ha solicitado previamente esta descarga [IdSolicitud = {0}], no se pueden enviar nuevamente los mismos parámetros. {1}", IdSolicitud, Environment.NewLine);
                            bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Mensaje, msg);
                            // A CFDI duplicate is also written through
                            // CLS_Bitacora_BAL.pushBitacoraSAT, in addition to the user log above.
                            // The metadata and cancellation duplicates use only the user log.
                            CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", "Prueba", "", 0, msg, cLS_Solicitud_Info.TipoSolicitud.ToString(), "");
                            if (Estatus == "Aceptada" || Estatus == "")
                            {
                                if (!IsAuto) MessageBox.Show(msg, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                            else if (!IsAuto && (Estatus == "Descargada" || Estatus == "Importada"))
                            {
                                // For a request already downloaded or imported, the text gains a
                                // Yes/No question about recovering the files from their backups.
                                // The answer decides whether a recovery record is written.
                                msg += "Sin embargo tiene la posibilidad de recuperar sus comprobantes entre sus respaldos (1. Directorio en disco, 2. Respaldo de Zip en BD Local, 3. Respaldo de Zip en BD Central). \n";
                                msg += "¿Desea intentar recuperar la información de sus comprobantes en este momento? \n";
                                msg += "Presione Si, para tener esta solicitud en modo de recuperación, y verlo disponible en las descargas. \n";
                                msg += "Presione No, para continuar sin acciones. ";
                                if (MessageBox.Show(msg, "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                                {
                                    // Yes stores a local record in the Recuperando status with the
                                    // earlier IdSolicitud, so nothing is sent to SAT. The record
                                    // then updates the daily table the way an accepted request
                                    // does. No does nothing further, and both answers end the
                                    // click.
                                    cLS_Solicitud_Info.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Recuperando;
                                    cLS_Solicitud_Info.IdSolicitud = IdSolicitud;
                                    cLS_Solicitud_Info.Id = cLS_Solicitud_BAL.Save(cLS_Solicitud_Info);
                                    new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(cLS_Solicitud_Info);
                                    MessageBox.Show("Solicitud en modo de recuperación, puede ejecutarlo desde la ventana de descarags.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                                }

                            }
                            // A duplicate CFDI request always ends the click here, so none of the
                            // later blocks run. The metadata and cancellation branches do the
                            // same.
                            return;
                        }
                        #region Envio y Respuesta de Solicitud CFDI
                        MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");
                        // This is the same send as the metadata block, but with
                        // TipoDescargaMasivaTerceros.CFDI. A non-empty reply string again ends the
                        // click through the catch.
                        string result = CLS_SATWSProcess.SendRequestWSSAT(ref cLS_Solicitud_Info, TipoDescargaMasivaTerceros.CFDI);
                        if (!string.IsNullOrEmpty(result))
                            throw new Exception(result);
                        
                        string mensajeMetadataLog = string.Empty;
                        mensajeMetadataLog += string.Format("IdSolicitud: {0} {1}", cLS_Solicitud_Info.IdSolicitud, Environment.NewLine);
                        mensajeMetadataLog += string.Format("CodEstatus: {0} {1}", cLS_Solicitud_Info.CodEstatus, Environment.NewLine);
                        mensajeMetadataLog += string.Format("Mensaje: {0} {1}", cLS_Solicitud_Info.Mensaje, Environment.NewLine);
                        mensajeMetadataLog += string.Format("Tipo de Solicitud: {0} {1}", cLS_Solicitud_Info.TipoSolicitud, Environment.NewLine);


                        bool reglaLoteDiario = true;
                        if (cLS_Solicitud_Info.CodEstatus == "5000")
                        {
                            cLS_Solicitud_Info.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Solicitada_SAT;
                            MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");
                            cLS_Solicitud_Info.Id = cLS_Solicitud_BAL.Save(cLS_Solicitud_Info);
                            bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Mensaje, string.Format("La solicitud {0} de Tipo {1} tiene el Estatus {2}",
                                cLS_Solicitud_Info.IdSolicitud, cLS_Solicitud_Info.TipoSolicitud, cLS_Solicitud_Info.EstatusAuditaNET));

                            new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(cLS_Solicitud_Info);
                            MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
                            int idServer = SaveRequestOnServer(cLS_Solicitud_Info);
                            if (idServer <= 0)
                            {
                                reglaLoteDiario = false;
                                mensajeMetadataLog += String.Format("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                                bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Mensaje, mensajeMetadataLog);
                            }
                        }
                        else
                        {
                            reglaLoteDiario = false;
                            mensajeMetadataLog += String.Format("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                            bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Mensaje, mensajeMetadataLog);
                        }
                        #endregion
                        CloseSplash();



                        // Appending after the metadata text keeps both replies in one summary.
                        // When only CFDI ran, messageMetadata starts empty because the previous
                        // click's finally block cleared it.
                        messageMetadata += mensajeMetadataLog;
                        ExecMonitor++;
                        bEnableEvents = false;
                    }
                    #endregion
                    #endregion

                    #region Verificacion Cancelado

                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                    // The cancellation check is gated only by its check box, without ISANFA1(),
                    // and it can run in the same click after both earlier blocks.
                    if (this.VerifyCancelCheckEdit.Checked)
                    {
                        CLS_Solicitud_BAL cLS_Solicitud_BAL = new CLS_Solicitud_BAL();
                        // The request is typed "Metadata" and differs from the metadata block's
                        // object only by VerifyCancel, taken from the same check box that gates
                        // this block.
                        CLS_SolicitudInfo cLS_Solicitud_Info = new CLS_SolicitudInfo
                        {
                            FechaSolicitud = DateTime.Now,
                            FechaInicial = InicialDateEdit.DateTime,
                            FechaFinal = FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1),
                            RFCSolicitante = CompanyInfo.Rfc,
                            RFCEmisor = EmisorTextEdit.Text,
                            RFCReceptor = ReceptorTextEdit.Text,
                            TipoSolicitud = "Metadata",
                            EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Solicitada_SAT,
                            ImportClients = ClientescheckEdit.Checked,
                            ImportEmployes = TrabajadorescheckEdit.Checked,
                            ImportProducts = ProductoscheckEdit.Checked,
                            ImportSuppliers = ProovedorescheckEdit.Checked,
                            ImportEmployesProduct = TrabProcheckEdit.Checked,
                            ImportSuplierProduct = ProvProdcheckEdit.Checked,
                            Overwrite = SobrescribirCompcheckEdit.Checked,
                            KeepFiles = MantenerXMLcheckEdit.Checked,
                            VerReporte = VisualizarcheckEdit.Checked,
                            VerifyCancel = VerifyCancelCheckEdit.Checked
                        };
                        //Se revisa el total de registros de solicitudes
                        CLS_SatCfdiDiario_BAL cFDI_DIARIO_BLL = new CLS_SatCfdiDiario_BAL();
                        List<CLS_SatCfdiDiarioInfo> cFDI_DIARIOInfos = cFDI_DIARIO_BLL.GetEntityObjectByRankStatus(cLS_Solicitud_Info.FechaInicial, cLS_Solicitud_Info.FechaFinal, TypeRadioGroup.SelectedIndex);
                        if (!IsAuto && cFDI_DIARIOInfos.Count > 0) 
                        {                          
                            if (!UsarHorasCheckEdit.Checked)
                            {
                                CloseSplash();
                                string msg = "Algunas fechas se encuentran inmersas en solicitudes previas. ¿Desea visualizarlo?\n\nPulse Si para mostrarlas\nPulse No para omitir el mensaje y continuar con el envio de la solicitud";
                                if (MessageBox.Show(msg, "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                                {
                                    xANC440010 view = new xANC440010();
                                    view.SolicitudInfo = cLS_Solicitud_Info;
                                    view.Tipo = TypeRadioGroup.SelectedIndex;
                                    if (view.Tipo == 0) view.Text += " [Emitidos]"; else view.Text += " [Recibidos]";
                                    view.ShowDialog();
                                    // As in the metadata block, choosing to view the overlap sets
                                    // IsAuto, so the finally block opens the verification form and
                                    // closes this form.
                                    IsAuto = true;
                                    return;
                                }
                            } 

                            
                        }


                        MessageToSplash("Enviando solicitud", "Verificando su existencia");
                        int SolicitudId = 0;
                        string Estatus = string.Empty;
                        string IdSolicitud = string.Empty;
                        bool resultado = true;

                        SolicitudId = cLS_Solicitud_BAL.SolicitudExist(cLS_Solicitud_Info);
                        if (SolicitudId == 0)
                        {
                            resultado = !ExistRequestOnServer(cLS_Solicitud_Info, ref SolicitudId, ref Estatus, ref IdSolicitud);
                        }
                        else
                        {
                            resultado = false;
                            CLS_SolicitudInfo solicitudInfoLocal = cLS_Solicitud_BAL.GetEntityObject(SolicitudId);
                            IdSolicitud = solicitudInfoLocal.IdSolicitud;
                            Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(solicitudInfoLocal.EstatusAuditaNET);
                        }
                        // Same rule as the metadata branch: a duplicate is reported and the
                        // click ends without sending.
                        if (!resultado)//ya existe la que se le está pidiendo en la bd
                        {
                            string msg = String.Format("Ya se ha solicitado previamente esta descarga [ IdSolicitud = {0} ], no se pueden enviar nuevamente los mismos parámetros. {1}", IdSolicitud, Environment.NewLine);
                            bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Mensaje, msg);
                            if (Estatus == "Aceptada" || Estatus == "")
                            {
                                if (!IsAuto) MessageBox.Show(msg, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                            else if (!IsAuto && (Estatus == "Descargada" || Estatus == "Importada"))
                            {
                                MessageBox.Show(msg, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                            return;
                        }
                        #region Envio y Respuesta de Solicitud Metadata
                        MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");
                        // The result of the cancellation send is checked against empty the way
                        // the other sends are. Acceptance is then judged by CodEstatus below.
                        string result = ExecEnviarSolicitudCancel(ref cLS_Solicitud_Info);
                        if (!string.IsNullOrEmpty(result))
                            throw new Exception(result);
                      
                        string mensajeMetadataLog = string.Empty;
                        mensajeMetadataLog += string.Format("IdSolicitud: {0} {1}", cLS_Solicitud_Info.IdSolicitud, Environment.NewLine);
                        mensajeMetadataLog += string.Format("CodEstatus: {0} {1}", cLS_Solicitud_Info.CodEstatus, Environment.NewLine);
                        mensajeMetadataLog += string.Format("Mensaje: {0} {1}", cLS_Solicitud_Info.Mensaje, Environment.NewLine);
                        mensajeMetadataLog += string.Format("Tipo de Solicitud: {0} {1}", cLS_Solicitud_Info.TipoSolicitud, Environment.NewLine);
                        mensajeMetadataLog += string.Format(" {0}", Environment.NewLine); //salto de linea

                        bool reglaLoteDiario = true;
                        // Acceptance again requires "5000". The save steps match the metadata
                        // block, and the saved object carries the VerifyCancel flag.
                        if (cLS_Solicitud_Info.CodEstatus == "5000")
                        {
                            cLS_Solicitud_Info.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Solicitada_SAT;
                            MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");
                            cLS_Solicitud_Info.Id = cLS_Solicitud_BAL.Save(cLS_Solicitud_Info);
                            bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Mensaje, string.Format("La solicitud {0} de Tipo {1} tiene el Estatus {2}",
                                cLS_Solicitud_Info.IdSolicitud, cLS_Solicitud_Info.TipoSolicitud, cLS_Solicitud_Info.EstatusAuditaNET));

                            new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(cLS_Solicitud_Info);
                            MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
                            int idServer = SaveRequestOnServer(cLS_Solicitud_Info);
                            if (idServer <= 0)
                            {
                                reglaLoteDiario = false;
                                mensajeMetadataLog += String.Format("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                                bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Mensaje, mensajeMetadataLog);
                            }
                        }
                        else
                        {
                            reglaLoteDiario = false;
                            mensajeMetadataLog += String.Format("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                            bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Mensaje, mensajeMetadataLog);
                        }
                        #endregion

                        CloseSplash();
                        // Appending puts the cancellation reply after any metadata and CFDI text
                        // in the summary.
                        messageMetadata += mensajeMetadataLog;
                        ExecMonitor++;
                    }

                    #endregion

                    #region Envio y Respuesta de Solicitud CFDI con combobox rango de solicitudes
                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                    // EditValue decides whether this block runs, while the manual hour step below
                    // is computed from the Text of the same combo. A null EditValue converts to 0
                    // and skips the block. A value that cannot be converted throws and ends the
                    // click in the catch.
                    if (Convert.ToInt32(Num_SolitudescomboBoxEdit.EditValue) > 0)
                    {
                        var numeroCeros = 0;
                        var numeroInicializador = 1;

                        // The list holds every day from the start date to the end date inclusive.
                        // A start of day D and an end of D+2 give Days = 2, a count of 3, and the
                        // days D, D+1 and D+2. Days drops partial days. An end one day before the
                        // start gives an empty list, and an earlier end gives a negative count,
                        // which Enumerable.Range rejects with ArgumentOutOfRangeException.
                        List<DateTime> fechas = Enumerable.Range(numeroCeros, numeroInicializador + FinalDateEdit.DateTime.Subtract(this.InicialDateEdit.DateTime).Days)
                                .Select(incremento => this.InicialDateEdit.DateTime.AddDays(incremento))
                                .ToList();
                       
                            MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                        
                         #region MetaData

                        // Metadata is delegated to SolicitudMetadadaANFA3_4 once for the whole
                        // range, not once per day. Only the CFDI requests are split by day.
                        if (MetadatacheckEdit.Checked)
                        {
                            SolicitudMetadadaANFA3_4(bitacora);
                        }
                        #endregion

                        #region CFDI
                        if (CFDIcheckEdit.Checked)
                        {
                            MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                            // Each day in the inclusive list gets its own set of slices, so a
                            // three-day range with a step of 6 hours makes 12 calls.
                            foreach (DateTime day in fechas)
                            {
                                int horasPorSolicitud;
                                // In automatic mode the step comes from NumParticiones instead of
                                // the combo, so the combo's text matters only for manual runs.
                                if (IsAuto)
                                {
                                    horasPorSolicitud = NumParticiones;
                                }
                                else 
                                {
                                    // Integer division sets the step. Four requests per day give
                                    // 24 / 4 = 6 hours. Five give 4, so five yields six slices
                                    // starting at 0, 4, 8, 12, 16 and 20.
                                    horasPorSolicitud = 24 / Convert.ToInt32(Num_SolitudescomboBoxEdit.Text);
                                }
                                MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                                var dia = Convert.ToDateTime(day.ToString());
                                int i = 0;
                                int horaInicio = 0;
                                // The loop walks start hours from 0 to 23 in steps of
                                // horasPorSolicitud. A step of 6 gives calls at hours 0, 6, 12 and
                                // 18, and the next value, 24, ends the loop.
                                while (i <= 23)
                                {
                                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                                    // horaInicio follows i, so each iteration receives its own
                                    // start hour and the block size.
                                    horaInicio = i;
                                    SolicitudCFDIANFA3_4(dia, horasPorSolicitud, horaInicio, bitacora);

                                    i += horasPorSolicitud;
                                    // significa que solo habrá una solicitud por día.
                                    if (Num_SolitudescomboBoxEdit.Text=="1")
                                    {
                                        // With a text of "1" the step is 24, so i reaches 25 here
                                        // and the loop makes exactly one call per day.
                                        i++;
                                    }

                                }
                            }
                            #endregion
                        }
                    }

                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                    // The minute-based split runs independently of the hour-based one. With both
                    // controls set, one click sends both sets of requests for the same days.
                    if (Convert.ToInt32(SegundosSpinEdit.EditValue) > 0)
                    {
                        var numeroCeros = 0;
                        var numeroInicializador = 1;

                        List<DateTime> fechas = Enumerable.Range(numeroCeros, numeroInicializador + FinalDateEdit.DateTime.Subtract(this.InicialDateEdit.DateTime).Days)
                                .Select(incremento => this.InicialDateEdit.DateTime.AddDays(incremento))
                                .ToList();

                        #region MetaData
                        if (MetadatacheckEdit.Checked)
                        {
                            MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                            SolicitudMetadadaANFA3_4(bitacora);
                        }
                        #endregion

                        #region CFDI
                        if (CFDIcheckEdit.Checked)
                        {
                            MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                            // With the same three-day range and a step of 60, this loop makes 72
                            // calls.
                            foreach (DateTime day in fechas)
                        {
                                // The step comes from the spin edit's Text, while the gate above
                                // used its EditValue. The value is passed to SolicitudCFDIANFA3_4
                                // as the slice size.
                                var horasPorSolicitud = Convert.ToInt32(SegundosSpinEdit.Text);
                                MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                                var dia = Convert.ToDateTime(day.ToString());
                                int i = 0;
                                int horaInicio = 0;
                                // The bound 1439 equals 24 × 60 − 1. With a step of 60 the loop
                                // starts slices at 0, 60, …, 1380, giving 24 calls per day. With a
                                // step of 1440 or more it makes a single call.
                                while (i <= 1439)
                                {
                                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                                    horaInicio = i;
                                    SolicitudCFDIANFA3_4(dia, horasPorSolicitud, horaInicio, bitacora);

                                    i += horasPorSolicitud;
                                }
                            }
                        }
                        #endregion
                    }

                    #endregion

                    #region Envio y Respuesta de Solicitud por rango RFC
                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                    // Any of the four check boxes starts this loop. RFCCheckEdit also decides
                    // where each row's RFCs come from.
                    if (HoraCheckEdit.Checked == true || MinCheckEdit.Checked == true || SegCheckEdit.Checked == true || RFCCheckEdit.Checked == true)
                    {
                        int contInt = 0;
                        // The table must provide Hora_Inicio and Hora_Fin columns, plus RFCeMISOR
                        // and RfcReceptor when RFCCheckEdit is ticked. A null table shows a
                        // message instead of sending.
                        DataTable tabla = GetRfcAndFhaEmision(InicialDateEdit.DateTime, FinalDateEdit.DateTime);
                        if (tabla != null)
                        {
                            foreach (DataRow x in tabla.Rows)
                            {
                                contInt += 1;
                                CLS_Solicitud_BAL cLS_Solicitud_BAL = new CLS_Solicitud_BAL();
                                // The splash shows the row total first and the running row number
                                // second, with the shared error count underneath. For row 3 of 10
                                // it reads "Enviando 10/ 3".
                                MessageToSplash(string.Format("Enviando {0}/ {1}", tabla.Rows.Count, contInt), string.Format("Error {0}", Num_Errors));

                                // Each row supplies its own exact range, so the day-end arithmetic
                                // used by the single requests is not applied here.
                                DateTime dia1 = Convert.ToDateTime(x["Hora_Inicio"].ToString());
                                DateTime dia2 = Convert.ToDateTime(x["Hora_Fin"].ToString());
                                CLS_SolicitudInfo cLS_Solicitud_Info = new CLS_SolicitudInfo()
                                {
                                    FechaSolicitud = DateTime.Now,
                                    FechaInicial = dia1,
                                    FechaFinal = dia2,
                                    RFCSolicitante = CompanyInfo.Rfc,
                                    RFCEmisor = RFCCheckEdit.Checked == true ? x["RFCeMISOR"].ToString() : EmisorTextEdit.Text,
                                    RFCReceptor = RFCCheckEdit.Checked == true ? x["RfcReceptor"].ToString() : ReceptorTextEdit.Text,
                                    TipoSolicitud = "CFDI",
                                    EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Solicitada_SAT,
                                    ImportClients = ClientescheckEdit.Checked,
                                    ImportEmployes = TrabajadorescheckEdit.Checked,
                                    ImportProducts = ProductoscheckEdit.Checked,
                                    ImportSuppliers = ProovedorescheckEdit.Checked,
                                    ImportEmployesProduct = TrabProcheckEdit.Checked,
                                    ImportSuplierProduct = ProvProdcheckEdit.Checked,
                                    Overwrite = SobrescribirCompcheckEdit.Checked,
                                    KeepFiles = MantenerXMLcheckEdit.Checked,
                                    VerReporte = VisualizarcheckEdit.Checked
                                };
                                CLS_SatCfdiDiario_BAL cFDI_DIARIO_BLL = new CLS_SatCfdiDiario_BAL();
                                List<CLS_SatCfdiDiarioInfo> cFDI_DIARIOInfos = cFDI_DIARIO_BLL.GetEntityObjectByRankStatus(cLS_Solicitud_Info.FechaInicial, cLS_Solicitud_Info.FechaFinal, TypeRadioGroup.SelectedIndex);
                                MessageToSplash(string.Format("Enviando {0}/ {1}", tabla.Rows.Count, contInt), string.Format("Error {0}", Num_Errors));
                                int SolicitudId = 0;
                                string Estatus = string.Empty;
                                string IdSolicitud = string.Empty;
                                bool resultado = true;

                                SolicitudId = cLS_Solicitud_BAL.SolicitudExist(cLS_Solicitud_Info);
                                if (SolicitudId == 0)
                                    resultado = !ExistRequestOnServer(cLS_Solicitud_Info, ref SolicitudId, ref Estatus, ref IdSolicitud);
                                else
                                {
                                    resultado = false;
                                    CLS_SolicitudInfo solicitudInfoLocal = cLS_Solicitud_BAL.GetEntityObject(SolicitudId);
                                    IdSolicitud = solicitudInfoLocal.IdSolicitud;
                                    Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(solicitudInfoLocal.EstatusAuditaNET);
                                }
                                if (!resultado) //ya existe la que se le está pidiendo en la bd
                                {
                                    // A duplicate row is skipped without a message or a log entry,
                                    // and the loop moves on to the next row.
                                    continue;
                                }

                                MessageToSplash(string.Format("Enviando {0}/ {1}", tabla.Rows.Count, contInt), string.Format("Error {0}", Num_Errors));
                                // Rows are sent one by one as CFDI requests. The catch is reached
                                // only through the error limit below, so a single failed reply
                                // does not stop the batch.
                                string resultado3_3 = CLS_SATWSProcess.SendRequestWSSAT(ref cLS_Solicitud_Info, TipoDescargaMasivaTerceros.CFDI);
                                if (!string.IsNullOrEmpty(resultado3_3))
                                {
                                    Num_Errors += 1;
                                    // The limit is crossed on the 301st failed send counted across
                                    // this loop and the UUID loop. That reply's text becomes the
                                    // exception message shown by the catch.
                                    if (Num_Errors > 300)
                                    {
                                        throw new Exception(resultado3_3);
                                    }
                                    continue;
                                }
                                bool reglaLoteDiario3_3 = true;

                                // Only "5000" saves. Other codes skip the row silently, and cont
                                // rises only for rows that were saved.
                                if (cLS_Solicitud_Info.CodEstatus == "5000")
                                {
                                    cLS_Solicitud_Info.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Solicitada_SAT;
                                    MessageToSplash(string.Format("Enviando {0}/ {1}", tabla.Rows.Count, contInt), string.Format("Error {0}", Num_Errors));
                                    // The local save comes before the daily update and the central
                                    // save, as in the single requests, so the Id is set when they
                                    // run.
                                    cLS_Solicitud_Info.Id = cLS_Solicitud_BAL.Save(cLS_Solicitud_Info);

                                    // Actualizo el estatus de la información, lo que evitará la descarga posterior, por la validación que es con estatus objeto
                                    new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(cLS_Solicitud_Info);

                                    MessageToSplash(string.Format("Enviando {0}/ {1}", tabla.Rows.Count, contInt), string.Format("Error {0}", Num_Errors));
                                    int idServer = SaveRequestOnServer(cLS_Solicitud_Info);
                                    if (idServer <= 0)
                                    {
                                        reglaLoteDiario3_3 = false;
                                    }
                                    // cont rises even when the central save failed, because the
                                    // local save has already happened.
                                    cont++;
                                }
                                else { continue; }
                            }
                        }
                        else
                        {
                            MessageBox.Show("No se encontraron Registros para las Solicitudes");
                        }
                    }
                    #endregion                    

                    #region Envio y Respuesta de Solicitud CFDI con rago de uuid
                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                    // Either check box or a non-empty UUID text starts this loop, and the UUID
                    // text also chooses where the rows come from.
                    if (XMetadatosCheckEdit.Checked == true || GlobalesCheckEdit.Checked == true || UUIDTextEdit.Text != string.Empty)
                    {
                        int contInt = 0;
                        // With UUID text the rows come from GetListUUIDs. Without it they come
                        // from GetRfcAndFhaEmision over the chosen range. Either way, each row
                        // must have the UUID column read below.
                        DataTable tabla = string.IsNullOrEmpty(UUIDTextEdit.Text) ? GetRfcAndFhaEmision(InicialDateEdit.DateTime, FinalDateEdit.DateTime) : GetListUUIDs(UUIDTextEdit.Text);
                        if (tabla != null)
                        {
                            foreach (DataRow x in tabla.Rows)
                            {
                                contInt += 1;
                                CLS_Solicitud_BAL cLS_Solicitud_BAL = new CLS_Solicitud_BAL();
                                MessageToSplash(string.Format("Enviando {0}/ {1}", tabla.Rows.Count, contInt), string.Format("Error {0}", Num_Errors));

                                // Every row shares the same form range and RFCs. Only the UUID
                                // passed to ExecEnviarSolicitud differs between rows.
                                CLS_SolicitudInfo cLS_Solicitud_Info = new CLS_SolicitudInfo()
                                {
                                    FechaSolicitud = DateTime.Now,
                                    FechaInicial = InicialDateEdit.DateTime,
                                    FechaFinal = FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1),
                                    RFCSolicitante = CompanyInfo.Rfc,
                                    RFCEmisor = EmisorTextEdit.Text,
                                    RFCReceptor = ReceptorTextEdit.Text,
                                    TipoSolicitud = "CFDI",
                                    EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Solicitada_SAT,
                                    ImportClients = ClientescheckEdit.Checked,
                                    ImportEmployes = TrabajadorescheckEdit.Checked,
                                    ImportProducts = ProductoscheckEdit.Checked,
                                    ImportSuppliers = ProovedorescheckEdit.Checked,
                                    ImportEmployesProduct = TrabProcheckEdit.Checked,
                                    ImportSuplierProduct = ProvProdcheckEdit.Checked,
                                    Overwrite = SobrescribirCompcheckEdit.Checked,
                                    KeepFiles = MantenerXMLcheckEdit.Checked,
                                    VerReporte = VisualizarcheckEdit.Checked
                                };
                                CLS_SatCfdiDiario_BAL cFDI_DIARIO_BLL = new CLS_SatCfdiDiario_BAL();
                                List<CLS_SatCfdiDiarioInfo> cFDI_DIARIOInfos = cFDI_DIARIO_BLL.GetEntityObjectByRankStatus(cLS_Solicitud_Info.FechaInicial, cLS_Solicitud_Info.FechaFinal, TypeRadioGroup.SelectedIndex);
                                MessageToSplash(string.Format("Enviando {0}/ {1}", tabla.Rows.Count, contInt), string.Format("Error {0}", Num_Errors));
                                int SolicitudId = 0;
                                string Estatus = string.Empty;
                                string IdSolicitud = string.Empty;
                                bool resultado = true;

                                MessageToSplash(string.Format("Enviando {0}/ {1}", tabla.Rows.Count, contInt), string.Format("Error {0}", Num_Errors));
                                // This loop has no existence check before the send, unlike the RFC
                                // loop, so every row reaches ExecEnviarSolicitud with its UUID.
                                // Failures count toward the shared limit of 300.
                                string resultado3_3 = ExecEnviarSolicitud(ref cLS_Solicitud_Info, x["UUID"].ToString());
                                if (!string.IsNullOrEmpty(resultado3_3))
                                {
                                    Num_Errors += 1;
                                    if (Num_Errors > 300)
                                    {
                                        throw new Exception(resultado3_3);
                                    }
                                    continue;
                                }
                                bool reglaLoteDiario3_3 = true;

                                if (cLS_Solicitud_Info.CodEstatus == "5000")
                                {
                                    cLS_Solicitud_Info.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Solicitada_SAT;
                                    MessageToSplash(string.Format("Enviando {0}/ {1}", tabla.Rows.Count, contInt), string.Format("Error {0}", Num_Errors));
                                    cLS_Solicitud_Info.Id = cLS_Solicitud_BAL.Save(cLS_Solicitud_Info);

                                    // Actualizo el estatus de la información, lo que evitará la descarga posterior, por la validación que es con estatus objeto
                                    new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(cLS_Solicitud_Info);

                                    MessageToSplash(string.Format("Enviando {0}/ {1}", tabla.Rows.Count, contInt), string.Format("Error {0}", Num_Errors));
                                    int idServer = SaveRequestOnServer(cLS_Solicitud_Info);
                                    if (idServer <= 0)
                                    {
                                        reglaLoteDiario3_3 = false;
                                    }
                                    // As in the RFC loop, cont counts each saved row, which later
                                    // lets the finally block open the verification form.
                                    cont++;
                                }
                                else { continue; }
                            }
                        }
                        else
                        {
                            MessageBox.Show("No se encontraron Registros para las Solicitudes");
                        }
                    }
                    #endregion                    
                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                    // The payroll-complement request runs whenever the combo holds anything other
                    // than "No seleccionado", and its text is passed to ExecEnviarSolicitudNom.
                    if (ComplementoNominacomboBoxEdit.EditValue.ToString() != "No seleccionado")
                    {

                        CLS_Solicitud_BAL cLS_Solicitud_BAL = new CLS_Solicitud_BAL();
                        CLS_SolicitudInfo cLS_Solicitud_Info = new CLS_SolicitudInfo()
                        {
                            FechaSolicitud = DateTime.Now,
                            FechaInicial = InicialDateEdit.DateTime,
                            FechaFinal = FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1),
                            RFCSolicitante = CompanyInfo.Rfc,
                            RFCEmisor = EmisorTextEdit.Text,
                            RFCReceptor = ReceptorTextEdit.Text,
                            TipoSolicitud = "CFDI",
                            EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Solicitada_SAT,
                            ImportClients = ClientescheckEdit.Checked,
                            ImportEmployes = TrabajadorescheckEdit.Checked,
                            ImportProducts = ProductoscheckEdit.Checked,
                            ImportSuppliers = ProovedorescheckEdit.Checked,
                            ImportEmployesProduct = TrabProcheckEdit.Checked,
                            ImportSuplierProduct = ProvProdcheckEdit.Checked,
                            Overwrite = SobrescribirCompcheckEdit.Checked,
                            KeepFiles = MantenerXMLcheckEdit.Checked,
                            VerReporte = VisualizarcheckEdit.Checked
                        };
                        CLS_SatCfdiDiario_BAL cFDI_DIARIO_BLL = new CLS_SatCfdiDiario_BAL();
                        List<CLS_SatCfdiDiarioInfo> cFDI_DIARIOInfos = cFDI_DIARIO_BLL.GetEntityObjectByRankStatus(cLS_Solicitud_Info.FechaInicial, cLS_Solicitud_Info.FechaFinal, TypeRadioGroup.SelectedIndex);

                        int SolicitudId = 0;
                        string Estatus = string.Empty;
                        string IdSolicitud = string.Empty;
                        bool resultado = true;


                        #region Envio y Respuesta de Solicitud Metadata
                        MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");
                        // The send happens without the overlap prompt or the existence check used
                        // by the single requests above. A non-empty reply string ends the click
                        // through the catch.
                        string result = ExecEnviarSolicitudNom(ref cLS_Solicitud_Info, ComplementoNominacomboBoxEdit.Text);
                        if (!string.IsNullOrEmpty(result))
                            throw new Exception(result);

                        string mensajeMetadataLog = string.Empty;
                        mensajeMetadataLog += string.Format("IdSolicitud: {0} {1}", cLS_Solicitud_Info.IdSolicitud, Environment.NewLine);
                        mensajeMetadataLog += string.Format("CodEstatus: {0} {1}", cLS_Solicitud_Info.CodEstatus, Environment.NewLine);
                        mensajeMetadataLog += string.Format("Mensaje: {0} {1}", cLS_Solicitud_Info.Mensaje, Environment.NewLine);

                        bool reglaLoteDiario = true;
                        if (cLS_Solicitud_Info.CodEstatus == "5000")
                        {
                            cLS_Solicitud_Info.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Solicitada_SAT;
                            MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");
                            cLS_Solicitud_Info.Id = cLS_Solicitud_BAL.Save(cLS_Solicitud_Info);

                            new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(cLS_Solicitud_Info);
                            MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
                            int idServer = SaveRequestOnServer(cLS_Solicitud_Info);
                            if (idServer <= 0)
                            {
                                reglaLoteDiario = false;
                                mensajeMetadataLog += String.Format("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                            }
                            // This block leaves ExecMonitor and messageMetadata unchanged, so its
                            // reply never appears in the summary. cont is its only effect on the
                            // rest of the click, and it makes the finally block open the
                            // verification form.
                            cont++;
                        }
                        else
                        {
                            reglaLoteDiario = false;
                            mensajeMetadataLog += String.Format("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                        }
                        #endregion
                        CloseSplash();
                        bEnableEvents = false;



                    }
                    // The summary appears only in manual mode and only when a single-request block
                    // ran. A block that returned early never reaches this line, so no summary is
                    // shown for that click.
                    if (!IsAuto && ExecMonitor !=0)  MessageBox.Show(messageMetadata, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }

            }
            catch (Exception ex)
            {
                // Any exception, including a send reply thrown as one, closes the splash and shows
                // its message prefixed with the handler name. Blocks after the failing one do not
                // run.
                CloseSplash();
                MessageBox.Show("SubmitBarButtonItem_ItemClick: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                // The condition equals ExecMonitor != 0 || IsAuto || cont > 0. The verification
                // form opens after any single-request block, in every automatic run, or when a
                // loop or the payroll block saved at least one request. For example, a manual
                // click whose only request was a duplicate leaves both counters at 0, so the form
                // stays closed.
                if (!(ExecMonitor == 0 && !IsAuto) || cont > 0)
                {
                    LaunchVerifyForm();
                }
                // The shared state is reset on every exit, so the next click starts with
                // ExecMonitor at 0 and an empty summary.
                ExecMonitor = 0;
                // ClearControls and LoadData also run after a failed validation or an exception,
                // so the form is reset however the click ended.
                ClearControls();
                LoadData();
                messageMetadata = string.Empty;
                this.Cursor = Cursors.Default;
                // Events are re-enabled only after the controls have been cleared and reloaded
                // above, so code that checks bEnableEvents does not react to those changes.
                bEnableEvents = true;
                CloseSplash();// cerrar ventana progreso
                // In automatic mode the form closes after every click, including one that returned
                // early or ended in the catch.
                if (IsAuto) this.Close();
            }
        }
    }
}
