/*
 * Drives a hidden WebBrowser through the SAT portal with FIEL credentials, reads the
 * income-invoice summary and stores it per period in the VisorIngresoPortalSAT book. Start stores
 * the FIEL configuration, calls DownloadCerKey, sets the static CurrentStep to InitialPage and
 * navigates to the portal home. From then on, each DocumentCompleted event advances a state
 * machine. InitialPage injects a script that moves to the FIEL login, FielLogin calls EFirmaLogin,
 * InicHomeVisor requests the income query for RFC, and LogOut finishes the run. ImportVisorSAT
 * parses the query's JSON answer, upserts the periods for Year and then calls LogOut. Errors
 * inside the handler steer the browser to logout and are reported through ProcessError.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using System.Net.Mail;
using mshtml;

using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisorIngresos;
using Newtonsoft.Json;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Description resume for CLS_VisorFacturasIngresosSAT
    /// </summary>
    public class CLS_VisorFacturasIngresosSAT : LORVAVEX.MINETRA.Satelites.AuditaNET.Core.WebBrowser.CLS_SatWebBase
    {
        #region Sat Links, Controls and Inputs

        /// <summary>
        /// Portal addresses used for navigation and as prefixes that the event handler compares
        /// against the loaded URL.
        /// </summary>
        private struct Links
        {
            public struct Declaraciones
            {
                public const string HomeMainSat = @"https://ptscvisorcfdi.clouda.sat.gob.mx";
                public const string LoginCiecPage = "https://loginda.siat.sat.gob.mx/nidp/wsfed/ep?id=ciec&sid=0&option=credential&sid=0";
                public const string LoginFielPage = "https://loginda.siat.sat.gob.mx/nidp/app/login?id=fiel&sid=0&option=credential&sid=0";
                public const string HomeVisorFacturas = "https://ptscvisorcfdi.clouda.sat.gob.mx/Home";
                public const string LogOut = @"https://loginda.siat.sat.gob.mx/nidp/app/plogout";
            }
        }

        /// <summary>
        /// Id of the HTML results table that PerfomHomeVisor reads.
        /// </summary>
        private struct Controls
        {
            public struct Declaraciones
            {
                public const string TableVisor = @"tblRenglonNomina";
            }
        }

        public enum Process:int
        {
            Declaraciones = 1
        }

        /// <summary>
        /// The handler moves through these in the order InitialPage, FielLogin, InicHomeVisor, then
        /// LogOut.
        /// </summary>
        public enum Steps : int
        {
            InitialPage = 0,
            FielLogin = 1,
            InicHomeVisor = 2,
            OnVisorFacturas = 3,
            LogOut = 4
        }
        #endregion

        #region Properties

        /// <summary>
        /// Static, so a single value is shared by every instance of the class; the event handler
        /// reads it to decide what the page just loaded means.
        /// </summary>
        public static Steps CurrentStep;
        /// <summary>
        /// Optional progress sink. Every FireEvent call here is guarded by a null check, so a null
        /// callback only skips the loading messages.
        /// </summary>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundCallBack callback;
        /// <summary>
        /// Year selects the exercise to read. PerfomHomeVisor replaces 0 with the current year,
        /// while ImportVisorSAT compares Year.ToString() as text against each ejercicio.
        /// </summary>
        public int Year
        {
            get;  set;
        }
        /// <summary>
        /// RFC is appended unchanged to the income query address in the InicHomeVisor step.
        /// </summary>
        public string RFC
        {
            get;  set;
        }
        /// <summary>
        /// ImportVisorSAT sets this when an ingreso lacks the requested Year. It is separate from
        /// the ErrorMessage that Start checks, so setting it does not make Start throw.
        /// </summary>
        public string MensajeError
        {
            get;  set;
        }
        public string ExecutionPath
        {
            get; set;
        }
        #endregion

        #region Contructors

        public CLS_VisorFacturasIngresosSAT()
        {

        }

        /// <summary>
        /// The browser is passed to the base constructor, and every step below navigates and reads
        /// through HideWebBrowser.
        /// </summary>
        public CLS_VisorFacturasIngresosSAT(System.Windows.Forms.WebBrowser webBrowser)
            :base(webBrowser)
        {

        }
        #endregion

        #region Methods


        /// <summary>
        /// Inicializa el proceso de los Ingresos SAT
        /// </summary>
        public override void Start(CLS_FielTemporalInfo fielConfig)
        {
            try
            {
                // The configuration is stored first because LogOut later calls DownloadCerKey with
                // FielConfig again.
                FielConfig = fielConfig;

                // Navigation starts only if DownloadCerKey returns true; otherwise ProcessError
                // reports the failure and the browser is not moved.
                if (DownloadCerKey(FielConfig))
                {
                    // IsFinished is reset before navigating so the wait below cannot see a
                    // finished state left from an earlier run, and the handler restarts at the
                    // first step.
                    IsFinished = false;
                    CurrentStep = Steps.InitialPage;
                    HideWebBrowser.Navigate(Links.Declaraciones.HomeMainSat);

                    // With WaitForFinish set, Start blocks until the run finishes. When TimeOut >
                    // 0 it waits at most that long and reports a timeout if IsFinished is still
                    // false; when TimeOut is 0 or less it waits without a limit.
                    if (WaitForFinish)
                    {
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

                        // A non-empty ErrorMessage at the end of the wait is turned into an
                        // exception for the caller.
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
                // Every failure is rethrown with the "Start:" prefix and only the original
                // message.
                throw new Exception(string.Format("Start:{0}", ex.Message));
            }
        }



        /// <summary>
        /// This runs for every completed document. The guards below drop frame loads, partial loads
        /// and pages that do not belong to the current step, so only the intended page triggers
        /// work.
        /// </summary>
        protected override void SATWebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                if (HideWebBrowser.Document == null)
                {
                    return;
                }

                // The event is handled only when the browser's ready state is Complete and the
                // event URL's path equals the browser's own current path.
                if (HideWebBrowser.ReadyState != WebBrowserReadyState.Complete ||
                e.Url.AbsolutePath != (sender as System.Windows.Forms.WebBrowser).Url.AbsolutePath)
                {
                    return;
                }

                // While in InitialPage or FielLogin, only the expected login page may trigger the
                // next action. Any other page in between is ignored and the step stays unchanged
                // until that page loads.
                if (CurrentStep == Steps.InitialPage)
                {
                    if (!e.Url.AbsoluteUri.StartsWith(Links.Declaraciones.LoginCiecPage))
                    {
                        return;
                    }
                }

                if (CurrentStep == Steps.FielLogin)
                {
                    if (!e.Url.AbsoluteUri.StartsWith(Links.Declaraciones.LoginFielPage))
                    {
                        return;
                    }
                }

                // The income query answer is checked before the switch, so it is handled whatever
                // CurrentStep holds. ImportVisorSAT then parses it and starts the logout.
                if (e.Url.AbsoluteUri.StartsWith("https://ptscvisorcfdi.clouda.sat.gob.mx/Bridge/ConsultaIngreso/?rfc="))
                {
                    ImportVisorSAT();
                    return;
                }

                Wait(1);

                switch (CurrentStep)
                {
                    case Steps.InitialPage:
                        if (callback != null)
                            callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgDet = "Redireccionado a eFirma...", MssgGral = "Por favor espere..." });
                        PerformInitialStep();
                        break;
                    case Steps.FielLogin:
                        if (callback != null)
                            callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgDet = "Cargando Pag. eFirma...", MssgGral = "Por favor espere..." });
                        PerformLoginByFiel();
                        break;
                    case Steps.InicHomeVisor:
                        if (callback != null)
                            callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgDet = "Obteniendo resultados...", MssgGral = "Por favor espere..." });
                        // The response to this request is caught by the prefix check above on the
                        // next completed document.
                        HideWebBrowser.Navigate("https://ptscvisorcfdi.clouda.sat.gob.mx/Bridge/ConsultaIngreso/?rfc=" + RFC + "&ejercicio=0");
                        break;
                    case Steps.LogOut:
                        if (callback != null)
                            callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgDet = "Cerrando sesion...", MssgGral = "Por favor espere..." });
                        // Reached when the logout page has loaded after LogOut set this step.
                        PerformLogOut();
                        break;

                }
            }
            catch (Exception ex)
            {
                // On any error the flow is sent to logout once; the guard stops an error that
                // occurs during logout from navigating there again. The error is then reported
                // through ProcessError rather than leaving the event handler as an exception.
                if (CurrentStep != Steps.LogOut)
                {
                    CurrentStep = Steps.LogOut;
                    HideWebBrowser.Navigate(Links.Declaraciones.LogOut);
                }

                ProcessError(string.Format("SATWebBrowser_DocumentCompleted: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Appends to the first head element a script function that sets document.location to the
        /// FIEL login path, then invokes it to leave the CIEC login page. The step becomes
        /// FielLogin, so the handler then waits for the FIEL page.
        /// </summary>
        private void PerformInitialStep()
        {
            try
            {
                HtmlElement CustomScript = HideWebBrowser.Document.CreateElement("script");
                IHTMLScriptElement ScriptFunction = (IHTMLScriptElement)CustomScript.DomElement;

                ScriptFunction.type = "text/javascript";
                ScriptFunction.text = "function OpenEFirma() {document.location.href='/nidp/app/login?id=fiel&sid=0&option=credential&sid=0'}";

                HtmlElement VarHead = HideWebBrowser.Document.GetElementsByTagName("head")[0];
                VarHead.AppendChild(CustomScript);

                HideWebBrowser.Document.InvokeScript("OpenEFirma");

                CurrentStep = Steps.FielLogin;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("PerformInitialStep:{0}", ex.Message));
            }
        }

        /// <summary>
        /// Counts consecutive error pages seen in the FielLogin step; it resets to 0 as soon as a
        /// real login page loads.
        /// </summary>
        private int loginAttempts = 0;
        private void PerformLoginByFiel()
        {
            try
            {
                // When the portal shows an error page, the flow restarts from the home page, and
                // the sixth consecutive error page throws. Example: the first five error pages
                // raise loginAttempts to 1 through 5 and each one renavigates; on the next error
                // page loginAttempts >= 5 holds, so the method throws.
                if (HideWebBrowser.Document.Body.InnerText.Contains("File or directory not found.") ||
                    HideWebBrowser.Document.Body.InnerText.Contains("Can’t reach this page"))
                {
                    if (loginAttempts >= 5)
                        throw new Exception("No se logro iniciar sesión, el portal del sat no responde.");
                    else
                        loginAttempts++;
                    HideWebBrowser.Navigate(Links.Declaraciones.HomeMainSat);
                    CurrentStep = Steps.InitialPage;
                    return;

                }
                loginAttempts = 0;

                // EFirmaLogin receives the same callback, and the step moves on only after it
                // returns.
                EFirmaLogin(callback);

                if (callback != null)
                    callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgDet = "Cargando pag. https://ptscvisorcfdi.clouda.sat.gob.mx/Home...", MssgGral = "Por favor espere..." });

                // The step is set before navigating so that the completed home page triggers the
                // income query.
                CurrentStep = Steps.InicHomeVisor;
                HideWebBrowser.Navigate(@"https://ptscvisorcfdi.clouda.sat.gob.mx/Home");
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("PerformLoginByFiel: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Alternative reading path that sets the year on the page's select elements, clicks the
        /// search button and scrapes the results table instead of reading the JSON query. Unless
        /// the document is null or an exception occurs, it ends by calling LogOut, including when
        /// the table or its rows are missing.
        /// </summary>
        private void PerfomHomeVisor()
        {
            try
            {
                if (HideWebBrowser.Document == null)
                {
                    return;
                }
                if (Year == 0)
                {
                    Year = DateTime.Now.Year;
                }

                bool bAnioExiste = false;
                HtmlElementCollection elems = null;
                HtmlElementCollection elemsyear = null;

                elems = HideWebBrowser.Document.GetElementsByTagName("button");
                elemsyear = HideWebBrowser.Document.GetElementsByTagName("select");

                Wait(4);
                // bAnioExiste is overwritten on each iteration, so after the loop it reflects only
                // the last select element. A matching option is marked selected and its select's
                // onchange is invoked so the page can load that year.
                foreach (HtmlElement itemyear in elemsyear)
                {
                    bAnioExiste = itemyear.InnerText.Contains(Year.ToString()) ? true : false;

                    HtmlElementCollection eles = itemyear.Children;
                    if (eles.Count > 0)
                    {
                        foreach (HtmlElement it in eles)
                        {
                            if (it.InnerText.Trim() == Year.ToString())
                            {
                                it.SetAttribute("selected", "true");
                                itemyear.InvokeMember("onchange");
                                break;
                            }
                        }
                    }
                    Wait(3);

                }
                // Only the first button whose markup contains "btn blueButton" is clicked.
                foreach (HtmlElement item in elems)
                {
                    if (item.OuterHtml.Contains("btn blueButton"))
                    {
                        item.InvokeMember("click");
                        break;
                    }
                }


                Wait(4); //wait for in case to load the update or delete data of each month per every step

                if (bAnioExiste)
                {
                    // The book is opened with the filter "num_doc > 0", and rows in its header
                    // table are matched on EJERCICIO and PERIODO, so a period already present is
                    // overwritten and a new one is appended.
                    CLS_BookDataset m_VisorIngresoPortalSATBK = new CLS_BookDataset("VisorIngresoPortalSAT", "num_doc > 0");

                    HtmlElement hEl = HideWebBrowser.Document.GetElementById(Controls.Declaraciones.TableVisor);
                    if (hEl == null)
                    {
                        LogOut();
                        return;
                    }

                    // Null-conditional access turns a table with no tbody into a null collection,
                    // which is handled the same way as an empty one.
                    HtmlElementCollection col = hEl.GetElementsByTagName("tbody")?[0]?.GetElementsByTagName("tr");

                    if (col == null || !(col.Count > 0))
                    {
                        LogOut();
                        return;
                    }
                    foreach (HtmlElement itemRow in col)
                    {
                        if (itemRow != null)
                        {
                            System.Data.DataRow[] rows = new System.Data.DataRow[0];
                            // Cell 0 is the period key; cells 1 and 2 are parsed as integers and
                            // cells 3 to 12 as currency under the current culture. For example,
                            // "$1,234.50" parses as 1234.5 where "," groups digits and "." is the
                            // decimal point. A cell that does not parse throws, and the wrapper
                            // below rethrows it.
                            rows = m_VisorIngresoPortalSATBK.HeaderTable.Select(string.Format("EJERCICIO={0} AND PERIODO='{1}'", Year, itemRow?.Children[0]?.InnerText?.ToString()));
                            if (rows.Count() > 0)
                            {

                                rows[0]["VIGENTES"] = int.Parse(itemRow?.Children[1]?.InnerText?.ToString() ?? "0");
                                rows[0]["CANCELADOS"] = int.Parse(itemRow?.Children[2]?.InnerText?.ToString() ?? "0");
                                rows[0]["TOTAL"] = double.Parse(itemRow?.Children[3]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                rows[0]["SUBTOTAL"] = double.Parse(itemRow?.Children[4]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                rows[0]["DESCUENTO"] = double.Parse(itemRow?.Children[5]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                rows[0]["RET_ISR"] = double.Parse(itemRow?.Children[6]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                rows[0]["RET_IVA"] = double.Parse(itemRow?.Children[7]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                rows[0]["RET_IEPS"] = double.Parse(itemRow?.Children[8]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                rows[0]["RET_TOTAL"] = double.Parse(itemRow?.Children[9]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                rows[0]["TRAS_IVA"] = double.Parse(itemRow?.Children[10]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                rows[0]["TRAS_IEPS"] = double.Parse(itemRow?.Children[11]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                rows[0]["TRAS_TOTAL"] = double.Parse(itemRow?.Children[12]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                            }
                            else
                            {
                                var _row = m_VisorIngresoPortalSATBK.HeaderTable.NewRow();


                                _row["PERIODO"] = itemRow?.Children[0]?.InnerText?.ToString() ?? "";
                                _row["EJERCICIO"] = Year;
                                _row["VIGENTES"] = int.Parse(itemRow?.Children[1]?.InnerText?.ToString() ?? "0");
                                _row["CANCELADOS"] = int.Parse(itemRow?.Children[2]?.InnerText?.ToString() ?? "0");
                                _row["TOTAL"] = double.Parse(itemRow?.Children[3]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                _row["SUBTOTAL"] = double.Parse(itemRow?.Children[4]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                _row["DESCUENTO"] = double.Parse(itemRow?.Children[5]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                _row["RET_ISR"] = double.Parse(itemRow?.Children[6]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                _row["RET_IVA"] = double.Parse(itemRow?.Children[7]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                _row["RET_IEPS"] = double.Parse(itemRow?.Children[8]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                _row["RET_TOTAL"] = double.Parse(itemRow?.Children[9]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                _row["TRAS_IVA"] = double.Parse(itemRow?.Children[10]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                _row["TRAS_IEPS"] = double.Parse(itemRow?.Children[11]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                _row["TRAS_TOTAL"] = double.Parse(itemRow?.Children[12]?.InnerText?.ToString() ?? "0", System.Globalization.NumberStyles.Currency);
                                m_VisorIngresoPortalSATBK.HeaderTable.Rows.Add(_row);
                            }


                        }
                    }
                    // Update runs once, after every table row has been staged.
                    m_VisorIngresoPortalSATBK.Update();

                }

                LogOut();

            }
            catch (Exception xEx)
            {
                throw new Exception(string.Format("PerfomHomeVisor:{0}", xEx.Message));
            }
        }

        /// <summary>
        /// Calls DownloadCerKey with the stored configuration again and waits. It then sets the
        /// LogOut step before navigating, so that completion of the logout page reaches
        /// PerformLogOut.
        /// </summary>
        private void LogOut()
        {
            DownloadCerKey(FielConfig);
            Wait(5);
            CurrentStep = Steps.LogOut;
            HideWebBrowser.Navigate(Links.Declaraciones.LogOut);
        }
        #endregion

        #region Pull Methods


        private void PerformLogOut()
        {
            // ProcessFinished closes the run once the logout page has loaded.
            ProcessFinished();
        }

        /// <summary>
        /// The page body is read as text and deserialized as CLS_RootJsonInfo. A null result or a
        /// null ingresos list skips the import, but LogOut still runs.
        /// </summary>
        private void ImportVisorSAT()
        {

            try
            {
                CLS_BookDataset m_VisorIngresoPortalSATBK = new CLS_BookDataset("VisorIngresoPortalSAT", "num_doc > 0");
                if (callback != null)
                    callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgDet = string.Format("Cargando visor..."), MssgGral = "Por favor espere..." });

                var stringData = HideWebBrowser.Document.Body.OuterText;

                var data = JsonConvert.DeserializeObject<CLS_RootJsonInfo>(stringData);

                if (data != null && data.ingresos != null)
                {
                    if (callback != null)
                        callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgDet = string.Format("Importando visor..."), MssgGral = "Por favor espere..." });
                    // Only exercises whose ejercicio text equals Year.ToString() are used. The
                    // first ingreso without that year sets MensajeError and stops the loop, so
                    // later ingresos are not read.
                    foreach (var itemIngreso in data.ingresos)
                    {
                        if (itemIngreso.setEjercicio.FindAll(x => x.ejercicio == Year.ToString()).Count == 0)
                        {
                            MensajeError = string.Format("No se encontro el ejercicio '{0}' solicitado", Year);
                            break;
                        }
                        foreach (var itemEjercicio in itemIngreso.setEjercicio.FindAll(x => x.ejercicio == Year.ToString()))
                        {
                            foreach (var itemPeriodo in itemEjercicio.setPeriodo)
                            {

                                System.Data.DataRow[] rows = new System.Data.DataRow[0];
                                // Each period is upserted. The first row with the same EJERCICIO
                                // and PERIODO has its twelve totals overwritten; otherwise a new
                                // row is added with the same twelve values.
                                rows = m_VisorIngresoPortalSATBK.HeaderTable.Select("EJERCICIO=" + Year + " AND PERIODO='" + itemPeriodo.namePeriodo + "'");
                                if (rows.Count() > 0)
                                {

                                    rows[0]["VIGENTES"] = itemPeriodo.cfdiVigentes;
                                    rows[0]["CANCELADOS"] = itemPeriodo.cfdiCancelados;
                                    rows[0]["TOTAL"] = itemPeriodo.cfdiTotal;
                                    rows[0]["SUBTOTAL"] = itemPeriodo.sumSubTotal;
                                    rows[0]["DESCUENTO"] = itemPeriodo.sumDescuento;
                                    rows[0]["RET_ISR"] = itemPeriodo.sumRetISR;
                                    rows[0]["RET_IVA"] = itemPeriodo.sumRetIVA;
                                    rows[0]["RET_IEPS"] = itemPeriodo.sumRetIEPS;
                                    rows[0]["RET_TOTAL"] = itemPeriodo.sumRetTotal;
                                    rows[0]["TRAS_IVA"] = itemPeriodo.sumTrasIVA;
                                    rows[0]["TRAS_IEPS"] = itemPeriodo.sumTrasIEPS;
                                    rows[0]["TRAS_TOTAL"] = itemPeriodo.sumTrasTotal;
                                }
                                else
                                {
                                    var _row = m_VisorIngresoPortalSATBK.HeaderTable.NewRow();
                                    _row["PERIODO"] = itemPeriodo.namePeriodo;
                                    _row["EJERCICIO"] = itemEjercicio.ejercicio;
                                    _row["VIGENTES"] = itemPeriodo.cfdiVigentes;
                                    _row["CANCELADOS"] = itemPeriodo.cfdiCancelados;
                                    _row["TOTAL"] = itemPeriodo.cfdiTotal;
                                    _row["SUBTOTAL"] = itemPeriodo.sumSubTotal;
                                    _row["DESCUENTO"] = itemPeriodo.sumDescuento;
                                    _row["RET_ISR"] = itemPeriodo.sumRetISR;
                                    _row["RET_IVA"] = itemPeriodo.sumRetIVA;
                                    _row["RET_IEPS"] = itemPeriodo.sumRetIEPS;
                                    _row["RET_TOTAL"] = itemPeriodo.sumRetTotal;
                                    _row["TRAS_IVA"] = itemPeriodo.sumTrasIVA;
                                    _row["TRAS_IEPS"] = itemPeriodo.sumTrasIEPS;
                                    _row["TRAS_TOTAL"] = itemPeriodo.sumTrasTotal;
                                    m_VisorIngresoPortalSATBK.HeaderTable.Rows.Add(_row);
                                }

                            }
                            // Update runs once for each matching exercise, after all of that
                            // exercise's periods have been staged.
                            m_VisorIngresoPortalSATBK.Update();
                        }
                    }
                }


                // LogOut runs whether or not any data was imported.
                LogOut();
            }
            catch (Exception ex)
            {
                // This wrapper appends the stack trace to the message. The handler's catch then
                // sends the browser to logout and reports the error.
                throw new Exception("ImportVisorSAT: " + ex.Message + "\n" + ex.StackTrace);
            }
        }
        #endregion
    }
}
