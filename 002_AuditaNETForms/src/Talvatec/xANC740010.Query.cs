/*
 * Builds the text of one T-SQL SELECT that lists payroll receipt data, with one output row per
 * joined receipt detail row and with coded values turned into readable labels. getQuery reads two
 * table names from CLS_MAESTRA and the database name from GLOBAL.CONFIG.DbSystem. It then builds
 * an extra filter from the state code and semester, and concatenates the column list, joins and
 * WHERE clause into a single string. The string is returned without being run. SqlLiteral escapes
 * every caller-supplied value before it is placed between quotes. Neither method keeps state
 * between calls.
 */
using System;
using System.Windows.Forms;
using System.Data.SqlClient;
using Microsoft.Win32.TaskScheduler;

using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.WinForms;
using DevExpress.XtraBars;
using DevExpress.Skins;
using DevExpress.LookAndFeel;
using LORVAVEX.MINETRA.CoreFoundation.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation;
using static LORVAVEX.EVRERA.GLOBAL;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;

using DevExpress.XtraEditors.DXErrorProvider;

using ClosedXML.Excel;
using System.Runtime.ConstrainedExecution;

using DevExpress.XtraVerticalGrid.Rows;
using DevExpress.Utils;
using DevExpress.Data;
using DevExpress.XtraPivotGrid;


using ConnectorSATCore;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraEditors.Mask;
using CrystalDecisions.CrystalReports.Engine;
using DevExpress.XtraPivotGrid.Localization;
using System.Web;
using DevExpress.XtraGrid.Views.Layout;

using DevExpress.Xpo.DB.Helpers;
using DevExpress.Printing.ServiceModel;
using DevExpress.Charts.Native;
using DevExpress.XtraPivotGrid.Printing;
using DevExpress.Utils.Extensions;
using System.CodeDom;

using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;

using System.Security.Cryptography;
using System.ServiceModel.Dispatcher;
using System.Runtime.Remoting;

using System.Windows.Forms.VisualStyles;
using System.Management;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using System.CodeDom.Compiler;
using System.Runtime.ExceptionServices;

namespace AuditaNET.Forms.Talvatec
{
    public partial class xANC740010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Makes a value fit inside a single-quoted T-SQL string literal by doubling each single
        /// quote, so O'Neil becomes O''Neil. The caller must still supply the surrounding quotes.
        /// </summary>
        private static string SqlLiteral(string value)
        {
            // A null input stays null. When a null result is concatenated in C#, it adds nothing,
            // so the literal becomes empty quotes rather than the word NULL.
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Returns the complete query text for receipts whose payment date falls between FhaIni and
        /// FhaFin, both inclusive. The results can be narrowed by EntFed and by semestre. FhaIni
        /// and FhaFin are inserted as quoted strings and converted by SQL Server at run time, so
        /// they must be in a format the server can read as a date. Any error raised while building
        /// the string reaches the caller unchanged.
        /// </summary>
        private string getQuery(string FhaIni, string FhaFin, CLS_CompaniaInfo compania, int semestre, string EntFed)
        {
            try
            {
                // The table names are resolved at run time from logical keys. The joins below
                // follow whatever physical tables these calls return.
                CLS_MAESTRA TablasSistema = new CLS_MAESTRA();
                string nomTablaRecibos = string.Empty;
                string nomTablaComprobanteGNomina = string.Empty;
                // Table for the receipt detail rows, aliased R below and joined on
                // ComprobanteIdSAT.
                nomTablaRecibos = TablasSistema.GetHeaderTableName("gRecibosSAT");
                // Table for the voucher rows that link each master row to its receipts, aliased DT
                // below.
                nomTablaComprobanteGNomina = TablasSistema.GetHeaderTableName("gComprobanteSATENC");
                // Three-part name prefix, such as [name].dbo., put in front of every table in the
                // FROM clause so the query runs against the configured system database whatever
                // database the connection opens.
                string DBData = "[" + GLOBAL.CONFIG.DbSystem + "].dbo.";

                // Collects the optional conditions that are appended at the very end of the WHERE
                // clause. Each piece starts with AND, so the string can be added after the fixed
                // conditions as it is.
                string BetweenMonth2Semester = "";
                // The state filter is added only when a code is given. A null or empty EntFed
                // leaves all states in the result.
                if (!string.IsNullOrEmpty(EntFed))
                {
                    BetweenMonth2Semester = " AND R.ClaveEntFedSAT ='" + SqlLiteral(EntFed) + " '";
                }
                // Any semester value other than 1 or 2, including 0 or a negative number, falls
                // through to a full-year month range, which in practice filters nothing out.
                if (semestre != 1 && semestre != 2)
                {
                    BetweenMonth2Semester += " AND MONTH(M.FechaFacturacionSAT) BETWEEN 1 AND 12 ";

                }
                // Semester 1 keeps invoices dated January to June. The month is taken from
                // FechaFacturacionSAT, while the date range below uses the payment date, so both
                // conditions must hold.
                if (semestre == 1)
                {
                    BetweenMonth2Semester += " AND MONTH(M.FechaFacturacionSAT) BETWEEN 1 AND 6 ";

                }
                // Semester 2 keeps months 7 to 12. Exactly one of the three month ranges is ever
                // appended, because the three conditions do not overlap.
                if (semestre == 2)
                {
                    BetweenMonth2Semester += "AND MONTH(M.FechaFacturacionSAT) BETWEEN 7 AND 12 ";

                }


                // Every fragment ends with Environment.NewLine. This matters because several
                // fragments carry T-SQL "--" comments, and without the line break such a comment
                // would hide the rest of the statement from the server.
                string strQuery = " SELECT " + Environment.NewLine;
                // CanceladoSAT is shown as Cancelado for 1 and Vigente for 0. Like every CASE here
                // with no ELSE, any other value, including NULL, comes out as NULL.
                strQuery = strQuery + " Case M.CanceladoSAT " + Environment.NewLine;
                strQuery = strQuery + " when 1 then 'Cancelado' " + Environment.NewLine;
                strQuery = strQuery + " when 0 then 'Vigente' " + Environment.NewLine;
                strQuery = strQuery + " end " + Environment.NewLine;
                strQuery = strQuery + " as 'Estatus' " + Environment.NewLine;
                // CONVERT style 105 renders the date as dd-mm-yyyy text. Columns built this way
                // sort as strings in any grid, not as dates.
                strQuery = strQuery + " ,CONVERT(NVARCHAR(15) ,M.FECHACANCELACIONSAT,105) AS 'FECHACANCELACIONSAT' " + Environment.NewLine;
                // The version column is read from both tables. The receipt's one is aliased Compl
                // so that the two names do not clash in the result set.
                strQuery = strQuery + " ,R.VERSIONSAT as'Compl' " + Environment.NewLine;
                strQuery = strQuery + " ,M.VERSIONSAT " + Environment.NewLine;
                strQuery = strQuery + " ,M.ORIGENSAT " + Environment.NewLine;
                // Turns the payroll type letter into a label: O gives Ordinaria and E gives
                // Extraordinaria. Any other letter yields NULL.
                strQuery = strQuery + " , CASE R.TIPONOMINASAT " + Environment.NewLine;
                strQuery = strQuery + " WHEN 'O' " + Environment.NewLine;
                strQuery = strQuery + " THEN 'Ordinaria' " + Environment.NewLine;
                strQuery = strQuery + " WHEN 'E' " + Environment.NewLine;
                strQuery = strQuery + " THEN 'Extraordinaria' " + Environment.NewLine;
                strQuery = strQuery + " END " + Environment.NewLine;
                strQuery = strQuery + " AS TIPONOMINA " + Environment.NewLine;
                strQuery = strQuery + " ,M.UUIDSAT " + Environment.NewLine;
                strQuery = strQuery + " ,M.SERIESAT " + Environment.NewLine;
                strQuery = strQuery + " ,M.FOLIOSAT " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                strQuery = strQuery + " ,CONVERT(NVARCHAR(15) ,M.FECHAFACTURACIONSAT,105) AS 'FECHAFACTURACION' " + Environment.NewLine;
                strQuery = strQuery + " ,CONVERT(NVARCHAR(15),R.FECHAINICIALPAGOSAT,105) AS FECHAINICIALPAGOSAT " + Environment.NewLine;
                strQuery = strQuery + " ,CONVERT(NVARCHAR(15),R.FECHAFINALPAGOSAT,105) AS FECHAFINALPAGOSAT " + Environment.NewLine;
                strQuery = strQuery + " ,CONVERT(NVARCHAR(15),R.FECHAPAGOSAT,105) AS FECHAPAGOSAT " + Environment.NewLine;
                // Unlike the other dates, the stamping date is converted to a DATE type, not text,
                // so it keeps date sorting and formatting in the client.
                strQuery = strQuery + " ,CONVERT(DATE ,M.FECHATIMBRADOSAT) AS'FECHATIMBRADO' " + Environment.NewLine;
                strQuery = strQuery + " ,R.RFCPatronOrigenSAT " + Environment.NewLine;
                strQuery = strQuery + " ,M.RFCEMISORSAT " + Environment.NewLine;
                strQuery = strQuery + " ,M.RAZONSOCIALEMISORSAT " + Environment.NewLine;
                strQuery = strQuery + " ,M.LUGAREXPEDICIONSAT " + Environment.NewLine;
                // These two receiver columns are commented out in the SQL itself. The receiver RFC
                // is selected further down, among the employee columns.
                strQuery = strQuery + " --,M.RFCRECEPTORSAT " + Environment.NewLine;
                strQuery = strQuery + " --,M.RAZONSOCIALRECEPTORSAT " + Environment.NewLine;
                strQuery = strQuery + " ,M.FORMADEPAGOSAT " + Environment.NewLine;
                strQuery = strQuery + " ,M.METODODEPAGOSAT " + Environment.NewLine;
                strQuery = strQuery + " ,M.MONEDASAT " + Environment.NewLine;
                // The raw regime code is returned next to its description, so a code missing from
                // the CASE list still shows up even though its description is NULL.
                strQuery = strQuery + " ,R.TIPOREGIMENSAT " + Environment.NewLine;
                strQuery = strQuery + " ,case R.TIPOREGIMENSAT " + Environment.NewLine;
                strQuery = strQuery + " WHEN '02'THEN'Sueldos' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '03'THEN'Jubilados' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '04'THEN'Pensionados' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '05'THEN'Asimilados Miembros Sociedades Cooperativas Produccion' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '06'THEN'Asimilados Integrantes Sociedades Asociaciones Civiles' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '07'THEN'Asimilados Miembros consejos' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '08'THEN'Asimilados comisionistas' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '09'THEN'Asimilados Honorarios' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '10'THEN'Asimilados acciones' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '11'THEN'Asimilados otros' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '12'THEN'Jubilados o Pensionados' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '13'THEN'Indemnización o Separación' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '99'THEN'Otro Regimen' " + Environment.NewLine;
                strQuery = strQuery + " END " + Environment.NewLine;
                strQuery = strQuery + " AS 'Tipo_Regimen_Descripción' " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                // The subcontracting RFC is also used later to set NodoSubcontratacion.
                strQuery = strQuery + " ,R.SUBRFCLABORASAT " + Environment.NewLine;
                strQuery = strQuery + " ,R.REGISTROPATRONALSAT " + Environment.NewLine;
                strQuery = strQuery + " ,R.ClaveEntFedSAT " + Environment.NewLine;
                strQuery = strQuery + " ,R.NumEmpleadoSAT " + Environment.NewLine;
                strQuery = strQuery + " ,R.RazonSocialSAT " + Environment.NewLine;
                strQuery = strQuery + " ,M.RFCRECEPTORSAT " + Environment.NewLine;
                strQuery = strQuery + " ,R.NumSeguridadSocialSAT " + Environment.NewLine;
                strQuery = strQuery + " ,R.CURPSAT " + Environment.NewLine;
                strQuery = strQuery + " ,R.PERIODICIDADPAGOSAT " + Environment.NewLine;
                // Maps the two-digit payment frequency code to a label, using the same pattern as
                // the regime CASE: the raw code in one column, the text in the next.
                strQuery = strQuery + " ,case R.PERIODICIDADPAGOSAT " + Environment.NewLine;
                strQuery = strQuery + " WHEN '01'THEN'Diario' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '02'THEN'Semanal' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '03'THEN'Catorcenal' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '04'THEN'Quincenal' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '05'THEN'Mensual' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '06'THEN'Bimestral' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '07'THEN'Unidad obra' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '08'THEN'Comisión' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '09'THEN'Precio alzado' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '10'THEN'JDecenal' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '99'THEN'Otra Periodicidad' " + Environment.NewLine;
                strQuery = strQuery + " END " + Environment.NewLine;
                strQuery = strQuery + " AS 'Tipo_Periodicidad_Descripción' " + Environment.NewLine;
                strQuery = strQuery + " ,R.SalarioBaseCotAporSAT " + Environment.NewLine;
                strQuery = strQuery + " ,R.SalarioDiarioIntegradoSAT " + Environment.NewLine;
                // The start date of the employment relationship is formatted with style 105, like
                // the other payment dates.
                strQuery = strQuery + " ,CONVERT(NVARCHAR(15),R.FechaInicioRelLaboralSAT,105) AS FechaInicioRelLaboral " + Environment.NewLine;
                strQuery = strQuery + " ,R.AntiguedadSAT " + Environment.NewLine;
                strQuery = strQuery + " ,R.TipoContratoSAT " + Environment.NewLine;
                // Contract type code to description. The codes are compared as strings, so a
                // stored value without a leading zero would not match and would give NULL.
                strQuery = strQuery + " ,case R.TipoContratoSAT " + Environment.NewLine;
                strQuery = strQuery + " WHEN '01'THEN'Contrato de trabajo por tiempo indeterminado' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '02'THEN'Contrato de trabajo para obra determinada' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '03'THEN'Contrato de trabajo por tiempo determinado' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '04'THEN'Contrato de trabajo por temporada' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '05'THEN'Contrato de trabajo sujeto a prueba' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '06'THEN'Contrato de trabajo con capacitación inicial' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '07'THEN'Modalidad de contratación por pago de hora laborada' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '08'THEN'Modalidad de trabajo por comisión laboral' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '09'THEN'Modalidades de contratación donde no existe relación de trabajo' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '10'THEN'Jubilación, pensión, retiro.' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '99'THEN'Otro contrato' " + Environment.NewLine;
                strQuery = strQuery + " END " + Environment.NewLine;
                strQuery = strQuery + " AS 'Tipo_Contrato_Descripción' " + Environment.NewLine;
                strQuery = strQuery + " ,R.SindicalizadoSAT " + Environment.NewLine;
                strQuery = strQuery + " ,R.TipoJornadaSAT " + Environment.NewLine;
                // Workday type description, using the same code-to-label pattern.
                strQuery = strQuery + " , case R.TipoJornadaSAT " + Environment.NewLine;
                strQuery = strQuery + " WHEN '01'THEN'Diurna' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '02'THEN'Nocturna' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '03'THEN'Mixta' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '04'THEN'Por hora' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '05'THEN'Reducida' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '06'THEN'Continuada' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '07'THEN'Partida' " + Environment.NewLine;
                strQuery = strQuery + " WHEN '08'THEN'Por turnos' " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                strQuery = strQuery + " WHEN '99'THEN'Otra Jornada' " + Environment.NewLine;
                strQuery = strQuery + " end " + Environment.NewLine;
                strQuery = strQuery + " As 'Tipo_Jornada_Descripcion' " + Environment.NewLine;
                strQuery = strQuery + " ,R.BancoSAT " + Environment.NewLine;
                // The voucher totals are renamed to the report's own terms: subtotal as
                // PERCEPCIONES, discount as DEDUCCIONES and total as NETO. They are header values,
                // repeated on every detail row of the same voucher.
                strQuery = strQuery + " ,M.SUBTOTALSAT AS PERCEPCIONES " + Environment.NewLine;
                strQuery = strQuery + " ,M.DESCUENTOSAT AS DEDUCCIONES " + Environment.NewLine;
                strQuery = strQuery + " ,M.TOTALSAT AS NETO " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                strQuery = strQuery + " ,M.TIPOCAMBIOSAT " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                strQuery = strQuery + " ,R.SERIES_FOLIOSSAT " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                strQuery = strQuery + " ,R.TIPOMOVIMIENTOSAT " + Environment.NewLine;
                strQuery = strQuery + " ,R.DEPARTAMENTOSAT " + Environment.NewLine;
                strQuery = strQuery + " ,R.PUESTOSAT " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                strQuery = strQuery + " ,R.RIESGOPUESTOSAT " + Environment.NewLine;
                // RIESGOPUESTOSAT is compared with numeric literals here, unlike the quoted codes
                // above, so SQL Server converts the column to a number when it compares.
                strQuery = strQuery + " ,CASE R.RIESGOPUESTOSAT " + Environment.NewLine;
                strQuery = strQuery + " WHEN 1 THEN 'CLASE I' " + Environment.NewLine;
                strQuery = strQuery + " WHEN 2 THEN 'CLASE II' " + Environment.NewLine;
                strQuery = strQuery + " WHEN 3 THEN 'CLASE III' " + Environment.NewLine;
                strQuery = strQuery + " WHEN 4 THEN 'CLASE IV' " + Environment.NewLine;
                strQuery = strQuery + " WHEN 5 THEN 'CLASE V' " + Environment.NewLine;
                strQuery = strQuery + " WHEN 99 THEN 'NO APLICA' " + Environment.NewLine;
                strQuery = strQuery + " END " + Environment.NewLine;
                strQuery = strQuery + " AS 'RIESGOPUESTOSAT_DESCRIPCION' " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                strQuery = strQuery + " ,R.OtroPagoImporteSAT " + Environment.NewLine;
                strQuery = strQuery + " ,R.OtroPagoSubsidioCausadoSAT " + Environment.NewLine;
                // Subsidio_Anexo8 holds the caused subsidy only on other-payment rows (movement
                // type O) whose other-payment type is 002. It is NULL on every other row.
                strQuery = strQuery + " ,case  " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoOtroPagosat ='002' and R.TipoMovimientoSAt ='O' " + Environment.NewLine;
                strQuery = strQuery + " then R.otropagoSubsidioCausadosat " + Environment.NewLine;
                strQuery = strQuery + " end AS'Subsidio_Anexo8' " + Environment.NewLine;
                strQuery = strQuery + " ,R.CompensacionSaldoAFavorSAT " + Environment.NewLine;
                strQuery = strQuery + " ,R.CompensacionAnioSAT  " + Environment.NewLine;
                // NodoHrsExtra is Si only on overtime rows (movement type H) whose perception type
                // is 019. It is not tied to the overtime type code checked in the columns that
                // follow.
                strQuery = strQuery + " ,case " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoPercepcion_DeduccionSAT ='019' and R.tipoMovimientoSAT ='H'  " + Environment.NewLine;
                strQuery = strQuery + " then 'Si' " + Environment.NewLine;
                strQuery = strQuery + " end AS 'NodoHrsExtra' " + Environment.NewLine;
                strQuery = strQuery + " ,case " + Environment.NewLine;
                // Catches overtime rows whose type is none of 01, 02 or 03. If TipoHorasExtraSAT
                // is NULL, NOT IN evaluates to unknown, so the amount is NULL rather than shown
                // here.
                strQuery = strQuery + " when R.TipoHorasExtraSAT not in('01','02','03')  and  R.tipoMovimientoSAT ='H' " + Environment.NewLine;
                strQuery = strQuery + " then R.importePagadoHorasExtraSAT " + Environment.NewLine;
                strQuery = strQuery + " end As 'Importe_Horas_Extras_Sin_Especificar' " + Environment.NewLine;
                // This group and the two that follow split overtime by type code: 03 goes to the
                // simple columns, 01 to the double ones and 02 to the triple ones. Each sets days,
                // hours and amount. They use ELSE 0, so rows that do not match show zero, unlike
                // the NULL of the other CASE columns.
                strQuery = strQuery + " ----Horas Extras simples " + Environment.NewLine;
                strQuery = strQuery + " ,CASE  " + Environment.NewLine;
                strQuery = strQuery + " when R.tipoMovimientoSAT ='H' and R.TipoHorasExtraSAT = '03' " + Environment.NewLine;
                strQuery = strQuery + " then R.DiasHorasExtraSAT  " + Environment.NewLine;
                strQuery = strQuery + " else 0 " + Environment.NewLine;
                strQuery = strQuery + " end As 'Dias_Horas_Extras_Simples' " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.tipoMovimientoSAT ='H' and R.TipoHorasExtraSAT = '03' " + Environment.NewLine;
                strQuery = strQuery + " then R.HorasExtraSAt " + Environment.NewLine;
                strQuery = strQuery + " else 0 " + Environment.NewLine;
                strQuery = strQuery + " end As 'Horas_Extras_Simples' " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.tipoMovimientoSAT ='H' and R.TipoHorasExtraSAT = '03' " + Environment.NewLine;
                strQuery = strQuery + " then R.importePagadoHorasExtraSAT " + Environment.NewLine;
                strQuery = strQuery + " else 0 " + Environment.NewLine;
                strQuery = strQuery + " end As 'Importe_Horas_Extras_Simples' " + Environment.NewLine;
                // The label repeats the one above, but this group reads type 01 and fills the
                // Dobles columns.
                strQuery = strQuery + " ----Horas Extras simples " + Environment.NewLine;
                strQuery = strQuery + " ,CASE  " + Environment.NewLine;
                strQuery = strQuery + " when R.tipoMovimientoSAT ='H' and R.TipoHorasExtraSAT = '01' " + Environment.NewLine;
                strQuery = strQuery + " then R.DiasHorasExtraSAT  " + Environment.NewLine;
                strQuery = strQuery + " else 0 " + Environment.NewLine;
                strQuery = strQuery + " end As 'Dias_Horas_Extras_Dobles' " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.tipoMovimientoSAT ='H' and R.TipoHorasExtraSAT = '01' " + Environment.NewLine;
                strQuery = strQuery + " then R.HorasExtraSAt " + Environment.NewLine;
                strQuery = strQuery + " else 0 " + Environment.NewLine;
                strQuery = strQuery + " end As 'Horas_Extras_Dobles' " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.tipoMovimientoSAT ='H' and R.TipoHorasExtraSAT = '01' " + Environment.NewLine;
                strQuery = strQuery + " then R.importePagadoHorasExtraSAT " + Environment.NewLine;
                strQuery = strQuery + " else 0 " + Environment.NewLine;
                strQuery = strQuery + " end As 'Importe_Horas_Extras_Dobles' " + Environment.NewLine;
                // Type 02 fills the Triples columns.
                strQuery = strQuery + " ----Horas Extras Tribles " + Environment.NewLine;
                strQuery = strQuery + " ,CASE  " + Environment.NewLine;
                strQuery = strQuery + " when R.tipoMovimientoSAT ='H' and R.TipoHorasExtraSAT = '02' " + Environment.NewLine;
                strQuery = strQuery + " then R.DiasHorasExtraSAT  " + Environment.NewLine;
                strQuery = strQuery + " else 0 " + Environment.NewLine;
                strQuery = strQuery + " end As 'Dias_Horas_Extras_Triples' " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.tipoMovimientoSAT ='H' and R.TipoHorasExtraSAT = '02' " + Environment.NewLine;
                strQuery = strQuery + " then R.HorasExtraSAt " + Environment.NewLine;
                strQuery = strQuery + " else 0 " + Environment.NewLine;
                strQuery = strQuery + " end As 'Horas_Extras_Triples' " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.tipoMovimientoSAT ='H' and R.TipoHorasExtraSAT = '02' " + Environment.NewLine;
                strQuery = strQuery + " then R.importePagadoHorasExtraSAT " + Environment.NewLine;
                strQuery = strQuery + " else 0 " + Environment.NewLine;
                strQuery = strQuery + " end As 'Importe_Horas_Extras_Triples' " + Environment.NewLine;
                // NodoIncapacidades checks only that the disability day count is above zero. It
                // does not check the movement type, so any row carrying days is flagged.
                strQuery = strQuery + " ,Case  " + Environment.NewLine;
                strQuery = strQuery + " when R.diasIncapacidadsat >0 " + Environment.NewLine;
                strQuery = strQuery + " then 'Si' " + Environment.NewLine;
                strQuery = strQuery + " end AS 'NodoIncapacidades' " + Environment.NewLine;
                // These pairs give the days and amount for each disability type, 1 to 4, and only
                // on rows with movement type I. TipoIncapacidadSAT is compared with numbers.
                strQuery = strQuery + " ----Dias incapacidad " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoMovimientoSAT ='I' and R.TipoIncapacidadSAT = 1 " + Environment.NewLine;
                strQuery = strQuery + " then R.DiasIncapacidadSAT " + Environment.NewLine;
                strQuery = strQuery + " end AS 'Dias_Incapacidad_Riesgo_de_trabajo' " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoMovimientoSAT ='I' and R.TipoIncapacidadSAT = 1 " + Environment.NewLine;
                strQuery = strQuery + " then R.ImporteMonetarioSAT " + Environment.NewLine;
                strQuery = strQuery + " end AS 'Importe_Incapacidad_Riesgo_de_trabajo' " + Environment.NewLine;
                strQuery = strQuery + " ------- " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoMovimientoSAT ='I' and R.TipoIncapacidadSAT = 2 " + Environment.NewLine;
                strQuery = strQuery + " then R.DiasIncapacidadSAT " + Environment.NewLine;
                strQuery = strQuery + " end AS 'Dias_Incapacidad_Enfermedad_en_general' " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoMovimientoSAT ='I' and R.TipoIncapacidadSAT = 2 " + Environment.NewLine;
                strQuery = strQuery + " then R.ImporteMonetarioSAT " + Environment.NewLine;
                strQuery = strQuery + " end AS 'Importe_Incapacidad_Enfermedad_en_general' " + Environment.NewLine;
                strQuery = strQuery + " ------- " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoMovimientoSAT ='I' and R.TipoIncapacidadSAT = 3 " + Environment.NewLine;
                strQuery = strQuery + " then R.DiasIncapacidadSAT " + Environment.NewLine;
                strQuery = strQuery + " end AS 'Dias_Incapacidad_Maternidad' " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoMovimientoSAT ='I' and R.TipoIncapacidadSAT = 3 " + Environment.NewLine;
                strQuery = strQuery + " then R.ImporteMonetarioSAT " + Environment.NewLine;
                strQuery = strQuery + " end AS 'Importe_Incapacidad_Maternidad' " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoMovimientoSAT ='I' and R.TipoIncapacidadSAT = 4 " + Environment.NewLine;
                strQuery = strQuery + " then R.DiasIncapacidadSAT " + Environment.NewLine;
                strQuery = strQuery + " end AS 'Dias_Incapacidad_Cuidados_Médicos' " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoMovimientoSAT ='I' and R.TipoIncapacidadSAT = 4 " + Environment.NewLine;
                strQuery = strQuery + " then R.ImporteMonetarioSAT " + Environment.NewLine;
                strQuery = strQuery + " end AS 'Importe_Incapacidad_Cuidados_Médicos' " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                // The subcontracting flag is Si whenever the subcontracting RFC is not null, even
                // when it holds an empty string.
                strQuery = strQuery + "  ,CASE  " + Environment.NewLine;
                strQuery = strQuery + "  when R.SubRFCLaboraSAT is not null then 'Si' " + Environment.NewLine;
                strQuery = strQuery + "  end AS 'NodoSubcontratacion' " + Environment.NewLine;
                // The pension flag is Si only on rows with movement type J.
                strQuery = strQuery + "  ,CASE R.TIPOMOVIMIENTOSAT " + Environment.NewLine;
                strQuery = strQuery + "  WHEN 'J' THEN 'Si' " + Environment.NewLine;
                strQuery = strQuery + "  end AS 'NodoJubilPensi' " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;

                // The five separation columns are filled only on rows with movement type S. On all
                // other rows they are NULL.
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoMovimientoSAT ='S' " + Environment.NewLine;
                strQuery = strQuery + " then 'Si' " + Environment.NewLine;
                strQuery = strQuery + " end AS 'NodoSeparacion' " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoMovimientoSAT ='S' " + Environment.NewLine;
                strQuery = strQuery + " then R.SepTotalPagadoSat " + Environment.NewLine;
                strQuery = strQuery + " end AS 'SepTotalPagado' " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoMovimientoSAT ='S' " + Environment.NewLine;
                strQuery = strQuery + " then R.SepNumAniosServicioSAT " + Environment.NewLine;
                strQuery = strQuery + " end AS 'SepNumAniosServicio' " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoMovimientoSAT ='S' " + Environment.NewLine;
                // The trailing "--" text is an SQL comment. The NewLine added to this fragment
                // ends it, so the END on the next fragment is still read.
                strQuery = strQuery + " then R.SepIngresoAcumulableSAT --Separación Ingreso Acumulable " + Environment.NewLine;
                strQuery = strQuery + " end AS 'SepIngresoAcumlable' " + Environment.NewLine;
                strQuery = strQuery + " ,CASE " + Environment.NewLine;
                strQuery = strQuery + " when R.TipoMovimientoSAT ='S' " + Environment.NewLine;
                strQuery = strQuery + " then R.SepIngresoNoAcumulableSAT --Separación Ingreso Acumulable " + Environment.NewLine;
                // The alias names here are used as written, so any code that reads these result
                // columns must use the same spelling.
                strQuery = strQuery + " end AS 'SepIngresoNoAcumlable' --Separación Ingreso No Acumulable " + Environment.NewLine;
                // ISNULL turns missing day counts into 0 for every row, whatever the movement
                // type.
                strQuery = strQuery + "  ,ISNULL(R.NUMDIASPAGADOSSAT,0) AS NUMDIASPAGADOSSAT " + Environment.NewLine;
                // CLAVECONCEPTO merges two code columns into one. Perception and deduction rows
                // (P, D) take their type code, other-payment rows (O) take the other-payment type,
                // and any other movement type gets NULL.
                strQuery = strQuery + " ,(CASE R.TIPOMOVIMIENTOSAT " + Environment.NewLine;
                strQuery = strQuery + "        WHEN 'P' THEN R.TIPOPERCEPCION_DEDUCCIONSAT " + Environment.NewLine;
                strQuery = strQuery + "        WHEN 'D' THEN R.TIPOPERCEPCION_DEDUCCIONSAT " + Environment.NewLine;
                strQuery = strQuery + "        WHEN 'O' THEN R.TIPOOTROPAGOSAT " + Environment.NewLine;
                strQuery = strQuery + "   END) AS CLAVECONCEPTO " + Environment.NewLine;
                // Same merge for the concept text, taken from the other-payment concept column on
                // O rows.
                strQuery = strQuery + " ,(CASE R.TIPOMOVIMIENTOSAT " + Environment.NewLine;
                strQuery = strQuery + "        WHEN 'P' THEN R.CONCEPTOSAT " + Environment.NewLine;
                strQuery = strQuery + "       WHEN 'D' THEN R.CONCEPTOSAT " + Environment.NewLine;
                strQuery = strQuery + "        WHEN 'O' THEN R.OTROPAGOCONCEPTOSAT " + Environment.NewLine;
                strQuery = strQuery + "   END) AS CONCEPTOSAT " + Environment.NewLine;
                // The description comes from the catalog joined for that movement type: TP for P
                // and TD for D. O rows get NULL here, because neither catalog join matches them.
                strQuery = strQuery + "  ,(CASE R.TIPOMOVIMIENTOSAT " + Environment.NewLine;
                strQuery = strQuery + "        WHEN 'P' THEN TP.DESCRIPCION " + Environment.NewLine;
                strQuery = strQuery + "        WHEN 'D' THEN TD.DESCRIPCION " + Environment.NewLine;
                strQuery = strQuery + "   END) AS DESCRIPCION " + Environment.NewLine;
                // The taxed amount is defaulted to 0 for every row, while the taxed column further
                // down is only set on P rows and is not defaulted.
                strQuery = strQuery + "  ,ISNULL(R.IMPORTEGRAVADOSAT,0) AS IMPORTEGRAVADOSAT " + Environment.NewLine;
                // The exempt amount follows the movement type. On O rows it is the other-payment
                // amount, so this column mixes two kinds of figures, and an importer must tell
                // them apart by TIPOMOVIMIENTOSAT.
                strQuery = strQuery + " ,(CASE R.TIPOMOVIMIENTOSAT " + Environment.NewLine;
                strQuery = strQuery + "       WHEN 'P' THEN ISNULL(R.IMPORTEEXENTOSAT,0)  " + Environment.NewLine;
                strQuery = strQuery + "        WHEN 'D' THEN ISNULL(R.IMPORTEEXENTOSAT,0) " + Environment.NewLine;
                strQuery = strQuery + "        WHEN 'O' THEN ISNULL(R.OTROPAGOIMPORTESAT,0) " + Environment.NewLine;
                strQuery = strQuery + "   END) AS IMPORTEEXENTOSAT " + Environment.NewLine;
                strQuery = strQuery + " ,ISNULL(R.DEDUCCIONIMPORTESAT,0) AS DEDUCCIONIMPORTESAT ,R.CLAVESAT,COMPENSACIONREMANENTESALFAVSAT,R.SEPTOTALPAGADOSAT ,R.SEPULTIMOSUELDOMENSORDSAT " + Environment.NewLine;
                // IMPORTEGRAVADO and IMPORTEEXENTO repeat the amounts for perception rows only,
                // without ISNULL, so a stored NULL stays NULL here.
                strQuery = strQuery + " ,CASE TIPOMOVIMIENTOSAT " + Environment.NewLine;
                strQuery = strQuery + " WHEN 'P' " + Environment.NewLine;
                strQuery = strQuery + " THEN R.IMPORTEGRAVADOSAT " + Environment.NewLine;
                strQuery = strQuery + " END AS 'IMPORTEGRAVADO' " + Environment.NewLine;
                strQuery = strQuery + " ,CASE TIPOMOVIMIENTOSAT " + Environment.NewLine;
                strQuery = strQuery + " WHEN 'P' " + Environment.NewLine;
                strQuery = strQuery + " THEN R.IMPORTEEXENTOSAT " + Environment.NewLine;
                strQuery = strQuery + " END AS 'IMPORTEEXENTO' " + Environment.NewLine;
                // The exempt amount is counted as the pension total only for perception rows with
                // type 023.
                strQuery = strQuery + " ,CASE  WHEN R.TIPOPERCEPCION_DEDUCCIONSAT = '023' AND R.TIPOMOVIMIENTOSAT='P' THEN  R.IMPORTEEXENTOSAT END AS 'Total_Jubilación_Pension_Retiro' " + Environment.NewLine;
                // Withheld taxes come from deduction rows with type 002, taking the deduction
                // amount.
                strQuery = strQuery + " ,CASE  WHEN R.TIPOPERCEPCION_DEDUCCIONSAT = '002' AND R.TIPOMOVIMIENTOSAT='D' THEN  R.DEDUCCIONIMPORTESAT END AS 'Total_Impuestos_Retenidos' " + Environment.NewLine;
                // TotalSueldoSAT adds the taxed and exempt amounts of each perception row whose
                // type is outside the listed five. If either amount is NULL the sum is NULL,
                // because the operands are not wrapped in ISNULL.
                strQuery = strQuery + " ,Case when R.tipoPercepcion_deduccionsat not in ('022', '023', '025', '039', '044' )and R.tipoMovimientoSat = 'P' then (R.importeGravadosat +R.importeExentoSat) end as TotalSueldoSAT " + Environment.NewLine;
                // The separation total uses the same sum for types 022, 023 and 025. These three
                // codes are also among those left out of TotalSueldoSAT, so a row falls into at
                // most one of the two totals.
                strQuery = strQuery + " ,case when R.tipoPercepcion_deduccionsat in ('022', '023', '025') and R.tipoMovimientoSat = 'P' then (R.importeGravadosat +R.importeExentoSat) end  As TotalSeparacionIndemnizacionsSAT " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                strQuery = strQuery + "  " + Environment.NewLine;
                // M is the master table for each voucher. Its name is fixed, unlike DT and R,
                // which come from GetHeaderTableName.
                strQuery = strQuery + " FROM " + DBData + "GMAESTRASAT M  " + Environment.NewLine;
                // Inner joins keep only master rows that have a voucher row and at least one
                // receipt row. Each receipt row produces its own output row, with the header
                // columns repeated.
                strQuery = strQuery + " 		  INNER JOIN " + DBData + nomTablaComprobanteGNomina + "  DT ON DT.IDgMAESTRASAT = M.NUM_DOC " + Environment.NewLine;
                strQuery = strQuery + "         INNER JOIN " + DBData + nomTablaRecibos + " R ON R.ComprobanteIdSAT = DT.Num_Doc --GRECIBOSSAT " + Environment.NewLine;
                // The catalog joins match only when the movement type fits: P for TP and D for TD.
                // Catalog rows with no matching receipt produce rows whose M columns are NULL, and
                // the WHERE clause below removes them.
                strQuery = strQuery + " 		FULL OUTER join " + DBData + "tipoPercepcion TP ON  R.TIPOPERCEPCION_DEDUCCIONSAT = TP.CLAVE AND R.TIPOMOVIMIENTOSAT ='P' " + Environment.NewLine;
                strQuery = strQuery + " 		FULL OUTER join " + DBData + "tipoDeduccion TD ON  R.TIPOPERCEPCION_DEDUCCIONSAT = TD.CLAVE AND R.TIPOMOVIMIENTOSAT ='D' " + Environment.NewLine;
                // M.NUM_DOC > 0 is false for NULL, so this also drops any row that comes only from
                // the FULL OUTER JOINs.
                strQuery = strQuery + " WHERE(M.NUM_DOC > 0) " + Environment.NewLine; 
                // Only records with this exact origin text are kept, including the accented
                // letter, so the column's collation decides whether a stored value written
                // differently still matches.
                strQuery = strQuery + "        AND M.ORIGENSAT = 'RECIBOS DE NÓMINA' " + Environment.NewLine;
                // The payment date is cast to date before the comparison, so any time of day on
                // the stored value is ignored and both bounds are inclusive whole days.
                strQuery = strQuery + " 	   and  Convert (date, m.fechaPagosat) between '" + SqlLiteral(FhaIni) + "' and '" + SqlLiteral(FhaFin) + "' " + Environment.NewLine;
                // The optional state and month conditions go last. Each starts with AND, so
                // together they continue the WHERE clause.
                strQuery = strQuery + " 	   " + BetweenMonth2Semester + " " + Environment.NewLine;
                return strQuery;
            }
            catch (Exception)
            {

                // A bare throw rethrows the original exception and keeps its stack trace for the
                // caller.
                throw;
            }

        }


    }




}
