/*
 * Builds SQL text for a worker report and a payroll-per-worker report, and reads RFC lists from
 * catalogue books. Each method creates its own CLS_MAESTRA to resolve book names to physical
 * header tables. The two report methods return the query string without running it, and they
 * return an empty string when either table they need is not found. GetRFCsFromBooks does run its
 * query, using the connection string held by the CLS_MAESTRA it created, because this class holds
 * no connection string of its own.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    internal class CLS_Trabajadores_DAL
    {
        /// <summary>
        /// Payroll receipt book, joined as alias R in both reports.
        /// </summary>
        public const string BookName = "gRecibosSAT";

        /// <summary>
        /// Worker book, left-joined as alias T by RFC in the worker report.
        /// </summary>
        public const string BookName2 = "eTrabajador";

        /// <summary>
        /// Invoice header book, copied into #COMPROBANTES in the payroll report.
        /// </summary>
        public const string BookName3 = "gComprobanteSATENC";

        public string GetConsultaReporteTrabajadores()
        {
            string gRecibosSAT = string.Empty;
            string tarjrabaj = string.Empty;
            string sqlstr = "";

            try
            {
                CLS_gMaestraInfo MaestraInfo = new CLS_gMaestraInfo();

                // ConnectionString is not set on this CLS_MAESTRA, unlike the instance in
                // CLS_SucursalDAL.
                CLS_MAESTRA MaestraDAL = new CLS_MAESTRA();
                gRecibosSAT = MaestraDAL.GetHeaderTableName(CLS_Trabajadores_DAL.BookName);
                tarjrabaj = MaestraDAL.GetHeaderTableName(CLS_Trabajadores_DAL.BookName2);

                // If either book has no table, sqlstr stays empty and the caller receives an empty
                // string.
                if (!string.IsNullOrEmpty(gRecibosSAT) && !string.IsNullOrEmpty(tarjrabaj))
                {
                    // The left join keeps receipts that have no matching worker record, with a
                    // null T.NUM_DOC. DISTINCT collapses repeated receipts that carry the same
                    // employee data into one row. The join to gMaestraSAT contributes no selected
                    // column.
                    sqlstr = string.Format("Select Distinct T.NUM_DOC,R.NumEmpleadoSAT AS [No EMPLEADO],R.RFCSAT AS [RFC],R.RazonSocialSAT AS [NOMBRE],R.CURPSAT AS [CURP]," +
                        "R.NumSeguridadSocialSAT AS [NSS],R.TipoRegimenSAT AS [TIPO REGIMEN],R.RiesgoPuestoSAT AS [RIESGO PUESTO]," +
                        "R.DepartamentoSAT AS [DEPTO EMPLEADO],R.PuestoSAT AS [PUESTO],R.RegistroPatronalSAT AS [REGISTRO PATRONAL],R.TipoContratoSAT AS [TIPO CONTRATO]," +
                        "R.TipoJornadaSAT AS [TIPO JORNADA],R.PeriodicidadPagoSAT AS [PERIODICIDAD] From {0} R left outer join {1} T on R.RFCSAT = T.RFC " +
                        "LEFT OUTER JOIN gMaestraSAT gM ON R.RFCSAT = gM.RFCReceptorSAT Where R.Num_Doc > 0 Order By R.RazonSocialSAT ASC;", gRecibosSAT, tarjrabaj);
                }
            }
            catch (Exception ex)
            {
                // Only the message is carried forward, and the exception type becomes plain
                // Exception.
                throw new Exception(ex.Message);
            }
            return sqlstr;
        }

        public string GetConsultaReporteNominaXTrabajador()
        {
            string GComprobante = string.Empty;
            string gRecibosSAT = string.Empty;
            string sqlstr = "";

            try
            {
                CLS_gMaestraInfo MaestraInfo = new CLS_gMaestraInfo();

                CLS_MAESTRA MaestraDAL = new CLS_MAESTRA();
                gRecibosSAT = MaestraDAL.GetHeaderTableName(CLS_Trabajadores_DAL.BookName);
                GComprobante = MaestraDAL.GetHeaderTableName(CLS_Trabajadores_DAL.BookName3);

                if (!string.IsNullOrEmpty(gRecibosSAT) && !string.IsNullOrEmpty(GComprobante))
                {
                    // This is one batch of statements. First, invoices with positive NUM_DOC are
                    // copied, together with their master's CLAVENOMINASAT, into the temp table
                    // #COMPROBANTES. Next, receipts are matched to those invoices by that key and
                    // filtered by @RFC, which the caller must bind; IN with one parameter compares
                    // against a single value. Finally, the temp table is dropped.
                    sqlstr = string.Format("SELECT C.NUM_DOC AS [IDCOMPROBANTE], M.NUM_DOC AS [IDMAESTRA],C.EmisorRazonSocialSAT AS [NOMBRE_EMPRESA], C.EmisorRFCSAT AS [RFC_EMPRESA],C.SerieSAT AS [SERIE],C.FOLIOSAT AS [FOLIO],C.FechaTimbradoSAT AS [FECHATIMBRADO],C.UUIDSAT AS [UUID], C.SATNoCertificadoSAT AS [CERTIFICADOSAT], C.SelloCFDSAT AS [SELLODIGITAL], C.SATSelloSAT AS [SELLOSAT], M.CLAVENOMINASAT AS [CLAVENOMINASAT], EmisorCalleSAT AS [CALLE_EXP], EmisorNoExteriorSAT AS [NOEXTERIOR_EXP], EmisorColoniaSAT AS [COLONIA_EXP], EmisorMunicipioSAT AS [MUNICIPIO_EXP], EmisorCodigoPostalSAT AS [CP_EXP], EmisorEstadoSAT AS [ESTADO_EXP], EmisorPaisSAT AS [PAIS_EXP], C.CANTIDADCONLETRASAT AS [TOTALENLETRAS], C.TotalSAT AS [TOTAL] " +
                        "INTO #COMPROBANTES FROM {0} C INNER JOIN gMaestraSAT M ON C.IDGMAESTRASAT=M.NUM_DOC  WHERE C.NUM_DOC > 0 SELECT C.IDMAESTRA AS [ID], R.NumEmpleadoSAT AS [No EMPLEADO], R.RazonSocialSAT AS [NOMBRE], R.ConceptoPagoSAT AS [CONCEPTO PAGO], R.FechaPagoSAT AS [FECHA PAGO] " +
                        ", C.TOTAL, C.CLAVENOMINASAT AS [CLAVE NOMINA], R.NumDiasPagadosSAT AS [No DIAS PAGADOS], R.FechaInicialPagoSAT AS [FECHA INICIAL PAGO], R.FechaFinalPagoSAT AS [FECHA FINAL PAGO] " +
                        "FROM #COMPROBANTES C INNER JOIN {1} R ON C.CLAVENOMINASAT=R.CLAVENOMINASAT WHERE R.NUM_DOC>0 AND R.RFCSAT IN (@RFC) " +
                        "GROUP BY C.IDMAESTRA, R.NumEmpleadoSAT,R.RazonSocialSAT, R.ConceptoPagoSAT, R.FechaPagoSAT, C.TOTAL, C.CLAVENOMINASAT, R.NumDiasPagadosSAT, R.FechaInicialPagoSAT, R.FechaFinalPagoSAT " +
                        "DROP TABLE #COMPROBANTES;", GComprobante, gRecibosSAT);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return sqlstr;
        }

        /// <summary>
        /// The distinct RFCs of the chosen catalogue books (clients, suppliers, employees), in one
        /// RFC column; a book that has no table yet adds none.
        /// </summary>
        public System.Data.DataTable GetRFCsFromBooks(bool GetClients, bool GetSuppliers, bool GetEmployees)
        {
            CLS_MAESTRA MaestraDAL = new CLS_MAESTRA();
            var selects = new System.Collections.Generic.List<string>();
            // Pairs each flag with its catalogue book name, in the order clients, suppliers,
            // employees.
            foreach (var book in new[] { (GetClients, CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client.BookName),
                                         (GetSuppliers, CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL.BookName),
                                         (GetEmployees, CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL.BookName) })
            {
                // A book whose flag is false is skipped without a lookup. A book whose header
                // table name comes back empty also adds no SELECT.
                string table = book.Item1 ? MaestraDAL.GetHeaderTableName(book.Item2) : string.Empty;
                // Each branch excludes rows whose RFC is NULL or empty.
                if (!string.IsNullOrEmpty(table)) selects.Add(string.Format("SELECT RFC FROM {0} WHERE ISNULL(RFC,'') <> ''", table));
            }
            // If no book is chosen or no table is found, an empty DataTable with no columns is
            // returned and the database is not queried.
            if (selects.Count == 0) return new System.Data.DataTable();
            // UNION removes RFCs that repeat within a book or across books, and the single ORDER
            // BY sorts the combined result. Example: clients {A, B} and suppliers {B} give A, B.
            return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(string.Join(" UNION ", selects) + " ORDER BY RFC", MaestraDAL.ConnectionString);
        }
    }
}
