/*
 * Drives a hidden WinForms WebBrowser through a chain of requests to the SAT portal: it logs in
 * with the downloaded e.firma files, reads the taxpayer's extended RFC data and the viewer rule
 * list, sends one viewer query per rule and regimen pair, and writes the per-period totals into a
 * book dataset. It then loads the general income viewer into a second dataset and logs out. Every
 * navigation ends in SATWebBrowser_DocumentCompleted. That handler first routes the response page
 * by URL prefix to a handler that parses it and may advance CurrentStep, then switches on
 * CurrentStep to send the next request. The steps share state through fields: CurrentStep,
 * RegimenesRulesData, IndexRegimenRule and the two dictionaries. A handler that fails calls LogOut
 * and rethrows; the event handler catches it, finishes the process and records the prefixed
 * message.
 */
using Ionic.Zlib;
using mshtml;
using LORVAVEX.MINETRA.CoreFoundation.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.ETable.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisoresSAT;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisoresSAT.SATBookProperty;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisorIngresos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.WebBrowser;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using Newtonsoft.Json;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System;
using System.Diagnostics;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Runs as an event-driven state machine, so its methods are meant to be reached from
    /// SATWebBrowser_DocumentCompleted in the order set by CurrentStep, not called freely.
    /// </summary>
    public class CLS_VisoresSATEndpointBAL : CLS_SatWebBase
    {
        /// <summary>
        /// Because this field is static, every instance of the class in the process shares one
        /// value, and it decides which action the completed-document handler takes next.
        /// </summary>
        public static Steps CurrentStep;
        /// <summary>
        /// Counts consecutive error pages seen on the e.firma login step; PerformLoginByFiel resets
        /// it to 0 on a good page and aborts once it has reached 5.
        /// </summary>
        private int LoginAttempts { get; set; }
        /// <summary>
        /// Starts at the number of entries in RegimenesRulesData and is decremented before each
        /// viewer query, so rules are queried from the last index down to 0; its current value is
        /// also the key under which the matching response is stored.
        /// </summary>
        private int IndexRegimenRule { get; set; }

        /// <summary>
        /// Description of the rule being queried, shown in the progress message; while it is still
        /// null the message is just "Consultando".
        /// </summary>
        private string QueringVisor { get; set; }
       
        /// <summary>
        /// Requested fiscal year: 0 keeps the active rules of every year and every year of the
        /// general viewer, a positive value restricts both to that year, and a negative value
        /// applies neither rule filter, so inactive rules are kept too.
        /// </summary>
        public int Ejercicio { get; set; }
        public string RFC { get; set; }
        /// <summary>
        /// Holds the last validation message set by this class before it throws; it is separate
        /// from ErrorMessage, which is what Start checks after waiting.
        /// </summary>
        public string MensajeError { get; set; }

        /// <summary>
        /// Number of viewer responses that were not stored; the completion check subtracts it from
        /// the rule count.
        /// </summary>
        private int RejectedResponsesVisorER { get; set; }
        /// <summary>
        /// Optional progress sink; every FireEvent call goes through the null-conditional operator,
        /// so leaving it null only suppresses the loading messages.
        /// </summary>
        public CLS_BackgroundCallBack callback;
        /// <summary>
        /// After GenerateMasterRegimenFilters it holds one entry per regimen and rule pair, and its
        /// indexes are the keys used in VisorJSONCollection.
        /// </summary>
        private List<CLS_ObtieneRegimenesEndpointInfo> RegimenesRulesData { get; set; }
        private CLS_VisoresSATEndpointInfo VisorERData { get; set; }
        /// <summary>
        /// Maps the index of the rule that produced a viewer response to the raw JSON text of that
        /// response.
        /// </summary>
        private Dictionary<int, string> VisorJSONCollection { get; set; }        
        /// <summary>
        /// Maps position (0, 1, 2, ...) to the regimen key taken from the extended RFC response.
        /// </summary>
        private Dictionary<int, string> RegimenesAmpliadoCollection { get; set; }
        /// <summary>
        /// Page addresses compared as prefixes against the completed URL, or used as navigation
        /// targets.
        /// </summary>
        private struct Links
        {
            public const string LoginCiecPage = "https://loginda.siat.sat.gob.mx/nidp/wsfed/ep?id=ciec&sid=0&option=credential&sid=0";
            public const string LoginFielPage = "https://loginda.siat.sat.gob.mx/nidp/app/login?id=fiel&sid=0&option=credential&sid=0";
            public const string VisorRoot = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx";
            public const string LogOut = "https://loginda.siat.sat.gob.mx/nidp/app/plogout";
        }

        /// <summary>
        /// URL prefixes that identify which response page has just completed, and so which parser
        /// must read it.
        /// </summary>
        private struct Endpoints
        {
            public const string ConsultaIngresoEgreso = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx/Bridge/ConsultaIngresoEgreso/";
            public const string ObtieneRegimenes = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx/Bridge/ObtieneRegimenes/?rfc=";
            public const string RFCAmpliado =  "https://ptcvisorcfdiingegr.clouda.sat.gob.mx/Session/RFCAmpliado/?requestString=";
        }

        /// <summary>
        /// Body texts that mark a response as unusable.
        /// </summary>
        private struct InvalidResponse
        {
            public const string NoAccessRFC = "Este rfc no cuenta con los permisos de acceso";
            public const string Null = "null";
        }
        /// <summary>
        /// Declared in the order the successful path walks through them, ending at LogOut.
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
        /// Both dictionaries start empty so the response handlers can add to them without null
        /// checks; the browser comes from the base class default constructor.
        /// </summary>
        public CLS_VisoresSATEndpointBAL()   
        {
            VisorJSONCollection = new Dictionary<int, string>();
            RegimenesAmpliadoCollection = new Dictionary<int, string>();
        }

        /// <summary>
        /// Same setup as the default constructor, but the supplied browser is passed to the base
        /// class.
        /// </summary>
        public CLS_VisoresSATEndpointBAL(WebBrowser webBrowser) : base(webBrowser)
        {
            VisorJSONCollection = new Dictionary<int, string>();
            RegimenesAmpliadoCollection = new Dictionary<int, string>();
        }

        /// <summary>
        /// Requires the certificate and key download to succeed before any navigation. When
        /// WaitForFinish is set, the call blocks until the flow ends or times out, and any failure
        /// comes back as an exception with the prefix "Start: ".
        /// </summary>
        public override void Start(CLS_FielTemporalInfo _FielConfig)
        {
            try
            {
                FielConfig = _FielConfig;
                if (DownloadCerKey(FielConfig))
                {
                    IsFinished = false;
                    // Resetting the step makes the first relevant completed page be treated as the
                    // start of the login chain.
                    CurrentStep = Steps.InitialPage;
                    // Under the InitialPage step the event handler acts only once the completed
                    // page is the CIEC login page, so other pages completed during this navigation
                    // are ignored.
                    HideWebBrowser.Navigate(Links.VisorRoot);
                    if (WaitForFinish)
                    {
                        // A positive TimeOut gives a bounded wait; otherwise WaitToComplete is
                        // used.
                        if (TimeOut > 0)
                        {
                            Wait(TimeOut);
                            // If the flow has not finished when the wait ends, the run is reported
                            // as a timeout.
                            if (!IsFinished)
                            {
                                ProcessError("Tiempo de espera finalizado.");
                            }
                        }
                        else
                        {
                            WaitToComplete();
                        }

                        // Errors raised inside the event-driven flow are recorded rather than
                        // thrown to the caller, so this turns a recorded error into an exception
                        // for whoever called Start; the catch below then adds the "Start: "
                        // prefix.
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
                throw new Exception($"Start: {ex.Message}");
            }
        }

        /// <summary>
        /// Each completed page goes through two phases: URL-based parsing of the response, which
        /// may change CurrentStep, followed by a switch on CurrentStep that sends the next request.
        /// Because parsing comes first, one event can both consume a response and start the request
        /// that follows it.
        /// </summary>
        protected override void SATWebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)  
        {
            try
            {
                // Nothing can be read from the page while the browser has no document.
                if (HideWebBrowser.Document == null)
                {
                    return;
                }
                // DocumentCompleted also fires for frames, so only the event whose path matches
                // the browser's own URL, with the browser fully loaded, is handled.
                if (HideWebBrowser.ReadyState != WebBrowserReadyState.Complete ||
                    e.Url.AbsolutePath != (sender as WebBrowser).Url.AbsolutePath)
                {
                    return;
                } 
                // While waiting for the first login page, every other page is ignored, so the
                // injected e.firma script is only added to the CIEC login page.
                if (CurrentStep == Steps.InitialPage && !e.Url.AbsoluteUri.StartsWith(Links.LoginCiecPage))
                {
                    return;
                }
                // After the script redirect, only the FIEL login page can move the flow forward.
                if (CurrentStep == Steps.FielLogin && !e.Url.AbsoluteUri.StartsWith(Links.LoginFielPage))
                {
                    return;
                }
                // The routing checks use the URL, not CurrentStep, so a response is parsed
                // whenever its page completes, whatever the step.
                if ( e.Url.AbsoluteUri.StartsWith(Endpoints.RFCAmpliado))
                {
                    AddResponseRFCAmpliadoToCollection(); 
                }

                // A successful parse here sets VisorFacturasSimplificado, so the switch below
                // sends the first viewer query in this same event.
                if (e.Url.AbsoluteUri.StartsWith(Endpoints.ObtieneRegimenes))
                {
                    GenerateMasterRegimenFilters();
                }

                // Each viewer response is stored here; when the last expected one arrives, the
                // book is written and the step becomes VisorFacturasGeneral before the switch
                // runs.
                if (e.Url.AbsoluteUri.StartsWith(Endpoints.ConsultaIngresoEgreso))
                {
                    AddResponseVisorJSONToCollection();
                }

                // The general viewer response is read from its own host, which differs from the
                // one in Endpoints.
                if (e.Url.AbsoluteUri.StartsWith("https://ptscvisorcfdi.clouda.sat.gob.mx/Bridge/ConsultaIngreso/?rfc="))
                {
                    CreateOrUpdateDataVisorGeneralBook();
                }

                // Short pause between handling a response and sending the next request.
                Wait(1);

                switch (CurrentStep)
                {

                    case Steps.InitialPage:
                        callback?.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "SHOWLOADING",
                            MssgDet = "Redireccionado a eFirma...",
                            MssgGral = "Por favor espere..."
                        });
                        PerformInitialStep();
                        break;
                    case Steps.FielLogin:
                        callback?.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "SHOWLOADING",
                            MssgDet = "Cargando Pag. eFirma...",
                            MssgGral = "Por favor espere..."
                        });
                        PerformLoginByFiel();
                        break;

                    case Steps.RFCAmpliado:
                        callback?.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "SHOWLOADING",
                            MssgDet = $"Consultando info del RFC Ampliado ({RFC})...",
                            MssgGral = "Por favor espere..."
                        });
                        GetDataRFCAmpliadoEndpoint();
                        break;

                    case Steps.RegimenesDelVisor:
                        callback?.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "SHOWLOADING",
                            MssgDet = $"Consultando reglas del Visor...",
                            MssgGral = "Por favor espere..."
                        });
                        GetDataRegimenesEndpoint();
                        break;

                    // The query is sent before the message is fired so that QueringVisor already
                    // describes the rule being requested; once the index has gone below 0, nothing
                    // is sent.
                    case Steps.VisorFacturasSimplificado:
                        GetDataVisorEndpoint();
                        callback?.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "SHOWLOADING",
                            MssgDet = $"Consultando" + (QueringVisor == null ? "" : $": {QueringVisor}"),
                            MssgGral = "Por favor espere..."
                        });
                        break;
                    case Steps.VisorFacturasGeneral:
                        callback?.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "SHOWLOADING",
                            MssgDet = $"Consultando Visor General",
                            MssgGral = "Por favor espere..."
                        });
                        // The year is always requested as 0, and
                        // CreateOrUpdateDataVisorGeneralBook does the year filtering locally; the
                        // RFC is escaped because it is placed in the query string.
                        HideWebBrowser.Navigate($"https://ptscvisorcfdi.clouda.sat.gob.mx/Bridge/ConsultaIngreso/?rfc={Uri.EscapeDataString(RFC)}&ejercicio=0");
                        break;
                    case Steps.LogOut:
                        callback?.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "SHOWLOADING",
                            MssgDet = "Cerrando sesión...",
                            MssgGral = "Por favor espere..."
                        });
                        // Reached when the logout page completes after LogOut; this marks the
                        // process as finished.
                        PerformLogOut();
                        break;
                        
                }
            }
            catch (Exception ex)
            {
                // The failing handlers have usually already called LogOut and prefixed their own
                // name, so the recorded message reads like "SATWebBrowser_DocumentCompleted:
                // GenerateMasterRegimenFilters: ...".
                PerformLogOut();                
                ProcessError($"SATWebBrowser_DocumentCompleted: {ex.Message}");
            }
        }

        #region RFC Ampliado 
        /// <summary>
        /// Builds the request from the MD5 of the RFC, a "|" separator and the escaped RFC, and
        /// sends it as a POST with a fixed one-character body and a JSON content type. The response
        /// is parsed by AddResponseRFCAmpliadoToCollection when its page completes.
        /// </summary>
        public void GetDataRFCAmpliadoEndpoint()
        {
            string Size = new CLS_Funciones().ComputeMD5(RFC);
            byte[] formData = System.Text.Encoding.UTF8.GetBytes("@");  
            HideWebBrowser.Navigate($"{Endpoints.RFCAmpliado}{Size}|{Uri.EscapeDataString(RFC)}", "", formData, "Content-Type: application/json; charset=utf-8" + "\r\n"); 
        }                
      
        /// <summary>
        /// Reads the response as the plain text of the page body and treats it as JSON. On success
        /// it replaces RegimenesAmpliadoCollection and moves the flow to RegimenesDelVisor.
        /// </summary>
        public void AddResponseRFCAmpliadoToCollection()
        {
            try
            {
                string xJsonResponse = HideWebBrowser.Document.Body.OuterText;
                // An empty or whitespace-only body, the literal text null, or the no-access
                // message all count as an invalid response.
                if (string.IsNullOrEmpty(xJsonResponse.Trim()) || xJsonResponse == "null" ||  xJsonResponse.Contains(InvalidResponse.NoAccessRFC))
                {
                    MensajeError = $"La respuesta del endpoint con la info ampliada es invalida para el RFC '{RFC}' solicitado";
                    throw new Exception(MensajeError);
                }

                CLS_RFCAmpliadoEndpointInfo RFCAmpliadeInfo = JsonConvert.DeserializeObject<CLS_RFCAmpliadoEndpointInfo>(xJsonResponse);

                // A response that parses but has no regimens also aborts the flow, because the
                // later cross product would then produce no viewer queries.
                if (RFCAmpliadeInfo == null || RFCAmpliadeInfo.Regimenes.Count() == 0)
                {
                    MensajeError = $"La respuesta obtenida no contiene regimen(es) para el RFC '{RFC}' solicitado";
                    throw new Exception(MensajeError);
                }
                // Keys come from position, not from the regimen value, so duplicates are kept. For
                // example, regimens with keys A and B give {0:"A", 1:"B"}.
                RegimenesAmpliadoCollection = RFCAmpliadeInfo.Regimenes.Select(ra => ra.ClaveRegimen).ToList().Select((r, index) => new { r, index }).ToDictionary(x => x.index, x => x.r.ToString());
                CurrentStep = Steps.RegimenesDelVisor;
            }
            catch (Exception ex)
            {
                // Logs out before rethrowing so the portal session is closed; the method name is
                // added in front of the message.
                LogOut();
                throw new Exception($"AddResponseRFCAmpliadoToCollection: {ex.Message}");
            }
        }
        #endregion
        #region Regimenes del Visor

        /// <summary>
        /// Sends the RFC, transformed by GetDimStringSAT, in the query string, using the same POST
        /// body and content type as the extended RFC request.
        /// </summary>
        public void GetDataRegimenesEndpoint()
        {            
            string RFCShort = new CLS_Funciones().GetDimStringSAT(RFC);
            byte[] formData = System.Text.Encoding.UTF8.GetBytes("@");
            HideWebBrowser.Navigate($"{Endpoints.ObtieneRegimenes}{RFCShort}", "", formData, "Content-Type: application/json; charset=utf-8" + "\r\n");
        }

        public void GenerateMasterRegimenFilters()
        {
            try
            {
                string xJsonResponse = HideWebBrowser.Document.Body.OuterText;
                if (string.IsNullOrEmpty(xJsonResponse) || xJsonResponse == "null" || xJsonResponse.Contains(InvalidResponse.NoAccessRFC))
                {
                    MensajeError = $"La respuesta del endpoint con las reglas del visor es invalido para el RFC '{RFC}' solicitado";
                    throw new Exception(MensajeError);
                }

                List<CLS_ObtieneRegimenesEndpointInfo> ObtieneRegimenes = JsonConvert.DeserializeObject<List<CLS_ObtieneRegimenesEndpointInfo>>(xJsonResponse);

                if (ObtieneRegimenes == null || ObtieneRegimenes.Count == 0)
                {
                    MensajeError = $"Las reglas del visor no contiene ninguna regla para el RFC '{RFC}' solicitado";
                    throw new Exception(MensajeError);
                }
                //Filtar y quitar los duplicados, cuando exista un duplicado agregar Todos como regimen.

                callback?.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgDet = $"Generando reglas aplicables al visor...", MssgGral = "Por favor espere..." });
                
                // Each rule is copied with FasePrecarga cleared and then grouped on the remaining
                // five fields, keeping the first of each group. Two entries that differ only in
                // FasePrecarga therefore collapse into one.
                RegimenesRulesData = ObtieneRegimenes.Select(r => new CLS_ObtieneRegimenesEndpointInfo()
                {
                    Id = r.Id,
                    Valor = r.Valor,
                    Activo = r.Activo,
                    Ejercicio = r.Ejercicio,
                    IngresoEgreso = r.IngresoEgreso,
                    FasePrecarga = null
                }).GroupBy(r => new
                {
                    r.Id,
                    r.Valor,
                    r.Activo,
                    r.Ejercicio,
                    r.IngresoEgreso
                }).Select(r => r.FirstOrDefault()).ToList();

                #region Apply Filter

                // With 0, active rules of every year are kept; with a positive year, only active
                // rules of that year are kept.
                if(Ejercicio == 0)
                {
                    RegimenesRulesData = RegimenesRulesData.Where(r => r.Activo).ToList();
                }
                if(Ejercicio > 0)
                {
                    RegimenesRulesData = RegimenesRulesData.Where(r => r.Ejercicio == Ejercicio && r.Activo).ToList();
                }


                // An empty list after filtering means there is nothing to ask the viewer for that
                // year, so the flow stops here.
                if (RegimenesRulesData == null || RegimenesRulesData.Count() == 0)
                {
                    MensajeError = $"El ejercicio {(Ejercicio == 0 ? "Todos" : $"{Ejercicio}")} no contiene filtros aplicables para ser consultado en el visor";
                    throw new Exception(MensajeError);
                }

                var Todos = RegimenesRulesData.GroupBy(r => new
                {
                    r.Ejercicio,
                    r.IngresoEgreso
                }).Select(g => new
                {
                    key = g.Key,
                    cnt = g.Count()
                }).Where(g => g.cnt >= 2);

                if (Todos != null && Todos.Count() > 0)
                {
                    foreach (var t in Todos)
                    {
                        RegimenesRulesData.Add(new CLS_ObtieneRegimenesEndpointInfo()
                        {
                            Id = "",
                            Valor = "Todos",
                            Activo = true,
                            Ejercicio = t.key.Ejercicio,
                            IngresoEgreso = t.key.IngresoEgreso,
                            FasePrecarga = null
                        });
                    }
                }


                #endregion

                #region Agregar Regimenes Ampliado tipo dictionary 
                // Builds the cross product in regimen-major order and trims each Valor. For
                // example, 2 regimens and 3 rules give 6 entries: indexes 0 to 2 carry the first
                // regimen key and 3 to 5 the second.
                var xRegimenesEndPoint = new List<CLS_ObtieneRegimenesEndpointInfo>();

                foreach (KeyValuePair<int, string> Regimen in RegimenesAmpliadoCollection)
                {
                    foreach (CLS_ObtieneRegimenesEndpointInfo rule in RegimenesRulesData)
                    {
                        xRegimenesEndPoint.Add(new CLS_ObtieneRegimenesEndpointInfo()
                        {
                            Id= rule.Id,
                            Valor = rule.Valor.Trim(),
                            Activo = rule.Activo,
                            Ejercicio = rule.Ejercicio,
                            IngresoEgreso= rule.IngresoEgreso,
                            RegimenIDC= Regimen.Value
                           
                        });
                    }
                }
                RegimenesRulesData = xRegimenesEndPoint ;
                #endregion


                // GetDataVisorEndpoint decrements before use, so starting at the count makes the
                // first query use the last index. With 6 entries the queries run 5, 4, 3, 2, 1, 0.
                IndexRegimenRule = RegimenesRulesData.Count();
                CurrentStep = Steps.VisorFacturasSimplificado;

            }
            catch (Exception ex)
            {
                LogOut();
                throw new Exception($"GenerateMasterRegimenFilters: {ex.Message}");
            }
        }

        #endregion 
        #region Visor Simplificado
        /// <summary>
        /// Each call sends the query for the next rule, walking downward. Once the decrement takes
        /// the index to -1, it sends nothing, and the flow moves on only through the completion
        /// check in AddResponseVisorJSONToCollection.
        /// </summary>
        private void GetDataVisorEndpoint()
        {
            try
            {
                IndexRegimenRule--;
                if (IndexRegimenRule > -1)
                {
                    // All request fields come from the same rule entry, including the regimen key
                    // attached by the cross product.
                    var RequestVisorParameters = new PostDataVisoresSAT()
                    {
                        RFC = RFC,
                        Ejercicio = RegimenesRulesData[IndexRegimenRule].Ejercicio.ToString(),
                        RegimenIDC = RegimenesRulesData[IndexRegimenRule].RegimenIDC,
                        Regimen = RegimenesRulesData[IndexRegimenRule].Id,
                        TipoFactura = RegimenesRulesData[IndexRegimenRule].FacturaDireccionShort.ToString(),
                        TipoJSON = RegimenesRulesData[IndexRegimenRule].CFDITipoShort.ToString()
                    };
                    QueringVisor = RegimenesRulesData[IndexRegimenRule].QueringDescriptionShort;

                    // The body is sent as a form-encoded POST.
                    var formData = System.Text.Encoding.UTF8.GetBytes(RequestVisorParameters.StringPost);
                    HideWebBrowser.Navigate("https://ptcvisorcfdiingegr.clouda.sat.gob.mx/Bridge/ConsultaIngresoEgreso/", "", formData, "Content-Type: application/x-www-form-urlencoded\r\n");
                }
            }
            catch (Exception ex)
            {
                LogOut();
                throw new Exception($"GetDataVisorEndpoint: {ex.Message}");
            }
        }

        /// <summary>
        /// Stores the response under the current IndexRegimenRule, which is still the index of the
        /// rule just queried because the index only changes when the next query is sent. The method
        /// has no try/catch, so its own exceptions reach the event handler without a LogOut.
        /// </summary>
        protected void AddResponseVisorJSONToCollection()
        {  
            string xJsonResponse = HideWebBrowser.Document.Body.OuterText;

            // Only a non-empty, non-null, permitted response is stored; Dictionary.Add throws if
            // the same index is stored twice.
            if (IndexRegimenRule > -1 && !string.IsNullOrEmpty(xJsonResponse.Trim()) &&  !xJsonResponse.Contains(InvalidResponse.NoAccessRFC) && xJsonResponse != "null")
            {
                VisorJSONCollection.Add(IndexRegimenRule, xJsonResponse);
                CurrentStep = Steps.VisorFacturasSimplificado;
            }
            else
            {
                // A rejected response is counted, not retried; the step stays unchanged, so the
                // next query is still sent.
                RejectedResponsesVisorER++;
            }


            // Every rule is accounted for when the stored responses equal the rule count minus the
            // rejects. For example, with 6 rules and 1 rejected response, the book is written when
            // the 5th response is stored.
            if ((RegimenesRulesData.Count - RejectedResponsesVisorER) == VisorJSONCollection.Count)
            {
                CreateOrUpdateDataVisorBook();
            }
        }

        /// <summary>
        /// Si el total de respuestas no tiene la misma cantidad que reglas extraídas para las reglas del visor se puedede desencadenar errores
        /// </summary>
        public void CreateOrUpdateDataVisorBook()
        {
            // Deserializes each stored response, records its viewer entry and cut-off date, and
            // upserts one header row per period into the book dataset. It then saves the earliest
            // cut-off date and moves the flow to the general viewer.
            try
            {
                callback?.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgDet = $"Cargando visores...", MssgGral = "Por favor espere..." });
                // Both inputs must be present, because each response key is used as an index into
                // the rule list.
                if (RegimenesRulesData == null || RegimenesRulesData.Count() == 0)
                {
                    MensajeError = $"No existe datos en las reglas del visor para crear o actualizar los registros del book";
                    throw new Exception(MensajeError);
                }


                if (VisorJSONCollection == null || VisorJSONCollection.Count() == 0)
                {
                    MensajeError = $"No existe datos del visor para crear o actualizar los registros del book";
                    throw new Exception(MensajeError);
                }


                // Opens the book dataset with these table and filter arguments; rows are changed
                // in HeaderTable and written back through Update.
                CLS_BookDataset CFDiBookDataSet = new CLS_BookDataset("VisoresSAT_ENC", "NUM_DOC > 0");
                CLS_VisoresSATDataBAL VisoresSATDataBAL = new CLS_VisoresSATDataBAL();
                // Gathers the cut-off date of every response so the earliest one can be saved
                // after the loop.
                List<DateTime?> FechaCorteCollection = new List<DateTime?>();
                callback?.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgDet = $"Importando visores...", MssgGral = "Por favor espere..." });
                foreach (KeyValuePair<int, string> json in VisorJSONCollection)
                {
                    // VisorERData is overwritten on each iteration, and json.Key selects the rule
                    // that produced this response.
                    VisorERData = JsonConvert.DeserializeObject<CLS_VisoresSATEndpointInfo>(json.Value);
                    FechaCorteCollection.Add(VisorERData.Data.Factura.FechaCorte);

                    // Called with two CLS_VisoresSATDataInfo objects: the first holds the rule's
                    // direction, CFDI type, regimen value, year and the Simplificado viewer type,
                    // the second the cut-off and generation dates from the response.
                    VisoresSATDataBAL.FindAndSave(new CLS_VisoresSATDataInfo()
                    {
                        FacturaDireccion = RegimenesRulesData[json.Key].FacturaDireccionLong,
                        CFDITipo = RegimenesRulesData[json.Key].CFDITipoLong,
                        Regimen = RegimenesRulesData[json.Key].Valor,
                        Ejercicio = RegimenesRulesData[json.Key].Ejercicio,
                        VisorTipo = CLS_VisoresSATDataInfo.TipoVisorEnum.Simplificado.ToString()
                    }, new CLS_VisoresSATDataInfo()
                    {
                        FechaDeCorte = VisorERData.Data.Factura.FechaCorte,
                        FechaDeGeneracion = VisorERData.Data.Factura.FechaGeneracion,
                    });

                    // Only the first year, the first receipt type and the first value set of the
                    // response are read; if any of them is empty, First throws and the catch below
                    // logs out.
                    foreach (CLS_SetPeriodo Periodo in VisorERData.Data.Factura.SetEjercicio.First().SetTipoComprobantes.First().SetValores.First().SetPeriodo)
                    {
                        // A row is identified by direction, CFDI type, regimen, year and period,
                        // so the same combination from a later run updates its row instead of
                        // adding another.
                        var ExistingHeaders = CFDiBookDataSet.HeaderTable.Select($"FACTURA_DIRECCION = '{RegimenesRulesData[json.Key].FacturaDireccionLong}' AND " +
                            $"CFDI_TIPO = '{RegimenesRulesData[json.Key].CFDITipoLong}' AND " +
                            $"REGIMEN = '{RegimenesRulesData[json.Key].Valor}' AND " +
                            $"EJERCICIO = {RegimenesRulesData[json.Key].Ejercicio} AND " +
                            $"PERIODO = '{Periodo.NombrePeriodo}'");
                        // The first matching row is overwritten in place; null monetary sums
                        // become 0 through GetValueOrDefault, while the document counts are copied
                        // as they are.
                        if (ExistingHeaders.Count() > 0)
                        {
                            ExistingHeaders.First()["FACTURA_DIRECCION"] = RegimenesRulesData[json.Key].FacturaDireccionLong;
                            ExistingHeaders.First()["CFDI_TIPO"] = RegimenesRulesData[json.Key].CFDITipoLong;
                            ExistingHeaders.First()["REGIMEN"] = RegimenesRulesData[json.Key].Valor;
                            ExistingHeaders.First()["EJERCICIO"] = RegimenesRulesData[json.Key].Ejercicio;
                            ExistingHeaders.First()["PERIODO"] = Periodo.NombrePeriodo;
                            ExistingHeaders.First()["CANCELADAS"] = Periodo.CFDICancelados;
                            ExistingHeaders.First()["VIGENTES"] = Periodo.CFDIVigentes;
                            ExistingHeaders.First()["CFDI_TOTAL"] = Periodo.CFDITotal;
                            ExistingHeaders.First()["INGRESOS_COBRADOS_SIN_IMPUESTOS"] = Periodo.SumIngCobSinImp.GetValueOrDefault();
                            ExistingHeaders.First()["IMPORTE_PAGADO_SIN_IMPUESTOS"] = Periodo.SumImporPagSinImp.GetValueOrDefault();
                            ExistingHeaders.First()["IMPORTE_PAGADO"] = Periodo.SumImportePagado.GetValueOrDefault();
                            ExistingHeaders.First()["SUBTOTAL"] = Periodo.SumSubTotal.GetValueOrDefault();
                            ExistingHeaders.First()["DESCUENTO"] = Periodo.SumDescuento.GetValueOrDefault();
                            ExistingHeaders.First()["SUBTOTAL_NETO"] = Periodo.SumSubTotalNeto.GetValueOrDefault();
                            ExistingHeaders.First()["TOTAL"] = Periodo.SumTotal.GetValueOrDefault();
                            ExistingHeaders.First()["RET_ISR"] = Periodo.SumRetISR.GetValueOrDefault();
                            ExistingHeaders.First()["RET_IVA"] = Periodo.SumRetIVA.GetValueOrDefault();
                            ExistingHeaders.First()["RET_IEPS"] = Periodo.SumRetIEPS.GetValueOrDefault();
                            ExistingHeaders.First()["RET_TOTAL"] = Periodo.SumRetTotal.GetValueOrDefault();
                            ExistingHeaders.First()["TRAS_IVA_BASE_NO_OBJETO"] = Periodo.SumTrasIVANoObjeto.GetValueOrDefault();
                            ExistingHeaders.First()["TRAS_IVA_BASE_EXENTO"] = Periodo.SumTrasIVAExento.GetValueOrDefault();
                            ExistingHeaders.First()["TRAS_IVA_BASE_0"] = Periodo.SumTrasIVATasaBase0.GetValueOrDefault();
                            ExistingHeaders.First()["TRAS_IVA_BASE_8"] = Periodo.SumTrasIVATasaBase08.GetValueOrDefault();
                            ExistingHeaders.First()["TRAS_IVA_BASE_16"] = Periodo.SumTrasIVATasaBase16.GetValueOrDefault();
                            ExistingHeaders.First()["TRAS_IVA_IMPUESTO_8"] = Periodo.SumTrasIVATasa08.GetValueOrDefault();
                            ExistingHeaders.First()["TRAS_IVA_IMPUESTO_16"] = Periodo.SumTrasIVATasa16.GetValueOrDefault();
                            ExistingHeaders.First()["TRAS_IVA"] = Periodo.SumTrasIVA.GetValueOrDefault();
                            ExistingHeaders.First()["TRAS_IEPS_BASE"] = Periodo.SumTrasIEPSBase.GetValueOrDefault();
                            ExistingHeaders.First()["TRAS_IEPS_IMPUESTO"] = Periodo.SumTrasIEPS.GetValueOrDefault();
                            ExistingHeaders.First()["TRAS_TOTAL"] = Periodo.SumTrasTotal.GetValueOrDefault();
                        }
                        else
                        {
                            // With no matching row, a new one is filled with the same values and
                            // added.
                            DataRow NewHeader = CFDiBookDataSet.HeaderTable.NewRow();
                            NewHeader["FACTURA_DIRECCION"] = RegimenesRulesData[json.Key].FacturaDireccionLong;
                            NewHeader["CFDI_TIPO"] = RegimenesRulesData[json.Key].CFDITipoLong;
                            NewHeader["REGIMEN"] = RegimenesRulesData[json.Key].Valor;
                            NewHeader["EJERCICIO"] = RegimenesRulesData[json.Key].Ejercicio;
                            NewHeader["PERIODO"] = Periodo.NombrePeriodo;
                            NewHeader["CANCELADAS"] = Periodo.CFDICancelados;
                            NewHeader["VIGENTES"] = Periodo.CFDIVigentes;
                            NewHeader["CFDI_TOTAL"] = Periodo.CFDITotal;
                            NewHeader["INGRESOS_COBRADOS_SIN_IMPUESTOS"] = Periodo.SumIngCobSinImp.GetValueOrDefault();
                            NewHeader["IMPORTE_PAGADO_SIN_IMPUESTOS"] = Periodo.SumImporPagSinImp.GetValueOrDefault();
                            NewHeader["IMPORTE_PAGADO"] = Periodo.SumImportePagado.GetValueOrDefault();
                            NewHeader["SUBTOTAL"] = Periodo.SumSubTotal.GetValueOrDefault();
                            NewHeader["DESCUENTO"] = Periodo.SumDescuento.GetValueOrDefault();
                            NewHeader["SUBTOTAL_NETO"] = Periodo.SumSubTotalNeto.GetValueOrDefault();
                            NewHeader["TOTAL"] = Periodo.SumTotal.GetValueOrDefault();
                            NewHeader["RET_ISR"] = Periodo.SumRetISR.GetValueOrDefault();
                            NewHeader["RET_IVA"] = Periodo.SumRetIVA.GetValueOrDefault();
                            NewHeader["RET_IEPS"] = Periodo.SumRetIEPS.GetValueOrDefault();
                            NewHeader["RET_TOTAL"] = Periodo.SumRetTotal.GetValueOrDefault();
                            NewHeader["TRAS_IVA_BASE_NO_OBJETO"] = Periodo.SumTrasIVANoObjeto.GetValueOrDefault();
                            NewHeader["TRAS_IVA_BASE_EXENTO"] = Periodo.SumTrasIVAExento.GetValueOrDefault();
                            NewHeader["TRAS_IVA_BASE_0"] = Periodo.SumTrasIVATasaBase0.GetValueOrDefault();
                            NewHeader["TRAS_IVA_BASE_8"] = Periodo.SumTrasIVATasaBase08.GetValueOrDefault();
                            NewHeader["TRAS_IVA_BASE_16"] = Periodo.SumTrasIVATasaBase16.GetValueOrDefault();
                            NewHeader["TRAS_IVA_IMPUESTO_8"] = Periodo.SumTrasIVATasa08.GetValueOrDefault();
                            NewHeader["TRAS_IVA_IMPUESTO_16"] = Periodo.SumTrasIVATasa16.GetValueOrDefault();
                            NewHeader["TRAS_IVA"] = Periodo.SumTrasIVA.GetValueOrDefault();
                            NewHeader["TRAS_IEPS_BASE"] = Periodo.SumTrasIEPSBase.GetValueOrDefault();
                            NewHeader["TRAS_IEPS_IMPUESTO"] = Periodo.SumTrasIEPS.GetValueOrDefault();
                            NewHeader["TRAS_TOTAL"] = Periodo.SumTrasTotal.GetValueOrDefault();
                            CFDiBookDataSet.HeaderTable.Rows.Add(NewHeader);
                        }
                        // Persisting after each period means periods already processed stay
                        // written if a later one fails.
                        CFDiBookDataSet.Update();                        
                    }                    
                }

                CLS_VisoresSATBAL VisoresSATBook = new CLS_VisoresSATBAL();
                // Picks the earliest cut-off date. The cast throws if any response had no cut-off
                // date; the list cannot be empty here because the earlier check requires at least
                // one response.
                VisoresSATBook.SetVarEnvLastUpdate(FechaCorteCollection.Select(f => (DateTime)f).OrderBy(f => f).First());                                                                                 
                // The caller's switch then navigates to the general viewer in the same event.
                CurrentStep = Steps.VisorFacturasGeneral;
              
            }
            catch (Exception ex)
            {
                LogOut();
                throw new Exception($"CreateOrUpdateDataVisorBook: {ex.Message}");
            }            
        }
        #endregion
        #region Visor General Visor
        /// <summary>
        /// Parses the general viewer response and, for each entry, records a general viewer record
        /// per year and upserts one row per year and period. It logs out both when it finishes and
        /// when there is nothing to import.
        /// </summary>
        private void CreateOrUpdateDataVisorGeneralBook()
        {
            try
            {
                // Rows are changed in HeaderTable and written back per year through Update.
                CLS_BookDataset VisorIngresos = new CLS_BookDataset("VisorIngresoPortalSAT", "NUM_DOC > 0");
                callback?.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgDet = $"Cargando Visor General...", MssgGral = "Por favor espere..." });
                CLS_VisoresSATDataBAL VisoresSATDataBAL = new CLS_VisoresSATDataBAL();
                CLS_VisorPortalSATBAL VisorPortalSAT = new CLS_VisorPortalSATBAL();

                CLS_RootJsonInfo RootJson = JsonConvert.DeserializeObject<CLS_RootJsonInfo>(HideWebBrowser.Document.Body.OuterText);
                // A response without income entries skips the import and goes straight to logging
                // out.
                if (RootJson != null && RootJson.ingresos != null)
                {
                    callback?.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgDet = $"Importando Visor General...", MssgGral = "Por favor espere..." });
                    List<CLS_EjercicioEinfo> setEjercicio = new List<CLS_EjercicioEinfo>();
                    foreach (var visorGen in RootJson.ingresos)
                    {
                        // When a specific year is requested and an entry lacks it, MensajeError is
                        // set and the loop stops without an exception; entries handled before it
                        // stay saved.
                        if (visorGen.setEjercicio.FindAll(x => x.ejercicio == Ejercicio.ToString()).Count == 0 && Ejercicio > 0)
                        {
                            MensajeError = string.Format("No se encontro el ejercicio '{0}' solicitado", Ejercicio);
                            break;
                        }

                        // Takes all years by default, or only the requested one when Ejercicio is
                        // positive.
                        setEjercicio = visorGen.setEjercicio;
                        if (Ejercicio > 0)
                        {
                            setEjercicio = visorGen.setEjercicio.FindAll(x => x.ejercicio == Ejercicio.ToString());
                        }

                        // Called once per entry, so the last entry's cut-off date is the final
                        // value passed.
                        VisorPortalSAT.SetVarEnvLastUpdate(visorGen.fechaCorte);

                        foreach (var ejercicio in setEjercicio)
                        {
                            int IEjercicio;
                            // A year text that does not parse leaves IEjercicio at 0.
                            int.TryParse(ejercicio.ejercicio, out IEjercicio);
                            VisoresSATDataBAL.FindAndSave(new CLS_VisoresSATDataInfo()
                            {
                                FacturaDireccion = CLS_VisoresSATDataInfo.FacturaDireccionEnum.Recibida.ToString(),
                                CFDITipo = CLS_VisoresSATDataInfo.CFDITipoEnum.Ingreso.ToString(),
                                Regimen = "Todos",
                                Ejercicio = IEjercicio,
                                VisorTipo = CLS_VisoresSATDataInfo.TipoVisorEnum.General.ToString()
                            }, new CLS_VisoresSATDataInfo()
                            {
                                FechaDeCorte = visorGen.fechaCorte,
                                FechaDeGeneracion = null
                            });

                            foreach (var periodo in ejercicio.setPeriodo)
                            {
                                DataRow[] ExistingRecord = new DataRow[] { };
                                // Existing rows are matched on year and period only, since this
                                // table has no direction, type or regimen columns.
                                ExistingRecord = VisorIngresos.HeaderTable.Select($"{CLS_VisorIngresoPortalSATInfo.Columns.EJERCICIO.ToString()} = '{IEjercicio}' AND " +
                                $"{CLS_VisorIngresoPortalSATInfo.Columns.PERIODO.ToString()} = '{periodo.namePeriodo}'");
                                // The first match is updated in place; otherwise a new row is
                                // added with the year text as received.
                                if (ExistingRecord.Count() > 0)
                                {
                                    ExistingRecord[0][CLS_VisorIngresoPortalSATInfo.Columns.VIGENTES.ToString()] = periodo.cfdiVigentes;
                                    ExistingRecord[0][CLS_VisorIngresoPortalSATInfo.Columns.CANCELADOS.ToString()] = periodo.cfdiCancelados;
                                    ExistingRecord[0][CLS_VisorIngresoPortalSATInfo.Columns.TOTAL.ToString()] = periodo.cfdiTotal;
                                    ExistingRecord[0][CLS_VisorIngresoPortalSATInfo.Columns.TOTAL_MONETARIO.ToString()] = periodo.sumTotal;
                                    ExistingRecord[0][CLS_VisorIngresoPortalSATInfo.Columns.SUBTOTAL.ToString()] = periodo.sumSubTotal;
                                    ExistingRecord[0][CLS_VisorIngresoPortalSATInfo.Columns.DESCUENTO.ToString()] = periodo.sumDescuento;
                                    ExistingRecord[0][CLS_VisorIngresoPortalSATInfo.Columns.RET_ISR.ToString()] = periodo.sumRetISR;
                                    ExistingRecord[0][CLS_VisorIngresoPortalSATInfo.Columns.RET_IVA.ToString()] = periodo.sumRetIVA;
                                    ExistingRecord[0][CLS_VisorIngresoPortalSATInfo.Columns.RET_IEPS.ToString()] = periodo.sumRetIEPS;
                                    ExistingRecord[0][CLS_VisorIngresoPortalSATInfo.Columns.RET_TOTAL.ToString()] = periodo.sumRetTotal;
                                    ExistingRecord[0][CLS_VisorIngresoPortalSATInfo.Columns.TRAS_IVA.ToString()] = periodo.sumTrasIVA;
                                    ExistingRecord[0][CLS_VisorIngresoPortalSATInfo.Columns.TRAS_IEPS.ToString()] = periodo.sumTrasIEPS;
                                    ExistingRecord[0][CLS_VisorIngresoPortalSATInfo.Columns.TRAS_TOTAL.ToString()] = periodo.sumTrasTotal;
                                }
                                else
                                {
                                    DataRow VisorIngresoNewRow = VisorIngresos.HeaderTable.NewRow();
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.PERIODO.ToString()] = periodo.namePeriodo;
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.EJERCICIO.ToString()] = ejercicio.ejercicio;
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.VIGENTES.ToString()] = periodo.cfdiVigentes;
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.CANCELADOS.ToString()] = periodo.cfdiCancelados;
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.TOTAL.ToString()] = periodo.cfdiTotal;
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.SUBTOTAL.ToString()] = periodo.sumSubTotal;
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.DESCUENTO.ToString()] = periodo.sumDescuento;
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.TOTAL_MONETARIO.ToString()] = periodo.sumTotal;
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.RET_ISR.ToString()] = periodo.sumRetISR;
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.RET_IVA.ToString()] = periodo.sumRetIVA;
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.RET_IEPS.ToString()] = periodo.sumRetIEPS;
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.RET_TOTAL.ToString()] = periodo.sumRetTotal;
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.TRAS_IVA.ToString()] = periodo.sumTrasIVA;
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.TRAS_IEPS.ToString()] = periodo.sumTrasIEPS;
                                    VisorIngresoNewRow[CLS_VisorIngresoPortalSATInfo.Columns.TRAS_TOTAL.ToString()] = periodo.sumTrasTotal;
                                    VisorIngresos.HeaderTable.Rows.Add(VisorIngresoNewRow);
                                }
                            }
                            // Saves once per year, after all of its periods are applied.
                            VisorIngresos.Update();
                        }
                    }
                }
                // On the successful path, logging out is the last step; the catch below rethrows
                // without logging out and adds the stack trace to the message.
                LogOut();
            }
            catch (Exception ex)
            {
                throw new Exception($"CreateOrUpdateDataVisorGeneralBook: {ex.Message}\n{ex.StackTrace}");
            }
        }
        #endregion
        /// <summary>
        /// Injects a script element into the page head that defines OpenEFirma, which sends the
        /// page to the FIEL login path on the current host, and then invokes it. The mshtml
        /// interface is used to set the script's type and text. The step then becomes FielLogin, so
        /// the next page acted on must be the FIEL login page, and a page without a head element
        /// makes the indexer throw.
        /// </summary>
        private void PerformInitialStep()
        {
            try
            {
                HtmlElement eFirmaScriptButton = HideWebBrowser.Document.CreateElement("script");
                IHTMLScriptElement eFirmaScript = (IHTMLScriptElement)eFirmaScriptButton.DomElement;
                eFirmaScript.type = "text/javascript";
                eFirmaScript.text = "function OpenEFirma() {document.location.href='/nidp/app/login?id=fiel&sid=0&option=credential&sid=0'}";
                HideWebBrowser.Document.GetElementsByTagName("head")[0].AppendChild(eFirmaScriptButton);

                HideWebBrowser.Document.InvokeScript("OpenEFirma");

                CurrentStep = Steps.FielLogin;
            }
            catch (Exception ex)
            {
                throw new Exception($"PerformInitialStep: {ex.Message}");
            }
        }
        /// <summary>
        /// Recognizes an error page by either of two phrases in the body text and restarts from the
        /// viewer root. Tracing LoginAttempts from 0, five error pages are retried, and the sixth
        /// throws once the counter has reached 5.
        /// </summary>
        private void PerformLoginByFiel()
        {
            try
            {

                if (HideWebBrowser.Document.Body.InnerText.Contains("File or directory not found.") || HideWebBrowser.Document.Body.InnerText.Contains("Can’t reach this page"))
                {
                    if (LoginAttempts >= 5)
                    {
                        throw new Exception("No se logro iniciar sesión, el portal del sat no responde.");
                    }
                    LoginAttempts++;
                    HideWebBrowser.Navigate(Links.VisorRoot);
                    CurrentStep = Steps.InitialPage;
                    return;
                }

                // A good page resets the counter, runs the base e.firma login, and sets
                // RFCAmpliado so the next handled page completion sends the extended RFC request.
                LoginAttempts = 0;
                EFirmaLogin(callback);
                CurrentStep = Steps.RFCAmpliado;
            }
            catch (Exception ex)
            {
                throw new Exception($"PerformLoginByFiel: {ex.Message}");
            }
        }
        /// <summary>
        /// Only marks the process as finished; it does not navigate to the portal logout, which is
        /// done by LogOut.
        /// </summary>
        public void PerformLogOut()
        {
            ProcessFinished();
        }
        /// <summary>
        /// Calls DownloadCerKey again and ignores its result, then sets the LogOut step and
        /// navigates to the logout page. When that page completes, the event handler's LogOut case
        /// calls PerformLogOut to end the run.
        /// </summary>
        private void LogOut()
        {
            DownloadCerKey(FielConfig);
            Wait(1);
            CurrentStep = Steps.LogOut;
            HideWebBrowser.Navigate(Links.LogOut);
            Wait(3);
        }
    }
}
