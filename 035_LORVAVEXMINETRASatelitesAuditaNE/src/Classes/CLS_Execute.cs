/*
 * Runs one command-line style option of the AuditaNET tool. ExecuteOption splits a space-separated
 * argument string, and Login loads the global configuration when needed, checks the database
 * connection and the user pair in the first two arguments, and stores the third argument as
 * OptionKey and any later ones as ParameterList. ExecuteOption then switches on OptionKey to one
 * of the Perform methods, which open dialogs or viewers, run reports, export to Excel or fill
 * catalogs. Login must run first because the switch reads the state it leaves in OptionKey and
 * ParameterList. Most Perform methods catch their own errors and show a message box; anything that
 * escapes makes ExecuteOption return 0 instead of 1.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;

using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;

using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.Forms.VisoresSAT;

using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CatalogoSAT;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CatalogoSAT.Datasets;

using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.MINETRA.WinForms.eBOOK;
using LORVAVEX.MINETRA.WinForms.eBook.Forms;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.BusinessLayer;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.Satelites.AuditaNETWinForms.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNETWinForms.Forms.ERP;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.Classes
{
    /// <summary>
    /// One instance holds the parsed option between Login and the switch, so Login and
    /// ExecuteOption share OptionKey and ParameterList through the instance.
    /// </summary>
    public class CLS_Execute
    {

        #region Propiedades
        /// <summary>
        /// Set by Login from the third argument and compared by ExecuteOption with the case labels,
        /// which match exactly and case-sensitively.
        /// </summary>
        public string OptionKey { get; set; }
        private string ErrorMessage = string.Empty;
        /// <summary>
        /// Holds the arguments after the third, in order. It is only created when there are at
        /// least four arguments, so with exactly three it keeps the value it held before, which is
        /// null on a new instance; VERXML, VERPDF and ANDD test it for null before indexing.
        /// </summary>
        public List<String> ParameterList { get; set; }
        #endregion

        private string ExecutionPath { get; set; }

        /// <summary>
        /// Returns an empty string on success and a user-facing message otherwise, including the
        /// message of any exception, so callers treat any non-empty result as failure. Example:
        /// arguments u1 pw VERXML ABC give OptionKey "VERXML" and ParameterList ["ABC"].
        /// </summary>
        public string Login(string[] Parameters, string Path)
        {
            try
            {
                // 2018-08-30: inicializar configuración si no existe (caso de lgin asignando usuario de aplciacion)
                if (GLOBAL.CONFIG == null || string.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString))
                {
                    // Configuration is built from the Path argument only when it is missing or has
                    // no system connection string, so an already-loaded configuration is reused
                    // across calls.
                    GLOBAL.CONFIG = new CLS_Config99("Lorvavex", Path);
                    GLOBAL.CONFIG.Read();
                    // Copies the connection strings just read into the CONN_STRING_* fields, so
                    // code using either set of names sees the same values.
                    GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
                    GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
                    GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;
                    GLOBAL.CONFIG.CLAVE_SISTEMA = "AuditaNET";
                }

                #region Verificar Conexion
                // The connection is tested before any user lookup, so an unreachable database
                // yields this message instead of an exception from CLS_USUARIO.
                if (!SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
                    return string.Format("No fue posible conectarse con los datos de conexion: {0}", GLOBAL.CONFIG.ProjectName);
                #endregion

                #region Verificar Usuario Valido
                if (Parameters.Length > 1)
                {
                    // The first two arguments are checked together by ExistUsuario_; on success
                    // the user found by the first one is loaded into GLOBAL.gUsuario.
                    if (CLS_USUARIO.ExistUsuario_(Parameters[0], Parameters[1]))
                        GLOBAL.gUsuario = CLS_USUARIO.GetUsuaurioByLogin_(Parameters[0]);
                    else
                        return "El usuario especificado no existe, favor de verificar los datos.";
                }
                else
                    return "No se establecieron los datos de usuario";

                #endregion

                #region Verificar Opcion a Ejecutar
                // With only the two user arguments no option is known and the call fails here,
                // after GLOBAL.gUsuario has already been set.
                if (Parameters.Length > 2)
                {
                    OptionKey = Parameters[2];

                    if (Parameters.Length > 3)
                    {
                        ParameterList = new List<string>();
                        // Copies from index 3 on, so arguments u1 pw ANDE x give ParameterList
                        // ["x"].
                        for (int s = 3; s < Parameters.Length; s++)
                        {
                            ParameterList.Add(Parameters[s]);
                        }
                    }
                }
                else
                    return "No se ha especificado la opción a ejecutar";

                #endregion


                return string.Empty;
            }
            catch (Exception e)
            {
                // Any exception, including the one a null Parameters array raises on Length,
                // becomes its message, so the caller gets a failure string rather than an
                // exception.
                return e.Message;
            }
        }

        /// <summary>
        /// Returns 1 when the option ran to completion and 0 when login failed, the option is
        /// unknown or an exception escaped; the error text itself is neither shown nor returned
        /// here.
        /// </summary>
        public object ExecuteOption(string Id, string args, string path)
        {
            try
            {
                // Splitting on single spaces means two spaces in a row produce an empty argument
                // that shifts every later position; for example, "u1  pw" gives ["u1", "", "pw"].
                string[] argsArray = args.Split(' ');
                string mesage = string.Empty;

                this.ExecutionPath = path;

                // A non-empty message from Login is rethrown, so it lands in the catch below and
                // the call returns 0.
                if (!string.IsNullOrEmpty(mesage = this.Login(argsArray, path)))
                    throw new Exception(mesage);

                #region Procesos Especializados AuditaNET

                switch (this.OptionKey)
                {
                    case "CHK":
                        throw new Exception("Proceso no implementado. (En desarrollo...)");

                    // 2020-02-05: AN Ver Reporte XML
                    case "VERXML":
                        // Only the first extra argument is used as the UUID; a comma in it is
                        // rejected inside PerformViewXMLByUuid.
                        if (this.ParameterList != null && this.ParameterList.Count > 0)
                            this.PerformViewXMLByUuid(this.ParameterList[0].ToString());
                        break;

                    // 2020-02-05: AN Ver Reporte PDF
                    case "VERPDF":
                        if (this.ParameterList != null && this.ParameterList.Count > 0)
                            this.PerformVerPDF(this.ParameterList[0].ToString());
                        break;

                    // 2020-02-06: AN Administrar Datos Complementarios
                    case "ANDC":
                        // Opens the xERP120010 dialog modally with no arguments and disposes of it
                        // when it closes.
                        using (xERP120010 _xrp10 = new xERP120010())
                            _xrp10.ShowDialog();
                        break;

                    case "ANDD":
                        // The first extra argument is the subset code name handed to
                        // GetSubSetConfiguration.
                        if (this.ParameterList != null && this.ParameterList.Count > 0)
                            this.PerformExportToExcelSubset(this.ParameterList[0]);
                        break;


                    // 2020-09-08: AN Visor de Facturas Emitidas/Recibidas (as a Document)
                    // Parameters: yyyy
                    case "ANDE":
                        // ParameterList may be null here; the method then passes year 0 to the
                        // viewer.
                        this.PerformVisorFacturasEmitidasRecibidas(this.ParameterList);
                        break;

                    // 2020-09-08: AN Abrir un Elemento de Minetra segun el tipo
                    case "AN_OPEN_ELEMENT":
                        // ParameterList may be null; the method reports that as a wrong parameter
                        // count.
                        this.PerformOpenElementMinetra(this.ParameterList);
                        break;

                    case "ANDF":
                        // The extra arguments are passed as raw words; the method groups them into
                        // values at each "|" token.
                        this.PerformNavegateOnVisoresSAT(this.ParameterList);
                        break;

                    case "ANDG":
                        this.PerformImportCatalogPostalCode();
                        break;

                    case "ANDH":
                        this.PerformGenerateRegimenesRFCForVisores();
                        break;

                    // An unknown key throws, which gives a return value of 0 and no message.
                    default:
                        throw new Exception(string.Format("La opción especificada [{0}] no existe", this.OptionKey));
                }

                #endregion

                return 1;
            }
            catch (Exception)
            {
                // Every exception ends here, so callers learn only success or failure from the 1
                // or 0.
                return 0;
            }
        }


        #region Procesos Especializado

        /// <summary>
        /// Runs the GetComprobantesSAT report for the single receipt with the given UUID, passing
        /// its record ID as the only report parameter, and shows any error with its stack trace in
        /// a message box.
        /// </summary>
        public void PerformVerPDF(string UUID)
        {
            try
            {
                var blGuardata = new CLS_gMaestraSAT_BAL();

                var blComprobante = new CLS_gComproanteSAT_BAL();

                var gMaestraSATInfo = blGuardata.GetEntityObjectByUUID(UUID, null);

                var Report = new CLS_ReportBAL().GetReport("GetComprobantesSAT");

                if (Report == null)
                    throw new Exception("No se ha encontrado el reporte.");

                ArrayList parametersOption1 = new ArrayList();

                string parameters1 = string.Empty;

                LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_QRCodeBAL qrcode_bal = new LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_QRCodeBAL();

                // The same type value is used to insert the QR code and to delete it in the
                // finally block, so the two calls must stay in step.
                int typeQRCode = 99;

                if (string.IsNullOrEmpty(parameters1))
                {
                    parameters1 = gMaestraSATInfo.ID.ToString();
                }
                else
                {
                    parameters1 = string.Format("{0},{1}", parameters1, gMaestraSATInfo.ID);
                }

                // The QR code needs the seal from the comprobante record; when that record is
                // missing, the report runs without one being inserted.
                CLS_gComprobanteInfo comprobanteInfo = blComprobante.GetEntityObject(gMaestraSATInfo.ID);

                if (comprobanteInfo != null)
                    qrcode_bal.BuildAndInsertQRCode(typeQRCode, gMaestraSATInfo.ID, gMaestraSATInfo.Total, gMaestraSATInfo.TipoDeCambio, gMaestraSATInfo.VersionCFDI, comprobanteInfo.SelloCFD, gMaestraSATInfo.RFCEmisor, gMaestraSATInfo.RFCReceptor, gMaestraSATInfo.uuid, 2);

                
                parametersOption1.Add(parameters1);
                // The finally block deletes the QR rows for this type and ID even when the report
                // throws, and it runs whether or not a QR code was inserted.
                try
                {
                    new CLS_Report { 
                        connectionString = GLOBAL.CONFIG.SystemConnectionString 
                    }.PerformReport(Report.Id, parametersOption1, 0);
                }
                finally
                {
                    // fin PDF c/QR

                    qrcode_bal.DeleteQRCode(typeQRCode, parameters1);
                }
            }
            catch (Exception e)
            {
                // Shows the message and stack trace instead of rethrowing, so ExecuteOption still
                // returns 1 after a failed report.
                MessageBox.Show(string.Format("PerformVerPDF: {0}{1}{2}", e.Message, Environment.NewLine, e.StackTrace));
            }
        }

        /// <summary>
        /// Has no catch of its own, so the not-found and empty-XML exceptions reach ExecuteOption,
        /// which returns 0 without showing them.
        /// </summary>
        private void PerformViewXMLByUuid(string Uuid)
        {
            var GeneralBAL = new CLS_gMaestraSAT_BAL();

            // A comma means several UUIDs were selected, and only one can be shown, so the user
            // gets an information box instead.
            if (!Uuid.Contains(","))
            {
                using (xANV100010 form = new xANV100010())
                {
                    var Info = new CLS_gMaestraInfo();

                    Info = GeneralBAL.GetEntityObjectByUUID(Uuid, GLOBAL.CONFIG.SystemConnectionString);

                    if (Info == null)
                        throw new Exception("XML no encontrado. Favor de intentar la descarga de comprobantes");

                    // The XML is loaded by a second call, keyed by UUID, and stored on the record
                    // before the form receives it.
                    Info.XML = GeneralBAL.GetGenericXML(Info.uuid);

                    // Rejects null, empty and whitespace-only XML, because the trimmed text is
                    // compared with the empty string ignoring case.
                    if (string.IsNullOrEmpty(Info.XML) || string.Compare(Info.XML.Trim(), string.Empty, true) == 0)
                        throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verique el UUID seleccionado en el portal de contribuyente del SAT.");

                    // The form reads the record, XML included, from gMaestraInfo, so it is
                    // assigned before ShowDialog.
                    form.gMaestraInfo = Info;
                    form.ShowDialog();
                }
            }
            else
            {
                MessageBox.Show("Solo debe seleccionar un xml para poder visualizarlo.", "PerformViewXMLByUuid", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Merges a header source with a detail source, each a stored-procedure report filled from
        /// answers the user gives in an xEBR230013 dialog, and saves the merged table to an Excel
        /// file the user picks; any error appears in a message box.
        /// </summary>
        public void PerformExportToExcelSubset(string subsetCodeName)
        {
            try
            {
                var SubsetInfo = new CLS_SubSet().GetSubSetConfiguration(subsetCodeName);

                int source1ID = SubsetInfo.SourceId;
                // When the subset has no detail source, the second ID is 0.
                int source2ID = SubsetInfo.SourceDetail ? SubsetInfo.SourceIdDetail : 0;

                // work out relationship to merge data
                string mergeSource1EntityFieldRelationShip = SubsetInfo.RelationShipFieldEnc;
                string mergeSource2EntityFieldRelationShip = SubsetInfo.RelationShipFieldDet;

                // get Source1 data
                var blReport1 = new CLS_ReportBAL();
                var source1Report = blReport1.GetReport(source1ID);
                var source1Questions = blReport1.GetReportVariables(source1ID);
                // The using declaration disposes of this dialog, and of the second one, only when
                // the method ends, after their answers have been read.
                using var source1QuestionsParameters = new xEBR230013 { ReportQuestions = source1Questions };
                source1QuestionsParameters.ShowDialog();
                var source1ReportTable = blReport1.GetReportTableFromStoredProcedure(source1Report, source1QuestionsParameters.GetAnswers());

                // get Source2 data
                var blReport2 = new CLS_ReportBAL();
                var source2Report = blReport2.GetReport(source2ID);
                var source2Questions = blReport2.GetReportVariables(source2ID);
                using var source2QuestionsParameters = new xEBR230013 { ReportQuestions = source2Questions };
                source2QuestionsParameters.ShowDialog();
                var source2ReportTable = blReport2.GetReportTableFromStoredProcedure(source2Report, source2QuestionsParameters.GetAnswers());

                // get Excel file name to save data
                string excelSaveFileName = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.AskForExcelFileNameToSave();

                // merge data and fill excel report
                var mergedTable = new CLS_SubsetDefault_BAL().GetMergedTable(source1ReportTable, mergeSource1EntityFieldRelationShip, source2ReportTable, mergeSource2EntityFieldRelationShip);
                // The merged table is written with the EVRERA CLS_Excel, while the file name came
                // from the WinForms Common CLS_Excel; both are fully qualified because each
                // imported namespace has a class of that name.
                LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.Save2ExcelFile(mergedTable, excelSaveFileName);
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// A missing list, or a first argument that is not an integer, leaves year at 0 because
        /// TryParse writes 0 on failure; the viewer receives that value as EjercicioMinYear.
        /// </summary>
        public void PerformVisorFacturasEmitidasRecibidas(List<string> _params)
        {
            int year = 0;

            if (_params != null && _params.Count > 0)
                int.TryParse(_params[0], out year);

            using (xANC130010 viewer = new xANC130010() { EjercicioMinYear = year })
                viewer.ShowDialog();
        }

        /// <summary>
        /// Expects an element ID, an element type name, and then question answers written as words
        /// separated by "|" tokens; it runs a report or a dashboard with those answers in order,
        /// and any error appears in a message box.
        /// </summary>
        public void PerformOpenElementMinetra(List<string> _params)
        {
            try
            {
                if (_params == null || _params.Count < 2)
                    throw new Exception("Cantidad incorrecta de parametros, se espera IdElemento TipoElemento ValorPregunta1 | ValorPregunta2 | ValorPreguntaN |");

                int elementID;
                if (!int.TryParse(_params[0].ToString(), out elementID))
                    throw new Exception("Elemento ID no es númerico '" + _params[0] + "'");

                // IsDefined with a string checks for an exact, case-sensitive member name, so a
                // numeric text such as "0" is rejected here even though Enum.Parse would accept
                // it.
                if (!Enum.IsDefined(typeof(CLS_OptionTypeInfo.eMinetraElement), _params[1].ToString()))
                    throw new Exception("Tipo de Elemento Minetra es invalido '" + _params[1] + "'");

                object eMinetraElement = Enum.Parse(typeof(CLS_OptionTypeInfo.eMinetraElement), _params[1]);

                // Skips the ID and the type so that only the answer words remain.
                List<string> questionParams = _params.Where((value, index) => index >= 2).ToList();

                ArrayList questionResponses = new ArrayList();

                string response = null;

                for (int i = 0; i < questionParams.Count; i++)
                {
                    if (questionParams[i] == "|")
                    {
                        questionResponses.Add((response ?? string.Empty).Trim());
                        response = null;
                    }
                    else
                    {
                        response += questionParams[i] + " ";
                    }
                }

                if (eMinetraElement is CLS_OptionTypeInfo.eMinetraElement)
                {

                    // Only Reporte and DASHBOARD are handled; any other defined member reaches the
                    // default and its message appears in the box.
                    switch ((CLS_OptionTypeInfo.eMinetraElement)eMinetraElement)
                    {
                        case CLS_OptionTypeInfo.eMinetraElement.Reporte:
                            new CLS_Report { 
                                connectionString = GLOBAL.CONFIG.SystemConnectionString 
                            }.PerformReport(elementID, questionResponses, 0);
                            break;
                        case CLS_OptionTypeInfo.eMinetraElement.DASHBOARD:
                            new CLS_DashboardReal { 
                                connectionString = GLOBAL.CONFIG.SystemConnectionString 
                            }.PerformDashboard(elementID, questionResponses);
                            break;
                        default: throw new Exception("Tipo de Elemento de Minetra No Disponible");
                    }
                }

            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// Groups the raw words into values at each "|" token, as PerformOpenElementMinetra does,
        /// then reads them by position: 0 is the viewer type, 1 the ejercicio, 2 the invoice
        /// direction, 3 the CFDI type and 4 the regimen. It replaces placeholders, checks the
        /// values against their enums and opens the xANC140010 viewer with them.
        /// </summary>
        public void PerformNavegateOnVisoresSAT(List<string> _params)
        {
            try
            {
                List<string> args = _params;
                // The list is rebuilt, so from here _params holds the grouped values rather than
                // the raw words; with no "|" token it stays empty, and _params[0] below throws
                // into the catch.
                _params = new List<string>();
                string response = null;

                for (int i = 0; i < args.Count; i++)
                {
                    if (args[i] == "|")
                    {
                        _params.Add((response ?? string.Empty).Trim());
                        response = null;
                    }
                    else
                    {
                        response += args[i] + " ";
                    }
                }

                // The viewer type must be an exact enum member name, so the TryParse that follows
                // succeeds once this check passes.
                if (!Enum.IsDefined(typeof(CLS_VisoresSATDataInfo.TipoVisorEnum), _params[0]))
                    throw new Exception("Tipo Visor (" + _params[0] + ") no existe!");

                CLS_VisoresSATDataInfo.TipoVisorEnum _TipoVisorEnum;
                Enum.TryParse<CLS_VisoresSATDataInfo.TipoVisorEnum>(_params[0], out _TipoVisorEnum);

                #region Placeholders

                // Each placeholder is replaced wherever it appears, but only at its first
                // occurrence, and before the enum checks, so the substituted values are the ones
                // validated. For example, _00Comprobantes | &EJERCICIO | &FACTURA_DIRECCION | puts
                // the current year at position 1 and "Emitidas" at position 2.
                if (_params.Contains("&EJERCICIO"))
                {
                    _params[_params.IndexOf("&EJERCICIO")] = DateTime.Now.Year.ToString();
                }

                if (_params.Contains("&FACTURA_DIRECCION"))
                {
                    _params[_params.IndexOf("&FACTURA_DIRECCION")] = "Emitidas";
                }

                if (_params.Contains("&CFDI_TIPO"))
                {
                    _params[_params.IndexOf("&CFDI_TIPO")] = "Ingreso";
                }

                if (_params.Contains("&REGIMEN"))
                {
                    _params[_params.IndexOf("&REGIMEN")] = "Todos";
                }
                #endregion

                // With three or more items, index 2 is checked, and index 3 only when a fourth
                // item exists.
                if (_params.Count() >= 3)
                {
                    if (!Enum.IsDefined(typeof(CLS_VisoresSATDataInfo.FacturaDireccionEnum), _params[2]))
                        throw new Exception("Factura Direccion (" + _params[2] + ") no existe!");

                    if (_params.Count() >= 4 && !Enum.IsDefined(typeof(CLS_VisoresSATDataInfo.CFDITipoEnum), _params[3]))
                        throw new Exception("Tipo CFDI (" + _params[3] + ") no existe!");
                }

                using xANC140010 visoresForm = new xANC140010();
                visoresForm.TipoVisor = _TipoVisorEnum;

                // default ejercicio current year
                int ejercicio = DateTime.Now.Year;

                // overwrite ejercicio when defined by parameter
                if (_params.Count() >= 2 && !int.TryParse(_params[1], out ejercicio))
                    ejercicio = DateTime.Now.Year;

                // The ejercicio is the current year when item 1 is missing or is not an integer; a
                // failed TryParse writes 0, which is why the value is reset just above.
                visoresForm.Ejercicio = ejercicio;

                // Direction, CFDI type and regimen are set only for the _00Comprobantes type with
                // at least five values; the regimen is passed as plain text without an enum check.
                if (_TipoVisorEnum == CLS_VisoresSATDataInfo.TipoVisorEnum._00Comprobantes && _params.Count() >= 5)
                {
                    CLS_VisoresSATDataInfo.FacturaDireccionEnum _FacturaDireccionEnum;
                    Enum.TryParse<CLS_VisoresSATDataInfo.FacturaDireccionEnum>(_params[2], out _FacturaDireccionEnum);
                    visoresForm.FacturaDireccion = _FacturaDireccionEnum;

                    CLS_VisoresSATDataInfo.CFDITipoEnum _CFDITipoEnum;
                    Enum.TryParse<CLS_VisoresSATDataInfo.CFDITipoEnum>(_params[3], out _CFDITipoEnum);
                    visoresForm.CFDITipo = _CFDITipoEnum;

                    visoresForm.Regimen = _params[4];
                }

                visoresForm.ShowDialog();
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, "Error!");
            }
        }

        /// <summary>
        /// After the user confirms, fills four catalogs in order: postal codes, municipios,
        /// localidades and estados, each by unzipping its source and bulk-loading it. A false
        /// result is recorded and the next catalog still runs, while an exception stops the rest
        /// and shows only the error.
        /// </summary>
        public void PerformImportCatalogPostalCode()
        {
            try
            {

                if (MessageBox.Show("Este proceso llena los books de Codigos Postales, Estados, Localidades & Municipios. Esto puede tardar un par de minutos...", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.No)
                    return;

                string Resultado = string.Empty;

                CLS_CodigoPostalBAL _cls_cp_bal = new CLS_CodigoPostalBAL();
                _cls_cp_bal.UnzipCatalogo();

                // The result of FillBookWithBulk only chooses between the (OK) line and the (ERR)
                // line, so the summary shows one line per catalog.
                if (_cls_cp_bal.FillBookWithBulk())
                    Resultado = "(OK) Codigos Postales ha sido importado";
                else
                    Resultado = "(ERR) Codigos Postales NO fue importado";

                Resultado += Environment.NewLine;

                CLS_MunicipioBAL _cls_mun_bal = new CLS_MunicipioBAL();
                _cls_mun_bal.UnzipCatalogo();

                if (_cls_mun_bal.FillBookWithBulk())
                    Resultado += "(OK) Municipios ha sido importado";
                else
                    Resultado += "(ERR) Municipios NO fue importado";

                Resultado += Environment.NewLine;

                CLS_LocalidadBAL _cls_loc_bal = new CLS_LocalidadBAL();
                _cls_loc_bal.UnzipCatalogo();

                if (_cls_loc_bal.FillBookWithBulk())
                    Resultado += "(OK) Localidades ha sido importado";
                else
                    Resultado += "(ERR) Localidades NO fue importado";

                Resultado += Environment.NewLine;

                CLS_EstadoBAL _cls_est_bal = new CLS_EstadoBAL();
                _cls_est_bal.UnzipCatalogo();

                if (_cls_est_bal.FillBookWithBulk())
                    Resultado += "(OK) Estados ha sido importado";
                else
                    Resultado += "(ERR) Estados NO fue importado";

                MessageBox.Show(Resultado, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (Exception e)
            {
                MessageBox.Show("PerformImportCatalogPostalCode: " + e.Message, "Error!");
            }
        }

        /// <summary>
        /// After the user confirms, runs the usp_RPT_RPT_VISORES_SAT_GENERATE_RFC_REGIMENES
        /// procedure on the system connection with three NULL arguments, then reports completion.
        /// </summary>
        public void PerformGenerateRegimenesRFCForVisores()
        {
            try
            {

                if (MessageBox.Show("Genera el catálogo histórico con los CFDI's descargados de Regimenes y RFC's, el proceso puede demorar unos minutos...", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.No)
                    return;

                // The work runs on a pool thread, but Wait blocks the calling thread until it
                // ends, so the completion box appears only after the procedure finishes. A failure
                // arrives wrapped in an AggregateException, and the catch shows the message of
                // that outer exception.
                System.Threading.Tasks.Task.Run(() =>
                {
                    SqlHelper.ExecuteNonQuery("EXEC usp_RPT_RPT_VISORES_SAT_GENERATE_RFC_REGIMENES NULL, NULL, NULL", GLOBAL.CONFIG.SystemConnectionString);
                }).Wait();

                MessageBox.Show("Proceso finalizado...", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (Exception e)
            {
                MessageBox.Show("PerformGenerateRegimenesRFCForVisores: " + e.Message, "Error!");
            }
        }

        #endregion
    }

}
