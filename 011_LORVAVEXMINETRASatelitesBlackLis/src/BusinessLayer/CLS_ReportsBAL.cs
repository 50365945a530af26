/*
 * Registers report definitions in the shared report catalogue and returns their ids, and finds the
 * .rpt file path of a named report. Each getOrCreate method follows one pattern: look the report
 * up by a fixed name through CLS_ReportBAL.GetReport, build a new CLS_ReportInfo when no entry
 * with a positive Id comes back, overwrite its name, description, record type and SQL, build an
 * ordered list of filter questions, save only when ActualizarPorChk is set, and prefer the stored
 * Id over Save's return value. The acuse methods also store an embedded .rpt resource as an
 * attachment keyed by that id. The AuditaNET and Guardata invoice and payment methods run only
 * when GetSatellite finds their satellite.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Xml.XPath;

using System.Web.Services;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;

using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer
{
    /// <summary>
    /// Instances hold only a connection string, and every factory method builds its own business
    /// and data-access objects, so calls share no state and can run in any order.
    /// </summary>
    public class CLS_ReportsBAL
    {
        #region Attributes

        /// <summary>
        /// GetOrCreateReporteFacturasAuditaNET and GetOrCreateReportePagosAuditaNET use these as
        /// their GetReport keys, and they are also saved as the report Name. If a value changes,
        /// the lookup no longer finds the entry stored under the old string, and a new
        /// CLS_ReportInfo is built under the new one.
        /// </summary>
        public const string ReportNameFact_AuditaNET = "GetFacturasLN_AuditaNET";
        public const string ReportNamePag_AuditaNET = "GetPagosLN_AuditaNET";

        /// <summary>
        /// Lookup and save keys for the Guardata invoice and payment reports. They follow the same
        /// naming pattern as the AuditaNET pair, with only the suffix changed.
        /// </summary>
        public const string ReportNameFact_Guardata = "GetFacturasLN_Guardata";
        public const string ReportNamePag_Guardata = "GetPagosLN_Guardata";

        /// <summary>
        /// Keys of the two detail-payment reports. Their methods reuse the payment SQL of the
        /// matching module, so these names are what tell the stored entries apart from the GetPagos
        /// ones.
        /// </summary>
        public const string ReportNameDetPag_Guardata = "GetPagosDETLN_Guardata";
        public const string ReportNameDetPag_AuditaNET = "GetPagosDETLN_AuditaNET";


        /// <summary>
        /// Backing field of ConnectionString. The constructor fills it, and only the property
        /// setter can replace it later.
        /// </summary>
        string _connstr; //Connection to Eserver Database
        #endregion

        #region Constructors

        /// <summary>
        /// Copies the globally configured system connection string at construction, so an instance
        /// keeps the value that was current when it was created, even if the global setting changes
        /// later.
        /// </summary>
        public CLS_ReportsBAL()
        {
            ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;

        }

        #endregion

        #region Properties

        /// <summary>
        /// Connection to the database.
        /// </summary>
        public string ConnectionString
        {
            get { return _connstr; }
            set { _connstr = value; }
        }

        #endregion

        #region Methods


        #region MEO-005 Reportes


        #region Busqueda Individual

        /// <summary>
        /// Ensures the individual RFC verification report for Articulo 69 is in the catalogue and
        /// returns its id. The SQL comes from CLS_Articulo69DAL.GetListaRFCIndividual69, and two
        /// text-type filter questions are attached. The result is 0 when no stored entry exists and
        /// no save takes place, or when Save itself returns 0.
        /// </summary>
        public int getOrCreateReportVerificationResultIndivisual69()
        {
            CLS_ReportInfo oReportInfo = null;
            CLS_ReportQuestionInfo oQuestion, oQuestion2;
            int IdToReturn = 0;
            List<CLS_ReportQuestionInfo> oQuestionList;


            CLS_Articulo69DAL oArticulo69DAL = new CLS_Articulo69DAL();
            CLS_ReportBAL oReportBAL;
            string reportName;

            oReportBAL = new CLS_ReportBAL();
            reportName = "VerificacionDeRFCIndividual";
            // The lookup is by exact name. A null result and a result with Id <= 0 are both
            // treated as absent and replaced by a blank CLS_ReportInfo, so the assignments that
            // follow never hit a null reference.
            oReportInfo = oReportBAL.GetReport(reportName);
            if ((oReportInfo == null) || (oReportInfo.Id <= 0))
                oReportInfo = new CLS_ReportInfo();

            // Name, description, type and SQL are written over whatever was loaded. A save
            // therefore always stores the definition given here, even if the stored copy was
            // changed elsewhere.
            oReportInfo.Name = reportName;
            oReportInfo.Description = "Reporte filtrado de resultados de busqueda individual de la verificación";
            oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records;
            // The SQL text is taken from the DAL when the method runs, so a change to
            // GetListaRFCIndividual69 reaches the catalogue the next time this method saves.
            oReportInfo.SQLStatement = oArticulo69DAL.GetListaRFCIndividual69();

            // The question list is rebuilt on every call and handed whole to Save, together with
            // the report, when a save happens.
            oQuestionList = new List<CLS_ReportQuestionInfo>();
            oQuestion = new CLS_ReportQuestionInfo();
            oQuestion2 = new CLS_ReportQuestionInfo();

            // FilterName ends with an opening double quote, and FilterPrompt starts with the
            // matching closing quote. The two fragments only form a balanced expression when they
            // are joined with a quoted report name between them. Keep both halves in step when
            // editing either one.
            oQuestion.FilterName = "{Reporte.ReportID} IN {Replist.ReportID}OR not isnull({FilterReplist.ReportID}) AND {Reporte.ReportName}=\"";
            oQuestion.FilterPrompt = "\" AND {Reporte.usuario} IN {Replist.userList}";
            oQuestion.FieldType = "String";
            // CompareOperator is left empty because the comparison operators are already written
            // inside the FilterName and FilterPrompt fragments.
            oQuestion.CompareOperator = "";
            oQuestionList.Add(oQuestion);

            // The second question follows the same open-and-close quote split, this time around a
            // bracketed IN list. It adds a {Reporte.LogoLocation}=0 condition after the list
            // closes.
            oQuestion2.FilterName = "{Reporte.ReportName} IN [\"";
            oQuestion2.FilterPrompt = "\"] AND {Reporte.LogoLocation}=0";
            oQuestion2.FieldType = "String";
            oQuestion2.CompareOperator = "";
            oQuestionList.Add(oQuestion2);

            // Save runs only when the flag on the loaded or new object is true; otherwise the
            // catalogue is left untouched. Example: an existing entry with Id 42 and the flag
            // false returns 42 without writing anything.
            if (oReportInfo.ActualizarPorChk)
                IdToReturn = oReportBAL.Save(oReportInfo, oQuestionList);

            // A positive Id on the object overrides Save's return value. Example: an existing
            // entry with Id 42 returns 42 whatever Save returned. A new entry whose Id stays 0
            // returns Save's result, for example 57.
            if (oReportInfo.Id > 0)
                IdToReturn = oReportInfo.Id;

            return IdToReturn;
        }


        /// <summary>
        /// General-search counterpart of the Articulo 69 individual report. Only the name, the
        /// description and the DAL method that supplies the SQL (GetListaRFCGeneral69) differ; the
        /// filter questions are identical.
        /// </summary>
        public int getOrCreateReportVerificationResultGeneral69()
        {
            CLS_ReportInfo oReportInfo = null;
            CLS_ReportQuestionInfo oQuestion, oQuestion2;
            int IdToReturn = 0;
            List<CLS_ReportQuestionInfo> oQuestionList;


            CLS_Articulo69DAL oArticulo69DAL = new CLS_Articulo69DAL();
            CLS_ReportBAL oReportBAL;
            string reportName;

            oReportBAL = new CLS_ReportBAL();
            reportName = "VerificacionDeRFCGeneral";
            // Uses the key "VerificacionDeRFCGeneral". This is the only link between this method
            // and the catalogue entry it maintains.
            oReportInfo = oReportBAL.GetReport(reportName);
            if ((oReportInfo == null) || (oReportInfo.Id <= 0))
                oReportInfo = new CLS_ReportInfo();

            oReportInfo.Name = reportName;
            oReportInfo.Description = "Reporte filtrado de resultados de busqueda general de la verificacion";
            oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records;
            oReportInfo.SQLStatement = oArticulo69DAL.GetListaRFCGeneral69();

            oQuestionList = new List<CLS_ReportQuestionInfo>();
            oQuestion = new CLS_ReportQuestionInfo();
            oQuestion2 = new CLS_ReportQuestionInfo();

            // Same split filter as in the individual report: a quoted name goes between this
            // fragment and the next, followed by a user-list condition.
            oQuestion.FilterName = "{Reporte.ReportID} IN {Replist.ReportID}OR not isnull({FilterReplist.ReportID}) AND {Reporte.ReportName}=\"";
            oQuestion.FilterPrompt = "\" AND {Reporte.usuario} IN {Replist.userList}";
            oQuestion.FieldType = "String";
            oQuestion.CompareOperator = "";
            oQuestionList.Add(oQuestion);

            oQuestion2.FilterName = "{Reporte.ReportName} IN [\"";
            oQuestion2.FilterPrompt = "\"] AND {Reporte.LogoLocation}=0";
            oQuestion2.FieldType = "String";
            oQuestion2.CompareOperator = "";
            oQuestionList.Add(oQuestion2);

            // The save-or-skip rule and the preference for the stored Id are the same as in
            // getOrCreateReportVerificationResultIndivisual69.
            if (oReportInfo.ActualizarPorChk)
                IdToReturn = oReportBAL.Save(oReportInfo, oQuestionList);

            if (oReportInfo.Id > 0)
                IdToReturn = oReportInfo.Id;

            return IdToReturn;
        }


        /// <summary>
        /// Articulo 69B version of the individual verification report. It takes its SQL from
        /// CLS_Articulo69BDAL.GetListaRFCIndividual69B and uses the same two text filter questions
        /// as the Articulo 69 reports.
        /// </summary>
        public int getOrCreateReportVerificationResultIndivisual69B()
        {
            CLS_ReportInfo oReportInfo = null;
            CLS_ReportQuestionInfo oQuestion, oQuestion2;
            int IdToReturn = 0;
            List<CLS_ReportQuestionInfo> oQuestionList;


            CLS_Articulo69BDAL oArticulo69BDAL = new CLS_Articulo69BDAL();
            CLS_ReportBAL oReportBAL;
            string reportName;

            oReportBAL = new CLS_ReportBAL();
            // The "69B" suffix keeps this entry separate from the Articulo 69 individual report.
            // Dropping it would make both methods read and overwrite the same catalogue entry.
            reportName = "VerificacionDeRFCIndividual69B";
            oReportInfo = oReportBAL.GetReport(reportName);
            if ((oReportInfo == null) || (oReportInfo.Id <= 0))
                oReportInfo = new CLS_ReportInfo();

            oReportInfo.Name = reportName;
            oReportInfo.Description = "Reporte filtrado de resultados de busqueda individual de la verificación 69B";
            oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records;
            // The 69B data-access class supplies the SQL here, while the 69 reports use
            // CLS_Articulo69DAL.
            oReportInfo.SQLStatement = oArticulo69BDAL.GetListaRFCIndividual69B();

            oQuestionList = new List<CLS_ReportQuestionInfo>();
            oQuestion = new CLS_ReportQuestionInfo();
            oQuestion2 = new CLS_ReportQuestionInfo();

            oQuestion.FilterName = "{Reporte.ReportID} IN {Replist.ReportID}OR not isnull({FilterReplist.ReportID}) AND {Reporte.ReportName}=\"";
            oQuestion.FilterPrompt = "\" AND {Reporte.usuario} IN {Replist.userList}";
            oQuestion.FieldType = "String";
            oQuestion.CompareOperator = "";
            oQuestionList.Add(oQuestion);

            oQuestion2.FilterName = "{Reporte.ReportName} IN [\"";
            oQuestion2.FilterPrompt = "\"] AND {Reporte.LogoLocation}=0";
            oQuestion2.FieldType = "String";
            oQuestion2.CompareOperator = "";
            oQuestionList.Add(oQuestion2);

            if (oReportInfo.ActualizarPorChk)
                IdToReturn = oReportBAL.Save(oReportInfo, oQuestionList);

            if (oReportInfo.Id > 0)
                IdToReturn = oReportInfo.Id;

            return IdToReturn;
        }

        /// <summary>
        /// General-search report for Articulo 69B, with SQL from
        /// CLS_Articulo69BDAL.GetListaRFCGeneral69B. It is otherwise identical to the other three
        /// verification-result methods.
        /// </summary>
        public int getOrCreateReportVerificationResultGeneral69B()
        {
            CLS_ReportInfo oReportInfo = null;
            CLS_ReportQuestionInfo oQuestion, oQuestion2;
            int IdToReturn = 0;
            List<CLS_ReportQuestionInfo> oQuestionList;


            CLS_Articulo69BDAL oArticulo69BDAL = new CLS_Articulo69BDAL();
            CLS_ReportBAL oReportBAL;
            string reportName;

            oReportBAL = new CLS_ReportBAL();
            reportName = "VerificacionDeRFCGeneral69B";
            oReportInfo = oReportBAL.GetReport(reportName);
            if ((oReportInfo == null) || (oReportInfo.Id <= 0))
                oReportInfo = new CLS_ReportInfo();

            oReportInfo.Name = reportName;
            oReportInfo.Description = "Reporte filtrado de resultados de busqueda general de la verificación 69B";
            oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records;
            oReportInfo.SQLStatement = oArticulo69BDAL.GetListaRFCGeneral69B();

            oQuestionList = new List<CLS_ReportQuestionInfo>();
            oQuestion = new CLS_ReportQuestionInfo();
            oQuestion2 = new CLS_ReportQuestionInfo();

            oQuestion.FilterName = "{Reporte.ReportID} IN {Replist.ReportID}OR not isnull({FilterReplist.ReportID}) AND {Reporte.ReportName}=\"";
            oQuestion.FilterPrompt = "\" AND {Reporte.usuario} IN {Replist.userList}";
            oQuestion.FieldType = "String";
            oQuestion.CompareOperator = "";
            oQuestionList.Add(oQuestion);

            oQuestion2.FilterName = "{Reporte.ReportName} IN [\"";
            oQuestion2.FilterPrompt = "\"] AND {Reporte.LogoLocation}=0";
            oQuestion2.FieldType = "String";
            oQuestion2.CompareOperator = "";
            oQuestionList.Add(oQuestion2);

            // As in the other verification methods, if the flag is false and no entry with a
            // positive Id exists, the method returns 0.
            if (oReportInfo.ActualizarPorChk)
                IdToReturn = oReportBAL.Save(oReportInfo, oQuestionList);

            if (oReportInfo.Id > 0)
                IdToReturn = oReportInfo.Id;

            return IdToReturn;
        }

        #endregion

        #region Acuses

        /// <summary>
        /// Maintains the Articulo 69 verification acknowledgement report. Its SQL is written inline
        /// below and it has no filter questions. When ActualizarPorChk is set, it also stores or
        /// refreshes the embedded .rpt layout as a DAR_Reporte attachment keyed by the report id.
        /// </summary>
        public int getOrCreateReportAcuseVerificacionArt69()
        {
            CLS_ReportInfo oReportInfo = null;
            CLS_FileAttachInfo oFileAttachInfo;
            int IdToReturn = 0;
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA oMaestraDAL = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            // Three UNION ALL branches give one fixed column layout. ORDEN '0' holds one summary
            // row per article list, '1' is a single filler row of -1 values, and '2' is the latest
            // 'RFCS En Proceso' request. Every branch must keep the same column count and order,
            // or the union fails.
            string doQuery = "" +
"SELECT " +
" 'AcuseVerificacion' as Tipo, " +
" det.FechaConsulta AS 'FechaHora' , " +
" tabla.Total AS 'Consultados' , " +
" det.ContadorPositivos AS 'Positivos' , " +
" tabla.Total - det.ContadorPositivos AS 'Negativos' , " +
" det.ContadorConsulta AS 'VecesConsultados' , " +
" det.ContadorPositivos AS 'VecesPositivos' , " +
" det.Presunto AS 'Presuntos' , " +
" det.Definitivo AS 'Definitivos' , " +
" det.Sentencia AS 'Sentencias' ,  " +
" det.Falso AS 'Falsos' ,  " +
" det.Favorable AS 'Favorables' , " +
" det.CFDI32 AS 'CFDI32' ,  " +
" det.CFDI33 AS 'CFDI33'  , " +
" det.CFDI32 + det.CFDI33 AS 'CFDISinVerificar', " +
" det.VigentesSatVerificacion AS 'CFDIVigentesSinVerificar', " +
" det.CanceladosSAT AS 'CFDICanceladosSinVerificar', " +
" det.NoEncontradosSAT AS 'CFDINoEncontradosSinVerificar', " +
" det.Proceso - (det.CFDIAuditaNET + det.CFDIGuardata) AS 'CFDINoIdentificados', " +
" det.Proceso AS 'CFDIVerificadosSAT', '0' AS 'ORDEN' " +
"FROM ( " +
"	SELECT " +
"   Tabla.Total , " +
"   Tabla.Nombre , " +
"   Tabla.RFC " +
"	FROM " +
" ( " +
"   SELECT  " +
"   COUNT(RFC) AS 'Total' , '1' AS 'Nombre' ,  " +
"   '' AS 'RFC' " +
"   FROM Articulo69 " +
"   WHERE nombre Not In ('Incompleto','Incorrecto') " +
" UNION ALL " +
"   SELECT COUNT(RFC) AS 'TOTAL'  ,  '2' AS 'Nombre' ,  " +
"   '' AS 'RFC' " +
"   FROM Articulo69B " +
"	WHERE nombre Not In ('Incompleto','Incorrecto') " +
" ) AS Tabla " +
" )  AS Tabla " +
"LEFT OUTER JOIN ( " +
"   SELECT '1' as Nombre, " +
"   Terminado as FechaConsulta, " +
"   ContadorConsulta , " +
"   ContadorPositivos , " +
"   Presunto , " +
"   Definitivo , " +
"   Falso , " +
"   Favorable , " +
"   Proceso , " +
"   Sentencia , " +
"   SfdisTimbrado as CFDIAuditaNET , " +
"   CFDIGuardata , " +
"   CFDI32 , " +
"   CFDI33, " +
"   VigentesSat as VigentesSatVerificacion , " +
"   CanceladosSAT , " +
"   NoEncontradosSAT  " +
"	FROM [vwDashboardMEO-005-RFCArt69] " +
" UNION ALL" +
"	SELECT '2' as Nombre, " +
"   Terminado as FechaConsulta, " +
"   ContadorConsulta , " +
"   ContadorPositivos , " +
"   Presunto , " +
"   Definitivo , " +
"   Falso , " +
"   Favorable , " +
"   Proceso , " +
"-1 as Sentencia ," +
"   SfdisTimbrado as CFDIAuditaNET , " +
"   CFDIGuardata , " +
"   CFDI32 , " +
"   CFDI33, " +
"   VigentesSat , " +
"   CanceladosSAT , " +
"   NoEncontradosSAT  " +
"	FROM [vwDashboardMEO-005-RFCArt69B] " +
") det ON tabla.Nombre = det.Nombre " +
" UNION ALL " +
    
"SELECT  " +
" '' AS 'Tipo', " +
" CAST(NULL AS DATETIME) AS 'FechaHora' , " +
" -1 AS 'Consultados' , " +
" -1 AS 'Positivos' ,  " +
" -1 AS 'Negativos' , " +
" -1 AS 'VecesConsultados' ,  " +
" -1 AS 'VecesPositivos' ,  " +
" -1 AS 'Presuntos' , " +
" -1 AS 'Definitivos' , " +
" -1 AS 'Sentencias' ,  " +
" -1 AS 'Falsos' , " +
" -1 AS 'Favorables' , " +
" -1 AS 'CFDI32' , " +
" -1 AS 'CFDI33'  , " +
" -1 AS 'CFDISinVerificar', " +
" -1 AS 'CFDIVigentesSinVerificar', " +
" -1 AS 'CFDICanceladosSinVerificar', " +
" -1 AS 'CFDINoEncontradosSinVerificar', " +
" 0 AS 'CFDINoIdentificados', " +
" 0 AS 'CFDIVerificadosSAT', '1' AS 'ORDEN' " +
"UNION ALL " +
    
"SELECT " +
" 'CFDIS33-RFCs' AS 'Tipo',  " +
" vwControlSolicitudes.FechaHora AS 'FechaHora' ,  " +
" vwControlSolicitudes.RFCsTotal AS 'Consultados' ,  " +
" vwControlSolicitudes.RFCs33Contribuyente AS 'Positivos' ,  " +
" vwControlSolicitudes.RFCsTotal - vwControlSolicitudes.RFCs33Contribuyente AS 'Negativos' ,  " +
" vwControlSolicitudes.Veces AS 'VecesConsultados' ,  " +
" '0' AS 'VecesPositivos' ,  " +
" -1 AS 'Presuntos' , " +
" -1 AS 'Definitivos' , " +
" -1 AS 'Sentencias' ,  " +
" -1 AS 'Falsos' , " +
" -1 AS 'Favorables' , " +
" -1 AS 'CFDI32' , " +
" -1 AS 'CFDI33'  , " +
" -1 AS 'CFDISinVerificar', " +
" -1 AS 'CFDIVigentesSinVerificar', " +
" -1 AS 'CFDICanceladosSinVerificar', " +
" -1 AS 'CFDINoEncontradosSinVerificar', " +
" 0 AS 'CFDINoIdentificados', " +
" 0 AS 'CFDIVerificadosSAT', '2' AS 'ORDEN' " +
"FROM  " +
" vwControlSolicitudes  " +
"WHERE " +
" vwControlSolicitudes.IdControlSolicitud = (SELECT TOP 1 IdControlSolicitud  " +
" 	                                        FROM vwControlSolicitudes WHERE Consulta = 'RFCS En Proceso' ORDER BY IdControlSolicitud DESC) ";

            // These declarations follow the long inline query; the lookup-or-create flow below is
            // the same one used by the verification-result methods.
            CLS_ReportBAL oReportBAL;
            string reportName;

            oReportBAL = new CLS_ReportBAL();
            reportName = "AcuseVerificacionArt69";
            // The key "AcuseVerificacionArt69" is also the base name of the attached .rpt file
            // written further down.
            oReportInfo = oReportBAL.GetReport(reportName);
            if ((oReportInfo == null) || (oReportInfo.Id <= 0))
                oReportInfo = new CLS_ReportInfo();

            oReportInfo.Name = reportName;
            oReportInfo.Description = "Reporte de acuse de verificación";
            oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records;
            // The inline query is stored as is. It has no parameters, so the report always covers
            // every row in the tables and views it reads.
            oReportInfo.SQLStatement = doQuery;

            // The question list is empty, so Save receives no filters and the report opens without
            // prompting.
            List<CLS_ReportQuestionInfo> oQuestionList = new List<CLS_ReportQuestionInfo>();

            if (oReportInfo.ActualizarPorChk)
                IdToReturn = oReportBAL.Save(oReportInfo, oQuestionList);

            // At this point IdToReturn is either the stored Id, Save's return value, or 0. The
            // attachment block below keys the file to that value.
            if (oReportInfo.Id > 0)
                IdToReturn = oReportInfo.Id;

            // The attachment is written only under the same flag that allows the report save, so a
            // report that is not refreshed keeps its existing layout file.
            if (oReportInfo.ActualizarPorChk)
            {
                // The layout bytes come from the assembly's embedded resources. Replacing the
                // resource changes what is stored on the next save.
                byte[] oFileData = LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.Properties.Resources.MEO005verificaciondeRFC;

                CLS_FileAttach oFileAttach = new CLS_FileAttach();
                // Looks up the attachment by program key "DAR_Reporte" and the report id, so an
                // existing record for this report is loaded and filled in again instead of a new
                // one being built.
                oFileAttachInfo = oFileAttach.GetFileAttach("DAR_Reporte", IdToReturn, false);
                // A missing record, or one with Id <= 0, is replaced by a new object that is
                // already keyed to DAR_Reporte and the report id.
                if (oFileAttachInfo == null || oFileAttachInfo.Id <= 0)
                    oFileAttachInfo = new CLS_FileAttachInfo() { ProgramSec = "DAR_Reporte", IdSec = IdToReturn };
                // ProgramSec and IdSec are assigned again so that a loaded record is pointed at
                // the current report id before saving.
                oFileAttachInfo.ProgramSec = "DAR_Reporte";
                oFileAttachInfo.IdSec = IdToReturn;
                // The attach date is refreshed on every save, so it records the last time the
                // layout was written, not the first.
                oFileAttachInfo.AttachDate = DateTime.Now;
                // The file name repeats the report key with a .rpt extension.
                oFileAttachInfo.FileName = "AcuseVerificacionArt69.rpt";
                oFileAttachInfo.FileData = oFileData;
                oFileAttach.Save(oFileAttachInfo);
            }

            return IdToReturn;
        }


        /// <summary>
        /// Articulo 69B acknowledgement report. Its inline SQL has the same three branches and
        /// columns as the Articulo 69 version. It differs in report name, description, embedded
        /// resource and attachment file name.
        /// </summary>
        public int getOrCreateReportAcuseVerificacionArt69B()
        {
            CLS_ReportInfo oReportInfo = null;
            CLS_FileAttachInfo oFileAttachInfo;
            int IdToReturn = 0;
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA oMaestraDAL = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            // The first branch, as in the Articulo 69 query, counts RFCs from both Articulo69 (tag
            // '1') and Articulo69B (tag '2'). Each count leaves out rows whose nombre is
            // 'Incompleto' or 'Incorrecto'. A LEFT OUTER JOIN on the tag then adds the dashboard
            // view figures. Example: Total 100 with ContadorPositivos 7 gives Negativos 93. If a
            // view has no row, its det columns are NULL, and so are the values computed from them.
            string doQuery =
"SELECT " +
" 'AcuseVerificacion' as Tipo, " +
" det.FechaConsulta AS 'FechaHora' , " +
" tabla.Total AS 'Consultados' , " +
" det.ContadorPositivos AS 'Positivos' , " +
" tabla.Total - det.ContadorPositivos AS 'Negativos' , " +
" det.ContadorConsulta AS 'VecesConsultados' , " +
" det.ContadorPositivos AS 'VecesPositivos' , " +
" det.Presunto AS 'Presuntos' , " +
" det.Definitivo AS 'Definitivos' , " +
" det.Sentencia AS 'Sentencias' ,  " +
" det.Falso AS 'Falsos' ,  " +
" det.Favorable AS 'Favorables' , " +
" det.CFDI32 AS 'CFDI32' ,  " +
" det.CFDI33 AS 'CFDI33'  , " +
" det.CFDI32 + det.CFDI33 AS 'CFDISinVerificar', " +
" det.VigentesSatVerificacion AS 'CFDIVigentesSinVerificar',  " +
" det.CanceladosSAT AS 'CFDICanceladosSinVerificar', " +
" det.NoEncontradosSAT AS 'CFDINoEncontradosSinVerificar', " +
" det.Proceso - (det.CFDIAuditaNET + det.CFDIGuardata) AS 'CFDINoIdentificados', " +
" det.Proceso AS 'CFDIVerificadosSAT', '0' AS 'ORDEN' " +
"FROM " +
" (SELECT " +
"  Tabla.Total , " +
"  Tabla.Nombre , " +
"  Tabla.RFC " +
"  FROM " +
" (SELECT COUNT(RFC) AS 'Total' , '1' AS 'Nombre' ,  " +
"  '' AS 'RFC' " +
"  FROM Articulo69 " +
"  WHERE nombre Not In ('Incompleto','Incorrecto') " +
" UNION ALL " +
" SELECT COUNT(RFC) AS 'TOTAL'  ,  '2' AS 'Nombre' ,  " +
"  '' AS 'RFC' " +
"  FROM Articulo69B " +
"  WHERE nombre Not In ('Incompleto','Incorrecto') " +
" ) AS Tabla " +
" )  AS Tabla " +
"LEFT OUTER JOIN ( " +
"  SELECT '1' as Nombre, " +
"  Terminado as FechaConsulta, " +
"  ContadorConsulta , " +
"  ContadorPositivos , " +
"  Presunto , " +
"  Definitivo , " +
"  Falso , " +
"  Favorable , " +
"  Proceso , " +
"  Sentencia , " +
"  SfdisTimbrado as CFDIAuditaNET , " +
"  CFDIGuardata , " +
"  CFDI32 , " +
"  CFDI33, " +
"  VigentesSat as VigentesSatVerificacion , " +
"  CanceladosSAT , " +
"  NoEncontradosSAT  " +
"  FROM [vwDashboardMEO-005-RFCArt69] " +
" UNION ALL" +
" SELECT '2' as Nombre, " +
"  Terminado as FechaConsulta, " +
"  ContadorConsulta , " +
"  ContadorPositivos , " +
"  Presunto , " +
"  Definitivo , " +
"  Falso , " +
"  Favorable , " +
"  Proceso , " +
"-1 as Sentencia ," +
"  SfdisTimbrado as CFDIAuditaNET , " +
"  CFDIGuardata , " +
"  CFDI32 , " +
"  CFDI33, " +
"  VigentesSat , " +
"  CanceladosSAT , " +
"  NoEncontradosSAT  " +
"  FROM [vwDashboardMEO-005-RFCArt69B] " +
") det ON tabla.Nombre = det.Nombre " +
" UNION ALL " +
    
"SELECT  " +
" '' AS 'Tipo', " +
" CAST(NULL AS DATETIME) AS 'FechaHora' , " +
" -1 AS 'Consultados' , " +
" -1 AS 'Positivos' ,  " +
" -1 AS 'Negativos' , " +
" -1 AS 'VecesConsultados' ,  " +
" -1 AS 'VecesPositivos' ,  " +
" -1 AS 'Presuntos' , " +
" -1 AS 'Definitivos' , " +
" -1 AS 'Sentencias' ,  " +
" -1 AS 'Falsos' , " +
" -1 AS 'Favorables' , " +
" -1 AS 'CFDI32' , " +
" -1 AS 'CFDI33'  , " +
" -1 AS 'CFDISinVerificar', " +
" -1 AS 'CFDIVigentesSinVerificar', " +
" -1 AS 'CFDICanceladosSinVerificar', " +
" -1 AS 'CFDINoEncontradosSinVerificar', " +
" 0 AS 'CFDINoIdentificados', " +
" 0 AS 'CFDIVerificadosSAT', '1' AS 'ORDEN' " +
"UNION ALL " +
    
"SELECT " +
" 'CFDIS33-RFCs' AS 'Tipo', " +
" vwControlSolicitudes.FechaHora AS 'FechaHora' ,  " +
" vwControlSolicitudes.RFCsTotal AS 'Consultados' ,  " +
" vwControlSolicitudes.RFCs33Contribuyente AS 'Positivos' ,  " +
" vwControlSolicitudes.RFCsTotal - vwControlSolicitudes.RFCs33Contribuyente AS 'Negativos' ,  " +
" vwControlSolicitudes.Veces AS 'VecesConsultados' ,  " +
" '0' AS 'VecesPositivos' ,  " +
" -1 AS 'Presuntos' , " +
" -1 AS 'Definitivos' , " +
" -1 AS 'Sentencias' ,  " +
" -1 AS 'Falsos' , " +
" -1 AS 'Favorables' , " +
" -1 AS 'CFDI32' , " +
" -1 AS 'CFDI33'  , " +
" -1 AS 'CFDISinVerificar', " +
" -1 AS 'CFDIVigentesSinVerificar', " +
" -1 AS 'CFDICanceladosSinVerificar', " +
" -1 AS 'CFDINoEncontradosSinVerificar', " +
" 0 AS 'CFDINoIdentificados', " +
" 0 AS 'CFDIVerificadosSAT', '2' AS 'ORDEN' " +
"FROM " +
" vwControlSolicitudes " +
"WHERE " +
" vwControlSolicitudes.IdControlSolicitud = (SELECT TOP 1 IdControlSolicitud  " +
" 	                                            FROM vwControlSolicitudes WHERE Consulta = 'RFCS En Proceso' ORDER BY IdControlSolicitud DESC) ";

            // The same lookup, overwrite, conditional save and stored-Id preference follow as in
            // the other report methods.
            CLS_ReportBAL oReportBAL;
            string reportName;

            oReportBAL = new CLS_ReportBAL();
            // This key also becomes the attachment file name, AcuseVerificacionArt69B.rpt.
            reportName = "AcuseVerificacionArt69B";
            oReportInfo = oReportBAL.GetReport(reportName);
            if ((oReportInfo == null) || (oReportInfo.Id <= 0))
                oReportInfo = new CLS_ReportInfo();

            oReportInfo.Name = reportName;
            oReportInfo.Description = "Reporte de acuse de verificación 69B";
            oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records;
            oReportInfo.SQLStatement = doQuery;

            List<CLS_ReportQuestionInfo> oQuestionList = new List<CLS_ReportQuestionInfo>();


            if (oReportInfo.ActualizarPorChk)
                IdToReturn = oReportBAL.Save(oReportInfo, oQuestionList);

            // A positive stored Id wins over Save's return value, as in the other methods. The
            // attachment below therefore follows the catalogue id.
            if (oReportInfo.Id > 0)
                IdToReturn = oReportInfo.Id;

            if (oReportInfo.ActualizarPorChk)
            {
                // Uses the 69B layout resource. Only this resource and the file name make the
                // attachment differ from the Articulo 69 one.
                byte[] oFileData = LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.Properties.Resources.MEO005verificaciondeRFC69B;

                CLS_FileAttach oFileAttach = new CLS_FileAttach();
                // The attachment lookup uses the same DAR_Reporte key and the report id. Because
                // each acknowledgement report has its own id, the two layouts stay in separate
                // records.
                oFileAttachInfo = oFileAttach.GetFileAttach("DAR_Reporte", IdToReturn, false);
                if (oFileAttachInfo == null || oFileAttachInfo.Id <= 0)
                    oFileAttachInfo = new CLS_FileAttachInfo() { ProgramSec = "DAR_Reporte", IdSec = IdToReturn };
                oFileAttachInfo.ProgramSec = "DAR_Reporte";
                oFileAttachInfo.IdSec = IdToReturn;
                // Refreshing the attach date on each save makes the stored timestamp follow the
                // latest write.
                oFileAttachInfo.AttachDate = DateTime.Now;
                oFileAttachInfo.FileName = "AcuseVerificacionArt69B.rpt";
                oFileAttachInfo.FileData = oFileData;
                oFileAttach.Save(oFileAttachInfo);
            }

            return IdToReturn;
        }
        #endregion


        #endregion


        /// <summary>
        /// Busca a partir del nombre del reporte el archivo .rpt, ya que el archivo puede estar guardado en varios lugares.
        /// </summary>
        /// <param name="ReportName"></param>
        /// <returns></returns>
		public string LookForReportRPT(string ReportName)
        {
            // Holds the application's startup directory. The report business layer resolves the
            // .rpt location from this path and the report id.
            string startpath;
            #region Obtenemos los archivo rpt
            try
            {
                // Application.StartupPath is the directory of the running Windows Forms
                // executable, so the result depends on where the program is started from.
                startpath = Application.StartupPath;
                CLS_ReportBAL oReportBAL = new CLS_ReportBAL();
                // Looks the report up by name in the catalogue, the same way the factory methods
                // do, so the name must match one of their keys, such as "AcuseVerificacionArt69".
                CLS_ReportInfo oReportInfo = oReportBAL.GetReport(ReportName);
                // Only a null result is rejected. A report returned with a non-positive Id goes
                // straight on to GetRPTFilePath.
                if (oReportInfo == null)
                    throw new Exception("Reporte no encontrado dentro de la base de datos.");
                // The path comes from CLS_ReportBAL.GetRPTFilePath, which is given the startup
                // directory and the report id.
                return oReportBAL.GetRPTFilePath(startpath, oReportInfo.Id);
            }
            catch (Exception ex)
            {
                throw ex;
            }
            #endregion
        }






        #region Tomados de LN Satelite Contabilidad

        /// <summary>
        /// Ensures the AuditaNET invoice report exists and returns its id, or 0 when the "Satelite
        /// Contabilidad" satellite is not found. It has two required date filters for the start and
        /// end of a range.
        /// </summary>
        public int GetOrCreateReporteFacturasAuditaNET()
        {
            CLS_ReportInfo oReportInfo = null;
            CLS_ReportQuestionInfo oQuestion, oQuestion2;
            int IdToReturn = 0;

            LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL oSateliteBAL = new CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL();
            LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo oSateliteInfo = new CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo();
            // The satellite lookup is by exact name. A null result skips the whole block, so
            // nothing is read or saved and the method returns 0.
            oSateliteInfo = oSateliteBAL.GetSatellite("Satelite Contabilidad");
            if (oSateliteInfo != null)
            {
                CLS_Articulo69DAL oArticulo69DAL = new CLS_Articulo69DAL();
                List<CLS_ReportQuestionInfo> oQuestionList;
                CLS_ReportBAL oReportBAL;
                string reportName;

                oReportBAL = new CLS_ReportBAL();
                reportName = ReportNameFact_AuditaNET;
                oReportInfo = oReportBAL.GetReport(reportName);
                if ((oReportInfo == null) || (oReportInfo.Id <= 0))
                    oReportInfo = new CLS_ReportInfo();

                oReportInfo.Name = reportName;
                oReportInfo.Description = "Comprobantes AuditaNET";
                oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records;
                // The SQL comes from ComprobantesDAL.GetFacturasGuardataAndAuditaNET with the
                // AuditaNET module value. The Guardata invoice report calls the same method with
                // the Guardata value.
                oReportInfo.SQLStatement = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Comprobantes.ComprobantesDAL().GetFacturasGuardataAndAuditaNET(EntityObjects.CLS_Enums_Info.InvoicesModule.AuditaNET);

                oQuestionList = new List<CLS_ReportQuestionInfo>();
                oQuestion = new CLS_ReportQuestionInfo();
                oQuestion2 = new CLS_ReportQuestionInfo();

                // The fragment ends with an opening quote after >=, ready for a quoted start date.
                // FilterPrompt holds the label "Del" here, not a closing fragment.
                oQuestion.FilterName = "{CXC_FACTURA.FECHA} >=\"";
                oQuestion.FilterPrompt = "Del";
                // The field type text is produced by eFilterTypes.GetStringByValue for the Date
                // member, not written as a literal, so it follows whatever text that helper
                // returns for Date.
                oQuestion.FieldType = CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.GetStringByValue(CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.Date);
                oQuestion.CompareOperator = "";
                // Obligatorio is set to true on both date questions of this report.
                oQuestion.Obligatorio = true;
                oQuestionList.Add(oQuestion);

                // The end-date fragment starts with AND, so it only forms a valid expression after
                // the start-date fragment. The order in which the questions are added to the list
                // matters.
                oQuestion2.FilterName = "AND {CXC_FACTURA.FECHA} <=\"";
                oQuestion2.FilterPrompt = "Al";
                oQuestion2.FieldType = CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.GetStringByValue(CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.Date);
                oQuestion2.CompareOperator = "";
                oQuestion2.Obligatorio = true;
                oQuestionList.Add(oQuestion2);

                if (oReportInfo.ActualizarPorChk)
                    IdToReturn = oReportBAL.Save(oReportInfo, oQuestionList);

                // When the satellite exists, the same rule applies as elsewhere: a positive stored
                // Id replaces Save's return value.
                if (oReportInfo.Id > 0)
                    IdToReturn = oReportInfo.Id;
            }
            // Returns 0 when the satellite is missing, and also when no save happens and no stored
            // entry exists.
            return IdToReturn;
        }

        /// <summary>
        /// AuditaNET payment report. The satellite gate and the date questions match the invoice
        /// report, but the SQL comes from GetPagosGuardataAndAuditaNET.
        /// </summary>
        public int GetOrCreateReportePagosAuditaNET()
        {
            CLS_ReportInfo oReportInfo = null;
            CLS_ReportQuestionInfo oQuestion, oQuestion2;
            int IdToReturn = 0;

            LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL oSateliteBAL = new CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL();
            LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo oSateliteInfo = new CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo();

            // Uses the same "Satelite Contabilidad" gate as the AuditaNET invoice report, so both
            // are skipped together when that satellite is missing.
            oSateliteInfo = oSateliteBAL.GetSatellite("Satelite Contabilidad");
            if (oSateliteInfo != null)
            {
                CLS_Articulo69DAL oArticulo69DAL = new CLS_Articulo69DAL();
                List<CLS_ReportQuestionInfo> oQuestionList;
                CLS_ReportBAL oReportBAL;
                string reportName;

                oReportBAL = new CLS_ReportBAL();
                reportName = ReportNamePag_AuditaNET;
                oReportInfo = oReportBAL.GetReport(reportName);
                if ((oReportInfo == null) || (oReportInfo.Id <= 0))
                    oReportInfo = new CLS_ReportInfo();

                oReportInfo.Name = reportName;
                oReportInfo.Description = "Complementos de pago AuditaNET";
                oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records;
                // The payment SQL for the AuditaNET module. The date filters still refer to the
                // {CXC_FACTURA.FECHA} field.
                oReportInfo.SQLStatement = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Comprobantes.ComprobantesDAL().GetPagosGuardataAndAuditaNET(EntityObjects.CLS_Enums_Info.InvoicesModule.AuditaNET);
                oQuestionList = new List<CLS_ReportQuestionInfo>();
                oQuestion = new CLS_ReportQuestionInfo();
                oQuestion2 = new CLS_ReportQuestionInfo();

                // Same start-date fragment and "Del" label as the invoice report, so both reports
                // ask for the same range.
                oQuestion.FilterName = "{CXC_FACTURA.FECHA} >=\"";
                oQuestion.FilterPrompt = "Del";
                oQuestion.FieldType = CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.GetStringByValue(CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.Date);
                oQuestion.CompareOperator = "";
                oQuestion.Obligatorio = true;
                oQuestionList.Add(oQuestion);

                oQuestion2.FilterName = "AND {CXC_FACTURA.FECHA} <=\"";
                oQuestion2.FilterPrompt = "Al";
                oQuestion2.FieldType = CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.GetStringByValue(CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.Date);
                oQuestion2.CompareOperator = "";
                oQuestion2.Obligatorio = true;
                oQuestionList.Add(oQuestion2);

                if (oReportInfo.ActualizarPorChk)
                    IdToReturn = oReportBAL.Save(oReportInfo, oQuestionList);

                if (oReportInfo.Id > 0)
                    IdToReturn = oReportInfo.Id;
            }
            return IdToReturn;
        }

        /// <summary>
        /// Guardata invoice report. It is gated on a satellite named "Guardata" and otherwise
        /// matches the AuditaNET invoice method.
        /// </summary>
        public int GetOrCreateReporteFacturasGuardata()
        {
            CLS_ReportInfo oReportInfo = null;
            CLS_ReportQuestionInfo oQuestion, oQuestion2;
            int IdToReturn = 0;

            LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL oSateliteBAL = new CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL();
            LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo oSateliteInfo = new CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo();
            // The "Guardata" satellite must exist. Otherwise the method returns 0 and leaves the
            // catalogue untouched.
            oSateliteInfo = oSateliteBAL.GetSatellite("Guardata");
            if (oSateliteInfo != null)
            {
                CLS_Articulo69DAL oArticulo69DAL = new CLS_Articulo69DAL();
                List<CLS_ReportQuestionInfo> oQuestionList;
                CLS_ReportBAL oReportBAL;
                string reportName;
                oReportBAL = new CLS_ReportBAL();
                reportName = ReportNameFact_Guardata;
                oReportInfo = oReportBAL.GetReport(reportName);
                if ((oReportInfo == null) || (oReportInfo.Id <= 0))
                    oReportInfo = new CLS_ReportInfo();

                oReportInfo.Name = reportName;
                oReportInfo.Description = "Comprobantes Guardata";
                oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records;
                // The same DAL method as the AuditaNET invoice report, with the Guardata module
                // value.
                oReportInfo.SQLStatement = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Comprobantes.ComprobantesDAL().GetFacturasGuardataAndAuditaNET(EntityObjects.CLS_Enums_Info.InvoicesModule.Guardata);

                oQuestionList = new List<CLS_ReportQuestionInfo>();
                oQuestion = new CLS_ReportQuestionInfo();
                oQuestion2 = new CLS_ReportQuestionInfo();
                oQuestion.FilterName = "{CXC_FACTURA.FECHA} >=\"";
                oQuestion.FilterPrompt = "Del";
                oQuestion.FieldType = CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.GetStringByValue(CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.Date);
                oQuestion.CompareOperator = "";
                oQuestion.Obligatorio = true;
                oQuestionList.Add(oQuestion);

                oQuestion2.FilterName = "AND {CXC_FACTURA.FECHA} <=\"";
                oQuestion2.FilterPrompt = "Al";
                oQuestion2.FieldType = CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.GetStringByValue(CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.Date);
                oQuestion2.CompareOperator = "";
                oQuestion2.Obligatorio = true;
                oQuestionList.Add(oQuestion2);

                if (oReportInfo.ActualizarPorChk)
                    IdToReturn = oReportBAL.Save(oReportInfo, oQuestionList);

                if (oReportInfo.Id > 0)
                    IdToReturn = oReportInfo.Id;
            }
            return IdToReturn;
        }

        /// <summary>
        /// Guardata payment report, gated on the "Guardata" satellite, with SQL from
        /// GetPagosGuardataAndAuditaNET for the Guardata module.
        /// </summary>
        public int GetOrCreateReportePagosGuardata()
        {
            CLS_ReportInfo oReportInfo = null;
            CLS_ReportQuestionInfo oQuestion, oQuestion2;
            int IdToReturn = 0;

            LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL oSateliteBAL = new CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL();
            LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo oSateliteInfo = new CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo();
            oSateliteInfo = oSateliteBAL.GetSatellite("Guardata");
            if (oSateliteInfo != null)
            {
                CLS_Articulo69DAL oArticulo69DAL = new CLS_Articulo69DAL();
                List<CLS_ReportQuestionInfo> oQuestionList;
                CLS_ReportBAL oReportBAL;
                string reportName;
                oReportBAL = new CLS_ReportBAL();
                reportName = ReportNamePag_Guardata;
                oReportInfo = oReportBAL.GetReport(reportName);
                if ((oReportInfo == null) || (oReportInfo.Id <= 0))
                    oReportInfo = new CLS_ReportInfo();

                oReportInfo.Name = reportName;
                oReportInfo.Description = "Complementos de pago Guardata";
                oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records;
                // Uses the Guardata module value, so this report and the AuditaNET payment report
                // share one DAL method and differ only in that argument.
                oReportInfo.SQLStatement = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Comprobantes.ComprobantesDAL().GetPagosGuardataAndAuditaNET(EntityObjects.CLS_Enums_Info.InvoicesModule.Guardata);

                oQuestionList = new List<CLS_ReportQuestionInfo>();
                oQuestion = new CLS_ReportQuestionInfo();
                oQuestion2 = new CLS_ReportQuestionInfo();
                oQuestion.FilterName = "{CXC_FACTURA.FECHA} >=\"";
                oQuestion.FilterPrompt = "Del";
                oQuestion.FieldType = CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.GetStringByValue(CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.Date);
                oQuestion.CompareOperator = "";
                oQuestion.Obligatorio = true;
                oQuestionList.Add(oQuestion);

                oQuestion2.FilterName = "AND {CXC_FACTURA.FECHA} <=\"";
                oQuestion2.FilterPrompt = "Al";
                oQuestion2.FieldType = CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.GetStringByValue(CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.Date);
                oQuestion2.CompareOperator = "";
                oQuestion2.Obligatorio = true;
                oQuestionList.Add(oQuestion2);

                if (oReportInfo.ActualizarPorChk)
                    IdToReturn = oReportBAL.Save(oReportInfo, oQuestionList);

                if (oReportInfo.Id > 0)
                    IdToReturn = oReportInfo.Id;
            }
            return IdToReturn;
        }

        /// <summary>
        /// Guardata detail-payment report. It stores the same SQL, description and date questions
        /// as GetOrCreateReportePagosGuardata under the key ReportNameDetPag_Guardata.
        /// </summary>
        public int GetOrCreateReporteDetallesPagosGuardata()
        {
            CLS_ReportInfo oReportInfo = null;
            CLS_ReportQuestionInfo oQuestion, oQuestion2;
            int IdToReturn = 0;

            LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL oSateliteBAL = new CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL();
            LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo oSateliteInfo = new CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo();
            oSateliteInfo = oSateliteBAL.GetSatellite("Guardata");
            if (oSateliteInfo != null)
            {
                CLS_Articulo69DAL oArticulo69DAL = new CLS_Articulo69DAL();
                List<CLS_ReportQuestionInfo> oQuestionList;
                CLS_ReportBAL oReportBAL;
                string reportName;
                oReportBAL = new CLS_ReportBAL();
                // The distinct key keeps this entry separate from the plain Guardata payment
                // report, even though the stored SQL is the same.
                reportName = ReportNameDetPag_Guardata;
                oReportInfo = oReportBAL.GetReport(reportName);
                if ((oReportInfo == null) || (oReportInfo.Id <= 0))
                    oReportInfo = new CLS_ReportInfo();

                oReportInfo.Name = reportName;
                oReportInfo.Description = "Complementos de pago Guardata";
                oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records;
                // The SQL comes from GetPagosGuardataAndAuditaNET with the Guardata module value,
                // the same call as in the Guardata payment method.
                oReportInfo.SQLStatement = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Comprobantes.ComprobantesDAL().GetPagosGuardataAndAuditaNET(EntityObjects.CLS_Enums_Info.InvoicesModule.Guardata);

                oQuestionList = new List<CLS_ReportQuestionInfo>();
                oQuestion = new CLS_ReportQuestionInfo();
                oQuestion2 = new CLS_ReportQuestionInfo();
                oQuestion.FilterName = "{CXC_FACTURA.FECHA} >=\"";
                oQuestion.FilterPrompt = "Del";
                oQuestion.FieldType = CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.GetStringByValue(CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.Date);
                oQuestion.CompareOperator = "";
                oQuestion.Obligatorio = true;
                oQuestionList.Add(oQuestion);

                oQuestion2.FilterName = "AND {CXC_FACTURA.FECHA} <=\"";
                oQuestion2.FilterPrompt = "Al";
                oQuestion2.FieldType = CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.GetStringByValue(CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.Date);
                oQuestion2.CompareOperator = "";
                oQuestion2.Obligatorio = true;
                oQuestionList.Add(oQuestion2);

                if (oReportInfo.ActualizarPorChk)
                    IdToReturn = oReportBAL.Save(oReportInfo, oQuestionList);

                if (oReportInfo.Id > 0)
                    IdToReturn = oReportInfo.Id;
            }
            return IdToReturn;
        }

        /// <summary>
        /// AuditaNET detail-payment report, gated on "Satelite Contabilidad". It stores the
        /// AuditaNET payment SQL under the key ReportNameDetPag_AuditaNET.
        /// </summary>
        public int GetOrCreateReporteDetallesPagosAuditaNET()
        {
            CLS_ReportInfo oReportInfo = null;
            CLS_ReportQuestionInfo oQuestion, oQuestion2;
            int IdToReturn = 0;

            LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL oSateliteBAL = new CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL();
            LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo oSateliteInfo = new CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo();
            oSateliteInfo = oSateliteBAL.GetSatellite("Satelite Contabilidad");
            if (oSateliteInfo != null)
            {
                CLS_Articulo69DAL oArticulo69DAL = new CLS_Articulo69DAL();
                List<CLS_ReportQuestionInfo> oQuestionList;
                CLS_ReportBAL oReportBAL;
                string reportName;
                oReportBAL = new CLS_ReportBAL();
                reportName = ReportNameDetPag_AuditaNET;
                oReportInfo = oReportBAL.GetReport(reportName);
                if ((oReportInfo == null) || (oReportInfo.Id <= 0))
                    oReportInfo = new CLS_ReportInfo();

                oReportInfo.Name = reportName;
                oReportInfo.Description = "Complementos de pago AuditaNET";
                oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records;
                // The same call as in GetOrCreateReportePagosAuditaNET, so a change in that DAL
                // method affects both reports.
                oReportInfo.SQLStatement = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Comprobantes.ComprobantesDAL().GetPagosGuardataAndAuditaNET(EntityObjects.CLS_Enums_Info.InvoicesModule.AuditaNET);

                oQuestionList = new List<CLS_ReportQuestionInfo>();
                oQuestion = new CLS_ReportQuestionInfo();
                oQuestion2 = new CLS_ReportQuestionInfo();
                oQuestion.FilterName = "{CXC_FACTURA.FECHA} >=\"";
                oQuestion.FilterPrompt = "Del";
                oQuestion.FieldType = CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.GetStringByValue(CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.Date);
                oQuestion.CompareOperator = "";
                oQuestion.Obligatorio = true;
                oQuestionList.Add(oQuestion);

                oQuestion2.FilterName = "AND {CXC_FACTURA.FECHA} <=\"";
                oQuestion2.FilterPrompt = "Al";
                oQuestion2.FieldType = CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.GetStringByValue(CoreFoundation.eBOOK.ReportsAddin.CLS_ReportaddinTools.eFilterTypes.Date);
                oQuestion2.CompareOperator = "";
                oQuestion2.Obligatorio = true;
                oQuestionList.Add(oQuestion2);

                if (oReportInfo.ActualizarPorChk)
                    IdToReturn = oReportBAL.Save(oReportInfo, oQuestionList);

                if (oReportInfo.Id > 0)
                    IdToReturn = oReportInfo.Id;
            }
            return IdToReturn;
        }

        /// <summary>
        /// Ensures the Articulo 69 summary-by-division report exists and returns its id. Unlike the
        /// invoice and payment methods, it runs without a satellite lookup and always reaches the
        /// save check. It attaches seven required text-type questions.
        /// </summary>
        public int GetOrCreateReportConcentradoXDivisionArticulo69()
        {
            int IdToReturn = 0;
            LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL oSateliteBAL = new CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL();
            LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo oSateliteInfo = new CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo();
            CLS_ReportInfo oReportInfo = null;
            List<CLS_ReportQuestionInfo> oQuestionList;
            CLS_ReportQuestionInfo oQuestion, oQuestion2, oQuestion3, oQuestion4, oQuestion5, oQuestion6, oQuestion7;

            CLS_Articulo69DAL oArticulo69DAL = new CLS_Articulo69DAL();
            CLS_ReportBAL oReportBAL = new CLS_ReportBAL();
            string reportName = "ConcentradoXDivisionArticulo69";
            // The lookup key "ConcentradoXDivisionArticulo69". The 69B method uses the same text
            // with a B suffix.
            oReportInfo = oReportBAL.GetReport(reportName);
            if ((oReportInfo == null) || (oReportInfo.Id <= 0))
                oReportInfo = new CLS_ReportInfo();

            oReportInfo.Name = reportName;
            oReportInfo.Description = "Concentrado por división de articulo 69";
            oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records;
            // The SQL comes from CLS_Articulo69DAL.GetConcentradoXDivisionA69, built on a new DAL
            // instance created on this line.
            oReportInfo.SQLStatement = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.CLS_Articulo69DAL().GetConcentradoXDivisionA69();

            oQuestionList = new List<CLS_ReportQuestionInfo>();
            oQuestion = new CLS_ReportQuestionInfo();
            oQuestion2 = new CLS_ReportQuestionInfo();
            oQuestion3 = new CLS_ReportQuestionInfo();
            oQuestion4 = new CLS_ReportQuestionInfo();
            oQuestion5 = new CLS_ReportQuestionInfo();
            oQuestion6 = new CLS_ReportQuestionInfo();
            oQuestion7 = new CLS_ReportQuestionInfo();

            // The first question has no leading AND, so it must stay first. Each later fragment
            // starts with AND and is added after it in list order.
            oQuestion.FilterName = "{CXC_FACTURA.TIPO}=\"";
            oQuestion.FilterPrompt = "Emitido por: ";
            oQuestion.FieldType = "String";
            oQuestion.CompareOperator = "";
            oQuestion.Obligatorio = true;
            oQuestionList.Add(oQuestion);
            
            // The date fragments open CDATETIME(" and leave both the quote and the parenthesis to
            // be closed after the value. Unlike the invoice reports, they are typed "String", not
            // Date.
            oQuestion2.FilterName = "AND {CXC_FACTURA.FECHA}>=CDATETIME(\"";
            oQuestion2.FilterPrompt = "Del";
            oQuestion2.FieldType = "String";
            oQuestion2.CompareOperator = "";
            oQuestion2.Obligatorio = true;
            oQuestionList.Add(oQuestion2);

            oQuestion3.FilterName = "AND {CXC_FACTURA.FECHA}<=CDATETIME(\"";
            oQuestion3.FilterPrompt = "Al";
            oQuestion3.FieldType = "String";
            oQuestion3.CompareOperator = "";
            oQuestion3.Obligatorio = true;
            oQuestionList.Add(oQuestion3);

            // This question and the ones after it each add an equality on one more field,
            // continuing the chain of AND conditions.
            oQuestion4.FilterName = "AND {RPAD_ARTICULO.ACTIVO}=\"";
            oQuestion4.FilterPrompt = "Activo";
            oQuestion4.FieldType = "String";
            oQuestion4.CompareOperator = "";
            oQuestion4.Obligatorio = true;
            oQuestionList.Add(oQuestion4);

            oQuestion5.FilterName = "AND {cxc_factura_detalle.idarticulo}=\"";
            oQuestion5.FilterPrompt = "Concepto";
            oQuestion5.FieldType = "String";
            oQuestion5.CompareOperator = "";
            oQuestion5.Obligatorio = true;
            oQuestionList.Add(oQuestion5);

            // The division filter compares {RCTE_DIVISION.RCTE_DIVISION_ID} with a quoted value,
            // so the value is inserted as text.
            oQuestion6.FilterName = "AND {RCTE_DIVISION.RCTE_DIVISION_ID}=\"";
            oQuestion6.FilterPrompt = "División";
            oQuestion6.FieldType = "String";
            oQuestion6.CompareOperator = "";
            oQuestion6.Obligatorio = true;
            oQuestionList.Add(oQuestion6);

            // The last question compares {Articulo69.RFC} with a quoted value under the prompt
            // label "Estatus".
            oQuestion7.FilterName = "AND {Articulo69.RFC}=\"";
            oQuestion7.FilterPrompt = "Estatus";
            oQuestion7.FieldType = "String";
            oQuestion7.CompareOperator = "";
            oQuestion7.Obligatorio = true;
            oQuestionList.Add(oQuestion7);

            // The save-or-skip rule and the preference for a positive stored Id are the same as in
            // the other methods. With no satellite gate, the only ways to get 0 are no save with
            // no stored entry, or Save returning 0.
            if (oReportInfo.ActualizarPorChk)
                IdToReturn = oReportBAL.Save(oReportInfo, oQuestionList);

            if (oReportInfo.Id > 0)
                IdToReturn = oReportInfo.Id;
            return IdToReturn;
        }

        /// <summary>
        /// Articulo 69B summary-by-division report. It takes its SQL from
        /// CLS_Articulo69BDAL.GetConcentradoXDivisionA69B and attaches the same seven questions as
        /// the Articulo 69 version.
        /// </summary>
        public int GetOrCreateReportConcentradoXDivisionArticulo69B()
        {
            int IdToReturn = 0;
            LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL oSateliteBAL = new CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL();
            LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo oSateliteInfo = new CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo();
            CLS_ReportInfo oReportInfo = null;
            List<CLS_ReportQuestionInfo> oQuestionList;
            CLS_ReportQuestionInfo oQuestion, oQuestion2, oQuestion3, oQuestion4, oQuestion5, oQuestion6, oQuestion7;

            CLS_Articulo69DAL oArticulo69DAL = new CLS_Articulo69DAL();
            CLS_ReportBAL oReportBAL = new CLS_ReportBAL();
            // The B suffix keeps this entry separate from the Articulo 69 summary.
            string reportName = "ConcentradoXDivisionArticulo69B";
            oReportInfo = oReportBAL.GetReport(reportName);
            if ((oReportInfo == null) || (oReportInfo.Id <= 0))
                oReportInfo = new CLS_ReportInfo();

            oReportInfo.Name = reportName;
            oReportInfo.Description = "Concentrado por división de articulo 69 B";
            oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records;
            // Only the SQL source differs from the Articulo 69 method: the 69B DAL's
            // GetConcentradoXDivisionA69B.
            oReportInfo.SQLStatement = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.CLS_Articulo69BDAL().GetConcentradoXDivisionA69B();

            oQuestionList = new List<CLS_ReportQuestionInfo>();
            oQuestion = new CLS_ReportQuestionInfo();
            oQuestion2 = new CLS_ReportQuestionInfo();
            oQuestion3 = new CLS_ReportQuestionInfo();
            oQuestion4 = new CLS_ReportQuestionInfo();
            oQuestion5 = new CLS_ReportQuestionInfo();
            oQuestion6 = new CLS_ReportQuestionInfo();
            oQuestion7 = new CLS_ReportQuestionInfo();

            // The question order matches the Articulo 69 version: issuer, start and end dates,
            // active flag, concept, division, then status.
            oQuestion.FilterName = "{CXC_FACTURA.TIPO}=\"";
            oQuestion.FilterPrompt = "Emitido por: ";
            oQuestion.FieldType = "String";
            oQuestion.CompareOperator = "";
            oQuestion.Obligatorio = true;
            oQuestionList.Add(oQuestion);

            oQuestion2.FilterName = "AND {CXC_FACTURA.FECHA}>=CDATETIME(\"";
            oQuestion2.FilterPrompt = "Del";
            oQuestion2.FieldType = "String";
            oQuestion2.CompareOperator = "";
            oQuestion2.Obligatorio = true;
            oQuestionList.Add(oQuestion2);

            oQuestion3.FilterName = "AND {CXC_FACTURA.FECHA}<=CDATETIME(\"";
            oQuestion3.FilterPrompt = "Al";
            oQuestion3.FieldType = "String";
            oQuestion3.CompareOperator = "";
            oQuestion3.Obligatorio = true;
            oQuestionList.Add(oQuestion3);

            oQuestion4.FilterName = "AND {RPAD_ARTICULO.ACTIVO}=\"";
            oQuestion4.FilterPrompt = "Activo";
            oQuestion4.FieldType = "String";
            oQuestion4.CompareOperator = "";
            oQuestion4.Obligatorio = true;
            oQuestionList.Add(oQuestion4);

            oQuestion5.FilterName = "AND {cxc_factura_detalle.idarticulo}=\"";
            oQuestion5.FilterPrompt = "Concepto";
            oQuestion5.FieldType = "String";
            oQuestion5.CompareOperator = "";
            oQuestion5.Obligatorio = true;
            oQuestionList.Add(oQuestion5);

            oQuestion6.FilterName = "AND {RCTE_DIVISION.RCTE_DIVISION_ID}=\"";
            oQuestion6.FilterPrompt = "División";
            oQuestion6.FieldType = "String";
            oQuestion6.CompareOperator = "";
            oQuestion6.Obligatorio = true;
            oQuestionList.Add(oQuestion6);

            oQuestion7.FilterName = "AND {Articulo69.RFC}=\"";
            oQuestion7.FilterPrompt = "Estatus";
            oQuestion7.FieldType = "String";
            oQuestion7.CompareOperator = "";
            oQuestion7.Obligatorio = true;
            oQuestionList.Add(oQuestion7);

            // Saving follows the same ActualizarPorChk check, and the stored Id is preferred
            // afterwards.
            if (oReportInfo.ActualizarPorChk)
                IdToReturn = oReportBAL.Save(oReportInfo, oQuestionList);

            if (oReportInfo.Id > 0)
                IdToReturn = oReportInfo.Id;
            return IdToReturn;
        }
        #endregion

        #endregion


    }
}
