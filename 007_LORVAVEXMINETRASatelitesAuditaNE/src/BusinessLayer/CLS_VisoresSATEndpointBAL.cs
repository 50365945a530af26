/*
 * Drives a hidden WebBrowser through a step machine that signs in with e.firma, calls three JSON
 * endpoints of the SAT visor and writes per-period invoice totals into a book table. Start
 * navigates to the visor root. After that, every DocumentCompleted event first stores the response
 * of whichever endpoint has just loaded, then switches on the static CurrentStep to send the next
 * request, so the work advances one page load at a time. The RFC Ampliado answer fills
 * RegimenesAmpliadoCollection, and the rules answer combines with it to build RegimenesRulesData.
 * Each visor answer is stored in VisorJSONCollection by rule index, and once every usable answer
 * is in, the book is updated and logout starts.
 */
using mshtml;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisoresSAT;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.WebBrowser;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_VisoresSATEndpointBAL : CLS_SatWebBase
    {
        /// <summary>
        /// URL prefixes of the three endpoints. DocumentCompleted compares the loaded URL against
        /// them with StartsWith to tell which response is on screen, so the two prefixes that end
        /// in a query key need the caller to append the value.
        /// </summary>
        private struct Endpoints
        {
            public const string ConsultaIngresoEgreso = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx/Bridge/ConsultaIngresoEgreso/";
            public const string ObtieneRegimenes = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx/Bridge/ObtieneRegimenes/?rfc=";
            public const string RFCAmpliado = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx/Session/RFCAmpliado/?requestString=";
        }
        /// <summary>
        /// Body texts that mark a failed endpoint answer. NoAccessRFC is matched anywhere in the
        /// body with Contains, while Null must equal the whole body.
        /// </summary>
        private struct InvalidResponse
        {
            public const string NoAccessRFC = "Este rfc no cuenta con los permisos de acceso";
            public const string Null = "null";
        }
        /// <summary>
        /// Page addresses. In the first two steps, DocumentCompleted ignores every load except the
        /// matching login page. VisorRoot is both the start page and the retry page, and LogOut
        /// ends the portal session.
        /// </summary>
        private struct Links
        {
            public const string LoginCiecPage = "https://loginda.siat.sat.gob.mx/nidp/wsfed/ep?id=ciec&sid=0&option=credential&sid=0";
            public const string LoginFielPage = "https://loginda.siat.sat.gob.mx/nidp/app/login?id=fiel&sid=0&option=credential&sid=0";
            public const string VisorRoot = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx";
            public const string LogOut = "https://loginda.siat.sat.gob.mx/nidp/app/plogout";
        }

        /// <summary>
        /// Each value names the action the next qualifying DocumentCompleted will take, not the
        /// page that has just loaded; the numbers follow the order in which the steps normally run.
        /// </summary>
        public enum Steps
        {
            InitialPage = 0,
            FielLogin = 1,
            RFCAmpliado = 2,
            RegimenesDelVisor = 3,
            VisorFacturas = 4,
            LogOut = 5
        }
        /// <summary>
        /// Static, so all instances share one step; Start resets it to InitialPage before the first
        /// navigation.
        /// </summary>
        public static Steps CurrentStep = Steps.InitialPage;

        /// <summary>
        /// Counts consecutive error pages seen while in FielLogin; a normal page resets it to 0.
        /// </summary>
        private int LoginAttempts = 0;
        /// <summary>
        /// Countdown over RegimenesRulesData. It is set to the rule count and decremented just
        /// before each visor request, so rules are queried from the last to the first. Between a
        /// request and its answer it holds the index of the rule being answered.
        /// </summary>
        private int IndexRegimenRule = 0;
        /// <summary>
        /// Short description of the rule most recently sent, shown in the VisorFacturas progress
        /// message.
        /// </summary>
        private string QueringVisor = null;
        /// <summary>
        /// Number of visor answers that were blank, "null" or denied; it lets the completion check
        /// stop waiting for rules that will never get a stored answer.
        /// </summary>
        private int RejectedResponsesVisorER = 0;

        /// <summary>
        /// 0 keeps active rules of every year, a positive value keeps active rules of that year
        /// only.
        /// </summary>
        public int Ejercicio { get; set; }
        public string RFC { get; set; }
        /// <summary>
        /// Set to the validation text just before this class throws it, so callers can read the
        /// reason after the wrapped exception.
        /// </summary>
        public string MensajeError { get; set; } = null;

        private List<CLS_ObtieneRegimenesEndpointInfo> RegimenesRulesData = null;
        private CLS_VisoresSATEndpointInfo VisorERData = null;
        /// <summary>
        /// Raw visor JSON keyed by the index of the rule in RegimenesRulesData that produced it;
        /// CreateOrUpdateDataVisorBook uses the key to find that rule again.
        /// </summary>
        private Dictionary<int, string> VisorJSONCollection = null;
        /// <summary>
        /// Regimen keys from RFC Ampliado, keyed 0, 1, 2… in the order the response lists them.
        /// </summary>
        private Dictionary<int, string> RegimenesAmpliadoCollection = null;

        /// <summary>
        /// Optional progress sink; every call goes through ?. so nothing is reported when it is
        /// null.
        /// </summary>
        public CLS_BackgroundCallBack callback;

        /// <summary>
        /// Both constructors create the two dictionaries so the capture methods can add to them
        /// without null checks.
        /// </summary>
        public CLS_VisoresSATEndpointBAL() : base()
        {
            VisorJSONCollection = new Dictionary<int, string>();
            RegimenesAmpliadoCollection = new Dictionary<int, string>();
        }

        /// <summary>
        /// Same as the parameterless constructor, but hands the supplied browser to the base class.
        /// </summary>
        public CLS_VisoresSATEndpointBAL(System.Windows.Forms.WebBrowser webBrowser) : base(webBrowser)
        {
            VisorJSONCollection = new Dictionary<int, string>();
            RegimenesAmpliadoCollection = new Dictionary<int, string>();
        }

        /// <summary>
        /// Does nothing on the web until DownloadCerKey succeeds for the given configuration. With
        /// WaitForFinish false it returns right after the first Navigate and the rest happens in
        /// DocumentCompleted. With WaitForFinish true it blocks, either for TimeOut (reporting a
        /// timeout if IsFinished is still false) or until completion. Any exception leaves here
        /// wrapped with a "Start:" prefix.
        /// </summary>
        public override void Start(CLS_FielTemporalInfo _FielConfig)
        {
            try
            {
                FielConfig = _FielConfig;
                if (DownloadCerKey(FielConfig))
                {
                    IsFinished = false;

                    CurrentStep = Steps.InitialPage;
                    // The root is expected to redirect to the CIEC login page, which is the only
                    // page the InitialPage step reacts to.
                    HideWebBrowser.Navigate(Links.VisorRoot);
                    if (WaitForFinish)
                    {
                        if (TimeOut > 0)
                        {
                            Wait(TimeOut);
                            if (!IsFinished)
                                ProcessError("Tiempo de espera finalizado.");
                        }
                        else
                            WaitToComplete();

                        // Turns an error recorded while waiting into an exception, so a blocking
                        // caller sees the failure instead of a silent return.
                        if (!string.IsNullOrEmpty(ErrorMessage))
                            throw new Exception(ErrorMessage);
                    }
                }
                else
                    ProcessError("No se pudieron descargar correctamente los archivos de la Fiel.");
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Start: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Runs after every page load. It first stores the response of any endpoint that just
        /// answered, then performs the action for CurrentStep. Because the capture methods move
        /// CurrentStep forward, one load both saves data and sends the next request.
        /// </summary>
        protected override void SATWebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                // Loads with no document carry nothing to read.
                if (HideWebBrowser.Document == null)
                    return;

                // Frames and intermediate loads also raise this event; only the completed
                // top-level document, whose path matches the browser's own URL, is processed.
                if (HideWebBrowser.ReadyState != WebBrowserReadyState.Complete || e.Url.AbsolutePath != (sender as System.Windows.Forms.WebBrowser).Url.AbsolutePath)
                    return;

                // During the first two steps, redirects pass through other pages; waiting for the
                // exact login page keeps the script injection and the e.firma login from running
                // on the wrong document.
                if (CurrentStep == Steps.InitialPage && !e.Url.AbsoluteUri.StartsWith(Links.LoginCiecPage))
                    return;
                if (CurrentStep == Steps.FielLogin && !e.Url.AbsoluteUri.StartsWith(Links.LoginFielPage))
                    return;

                // ENDPOINT RFC AMPLIADO
                if (e.Url.AbsoluteUri.StartsWith(Endpoints.RFCAmpliado))
                    AddResponseRFCAmpliadoToCollection();

                // ENDPOINT REGIMEENES
                if (e.Url.AbsoluteUri.StartsWith(Endpoints.ObtieneRegimenes))
                    GenerateMasterRegimenFilters();

                // ENDPOINT VISOR
                if (e.Url.AbsoluteUri.StartsWith(Endpoints.ConsultaIngresoEgreso))
                    AddResponseVisorJSONToCollection();

                // At this point the response, if any, has already moved the step forward. For
                // example, once the RFC Ampliado body is stored the step is RegimenesDelVisor, so
                // this same event requests the rules endpoint. Wait(1) runs before each step
                // action.
                Wait(1);
                switch (CurrentStep)
                {
                    case Steps.InitialPage:
                        callback?.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "SHOWLOADING",
                            MssgDet = "Redireccionado a eFirma...",
                            MssgGral = "Por favor espere..."
                        });
                        PerformInitialStep();
                        break;
                    case Steps.FielLogin:
                        callback?.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "SHOWLOADING",
                            MssgDet = "Cargando Pag. eFirma...",
                            MssgGral = "Por favor espere..."
                        });
                        PerformLoginByFiel();
                        break;
                    case Steps.RFCAmpliado:
                        callback?.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "SHOWLOADING",
                            MssgDet = "Consultando info del RFC Ampliado (" + RFC + ")...",
                            MssgGral = "Por favor espere..."
                        });
                        GetDataRFCAmpliadoEndpoint();
                        break;
                    case Steps.RegimenesDelVisor:
                        callback?.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "SHOWLOADING",
                            MssgDet = "Consultando reglas del Visor...",
                            MssgGral = "Por favor espere..."
                        });
                        GetDataRegimenesEndpoint();
                        break;
                    // The request is sent before the message so that QueringVisor already
                    // describes the rule just requested.
                    case Steps.VisorFacturas:
                        GetDataVisorEndpoint();
                        callback?.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "SHOWLOADING",
                            MssgDet = "Consultando" + (QueringVisor == null ? "" : ": " + QueringVisor),
                            MssgGral = "Por favor espere..."
                        });
                        break;
                    // Reached after LogOut has navigated to the logout page and set this step.
                    case Steps.LogOut:
                        callback?.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "SHOWLOADING",
                            MssgDet = "Cerrando sesión...",
                            MssgGral = "Por favor espere..."
                        });
                        PerformLogOut();
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                // Capture methods call LogOut before they rethrow; here the run is finished and
                // the error recorded with this method's prefix.
                PerformLogOut();
                ProcessError(string.Format("SATWebBrowser_DocumentCompleted: {0}", ex.Message));
            }
        }

        #region Step 2: RFC Ampliado
        /// <summary>
        /// Builds the query from ComputeMD5(RFC), a '|' and the escaped RFC. Passing a post body
        /// ("@") makes Navigate send a POST with the JSON content-type header.
        /// </summary>
        public void GetDataRFCAmpliadoEndpoint()
        {
            HideWebBrowser.Navigate(Endpoints.RFCAmpliado + new CLS_Funciones().ComputeMD5(RFC) + "|" + Uri.EscapeDataString(RFC), "", Encoding.UTF8.GetBytes("@"), "Content-Type: application/json; charset=utf-8\r\n");
        }

        /// <summary>
        /// Reads the body text as JSON. It rejects an empty, "null" or no-access body and an answer
        /// with no regimens, and otherwise maps each ClaveRegimen by position, so keys A and B
        /// become {0:"A", 1:"B"}. On success it moves to RegimenesDelVisor; on any failure it
        /// starts logout and rethrows with its own prefix.
        /// </summary>
        public void AddResponseRFCAmpliadoToCollection()
        {
            try
            {
                string RFCAmpliado = HideWebBrowser.Document.Body.OuterText;
                if (string.IsNullOrEmpty(RFCAmpliado.Trim()) || RFCAmpliado == InvalidResponse.Null || RFCAmpliado.Contains(InvalidResponse.NoAccessRFC))
                {
                    MensajeError = "La respuesta del endpoint con la info ampliada es invalida para el RFC '" + RFC + "' solicitado";
                    throw new Exception(MensajeError);
                }
                CLS_RFCAmpliadoEndpointInfo JsonRFCAmpliado = JsonConvert.DeserializeObject<CLS_RFCAmpliadoEndpointInfo>(RFCAmpliado);
                if (JsonRFCAmpliado == null || JsonRFCAmpliado.Regimenes.Count() == 0)
                {
                    MensajeError = "La respuesta obtenida no contiene regimen(es) para el RFC '" + RFC + "' solicitado";
                    throw new Exception(MensajeError);
                }
                RegimenesAmpliadoCollection = JsonRFCAmpliado.Regimenes.Select(r => r.ClaveRegimen).ToList().Select((r, i) => new { Index = i, Clave = r }).ToDictionary(r => r.Index, r => r.Clave.ToString());
                CurrentStep = Steps.RegimenesDelVisor;
            }
            catch (Exception ex)
            {
                LogOut();
                throw new Exception(string.Format("AddResponseRFCAmpliadoToCollection: {0}", ex.Message));
            }
        }
        #endregion

        #region Step 3: Rules Regimenes and CFDITipo
        /// <summary>
        /// Same POST form as the RFC Ampliado request; the query value comes from
        /// GetDimStringSAT(RFC).
        /// </summary>
        public void GetDataRegimenesEndpoint()
        {
            HideWebBrowser.Navigate(Endpoints.ObtieneRegimenes + new CLS_Funciones().GetDimStringSAT(RFC), "", Encoding.UTF8.GetBytes("@"), "Content-Type: application/json; charset=utf-8\r\n");
        }

        public void GenerateMasterRegimenFilters()
        {
            try
            {
                string ObtieneRegimenesData = HideWebBrowser.Document.Body.OuterText;
                if (string.IsNullOrEmpty(ObtieneRegimenesData) || ObtieneRegimenesData == InvalidResponse.Null || ObtieneRegimenesData.Contains(InvalidResponse.NoAccessRFC))
                {
                    MensajeError = "La respuesta del endpoint con las reglas del visor es invalido para el RFC '" + RFC + "' solicitado";
                    throw new Exception(MensajeError);
                }
                List<CLS_ObtieneRegimenesEndpointInfo> JsonRegimenes = JsonConvert.DeserializeObject<List<CLS_ObtieneRegimenesEndpointInfo>>(ObtieneRegimenesData);
                if (JsonRegimenes == null || JsonRegimenes.Count == 0)
                {
                    MensajeError = "Las reglas del visor no contiene ninguna regla para el RFC '" + RFC + "' solicitado";
                    throw new Exception(MensajeError);
                }
                callback?.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWLOADING",
                    MssgDet = "Generando reglas aplicables al visor...",
                    MssgGral = "Por favor espere..."
                });

                // Recibidos y Emitidos
                RegimenesRulesData = JsonRegimenes.Select(r => new { Id = r.Id, Valor = r.Valor, Activo = r.Activo, Ejercicio = r.Ejercicio, IngresoEgreso = r.IngresoEgreso }).GroupBy(r => new { Id = r.Id, Valor = r.Valor, Activo = r.Activo, Ejercicio = r.Ejercicio, IngresoEgreso = r.IngresoEgreso }).Select(r => r.FirstOrDefault()).Select(x => new CLS_ObtieneRegimenesEndpointInfo() { Id = x.Id, Valor = x.Valor, Activo = x.Activo, Ejercicio = x.Ejercicio, IngresoEgreso = x.IngresoEgreso, FasePrecarga = null }).ToList();


                // Todos
                if (Ejercicio == 0) // Todos los ejercicios
                    RegimenesRulesData = RegimenesRulesData.Where(r => r.Activo == true).ToList();
                // A negative Ejercicio matches neither filter, so every deduplicated rule stays,
                // inactive ones included.
                if (Ejercicio > 0) // Para un unico ejercicio
                    RegimenesRulesData = RegimenesRulesData.Where(r => r.Ejercicio == Ejercicio && r.Activo == true).ToList();

                if (RegimenesRulesData == null || RegimenesRulesData.Count() == 0)
                {
                    MensajeError = "El ejercicio " + (Ejercicio == 0 ? "Todos" : Ejercicio.ToString()) + " no contiene filtros aplicables para ser consultado en el visor";
                    throw new Exception(MensajeError);
                }
                var CountRules = RegimenesRulesData.GroupBy(r => new { Ejercicio = r.Ejercicio, IngresoEgreso = r.IngresoEgreso }).Select(g => new { key = g.Key, cnt = g.Count() }).Where(g => g.cnt >= 2);
                if (CountRules != null && CountRules.Count() > 0)
                {
                    foreach (var ag in CountRules)
                    {
                        RegimenesRulesData.Add(new CLS_ObtieneRegimenesEndpointInfo() { Id = "", Valor = "Todos", Activo = true, Ejercicio = ag.key.Ejercicio, IngresoEgreso = ag.key.IngresoEgreso, FasePrecarga = null });
                    }
                }

                // Lo pasa a la lista principal
                List<CLS_ObtieneRegimenesEndpointInfo> NewRegimenesRulesDataCollection = new List<CLS_ObtieneRegimenesEndpointInfo>();
                // The outer loop runs over the regimen keys, so all rules for key 0 come first,
                // then all for key 1. Valor is trimmed here, and that trimmed text is what later
                // goes into the book's REGIMEN column.
                foreach (var itemDict in RegimenesAmpliadoCollection)
                {
                    foreach (CLS_ObtieneRegimenesEndpointInfo myChildItem in RegimenesRulesData)
                        NewRegimenesRulesDataCollection.Add(new CLS_ObtieneRegimenesEndpointInfo() { Id = myChildItem.Id, Valor = myChildItem.Valor.Trim(), Activo = myChildItem.Activo, Ejercicio = myChildItem.Ejercicio, IngresoEgreso = myChildItem.IngresoEgreso, RegimenIDC = itemDict.Value });
                }
                RegimenesRulesData = NewRegimenesRulesDataCollection;
                // Starting at the count means the first decrement in GetDataVisorEndpoint points
                // at the last rule.
                IndexRegimenRule = RegimenesRulesData.Count();
                CurrentStep = Steps.VisorFacturas;
            }
            catch (Exception ex)
            {
                LogOut();
                throw new Exception(string.Format("GenerateMasterRegimenFilters: {0}", ex.Message));
            }
        }
        #endregion

        #region Step 4: Recibidos and Emitiods Visores
        /// <summary>
        /// Decrements the countdown, and if it is still 0 or more, posts the form for that rule.
        /// With 6 rules the calls use indexes 5, 4, … 0. A seventh call leaves it at -1 and sends
        /// nothing, so no further visor load follows.
        /// </summary>
        private void GetDataVisorEndpoint()
        {
            try
            {
                IndexRegimenRule--;
                if (IndexRegimenRule > -1)
                {
                    // Every field comes from the chosen rule except RFC. TipoFactura and TipoJSON
                    // use the rule's short codes, and StringPost turns the object into the
                    // url-encoded body.
                    PostDataVisoresSAT postDataVisoresSAT = new PostDataVisoresSAT()
                    {
                        RFC = RFC,
                        Ejercicio = RegimenesRulesData[IndexRegimenRule].Ejercicio.ToString(),
                        RegimenIDC = RegimenesRulesData[IndexRegimenRule].RegimenIDC,
                        Regimen = RegimenesRulesData[IndexRegimenRule].Id,
                        TipoFactura = RegimenesRulesData[IndexRegimenRule].FacturaDireccionShort.ToString(),
                        TipoJSON = RegimenesRulesData[IndexRegimenRule].CFDITipoShort.ToString()

                    };

                    QueringVisor = RegimenesRulesData[IndexRegimenRule].QueringDescriptionShort;
                    HideWebBrowser.Navigate(Endpoints.ConsultaIngresoEgreso, "", Encoding.UTF8.GetBytes(postDataVisoresSAT.StringPost), "Content-Type: application/x-www-form-urlencoded\r\n");
                }
            }
            catch (Exception ex)
            {
                LogOut();
                throw new Exception(string.Format("GetDataVisorEndpoint: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Stores the body under the current IndexRegimenRule, which still names the rule that was
        /// posted because the next decrement only happens in the following GetDataVisorEndpoint.
        /// Blank, "null" or denied bodies are only counted as rejected.
        /// </summary>
        protected void AddResponseVisorJSONToCollection()
        {
            string VisoresSATEndpoint = HideWebBrowser.Document.Body.OuterText;
            if (IndexRegimenRule > -1 && !(string.IsNullOrEmpty(VisoresSATEndpoint.Trim()) || VisoresSATEndpoint.Contains(InvalidResponse.NoAccessRFC) || VisoresSATEndpoint == InvalidResponse.Null))
            {
                VisorJSONCollection.Add(IndexRegimenRule, VisoresSATEndpoint);
                CurrentStep = Steps.VisorFacturas;
            }
            else
                RejectedResponsesVisorER++;

            // The book is built once stored plus rejected answers cover every rule. For example, 6
            // rules with 1 rejected build it when the fifth answer is stored.
            // CreateOrUpdateDataVisorBook then calls LogOut, so CurrentStep is already LogOut when
            // this event reaches its switch.
            if (RegimenesRulesData.Count - RejectedResponsesVisorER == VisorJSONCollection.Count)
                CreateOrUpdateDataVisorBook();
        }

        /// <summary>
        /// Requires both rules and stored answers. For each stored answer it deserializes the JSON,
        /// records its cut-off date, and calls FindAndSave for the rule's header with the cut-off
        /// and generation dates. It then upserts one row per period in the VisoresSAT_ENC book.
        /// Afterwards it saves the earliest cut-off date and starts logout, and any failure also
        /// starts logout before rethrowing with this method's prefix.
        /// </summary>
        public void CreateOrUpdateDataVisorBook()
        {
            try
            {
                if (RegimenesRulesData == null || RegimenesRulesData.Count() == 0)
                {
                    MensajeError = "No existe datos en las reglas del visor para crear o actualizar los registros del book";
                    throw new Exception(MensajeError);
                }
                if (VisorJSONCollection == null || VisorJSONCollection.Count() == 0)
                {
                    MensajeError = "No existe datos del visor para crear o actualizar los registros del book";
                    throw new Exception(MensajeError);
                }

                CLS_BookDataset JsonDataBook = new CLS_BookDataset("VisoresSAT_ENC", "NUM_DOC > 0");
                CLS_VisoresSATDataBAL VisoresSATDataBAL = new CLS_VisoresSATDataBAL();
                List<DateTime?> DateLastUpdate = new List<DateTime?>();

                foreach (KeyValuePair<int, string> ER in VisorJSONCollection)
                {
                    VisorERData = JsonConvert.DeserializeObject<CLS_VisoresSATEndpointInfo>(ER.Value);
                    DateLastUpdate.Add(VisorERData.Data.Factura.FechaCorte);
                    VisoresSATDataBAL.FindAndSave(new CLS_VisoresSATDataInfo()
                    {
                        FacturaDireccion = RegimenesRulesData[ER.Key].FacturaDireccionLong,
                        CFDITipo = RegimenesRulesData[ER.Key].CFDITipoLong,
                        Regimen = RegimenesRulesData[ER.Key].Valor,
                        Ejercicio = RegimenesRulesData[ER.Key].Ejercicio,
                        VisorTipo = CLS_VisoresSATDataInfo.TipoVisorEnum.Endpoint.ToString()
                    }, new CLS_VisoresSATDataInfo
                    {
                        FechaDeCorte = VisorERData.Data.Factura.FechaCorte,
                        FechaDeGeneracion = VisorERData.Data.Factura.FechaGeneracion
                    });

                    // Only the first ejercicio, first comprobante type and first value set of the
                    // answer are read; their periods become rows.
                    var PeriodosCollection = VisorERData.Data.Factura.SetEjercicio.First().SetTipoComprobantes.First().SetValores.First().SetPeriodo;
                    foreach (CLS_SetPeriodo Periodo in PeriodosCollection)
                    {
                        // The five columns direction, CFDI type, regimen, year and period form the
                        // row key, so a repeated run for the same rule overwrites rows instead of
                        // adding duplicates. The year goes in unquoted and the other values inside
                        // single quotes.
                        DataRow[] FoundDataRows = JsonDataBook.HeaderTable.Select("FACTURA_DIRECCION = '" + RegimenesRulesData[ER.Key].FacturaDireccionLong + "' AND CFDI_TIPO = '" + RegimenesRulesData[ER.Key].CFDITipoLong + "' AND REGIMEN = '" + RegimenesRulesData[ER.Key].Valor + "' AND "
                            + string.Format("{0} = {1} AND ", "EJERCICIO", RegimenesRulesData[ER.Key].Ejercicio)
                            + "PERIODO = '" + Periodo.NombrePeriodo + "'");
                        if (FoundDataRows.Count() > 0)
                        {
                            FoundDataRows.First()["FACTURA_DIRECCION"] = RegimenesRulesData[ER.Key].FacturaDireccionLong;
                            FoundDataRows.First()["CFDI_TIPO"] = RegimenesRulesData[ER.Key].CFDITipoLong;
                            FoundDataRows.First()["REGIMEN"] = RegimenesRulesData[ER.Key].Valor;
                            FoundDataRows.First()["EJERCICIO"] = RegimenesRulesData[ER.Key].Ejercicio;
                            FoundDataRows.First()["PERIODO"] = Periodo.NombrePeriodo;
                            FoundDataRows.First()["CANCELADAS"] = Periodo.CFDICancelados;
                            FoundDataRows.First()["VIGENTES"] = Periodo.CFDIVigentes;
                            FoundDataRows.First()["CFDI_TOTAL"] = Periodo.CFDITotal;
                            // Each null sum is written as 0.00f, so the column never receives a
                            // null from these fields.
                            FoundDataRows.First()["INGRESOS_COBRADOS_SIN_IMPUESTOS"] = Periodo.SumIngCobSinImp == null ? 0.00f : Periodo.SumIngCobSinImp;
                            FoundDataRows.First()["IMPORTE_PAGADO_SIN_IMPUESTOS"] = Periodo.SumImporPagSinImp == null ? 0.00f : Periodo.SumImporPagSinImp;
                            FoundDataRows.First()["IMPORTE_PAGADO"] = Periodo.SumImportePagado == null ? 0.00f : Periodo.SumImportePagado;
                            FoundDataRows.First()["SUBTOTAL"] = Periodo.SumSubTotal == null ? 0.00f : Periodo.SumSubTotal;
                            FoundDataRows.First()["DESCUENTO"] = Periodo.SumDescuento == null ? 0.00f : Periodo.SumDescuento;
                            FoundDataRows.First()["SUBTOTAL_NETO"] = Periodo.SumSubTotalNeto == null ? 0.00f : Periodo.SumSubTotalNeto;
                            FoundDataRows.First()["TOTAL"] = Periodo.SumTotal == null ? 0.00f : Periodo.SumTotal;
                            FoundDataRows.First()["RET_ISR"] = Periodo.SumRetISR == null ? 0.00f : Periodo.SumRetISR;
                            FoundDataRows.First()["RET_IVA"] = Periodo.SumRetIVA == null ? 0.00f : Periodo.SumRetIVA;
                            FoundDataRows.First()["RET_IEPS"] = Periodo.SumRetIEPS == null ? 0.00f : Periodo.SumRetIEPS;
                            FoundDataRows.First()["RET_TOTAL"] = Periodo.SumRetTotal == null ? 0.00f : Periodo.SumRetTotal;
                            FoundDataRows.First()["TRAS_IVA_BASE_NO_OBJETO"] = Periodo.SumTrasIVANoObjeto == null ? 0.00f : Periodo.SumTrasIVANoObjeto;
                            FoundDataRows.First()["TRAS_IVA_BASE_EXENTO"] = Periodo.SumTrasIVAExento == null ? 0.00f : Periodo.SumTrasIVAExento;
                            FoundDataRows.First()["TRAS_IVA_BASE_0"] = Periodo.SumTrasIVATasaBase0 == null ? 0.00f : Periodo.SumTrasIVATasaBase0;
                            FoundDataRows.First()["TRAS_IVA_BASE_8"] = Periodo.SumTrasIVATasaBase08 == null ? 0.00f : Periodo.SumTrasIVATasaBase08;
                            FoundDataRows.First()["TRAS_IVA_BASE_16"] = Periodo.SumTrasIVATasaBase16 == null ? 0.00f : Periodo.SumTrasIVATasaBase16;
                            FoundDataRows.First()["TRAS_IVA_IMPUESTO_8"] = Periodo.SumTrasIVATasa08 == null ? 0.00f : Periodo.SumTrasIVATasa08;
                            FoundDataRows.First()["TRAS_IVA_IMPUESTO_16"] = Periodo.SumTrasIVATasa16 == null ? 0.00f : Periodo.SumTrasIVATasa16;
                            FoundDataRows.First()["TRAS_IVA"] = Periodo.SumTrasIVA == null ? 0.00f : Periodo.SumTrasIVA;
                            FoundDataRows.First()["TRAS_IEPS_BASE"] = Periodo.SumTrasIEPSBase == null ? 0.00f : Periodo.SumTrasIEPSBase;
                            FoundDataRows.First()["TRAS_IEPS_IMPUESTO"] = Periodo.SumTrasIEPS == null ? 0.00f : Periodo.SumTrasIEPS;
                            FoundDataRows.First()["TRAS_TOTAL"] = Periodo.SumTrasTotal == null ? 0.00f : Periodo.SumTrasTotal;
                        }
                        else
                        {
                            // No matching row exists yet; it gets the same key columns and the
                            // same null-to-0.00f rule as the update branch above.
                            DataRow newRow = JsonDataBook.HeaderTable.NewRow();
                            newRow["FACTURA_DIRECCION"] = RegimenesRulesData[ER.Key].FacturaDireccionLong;
                            newRow["CFDI_TIPO"] = RegimenesRulesData[ER.Key].CFDITipoLong;
                            newRow["REGIMEN"] = RegimenesRulesData[ER.Key].Valor;
                            newRow["EJERCICIO"] = RegimenesRulesData[ER.Key].Ejercicio;
                            newRow["PERIODO"] = Periodo.NombrePeriodo;
                            newRow["CANCELADAS"] = Periodo.CFDICancelados;
                            newRow["VIGENTES"] = Periodo.CFDIVigentes;
                            newRow["CFDI_TOTAL"] = Periodo.CFDITotal;
                            newRow["INGRESOS_COBRADOS_SIN_IMPUESTOS"] = Periodo.SumIngCobSinImp == null ? 0.00f : Periodo.SumIngCobSinImp;
                            newRow["IMPORTE_PAGADO_SIN_IMPUESTOS"] = Periodo.SumImporPagSinImp == null ? 0.00f : Periodo.SumImporPagSinImp;
                            newRow["IMPORTE_PAGADO"] = Periodo.SumImportePagado == null ? 0.00f : Periodo.SumImportePagado;
                            newRow["SUBTOTAL"] = Periodo.SumSubTotal == null ? 0.00f : Periodo.SumSubTotal;
                            newRow["DESCUENTO"] = Periodo.SumDescuento == null ? 0.00f : Periodo.SumDescuento;
                            newRow["SUBTOTAL_NETO"] = Periodo.SumSubTotalNeto == null ? 0.00f : Periodo.SumSubTotalNeto;
                            newRow["TOTAL"] = Periodo.SumTotal == null ? 0.00f : Periodo.SumTotal;
                            newRow["RET_ISR"] = Periodo.SumRetISR == null ? 0.00f : Periodo.SumRetISR;
                            newRow["RET_IVA"] = Periodo.SumRetIVA == null ? 0.00f : Periodo.SumRetIVA;
                            newRow["RET_IEPS"] = Periodo.SumRetIEPS == null ? 0.00f : Periodo.SumRetIEPS;
                            newRow["RET_TOTAL"] = Periodo.SumRetTotal == null ? 0.00f : Periodo.SumRetTotal;
                            newRow["TRAS_IVA_BASE_NO_OBJETO"] = Periodo.SumTrasIVANoObjeto == null ? 0.00f : Periodo.SumTrasIVANoObjeto;
                            newRow["TRAS_IVA_BASE_EXENTO"] = Periodo.SumTrasIVAExento == null ? 0.00f : Periodo.SumTrasIVAExento;
                            newRow["TRAS_IVA_BASE_0"] = Periodo.SumTrasIVATasaBase0 == null ? 0.00f : Periodo.SumTrasIVATasaBase0;
                            newRow["TRAS_IVA_BASE_8"] = Periodo.SumTrasIVATasaBase08 == null ? 0.00f : Periodo.SumTrasIVATasaBase08;
                            newRow["TRAS_IVA_BASE_16"] = Periodo.SumTrasIVATasaBase16 == null ? 0.00f : Periodo.SumTrasIVATasaBase16;
                            newRow["TRAS_IVA_IMPUESTO_8"] = Periodo.SumTrasIVATasa08 == null ? 0.00f : Periodo.SumTrasIVATasa08;
                            newRow["TRAS_IVA_IMPUESTO_16"] = Periodo.SumTrasIVATasa16 == null ? 0.00f : Periodo.SumTrasIVATasa16;
                            newRow["TRAS_IVA"] = Periodo.SumTrasIVA == null ? 0.00f : Periodo.SumTrasIVA;
                            newRow["TRAS_IEPS_BASE"] = Periodo.SumTrasIEPSBase == null ? 0.00f : Periodo.SumTrasIEPSBase;
                            newRow["TRAS_IEPS_IMPUESTO"] = Periodo.SumTrasIEPS == null ? 0.00f : Periodo.SumTrasIEPS;
                            newRow["TRAS_TOTAL"] = Periodo.SumTrasTotal == null ? 0.00f : Periodo.SumTrasTotal;
                            JsonDataBook.HeaderTable.Rows.Add(newRow);
                        }
                        // Called once per period inside the loop, after that period's row has been
                        // changed or added.
                        JsonDataBook.Update();
                    }
                }
                CLS_VisoresSATBAL VisoresSATBAL = new CLS_VisoresSATBAL();
                // Ascending order followed by First picks the earliest cut-off date among all
                // stored answers.
                VisoresSATBAL.SetVarEnvLastUpdate(DateLastUpdate.OrderBy(f => f.Value).First().Value);

                LogOut();
            }
            catch (Exception ex)
            {
                LogOut();
                throw new Exception(string.Format("CreateOrUpdateDataVisorBook: {0}", ex.Message));
            }
        }
        #endregion

        /// <summary>
        /// Injects a script into the CIEC login page that defines a function sending the document
        /// to the e.firma login path, then calls it. The step becomes FielLogin, so only the
        /// e.firma login page will trigger the next action.
        /// </summary>
        private void PerformInitialStep()
        {
            try
            {
                // Crea el elemento de script para redirigir directo al login con eFirma
                HtmlElement head = HideWebBrowser.Document.GetElementsByTagName("head")[0];
                HtmlElement scriptEl = HideWebBrowser.Document.CreateElement("script");
#pragma warning disable CS0618 // El tipo o el miembro están obsoletos
                // The obsolete DomElement gives the underlying mshtml element, cast so that its
                // script type and text can be set.
                IHTMLScriptElement element = (IHTMLScriptElement)scriptEl.DomElement;
#pragma warning restore CS0618 // El tipo o el miembro están obsoletos
                element.type = "text/javascript";
                element.text = "function OpenEFirma() {document.location.href='/nidp/app/login?id=fiel&sid=0&option=credential&sid=0'}";
                head.AppendChild(scriptEl);
                HideWebBrowser.Document.InvokeScript("OpenEFirma");
                CurrentStep = Steps.FielLogin;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("PerformInitialStep: {0}", ex.Message));
            }
        }

        /// <summary>
        /// If the page shows one of two "not found" or "can't reach" texts, it goes back to the
        /// visor root and restarts at InitialPage. The count is checked before it is increased, so
        /// five retries are made and the sixth consecutive error page throws. Otherwise it runs
        /// EFirmaLogin and moves to RFCAmpliado, so the next qualifying load sends the RFC Ampliado
        /// request.
        /// </summary>
        private void PerformLoginByFiel()
        {
            try
            {
                if (HideWebBrowser.Document.Body.InnerText.Contains("File or directory not found.") || HideWebBrowser.Document.Body.InnerText.Contains("Can’t reach this page"))
                {
                    if (LoginAttempts >= 5)
                        throw new Exception("No se logro iniciar sesión, el portal del sat no responde.");

                    LoginAttempts++;
                    HideWebBrowser.Navigate(Links.VisorRoot);
                    CurrentStep = Steps.InitialPage;
                    return;
                }
                else
                    LoginAttempts = 0;
                EFirmaLogin(callback);
                CurrentStep = Steps.RFCAmpliado;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("PerformLoginByFiel: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Only ends the run through ProcessFinished; leaving the portal session is LogOut's job.
        /// </summary>
        public void PerformLogOut()
        {
            ProcessFinished();
        }

        /// <summary>
        /// Calls DownloadCerKey again and pauses with Wait(3), then sets the LogOut step before
        /// navigating. That order makes the logout page's DocumentCompleted run the LogOut case,
        /// which ends the run.
        /// </summary>
        private void LogOut()
        {
            DownloadCerKey(FielConfig);
            Wait(3);
            CurrentStep = Steps.LogOut;
            HideWebBrowser.Navigate(Links.LogOut);
        }
    }
}
