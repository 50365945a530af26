/*
 * Sends one request to the SAT web service to download CFDI invoices, issued or received, for the
 * company over a date range, and records the request once it is accepted. EnviarSolicitud loads
 * the company and the general configuration, works out the RFCs and dates, and validates them with
 * IsFormValid and IsRankValid. It then rejects the range if a matching request already exists
 * locally or on the central server, calls the web service, and saves an accepted request both
 * locally and centrally. Every step is appended to a daily log file, and the last feedback message
 * is kept so the Server Zero client can report progress when it asks.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Xml.Linq;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    public class CLS_EnvioSolicitud
    {
        /// <summary>
        /// Created with the instance; CompanyInfo and GeneralConfigInfo are loaded fresh by each
        /// EnviarSolicitud call, and the validation methods read them, so they must run only after
        /// that loading.
        /// </summary>
        private CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();
        private CLS_CompaniaInfo CompanyInfo;
        private CLS_GeneralConfig_Info GeneralConfigInfo;
        /// <summary>
        /// Created by ServerZeroConnect; remains null until then, which ServerZeroDisconnect checks
        /// before disconnecting.
        /// </summary>
        private PROCNASA.BusinessLayer.CLS_ServerZeroClient SZCliente;
        /// <summary>
        /// Holds the trimmed text of the last Log call made with IsFeedBack true, and is returned
        /// as the Description of responses to Server Zero requests.
        /// </summary>
        private string ServerZeroFeedBack;
        /// <summary>
        /// Only one of RFCEmisor and RFCReceptor is assigned the company RFC, chosen by Tipo in
        /// EnviarSolicitud; the other keeps whatever value it already had.
        /// </summary>
        private string RFCEmisor;
        private string RFCReceptor;

        /// <summary>
        /// Used as given only when DiasAnterioresAyer is zero or less; otherwise EnviarSolicitud
        /// overwrites both dates from today's date.
        /// </summary>
        public DateTime FechaInicial { get; set; }
        public DateTime FechaFinal { get; set; }
        /// <summary>
        /// IsFormValid accepts only values from Emitidos through Recibidos; any other value is
        /// rejected.
        /// </summary>
        public CLS_SatCfdiDiarioInfo.Tipo Tipo { get; set; }

        /// <summary>
        /// Sobreescribir and MantenerXML are copied unchanged into the request's Overwrite and
        /// KeepFiles flags.
        /// </summary>
        public bool Sobreescribir { get; set; }
        public bool MantenerXML { get; set; }

        public int DiasAnterioresAyer { get; set; }
        public bool SoloUltimoDia { get; set; }
        public bool dontOpenMonitor { get; set; }
        /// <summary>
        /// Base folder under which Log creates the AuditaNetTMP folder that holds the log files.
        /// </summary>
        public string ExecutionPath { get; set; }
        

        private string m_ServerZeroResult;
        public string ServerZeroResult
        {
            get
            {
                return m_ServerZeroResult;
            }
            // Setting a non-blank value also logs it as feedback, so the warnings and errors
            // stored here reach both the log file and Server Zero.
            set
            {
                m_ServerZeroResult = value;
                if (!string.IsNullOrWhiteSpace(m_ServerZeroResult)) Log(m_ServerZeroResult.Trim());
            }
        }


        public void EnviarSolicitud()
        {
            try
            {
                // Passing false writes the banner to the file without replacing the feedback text.
                Log("===|INICIA ENVIO DE SOLICITUD DE DESCARGA DE CFDI'S|==================================================================================================", false);
                Log("Cargando datos de la empresa...");
                this.CompanyInfo = this.CompanyBAL.GetCompaniaInfo();
                if (this.CompanyInfo == null)
                    throw new Exception("Falta configurar los datos de la empresa");

                Log("Cargando configuración general...");
                CLS_GeneralConfig_BAL g = new CLS_GeneralConfig_BAL();
                this.GeneralConfigInfo = g.GetGeneralConfigInfo();
                // A configuration record with an Id of zero or less is treated as never saved.
                if (this.GeneralConfigInfo == null || this.GeneralConfigInfo.Id<=0)
                    throw new Exception("Falta guardar la configuración general");

                if (this.Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    this.RFCEmisor = this.CompanyInfo.Rfc;
                else if (this.Tipo == CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
                    this.RFCReceptor = this.CompanyInfo.Rfc;

                // Example: if today is the 10th and DiasAnterioresAyer is 3, FechaInicial becomes
                // the 7th at 00:00 and FechaFinal becomes the 9th, or the 7th when SoloUltimoDia
                // is set.
                if (this.DiasAnterioresAyer > 0)
                {
                    this.FechaInicial = DateTime.Today.AddDays(-this.DiasAnterioresAyer);
                    if (this.SoloUltimoDia)
                        this.FechaFinal = this.FechaInicial;
                    else
                        this.FechaFinal = DateTime.Today.AddDays(-1);
                }

                Log("Validando datos ingresados...");
                // Both validators either return true or throw, so in practice this block is
                // skipped only by an exception, which the outer catch logs and rethrows.
                if (IsFormValid() && IsRankValid())
                {
                    CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL();

                    // Continuing the example above, a FechaFinal of the 9th at 00:00 becomes the
                    // 9th at 23:59:59 after adding one day and subtracting one second; these
                    // adjusted bounds are used for every check and call that follows.
                    CLS_SolicitudInfo SATWSSolicitudInfo = new CLS_SolicitudInfo()
                    {
                        FechaSolicitud = DateTime.Now,
                        FechaInicial = this.FechaInicial, //Fecha Inicial debe ser 00:00:00
                        FechaFinal = this.FechaFinal.AddDays(1).AddSeconds(-1), //Fecha Final debe ser 23:59:59
                        RFCSolicitante = this.CompanyInfo.Rfc,
                        RFCEmisor = this.RFCEmisor,
                        RFCReceptor = this.RFCReceptor,
                        TipoSolicitud = "CFDI",
                        EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Nueva,

                        ImportClients = this.GeneralConfigInfo.AutoImmportClient,
                        ImportEmployes = this.GeneralConfigInfo.AutoImmportTrabajador,
                        ImportProducts = this.GeneralConfigInfo.AutoImmportProduct,
                        ImportSuppliers = this.GeneralConfigInfo.AutoImmportSupplier,
                        ImportEmployesProduct = this.GeneralConfigInfo.AutoImportTrabajadorProduct,
                        ImportSuplierProduct = this.GeneralConfigInfo.AutoImportSupplierProduct,
                        Overwrite = this.Sobreescribir,
                        KeepFiles = this.MantenerXML,
                        VerReporte = GeneralConfigInfo.VisualizarInmediatamente
                    };

                    Log(string.Format("Solicitud: {{FechaInicial: {0}, FechaFinal: {1}, RFCSolicitante: {2}, TipoComprobante: {3}}}", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd HH:mm:ss"), SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd HH:mm:ss"), SATWSSolicitudInfo.RFCSolicitante, this.Tipo.ToString()));

                    #region VERIFICACIÓN DE SOLICITUDES PREVIAS DEL RANGO SOLICITADO
                    CLS_SatCfdiDiario_BAL SatCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL();
                    // The records found here are only reported in the log; overlap with earlier
                    // requests does not stop the process.
                    List<CLS_SatCfdiDiarioInfo> SatCfdiDiarioInfoList = SatCfdiDiarioBAL.GetEntityObjectByRankStatus(SATWSSolicitudInfo.FechaInicial, SATWSSolicitudInfo.FechaFinal, (int)this.Tipo);

                    if (SatCfdiDiarioInfoList.Count > 0)
                    {
                        Log("Algunas fechas se encuentran inmersas en solicitudes previas...");
                    }
                    #endregion

                    int idResult = 0; string CurrentStatus = string.Empty, SATIdSolicitud=string.Empty;

                    #region VERIFICAR SOLICITUD LOCAL
                    Log("Verificando existencia de solicitud en base de datos local...");
                    bool SendRequest = true;
                    // A non-zero result is taken as the Id of a local request with the same
                    // parameters, and it prevents the central lookup.
                    idResult = SolicitudBAL.SolicitudExist(SATWSSolicitudInfo);

                    #region VERIFICAR SOLICITUD ONLINE
                    Log("Verificando existencia de solicitud en base de datos central...");
                    if (idResult == 0)
                    {
                        // ExistRequestOnServer returns true when the server already has the
                        // request, so its result is negated; it also fills idResult, CurrentStatus
                        // and SATIdSolicitud through its ref parameters.
                        SendRequest = !ExistRequestOnServer(SATWSSolicitudInfo, ref idResult, ref CurrentStatus, ref SATIdSolicitud);
                    }
                    else
                    {
                        SendRequest = false;
                        var LocalSolicitud = SolicitudBAL.GetEntityObject(idResult);
                        SATIdSolicitud = LocalSolicitud.IdSolicitud;
                        // Converts the local status enum to the text form the server uses, so the
                        // "Aceptada" comparison below works for both sources.
                        CurrentStatus = CLS_Solicitud_BAL.GetEstatusEquivalent(LocalSolicitud.EstatusAuditaNET);
                    }

                    #endregion

                    if (!SendRequest)
                    {
                        // Each message is thrown and caught at once, so it ends up in
                        // ServerZeroResult and the method returns without contacting the web
                        // service; the finally block still writes the closing banner.
                        try
                        {
                            if (CurrentStatus == "Aceptada")
                                throw new Exception("Debe esperar a que la solicitud termine de procesarse, y se descarguen los paquetes.");
                            else
                                throw new Exception("Ya se ha solicitado previamente esta descarga [IdSolicitud = " + SATIdSolicitud + "], no se pueden enviar nuevamente los mismos parámetros.");
                        }
                        catch (Exception ex)
                        {
                            this.ServerZeroResult = ex.Message;
                            return;
                        }
                    }
                    #endregion


                    #region CONSUMO DE SERVICIO WEB
                    Log("Enviando solicitud al SAT...");
                    // The request object is passed by ref so the call can fill IdSolicitud,
                    // CodEstatus and Mensaje, which are logged and checked below; a non-empty
                    // return string is treated as an error and goes to the outer catch.
                    string result = CLS_SATWSProcess.SendRequestWSSAT(ref SATWSSolicitudInfo, global::AuditaNET.Requester.TipoDescargaMasivaTerceros.CFDI);
                    if (!string.IsNullOrEmpty(result)) throw new Exception(result);

                    #endregion

                    #region GUARDADO DE SOLICITUD
                    try
                    {
                        Log(string.Format("Respuesta: {{Id: {0}, CodEstatus: {1}, Mensaje: {2}}}", SATWSSolicitudInfo.IdSolicitud, SATWSSolicitudInfo.CodEstatus, SATWSSolicitudInfo.Mensaje));
                        // Only this status code counts as accepted here; any other code reaches
                        // the else branch, and nothing is saved.
                        if (SATWSSolicitudInfo.CodEstatus == "5000")
                        {
                            SATWSSolicitudInfo.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Aceptada;

                            #region SE GUARDA EN LOCAL
                            Log("Guardando solicitud localmente...");
                            // The Id returned by Save is stored on the request before the daily
                            // records are updated from it.
                            SATWSSolicitudInfo.Id = SolicitudBAL.Save(SATWSSolicitudInfo);
                            new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(SATWSSolicitudInfo);
                            #endregion                            

                            #region SE GUARDA CENTRALIZADAMENTE
                            Log("Guardando solicitud centralizadamente...");
                            // SaveRequestOnServer returns -1 on any error, so a failure here
                            // leaves the local record and the daily updates already written in
                            // place and reports the problem through ServerZeroResult.
                            if (SaveRequestOnServer(SATWSSolicitudInfo) <= 0)
                            {
                                throw new Exception("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.");
                            }
                            #endregion
                        }
                        else
                        {
                            throw new Exception("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.");
                        }
                    }
                    catch (Exception ex)
                    {
                        this.ServerZeroResult = ex.Message;
                        return;
                    }
                    #endregion
                }

                // ServerZeroResult may already hold the warning that IsRankValid sets for days
                // with more than 500 records, so a successful send can still be logged as a
                // conflict.
                if (string.IsNullOrWhiteSpace(this.ServerZeroResult))
                    Log("Solicitud enviada correctamente");
                else
                    Log("La solicitud fué enviada pero ocurrió el siguiente conflicto: " + this.ServerZeroResult);
            }
            catch (Exception ex)
            {
                Log(ex.Message);
                // The message is logged first, then rethrown as a new exception that carries only
                // that text.
                throw new Exception(ex.Message);
            }
            finally
            {
                Log("===|FINALIZA ENVIO DE SOLICITUD DE DESCARGA DE CFDI'S|================================================================================================" + Environment.NewLine, false);
            }
        }


        #region FUNCIONES SERVER ZERO

        /// <summary>
        /// A blank Id falls back to the fixed identifier; the request handler is subscribed before
        /// Connect so requests that arrive right after connecting are answered, and connection
        /// errors are only logged, without touching the feedback text.
        /// </summary>
        public void ServerZeroConnect(string Id)
        {
            try
            {
                var Cliente_Info = new PROCNASA.BusinessLayer.CLS_ServerZeroClient.Client_Info()
                {
                    Name = "Aálisis de metadatos",
                    Description = "Proceso para descargar metadatos de facturas.",
                    Module = "AuditaNet",
                    Id = string.IsNullOrWhiteSpace(Id) ? "b9f2ea22-3cac-44ec-915d-421b6c28981c" : Id,
                    Monitorable = false
                };
                this.SZCliente = new PROCNASA.BusinessLayer.CLS_ServerZeroClient(Cliente_Info);
                this.SZCliente.OnResquest += SZCliente_OnResquest;
                this.SZCliente.Connect(Settings.Default.ServerZeroHostName, Settings.Default.ServerZeroPort, 1000);
            }
            catch (Exception Ex)
            {
                Log("ServerZeroConnect: " + Ex.Message, false);
            }
        }

        public void ServerZeroDisconnect()
        {
            try
            {
                if (this.SZCliente != null)
                    this.SZCliente.Disconnect();
            }
            catch { }
        }

        /// <summary>
        /// Only a request whose type is the enum's default value gets OK set and the current
        /// feedback message; any other type is still answered, with the response left as
        /// constructed.
        /// </summary>
        void SZCliente_OnResquest(PROCNASA.BusinessLayer.CLS_ServerZeroClient sender, PROCNASA.BusinessLayer.CLS_ServerZeroClient.Request e)
        {
            try
            {
                var res = new PROCNASA.BusinessLayer.CLS_ServerZeroClient.Response(e.Id);
                if (e.ResquestType == default(PROCNASA.BusinessLayer.CLS_ServerZeroClient.eRequestType))
                {
                    res.OK = true;
                    res.Description = this.ServerZeroFeedBack;
                }
                sender.SendResponse(res);
            }
            catch (Exception Ex)
            {
                Log("SZCliente_OnResquest: " + Ex.Message, false);
            }
        }

        #endregion

        #region FUNCIONES DE COMUNICACIÓN CON SERVIDOR

        /// <summary>
        /// Returns true and fills Id, Estatus and IdSolicitudSAT when the central server reports a
        /// request with the same dates, RFCs and type; the ref values are left untouched when it
        /// returns false.
        /// </summary>
        private bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo, ref int Id, ref string Estatus, ref string IdSolicitudSAT)
        {
            try
            {
                Dictionary<string, string> DicParameters = new Dictionary<string, string>();
                // The dates are sent with the hour unpadded, for example 2024-01-07 0:00:00 rather
                // than 00:00:00, and SaveRequestOnServer uses the same format, so both calls
                // describe the same range.
                DicParameters.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                DicParameters.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                DicParameters.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                DicParameters.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                DicParameters.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                DicParameters.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);

                CLS_RequestService RequestService = new CLS_RequestService();
                XDocument XDocumentCall = RequestService.CreateXML_Call("Solicitud", DicParameters);
                XDocument XDocumentAnswer = RequestService.GetRequestSAT(XDocumentCall);

                string sId = RequestService.GetValueAttrib(XDocumentAnswer, new string[] { "Response", "Answer", "Result", "Value" });
                string sMensaje = RequestService.GetValueAttrib(XDocumentAnswer, new string[] { "Response", "Answer", "Result", "Message" });
                string Comments = RequestService.GetValueAttrib(XDocumentAnswer, new string[] { "Response", "Answer", "Result", "Comments" });

                // Non-empty Comments in the reply are treated as an error from the server and
                // raised as an exception, which reaches the caller.
                if (!string.IsNullOrEmpty(Comments))
                    throw new Exception(Comments);

                // A null Value converts to 0 and counts as not found; a value that is not a number
                // throws a FormatException.
                if (Convert.ToInt32(sId) > 0)
                {
                    Id = Convert.ToInt32(sId);
                    Estatus = RequestService.GetValueAttrib(XDocumentAnswer, new string[] { "Response", "Entities", "Entity", "StatusSAT" });
                    IdSolicitudSAT = RequestService.GetValueAttrib(XDocumentAnswer, new string[] { "Response", "Entities", "Entity", "IdRequestSAT" });
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception Ex)
            {
                throw Ex;
            }
        }

        /// <summary>
        /// Records an accepted request on the central server and returns the Value from the reply;
        /// any failure, including non-empty Comments, is logged without changing the feedback text
        /// and gives -1.
        /// </summary>
        private int SaveRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                Dictionary<string, string> DicParameters = new Dictionary<string, string>();
                DicParameters.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                DicParameters.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                DicParameters.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                DicParameters.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                DicParameters.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                DicParameters.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
                DicParameters.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
                // The status is always sent as "Aceptada" with Id "0", because the only caller
                // runs after the web service has accepted the request.
                DicParameters.Add("StatusSAT", "Aceptada");
                DicParameters.Add("Id", "0");

                CLS_RequestService RequestService = new CLS_RequestService();
                XDocument XDocumentCall = RequestService.CreateXML_Call("Solicitud", DicParameters);
                XDocument XDocumentAnswer = RequestService.SaveRequestSAT(XDocumentCall);
                string sId = RequestService.GetValueAttrib(XDocumentAnswer, new string[] { "Response", "Answer", "Result", "Value" });
                string sMensaje = RequestService.GetValueAttrib(XDocumentAnswer, new string[] { "Response", "Answer", "Result", "Message" });
                string Comments = RequestService.GetValueAttrib(XDocumentAnswer, new string[] { "Response", "Answer", "Result", "Comments" });

                if (!string.IsNullOrEmpty(Comments))
                    throw new Exception(Comments);

                return Convert.ToInt32(sId);
            }
            catch (Exception Ex)
            {
                Log("SaveRequestOnServer: " + Ex.Message, false);
                return -1;
            }
        }

        #endregion

        #region FUNCIONES DE VALIDACIÓN
        /// <summary>
        /// Each failing check overwrites Message, so when several checks fail only the last one in
        /// this order is logged and thrown.
        /// </summary>
        private bool IsFormValid()
        {
            string Message = string.Empty;

            if (String.IsNullOrEmpty(this.FechaInicial.ToString()))
                Message = "Falta capturar la fecha inicial.";
            if (String.IsNullOrEmpty(this.FechaFinal.ToString()))
                Message = "Falta capturar la fecha final.";


            if (DateTime.Compare(this.FechaInicial, this.FechaFinal) > 0)
                Message = "La fecha inicial debe ser menor a la final.";

            // With the RFCs set by Tipo in EnviarSolicitud, this check fails only when neither RFC
            // equals the company RFC, as happens when Tipo is neither Emitidos nor Recibidos.
            if (this.RFCEmisor != this.CompanyInfo.Rfc && this.RFCReceptor != this.CompanyInfo.Rfc)
                Message = "Al menos un RFC especificado debe corresponder a la empresa.";
            if (string.IsNullOrEmpty(this.RFCEmisor) && string.IsNullOrEmpty(this.RFCReceptor))
                Message = "Falta capturar el RFC de Emisor o RFC Receptor (al menos debe especificar uno).";


            if (this.Tipo < CLS_SatCfdiDiarioInfo.Tipo.Emitidos || this.Tipo > CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
                Message = "El tipo de comprobante no es válido: 0-Emisor, 1-Receptor.";

            if (!string.IsNullOrEmpty(Message))
            {
                Log(Message);
                throw new Exception(Message);
            }
            return true;
        }

        /// <summary>
        /// Runs only when ForceAnalysis is on. It requires every day in the range to have an
        /// earlier analysis record of the matching type, and it caps the total of their counts.
        /// </summary>
        private bool IsRankValid()
        {
            if (!this.GeneralConfigInfo.ForceAnalysis)
                return true;

            string Message = string.Empty;

            CLS_SatCfdiDiario_BAL SatCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL();

            // DaysInRange lists every calendar day of the range; DaysAnalyzedInRange holds the
            // analysis records already stored, and each day is matched to a record by its
            // yyyy-MM-dd date text.
            List<CLS_SatCfdiDiarioInfo> DaysInRange = CLS_SatCfdiDiario_BAL.GetDaysFromRank(this.FechaInicial, this.FechaFinal);
            List<CLS_SatCfdiDiarioInfo> DaysAnalyzedInRange = SatCfdiDiarioBAL.GetEntityObjectByRank(this.FechaInicial, this.FechaFinal);

            string NotFound = string.Empty;
            string MoreThan500 = string.Empty;

            int Count = 0;

            // The company counts as the issuer when its RFC is in RFCEmisor, so Emitidos records
            // are matched; otherwise Recibidos records are matched.
            bool IsInvoice = this.CompanyInfo.Rfc == this.RFCEmisor;

            foreach (var iDay in DaysInRange)
            {
                var Exist = DaysAnalyzedInRange.Find(x => (int) x.TipoComprobante == (IsInvoice ? (int)CLS_SatCfdiDiarioInfo.Tipo.Emitidos : (int)CLS_SatCfdiDiarioInfo.Tipo.Recibidos) && x.Fecha.ToString("yyyy-MM-dd") == iDay.Fecha.ToString("yyyy-MM-dd"));
                if (Exist != null)
                {
                    // Example: three days with counts of 1000, 2000 and 500 give a Count of 3500;
                    // the counts for days flagged MasQuinientos are still added, even though the
                    // warning below says they may not be exact.
                    Count += Exist.Cantidad;
                    if (Exist.MasQuinientos)
                    {
                        MoreThan500 += string.IsNullOrEmpty(MoreThan500) ? iDay.Fecha.ToString("yyyy-MM-dd") : string.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
                    }
                }
                else
                {
                    // Missing days are joined with commas, for example 2024-01-07,2024-01-09, and
                    // are reported all at once in the exception below.
                    NotFound += string.IsNullOrEmpty(NotFound) ? iDay.Fecha.ToString("yyyy-MM-dd") : string.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
                }
            }

            if (!string.IsNullOrWhiteSpace(NotFound))
            {                
                throw new Exception("No puede continuar. Los siguientes días no han sido analizados previamente: " + NotFound + ". Se requiere ejecutar el proceso de análisis.");
            }
            
            if (!string.IsNullOrEmpty(MoreThan500))
            {
                // This warning does not stop the request; it is stored in ServerZeroResult, which
                // logs it and later changes EnviarSolicitud's closing message.
                this.ServerZeroResult = string.Format("ADVERTENCIA. Fechas encontradas con más de 500 en un segundo: {0}. No se pudo determinar con exactidud la cantidad de comprobantes.", MoreThan500);
            }
            
            if (Count > 200000)
            {
                // NotFound is reused as the error message; it is always empty here, because any
                // missing day has already thrown above.
                NotFound = "No puede continuar.\nNo se puede realizar esta solicitud con este rango, porque regresará más de 200,000 comprobantes. \nIntente buscar por rangos menores.";
            }
            
            if (!string.IsNullOrWhiteSpace(NotFound))
                throw new Exception(NotFound);

            return true;

        }
        #endregion

        #region LOG
        private void Log(string msg)
        {
            Log(msg, true);
        }

        /// <summary>
        /// Writes one timestamped line to ExecutionPath\AuditaNetTMP\LOG_ANCM_yyyyMMdd.txt, so each
        /// day gets its own file. When IsFeedBack is true, the trimmed message also becomes the
        /// feedback text sent to Server Zero.
        /// </summary>
        private void Log(string msg, bool IsFeedBack)
        {
            try
            {
                if (IsFeedBack)
                    this.ServerZeroFeedBack = msg.Trim();

                string carpeta = System.IO.Path.Combine(this.ExecutionPath, "AuditaNetTMP");
                if (!Directory.Exists(carpeta))
                    Directory.CreateDirectory(carpeta);

                string archivo = System.IO.Path.Combine(carpeta, string.Format("LOG_ANCM_{0}.txt", DateTime.Now.ToString("yyyyMMdd")));
                string mensaje = string.Format("{0} - {1}{2}", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss fff"), msg, Environment.NewLine);


                // AppendAllText creates the file on the first write of the day and adds to it on
                // later writes.
                System.IO.File.AppendAllText(archivo, mensaje);
            }
            catch (Exception Ex)
            {
                // Any failure, including a null ExecutionPath or an error writing the file, is
                // written to the console only, so logging never interrupts the request process.
                Console.WriteLine("LOG: " + Ex.Message);
            }
        }
        #endregion


    }
}
