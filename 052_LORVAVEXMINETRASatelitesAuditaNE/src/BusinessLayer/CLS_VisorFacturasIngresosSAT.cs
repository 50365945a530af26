/*
 * Drives a hidden WebBrowser through the SAT viewer portal with e.Firma credentials and imports
 * the per-year, per-period income totals. Start validates the certificate and key files, resets
 * the step and opens the portal home page, then waits, up to TimeOut if one is set. After that,
 * each page load raises SATWebBrowser_DocumentCompleted, which ignores partial or unexpected loads
 * and advances a static step value. The steps run in this order: redirect to the FIEL login, log
 * in, open the viewer home, request the JSON query, import, log out. The import is triggered by
 * the JSON page itself and ends by sending the browser to the logout page, whose load marks the
 * run finished.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisorIngresos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.WebBrowser;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    [Obsolete("Esta clase es obsoleta se ha movido la funcionalidad y unificado en CLS_VisoresSATEndpointBAL")]
    public class CLS_VisorFacturasIngresosSAT : CLS_SatWebBase
    {
        #region Links
        /// <summary>
        /// Addresses used both for navigation and, through prefix matching, to recognise which page
        /// has just loaded.
        /// </summary>
        struct Links
        {
            public struct Declaraciones
            {
                public const string HomeMainSat = "https://ptscvisorcfdi.clouda.sat.gob.mx";
                public const string LoginCiecPage = "https://loginda.siat.sat.gob.mx/nidp/wsfed/ep?id=ciec&sid=0&option=credential&sid=0";
                public const string LoginFielPage = "https://loginda.siat.sat.gob.mx/nidp/app/login?id=fiel&sid=0&option=credential&sid=0";
                public const string HomeVisorFacturas = "https://ptscvisorcfdi.clouda.sat.gob.mx/Home";
                public const string LogOut = "https://loginda.siat.sat.gob.mx/nidp/app/plogout";
            }
        }
        #endregion

        #region Enum
        /// <summary>
        /// Flow states kept in CurrentStep; the event handler chooses its action by this value.
        /// </summary>
        public enum Steps
        {
            InitialPage,
            FielLogin,
            InicHomeVisor,
            OnVisorFacturas,
            LogOut,
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// A value of 0 or less imports every year in the response, and a positive value restricts
        /// the import to that year.
        /// </summary>
        public int Year { get; set; }
        /// <summary>
        /// Inserted as is into the JSON query address.
        /// </summary>
        public string RFC { get; set; }
        /// <summary>
        /// Set when the requested year is absent from the response. Unlike the base ErrorMessage,
        /// it does not make Start throw.
        /// </summary>
        public string MensajeError { get; set; }
        public string ExecutionPath { get; set; }
        #endregion

        #region Public Properties
        /// <summary>
        /// Static, so every instance of the class reads and writes the same step value.
        /// </summary>
        public static Steps CurrentStep;
        /// <summary>
        /// Counts consecutive error pages seen at the FIEL login; it is reset to 0 after a good
        /// page.
        /// </summary>
        int loginAttempts = 0;
        /// <summary>
        /// Optional progress sink; every progress message is guarded by a null check.
        /// </summary>
        public CLS_BackgroundCallBack callback;
        #endregion

        #region Constructors
        public CLS_VisorFacturasIngresosSAT()
        { }

        public CLS_VisorFacturasIngresosSAT(System.Windows.Forms.WebBrowser webBrowser)
            : base(webBrowser)
        { }
        #endregion

        #region Public Methods

        /// <summary>
        /// Método que descarga las facturas del portal del SAT
        /// </summary>
        /// <param name="fielConfig">Parametros de configuracion de la FIEL</param>
        public override void Start(CLS_FielTemporalInfo fielConfig)
        {
            // FielConfig is stored first because DownloadCerKey and the later LogOut both read it.
            // Any exception, including the one thrown from ErrorMessage, is rewrapped. Example:
            // ErrorMessage "X" surfaces as "Start:X".
            try
            {
                FielConfig = fielConfig;

                //Verifica que los archivos de la FIEL sean validos
                if (DownloadCerKey(FielConfig))
                {
                    // The flag and the step are reset before navigating, so the first load event
                    // sees InitialPage.
                    IsFinished = false;
                    CurrentStep = Steps.InitialPage;

                    HideWebBrowser.Navigate(Links.Declaraciones.HomeMainSat);

                    // When WaitForFinish is false, Start returns right after navigating, and the
                    // rest of the flow runs only through load events.
                    if (WaitForFinish)
                    {
                        // A positive TimeOut bounds the wait and reports a timeout if the run has
                        // not finished; otherwise the wait has no limit.
                        if (TimeOut > 0)
                        {
                            WaitToComplete(TimeOut);

                            if (!IsFinished)
                            {
                                ProcessError("Tiempo de espera finalizado.");
                            }
                        }
                        else
                        {
                            WaitToComplete();
                        }

                        if (!string.IsNullOrEmpty(ErrorMessage))
                        {
                            throw new Exception(ErrorMessage);
                        }
                    }
                }
                else
                {
                    // An invalid certificate or key is reported without any navigation, so no load
                    // events follow.
                    ProcessError("No se pudieron descargar correctamente los archivos de la Fiel.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Start:{0}", ex.Message));
            }
        }
        #endregion

        #region Protected Methods
        /// <summary>
        /// Evento se ejecuta cuando se completo la carga del documento para continuar con el proceso.
        /// </summary>
        /// <param name="sender">Reproductor que invoca el evento</param>
        /// <param name="e">Paramametros del evento</param>
        protected override void SATWebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            // Runs once per document load, frames included, so the checks below decide whether
            // this load should drive the flow.
            try
            {
                if (HideWebBrowser.Document == null)
                {
                    return;
                }

                // Frame loads carry their own URL. Only a load whose path matches the browser's
                // current URL, with the browser fully complete, is treated as the main page.
                if (HideWebBrowser.ReadyState != WebBrowserReadyState.Complete ||
                    e.Url.AbsolutePath != ((System.Windows.Forms.WebBrowser)sender).Url.AbsolutePath)
                {
                    return;
                }

                // At the start the portal redirects to the CIEC login, and only that page's load
                // moves the flow on.
                if (CurrentStep == Steps.InitialPage)
                {
                    if (!(e.Url.AbsoluteUri.StartsWith(Links.Declaraciones.LoginCiecPage)))
                    {
                        return;
                    }
                }

                // After the script jump, only the FIEL login page's load is handled.
                if (CurrentStep == Steps.FielLogin)
                {
                    if (!(e.Url.AbsoluteUri.StartsWith(Links.Declaraciones.LoginFielPage)))
                    {
                        return;
                    }
                }

                // This check runs whatever the step, because the JSON response loads while the
                // step is still InicHomeVisor; the import then sets the step to LogOut and opens
                // the log out page, whose load closes the session.
                if (e.Url.AbsoluteUri.StartsWith(Links.Declaraciones.HomeMainSat + "/Bridge/ConsultaIngreso/?rfc="))
                {
                    ImportVisorSAT();
                    return;
                }

                Wait(1);

                // Only pages that passed the filters and are not the JSON response reach this
                // dispatch.
                switch (CurrentStep)
                {
                    case Steps.InitialPage:
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Redireccionado a eFirma...", MssgGral = "Por favor espere..." });
                        PerformInitialStep();
                        break;
                    case Steps.FielLogin:
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Cargando Pag. eFirma...", MssgGral = "Por favor espere..." });
                        PerformLoginByFiel();
                        break;
                    case Steps.InicHomeVisor:
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Obteniendo resultados...", MssgGral = "Por favor espere..." });
                        // The query always asks with ejercicio=0, and the Year filter is applied
                        // later in ImportVisorSAT.
                        HideWebBrowser.Navigate(Links.Declaraciones.HomeMainSat + "/Bridge/ConsultaIngreso/?rfc=" + RFC + "&ejercicio=0");
                        break;
                    case Steps.LogOut:
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Cerrando sesion...", MssgGral = "Por favor espere..." });
                        // Reached when the logout page loads, and it ends the run.
                        PerformLogOut();
                        break;
                }
            }
            catch (Exception ex)
            {
                // On any error the browser is sent to the logout page once. When the step is
                // already LogOut the navigation is skipped, so a failing logout does not loop.
                if (CurrentStep != Steps.LogOut)
                {
                    CurrentStep = Steps.LogOut;
                    HideWebBrowser.Navigate(Links.Declaraciones.LogOut);
                }
                ProcessError(string.Format("SATWebBrowser_DocumentCompleted: {0}", ex.Message));
            }
        }
        #endregion  

        #region Private Methods

        /// <summary>
        /// Realiza el evento para pasar a la pantalla de e.Firma
        /// </summary>
        private void PerformInitialStep()
        {
            // Adds a script to the page that defines a function setting the location to the FIEL
            // login path, then calls it. The path is relative, so it resolves against the current
            // host.
            try
            {
                //Ejecuta el homespring de manera manual para entrar en la pagina
                HtmlElement script = HideWebBrowser.Document.CreateElement("script");
                mshtml.IHTMLScriptElement element = (mshtml.IHTMLScriptElement)script.DomElement;
                element.type = "text/javascript";
                element.text = "function OpenEFirma() {document.location.href='" + "/nidp/app/login?id=fiel&sid=0&option=credential&sid=0" + "'}";
                // Requires a head element; if the page has none, indexing throws and the error is
                // rewrapped below.
                HideWebBrowser.Document.GetElementsByTagName("head")[0].AppendChild(script);
                HideWebBrowser.Document.InvokeScript("OpenEFirma");

                // The script's navigation completes later in a new load event, and by then the
                // step already reads FielLogin.
                CurrentStep = Steps.FielLogin;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("PerformInitialStep:{0}", ex.Message));
            }
        }

        /// <summary>
        /// Método que se encarga de realizar el proceso para realizar el login en el portal del SAT, con la FIEL
        /// </summary>
        private void PerformLoginByFiel()
        {
            try
            {
                // An error page restarts the flow from the portal home. Trace: loginAttempts goes
                // from 0 to 5 over five error pages, and a sixth error page finds 5 and throws, so
                // five retries are allowed.
                if (HideWebBrowser.Document.Body.InnerText.Contains("File or directory not found.") ||
                    HideWebBrowser.Document.Body.InnerText.Contains("Can’t reach this page"))
                {
                    if (loginAttempts >= 5)
                    {
                        throw new Exception("No se logro iniciar sesión, el portal del sat no responde.");
                    }
                    loginAttempts++;
                    HideWebBrowser.Navigate(Links.Declaraciones.HomeMainSat);
                    CurrentStep = Steps.InitialPage;
                    return;
                }

                loginAttempts = 0;

                //Ejecuta el evento para realizar el login en el portal
                EFirmaLogin(callback);

                if (callback != null)
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Cargando pag. " + Links.Declaraciones.HomeVisorFacturas + "...", MssgGral = "Por favor espere..." });
                // The step is set before navigating so that the viewer home's load lands in the
                // InicHomeVisor branch, which requests the JSON query.
                CurrentStep = Steps.InicHomeVisor;
                HideWebBrowser.Navigate(Links.Declaraciones.HomeVisorFacturas);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("PerformLoginByFiel: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Método para cerrar la sesión en el portal del SAT
        /// </summary>
        private void LogOut()
        {
            //Verifica que existan los archivos de la fiel y si no los descarga.
            DownloadCerKey(FielConfig);
            Wait(5);
            CurrentStep = Steps.LogOut;
            HideWebBrowser.Navigate(Links.Declaraciones.LogOut);
        }

        /// <summary>
        /// Realiza el LogOut del SAT
        /// </summary>
        private void PerformLogOut()
        {
            // Marks the run finished through the base class; this is the last step of the flow.
            ProcessFinished();
        }

        /// <summary>
        /// Importa los datos del visor del portal del SAT
        /// </summary>
        private void ImportVisorSAT()
        {

            try
            {
                // Book over the viewer table, filtered to rows with NUM_DOC > 0, whose HeaderTable
                // holds one row per year and period.
                CoreFoundation.eBook.BusinessLayer.CLS_BookDataset bookDataset = new CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("VisorIngresoPortalSAT", "NUM_DOC > 0");

                if (callback != null)
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Cargando visor...", MssgGral = "Por favor espere..." });
                }

                // The query endpoint returns JSON shown as page text, so the body text is the raw
                // JSON.
                string cadenaJSON = HideWebBrowser.Document.Body.OuterText;
                CLS_VisoresSATDataBAL _VisoresSATDataBAL = new CLS_VisoresSATDataBAL();
                CLS_VisorPortalSATBAL _VisorBAL = new CLS_VisorPortalSATBAL();
                CLS_RootJsonInfo DatosJSON = Newtonsoft.Json.JsonConvert.DeserializeObject<CLS_RootJsonInfo>(cadenaJSON);

                // A null result or missing ingresos skips the import, and the session is still
                // closed below.
                if (DatosJSON != null && DatosJSON.ingresos != null)
                {
                    if (callback != null)
                        callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Importando visor...", MssgGral = "Por favor espere..." });


                    System.Collections.Generic.List<CLS_EjercicioEinfo> EjerciciosGuardar = new System.Collections.Generic.List<CLS_EjercicioEinfo>();
                    foreach (var DatosJSON_ingresos in DatosJSON.ingresos)
                    {
                        // With Year > 0 and no matching year in an entry, MensajeError is set and
                        // the remaining entries are skipped without an exception. Example: Year
                        // 2022 with years "2021" and "2023" stops here.
                        if (DatosJSON_ingresos.setEjercicio.FindAll(x => x.ejercicio == Year.ToString()).Count == 0 && this.Year > 0)
                        {
                            MensajeError = $"No se encontro el ejercicio '{Year}' solicitado";
                            break;
                        }

                        EjerciciosGuardar = DatosJSON_ingresos.setEjercicio;

                        // The filter compares strings, so the year must match the text exactly.
                        if (this.Year > 0)
                            EjerciciosGuardar = DatosJSON_ingresos.setEjercicio.FindAll(x => x.ejercicio == Year.ToString());



                        //Fecha de corte del visor (indica el último momento en el que se actualizó el registro de acuerdo con la información que la Administración Central de Recaudación del Servicio de Administración Tributaria (SAT) recibe de los proveedores de Internet; es decir, a partir de ese momento no se cuenta con ninguna información o actualización).
                        _VisorBAL.SetVarEnvLastUpdate(DatosJSON_ingresos.fechaCorte);



                        foreach (CLS_EjercicioEinfo _EjerciciosGuardar in EjerciciosGuardar)
                        {
                            int nYear;
                            // A year that fails to parse becomes 0, and that 0 is used in the
                            // FindAndSave key and the row lookup.
                            int.TryParse(_EjerciciosGuardar.ejercicio, out nYear);

                            // The first object gives the lookup criteria and the second gives the
                            // values to store. This records the viewer's cut-off date once per
                            // year.
                            _VisoresSATDataBAL.FindAndSave(
                                    new CLS_VisoresSATDataInfo
                                    {
                                        FacturaDireccion = CLS_VisoresSATDataInfo.FacturaDireccionEnum.RECIBIDA.ToString(),
                                        CFDITipo = CLS_VisoresSATDataInfo.CFDITipoEnum.INGRESO.ToString(),
                                        Regimen = "Todos",
                                        Ejercicio = nYear,
                                        VisorTipo = CLS_VisoresSATDataInfo.TipoVisorEnum.PORTAL.ToString(),
                                    },
                                    new CLS_VisoresSATDataInfo
                                    {
                                        FechaDeCorte = DatosJSON_ingresos.fechaCorte,
                                        FechaDeGeneracion = null
                                    });

                            foreach (CLS_PeriodoEInfo _Periodo in _EjerciciosGuardar.setPeriodo)
                            {
                                DataRow[] filas = new DataRow[] { };
                                // Builds a filter such as EJERCICIO = 2023 AND PERIODO = 'X': the
                                // year is compared as a number and the period as quoted text.
                                filas = bookDataset.HeaderTable.Select(string.Format("{0} = {1} AND {2} = '{3}'", "EJERCICIO", nYear, "PERIODO", _Periodo.namePeriodo));
                                // Only the first matching row is updated; when none matches, a new
                                // row is added for that period.
                                if (filas.Count() > 0)
                                {
                                    filas[0]["VIGENTES"] = _Periodo.cfdiVigentes;
                                    filas[0]["CANCELADOS"] = _Periodo.cfdiCancelados;
                                    filas[0]["TOTAL"] = _Periodo.cfdiTotal;

                                    filas[0]["TOTAL_MONETARIO"] = _Periodo.sumTotal;
                                    filas[0]["SUBTOTAL"] = _Periodo.sumSubTotal;
                                    filas[0]["DESCUENTO"] = _Periodo.sumDescuento;
                                    filas[0]["RET_ISR"] = _Periodo.sumRetISR;
                                    filas[0]["RET_IVA"] = _Periodo.sumRetIVA;
                                    filas[0]["RET_IEPS"] = _Periodo.sumRetIEPS;
                                    filas[0]["RET_TOTAL"] = _Periodo.sumRetTotal;
                                    filas[0]["TRAS_IVA"] = _Periodo.sumTrasIVA;
                                    filas[0]["TRAS_IEPS"] = _Periodo.sumTrasIEPS;
                                    filas[0]["TRAS_TOTAL"] = _Periodo.sumTrasTotal;
                                }
                                else
                                {
                                    DataRow newRow = bookDataset.HeaderTable.NewRow();
                                    newRow["PERIODO"] = _Periodo.namePeriodo;
                                    // The new row takes the year as the original string, while the
                                    // lookup above uses the parsed number.
                                    newRow["EJERCICIO"] = _EjerciciosGuardar.ejercicio;
                                    newRow["VIGENTES"] = _Periodo.cfdiVigentes;
                                    newRow["CANCELADOS"] = _Periodo.cfdiCancelados;
                                    newRow["TOTAL"] = _Periodo.cfdiTotal;
                                    newRow["SUBTOTAL"] = _Periodo.sumSubTotal;
                                    newRow["DESCUENTO"] = _Periodo.sumDescuento;
                                    newRow["TOTAL_MONETARIO"] = _Periodo.sumTotal;
                                    newRow["RET_ISR"] = _Periodo.sumRetISR;
                                    newRow["RET_IVA"] = _Periodo.sumRetIVA;
                                    newRow["RET_IEPS"] = _Periodo.sumRetIEPS;
                                    newRow["RET_TOTAL"] = _Periodo.sumRetTotal;
                                    newRow["TRAS_IVA"] = _Periodo.sumTrasIVA;
                                    newRow["TRAS_IEPS"] = _Periodo.sumTrasIEPS;
                                    newRow["TRAS_TOTAL"] = _Periodo.sumTrasTotal;

                                    bookDataset.HeaderTable.Rows.Add(newRow);
                                }
                            }

                            // Changes are saved once per year, after all of its periods are
                            // processed.
                            bookDataset.Update();
                        }

                    }
                }

                // Runs after a successful import and also when nothing was imported, so the
                // session always proceeds to logout.
                LogOut();
            }
            catch (Exception ex)
            {
                // The rewrapped message also carries the original stack trace as text.
                throw new Exception("ImportVisorSAT: " + ex.Message + "\n" + ex.StackTrace);
            }
        }
        #endregion
    }
}
