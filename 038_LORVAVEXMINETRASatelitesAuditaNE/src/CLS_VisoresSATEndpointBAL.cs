/*
 * Drives a hidden browser through e-signature login to the tax portal's invoice viewer, pulls rule
 * and summary data from its JSON endpoints and writes it into two book datasets. Start loads the
 * viewer root, and each DocumentCompleted event advances a step machine held in the static
 * CurrentStep. In each event the loaded URL picks a parser, the parser moves the step, and the
 * switch in the same event sends the next request. The rules reply becomes RulesGlobal, and one
 * viewer query is posted per rule while an index counts down. The replies, keyed by that index,
 * become book rows once all have arrived; a general-viewer query and logout follow.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisorIngresos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisoresSAT;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.FileManager;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.WebBrowser;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System.Windows.Forms;
using mshtml;
using Newtonsoft.Json;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    // the browser control: inside the Core namespace the name alone means the Core.WebBrowser namespace
    using WebBrowser = System.Windows.Forms.WebBrowser;
    /// <summary>
    /// Step methods that fail call LogOut and rethrow with their own name prefixed, and the
    /// DocumentCompleted catch adds its own prefix. A failed rule parse therefore surfaces as
    /// "SATWebBrowser_DocumentCompleted: GenerateMasterRulesFilters: ..." with the inner text also
    /// left in MensajeError.
    /// </summary>
    public class CLS_VisoresSATEndpointBAL : CLS_SatWebBase
    {
        /// <summary>
        /// Static, so every instance of the class reads and writes the same step. It is set before
        /// each navigation whose completed page must be handled under the new step.
        /// </summary>
        public static Steps CurrentStep;
        /// <summary>
        /// Counts consecutive error pages seen on the e-signature login page; it goes back to zero
        /// as soon as a normal page loads there.
        /// </summary>
        int LoginAttempts;
        /// <summary>
        /// Year filter for rules and general-viewer periods: 0 keeps active rules of every year,
        /// and a positive value keeps only that year's active rules. A negative value matches
        /// neither filter branch, so no filtering happens.
        /// </summary>
        public int Ejercicio { get; set; }

        /// <summary>
        /// Taxpayer key that every request after login is built from and that every error message
        /// quotes, so it must be set before Start.
        /// </summary>
        public string RFC { get; set; }
        /// <summary>
        /// Holds the text of the last validation failure raised by a parsing step; the thrown
        /// exception carries the same text.
        /// </summary>
        public string MensajeError { get; set; }
        /// <summary>
        /// Countdown cursor into RulesGlobal used by GetDataVisorEndpoint and
        /// AddResponseVisorJSONToCollection.
        /// </summary>
        private int IndexRegimenRule;
        /// <summary>
        /// Countdown cursor into RulesGlobal for the ER viewer queries. GenerateMasterRulesFilters
        /// sets it to the rule count, GetDataVisorEREndpoint decrements it before each request, and
        /// AddResponseVisorERJSONToCollection stores the reply under its current value.
        /// </summary>
        private int IndexRulesGlobal;
        /// <summary>
        /// Optional progress sink; every FireEvent call is guarded by a null check, so leaving it
        /// null only silences the loading messages.
        /// </summary>
        public CLS_BackgroundCallBack callback;
        /// <summary>
        /// Last deserialized ER viewer reply, reassigned for each stored JSON string in
        /// CreateOrUpdateDataVisorBook.
        /// </summary>
        private CLS_VisoresSATEndpointInfo VisorERData;
        /// <summary>
        /// ER viewer JSON bodies keyed by the RulesGlobal index they were requested for.
        /// CreateOrUpdateDataVisorBook uses that key to find the rule that labels each row, and
        /// Dictionary.Add throws if the same key arrives twice.
        /// </summary>
        private Dictionary<int, string> VisorJSONCollection;
        /// <summary>
        /// Regimen keys of the RFC, keyed by their position 0..n-1 in the RFC-ampliado reply. Every
        /// rule is copied once per entry, so this count multiplies the number of viewer queries.
        /// </summary>
        private Dictionary<int, string> RegimenesAmpliadoCollection;
        /// <summary>
        /// Portal URLs; DocumentCompleted matches the two login pages as prefixes to tell which
        /// page has loaded.
        /// </summary>
        private struct Links
        {
            public const string LoginCiecPage = "https://loginda.siat.sat.gob.mx/nidp/wsfed/ep?id=ciec&sid=0&option=credential&sid=0";
            public const string LoginFielPage = "https://loginda.siat.sat.gob.mx/nidp/app/login?id=fiel&sid=0&option=credential&sid=0";
            public const string VisorRoot = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx";
            public const string LogOut = "https://loginda.siat.sat.gob.mx/nidp/app/plogout";

        }
        /// <summary>
        /// JSON endpoint bases with the RFC or request text appended. DocumentCompleted matches
        /// each one as a URL prefix to choose the parser for the loaded body.
        /// </summary>
        private struct Endpoints
        {
            public const string ConsultaIngresoEgreso = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx/Bridge/ConsultaIngresoEgreso/";
            public const string ObtieneRegimenes = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx/Bridge/ObtieneRegimenes/?rfc=";
            public const string ObtieneData = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx/Bridge/ObtieneData/?rfc=";
            public const string RFCAmpliado = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx/Session/RFCAmpliado/?requestString=";
        }
        /// <summary>
        /// Body texts that mark an endpoint reply as unusable: the literal JSON null, or any text
        /// containing the no-access notice.
        /// </summary>
        private struct InvalidResponse
        {
            public const string NoAccessRFC = "Este rfc no cuenta con los permisos de acceso";
            public const string Null = "null";
        }
        /// <summary>
        /// States of the DocumentCompleted switch. A normal run goes through them in declaration
        /// order, VisorFacturasSimplificado repeats once per rule, and LogOut can be reached from
        /// any failure.
        /// </summary>
        public enum Steps
        {
            InitialPage,
            FielLogin,
            RFCAmpliado,
            RegimenesDelVisor,
            VisorFacturasSimplificado,
            VisorFacturasGeneral,
            LogOut
        }
        /// <summary>
        /// Both constructors create the two dictionaries empty, so later Add and foreach calls
        /// never meet null; this one passes no browser to the base.
        /// </summary>
        public CLS_VisoresSATEndpointBAL()
        {
            VisorJSONCollection = new Dictionary<int, string>();
            RegimenesAmpliadoCollection = new Dictionary<int, string>();
        }
        public CLS_VisoresSATEndpointBAL(WebBrowser webBrowser) : base(webBrowser)
        {
            VisorJSONCollection = new Dictionary<int, string>();
            RegimenesAmpliadoCollection = new Dictionary<int, string>();
        }

        /// <summary>
        /// Stores the e-signature config, which LogOut reuses, and only starts navigating when
        /// DownloadCerKey reports success. Navigate returns at once, and the flow then runs event
        /// by event in DocumentCompleted. With WaitForFinish the call blocks, bounded by TimeOut
        /// when it is positive or until completion otherwise, and any exception is rewrapped with a
        /// "Start: " prefix.
        /// </summary>
        public override void Start(CLS_FielTemporalInfo _FielConfig)
        {
            try
            {
                FielConfig = _FielConfig;
                if (DownloadCerKey(FielConfig))
                {
                    // Reset so the wait below tracks this run and not a finished flag left from an
                    // earlier one.
                    IsFinished = false;
                    CurrentStep = Steps.InitialPage;
                    HideWebBrowser.Navigate(Links.VisorRoot);

                    if (WaitForFinish)
                    {
                        if (TimeOut > 0)
                        {
                            // A positive TimeOut bounds the whole flow; if it has not finished by
                            // then the run is reported as timed out.
                            Wait(TimeOut);
                            if (!IsFinished)
                            {
                                ProcessError("Tiempo de espera finalizado.");
                            }
                        }
                        else
                        {
                            WaitToComplete();
                        }
                        // A non-empty ErrorMessage after the wait is turned into an exception for
                        // the caller.
                        if (!string.IsNullOrEmpty(ErrorMessage))
                        {
                            throw new Exception(ErrorMessage);
                        }
                    }
                }
                else
                {
                    ProcessError("No se pudieron descargar correctamente los archivos de la Fiel.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Start: {0}", ex.Message));
            }
        }
        /// <summary>
        /// WebBrowser raises this event for frames and intermediate pages too, so the guards first
        /// drop events until the document is fully loaded and the event's path equals the browser's
        /// current path. Next the URL prefix picks a parser for the JSON body, and the switch in
        /// the same call issues the next request. For example, when the ObtieneData reply loads,
        /// GenerateMasterRulesFilters sets VisorFacturasSimplificado and the switch immediately
        /// posts the first viewer query.
        /// </summary>
        protected override void SATWebBrowser_DocumentCompleted(object sender,
            WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                // Events can arrive before a document object exists; those are ignored.
                if (HideWebBrowser.Document == null) return;
                if (HideWebBrowser.ReadyState != WebBrowserReadyState.Complete
                    || e.Url.AbsolutePath != (sender as WebBrowser).Url.AbsolutePath)
                    return;
                // Start's navigation is only acted on once it has landed on the CIEC login page,
                // which PerformInitialStep works on. Likewise the FielLogin step waits for the
                // e-signature login page before trying to log in.
                if (CurrentStep == Steps.InitialPage
                    && !e.Url.AbsoluteUri.StartsWith(Links.LoginCiecPage)) return;
                if (CurrentStep == Steps.FielLogin
                    && !e.Url.AbsoluteUri.StartsWith(Links.LoginFielPage)) return;
                // Parsers run before the switch so that the step they set is acted on in this same
                // event.
                if (e.Url.AbsoluteUri.StartsWith(Endpoints.RFCAmpliado)) AddResponseRFCAmpliadoToCollection();
                if (e.Url.AbsoluteUri.StartsWith(Endpoints.ObtieneData)) GenerateMasterRulesFilters();
                if (e.Url.AbsoluteUri.StartsWith(Endpoints.ConsultaIngresoEgreso)) AddResponseVisorERJSONToCollection();
                // Matches the general-viewer query sent by the VisorFacturasGeneral case below.
                if (e.Url.AbsoluteUri.StartsWith("https://ptscvisorcfdi.clouda.sat.gob.mx/Bridge/ConsultaIngreso/?rfc=")) CreateOrUpdateDataVisorGeneralBook();
                Wait(1);
                switch (CurrentStep)
                {
                    case Steps.InitialPage:
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo
                            {
                                StepCustom = "SHOWLOADING",
                                MssgDet = "Redireccionado a eFirma...",
                                MssgGral = "Por favor espere..."
                            });
                        PerformInitialStep();
                        break;
                    case Steps.FielLogin:
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo
                            {
                                StepCustom = "SHOWLOADING",
                                MssgDet = "Cargando Pag. eFirma...",
                                MssgGral = "Por favor espere..."
                            });
                        PerformLoginByFiel();
                        break;
                    case Steps.RFCAmpliado:
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo
                            {
                                StepCustom = "SHOWLOADING",
                                MssgDet = "Consultando info del RFC Ampliado (" + RFC + ")...",
                                MssgGral = "Por favor espere..."
                            });
                        GetDataRFCAmpliadoEndpoint();
                        break;
                    case Steps.RegimenesDelVisor:
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo
                            {
                                StepCustom = "SHOWLOADING",
                                MssgDet = "Consultando reglas del Visor...",
                                MssgGral = "Por favor espere..."
                            });
                        GetDataGlobalRulesEndpoint();
                        break;
                    // The request is sent before the progress event so that QueringVisor already
                    // describes the rule just posted. When GetDataVisorEREndpoint finds the cursor
                    // below zero, it sends nothing.
                    case Steps.VisorFacturasSimplificado:
                        GetDataVisorEREndpoint();
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo
                            {
                                StepCustom = "SHOWLOADING",
                                MssgDet = "Consultando" + (QueringVisor == null ? "" : ": " + QueringVisor),
                                MssgGral = "Por favor espere..."
                            });
                        break;
                    case Steps.VisorFacturasGeneral:
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo
                            {
                                StepCustom = "SHOWLOADING",
                                MssgDet = "Consultando Visor General",
                                MssgGral = "Por favor espere..."
                            });
                        // The query always asks for ejercicio 0;
                        // CreateOrUpdateDataVisorGeneralBook applies the year filter while parsing
                        // the reply.
                        HideWebBrowser.Navigate("https://ptscvisorcfdi.clouda.sat.gob.mx/Bridge/ConsultaIngreso/?rfc=" + Uri.EscapeDataString(RFC) + "&ejercicio=" + 0);
                        break;
                    case Steps.LogOut:
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo
                            {
                                StepCustom = "SHOWLOADING",
                                MssgDet = "Cerrando sesión...",
                                MssgGral = "Por favor espere..."
                            });
                        PerformLogOut();
                        break;
                }
            }
            catch (Exception ex)
            {
                // PerformLogOut ends the flow before ProcessError records the message with this
                // method's name prefixed. Step methods that already called LogOut have opened the
                // logout page by this point.
                PerformLogOut();
                ProcessError(string.Format("SATWebBrowser_DocumentCompleted: {0}", ex.Message));
            }
        }
        /// <summary>
        /// WebBrowser.Navigate issues a POST whenever post data is given, so the one-character body
        /// makes this request a POST. The request string is the ComputeMD5 result for the RFC, a
        /// pipe, and the URL-escaped RFC. AddResponseRFCAmpliadoToCollection handles the reply when
        /// DocumentCompleted sees this prefix.
        /// </summary>
        public void GetDataRFCAmpliadoEndpoint()
        {
            CLS_Funciones globalFunctions = new CLS_Funciones();
            HideWebBrowser.Navigate(Endpoints.RFCAmpliado + globalFunctions.ComputeMD5(RFC) + "|" + Uri.EscapeDataString(RFC),
              "",
              System.Text.Encoding.UTF8.GetBytes("@"),
              "Content-Type: application/json; charset=utf-8\r\n");
        }

        /// <summary>
        /// Reads the page text as JSON and rejects blank, null or no-access bodies as well as
        /// replies without regimens; any failure logs out and rethrows. On success the step moves
        /// to RegimenesDelVisor, which the switch in the same event acts on by requesting the rule
        /// data.
        /// </summary>
        public void AddResponseRFCAmpliadoToCollection()
        {
            try
            {
                string Response = HideWebBrowser.Document.Body.OuterText;
                // Unlike the other parsers, the body is trimmed before the blank check, so
                // whitespace-only text is rejected too.
                if (string.IsNullOrEmpty(Response.Trim())
                    || Response == InvalidResponse.Null
                    || Response.Contains(InvalidResponse.NoAccessRFC))
                {
                    MensajeError = "La respuesta del endpoint con la info ampliada" +
                        " es invalida para el RFC '" + RFC + "' solicitado";
                    throw new Exception(MensajeError);
                }
                CLS_RFCAmpliadoEndpointInfo RFCAmpliadoEndpointInfos =
                    JsonConvert.DeserializeObject<CLS_RFCAmpliadoEndpointInfo>(Response);
                if (RFCAmpliadoEndpointInfos == null || RFCAmpliadoEndpointInfos.Regimenes.Count() == 0)
                {
                    MensajeError = "La respuesta obtenida no contiene regimen(es) para" +
                        " el RFC '" + RFC + "' solicitado";
                    throw new Exception(MensajeError);
                }
                // ToDictionary replaces whatever an earlier run left, and keys come from element
                // position. Regimens [A, B] become {0: A, 1: B}, and a repeated regimen key still
                // gets its own entry.
                RegimenesAmpliadoCollection = RFCAmpliadoEndpointInfos.Regimenes
                 .Select(ra => ra.ClaveRegimen).ToList()
                 .Select((r, index) => new { Index = index, Clave = r })
                 .ToDictionary(r => r.Index, r => r.Clave.ToString());
                CurrentStep = Steps.RegimenesDelVisor;
            }
            catch (Exception ex)
            {
                // LogOut sets the LogOut step and opens the logout page before the exception
                // leaves.
                LogOut();
                throw new Exception(string.Format("AddResponseRFCAmpliadoToCollection: {0}", ex.Message));
            }
        }
        /// <summary>
        /// EndPoint: Regimenes para Visores.
        /// </summary>
        public void GetDataRegimenesEndpoint()
        {
            CLS_Funciones globalFunctions = new CLS_Funciones();
            // Same POST pattern as the other endpoint calls, with the RFC passed through
            // GetDimStringSAT before it is appended.
            HideWebBrowser.Navigate(Endpoints.ObtieneRegimenes + globalFunctions.GetDimStringSAT(RFC),
              "",
              System.Text.Encoding.UTF8.GetBytes("@"),
              "Content-Type: application/json; charset=utf-8\r\n");
        }
        public void GenerateMasterRegimenFilters()
        {
            try
            {
                string Response = HideWebBrowser.Document.Body.OuterText;
                if (string.IsNullOrEmpty(Response)
                    || Response == InvalidResponse.Null
                    || Response.Contains(InvalidResponse.NoAccessRFC))
                {
                    MensajeError = "La respuesta del endpoint con las reglas del visor" +
                        " es invalido para el RFC '" + RFC + "' solicitado";
                    throw new Exception(MensajeError);
                }
                List<CLS_ObtieneRegimenesEndpointInfo> RegimenesData =
                    JsonConvert.DeserializeObject<List<CLS_ObtieneRegimenesEndpointInfo>>(Response);
                if (RegimenesData == null || RegimenesData.Count == 0)
                {
                    MensajeError = "Las reglas del visor no contiene ninguna" +
                        " regla para el RFC '" + RFC + "' solicitado";
                    throw new Exception(MensajeError);
                }
                if (callback != null)
                    callback.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Generando reglas aplicables al visor...",
                        MssgGral = "Por favor espere..."
                    });
                // The two GroupBy passes leave one record per distinct Id, Valor, Activo,
                // Ejercicio and IngresoEgreso combination, with FasePrecarga cleared; three
                // identical rows in the reply become one.
                RegimenesRulesData = RegimenesData
                    .GroupBy(r => new
                    {
                        r.Id,
                        r.Valor,
                        r.Activo,
                        r.Ejercicio,
                        r.IngresoEgreso
                    }).Select(r => new CLS_ObtieneRegimenesEndpointInfo
                    {
                        Id = r.Key.Id,
                        Valor = r.Key.Valor,
                        Activo = r.Key.Activo,
                        Ejercicio = r.Key.Ejercicio,
                        IngresoEgreso = r.Key.IngresoEgreso,
                        FasePrecarga = null
                    })
                    .GroupBy(r => new
                    {
                        r.Id,
                        r.Valor,
                        r.Activo,
                        r.Ejercicio,
                        r.IngresoEgreso
                    }).Select(r => r.FirstOrDefault()).ToList();
                //En caso de consultar TODOS los ejercicios
                //  debemos eliminar las reglas que esten inactivas
                if (Ejercicio == 0)
                {
                    RegimenesRulesData = RegimenesRulesData.Where(r => r.Activo).ToList();
                }
                //En caso de consultar un ejercicio en especial
                //  debemos eliminar las reglas que esten inactivas y ademas de ello
                //  quedarnos solo con el ejercicio solicitado
                if (Ejercicio > 0)
                {
                    RegimenesRulesData = RegimenesRulesData.Where(r => r.Ejercicio == Ejercicio && r.Activo).ToList();
                }
                if (RulesGlobal == null || RulesGlobal.Count() == 0)
                {
                    MensajeError = "El ejercicio " + (Ejercicio == 0 ? "Todos" : Ejercicio.ToString()) + " no contiene filtros" +
                        " aplicables para ser consultado en el visor";
                    throw new Exception(MensajeError);
                }
                //Agrega los filtros de 'Todos' para cada combinación
                //  de ejercicio e ingreso/egreso con dos o más reglas.
                var TodosFiltrosWithDuplicates = RulesGlobal
                    .GroupBy(r => new { r.Ejercicio, r.IngresoEgreso }).Where(g => g.Count() >= 2).Select(g => new { g.Key, cnt = g.Count() })
                    .ToList();
                if (TodosFiltrosWithDuplicates != null && TodosFiltrosWithDuplicates.Count() > 0)
                {
                    foreach (var Filtro in TodosFiltrosWithDuplicates)
                    {
                        RegimenesRulesData.Add(new CLS_ObtieneRegimenesEndpointInfo
                        {
                            Id = "",
                            Valor = "Todos",
                            Activo = true,
                            Ejercicio = Filtro.Key.Ejercicio,
                            IngresoEgreso = Filtro.Key.IngresoEgreso,
                            FasePrecarga = null
                        });
                    }
                }
                //Agrega y replica los filtros de Bridge/ObtieneRegimenes
                //  para cada Regimen obtenido del RFC actual
                List<CLS_ObtieneRegimenesEndpointInfo> RegimenesRulesDataComplete =
                    new List<CLS_ObtieneRegimenesEndpointInfo>();
                // The nested loops multiply the counts: two regimens and five rules give ten
                // entries, each with its Valor trimmed and RegimenIDC set to the regimen key.
                foreach (KeyValuePair<int, string> RCollection in RegimenesAmpliadoCollection)
                {
                    foreach (CLS_ObtieneRegimenesEndpointInfo Regimen in RegimenesRulesData)
                    {
                        RegimenesRulesDataComplete.Add(new CLS_ObtieneRegimenesEndpointInfo
                        {
                            Id = Regimen.Id,
                            Valor = Regimen.Valor.Trim(),
                            Activo = Regimen.Activo,
                            Ejercicio = Regimen.Ejercicio,
                            IngresoEgreso = Regimen.IngresoEgreso,
                            RegimenIDC = RCollection.Value
                        });
                    }
                }
                RegimenesRulesData = RegimenesRulesDataComplete;
                IndexRegimenRule = RulesGlobal.Count();
                CurrentStep = Steps.VisorFacturasSimplificado;
            }
            catch (Exception ex)
            {
                LogOut();
                throw new Exception(string.Format("GenerateMasterRegimenFilters: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Sent from the RegimenesDelVisor step. GenerateMasterRulesFilters parses the reply once
        /// DocumentCompleted recognises the ObtieneData prefix.
        /// </summary>
        public void GetDataGlobalRulesEndpoint()
        {
            CLS_Funciones globalFunctions = new CLS_Funciones();
            HideWebBrowser.Navigate(Endpoints.ObtieneData + globalFunctions.GetDimStringSAT(RFC),
              "",
              System.Text.Encoding.UTF8.GetBytes("@"),
              "Content-Type: application/json; charset=utf-8\r\n");
        }
        /// <summary>
        /// Turns the ObtieneData reply into RulesGlobal, the list of viewer queries to run. It
        /// dedupes the regimen, payment-method and PODEBI lists, applies the Ejercicio filter and
        /// requires each list to be non-empty. A regimen rule is kept only when a payment-method
        /// rule and a PODEBI rule share its Id, year, income/expense value, payment method and
        /// PODEBI mark. Each kept rule is copied once per RFC regimen, and any failed check logs
        /// out and rethrows.
        /// </summary>
        public void GenerateMasterRulesFilters()
        {
            try
            {
                string Response = HideWebBrowser.Document.Body.OuterText;
                if (string.IsNullOrEmpty(Response)
                    || Response == InvalidResponse.Null
                    || Response.Contains(InvalidResponse.NoAccessRFC))
                {
                    MensajeError = "La respuesta del endpoint con las reglas del visor" +
                        " es invalido para el RFC '" + RFC + "' solicitado";
                    throw new Exception(MensajeError);
                }
                if (callback != null)
                    callback.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Extrayendo reglas aplicables al visor...",
                        MssgGral = "Por favor espere..."
                    });
                CLS_ObtieneDataEndpointInfo ObtieneDataEndpointInfo =
                    JsonConvert.DeserializeObject<CLS_ObtieneDataEndpointInfo>(Response);
                if (ObtieneDataEndpointInfo == null)
                {
                    MensajeError = "Las reglas del visor no contiene ninguna" +
                        " regla para el RFC '" + RFC + "' solicitado";
                    throw new Exception(MensajeError);
                }
                if (callback != null)
                    callback.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Generando reglas aplicables al visor...",
                        MssgGral = "Por favor espere..."
                    });
                List<CLS_RuleRegimenes> ObtieneRegimenes = ObtieneDataEndpointInfo.Regimenes;
                List<CLS_RuleMetodosPago> ObtieneMetodosPago = ObtieneDataEndpointInfo.MetodosPago;
                List<CLS_RuleMarcasPODEBI> ObtieneMarcasPODEBI = ObtieneDataEndpointInfo.MarcasPODEBI;
                // Each double GroupBy reduces a list to one record per distinct key with
                // FasePrecarga cleared. The payment-method and PODEBI records also get a null
                // Valor, which is not part of their key.
                ObtieneRegimenes = ObtieneRegimenes
                    .GroupBy(r => new
                    {
                        r.Id,
                        r.Valor,
                        r.Activo,
                        r.Ejercicio,
                        r.IngresoEgreso,
                        r.MetodoPago,
                        r.MarcaPODEBI
                    })
                    .Select(r => new CLS_RuleRegimenes
                    {
                        Id = r.Key.Id,
                        Valor = r.Key.Valor,
                        Activo = r.Key.Activo,
                        Ejercicio = r.Key.Ejercicio,
                        IngresoEgreso = r.Key.IngresoEgreso,
                        FasePrecarga = null,
                        MetodoPago = r.Key.MetodoPago,
                        MarcaPODEBI = r.Key.MarcaPODEBI
                    })
                    .GroupBy(r => new
                    {
                        r.Id,
                        r.Valor,
                        r.Activo,
                        r.Ejercicio,
                        r.IngresoEgreso,
                        r.MetodoPago,
                        r.MarcaPODEBI
                    }).Select(r => r.FirstOrDefault()).ToList();
                ObtieneMetodosPago = ObtieneMetodosPago
                    .GroupBy(r => new
                    {
                        r.Id,
                        r.Activo,
                        r.Ejercicio,
                        r.IngresoEgreso,
                        r.MetodoPago,
                        r.MarcaPODEBI
                    }).Select(r => new CLS_RuleMetodosPago
                    {
                        Id = r.Key.Id,
                        Valor = null,
                        Activo = r.Key.Activo,
                        Ejercicio = r.Key.Ejercicio,
                        IngresoEgreso = r.Key.IngresoEgreso,
                        FasePrecarga = null,
                        MetodoPago = r.Key.MetodoPago,
                        MarcaPODEBI = r.Key.MarcaPODEBI
                    })
                    .GroupBy(r => new
                    {
                        r.Id,
                        r.Activo,
                        r.Ejercicio,
                        r.IngresoEgreso,
                        r.MetodoPago,
                        r.MarcaPODEBI
                    }).Select(r => r.FirstOrDefault()).ToList();
                ObtieneMarcasPODEBI = ObtieneMarcasPODEBI
                    .GroupBy(r => new
                    {
                        r.Id,
                        r.Activo,
                        r.Ejercicio,
                        r.IngresoEgreso,
                        r.MetodoPago,
                        r.MarcaPODEBI
                    }).Select(r => new CLS_RuleMarcasPODEBI
                    {
                        Id = r.Key.Id,
                        Valor = null,
                        Activo = r.Key.Activo,
                        Ejercicio = r.Key.Ejercicio,
                        IngresoEgreso = r.Key.IngresoEgreso,
                        FasePrecarga = null,
                        MetodoPago = r.Key.MetodoPago,
                        MarcaPODEBI = r.Key.MarcaPODEBI
                    })
                    .GroupBy(r => new
                    {
                        r.Id,
                        r.Activo,
                        r.Ejercicio,
                        r.IngresoEgreso,
                        r.MetodoPago,
                        r.MarcaPODEBI
                    }).Select(r => r.FirstOrDefault()).ToList();
                //En caso de consultar TODOS los ejercicios
                //  debemos eliminar las reglas que esten inactivas
                if (Ejercicio == 0)
                {
                    ObtieneRegimenes = ObtieneRegimenes.Where(r => r.Activo).ToList();
                    ObtieneMetodosPago = ObtieneMetodosPago.Where(r => r.Activo).ToList();
                    ObtieneMarcasPODEBI = ObtieneMarcasPODEBI.Where(r => r.Activo).ToList();
                }
                //En caso de consultar un ejercicio en especial
                //  debemos eliminar las reglas que esten inactivas y ademas de ello
                //  quedarnos solo con el ejercicio solicitado
                if (Ejercicio > 0)
                {
                    ObtieneRegimenes = ObtieneRegimenes.Where(r => r.Activo && r.Ejercicio == Ejercicio).ToList();
                    ObtieneMetodosPago = ObtieneMetodosPago.Where(r => r.Activo && r.Ejercicio == Ejercicio).ToList();
                    ObtieneMarcasPODEBI = ObtieneMarcasPODEBI.Where(r => r.Activo && r.Ejercicio == Ejercicio).ToList();
                }
                // Each list must keep at least one rule after filtering, or the run stops with a
                // message naming the list that came out empty.
                if (ObtieneRegimenes == null || ObtieneRegimenes.Count() == 0)
                {
                    MensajeError = "El ejercicio " + (Ejercicio == 0 ? "Todos" : Ejercicio.ToString()) + " no contiene filtros" +
                        " de 'Regimenes' aplicables para ser consultado en el visor";
                    throw new Exception(MensajeError);
                }
                if (ObtieneMetodosPago == null || ObtieneMetodosPago.Count() == 0)
                {
                    MensajeError = "El ejercicio " + (Ejercicio == 0 ? "Todos" : Ejercicio.ToString()) + " no contiene filtros" +
                        " de 'Métodos de Pago' aplicables para ser consultado en el visor";
                    throw new Exception(MensajeError);
                }
                if (ObtieneMarcasPODEBI == null || ObtieneMarcasPODEBI.Count() == 0)
                {
                    MensajeError = "El ejercicio " + (Ejercicio == 0 ? "Todos" : Ejercicio.ToString()) + " no contiene filtros" +
                        " de 'Marcas PODEBI' aplicables para ser consultado en el visor";
                    throw new Exception(MensajeError);
                }
                int EncontroCoincidenciaPODEBI = 0;
                //Agrega y replica los filtros de Bridge/ObtieneData
                //  para cada Regimen obtenido del RFC actual
                RulesGlobal = new List<CLS_RuleGlobal>();
                foreach (KeyValuePair<int, string> RCollection in RegimenesAmpliadoCollection)
                {
                    foreach (CLS_RuleRegimenes RuleReg in ObtieneRegimenes)
                    {
                        // The counts only decide presence, so a companion match count of 2 acts
                        // like 1 and never yields extra queries. A regimen rule with a
                        // payment-method match but no PODEBI match is dropped.
                        int EncontroCoincidenciaMDP = ObtieneMetodosPago.Count(r => r.Id == RuleReg.Id
                            && r.Ejercicio == RuleReg.Ejercicio && r.IngresoEgreso == RuleReg.IngresoEgreso
                            && r.MetodoPago == RuleReg.MetodoPago && r.MarcaPODEBI == RuleReg.MarcaPODEBI);
                        EncontroCoincidenciaPODEBI = ObtieneMarcasPODEBI.Count(r => r.Id == RuleReg.Id
                            && r.Ejercicio == RuleReg.Ejercicio && r.IngresoEgreso == RuleReg.IngresoEgreso
                            && r.MetodoPago == RuleReg.MetodoPago && r.MarcaPODEBI == RuleReg.MarcaPODEBI);
                        if (EncontroCoincidenciaMDP >= 1 && EncontroCoincidenciaPODEBI >= 1)
                        {
                            // RegimenIDC records which RFC regimen this copy belongs to; with two
                            // regimens each kept rule appears twice, differing only there.
                            RulesGlobal.Add(new CLS_RuleGlobal
                            {
                                Id = RuleReg.Id,
                                Valor = RuleReg.Valor.Trim(),
                                Ejercicio = RuleReg.Ejercicio,
                                IngresoEgreso = RuleReg.IngresoEgreso,
                                RegimenIDC = RCollection.Value,
                                MetodoPago = RuleReg.MetodoPago,
                                MarcaPODEBI = RuleReg.MarcaPODEBI
                            });
                        }
                    }
                }
                // Matches can all fail even when every list is non-empty, so the combined list is
                // checked again.
                if (RulesGlobal.Count() == 0)
                {
                    MensajeError = "El ejercicio " + (Ejercicio == 0 ? "Todos" : Ejercicio.ToString()) + " no contiene filtros" +
                        " aplicables para ser consultado en el visor";
                    throw new Exception(MensajeError);
                }
                // The cursor starts at the count because GetDataVisorEREndpoint decrements before
                // indexing: with 3 rules it requests indices 2, 1 and 0.
                IndexRulesGlobal = RulesGlobal.Count();
                // Setting this step makes the switch in the current DocumentCompleted call send
                // the first viewer query right away.
                CurrentStep = Steps.VisorFacturasSimplificado;
            }
            catch (Exception ex)
            {
                LogOut();
                throw new Exception(string.Format("GenerateMasterRulesFilters: {0}", ex.Message));
            }
        }
        private void GetDataVisorEndpoint()
        {
            try
            {
                IndexRegimenRule--;
                if (IndexRegimenRule > -1)
                {
                    PostDataVisoresSAT PostDataVisor = new PostDataVisoresSAT
                    {
                        RFC = RFC,
                        Ejercicio = RulesGlobal[IndexRegimenRule].Ejercicio.ToString(),
                        RegimenIDC = RulesGlobal[IndexRegimenRule].RegimenIDC,
                        Regimen = RulesGlobal[IndexRegimenRule].Id,
                        TipoFactura = RulesGlobal[IndexRegimenRule].FacturaDireccionShort.ToString(),
                        TipoJSON = RulesGlobal[IndexRegimenRule].CFDITipoShort.ToString()
                    };
                    QueringVisor = RulesGlobal[IndexRegimenRule].QueringDescriptionShort;
                    HideWebBrowser.Navigate(Endpoints.ConsultaIngresoEgreso,
                    "",
                    System.Text.Encoding.UTF8.GetBytes(PostDataVisor.StringPost),
                    "Content-Type: application/x-www-form-urlencoded\r\n");
                }
            }
            catch (Exception ex)
            {
                LogOut();
                throw new Exception(string.Format("GetDataVisorEndpoint: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Posts one form-encoded viewer query for the rule under the decremented cursor, using
        /// StringPostExtended, which also carries the payment method and PODEBI mark. Once the
        /// cursor is below zero nothing is sent, so calls after the last rule make no request.
        /// </summary>
        private void GetDataVisorEREndpoint()
        {
            try
            {
                IndexRulesGlobal--;
                if (IndexRulesGlobal > -1)
                {
                    PostDataVisoresSAT PostDataVisor = new PostDataVisoresSAT
                    {
                        RFC = RFC,
                        Ejercicio = RulesGlobal[IndexRulesGlobal].Ejercicio.ToString(),
                        RegimenIDC = RulesGlobal[IndexRulesGlobal].RegimenIDC,
                        Regimen = RulesGlobal[IndexRulesGlobal].Id,
                        TipoFactura = RulesGlobal[IndexRulesGlobal].FacturaDireccionShort.ToString(),
                        TipoJSON = RulesGlobal[IndexRulesGlobal].CFDITipoShort.ToString(),
                        MetodoPago = RulesGlobal[IndexRulesGlobal].MetodoPago,
                        MarcaPODEBI = RulesGlobal[IndexRulesGlobal].MarcaPODEBI
                    };
                    // Kept for the progress message that the switch shows right after this call.
                    QueringVisor = RulesGlobal[IndexRulesGlobal].QueringDescriptionShort;
                    HideWebBrowser.Navigate(Endpoints.ConsultaIngresoEgreso,
                    "",
                    System.Text.Encoding.UTF8.GetBytes(PostDataVisor.StringPostExtended),
                    "Content-Type: application/x-www-form-urlencoded\r\n");
                }
            }
            catch (Exception ex)
            {
                LogOut();
                throw new Exception(string.Format("GetDataVisorEREndpoint: {0}", ex.Message));
            }
        }
        protected void AddResponseVisorJSONToCollection()
        {
            string Response = HideWebBrowser.Document.Body.OuterText;
            if (IndexRegimenRule > -1 && !string.IsNullOrEmpty(Response.Trim())
                && !Response.Contains(InvalidResponse.NoAccessRFC) && Response != InvalidResponse.Null)
            {
                VisorJSONCollection.Add(IndexRegimenRule, Response);
                CurrentStep = Steps.VisorFacturasSimplificado;
            }
            else RejectedResponsesVisorER++;
            if (RulesGlobal.Count - RejectedResponsesVisorER == VisorJSONCollection.Count)
            {
                CreateOrUpdateDataVisorBook();
            }
        }
        /// <summary>
        /// Stores each usable viewer reply under the cursor value it was requested with and counts
        /// unusable ones in RejectedResponsesVisorER. Completion is reached when stored plus
        /// rejected replies equal the rule count. With 4 rules and 1 rejected reply, the book is
        /// written once 3 bodies are stored, and CreateOrUpdateDataVisorBook then sets
        /// VisorFacturasGeneral for this event's switch.
        /// </summary>
        protected void AddResponseVisorERJSONToCollection()
        {
            string Response = HideWebBrowser.Document.Body.OuterText;
            if (IndexRulesGlobal > -1 && !string.IsNullOrEmpty(Response.Trim())
                && !Response.Contains(InvalidResponse.NoAccessRFC) && Response != InvalidResponse.Null)
            {
                VisorJSONCollection.Add(IndexRulesGlobal, Response);
                CurrentStep = Steps.VisorFacturasSimplificado;
            }
            else RejectedResponsesVisorER++;
            if (RulesGlobal.Count - RejectedResponsesVisorER == VisorJSONCollection.Count)
            {
                CreateOrUpdateDataVisorBook();
            }
        }

        /// <summary>
        /// Counts replies that were blank, null or no-access, so completion does not wait for them.
        /// </summary>
        private int RejectedResponsesVisorER;
        /// <summary>
        /// Short description of the rule last queried, used only in progress messages.
        /// </summary>
        private string QueringVisor;
        /// <summary>
        /// Regimen rules built by GenerateMasterRegimenFilters.
        /// </summary>
        private List<CLS_ObtieneRegimenesEndpointInfo> RegimenesRulesData;
        /// <summary>
        /// Viewer queries built by GenerateMasterRulesFilters. Its indices are the keys of
        /// VisorJSONCollection, so the list must stay unchanged while replies are pending.
        /// </summary>
        private List<CLS_RuleGlobal> RulesGlobal;
        /// <summary>
        /// Writes every stored ER reply into the VisoresSAT_ENC book. Each reply gets one
        /// FindAndSave with the rule's identifying values and the reply's dates. Each of its
        /// periods then updates the row with the same seven key values, or adds a row if none
        /// exists, and Book.Update runs after every period. The latest cut-off date is saved
        /// through SetVarEnvLastUpdate, and the step moves to the general viewer.
        /// </summary>
        public void CreateOrUpdateDataVisorBook()
        {
            try
            {
                if (callback != null)
                    callback.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Cargando visores...",
                        MssgGral = "Por favor espere..."
                    });
                if (RulesGlobal == null || RulesGlobal.Count == 0)
                {
                    MensajeError = "No existe datos en las reglas del visor" +
                        " para crear o actualizar los registros del book";
                    throw new Exception(MensajeError);
                }
                if (VisorJSONCollection == null || VisorJSONCollection.Count == 0)
                {
                    MensajeError = "No existe datos del visor" +
                        " para crear o actualizar los registros del book";
                    throw new Exception(MensajeError);
                }
                CLS_BookDataset Book = new CLS_BookDataset("VisoresSAT_ENC", "NUM_DOC > 0");
                CLS_VisoresSATDataBAL VisoresSATDataBAL = new CLS_VisoresSATDataBAL();
                List<DateTime?> LastUpdate = new List<DateTime?>();
                if (callback != null)
                    callback.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Importando visores...",
                        MssgGral = "Por favor espere..."
                    });
                foreach (KeyValuePair<int, string> Collection in VisorJSONCollection)
                {
                    // FloatParseHandling.Decimal makes Json.NET read floating-point tokens as
                    // decimal, so money totals do not pass through double.
                    VisorERData = JsonConvert.DeserializeObject<CLS_VisoresSATEndpointInfo>(Collection.Value,
                        new JsonSerializerSettings
                        {
                            FloatParseHandling = FloatParseHandling.Decimal
                        });
                    //Lo guardamos para recuperar la fechaCorte mayor
                    LastUpdate.Add(VisorERData.Data.Factura.FechaCorte);
                    // The first object carries the rule's identifying values and the second
                    // carries the cut-off and generation dates taken from the reply.
                    VisoresSATDataBAL.FindAndSave(new CLS_VisoresSATDataInfo
                    {
                        FacturaDireccion = RulesGlobal[Collection.Key].FacturaDireccionLong,
                        CFDITipo = RulesGlobal[Collection.Key].CFDITipoLong,
                        Regimen = RulesGlobal[Collection.Key].Valor,
                        Ejercicio = RulesGlobal[Collection.Key].Ejercicio,
                        VisorTipo = CLS_VisoresSATDataInfo.TipoVisorEnum.ER.ToString(),
                        MetodoDePago = RulesGlobal[Collection.Key].MetodoPago,
                        ConLeyendaFiscalPODEBI = RulesGlobal[Collection.Key].MarcaPODEBI
                    }, new CLS_VisoresSATDataInfo
                    {
                        FechaDeCorte = VisorERData.Data.Factura.FechaCorte,
                        FechaDeGeneracion = VisorERData.Data.Factura.FechaGeneracion
                    });
                    // Only the first year, first voucher type and first value set of the reply are
                    // read. First() throws on an empty list, and the catch then logs out and
                    // rethrows.
                    foreach (CLS_SetPeriodo Periodos in VisorERData.Data.Factura.SetEjercicio.First().SetTipoComprobantes.First().SetValores.First().SetPeriodo)
                    {
                        // DataTable.Select filter expression: text columns are compared quoted,
                        // while EJERCICIO is compared as a number, for example EJERCICIO = 2022.
                        DataRow[] Rows = Book.HeaderTable.Select(@"FACTURA_DIRECCION = '" + RulesGlobal[Collection.Key].FacturaDireccionLong + "'" +
                                @" AND CFDI_TIPO = '" + RulesGlobal[Collection.Key].CFDITipoLong + "'" +
                                @" AND REGIMEN = '" + RulesGlobal[Collection.Key].Valor + "'" +
                                @" AND " + string.Format("{0} = {1}", "EJERCICIO", RulesGlobal[Collection.Key].Ejercicio) +
                                @" AND METODO_DE_PAGO = '" + RulesGlobal[Collection.Key].MetodoPago + "'" +
                                @" AND CON_LEYENDA_FISCAL_PODEBI = '" + RulesGlobal[Collection.Key].MarcaPODEBI + "'" +
                                @" AND PERIODO = '" + Periodos.NombrePeriodo + "'");
                        if (Rows.Count() > 0)
                        {
                            if (callback != null)
                                callback.FireEvent(new CLS_BackgroundResponseInfo
                                {
                                    StepCustom = "SHOWLOADING",
                                    MssgDet = "Actualizando Visor ER " + Periodos.NombrePeriodo + "|" + RulesGlobal[Collection.Key].QueringDescriptionShort,
                                    MssgGral = "Por favor espere..."
                                });
                            Rows.First()["FACTURA_DIRECCION"] = RulesGlobal[Collection.Key].FacturaDireccionLong;
                            Rows.First()["CFDI_TIPO"] = RulesGlobal[Collection.Key].CFDITipoLong;
                            Rows.First()["REGIMEN"] = RulesGlobal[Collection.Key].Valor;
                            Rows.First()["METODO_DE_PAGO"] = RulesGlobal[Collection.Key].MetodoPago;
                            Rows.First()["CON_LEYENDA_FISCAL_PODEBI"] = RulesGlobal[Collection.Key].MarcaPODEBI;
                            Rows.First()["EJERCICIO"] = RulesGlobal[Collection.Key].Ejercicio;
                            Rows.First()["PERIODO"] = Periodos.NombrePeriodo;
                            Rows.First()["CANCELADAS"] = Periodos.CFDICancelados;
                            Rows.First()["VIGENTES"] = Periodos.CFDIVigentes;
                            Rows.First()["CFDI_TOTAL"] = Periodos.CFDITotal;
                            // Missing sums are stored as 0 instead of DBNull, and the new-row
                            // branch below does the same.
                            Rows.First()["INGRESOS_COBRADOS_SIN_IMPUESTOS"] = Periodos.SumIngCobSinImp ?? 0;
                            Rows.First()["IMPORTE_PAGADO_SIN_IMPUESTOS"] = Periodos.SumImporPagSinImp ?? 0;
                            Rows.First()["IMPORTE_PAGADO"] = Periodos.SumImportePagado ?? 0;
                            Rows.First()["SUBTOTAL"] = Periodos.SumSubTotal ?? 0;
                            Rows.First()["DESCUENTO"] = Periodos.SumDescuento ?? 0;
                            Rows.First()["SUBTOTAL_NETO"] = Periodos.SumSubTotalNeto ?? 0;
                            Rows.First()["TOTAL"] = Periodos.SumTotal ?? 0;
                            Rows.First()["RET_ISR"] = Periodos.SumRetISR ?? 0;
                            Rows.First()["RET_IVA"] = Periodos.SumRetIVA ?? 0;
                            Rows.First()["RET_IEPS"] = Periodos.SumRetIEPS ?? 0;
                            Rows.First()["RET_TOTAL"] = Periodos.SumRetTotal ?? 0;
                            Rows.First()["TRAS_IVA_BASE_PODEBI"] = Periodos.SumTrasBaseIVAPODEBI ?? 0;
                            Rows.First()["TRAS_IVA_BASE_NO_OBJETO"] = Periodos.SumTrasIVANoObjeto ?? 0;
                            Rows.First()["TRAS_IVA_BASE_EXENTO"] = Periodos.SumTrasIVAExento ?? 0;
                            Rows.First()["TRAS_IVA_BASE_0"] = Periodos.SumTrasIVATasaBase0 ?? 0;
                            Rows.First()["TRAS_IVA_BASE_8"] = Periodos.SumTrasIVATasaBase08 ?? 0;
                            Rows.First()["TRAS_IVA_BASE_16"] = Periodos.SumTrasIVATasaBase16 ?? 0;
                            Rows.First()["TRAS_IVA_IMPUESTO_8"] = Periodos.SumTrasIVATasa08 ?? 0;
                            Rows.First()["TRAS_IVA_IMPUESTO_16"] = Periodos.SumTrasIVATasa16 ?? 0;
                            Rows.First()["TRAS_IVA"] = Periodos.SumTrasIVA ?? 0;
                            Rows.First()["TRAS_IEPS_BASE"] = Periodos.SumTrasIEPSBase ?? 0;
                            Rows.First()["TRAS_IEPS_IMPUESTO"] = Periodos.SumTrasIEPS ?? 0;
                            Rows.First()["TRAS_TOTAL"] = Periodos.SumTrasTotal ?? 0;
                        }
                        else
                        {
                            if (callback != null)
                                callback.FireEvent(new CLS_BackgroundResponseInfo
                                {
                                    StepCustom = "SHOWLOADING",
                                    MssgDet = "Guardando Visor ER " + Periodos.NombrePeriodo + "|" +RulesGlobal[Collection.Key].QueringDescriptionShort,
                                    MssgGral = "Por favor espere..."
                                });
                            DataRow NewRow = Book.HeaderTable.NewRow();
                            NewRow["FACTURA_DIRECCION"] = RulesGlobal[Collection.Key].FacturaDireccionLong;
                            NewRow["CFDI_TIPO"] = RulesGlobal[Collection.Key].CFDITipoLong;
                            NewRow["REGIMEN"] = RulesGlobal[Collection.Key].Valor;
                            NewRow["METODO_DE_PAGO"] = RulesGlobal[Collection.Key].MetodoPago;
                            NewRow["CON_LEYENDA_FISCAL_PODEBI"] = RulesGlobal[Collection.Key].MarcaPODEBI;
                            NewRow["EJERCICIO"] = RulesGlobal[Collection.Key].Ejercicio;
                            NewRow["PERIODO"] = Periodos.NombrePeriodo;
                            NewRow["CANCELADAS"] = Periodos.CFDICancelados;
                            NewRow["VIGENTES"] = Periodos.CFDIVigentes;
                            NewRow["CFDI_TOTAL"] = Periodos.CFDITotal;
                            NewRow["INGRESOS_COBRADOS_SIN_IMPUESTOS"] = Periodos.SumIngCobSinImp ?? 0;
                            NewRow["IMPORTE_PAGADO_SIN_IMPUESTOS"] = Periodos.SumImporPagSinImp ?? 0;
                            NewRow["IMPORTE_PAGADO"] = Periodos.SumImportePagado ?? 0;
                            NewRow["SUBTOTAL"] = Periodos.SumSubTotal ?? 0;
                            NewRow["DESCUENTO"] = Periodos.SumDescuento ??0;
                            NewRow["SUBTOTAL_NETO"] = Periodos.SumSubTotalNeto ?? 0;
                            NewRow["TOTAL"] = Periodos.SumTotal ?? 0;
                            NewRow["RET_ISR"] = Periodos.SumRetISR ?? 0;
                            NewRow["RET_IVA"] = Periodos.SumRetIVA ?? 0;
                            NewRow["RET_IEPS"] = Periodos.SumRetIEPS ?? 0;
                            NewRow["RET_TOTAL"] = Periodos.SumRetTotal ?? 0;
                            NewRow["TRAS_IVA_BASE_PODEBI"] = Periodos.SumTrasBaseIVAPODEBI ?? 0;
                            NewRow["TRAS_IVA_BASE_NO_OBJETO"] = Periodos.SumTrasIVANoObjeto ?? 0;
                            NewRow["TRAS_IVA_BASE_EXENTO"] = Periodos.SumTrasIVAExento ?? 0;
                            NewRow["TRAS_IVA_BASE_0"] = Periodos.SumTrasIVATasaBase0 ?? 0;
                            NewRow["TRAS_IVA_BASE_8"] = Periodos.SumTrasIVATasaBase08 ?? 0;
                            NewRow["TRAS_IVA_BASE_16"] = Periodos.SumTrasIVATasaBase16 ?? 0;
                            NewRow["TRAS_IVA_IMPUESTO_8"] = Periodos.SumTrasIVATasa08 ?? 0;
                            NewRow["TRAS_IVA_IMPUESTO_16"] = Periodos.SumTrasIVATasa16 ?? 0;
                            NewRow["TRAS_IVA"] = Periodos.SumTrasIVA ?? 0;
                            NewRow["TRAS_IEPS_BASE"] = Periodos.SumTrasIEPSBase ?? 0;
                            NewRow["TRAS_IEPS_IMPUESTO"] = Periodos.SumTrasIEPS ?? 0;
                            NewRow["TRAS_TOTAL"] = Periodos.SumTrasTotal ?? 0;
                            Book.HeaderTable.Rows.Add(NewRow);
                        }
                        VisorERData = null;
                        Book.Update();
                    }
                }
                CLS_VisoresSATBAL VisoresSATBAL = new CLS_VisoresSATBAL();
                // Picks the latest FechaCorte among all replies.
                VisoresSATBAL.SetVarEnvLastUpdate(LastUpdate.OrderByDescending(r => r.Value).First().GetValueOrDefault(DateTime.MinValue));
                CurrentStep = Steps.VisorFacturasGeneral;
            }
            catch (Exception ex)
            {
                LogOut();
                throw new Exception(string.Format("CreateOrUpdateDataVisorBook: {0}", ex.Message));
            }
        }

        private void CreateOrUpdateDataVisorGeneralBook()
        {
            try
            {
                CLS_BookDataset Book = new CLS_BookDataset("VisorIngresoPortalSAT", "NUM_DOC > 0");
                if (callback != null)
                    callback.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Cargando Visor General...",
                        MssgGral = "Por favor espere..."
                    });
                CLS_VisoresSATDataBAL VisoresSATDataBAL = new CLS_VisoresSATDataBAL();
                CLS_VisoresSATBAL VisorPortalSATBAL = new CLS_VisoresSATBAL();
                CLS_RootJsonInfo JsonData = JsonConvert.DeserializeObject<CLS_RootJsonInfo>(HideWebBrowser.Document.Body.OuterText,
                    new JsonSerializerSettings
                    {
                        FloatParseHandling = FloatParseHandling.Decimal
                    });
                // A body that parses to null or lacks ingresos writes nothing, and the run still
                // logs out.
                if (JsonData != null && JsonData.ingresos != null)
                {
                    if (callback != null)
                        callback.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "SHOWLOADING",
                            MssgDet = "Importando Visor General...",
                            MssgGral = "Por favor espere..."
                        });
                    List<CLS_EjercicioEinfo> Ejercicios = new List<CLS_EjercicioEinfo>();
                    foreach (var Ingreso in JsonData.ingresos)
                    {
                        // With a specific Ejercicio, an entry that lacks that year is skipped and
                        // later entries are still read.
                        if (Ingreso.setEjercicio.FindAll(x => x.ejercicio == Ejercicio.ToString()).Count == 0 && Ejercicio > 0) continue;
                        // Ejercicio 0 takes every year of the entry; a positive value keeps only
                        // the matching years.
                        Ejercicios = Ingreso.setEjercicio;
                        if (Ejercicio > 0) Ejercicios = Ingreso.setEjercicio.FindAll(x => x.ejercicio == Ejercicio.ToString());
                        // Called once per entry, so with several entries the last entry's cut-off
                        // date is the last one passed.
                        VisorPortalSATBAL.SetVarEnvLastUpdate(Ingreso.fechaCorte);
                        foreach (var EjercicioInfo in Ejercicios)
                        {
                            int IDEjercicio;
                            // A year that fails to parse leaves IDEjercicio at 0, and the lookup
                            // and FindAndSave then use year 0.
                            int.TryParse(EjercicioInfo.ejercicio, out IDEjercicio);
                            VisoresSATDataBAL.FindAndSave(new CLS_VisoresSATDataInfo
                            {
                                FacturaDireccion = CLS_VisoresSATDataInfo.FacturaDireccionEnum.Recibidas.ToString(),
                                CFDITipo = CLS_VisoresSATDataInfo.CFDITipoEnum.Todos.ToString(),
                                Regimen = "Todos",
                                Ejercicio = IDEjercicio,
                                VisorTipo = CLS_VisoresSATDataInfo.TipoVisorEnum.IG.ToString(),
                                MetodoDePago = null,
                                ConLeyendaFiscalPODEBI = null,
                            }, new CLS_VisoresSATDataInfo
                            {
                                FechaDeCorte = Ingreso.fechaCorte,
                                FechaDeGeneracion = null
                            });
                            foreach (var Periodos in EjercicioInfo.setPeriodo)
                            {
                                DataRow[] EnlazarFila = new DataRow[0];
                                // Example filter: EJERCICIO = '2022' AND PERIODO = 'name'. Here
                                // the year is compared quoted, unlike in the ER book filter.
                                EnlazarFila = Book.HeaderTable.Select(string.Format("{0} = '{1}' AND {2} = '{3}'",
                                  "EJERCICIO", IDEjercicio,
                                  "PERIODO", Periodos.namePeriodo));
                                if (EnlazarFila.Count() > 0)
                                {
                                    if (callback != null)
                                        callback.FireEvent(new CLS_BackgroundResponseInfo
                                        {
                                            StepCustom = "SHOWLOADING",
                                            MssgDet = string.Format("Actualizando Visor General {0}|{1}...", IDEjercicio, Periodos.namePeriodo),
                                            MssgGral = "Por favor espere..."
                                        });
                                    EnlazarFila[0]["VIGENTES"] = Periodos.cfdiVigentes;
                                    EnlazarFila[0]["CANCELADOS"] = Periodos.cfdiCancelados;
                                    EnlazarFila[0]["TOTAL"] = Periodos.cfdiTotal;
                                    EnlazarFila[0]["TOTAL_MONETARIO"] = Periodos.sumTotal;
                                    EnlazarFila[0]["SUBTOTAL"] = Periodos.sumSubTotal;
                                    EnlazarFila[0]["DESCUENTO"] = Periodos.sumDescuento;
                                    EnlazarFila[0]["RET_ISR"] = Periodos.sumRetISR;
                                    EnlazarFila[0]["RET_IVA"] = Periodos.sumRetIVA;
                                    EnlazarFila[0]["RET_IEPS"] = Periodos.sumRetIEPS;
                                    EnlazarFila[0]["RET_TOTAL"] = Periodos.sumRetTotal;
                                    EnlazarFila[0]["TRAS_IVA"] = Periodos.sumTrasIVA;
                                    EnlazarFila[0]["TRAS_IEPS"] = Periodos.sumTrasIEPS;
                                    EnlazarFila[0]["TRAS_TOTAL"] = Periodos.sumTrasTotal;
                                }
                                else
                                {
                                    if (callback != null)
                                        callback.FireEvent(new CLS_BackgroundResponseInfo
                                        {

                                            StepCustom = "SHOWLOADING",
                                            MssgDet = string.Format("Guardando Visor General {0}|{1}...", IDEjercicio, Periodos.namePeriodo),
                                            MssgGral = "Por favor espere..."
                                        });
                                    DataRow NewRow = Book.HeaderTable.NewRow();
                                    NewRow["PERIODO"] = Periodos.namePeriodo;
                                    NewRow["EJERCICIO"] = EjercicioInfo.ejercicio;
                                    NewRow["VIGENTES"] = Periodos.cfdiVigentes;
                                    NewRow["CANCELADOS"] = Periodos.cfdiCancelados;
                                    NewRow["TOTAL"] = Periodos.cfdiTotal;
                                    NewRow["SUBTOTAL"] = Periodos.sumSubTotal;
                                    NewRow["DESCUENTO"] = Periodos.sumDescuento;
                                    NewRow["TOTAL_MONETARIO"] = Periodos.sumTotal;
                                    NewRow["RET_ISR"] = Periodos.sumRetISR;
                                    NewRow["RET_IVA"] = Periodos.sumRetIVA;
                                    NewRow["RET_IEPS"] = Periodos.sumRetIEPS;
                                    NewRow["RET_TOTAL"] = Periodos.sumRetTotal;
                                    NewRow["TRAS_IVA"] = Periodos.sumTrasIVA;
                                    NewRow["TRAS_IEPS"] = Periodos.sumTrasIEPS;
                                    NewRow["TRAS_TOTAL"] = Periodos.sumTrasTotal;
                                    Book.HeaderTable.Rows.Add(NewRow);
                                }
                            }
                            // The book is saved once per year, after all of that year's periods.
                            Book.Update();
                        }
                    }
                }
                LogOut();
            }
            catch (Exception ex)
            {
                throw new Exception("CreateOrUpdateDataVisorGeneralBook: " + ex.Message + "\n" + ex.StackTrace);
            }
        }
        /// <summary>
        /// InvokeScript can only call functions that the page defines, so a script element defining
        /// OpenEFirma is added to the head and then invoked. The function points the page at the
        /// e-signature login path on the same host. The step is set afterwards, and the FielLogin
        /// guard in DocumentCompleted waits until that page has loaded.
        /// </summary>
        private void PerformInitialStep()
        {
            try
            {
                HtmlElement headWebElem = HideWebBrowser.Document.CreateElement("script");
                IHTMLScriptElement scriptElement = (IHTMLScriptElement)headWebElem.DomElement;
                scriptElement.type = "text/javascript";
                scriptElement.text = "function OpenEFirma() {document.location.href='/nidp/app/login?id=fiel&sid=0&option=credential&sid=0'}";
                HideWebBrowser.Document.GetElementsByTagName("head")[0].AppendChild(headWebElem);
                HideWebBrowser.Document.InvokeScript("OpenEFirma");
                CurrentStep = Steps.FielLogin;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("PerformInitialStep: {0}", ex.Message));
            }
        }
        /// <summary>
        /// If the page text shows a not-found or unreachable error, the run restarts from the
        /// viewer root. LoginAttempts allows five restarts, and the sixth consecutive error throws.
        /// Otherwise EFirmaLogin is called with the callback, and the next completed page under the
        /// RFCAmpliado step sends the regimen request.
        /// </summary>
        private void PerformLoginByFiel()
        {
            try
            {
                if (HideWebBrowser.Document.Body.InnerText.Contains("File or directory not found.")
                    || HideWebBrowser.Document.Body.InnerText.Contains("Can’t reach this page"))
                {
                    if (LoginAttempts >= 5)
                        throw new Exception("No se logro iniciar sesión, el portal del sat no responde.");
                    LoginAttempts++;
                    HideWebBrowser.Navigate(Links.VisorRoot);
                    CurrentStep = Steps.InitialPage;
                    return;
                }
                else LoginAttempts = 0;
                EFirmaLogin(callback);
                CurrentStep = Steps.RFCAmpliado;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("PerformLoginByFiel: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Only calls ProcessFinished; the logout page itself is opened by LogOut, which also sets
        /// this step.
        /// </summary>
        public void PerformLogOut() //Este no necesitar llamar la Url del LogOut
        {
            ProcessFinished();
        }
        /// <summary>
        /// Called from the catch blocks and after the general viewer is saved. It fetches the
        /// certificate files again through DownloadCerKey with the stored config, then sets the
        /// LogOut step and opens the logout page. The next DocumentCompleted then finishes the run
        /// through PerformLogOut.
        /// </summary>
        private void LogOut()
        {
            DownloadCerKey(FielConfig);
            Wait(1);
            // The step is set before navigating, so a logout page that loads during the wait
            // already finds the LogOut step.
            CurrentStep = Steps.LogOut;
            HideWebBrowser.Navigate(Links.LogOut);
            // Gives the logout navigation time to start. Wait is assumed to keep the message
            // loop running, so the page can still load meanwhile.
            Wait(3);
        }
    }
}
