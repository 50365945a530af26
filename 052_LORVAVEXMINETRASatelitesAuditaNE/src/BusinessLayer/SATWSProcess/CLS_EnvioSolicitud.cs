/*
 * Builds and sends a request to the SAT web service to download CFDI metadata for the company over
 * a date range. Before sending, it validates the inputs and checks for duplicates. EnviarSolicitud
 * drives the whole flow: it loads the company and general configuration, works out the date range
 * and RFCs, runs IsFormValid and IsRankValid, and then checks the local database and after it the
 * central server for an identical earlier request. An accepted response is saved locally, applied
 * to the daily records and then registered centrally. Progress goes through Log, which also keeps
 * the latest message in ServerZeroFeedBack; the ServerZero request handler that ServerZeroConnect
 * hooks up returns that message when asked for feedback.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess {
    using global::AuditaNET.Requester;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
    using LORVAVEX.MINETRA.Satelites.AuditaNET;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
    using LORVAVEX.EVRERA.BusinessLayer;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Xml.Linq;

    public class CLS_EnvioSolicitud {
        private CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();
        private LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo CompanyInfo;
        private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_GeneralConfig_Info GeneralConfigInfo;
        private CLS_ServerZeroClient SZCliente;
        /// <summary>
        /// Holds the latest message logged with IsFeedBack true, which SZCliente_OnResquest returns
        /// when ServerZero asks for feedback.
        /// </summary>
        private string ServerZeroFeedBack;
        /// <summary>
        /// EnviarSolicitud fills only one of these two RFCs, chosen by Tipo; the other keeps
        /// whatever it held before, which is null on a new instance.
        /// </summary>
        private string RFCEmisor;
        private string RFCReceptor;
        /// <summary>
        /// Backing field for ServerZeroResult, which holds the outcome message or the warning from
        /// the last run.
        /// </summary>
        private string m_ServerZeroResult;

        public DateTime FechaInicial { get; set; }

        public DateTime FechaFinal { get; set; }

        public CLS_SatCfdiDiarioInfo.Tipo Tipo { get; set; }

        public bool Sobreescribir { get; set; }

        public bool MantenerXML { get; set; }

        /// <summary>
        /// When greater than zero, EnviarSolicitud replaces FechaInicial and FechaFinal with a
        /// range counted back from today; zero or less keeps the dates set by the caller.
        /// </summary>
        public int DiasAnterioresAyer { get; set; }

        public bool SoloUltimoDia { get; set; }

        public bool dontOpenMonitor { get; set; }

        public string ExecutionPath { get; set; }

        /// <summary>
        /// Setting a non-blank value also logs it trimmed as feedback, so each outcome message is
        /// both stored here and reported to ServerZero.
        /// </summary>
        public string ServerZeroResult {
            get => this.m_ServerZeroResult;
            set {
                this.m_ServerZeroResult = value;
                if (!string.IsNullOrWhiteSpace(this.m_ServerZeroResult)) {
                    this.Log(this.m_ServerZeroResult.Trim());
                }
            }
        }

        /// <summary>
        /// Sends a response with the same Id for every ServerZero request. Only FeedBack requests
        /// get OK set and the latest progress message; other request types receive the response
        /// with its defaults. Errors are logged without replacing the feedback text.
        /// </summary>
        private void SZCliente_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request e) {
            try {
                CLS_ServerZeroClient.Response response = new CLS_ServerZeroClient.Response(e.Id);
                if (e.ResquestType == CLS_ServerZeroClient.eRequestType.FeedBack) {
                    response.OK = true;
                    response.Description = this.ServerZeroFeedBack;
                }
                sender.SendResponse(response);
            } catch (Exception exception) {
                this.Log("SZCliente_OnResquest: " + exception.Message, false);
            }
        }

        /// <summary>
        /// Registers this process with ServerZero under the given Id, or a fixed Id when Id is
        /// blank. It then hooks the request handler and connects using the host and port from the
        /// application settings. Failures are only logged, so EnviarSolicitud can still run without
        /// a connection.
        /// </summary>
        public void ServerZeroConnect(string Id) {
            try {
                CLS_ServerZeroClient.Client_Info info1 = new CLS_ServerZeroClient.Client_Info();
                info1.Name = "Aálisis de metadatos";
                info1.Description = "Proceso para descargar metadatos de facturas.";
                info1.Module = "AuditaNet";
                info1.Id = string.IsNullOrWhiteSpace(Id) ? "b9f2ea22-3cac-44ec-915d-421b6c28981c" : Id;
                info1.Monitorable = false;
                CLS_ServerZeroClient.Client_Info client_Info = info1;
                this.SZCliente = new CLS_ServerZeroClient(client_Info);
                this.SZCliente.OnResquest += new CLS_ServerZeroClient.ServerZeroRequestHandler(this.SZCliente_OnResquest);
                this.SZCliente.Connect(Settings.Default.ServerZeroHostName, Settings.Default.ServerZeroPort, 0x3e8);
            } catch (Exception exception) {
                this.Log("ServerZeroConnect: " + exception.Message, false);
            }
        }

        /// <summary>
        /// Any error raised while disconnecting is swallowed.
        /// </summary>
        public void ServerZeroDisconnect() {
            try {
                if (this.SZCliente != null) {
                    this.SZCliente.Disconnect();
                }
            } catch {
            }
        }

        public void EnviarSolicitud() {
            try {
                // Logged with IsFeedBack false so the banner does not replace the feedback
                // message.
                this.Log("===|INICIA ENVIO DE SOLICITUD DE DESCARGA DE CFDI'S|==================================================================================================", false);
                this.Log("Cargando datos de la empresa...");
                this.CompanyInfo = this.CompanyBAL.GetCompaniaInfo();
                if (this.CompanyInfo == null) {
                    throw new Exception("Falta configurar los datos de la empresa");
                }
                this.Log("Cargando configuración general...");
                CLS_GeneralConfig_BAL cs_generalconfig_bal = new CLS_GeneralConfig_BAL();
                this.GeneralConfigInfo = cs_generalconfig_bal.GetGeneralConfigInfo();
                if ((this.GeneralConfigInfo == null) || (this.GeneralConfigInfo.Id <= 0L)) {
                    throw new Exception("Falta guardar la configuración general");
                }
                // Tipo decides which side of the invoice the company's RFC fills; IsFormValid
                // later requires at least one RFC to match the company.
                if (this.Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos) {
                    this.RFCEmisor = this.CompanyInfo.Rfc;
                } else if (this.Tipo == CLS_SatCfdiDiarioInfo.Tipo.Recibidos) {
                    this.RFCReceptor = this.CompanyInfo.Rfc;
                }
                // Example: with DiasAnterioresAyer 3, FechaInicial becomes today minus three days
                // and FechaFinal becomes yesterday. When SoloUltimoDia is set, FechaFinal is also
                // today minus three days, so only that single day is requested.
                if (this.DiasAnterioresAyer > 0) {
                    this.FechaInicial = DateTime.Today.AddDays((double) -this.DiasAnterioresAyer);
                    if (this.SoloUltimoDia) {
                        this.FechaFinal = this.FechaInicial;
                    } else {
                        DateTime dateTime = DateTime.Today;
                        this.FechaFinal = dateTime.AddDays(-1.0);
                    }
                }
                this.Log("Validando datos ingresados...");
                // Both validators throw on failure instead of returning false, so invalid input
                // goes to the outer catch; the body runs only when both pass.
                if (this.IsFormValid() && this.IsRankValid()) {
                    CLS_Solicitud_BAL cs_solicitud_bal = new CLS_Solicitud_BAL();
                    CLS_SolicitudInfo solicitudInfo = new CLS_SolicitudInfo();
                    solicitudInfo.FechaSolicitud = DateTime.Now;
                    solicitudInfo.FechaInicial = this.FechaInicial;
                    // Stretches the end date to the last second of that day, so day D at 00:00:00
                    // becomes D 23:59:59 and the whole final day is included. The validators above
                    // worked with the untouched FechaFinal.
                    solicitudInfo.FechaFinal = this.FechaFinal.AddDays(1.0).AddSeconds(-1.0);
                    solicitudInfo.RFCSolicitante = this.CompanyInfo.Rfc;
                    solicitudInfo.RFCEmisor = this.RFCEmisor;
                    solicitudInfo.RFCReceptor = this.RFCReceptor;
                    solicitudInfo.TipoSolicitud = "CFDI";
                    solicitudInfo.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Nueva;
                    solicitudInfo.ImportClients = this.GeneralConfigInfo.AutoImmportClient;
                    solicitudInfo.ImportEmployes = this.GeneralConfigInfo.AutoImmportTrabajador;
                    solicitudInfo.ImportProducts = this.GeneralConfigInfo.AutoImmportProduct;
                    solicitudInfo.ImportSuppliers = this.GeneralConfigInfo.AutoImmportSupplier;
                    solicitudInfo.ImportEmployesProduct = this.GeneralConfigInfo.AutoImportTrabajadorProduct;
                    solicitudInfo.ImportSuplierProduct = this.GeneralConfigInfo.AutoImportSupplierProduct;
                    solicitudInfo.Overwrite = this.Sobreescribir;
                    solicitudInfo.KeepFiles = this.MantenerXML;
                    solicitudInfo.VerReporte = this.GeneralConfigInfo.VisualizarInmediatamente;
                    this.Log(string.Format("Solicitud: {{FechaInicial: {0}, FechaFinal: {1}, RFCSolicitante: {2}, TipoComprobante: {3}}}", new object[] {
                        solicitudInfo.FechaInicial.ToString("yyyy-MM-dd HH:mm:ss"),
                        solicitudInfo.FechaFinal.ToString("yyyy-MM-dd HH:mm:ss"),
                        solicitudInfo.RFCSolicitante,
                        this.Tipo.ToString()
                    }));
                    // An overlap with days already covered by earlier requests is only logged and
                    // does not stop the send.
                    if (new CLS_SatCfdiDiario_BAL().GetEntityObjectByRankStatus(solicitudInfo.FechaInicial, solicitudInfo.FechaFinal, (int) this.Tipo).Count > 0) {
                        this.Log("Algunas fechas se encuentran inmersas en solicitudes previas...");
                    }
                    int id = 0;
                    string estatus = string.Empty;
                    string idSolicitudSAT = string.Empty;
                    this.Log("Verificando existencia de solicitud en base de datos local...");
                    // flag true means no earlier matching request was found, so the request may be
                    // sent. The local database is checked first, and the central server is asked
                    // only when the local lookup returns 0; errors from the server lookup reach
                    // the outer catch.
                    bool flag = true;
                    id = cs_solicitud_bal.SolicitudExist(solicitudInfo);
                    this.Log("Verificando existencia de solicitud en base de datos central...");
                    if (id != 0) {
                        CLS_SolicitudInfo entityObject = cs_solicitud_bal.GetEntityObject((long) id);
                        flag = false;
                        idSolicitudSAT = entityObject.IdSolicitud;
                        estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(entityObject.EstatusAuditaNET);
                    } else {
                        flag = !this.ExistRequestOnServer(solicitudInfo, ref id, ref estatus, ref idSolicitudSAT);
                    }
                    // Both branches throw straight into the inner catch, which stores the message
                    // in ServerZeroResult and returns; the finally block still logs the end
                    // banner. A status of "Aceptada" gets the message to wait for processing, and
                    // any other status gets the message that the same parameters were already
                    // requested.
                    if (!flag) {
                        try {
                            if (estatus != "Aceptada") {
                                throw new Exception("Ya se ha solicitado previamente esta descarga [IdSolicitud = " + idSolicitudSAT + "], no se pueden enviar nuevamente los mismos parámetros.");
                            }
                            throw new Exception("Debe esperar a que la solicitud termine de procesarse, y se descarguen los paquetes.");
                        } catch (Exception exception1) {
                            this.ServerZeroResult = exception1.Message;
                            return;
                        }
                    }
                    this.Log("Enviando solicitud al SAT...");
                    // SendRequestWSSAT fills IdSolicitud, CodEstatus and Mensaje on solicitudInfo
                    // through the ref; a non-empty return value is an error and goes to the outer
                    // catch.
                    string error = CLS_SATWSProcess.SendRequestWSSAT(ref solicitudInfo, TipoDescargaMasivaTerceros.CFDI);
                    if (!string.IsNullOrEmpty(error)) {
                        throw new Exception(error);
                    }
                    try {
                        this.Log(string.Format("Respuesta: {{Id: {0}, CodEstatus: {1}, Mensaje: {2}}}", solicitudInfo.IdSolicitud, solicitudInfo.CodEstatus, solicitudInfo.Mensaje));
                        // Only code "5000" counts as accepted; any other code is reported through
                        // ServerZeroResult and nothing is stored.
                        if (solicitudInfo.CodEstatus == "5000") {
                            solicitudInfo.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Aceptada;
                            this.Log("Guardando solicitud localmente...");
                            // The local save and the daily-record update happen before the central
                            // save. If SaveRequestOnServer fails, the request stays stored locally
                            // while the failure is reported through ServerZeroResult and the
                            // method returns.
                            solicitudInfo.Id = cs_solicitud_bal.Save(solicitudInfo);
                            new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(solicitudInfo);
                            this.Log("Guardando solicitud centralizadamente...");
                            if (this.SaveRequestOnServer(solicitudInfo) <= 0) {
                                throw new Exception("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.");
                            }
                        } else {
                            throw new Exception("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.");
                        }
                    } catch (Exception exception3) {
                        this.ServerZeroResult = exception3.Message;
                        return;
                    }
                }
                // ServerZeroResult may already hold the IsRankValid warning about days with more
                // than 500 in a second; in that case the send is logged as done with that
                // conflict.
                if (string.IsNullOrWhiteSpace(this.ServerZeroResult)) {
                    this.Log("Solicitud enviada correctamente");
                } else {
                    this.Log("La solicitud fué enviada pero ocurrió el siguiente conflicto: " + this.ServerZeroResult);
                }
            } catch (Exception exception) {
                this.Log(exception.Message);
                throw new Exception(exception.Message);
            } finally {
                // Runs on every exit, including the early returns above, and uses IsFeedBack false
                // to keep the last real status as feedback.
                this.Log("===|FINALIZA ENVIO DE SOLICITUD DE DESCARGA DE CFDI'S|================================================================================================" + Environment.NewLine, false);
            }
        }

        /// <summary>
        /// Asks the central server whether a request with the same range, RFCs and type already
        /// exists. It returns true and fills the ref values when the Result Value is a positive id,
        /// and a non-empty Comments value is thrown as an error. Convert.ToInt32 turns a null Value
        /// into 0, which gives false, but throws on non-numeric text.
        /// </summary>
        private bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo, ref int Id, ref string Estatus, ref string IdSolicitudSAT) {
            try {
                int num;
                string str;
                Dictionary<string, string> elements = new Dictionary<string, string>();
                // Dates are sent with "H", an hour without a leading zero, unlike the "HH" used in
                // the log; SaveRequestOnServer uses the same format.
                elements.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                elements.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                elements.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                elements.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                elements.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                elements.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
                CLS_RequestService service = new CLS_RequestService();
                XDocument req = service.CreateXML_Call("Solicitud", elements);
                XDocument responseSAT = service.GetRequestSAT(req);
                string valueAttrib = service.GetValueAttrib(responseSAT, new string[] { "Response", "Answer", "Result", "Value" });
                service.GetValueAttrib(responseSAT, new string[] { "Response", "Answer", "Result", "Message" });
                if (!string.IsNullOrEmpty(str = service.GetValueAttrib(responseSAT, new string[] { "Response", "Answer", "Result", "Comments" }))) {
                    throw new Exception(str);
                }
                if ((num = Convert.ToInt32(valueAttrib)) > 0) {
                    Id = num;
                    Estatus = service.GetValueAttrib(responseSAT, new string[] { "Response", "Entities", "Entity", "StatusSAT" });
                    IdSolicitudSAT = service.GetValueAttrib(responseSAT, new string[] { "Response", "Entities", "Entity", "IdRequestSAT" });
                    return true;
                }
                return false;
            } catch (Exception exception) {
                throw exception;
            }
        }

        /// <summary>
        /// Returns the Id assigned by the central server. Any failure, including a Comments error,
        /// is logged and returns -1, which the caller treats as a failed save.
        /// </summary>
        private int SaveRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo) {
            try {
                Dictionary<string, string> elements = new Dictionary<string, string>();
                elements.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                elements.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                elements.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                elements.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                elements.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                elements.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
                elements.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
                // The request is registered with a fixed status of "Aceptada" and Id "0"; the
                // server returns its own Id in Value.
                elements.Add("StatusSAT", "Aceptada");
                elements.Add("Id", "0");
                CLS_RequestService service = new CLS_RequestService();
                XDocument req = service.CreateXML_Call("Solicitud", elements);
                XDocument responseSAT = service.SaveRequestSAT(req);
                string valueAttrib = service.GetValueAttrib(responseSAT, new string[] { "Response", "Answer", "Result", "Value" });
                service.GetValueAttrib(responseSAT, new string[] { "Response", "Answer", "Result", "Message" });
                string str = service.GetValueAttrib(responseSAT, new string[] { "Response", "Answer", "Result", "Comments" });
                if (string.IsNullOrEmpty(str)) {
                    // A null Value gives 0, which the caller treats as a failed save because it
                    // checks for a value greater than zero.
                    return Convert.ToInt32(valueAttrib);
                }
                throw new Exception(str);
            } catch (Exception exception) {
                this.Log("SaveRequestOnServer: " + exception.Message, false);
            }
            return -1;
        }

        /// <summary>
        /// Each check overwrites error, so when several fail only the last failing one is logged
        /// and thrown. For example, a reversed range with no RFC reports the missing RFC. The
        /// method either throws or returns true.
        /// </summary>
        private bool IsFormValid() {
            string error = string.Empty;
            if (string.IsNullOrEmpty(this.FechaInicial.ToString())) {
                error = "Falta capturar la fecha inicial.";
            }
            if (string.IsNullOrEmpty(this.FechaFinal.ToString())) {
                error = "Falta capturar la fecha final.";
            }
            if (DateTime.Compare(this.FechaInicial, this.FechaFinal) > 0) {
                error = "La fecha inicial debe ser menor a la final.";
            }
            // This check passes when either the sender or the receiver RFC equals the company RFC.
            if ((this.RFCEmisor != this.CompanyInfo.Rfc) && (this.RFCReceptor != this.CompanyInfo.Rfc)) {
                error = "Al menos un RFC especificado debe corresponder a la empresa.";
            }
            if (string.IsNullOrEmpty(this.RFCEmisor) && string.IsNullOrEmpty(this.RFCReceptor)) {
                error = "Falta capturar el RFC de Emisor o RFC Receptor (al menos debe especificar uno).";
            }
            // Rejects Tipo values outside the Emitidos to Recibidos span of the enum, such as a
            // value cast from an out-of-range integer.
            if ((this.Tipo < CLS_SatCfdiDiarioInfo.Tipo.Emitidos) || (this.Tipo > CLS_SatCfdiDiarioInfo.Tipo.Recibidos)) {
                error = "El tipo de comprobante no es válido: 0-Emisor, 1-Receptor.";
            }
            if (!string.IsNullOrEmpty(error)) {
                this.Log(error);
                throw new Exception(error);
            }
            return true;
        }

        /// <summary>
        /// Runs only when ForceAnalysis is on. Every day in the range must already have an analysis
        /// record for the requested side, matched through IsInvoice to TipoComprobante 0 or 1 and
        /// by date. Days with no record are listed in the thrown error, and the counts of the
        /// matched days are summed against a 200,000 limit.
        /// </summary>
        private bool IsRankValid() {
            int num;
            if (!this.GeneralConfigInfo.ForceAnalysis) {
                return true;
            }
            CLS_SatCfdiDiario_BAL cs_satcfdidiario_bal = new CLS_SatCfdiDiario_BAL();
            List<CLS_SatCfdiDiarioInfo> daysFromRank = CLS_SatCfdiDiario_BAL.GetDaysFromRank(this.FechaInicial, this.FechaFinal);
            List<CLS_SatCfdiDiarioInfo> entityObjectByRank = cs_satcfdidiario_bal.GetEntityObjectByRank(this.FechaInicial, this.FechaFinal);
            string str3 = string.Empty;
            string str4 = string.Empty;
            num = 0;
            bool IsInvoice = this.CompanyInfo.Rfc == this.RFCEmisor;
            using (List<CLS_SatCfdiDiarioInfo>.Enumerator enumerator = daysFromRank.GetEnumerator()) {
                while (enumerator.MoveNext()) {
                    CLS_SatCfdiDiarioInfo iDay = enumerator.Current;
                    // Dates are compared as yyyy-MM-dd strings, so any time part on either side is
                    // ignored.
                    CLS_SatCfdiDiarioInfo enviarosDay = entityObjectByRank.Find(x => ((int) x.TipoComprobante == (IsInvoice ? 0 : 1)) && (x.Fecha.ToString("yyyy-MM-dd") == iDay.Fecha.ToString("yyyy-MM-dd")));
                    if (enviarosDay != null) {
                        num += enviarosDay.Cantidad;
                        // A day flagged MasQuinientos only adds a warning, because its Cantidad is
                        // not exact; its count is still added to the total.
                        if (enviarosDay.MasQuinientos) {
                            str4 += string.IsNullOrEmpty(str4) ? iDay.Fecha.ToString("yyyy-MM-dd") : string.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
                        }
                    } else {
                        str3 += string.IsNullOrEmpty(str3) ? iDay.Fecha.ToString("yyyy-MM-dd") : string.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
                    }
                }
            }
            if (!string.IsNullOrWhiteSpace(str3)) {
                throw new Exception("No puede continuar. Los siguientes días no han sido analizados previamente: " + str3 + ". Se requiere ejecutar el proceso de análisis.");
            }
            if (!string.IsNullOrEmpty(str4)) {
                this.ServerZeroResult = string.Format("ADVERTENCIA. Fechas encontradas con más de 500 en un segundo: {0}. No se pudo determinar con exactidud la cantidad de comprobantes.", str4);
            }
            // Example: three days with counts 80,000, 70,000 and 60,000 sum to 210,000, so the
            // request is refused. str3 is reused as the error text and is empty at this point,
            // because missing days have already thrown.
            if (num > 200000) {
                str3 = "No puede continuar.\nNo se puede realizar esta solicitud con este rango, porque regresará más de 200,000 comprobantes. \nIntente buscar por rangos menores.";
            }
            if (!string.IsNullOrWhiteSpace(str3)) {
                throw new Exception(str3);
            }
            return true;
        }

        /// <summary>
        /// Writes to the log and also records the message as feedback.
        /// </summary>
        private void Log(string msg) {
            this.Log(msg, true);
        }

        /// <summary>
        /// Appends a timestamped line to a daily file under ExecutionPath\AuditaNetTMP, creating
        /// the folder when needed. The feedback text is updated before any file work, so it changes
        /// even when writing fails. Write failures, such as a null ExecutionPath, are only printed
        /// to the console.
        /// </summary>
        private void Log(string msg, bool IsFeedBack) {
            try {
                if (IsFeedBack) {
                    this.ServerZeroFeedBack = msg.Trim();
                }
                string path = Path.Combine(this.ExecutionPath, "AuditaNetTMP");
                if (!Directory.Exists(path)) {
                    Directory.CreateDirectory(path);
                }
                // Naming the file by yyyyMMdd gives one file per calendar day, and every run on
                // that day appends to it.
                object[] args = new object[] { DateTime.Now.ToString("yyyyMMdd") };
                string file = Path.Combine(path, string.Format("LOG_ANCM_{0}.txt", args));
                object[] objArray2 = new object[] { DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss fff"), msg, Environment.NewLine };
                string contents = string.Format("{0} - {1}{2}", objArray2);
                File.AppendAllText(file, contents);
            } catch (Exception exception) {
                Console.WriteLine("LOG: " + exception.Message);
            }
        }
    }
}
