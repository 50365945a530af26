/*
 * Logs into the portal in the embedded browser with a captcha the user types, runs the receiver
 * search for each day and time window in the chosen date range, gathers the result rows into a
 * table and downloads each row's XML link using the session cookie. The Save button starts the
 * login. DocumentCompleted sees the page that follows login and opens the search page. When that
 * page loads, it calls ProcesarReceptor, which fills the page's date fields, clicks search and
 * polls the page while pumping messages. getResultsDataTable appends each page of results to the
 * shared table that ProcesarReceptor then walks to download. Handlers use the inherited
 * bEnableEvents flag so one does not run inside another.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using System.IO;
using System.Net;
using System.Xml.Serialization;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using AuditaNET.Classes;

namespace AuditaNET.Forms
{
    public partial class xANC210014 : eBookGeneralRibbonForm
    {
        #region "Constructor"
        //su metodo constructor
        public xANC210014()
        {
            // Builds and wires all controls. The browser is given the captcha image address here,
            // so the captcha loads as soon as the form is created.
            InitializeComponent();
        }
        /// <summary>
        /// Session cookie read from the current document once per day, after that day's searches.
        /// It is then sent as the Cookie header on every XML download for that day.
        /// </summary>
        string cookie;

        //se carga cada vez que se abre la ventana
        void LoadComplementos()
        {
            // Valor is the string written into the page's complement dropdown and Texto is what
            // the user sees. Keeping Valor as a string means the large values are never converted
            // to a number here.
            DataTable dt = new DataTable();
            dt.Columns.Add("Valor");
            dt.Columns.Add("Texto");

            // ProcesarReceptor writes no complement filter when the selected Valor is "0", so this
            // row means no filter.
            dt.Rows.Add("0", "Sin Complemento");
            dt.Rows.Add("8", "Estándar");
            dt.Rows.Add("4294967296", "Acreditamiento de IEPS");
            dt.Rows.Add("8388608", "Aerolíneas");
            dt.Rows.Add("1073741824", "Certificado de Destrucción");
            dt.Rows.Add("17179869184", "Comercio Exterior");
            dt.Rows.Add("274877906944", "Comercio Exterior 1.1");
            dt.Rows.Add("4", "Compra Venta de Divisas");
            dt.Rows.Add("16777216", "Consumo de Combustibles");
            dt.Rows.Add("64", "Donatarias");
            dt.Rows.Add("256", "Estado De Cuenta Bancario");
            dt.Rows.Add("8589934592", "Estado de cuenta de combustibles de monederos electrónicos.");
            dt.Rows.Add("68719476736", "INE 1.1");
            dt.Rows.Add("1024", "Instituciones Educativas Privadas (Pago de colegiatura)");
            dt.Rows.Add("4096", "Leyendas Fiscales");
            dt.Rows.Add("524288", "Mis Cuentas");
            dt.Rows.Add("67108864", "Notarios Públicos");
            dt.Rows.Add("536870912", "Obras de artes y antigÜedades");
            dt.Rows.Add("2048", "Otros Derechos e Impuestos");
            dt.Rows.Add("4194304", "Pago en Especie");
            dt.Rows.Add("8192", "Persona Física Integrante de Coordinado");
            dt.Rows.Add("549755813888", "Recepción de Pagos");
            dt.Rows.Add("128", "Recibo de donativo");
            dt.Rows.Add("1048576", "Recibo de Pago de Salarios");
            dt.Rows.Add("137438953472", "Recibo de Pago de Salarios 1.2");
            dt.Rows.Add("32", "Sector de Ventas al Detalle (Detallista)");
            dt.Rows.Add("268435456", "Servicios de construcción");
            dt.Rows.Add("16384", "SPEI de Tercero a Tercero");
            dt.Rows.Add("2147483648", "Sustitución y renovación vehicular");
            // These two rows show the same text with different values, so the user sees two
            // identical entries.
            dt.Rows.Add("32768", "Terceros");
            dt.Rows.Add("65536", "Terceros");
            dt.Rows.Add("16", "Turista o Pasajero Extranjero");
            dt.Rows.Add("33554432", "Vales de Despensa");
            dt.Rows.Add("134217728", "Vehículo Usado");
            dt.Rows.Add("2097152", "Venta de Vehiculos");

            // After binding, ComboBox.Text is the displayed Texto and SelectedValue is the
            // matching Valor string. ProcesarReceptor reads both.
            this.ComplementocomboBox.DataSource = dt;
            this.ComplementocomboBox.ValueMember = "Valor";
            this.ComplementocomboBox.DisplayMember = "Texto";
        }
        //evento al cargar ventana
        private void xANC210014_Load(object sender, EventArgs e)
        {
            // The form only loads the list while events are enabled. The flag is cleared during
            // the work and restored in finally, so an exception cannot leave events switched off.
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                try
                {
                    this.LoadComplementos();
                }
                catch (Exception conError)
                {
                    MessageBox.Show(conError.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                }
            }
        }
        //al presionar el boton guardar (descargar)
        private void SavebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    // The login is sent as a GET query. Only the captcha comes from the form, and
                    // its text is appended exactly as typed.
                    string path = "https://cfdiau.sat.gob.mx/nidp/app/login?id=SATUPCFDiCon&sid=0&option=credential&sid=0&Ecom_User_ID=RFC_PLACEHOLDER&Ecom_Password=PASSWORD_PLACEHOLDER&jcaptcha=" + captchatextEdit.Text + "&submit=Enviar";
                    // Navigate returns at once. Login and the search happen later in
                    // DocumentCompleted, so the finally block below restores events and the cursor
                    // before any of that work starts.
                    webBrowser1.Navigate(path, false);
                }
                catch (Exception conError)
                {
                    MessageBox.Show(conError.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    // Closes a wait form only if one happens to be showing. This handler never
                    // opens one.
                    if (this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }
        //evento del boton refrescar captcha
        private void simpleButton1_Click(object sender, EventArgs e)
        {
            // Reloads the captcha image in the same browser, which replaces whatever page is
            // showing. That address matches neither check in DocumentCompleted, so nothing else
            // runs.
            webBrowser1.Navigate("https://cfdiau.sat.gob.mx/nidp/jcaptcha.jpg");
        }
        #endregion
        //evento cuando se haya cargado el browser
        private void webBrowser1_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            // The addresses are compared with exact Uri equality, so the query string must match
            // exactly. Navigating from the first branch fires this handler again, and the second
            // check then starts ProcesarReceptor. During this call Url is still the old page, so
            // that check fails here.
            if (webBrowser1.Document != null)
            {
                //si ya se inicio la sesion vamos a la consulta de recibidos
                if (webBrowser1.Url == new Uri("https://cfdiau.sat.gob.mx/nidp/app?sid=0"))
                {
                    webBrowser1.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx", false);
                } 
                //aqui ya en terminos del reloj obtiene toda la info para la busq avanzada
                if (webBrowser1.Url == new Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx"))
                { ProcesarReceptor(); }
            }
        }
        /// <summary>
        /// Runs synchronously on the UI thread inside DocumentCompleted. It waits for the page by
        /// calling Application.DoEvents instead of waiting for events to return.
        /// </summary>
        void ProcesarReceptor()
        {
            #region "Constantes Emisor"
            // IDs of the search page's elements. GetElementById returns null for an ID that is not
            // found, and a call on that null ends the whole run through the outer catch.
            const string rdbBusquedaPorFechasId = "ctl00_MainContent_RdoFechas";
            const string rfcReceptorId = "ctl00_MainContent_TxtRfcReceptor";
            const string anioBusqueda = "DdlAnio";    
            const string mesBusqueda = "ctl00_MainContent_CldFecha_DdlMes";
            const string diaBusqueda = "ctl00_MainContent_CldFecha_DdlDia";
            const string hourBusqueda = "ctl00_MainContent_CldFecha_DdlHora";
            const string minuteBusqueda = "ctl00_MainContent_CldFecha_DdlMinuto";
            const string secondBusqueda = "ctl00_MainContent_CldFecha_DdlSegundo";
            const string endhourBusqueda = "ctl00_MainContent_CldFecha_DdlHoraFin";
            const string endminuteBusqueda = "ctl00_MainContent_CldFecha_DdlMinutoFin";
            const string endsecondBusqueda = "ctl00_MainContent_CldFecha_DdlSegundofin";
            const string bntBusqueda = "ctl00_MainContent_BtnBusqueda";
            const string updPanelDesabilitado = "ctl00_MainContent_UpdateProgress1";
            const string noResult = "ctl00_MainContent_PnlNoResultados";
            const string complemento = "ddlComplementos";
            #endregion

            // getResultsDataTable fills these columns by position, and the bool column Importado
            // marks where that filling stops. The table is shared by every window of every day and
            // is cleared only when a search fails to load. Each day's download loop therefore
            // walks every row gathered so far.
            DataTable dtp = new DataTable();
            dtp.Columns.Add("Status", typeof(string));
            dtp.Columns.Add("XML", typeof(string));
            dtp.Columns.Add("UUID", typeof(string));
            dtp.Columns.Add("RFC Emisor", typeof(string));
            dtp.Columns.Add("Razón Social Emisor", typeof(string));
            dtp.Columns.Add("RFC Receptor", typeof(string));
            dtp.Columns.Add("Razón Social Receptor", typeof(string));
            dtp.Columns.Add("Fecha de Emisión", typeof(string));
            dtp.Columns.Add("Fecha de Timbrado", typeof(string));
            dtp.Columns.Add("PAC", typeof(string));
            dtp.Columns.Add("Total", typeof(decimal));
            dtp.Columns.Add("Tipo Comprobante", typeof(string));
            dtp.Columns.Add("Estado", typeof(string));
            dtp.Columns.Add("Importado", typeof(bool));
            dtp.Columns.Add("Resultado", typeof(string));

            // Configuration and company info are loaded once and passed to
            // CLS_SATBot.GetgMaestraInfoFromData for every row.
            CLS_GeneralConfig_Info gInfo = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo();
            CLS_CompaniaInfo objcompInfo = new CLS_CompaniaBAL().GetCompaniaInfo();
            CLS_gMaestraSAT_BAL MaesBal = new CLS_gMaestraSAT_BAL();

            CLS_BookDataset dsCli = new CLS_BookDataset("eClient", "1 > 2", null, MaesBal.ConnectionString);
            CLS_BookDataset dsProveedores = new CLS_BookDataset("eClient", "1 > 2", null, MaesBal.ConnectionString);
            CLS_BookDataset dstra = new CLS_BookDataset("eTrabajador", "1 > 2", null, MaesBal.ConnectionString);
            CLS_BookDataset dsprod = new CLS_BookDataset("eProduct", "1 > 2", null, MaesBal.ConnectionString);
            CLS_BookDataset dsprodp = new CLS_BookDataset("eProductSupplier", "1 > 2", null, MaesBal.ConnectionString);
            CLS_BookDataset dsprodt = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, MaesBal.ConnectionString);
            CLS_MAESTRA MaesDal = new CLS_MAESTRA();
            string trasladoTable = MaesDal.GetHeaderTableName("Aud_ImpuestosTraslados");
            string retencionTable = MaesDal.GetHeaderTableName("Aud_ImpuestosRetenciones");
            string eComprobanteTable = MaesDal.GetHeaderTableName("gComprobanteSATENC");
            string eComprobanteDetailTable = MaesDal.GetDetailTableName("gComprobanteSATENC");
            string GestorPagosTable = MaesDal.GetHeaderTableName("ComplementosPagosPagoSAT");
            string gComplementosPagoRelTable = MaesDal.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
            string gImpuestosComplementosPagosTable = MaesDal.GetHeaderTableName("ComplementosPagosImpuestosSAT");
            string gRetencionComplementosPagosTable = MaesDal.GetHeaderTableName("ComplementosPagosRetencionSAT");
            string gTrasladoComplementosPagosTable = MaesDal.GetHeaderTableName("ComplementosPagosTrasladoSAT");
            try
            {
                // Picks search by date, then makes at most 11 message-pumping passes waiting for
                // the receiver RFC box to lose its disabled attribute. After the 11th pass it goes
                // on even if the box is still disabled.
                webBrowser1.Document.GetElementById(rdbBusquedaPorFechasId).InvokeMember("Click");
                for (int i = 0; i < 11; i++)
                {//tratando forzar a que espere hasta que este desbloqueada la busqueda por fecha
                    Application.DoEvents();
                    HtmlElement rfc = webBrowser1.Document.GetElementById(rfcReceptorId);
                    if (rfc != null && !string.Equals(rfc.GetAttribute("disabled"), "disabled"))
                    {
                        break;
                    }
                }

                // One pass per calendar day, inclusive. An end date before the start date gives no
                // days.
                foreach (DateTime day in EachDay(InicioDateEdit.DateTime, FinDateEdit.DateTime))
                {
                    // dt is the start of the window, end its end, and end2 the last second of the
                    // day. If no window reaches the limit, the windows start at 00:00:00,
                    // 03:00:01, 06:00:02 and so on up to 21:00:07. That last one is clipped to
                    // 23:59:59, and the loop then stops because the next start falls on the
                    // following midnight.
                    DateTime dt = day;
                    DateTime end = dt.AddHours(3);
                    DateTime end2 = dt.AddDays(1).AddSeconds(-1);
                    while ((end2 - dt).TotalSeconds > 1)
                    {
                        // Only the end time is written, not its date, which works because end
                        // never passes end2. Month and hour are written without padding, while
                        // day, minute and second are padded to two digits to match the dropdown
                        // values.
                        webBrowser1.Document.GetElementById(anioBusqueda).SetAttribute("value", dt.Year.ToString());
                        webBrowser1.Document.GetElementById(mesBusqueda).SetAttribute("value", dt.Month.ToString());
                        webBrowser1.Document.GetElementById(diaBusqueda).SetAttribute("value", dt.Day.ToString("D2"));
                        webBrowser1.Document.GetElementById(hourBusqueda).SetAttribute("value", dt.Hour.ToString());
                        webBrowser1.Document.GetElementById(minuteBusqueda).SetAttribute("value", dt.Minute.ToString("D2"));
                        webBrowser1.Document.GetElementById(secondBusqueda).SetAttribute("value", dt.Second.ToString("D2"));
                        webBrowser1.Document.GetElementById(endhourBusqueda).SetAttribute("value", end.Hour.ToString());
                        webBrowser1.Document.GetElementById(endminuteBusqueda).SetAttribute("value", end.Minute.ToString("D2"));
                        webBrowser1.Document.GetElementById(endsecondBusqueda).SetAttribute("value", end.Second.ToString("D2"));

                        // When no complement is chosen, or "0" is chosen, the page's complement
                        // dropdown is left as it is.
                        if (ComplementocomboBox.Text != "" && ComplementocomboBox.SelectedValue != null && ComplementocomboBox.SelectedValue.ToString() != "0")
                        {
                            webBrowser1.Document.GetElementById(complemento).SetAttribute("value", ComplementocomboBox.SelectedValue.ToString());
                        }

                        // Polling after the click: n counts every pass. The search counts as
                        // loaded at once when the no-results panel shows this exact style.
                        // Otherwise, at pass 100001 it counts as loaded only if the progress panel
                        // has this exact hidden style, and if not the loop gives up.
                        webBrowser1.Document.GetElementById(bntBusqueda).InvokeMember("Click");
                        int n = 0;
                        bool cargado = false;
                        while (true)
                        {//tratando de forzar a que espere hasta que se cargue una de esas dos cosas
                            Application.DoEvents();
                            n++;
                            HtmlElement panelOk = webBrowser1.Document.GetElementById(updPanelDesabilitado);
                            HtmlElement noResul = webBrowser1.Document.GetElementById(noResult);
                            // n counts every poll, so a page that never renders both panels
                            // still reaches the limit below.
                            if (panelOk != null && noResul != null)
                            {
                                if ((string.Equals(panelOk.Style, "display: none;") && n > 100000) || string.Equals(noResul.Style, "text-align: center; display: inline;"))
                                {
                                    cargado = true;
                                    break;
                                }
                            }
                            if (n > 100000)
                            { 
                                break; 
                            }
                        }
                        // On a failed load, every row gathered so far, across all days, is cleared
                        // and the browser goes back to the captcha image. The window then still
                        // goes through the limit check below.
                        if (!cargado)
                        {
                            dtp.Rows.Clear();
                            webBrowser1.Navigate("https://cfdiau.sat.gob.mx/nidp/jcaptcha.jpg");
                        }
                        // The limit panel means the search hit the 500-result cap. A window of 3
                        // hours is halved as 10800, 5400, 2700, 1350 and 675 seconds, then 337.
                        // Since 337 is under 600, that span is logged and dt moves 10 minutes
                        // forward from its start.
                        if (webBrowser1.Document.GetElementById("ctl00_MainContent_PnlLimiteRegistros") != null)
                        {//si encontro mas de 500 resultados
                            TimeSpan change = end - dt;
                            if (change.TotalSeconds < 600)
                            {//si el tiempo es menor a 10 min
                                try
                                {
                                    //registramos en bitacora y se omite lo que no se pudo importar
                                    CLS_Bitacora_BAL BitaBal = new CLS_Bitacora_BAL();
                                    CLS_BitacoraInfo BitaInfo = new CLS_BitacoraInfo();
                                    BitaInfo.FileName = "";
                                    BitaInfo.FechaImportacion = DateTime.Now;
                                    BitaInfo.XML = "";
                                    BitaInfo.FullFileName = "";
                                    BitaInfo.Origen = "Mas500";
                                    BitaInfo.FechaDeEvento = DateTime.Now;
                                    BitaInfo.Usuario = gUsuario.Login;
                                    BitaInfo.Evento = "Busqueda";
                                    // The two times are joined with no separator between them.
                                    BitaInfo.Message = (dt.ToString() + end.ToString());
                                    if (BitaInfo != null)
                                    {
                                        BitaBal.Save(BitaInfo);
                                    }                                  
                                }
                                catch (Exception)
                                {}
                                dt = dt.AddMinutes(10);
                                // The next window is again 3 hours long, clipped to the last
                                // second of the day.
                                end = dt.AddHours(3) > end2 ? end2 : dt.AddHours(3);
                            }
                            else
                            {//si es mayor a 10 min dividimos el tiempo en 2 y se intenta de nuevo
                                end = dt.AddSeconds(Math.Truncate(change.TotalSeconds/2));
                            }
                            // Searches the new window again without reading the capped results.
                            continue;
                        }
                        else
                        { 
                            // The next window starts one second after the current end. The results
                            // are read after dt and end move, because reading uses only the page
                            // that is already loaded.
                            dt = end.AddSeconds(1);
                            end = dt.AddHours(3) > end2 ? end2 : dt.AddHours(3);
                            this.getResultsDataTable(webBrowser1, dtp);
                        }
                    }

                    cookie = XMLSATHandler.getCookie(webBrowser1.Document.Url.ToString());                    
                    foreach (DataRow dtr in dtp.Rows)
                    {
                        try
                        {
                            // A new client is created for each row, carrying the day's cookie. A
                            // row with no link, or any failing download, falls through to the
                            // catch below and is logged.
                            WebClient wc = new WebClient();
                            wc.Headers.Add(HttpRequestHeader.Cookie, cookie);
                            using (MemoryStream pdfDatastream = new MemoryStream(wc.DownloadData(dtr["XML"].ToString())))
                            {
                                CLS_gMaestraInfo ObjMaes = new CLS_gMaestraInfo();
                                CLS_BitacoraInfo objbi = new CLS_BitacoraInfo();
                                string xmlName = dtr["UUID"].ToString() + ".xml";
                                // The downloaded stream is opened, but only this call uses the
                                // row, using the row data, configuration and company info.
                                CLS_SATBot.GetgMaestraInfoFromData(ObjMaes, dtr, gInfo, objcompInfo);
                            }
                        }
                        catch (Exception conError)
                        {
                            // Failures are logged per row, and a failure to log is ignored, so one
                            // bad row never stops the remaining downloads.
                            try
                            {
                                //registramos en bitacora lo que no se pudo descargar
                                CLS_Bitacora_BAL BitaBal = new CLS_Bitacora_BAL();
                                CLS_BitacoraInfo BitaInfo = new CLS_BitacoraInfo();
                                BitaInfo.FileName = dtr["UUID"].ToString() + ".xml";
                                BitaInfo.FechaImportacion = DateTime.Now;
                                BitaInfo.XML = "";
                                BitaInfo.FullFileName = dtr["XML"].ToString();
                                BitaInfo.Origen = "Descarga";
                                BitaInfo.FechaDeEvento = DateTime.Now;
                                BitaInfo.Usuario = gUsuario.Login;
                                BitaInfo.Evento = "Descarga";
                                BitaInfo.Message = conError.Message;
                                BitaBal.Save(BitaInfo);
                            }
                            catch (Exception)
                            { }
                        }

                    }
                }
            }
            catch (Exception conError)
            {
                // Any other exception ends every remaining window and day and is shown to the
                // user. Rows already gathered are not downloaded.
                MessageBox.Show(conError.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        public void getResultsDataTable(WebBrowser m_Browser, DataTable dt)
        {
            // Each child of the result table is read separately, and the first tr of each child is
            // skipped as a header. An exception other than ConstraintException, such as a row with
            // too few cells, goes up to the caller.
            foreach (dynamic n in m_Browser.Document.GetElementById("ctl00_MainContent_tblResult").Children)
            {
                HtmlElementCollection tbodies = n.GetElementsByTagName("tr");
                int rowscount = 0;
                foreach (HtmlElement m in tbodies)
                {
                    if (rowscount == 0)
                    {
                        rowscount++;
                        continue;
                    }
                    DataRow ndr = dt.NewRow();
                    try
                    {
                        HtmlElementCollection tds = m.GetElementsByTagName("td");
                        // The download link is the part of the image's HTML from "RecuperaCfdi" up
                        // to just before "','", joined to the portal's base address. If the first
                        // marker is missing, pFrom is -1 and Substring throws.
                        if (tds[0].GetElementsByTagName("img")["BtnDescarga"] != null)
                        {
                            int pFrom = tds[0].GetElementsByTagName("img")["BtnDescarga"].OuterHtml.IndexOf("RecuperaCfdi");
                            int pTo = tds[0].GetElementsByTagName("img")["BtnDescarga"].OuterHtml.IndexOf("','");
                            ndr[1] = "https://portalcfdi.facturaelectronica.sat.gob.mx/" + tds[0].GetElementsByTagName("img")["BtnDescarga"].OuterHtml.Substring(pFrom, pTo - pFrom);
                        }
                        // Cell i-1 fills column i. Column 0, Status, is never set here, column 1
                        // holds the link built above, and filling stops at Importado.
                        for (int i = 2; i < dt.Columns.Count; i++)
                        {
                            if (dt.Columns[i].DataType == typeof(bool))
                            {
                                break;
                            }
                            // Text containing "$" is parsed after removing "$" and ",", so
                            // "$1,234.50" becomes 1234.50 through Convert.ToDecimal under the
                            // current culture. If parsing fails, the raw text is stored instead.
                            if (tds[i - 1].InnerText != null && tds[i - 1].InnerText.Contains("$"))
                            {
                                try
                                {
                                    ndr[i] = Convert.ToDecimal(tds[i - 1].InnerText.Replace("$", "").Replace(",", ""));
                                }
                                catch
                                {
                                    ndr[i] = tds[i - 1].InnerText;
                                }

                            }
                            else
                            {
                                ndr[i] = tds[i - 1].InnerText;
                            }
                        }
                        dt.Rows.Add(ndr);
                    }
                    catch (ConstraintException)
                    { }
                }
            }
        }
        public IEnumerable<DateTime> EachDay(DateTime from, DateTime thru)
        {
            // Yields midnight of each date from the start to the end date inclusive, ignoring the
            // time of day. A start of the 5th at 14:00 and an end of the 7th at 09:00 give the
            // 5th, 6th and 7th, each at 00:00. The days are produced lazily, one per step of the
            // caller's foreach.
            for (var day = from.Date; day.Date <= thru.Date; day = day.AddDays(1))
                yield return day;
        }

    }
}
