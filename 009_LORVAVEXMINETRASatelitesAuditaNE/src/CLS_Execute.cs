/*
 * Runs one command-line style request against the audit system. ExecuteOption splits an argument
 * string on spaces and calls Login, which does four things in order: it loads the shared global
 * configuration when needed, checks the database, loads the user from the first two tokens, and
 * stores the option key and the remaining tokens on the instance. A switch on that key then opens
 * a form, a report, the XML viewer or an Excel export, all of which read ParameterList, so Login
 * must run first. ExecuteOption returns only 1 or 0, and PerformVerPDF, PerformExportToExcelSubset
 * and PerformOpenElementMinetra show their own errors in message boxes.
 */
using System;
using System.Collections.Generic;
using System.Linq;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.Classes
{
    /// <summary>
    /// Holds the state Login fills for one request; on a new instance OptionKey and ParameterList
    /// start as null.
    /// </summary>
    public class CLS_Execute
    {
        #region Propiedades

        /// <summary>
        /// Third token of the argument string; it selects the branch in ExecuteOption.
        /// </summary>
        public String OptionKey { get; set; }

        /// <summary>
        /// Tokens from the fourth onward, in order. The list is created only when there are more
        /// than three tokens and is otherwise left as it was, null on a new instance.
        /// </summary>
        public List<string> ParameterList { get; set; }

        string ErrorMessage = string.Empty;
        private String ExecutionPath { get; set;}
        #endregion

        #region Metodos Publicos

        /// <summary>
        /// Returns an empty string on success and a message otherwise; every exception is caught
        /// and its message returned, so callers only test for an empty result. Token layout: [0]
        /// and [1] go to ExistUsuario_, [0] also loads the user, [2] is the option key and [3..]
        /// are its parameters. Example: {"ana","x","VERPDF","A1"} sets OptionKey to VERPDF and
        /// ParameterList to [A1].
        /// </summary>
        public String Login(String[] Parameters, String Path)
        {
            try
            {
                //Cargar el archivo de configuracion (*.config)
                if (LORVAVEX.EVRERA.GLOBAL.CONFIG == null || String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
                {
                    // The configuration is built and read only when none is loaded or its system
                    // connection string is empty; otherwise the existing global object is reused
                    // and Path is ignored.
                    LORVAVEX.EVRERA.GLOBAL.CONFIG = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Lorvavex", Path);

                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Read();
                    // The CONN_STRING_* values are copied from the connection strings Read just
                    // loaded, so these assignments must follow Read.
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_SIST = LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS = LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CLAVE_SISTEMA = "AuditaNET";
                }

                //Comprar que si es posible conectarse a la base de datos
                if (!PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
                {
                    // The message shows the configured project name, not the connection string
                    // itself.
                    return String.Format("No fue posible conectarse con los datos de conexion: {0}",LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName);
                }

                // Fewer than two tokens ends the login before any option is read.
                if (Parameters.Length > 1)
                {
                    if (PROCNASA.Classes.CLS_USUARIO.ExistUsuario_(Parameters[0], Parameters[1]))
                    {
                        // The user is stored globally, so it stays set even if the option checks
                        // below fail.
                        LORVAVEX.EVRERA.GLOBAL.gUsuario =  LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(Parameters[0]);
                    }
                    else
                        return "El usuario especificado no existe, favor de verificar los datos.";
                }
                else
                {
                    return "No se establecieron los datos de usuario";
                }

                if (Parameters.Length > 2)
                {
                    this.OptionKey = Parameters[2];

                    if (Parameters.Length > 3)
                    {
                        this.ParameterList = new List<string>();
                        // Copies tokens 3 to the end; five tokens give a list of two.
                        for (int i = 3 ; i < Parameters.Length ; i++)
                            ParameterList.Add(Parameters[i]);
                   }
                }
                else
                {
                    return "No se ha especificado la opción a ejecutar";
                }

                return String.Empty;

            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        /// <summary>
        /// Returns a boxed 1 when the selected option finishes and 0 when anything throws,
        /// including the login message rethrown below, whose text is then dropped.
        /// </summary>
        public Object ExecuteOption(string Id, String args, String path)
        {
            try
            {
                // Splitting on single spaces means two spaces in a row give an empty token that
                // shifts every later position, and no value can contain a space.
                String[] Parameters = args.Split(new Char[] { ' ' });
                String Result = string.Empty;
                ExecutionPath = path;
                String login = Login( Parameters, path);
                // A non-empty login result is turned into an exception only so the catch below
                // returns 0.
                if (!String.IsNullOrEmpty(login))
                    throw new Exception(login);

                switch (this.OptionKey)
                {
                    case "CHK":
                        // CHK always throws, so it always ends in 0.
                        throw new System.NotImplementedException("Proceso no implementado. (En desarrollo...)");
                    case "VERXML":

                        // With no parameter, VERXML does nothing and still returns 1.
                        if (ParameterList != null)
                        {
                            if (ParameterList.Count > 0)
                            {
                                PerformViewXMLByUuid(ParameterList[0].ToString());
                            }
                        }

                        break;
                    case "VERPDF":

                        if (ParameterList != null && ParameterList.Count > 0)
                        {
                            PerformVerPDF(ParameterList[0].ToString());
                        }

                        break;
                    case "ANDC": //Procesos de conciliación
                        using (LORVAVEX.MINETRA.Satelites.AuditaNETWinForms.Forms.ERP.xERP120010 FormERP120010 = new Satelites.AuditaNETWinForms.Forms.ERP.xERP120010())
                            FormERP120010.ShowDialog();
                        break;
                    case "ANDD":
                        if (ParameterList != null && ParameterList.Count > 0)
                        {
                            PerformExportToExcelSubset(ParameterList[0]);
                        }
                        break;
                    case "ANDE":
                        // ParameterList may be null here; the method treats null as a value of 0.
                        PerformVisorFacturasEmitidasRecibidas(ParameterList);
                        break;
                    case "AN_OPEN_ELEMENT":
                        // A null or short list is rejected inside with a message box, and this
                        // call still returns 1.
                        PerformOpenElementMinetra(ParameterList);
                        break;
                    default:
                        throw new Exception(String.Format("La opción especificada [{0}] no existe",this.OptionKey));
                }

                return 1;
            }
            catch (Exception)
            {
                return 0;
            }
        }

        #endregion

        #region Metodos Privados

        /// <summary>
        /// Prints report GetComprobantesSAT for one UUID. It finds the master record and inserts a
        /// temporary QR row for the record ID, but only when the matching comprobante exists. It
        /// then runs the report with that ID as its only parameter and deletes the QR row
        /// afterwards. Every exception is shown with its stack trace instead of being rethrown.
        /// </summary>
        public void PerformVerPDF(String UUID)
        {
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo reportInfo;

                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL gmestraCfdiBAL = new Core.BusinessLayer.CLS_gMaestraSAT_BAL();
                LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_gMaestraInfo gmestraCfdiInfo;
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gComproanteSAT_BAL gComprobanteSAT = new Satelites.AuditaNET.Core.BusinessLayer.CLS_gComproanteSAT_BAL();

                // If this returns null, the first use of gmestraCfdiInfo.ID below throws and the
                // catch at the end reports it.
                gmestraCfdiInfo = gmestraCfdiBAL.GetEntityObjectByUUID(UUID, null);


                //Report 
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL ReportBAL = new CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();
                reportInfo = ReportBAL.GetReport("GetComprobantesSAT");

                if (reportInfo == null) throw new Exception("No se ha encontrado el reporte.");


                //Convertir de Objeto a cadena de caracteres.
                System.Collections.ArrayList _params = new System.Collections.ArrayList();
                string comprobanteIds = string.Empty;


                // The same codeqr value is used to insert and to delete the QR row, so both calls
                // stay keyed alike.
                int codeqr = 99;

                LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_QRCodeBAL qrBAL = new Satelites.Guardata.Core.BusinessLayer.CLS_QRCodeBAL();
                Satelites.Guardata.Core.EntityObjects.CLS_gComprobanteInfo gcomp;

                // comprobanteIds is still empty here, so it becomes this record's ID alone, for
                // example "125"; the comma branch would build "125,126".
                if (String.IsNullOrEmpty(comprobanteIds)) comprobanteIds = gmestraCfdiInfo.ID.ToString();
                else comprobanteIds = string.Format("{0},{1}", comprobanteIds, gmestraCfdiInfo.ID);


                // The BAL is cast to its Guardata base type to reach GetEntityObject by ID; the
                // comprobante found supplies SelloCFD for the QR code.
                gcomp = ((Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL)gComprobanteSAT).GetEntityObject(gmestraCfdiInfo.ID);

                if (gcomp != null)
                    qrBAL.BuildAndInsertQRCode(codeqr, gmestraCfdiInfo.ID, gmestraCfdiInfo.Total,
                        gmestraCfdiInfo.TipoDeCambio, gmestraCfdiInfo.VersionCFDI, gcomp.SelloCFD,
                        gmestraCfdiInfo.RFCEmisor, gmestraCfdiInfo.RFCReceptor, gmestraCfdiInfo.uuid, 2);

                // The report receives a single parameter, the ID string, in an ArrayList.
                _params.Add(comprobanteIds);

                LORVAVEX.MINETRA.WinForms.eBook.CLS_Report reportHandler = new LORVAVEX.MINETRA.WinForms.eBook.CLS_Report();
                reportHandler.connectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
                try
                {
                    reportHandler.PerformReport(reportInfo.Id, _params, 0);
                }
                finally
                {
                    // The QR row is removed once PerformReport finishes, whether or not it throws.
                    qrBAL.DeleteQRCode(codeqr, comprobanteIds);
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(String.Format("PerformVerPDF: {0}{1}{2}",ex.Message, Environment.NewLine, ex.StackTrace));
            }
        }

        /// <summary>
        /// Opens the XML viewer for one UUID. The not-found messages thrown here are not caught in
        /// this method, so they never reach the user and ExecuteOption returns 0.
        /// </summary>
        private void PerformViewXMLByUuid(String Uuid)
        {
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL GmaestraBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
            // A comma means more than one UUID; that case only shows an information box and
            // returns normally.
            if (!Uuid.Contains(","))
            {
                using (LORVAVEX.MINETRA.Satelites.AuditaNETWinForms.Forms.xANV100010 frmView = new LORVAVEX.MINETRA.Satelites.AuditaNETWinForms.Forms.xANV100010())
                {
                    LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_gMaestraInfo gmaestraInfo = new Guardata.Core.EntityObjects.CLS_gMaestraInfo();
                    gmaestraInfo = GmaestraBAL.GetEntityObjectByUUID(Uuid, PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
                    if (gmaestraInfo == null) throw new System.Exception("XML no encontrado. Favor de intentar la descarga de comprobantes");
                    // The XML is fetched separately by the record's uuid and written onto the
                    // record before the form reads it through gMaestraInfo.
                    gmaestraInfo.XML = ((Guardata.Core.BusinessLayer.CLS_gMaestraBAL)GmaestraBAL).GetGenericXML(gmaestraInfo.uuid);
                    // The trimmed comparison also rejects XML that is only whitespace.
                    if (String.IsNullOrEmpty(gmaestraInfo.XML) || String.Compare(gmaestraInfo.XML.Trim(), String.Empty, true) == 0)
                        throw new System.Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verique el UUID seleccionado en el portal de contribuyente del SAT.");


                    frmView.gMaestraInfo = gmaestraInfo;
                    frmView.ShowDialog();

                }
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("Solo debe seleccionar un xml para poder visualizarlo.", "PerformViewXMLByUuid", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Exports a header and detail pair to Excel. The subset configuration names a header
        /// report and, when SourceDetail is true, a detail report. For each report, its questions
        /// are asked in a dialog and its stored procedure is run with the answers. The two tables
        /// are then merged on the configured relationship fields and saved to a file the user
        /// picks.
        /// </summary>
        public void PerformExportToExcelSubset(string subsetCodeName)
        {
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet BALsubset = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet();
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo subsetConfig = BALsubset.GetSubSetConfiguration(subsetCodeName);
                int reportEncId = subsetConfig.SourceId;
                // When SourceDetail is false the detail ID is 0, and the detail step below still
                // runs with that ID.
                int reportDetId = subsetConfig.SourceDetail == true ? subsetConfig.SourceIdDetail : 0;
                string encEncabezado = subsetConfig.RelationShipFieldEnc;
                string encDetalle = subsetConfig.RelationShipFieldDet;

                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBALEnc = new CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo reportInfoEnc = reportBALEnc.GetReport(reportEncId);
                List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> reportQuestionsEnc = reportBALEnc.GetReportVariables(reportEncId);

                System.Data.DataTable ds;
                using (LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBR230013 frmquestionEnc = new LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBR230013())
                {
                    frmquestionEnc.ReportQuestions = reportQuestionsEnc;
                    // The dialog result is not checked; GetAnswers is read after the dialog
                    // closes, however it was closed.
                    frmquestionEnc.ShowDialog();

                    ds = reportBALEnc.GetReportTableFromStoredProcedure(reportInfoEnc, frmquestionEnc.GetAnswers());
                }


                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBALDet = new CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo reportInfoDet = reportBALDet.GetReport(reportDetId);
                List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> reportQuestionsDet = reportBALDet.GetReportVariables(reportDetId);

                System.Data.DataTable detail;
                using (LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBR230013 frmquestionDet = new LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBR230013())
                {
                    frmquestionDet.ReportQuestions = reportQuestionsDet;
                    frmquestionDet.ShowDialog();

                    detail = reportBALDet.GetReportTableFromStoredProcedure(reportInfoDet, frmquestionDet.GetAnswers());
                }

                // The file name is asked for only after both queries have run.
                string fileName = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.AskForExcelFileNameToSave();

                LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.Save2ExcelFile(new Core.BusinessLayer.CLS_SubsetDefault_BAL().GetMergedTable(ds, encEncabezado, detail, encDetalle), fileName);
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message, "Error!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        public void PerformVisorFacturasEmitidasRecibidas(List<string> _params)
        {
            // The first parameter becomes EjercicioMinYear; a null list, an empty list or a
            // non-numeric value leaves 0, since TryParse writes 0 on failure.
            int ejercicio = 0; 
            if (_params != null && _params.Count > 0)
                int.TryParse(_params[0], out ejercicio);

            using (LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.Forms.VisoresSAT.xANC130010 FormANC130010 = new Satelites.AuditaNET.WinForms.Forms.VisoresSAT.xANC130010())
            {
                FormANC130010.EjercicioMinYear = ejercicio;
                FormANC130010.ShowDialog();
            }
        }

        /// <summary>
        /// Expects the tokens element ID, element type name, then answer values, each answer closed
        /// by a lone "|" token.
        /// </summary>
        public void PerformOpenElementMinetra(List<string> _params)
        {
            try
            {
                if (_params == null || _params.Count < 2)
                    throw new Exception("Cantidad incorrecta de parametros, se espera IdElemento TipoElemento ValorPregunta1 | ValorPregunta2 | ValorPreguntaN |");

                int IdElemento;
                if(!int.TryParse(_params[0].ToString(), out IdElemento))
                    throw new Exception("Elemento ID no es númerico '" + _params[0] + "'");

                // Enum.IsDefined with a string matches member names exactly, so the type name is
                // case-sensitive and a numeric value is refused.
                if (!Enum.IsDefined(typeof(CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement), _params[1].ToString()))
                    throw new Exception("Tipo de Elemento Minetra es invalido '" + _params[1] + "'");

                object eume = Enum.Parse(typeof(CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement), _params[1]);
                // Keeps the tokens from index 2 on, the answer words and bars.
                List<string> valores = _params.Where((value, index) => index >= 2).ToList();
                System.Collections.ArrayList prmq = new System.Collections.ArrayList();
                string prm = null;
                // Example: the tokens 2024 | Enero Ventas | give prmq ["2024", "Enero Ventas"],
                // because words between bars are joined with spaces and trimmed. Words after the
                // last "|" are never added.
                for (int cont = 0; cont < valores.Count; cont++)
                {
                    if (valores[cont] == "|")
                    {
                        // A "|" with no tokens before it leaves prm null here, and it is added
                        // as an empty value.
                        prmq.Add((prm ?? string.Empty).Trim());
                        prm = null;
                    }
                    else
                    {
                        prm = prm + valores[cont] + " ";
                    }
                }

                // Both branches pass prmq as the answers and use the global configuration's system
                // connection string.
                switch (eume)
                {
                    case CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.edr:
                        LORVAVEX.MINETRA.WinForms.eBOOK.CLS_DashboardReal opc9 = new LORVAVEX.MINETRA.WinForms.eBOOK.CLS_DashboardReal();
                        opc9.connectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                        opc9.PerformDashboard(IdElemento, prmq);
                        break;
                    case CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.ereport:
                        LORVAVEX.MINETRA.WinForms.eBook.CLS_Report opc3 = new LORVAVEX.MINETRA.WinForms.eBook.CLS_Report();
                        opc3.connectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                        opc3.PerformReport(IdElemento, prmq, 0);
                        break;
                    default:
                        throw new Exception("Tipo de Elemento de Minetra No Disponible");
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message, "Error!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }

        }
        #endregion
    }
}
