/*
 * Drives a hidden WebBrowser through the SAT portal login with the FIEL files, fetches the income
 * invoice summary for RFC and Year, and stores it in the "VisorIngresoPortalSAT" book dataset.
 * Start downloads the certificate files, sets the step to InitialPage and navigates. From then on,
 * each completed page load enters SATWebBrowser_DocumentCompleted, which acts according to the
 * static CurrentStep. InitialPage injects a script that opens the FIEL login. FielLogin signs in
 * and moves to the viewer home. InicHomeVisor requests the income query, whose JSON page
 * ImportVisorSAT upserts row by row per period before logging out. LogOut ends the process.
 * Because CurrentStep is static, every instance shares the same step. Any exception in the handler
 * sends the browser to logout and reports the error.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisorIngresos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.WebBrowser;
using Newtonsoft.Json;
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Clase para la extracción del Visor de Facturas del SAT
    /// </summary>
    public class CLS_VisorFacturasIngresosSAT : CLS_SatWebBase
    {
        #region Enumerator/Estructuras

        /// <summary>
        /// Enumerador de procesos
        /// </summary>
        public enum Process
        {
            /// <summary>
            /// Proceso de declaraciones
            /// </summary>
            Declaraciones = 1
        }

        /// <summary>
        /// Enumerador de pasos para el proceso de extracción de las declaraciones
        /// </summary>
        public enum Steps
        {
            /// <summary>
            /// Selecciona el botón de "Acceder con tu eFirma"
            /// </summary>
            InitialPage,

            /// <summary>
            /// Ingreso un archivo de la Fiel.
            /// </summary>
            FielLogin,

            /// <summary>
            /// Visor de Facturas
            /// </summary>
            InicHomeVisor,

            /// <summary>
            /// Página del visor de facturas
            /// </summary>
            OnVisorFacturas,

            /// <summary>
            /// Cerrar sesión del SAT.
            /// </summary>
            LogOut
        }

        /// <summary>
        /// Estructura para ID de contenedores y controles de la página
        /// </summary>
        private struct Controls
        {
            /// <summary>
            /// Declaraciones
            /// </summary>
            public struct Declaraciones
            {
                /// <summary>
                /// Tabla del Visor de Facturas
                /// </summary>
                public const string TableVisor = "tblRenglonNomina";
            }
        }

        /// <summary>
        /// Estructura para los links del proceso de declaraciones
        /// </summary>
        private struct Links
        {
            /// <summary>
            /// Declaraciones
            /// </summary>
            public struct Declaraciones
            {
                /// <summary>
                /// Inicial principal de facturacion
                /// </summary>
                public const string HomeMainSat = "https://ptscvisorcfdi.clouda.sat.gob.mx";

                /// <summary>
                /// Página de login de la Cuenta CIEC de SAT en eboock
                /// </summary>
                public const string LoginCiecPage = "https://loginda.siat.sat.gob.mx/nidp/wsfed/ep?id=ciec&sid=0&option=credential&sid=0";

                /// <summary>
                /// Página de login con la eFirma del SAT
                /// </summary>
                public const string LoginFielPage = "https://loginda.siat.sat.gob.mx/nidp/app/login?id=fiel&sid=0&option=credential&sid=0";

                /// <summary>
                /// Visor de Facturas
                /// </summary>
                public const string HomeVisorFacturas = "https://ptscvisorcfdi.clouda.sat.gob.mx/Home";

                /// <summary>
                /// Cerrar sesión del SAT.
                /// </summary>
                public const string LogOut = "https://loginda.siat.sat.gob.mx/nidp/app/plogout";
            }
        }

        #endregion Enumerator/Estructuras

        #region Atributos y propiedades

        /// <summary>
        /// Paso actual en ejecucion.
        /// </summary>
        public static Steps CurrentStep;
        /// <summary>
        /// Fiscal year to import. ImportVisorSAT compares it as text with each ejercicio and does
        /// not replace 0. Only PerfomHomeVisor turns 0 into the current year.
        /// </summary>
        public int Year { get; set; }
        /// <summary>
        /// Concatenated into the query address without encoding.
        /// </summary>
        public string RFC { get; set; }
        /// <summary>
        /// Set when the requested year is missing from the response. It is not thrown, unlike
        /// ErrorMessage, which Start turns into an exception.
        /// </summary>
        public string MensajeError { get; set; }

        public string ExecutionPath { get; set; }

        /// <summary>
        /// Counts consecutive error pages seen at the FIEL login step. It goes back to 0 as soon as
        /// a normal page loads.
        /// </summary>
        private int loginAttempts = 0;

        /// <summary>
        /// Optional progress sink. Every FireEvent call is guarded by a null check, so the process
        /// runs without one.
        /// </summary>
        public CLS_BackgroundCallBack callback;
        #endregion Atributos y propiedades

        #region Constructores

        /// <summary>
        /// Constructor por default
        /// </summary>
        public CLS_VisorFacturasIngresosSAT()
        {
        }

        /// <summary>
        /// Constructor con parametros
        /// </summary>
        /// <param name="webBrowser"></param>
        public CLS_VisorFacturasIngresosSAT(System.Windows.Forms.WebBrowser webBrowser)
            : base(webBrowser)
        {
        }

        #endregion Constructores

        #region Metodos

        /// <summary>
        /// Inicia la extracción del registro.
        /// </summary>
        /// <param name="fielConfig"></param>
        public override void Start(CLS_FielTemporalInfo fielConfig)
        {
            try
            {
                // Kept on the instance because LogOut calls DownloadCerKey with it again at the
                // end of the run.
                FielConfig = fielConfig;

                //Descargo archivos temporales de la fiel si es que existen
                if (this.DownloadCerKey(FielConfig))
                {
                    this.IsFinished = false;
                    // The step must be set before navigating, because the very first completed
                    // load is routed by CurrentStep.
                    CurrentStep = Steps.InitialPage;


                    //Inicio del proceso
                    this.HideWebBrowser.Navigate(Links.Declaraciones.HomeMainSat);

                    // Navigate returns at once, and the rest of the run happens in the
                    // DocumentCompleted handler. Without WaitForFinish, Start returns here, and
                    // later errors are reported only through ProcessError.
                    if (this.WaitForFinish)
                    {
                        //En esta condición ejecuto el proceso hasta que haya finalizado, mientras ejecuto un tiempo de espera
                        if (this.TimeOut > 0)
                        {
                            // With a positive TimeOut, the wait is bounded. If the run has not
                            // finished by then, it is reported as a timeout error.
                            this.WaitToComplete(this.TimeOut);
                            if (!this.IsFinished)
                            {
                                this.ProcessError("Tiempo de espera finalizado.");
                            }
                        }
                        else
                        {
                            this.WaitToComplete();
                        }

                        // An error recorded during the run becomes an exception here, and the
                        // catch below prefixes it with "Start:".
                        if (!String.IsNullOrEmpty(ErrorMessage))
                        {
                            throw new Exception(ErrorMessage);
                        }
                    }
                }
                else
                {
                    // When the FIEL files cannot be downloaded, no navigation happens and nothing
                    // is waited on.
                    this.ProcessError("No se pudieron descargar correctamente los archivos de la Fiel.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Start:{0}", ex.Message));
            }
        }

        #region Eventos

        /// <summary>
        /// Cuando el documento termina de cargar.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void SATWebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                if (this.HideWebBrowser.Document == null)
                {
                    return;
                }

                //Condición que verifica sí el window.document esta completamente cargado.
                if (this.HideWebBrowser.ReadyState != WebBrowserReadyState.Complete || e.Url.AbsolutePath != (sender as System.Windows.Forms.WebBrowser).Url.AbsolutePath)
                {
                    return;
                }

                // While at InitialPage, the handler acts only once the loaded address starts with
                // the CIEC login page; any other page loaded on the way is ignored.
                if (CurrentStep == Steps.InitialPage && !e.Url.AbsoluteUri.StartsWith(Links.Declaraciones.LoginCiecPage))
                {
                    return;
                }

                // While at FielLogin, the handler acts only on the FIEL login page.
                if (CurrentStep == Steps.FielLogin && !e.Url.AbsoluteUri.StartsWith(Links.Declaraciones.LoginFielPage))
                {
                    return;
                }

                // This check comes before the step switch. Whenever the income query page loads,
                // its JSON is imported whatever the current step.
                if (e.Url.AbsoluteUri.StartsWith(Links.Declaraciones.HomeMainSat + "/Bridge/ConsultaIngreso/?rfc="))
                {
                    this.ImportVisorSAT();
                    return;
                }


                this.Wait(1);

                // OnVisorFacturas has no case here, so a load in that step does nothing.
                switch (CurrentStep)
                {
                    case Steps.InitialPage:
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Redireccionado a eFirma...", MssgGral = "Por favor espere..." });
                        this.PerformInitialStep();
                        break;

                    case Steps.FielLogin:
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Cargando Pag. eFirma...", MssgGral = "Por favor espere..." });
                        this.PerformLoginByFiel();
                        break;
                    case Steps.InicHomeVisor:
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Obteniendo resultados...", MssgGral = "Por favor espere..." });

                        // The request asks for ejercicio=0, and the year is filtered afterwards in
                        // ImportVisorSAT. The step stays InicHomeVisor, and the resulting load is
                        // caught by the query-page check above.
                        this.HideWebBrowser.Navigate(Links.Declaraciones.HomeMainSat + "/Bridge/ConsultaIngreso/?rfc=" + RFC + "&ejercicio=0");
                        break;
                    case Steps.LogOut:
                        if (callback != null)
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Cerrando sesion...", MssgGral = "Por favor espere..." });
                        this.PerformLogOut();
                        break;

                }
            }
            catch (Exception ex)
            {
                // The first failure moves to logout. A failure while already logging out does not
                // navigate again, which keeps the handler from looping on the logout page.
                if (CurrentStep != Steps.LogOut)
                {
                    CurrentStep = Steps.LogOut;
                    this.HideWebBrowser.Navigate(Links.Declaraciones.LogOut);
                }

                this.ProcessError(string.Format("SATWebBrowser_DocumentCompleted: {0}", ex.Message));
            }
        }
        #endregion Eventos
        #endregion Metodos

        #region Metodos privados

        /// <summary>
        /// Paso inicial, de la página principal del SAT, da el enter al botón de e - Firma.
        /// </summary>
        private void PerformInitialStep()
        {
            try
            {


                //Creación e inyección de código js
                HtmlElement script = this.HideWebBrowser.Document.CreateElement("script");
                var scriptElement = (mshtml.IHTMLScriptElement)script.DomElement;
                scriptElement.type = "text/javascript";
                // The injected function only changes the document location to the FIEL login path
                // on the same site.
                scriptElement.text = @"function OpenEFirma() {document.location.href='/nidp/app/login?id=fiel&sid=0&option=credential&sid=0'}";
                this.HideWebBrowser.Document.GetElementsByTagName("head")[0].AppendChild(script);
                this.HideWebBrowser.Document.InvokeScript("OpenEFirma");
                // The step is set after the script call. The navigation it starts completes later,
                // so the next load already sees FielLogin.
                CurrentStep = Steps.FielLogin;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("PerformInitialStep:{0}", ex.Message));
            }
        }

        /// <summary>
        /// Login de SAT con la eFirma
        /// </summary>
        private void PerformLoginByFiel()
        {
            try
            {
                // These texts are the browser's own error-page messages. On such a page the run
                // restarts from the portal home instead of trying to log in.
                if (this.HideWebBrowser.Document.Body.InnerText.Contains("File or directory not found.") || this.HideWebBrowser.Document.Body.InnerText.Contains("Can’t reach this page"))
                {
                    // With five allowed retries, the counter runs 0 to 5. A sixth consecutive
                    // error page throws, which sends the handler to logout.
                    if (loginAttempts >= 5)
                    {
                        throw new Exception("No se logro iniciar sesión, el portal del sat no responde.");
                    }
                    loginAttempts++;
                    this.HideWebBrowser.Navigate(Links.Declaraciones.HomeMainSat);
                    CurrentStep = Steps.InitialPage;
                    return;
                }

                loginAttempts = 0;

                // Sign-in with the FIEL is done by the base's EFirmaLogin, which also receives the
                // callback.
                EFirmaLogin(callback);

                if (callback != null)
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Cargando pag. " + Links.Declaraciones.HomeVisorFacturas + "...", MssgGral = "Por favor espere..." });

                // The step is set before Navigate so that the completed load of the viewer home is
                // routed to the InicHomeVisor case.
                CurrentStep = Steps.InicHomeVisor;
                HideWebBrowser.Navigate(Links.Declaraciones.HomeVisorFacturas);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("PerformLoginByFiel: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Reads the summary from the viewer's HTML instead of its JSON. It selects Year in every
        /// dropdown that lists it and presses the first search button. It then reads each table
        /// row: cell 0 is the period, cells 1 and 2 are counts, and cells 3 to 12 are amounts. Rows
        /// are upserted by year and period and saved once. It always ends by logging out.
        /// </summary>
        private void PerfomHomeVisor()
        {
            try
            {
                if (this.HideWebBrowser.Document == null)
                {
                    return;
                }

                bool findPeriod;
                HtmlElementCollection htmlButtons = null;
                // A Year of 0 is replaced with the current year, and the replacement stays on the
                // property.
                if (Year == 0)
                    Year = DateTime.Now.Year;
                findPeriod = false;
                htmlButtons = this.HideWebBrowser.Document.GetElementsByTagName("button");
                HtmlElementCollection htmlSelects = this.HideWebBrowser.Document.GetElementsByTagName("select");
                Wait(4);
                foreach (HtmlElement htmlSelect in htmlSelects)
                {
                    string selectInnerText = htmlSelect.InnerText;
                    // findPeriod is overwritten for each select, so only the last dropdown decides
                    // whether the table is read.
                    findPeriod = selectInnerText.Contains(Year.ToString());
                    var childrens = htmlSelect.Children;
                    if (childrens.Count > 0)
                    {
                        foreach (var child in childrens)
                        {
                            var children = ((HtmlElement)child).InnerText.Trim();
                            // The option text must equal the year exactly after trimming.
                            // Selecting it then fires the dropdown's onchange so the page reacts
                            // as if a user had chosen it.
                            if (children == Year.ToString())
                            {
                                ((HtmlElement)child).SetAttribute("selected", "true");
                                htmlSelect.InvokeMember("onchange");
                                break;
                            }
                        }
                    }
                    Wait(3);
                }

                foreach(HtmlElement x in htmlButtons)
                {
                    // Only the first button whose markup contains this class text is clicked.
                    if (x.OuterHtml.Contains("btn blueButton"))
                    {
                        
                        x.InvokeMember("click");
                        break;
                    }
                }

                Wait(4);

                if (findPeriod)
                {
                    CLS_BookDataset clsHeaderTable = new CLS_BookDataset("VisorIngresoPortalSAT", "num_doc > 0");
                    HtmlElement tbodyVisorIngresos = this.HideWebBrowser.Document.GetElementById(Controls.Declaraciones.TableVisor);

                    // When the table or its rows are missing, the method logs out without writing
                    // anything.
                    if (tbodyVisorIngresos == null)
                    {
                        LogOut();
                        return;
                    }

                    // The null-conditional chain gives null when there is no tbody, and that case
                    // is handled below.
                    var filas = tbodyVisorIngresos.GetElementsByTagName("tbody")?[0]?.GetElementsByTagName("tr");

                    if (filas == null || filas.Count <= 0)
                    {
                        LogOut();
                        return;
                    }

                    foreach (HtmlElement tr in filas)
                    {
                        if (tr != null)
                        {
                            DataRow[] dr = new DataRow[0];
                            // An existing row matches on the numeric year and the period text of
                            // the first cell. The period is placed in quotes in the filter as it
                            // appears on the page.
                            dr = clsHeaderTable.HeaderTable.Select(string.Format("EJERCICIO={0} AND PERIODO='{1}'", Year, tr?.Children[0]?.InnerText?.ToString()));
                            if (dr.Count() > 0)
                            {
                                // Counts are parsed as plain integers and amounts with
                                // NumberStyles.Currency in the current culture. For example, with
                                // a "$" symbol and "," grouping, "$1,234.50" gives 1234.5.
                                dr[0]["VIGENTES"] = int.Parse(tr?.Children[1]?.InnerText?.ToString() ?? "0");
                                dr[0]["CANCELADOS"] = int.Parse(tr?.Children[2]?.InnerText?.ToString() ?? "0");
                                dr[0]["TOTAL"] = double.Parse(tr?.Children[3]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                dr[0]["SUBTOTAL"] = double.Parse(tr?.Children[4]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                dr[0]["DESCUENTO"] = double.Parse(tr?.Children[5]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                dr[0]["RET_ISR"] = double.Parse(tr?.Children[6]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                dr[0]["RET_IVA"] = double.Parse(tr?.Children[7]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                dr[0]["RET_IEPS"] = double.Parse(tr?.Children[8]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                dr[0]["RET_TOTAL"] = double.Parse(tr?.Children[9]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                dr[0]["TRAS_IVA"] = double.Parse(tr?.Children[10]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                dr[0]["TRAS_IEPS"] = double.Parse(tr?.Children[11]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                dr[0]["TRAS_TOTAL"] = double.Parse(tr?.Children[12]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);

                            }
                            else
                            {
                                DataRow newDR = clsHeaderTable.HeaderTable.NewRow();
                                newDR["PERIODO"] = tr?.Children[0]?.InnerText?.ToString() ?? "";
                                newDR["EJERCICIO"] = Year;
                                newDR["VIGENTES"] = int.Parse(tr?.Children[1]?.InnerText?.ToString() ?? "0");
                                newDR["CANCELADOS"] = int.Parse(tr?.Children[2]?.InnerText?.ToString() ?? "0");
                                newDR["TOTAL"] = double.Parse(tr?.Children[3]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                newDR["SUBTOTAL"] = double.Parse(tr?.Children[4]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                newDR["DESCUENTO"] = double.Parse(tr?.Children[5]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                newDR["RET_ISR"] = double.Parse(tr?.Children[6]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                newDR["RET_IVA"] = double.Parse(tr?.Children[7]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                newDR["RET_IEPS"] = double.Parse(tr?.Children[8]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                newDR["RET_TOTAL"] = double.Parse(tr?.Children[9]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                newDR["TRAS_IVA"] = double.Parse(tr?.Children[10]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                newDR["TRAS_IEPS"] = double.Parse(tr?.Children[11]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                newDR["TRAS_TOTAL"] = double.Parse(tr?.Children[12]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                clsHeaderTable.HeaderTable.Rows.Add(newDR);
                            }
                        }
                    }
                    // All updated and added rows are saved in one Update after the loop.
                    clsHeaderTable.Update();
                }
                // Logout runs even when the year was not found in any dropdown.
                LogOut();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("PerfomHomeVisor:{0}", ex.Message));
            }
        }
        private void LogOut()
        {
            this.DownloadCerKey(FielConfig);
            this.Wait(5);
            // The step is set before navigating, so the logout page's load runs PerformLogOut.
            CurrentStep = Steps.LogOut;
            this.HideWebBrowser.Navigate(Links.Declaraciones.LogOut);
        }
        private void PerformLogOut()
        {
            // Reached only from the LogOut step, so the run is finished once the logout page has
            // loaded.
            ProcessFinished();
        }

        private void ImportVisorSAT()
        {
            try
            {
                CLS_BookDataset clsHeaderTable = new CLS_BookDataset("VisorIngresoPortalSAT", "num_doc > 0");
                if (callback != null)
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Cargando visor...", MssgGral = "Por favor espere..." });

                // The query page shows raw JSON, so the body text is deserialized directly into
                // the result objects.
                CLS_RootJsonInfo result = JsonConvert.DeserializeObject<CLS_RootJsonInfo>(this.HideWebBrowser.Document.Body.OuterText);

                // With no result or no ingresos, nothing is written, but the run still logs out
                // below.
                if (result != null && result.ingresos != null)
                {
                    if (callback != null)
                        callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Importando visor...", MssgGral = "Por favor espere..." });

                    foreach (var ingreso in result.ingresos)
                    {
                        // When an ingreso lacks the requested year, MensajeError is set and the
                        // loop stops, so later ingresos are skipped. Earlier ones have already
                        // been saved by their own Update calls.
                        if (ingreso.setEjercicio.FindAll(x => x.ejercicio == Year.ToString()).Count == 0)
                        {
                            MensajeError = $"No se encontro el ejercicio '{Year}' solicitado";
                            break;
                        }

                        foreach (var ejercicio in ingreso.setEjercicio.FindAll(x => x.ejercicio == Year.ToString()))
                        {
                            foreach (var periodo in ejercicio.setPeriodo)
                            {
                                DataRow[] dr = new DataRow[0];
                                // Same upsert key as the HTML path: the year as a number and the
                                // period name in quotes.
                                dr = clsHeaderTable.HeaderTable.Select("EJERCICIO=" + Year.ToString() + " AND PERIODO='" + periodo.namePeriodo + "'");
                                if (dr.Count() > 0)
                                {
                                    dr[0]["VIGENTES"] = periodo.cfdiVigentes;
                                    dr[0]["CANCELADOS"] = periodo.cfdiCancelados;
                                    dr[0]["TOTAL"] = periodo.cfdiTotal;
                                    dr[0]["SUBTOTAL"] = periodo.sumSubTotal;
                                    dr[0]["DESCUENTO"] = periodo.sumDescuento;
                                    dr[0]["RET_ISR"] = periodo.sumRetISR;
                                    dr[0]["RET_IVA"] = periodo.sumRetIVA;
                                    dr[0]["RET_IEPS"] = periodo.sumRetIEPS;
                                    dr[0]["RET_TOTAL"] = periodo.sumRetTotal;
                                    dr[0]["TRAS_IVA"] = periodo.sumTrasIVA;
                                    dr[0]["TRAS_IEPS"] = periodo.sumTrasIEPS;
                                    dr[0]["TRAS_TOTAL"] = periodo.sumTrasTotal;
                                }
                                else
                                {
                                    DataRow newDR = clsHeaderTable.HeaderTable.NewRow();
                                    newDR["PERIODO"] = periodo.namePeriodo;
                                    // The new row's year comes from the matched ejercicio text,
                                    // which equals Year.ToString().
                                    newDR["EJERCICIO"] = ejercicio.ejercicio;
                                    newDR["VIGENTES"] = periodo.cfdiVigentes;
                                    newDR["CANCELADOS"] = periodo.cfdiCancelados;
                                    newDR["TOTAL"] = periodo.cfdiTotal;
                                    newDR["SUBTOTAL"] = periodo.sumSubTotal;
                                    newDR["DESCUENTO"] = periodo.sumDescuento;
                                    newDR["RET_ISR"] = periodo.sumRetISR;
                                    newDR["RET_IVA"] = periodo.sumRetIVA;
                                    newDR["RET_IEPS"] = periodo.sumRetIEPS;
                                    newDR["RET_TOTAL"] = periodo.sumRetTotal;
                                    newDR["TRAS_IVA"] = periodo.sumTrasIVA;
                                    newDR["TRAS_IEPS"] = periodo.sumTrasIEPS;
                                    newDR["TRAS_TOTAL"] = periodo.sumTrasTotal;
                                    clsHeaderTable.HeaderTable.Rows.Add(newDR);
                                }
                            }
                            // Changes are saved once per matching ejercicio, after all its
                            // periods.
                            clsHeaderTable.Update();
                        }
                    }
                }

                // Logout follows whether or not anything was imported, and its load later ends the
                // process.
                LogOut();

            }
            catch (Exception ex)
            {
                // Unlike the other wrappers here, this one appends the inner stack trace to the
                // message.
                throw new Exception("ImportVisorSAT: " + ex.Message + "\n" + ex.StackTrace);
            }
        }
        #endregion Metodos privados
    }
}
