/*
 * Reads CFDI invoice data from SQL Server and picks one of two table families by the
 * InvoicesModule value, UsiControl or any other. Each base table name goes through
 * CLS_MAESTRA.GetHeaderTableName before use, and a name that resolves to empty makes the method
 * skip its query. Four methods run queries and return data. GetFacturasGuardataAndAuditaNET and
 * GetPagosGuardataAndAuditaNET only return SQL text for a caller to run. The only shared state is
 * ConnectionString, which GetRelatedInvoicesCallBack ignores in favour of its own connection
 * argument. Failures come back as null in some methods and as a rethrown Exception in others.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Comprobantes
{
    /// <summary>
    /// Status for method: Codified
    /// </summary>
    public class ComprobantesDAL
    {
        /// <summary>
        /// Connection string
        /// </summary>
        private string _ConnectionString;
        /// <summary>
        /// Send connection string for data access
        /// </summary>
        public string ConnectionString
        {
            // Every method except GetRelatedInvoicesCallBack gives this value to its CLS_MAESTRA
            // instance, and the ones that run a query also pass it to SqlHelper. It stays null
            // unless the constructor finds a non-empty SystemConnectionString or a caller sets it.
            get { return _ConnectionString; }
            // The setter does no check, so a null or empty value reaches the next query unchanged.
            set { _ConnectionString = value; }
        }
        /// <summary>
        /// Default constructor
        /// </summary>
        public ComprobantesDAL()
        {
            //Establece la conexión que se utilizará para la conexión al motor de datos, Se crean las instancias a la capa de ACESOS A DATOS.
            if (!string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
        }

        /// <summary>
        /// Name of CFDIJetta Documents table
        /// </summary>
        private string NombreTablaCFDIJettaCompFiscalD = "CFDIJetta_Comprob_Fiscal_D";

        /// <summary>
        /// Name of Jetta CFDI Documents table
        /// </summary>
        private string NombreTablaJettaCFDIComprobFiscalD = "Jetta_CFDI_Comprob_Fiscal_D";

        /// <summary>
        /// Name of CFDIJetta Documents table
        /// </summary>
        private string NombreTablaCFDIJettaCompFiscalC = "CFDIJetta_Comprob_Fiscal_C";

        /// <summary>
        /// Name of Jetta CFDI Documents table
        /// </summary>
        private string NombreTablaJettaCFDIComprobFiscalC = "Jetta_CFDI_Comprob_Fiscal_C";

        /// <summary>
        /// Name of Jetta CFDI Documents related table
        /// </summary>
        private string NombreTablaJettaCFDIComprobFiscalTimbrado = "Jetta_CFDI_Comprob_Fiscal_Timbrado";

        /// <summary>
        /// Name of Jetta CFDI Documents datails table
        /// </summary>
        private string NombreTablaJettaCFDIComprobFiscalConceptos = "Jetta_CFDI_Comprob_Fiscal_Conceptos";

        /// <summary>
        /// Name of Jetta CFDI Documents taxes details table that are detail to invoice level
        /// </summary>
        private string NombreTablaJettaCFDIComprobFiscalImpuortesD = "Jetta_CFDI_Comprob_Fiscal_Importes_D";

        /// <summary>
        /// Name of Jetta CFDI Documents taxes details table that are detail to invoice concepts 
        /// </summary>
        private string NombreTablaJettaCFDIComprobFiscalConImpuortesD = "Jetta_CFDI_Comprob_Fiscal_Con_Importes_D";

        /// <summary>
        /// Get invoices that are related to the selected one by RFC
        /// </summary>
        /// <param name="RFC">RFC of the invoice to find</param>
        /// <param name="Module">Modulo from where the querys "DataTables" are going to be created</param>
        /// <param name="Origin">Origin 'Fecha o Filecreate'</param>
        /// <returns>List of invoices are related by RFC</returns>
        public DataSet GetRelatedInvoicesByRFCAandOrigin(string RFC, string Origin, CLS_Enums_Info.InvoicesModule Module)
        {
            // Any exception in this block returns null instead of throwing. That includes a
            // failing stored procedure, a missing UUID column and a failed relation, so callers
            // must read null as failure and not as an empty result.
            try
            {
                CLS_MAESTRA ObjMaestra = new CLS_MAESTRA();
                ObjMaestra.ConnectionString = ConnectionString;

                Hashtable ParametrosSoporte;
                DataTable TablaRELACION = new DataTable();
                DataTable TablaCFDI = new DataTable();

                TablaRELACION.TableName = "TablaRelacion";
                TablaCFDI.TableName = "TablaCFDI";
                ParametrosSoporte = new Hashtable();

                // Both stored procedures get the same two parameters, keyed _RFC and _CFDIOrigin.
                // Hashtable accepts null values, so a null RFC or Origin is passed on as is.
                ParametrosSoporte.Add("_RFC", RFC);
                ParametrosSoporte.Add("_CFDIOrigin", Origin);

                // UsiControl uses the Usicontrol_ procedure pair, and every other InvoicesModule
                // value falls to the CFDIJetta_ pair.
                switch (Module)
                {
                    case CLS_Enums_Info.InvoicesModule.UsiControl:
                        // The first procedure supplies the parent rows and the second the UUID
                        // rows that the relation below hangs under them.
                        TablaRELACION = SqlHelper.GetTableFromStoredProcedure("Usicontrol_GetRelatedRFCAandOriginInvoices", ParametrosSoporte, ConnectionString, 999);
                        TablaCFDI = SqlHelper.GetTableFromStoredProcedure("Usicontrol_GetRelatedRFCAandOriginUUIDS", ParametrosSoporte, ConnectionString, 999);
                        break;
                    default:
                        TablaRELACION = SqlHelper.GetTableFromStoredProcedure("CFDIJetta_GetRelatedRFCAandOriginInvoices", ParametrosSoporte, ConnectionString, 999);
                        TablaCFDI = SqlHelper.GetTableFromStoredProcedure("CFDIJetta_GetRelatedRFCAandOriginUUIDS", ParametrosSoporte, ConnectionString, 999);
                        break;
                }

                // The collection initializer adds TablaRELACION first, so callers find the parent
                // rows at Tables[0] and the UUID rows at Tables[1].
                DataSet DataSource = new DataSet() { Tables = { TablaRELACION, TablaCFDI } };

                // The relation joins the two tables on their UUID columns. createConstraints is
                // false, so duplicate parent UUIDs and child UUIDs with no parent do not throw. If
                // either table lacks a UUID column, or the two columns differ in type,
                // constructing or adding the relation throws, and the catch turns that into null.
                DataRelation relationUUIDS = new DataRelation("TablaRelacion",
                    TablaRELACION.Columns["UUID"],
                    TablaCFDI.Columns["UUID"],
                    false);
                // The relation can only be added because both tables already belong to DataSource.
                // It lets callers go from each related invoice to its UUID rows through
                // GetChildRows.
                DataSource.Relations.Add(relationUUIDS);

                return DataSource;
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Get result from selected invoice
        /// </summary>
        /// <param name="ID">Identificador de factura</param>
        /// <param name="Module">Modulo from where the querys "DataTables" are going to be created</param>
        /// <returns>Resultado de la consulta</returns>
        public CLS_ResultInfo GetResult(int ID, CLS_Enums_Info.InvoicesModule Module)
        {
            CLS_ResultInfo Result = null;
            // Everything in this block, including the not-found exception thrown below, ends up
            // rethrown by the catch as a plain Exception.
            try
            {
                CLS_MAESTRA ObjMaestra = new CLS_MAESTRA();
                ObjMaestra.ConnectionString = ConnectionString;

                string Tabla = string.Empty;
                string Campo = string.Empty;
                Result = new CLS_ResultInfo();

                // UsiControl reads the resolved CFDIJetta_Comprob_Fiscal_D table and every other
                // module reads Jetta_CFDI_Comprob_Fiscal_D. Both take the XML from a column named
                // Xml.
                switch (Module)
                {
                    case CLS_Enums_Info.InvoicesModule.UsiControl:
                        Tabla = ObjMaestra.GetHeaderTableName(NombreTablaCFDIJettaCompFiscalD);
                        Campo = "Xml";
                        break;
                    default:
                        Tabla = ObjMaestra.GetHeaderTableName(NombreTablaJettaCFDIComprobFiscalD);
                        Campo = "Xml";
                        break;
                }

                // If the table name resolves to empty, the query is skipped and the method falls
                // through to return null without throwing.
                if (!string.IsNullOrEmpty(Tabla))
                {
                    // The select list must keep every column name read below, because a DataRow
                    // lookup by a missing column name throws.
                    System.Data.DataTable TablaRelacion = SqlHelper.ExecuteDatatable(string.Format(" Select " + Campo + ", Folio, Serie, UUID, RFC, RFC_Emisor, RFC_Receptor, Version_CFDI, Total, TipoCambio, ID FROM " + Tabla + " WHERE Id = {0}", ID), ConnectionString, 999);
                    // Only the first row is used. Any further rows with the same Id are ignored.
                    if (TablaRelacion != null && TablaRelacion.Rows.Count > 0)
                    {
                        Result.XML = TablaRelacion.Rows[0]["Xml"].ToString();
                        Result.Folio = TablaRelacion.Rows[0]["Folio"].ToString();
                        Result.Serie = TablaRelacion.Rows[0]["Serie"].ToString();
                        Result.UUID = TablaRelacion.Rows[0]["UUID"].ToString();
                        Result.RFC = TablaRelacion.Rows[0]["RFC"].ToString();
                        Result.RFCEmisor = TablaRelacion.Rows[0]["RFC_Emisor"].ToString();
                        Result.RFCReceptor = TablaRelacion.Rows[0]["RFC_Receptor"].ToString();
                        Result.VersionCFDI = TablaRelacion.Rows[0]["Version_CFDI"].ToString();
                        Result.Total = Convert.ToDouble(TablaRelacion.Rows[0]["Total"].ToString());
                        Result.TipoDeCambio = Convert.ToDouble(TablaRelacion.Rows[0]["TipoCambio"].ToString());
                        // ID takes the same string round trip, so a NULL ID throws here too.
                        Result.Id = Convert.ToInt32(TablaRelacion.Rows[0]["ID"].ToString());
                    }

                    // An empty XML is the not-found signal. A row whose Xml column is NULL or
                    // empty reaches this throw, because DBNull converts to an empty string.
                    if (string.IsNullOrEmpty(Result.XML))
                        throw new Exception("No existe la factura.");

                    return Result;
                }
            }
            catch (Exception ex)
            {
                // Only ex.Message is kept. The original exception type and stack trace are not
                // passed on to the caller.
                throw new Exception(ex.Message);
            }

            // This line is reached only when the header table name resolves to empty.
            return null;
        }

        /// <summary>
        /// Get SelloSAT from selected invoice
        /// </summary>
        /// <param name="ID">Identificador de factura</param>
        /// <param name="Module">Modulo from where the querys "DataTables" are going to be created</param>
        /// <returns>Resultado de la consulta</returns>
        public string GetSelloSAT(int ID, CLS_Enums_Info.InvoicesModule Module)
        {
            // Failures here are rethrown, not turned into null. A null result instead means the
            // table name did not resolve.
            try
            {
                CLS_MAESTRA ObjMaestra = new CLS_MAESTRA();
                ObjMaestra.ConnectionString = ConnectionString;

                string SelloSAT = string.Empty;
                string Tabla = string.Empty;
                string Columna = string.Empty;
                string Condicion = string.Empty;

                // The module picks the table, the seal column and the key column together.
                // UsiControl reads CFD_Timbre_SelloSAT from Jetta_CFDI_Comprob_Fiscal_C matched on
                // ID_Comprob_Fiscal. Every other module reads selloSAT from
                // CFDIJetta_Comprob_Fiscal_C matched on Id.
                switch (Module)
                {
                    case CLS_Enums_Info.InvoicesModule.UsiControl:
                        Tabla = ObjMaestra.GetHeaderTableName(NombreTablaJettaCFDIComprobFiscalC);
                        Columna = "CFD_Timbre_SelloSAT";
                        // Condicion carries its own spaces so it fits straight between WHERE and
                        // the equals sign in the format string.
                        Condicion = " ID_Comprob_Fiscal ";
                        break;
                    default:
                        Tabla = ObjMaestra.GetHeaderTableName(NombreTablaCFDIJettaCompFiscalC);
                        Columna = "selloSAT";
                        Condicion = " Id ";
                        break;
                }

                if (!string.IsNullOrEmpty(Tabla))
                {
                    // Whichever column was chosen is aliased CFD_Timbre_SelloSAT, so the single
                    // read below works for both modules. For the default module and ID 42 the text
                    // reads " Select selloSAT AS CFD_Timbre_SelloSAT FROM <resolved table> WHERE
                    // Id  = 42".
                    System.Data.DataTable TablaRelacion = SqlHelper.ExecuteDatatable(string.Format(" Select {0} AS CFD_Timbre_SelloSAT FROM {1} WHERE {2} = {3}", Columna, Tabla, Condicion, ID), ConnectionString, 999);
                    // With no matching row SelloSAT stays empty. A NULL seal also comes back
                    // empty, because DBNull converts to an empty string.
                    if (TablaRelacion != null && TablaRelacion.Rows.Count > 0)
                    {
                        SelloSAT = TablaRelacion.Rows[0]["CFD_Timbre_SelloSAT"].ToString();
                    }
                    return SelloSAT;
                }
            }
            catch (Exception ex)
            {
                // This is the same message-only rethrow as in GetResult.
                throw new Exception(ex.Message);
            }

            // This is reached only when the table name resolves to empty, so callers can tell it
            // apart from the empty string returned for a missing row.
            return null;
        }


        /// <summary>
        /// Get CFDIs StringBuilder Query 'Invoices'
        /// </summary>
        /// <param name="Module">Modulo from where the querys "DataTables" are going to be created</param>
        /// <returns>Query to get details from Invoices</returns>
        public string GetFacturasGuardataAndAuditaNET(CLS_Enums_Info.InvoicesModule Module)
        {
            // Nothing runs against the database here. The method only builds text, and any
            // exception while building returns null instead.
            try
            {
                CLS_MAESTRA ObjMaestra = new CLS_MAESTRA();
                ObjMaestra.ConnectionString = ConnectionString;

                string NombreTablaEncabezado = string.Empty;
                string CampoFechaSolicitud = string.Empty;
                string CampoRfc = string.Empty;
                string CondicionTim = string.Empty;

                // UsiControl reads headers from CFDIJetta_Comprob_Fiscal_D with Id_Comprob_Fiscal
                // as the Id column. Other modules read Jetta_CFDI_Comprob_Fiscal_D with Id. The
                // date and RFC expressions differ only in the letter case of the RFC column.
                switch (Module)
                {
                    case CLS_Enums_Info.InvoicesModule.UsiControl:
                        NombreTablaEncabezado = ObjMaestra.GetHeaderTableName(NombreTablaCFDIJettaCompFiscalD);
                        CondicionTim = "Id_Comprob_Fiscal";
                        // FechaSolicitud writes Fecha as twelve characters: two-digit year, then
                        // month, day, hour, minute and second. Each part after the year is padded
                        // by putting '00' in front and keeping the last two characters, so month 3
                        // becomes '003' and then '03', and hour 14 becomes '0014' and then '14'.
                        CampoFechaSolicitud = " RIGHT(YEAR(Fecha),2) + RIGHT(REPLICATE('0',2) + CAST(MONTH(Fecha) AS VARCHAR),2) + RIGHT(REPLICATE('0',2) + CAST(DAY(Fecha) AS VARCHAR),2) + RIGHT(REPLICATE('0',2)+ CAST(DATEPART(hh,Fecha) AS VARCHAR(2)),2) + RIGHT(REPLICATE('0',2)+ CAST(DATEPART(mi,Fecha) AS VARCHAR(2)),2) + RIGHT(REPLICATE('0',2)+ CAST(DATEPART(ss,Fecha) AS VARCHAR(2)),2) AS FechaSolicitud";
                        // An RFC shorter than 12 characters, such as 'ABC', is replaced by the
                        // fixed literal, while 12- and 13-character values pass through. For a
                        // NULL RFC, LEN gives NULL, the WHEN is not true, and NULL passes through.
                        CampoRfc = " (CASE WHEN LEN(RFC) < 12 THEN 'XAXX010101ABC' ELSE RFC END) AS Rfc";
                        break;
                    default: //Defaul - Other
                        NombreTablaEncabezado = ObjMaestra.GetHeaderTableName(NombreTablaJettaCFDIComprobFiscalD);
                        CondicionTim = "Id";
                        CampoFechaSolicitud = " RIGHT(YEAR(Fecha),2) + RIGHT(REPLICATE('0',2) + CAST(MONTH(Fecha) AS VARCHAR),2) + RIGHT(REPLICATE('0',2) + CAST(DAY(Fecha) AS VARCHAR),2) + RIGHT(REPLICATE('0',2)+ CAST(DATEPART(hh,Fecha) AS VARCHAR(2)),2) + RIGHT(REPLICATE('0',2)+ CAST(DATEPART(mi,Fecha) AS VARCHAR(2)),2) + RIGHT(REPLICATE('0',2)+ CAST(DATEPART(ss,Fecha) AS VARCHAR(2)),2) AS FechaSolicitud";
                        CampoRfc = " (CASE WHEN LEN(Rfc) < 12 THEN 'XAXX010101ABC' ELSE Rfc END) AS Rfc";
                        break;
                }


                // Every fragment is added with AppendLine, so fragments without a trailing space
                // are still separated from the next one by the newline.
                StringBuilder X = new StringBuilder();

                var Campos = new DataTable();

                X.AppendLine(" Select  ");
                // FechaEjecucion uses the same twelve-character layout on GETDATE(), stamping rows
                // with the server time of the run, not the client time.
                X.AppendLine(" RIGHT(YEAR(GETDATE()),2) + RIGHT(REPLICATE('0',2) + CAST(MONTH(GETDATE()) AS VARCHAR),2) + RIGHT(REPLICATE('0',2) + CAST(DAY(GETDATE()) AS VARCHAR),2) +  ");
                X.AppendLine(" RIGHT(REPLICATE('0',2)+ CAST(DATEPART(hh, GETDATE ()) AS VARCHAR(2)),2) + RIGHT(REPLICATE('0',2) + CAST(DATEPART(mi, GETDATE ()) AS VARCHAR(2)),2) + RIGHT(REPLICATE('0',2) + CAST(DATEPART(ss, GETDATE ()) AS VARCHAR(2)),2) AS FechaEjecucion,  ");
                X.AppendLine(CampoFechaSolicitud);
                // These separate comma lines are needed because CampoFechaSolicitud and CampoRfc
                // are appended as whole lines with no trailing comma.
                X.AppendLine(" , ");
                // Every row from this fragment gets the literal Origen value 'Fecha'.
                X.AppendLine(" 'Fecha' AS Origen,");
                X.AppendLine(CampoRfc);
                X.AppendLine(" , ");
                // A row qualifies when PAC equals the fixed literal, Estatus_PAC equals Estatus,
                // Ver_CFDI is '4.0' and Fecha lies between three days before and one day after
                // server time, so a run at noon covers noon three days back through noon tomorrow.
                // The select list has seven columns: FechaEjecucion, FechaSolicitud, Origen, Rfc,
                // Id, Fecha, RFC.
                X.AppendLine(" " + CondicionTim + " AS Id, D.Fecha, D.RFC FROM " + NombreTablaEncabezado + " D WHERE D.PAC = 'MINETRA' AND D.Estatus_PAC = D.Estatus and D.Ver_CFDI = '4.0' AND D.Fecha >= DATEADD(day, -3, GETDATE()) AND D.Fecha <= DATEADD(day, 1, GETDATE()) ");
                X.AppendLine();
                // The text ends in UNION ALL, so it only runs once the caller appends another
                // SELECT with the same seven columns in the same order. The query from
                // GetPagosGuardataAndAuditaNET has that layout.
                X.AppendLine(" UNION ALL ");

                return X.ToString();
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Get CFDIs StringBuilder Query 'Payments'
        /// </summary>
        /// <param name="Module">Modulo from where the querys "DataTables" are going to be created</param>
        /// <returns>Query to get details from Payments</returns>
        public string GetPagosGuardataAndAuditaNET(CLS_Enums_Info.InvoicesModule Module)
        {
            // Like the invoice builder, this method only returns SQL text, and it returns null if
            // building fails.
            try
            {
                CLS_MAESTRA ObjMaestra = new CLS_MAESTRA();
                ObjMaestra.ConnectionString = ConnectionString;


                string NombreTablaEncabezado = string.Empty;
                string TablaPago = string.Empty;
                string NombreTablaPagos = string.Empty;
                string CampoFechaSolicitud = string.Empty;
                string CampoRfc = string.Empty;
                string CampoIdPago = string.Empty;
                StringBuilder CondicionesPago = new StringBuilder();
                string CampoId = string.Empty;

                // The module picks three tables. UsiControl uses CFDIJetta_Comprob_Fiscal_D as the
                // header, Jetta_CFDI_Comprob_Fiscal_Conceptos for the EXISTS check and
                // Jetta_CFDI_Comprob_Fiscal_Importes_D for the NOT EXISTS check. Other modules use
                // Jetta_CFDI_Comprob_Fiscal_D, Jetta_CFDI_Comprob_Fiscal_Timbrado and
                // Jetta_CFDI_Comprob_Fiscal_Con_Importes_D.
                switch (Module)
                {
                    case CLS_Enums_Info.InvoicesModule.UsiControl:
                        NombreTablaEncabezado = ObjMaestra.GetHeaderTableName(NombreTablaCFDIJettaCompFiscalD);
                        TablaPago = ObjMaestra.GetHeaderTableName(NombreTablaJettaCFDIComprobFiscalConceptos);
                        NombreTablaPagos = ObjMaestra.GetHeaderTableName(NombreTablaJettaCFDIComprobFiscalImpuortesD);
                        CampoIdPago = "D.Id";
                        CampoFechaSolicitud = " RIGHT(YEAR(Fecha),2) + RIGHT(REPLICATE('0',2) + CAST(MONTH(Fecha) AS VARCHAR),2) + RIGHT(REPLICATE('0',2) + CAST(DAY(Fecha) AS VARCHAR),2) + RIGHT(REPLICATE('0',2)+ CAST(DATEPART(hh,Fecha) AS VARCHAR(2)),2) + RIGHT(REPLICATE('0',2)+ CAST(DATEPART(mi,Fecha) AS VARCHAR(2)),2) + RIGHT(REPLICATE('0',2)+ CAST(DATEPART(ss,Fecha) AS VARCHAR(2)),2) AS FechaSolicitud";
                        CampoRfc = " (CASE WHEN LEN(RFC) < 12 THEN 'XAXX010101ABC' ELSE RFC END) AS Rfc";
                        // CondicionesPago is not valid SQL on its own. It starts with the FROM of
                        // an EXISTS subquery that the text below opens, closes that EXISTS, then
                        // opens a NOT EXISTS and closes it two lines later. A header qualifies
                        // when it has at least one row in TablaPago and none in NombreTablaPagos,
                        // both matched on ID_Comprob_Fiscal.
                        CondicionesPago.AppendLine("     FROM " + TablaPago + " P ( NOLOCK ) WHERE P.ID_Comprob_Fiscal = D.Id ) AND NOT EXISTS ( SELECT 1 ");
                        CondicionesPago.AppendLine("     FROM " + NombreTablaPagos + " T ( NOLOCK ) WHERE T.ID_Comprob_Fiscal = D.Id ");
                        CondicionesPago.AppendLine(" ) ");
                        // The Id column takes the numeric D.Id in both branches here, and the
                        // default module does the same with D.ID.
                        CampoId = "D.Id";
                        break;
                    default: //Defaul - Other
                        NombreTablaEncabezado = ObjMaestra.GetHeaderTableName(NombreTablaJettaCFDIComprobFiscalD);
                        TablaPago = ObjMaestra.GetHeaderTableName(NombreTablaJettaCFDIComprobFiscalTimbrado);
                        NombreTablaPagos = ObjMaestra.GetHeaderTableName(NombreTablaJettaCFDIComprobFiscalConImpuortesD);
                        CampoIdPago = "D.ID";
                        CampoFechaSolicitud = " RIGHT(YEAR(Fecha),2) + RIGHT(REPLICATE('0',2) + CAST(MONTH(Fecha) AS VARCHAR),2) + RIGHT(REPLICATE('0',2) + CAST(DAY(Fecha) AS VARCHAR),2) + RIGHT(REPLICATE('0',2)+ CAST(DATEPART(hh,Fecha) AS VARCHAR(2)),2) + RIGHT(REPLICATE('0',2)+ CAST(DATEPART(mi,Fecha) AS VARCHAR(2)),2) + RIGHT(REPLICATE('0',2)+ CAST(DATEPART(ss,Fecha) AS VARCHAR(2)),2) AS FechaSolicitud";
                        CampoRfc = " (CASE WHEN LEN(Rfc) < 12 THEN 'XAXX010101ABC' ELSE Rfc END) AS Rfc";
                        CondicionesPago.AppendLine("     FROM " + TablaPago + " P ( NOLOCK ) WHERE P.ID_Comprob_Fiscal = D.ID ) AND NOT EXISTS ( SELECT 1 ");
                        // In this branch the NOT EXISTS matches on IDRelacionado and counts only
                        // rows whose IDDocumentoRelacionado is not NULL. A header whose only
                        // linked rows have a NULL IDDocumentoRelacionado still passes the check.
                        CondicionesPago.AppendLine("     FROM " + NombreTablaPagos + " T ( NOLOCK ) WHERE T.IDRelacionado = D.ID ");
                        CondicionesPago.AppendLine(" AND T.IDDocumentoRelacionado IS NOT NULL ) ");
                        CampoId = "D.ID";
                        break;
                }

                StringBuilder X = new StringBuilder();
         

                DataTable Campos = new DataTable();

                // The outer SELECT reads Fecha and RFC from the derived table Pagos, so the date
                // and RFC expressions apply to rows from both union legs.
                X.AppendLine(" Select  ");
                X.AppendLine(" RIGHT(YEAR(GETDATE()),2) + RIGHT(REPLICATE('0',2) + CAST(MONTH(GETDATE()) AS VARCHAR),2) + RIGHT(REPLICATE('0',2) + CAST(DAY(GETDATE()) AS VARCHAR),2) +  ");
                X.AppendLine(" RIGHT(REPLICATE('0',2)+ CAST(DATEPART(hh, GETDATE ()) AS VARCHAR(2)),2) + RIGHT(REPLICATE('0',2) + CAST(DATEPART(mi, GETDATE ()) AS VARCHAR(2)),2) + RIGHT(REPLICATE('0',2) + CAST(DATEPART(ss, GETDATE ()) AS VARCHAR(2)),2) AS FechaEjecucion,  ");
                X.AppendLine(CampoFechaSolicitud);
                X.AppendLine(" , ");
                X.AppendLine(" 'Fecha' AS Origen,");
                X.AppendLine(CampoRfc);
                X.AppendLine(" , ");
                X.AppendLine();
                // Id, Fecha and RFC come straight from the derived table, which gives the same
                // seven-column layout as the query from GetFacturasGuardataAndAuditaNET.
                X.AppendLine(" Id, Fecha, RFC ");
                X.AppendLine();
                // The derived table joins two legs with UNION ALL, so a header that matches both
                // legs appears twice.
                X.AppendLine(" FROM ( ");
                X.AppendLine(" SELECT " + CampoId + " AS Id, D.Fecha, D.RFC");
                // The first leg uses the same PAC, status, version and three-days-back to
                // one-day-ahead filters as the invoice query.
                X.AppendLine(" FROM " + NombreTablaEncabezado + " D WHERE D.PAC = 'MINETRA' AND D.Estatus_PAC = D.Estatus AND D.Ver_CFDI = '4.0' AND D.Fecha >= DATEADD(day, -3, GETDATE()) AND D.Fecha <= DATEADD(day, 1, GETDATE()) ");
                X.AppendLine();
                X.AppendLine(" UNION ALL ");
                // The second leg has no date window. Any header that passes the PAC, status and
                // version filters and the EXISTS / NOT EXISTS pair is included, whatever its
                // Fecha. The EXISTS parenthesis opened here is closed inside CondicionesPago.
                X.AppendLine(" SELECT " + CampoIdPago + " AS Id, D.Fecha, D.RFC FROM " + NombreTablaEncabezado + " D WHERE D.PAC = 'MINETRA' AND D.Estatus_PAC = D.Estatus AND D.Ver_CFDI = '4.0' AND EXISTS ( SELECT 1 ");
                X.AppendLine(CondicionesPago.ToString());
                X.AppendLine();
                // This closes the "FROM (" opened above and names the derived table. Unlike the
                // invoice text, this text does not end in UNION ALL.
                X.AppendLine(" ) AS Pagos ");

                return X.ToString();
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Get invoices by UUID
        /// </summary>
        /// <param name="CurrentArticle">EnuN ArticleType seleccionado</param>
        /// <param name="OriginType">Origen de busqueda. (Proveedores, clientes o generales</param>
        /// <param name="Modulo">Modulo to work</param>
        /// <param name="NewConnexion">New conexion</param>
        /// <returns>Related Invoices by UUID</returns>
        public DataTable GetRelatedInvoicesCallBack(CLS_Enums_Info.ArticleType CurrentArticle, CLS_Enums_Info.OriginType OriginType, CLS_Enums_Info.InvoicesModule Modulo, string NewConnexion)
        {
            // Any failure while building or running the script is rethrown as a new Exception
            // whose message starts with "Error en query: ".
            try
            {
                // CadenaBuilder collects one T-SQL batch of many statements. The batch fills
                // temporary tables and ends with one closing SELECT, and
                // SqlHelper.ExecuteDatatable runs it at the end.
                StringBuilder CadenaBuilder = new StringBuilder();

                CLS_MAESTRA ObjMaestra = new CLS_MAESTRA();
                // NewConnexion is used both to resolve table names and to run the batch. The
                // instance ConnectionString is never read here.
                ObjMaestra.ConnectionString = NewConnexion;

                // NombreTablaEncabezado drives the EMITIDAS part of the script and
                // NombreTablaEncabezado2 the RECIBIDAS part. If either name resolves to empty, its
                // part is left out.
                string NombreTablaEncabezado = ObjMaestra.GetHeaderTableName(NombreTablaCFDIJettaCompFiscalD);
                string NombreTablaEncabezado2 = ObjMaestra.GetHeaderTableName(NombreTablaJettaCFDIComprobFiscalD);
                string NombreTablaConceptos = ObjMaestra.GetHeaderTableName(NombreTablaJettaCFDIComprobFiscalConceptos);
                string NombreTablaTimbrado = ObjMaestra.GetHeaderTableName(NombreTablaJettaCFDIComprobFiscalTimbrado);
                string NombreTablaImpuestosDetalle = ObjMaestra.GetHeaderTableName(NombreTablaJettaCFDIComprobFiscalImpuortesD);
                string NombreTablaConImpuestosDetalle = ObjMaestra.GetHeaderTableName(NombreTablaJettaCFDIComprobFiscalConImpuortesD);
                string NombreTablaCabecera2 = ObjMaestra.GetHeaderTableName(NombreTablaJettaCFDIComprobFiscalC);
                string NombreTablaCabecera = ObjMaestra.GetHeaderTableName(NombreTablaCFDIJettaCompFiscalC);

                string NombreTablaGetComprobFiscalImpuorterDetallesCol = string.Empty;

                // ISSAI takes concepts from Jetta_ISAI_Concepts, and every other ArticleType takes
                // them from Jetta_CFDI_Conceptos.
                switch (CurrentArticle)
                {
                    case CLS_Enums_Info.ArticleType.ISSAI:
                        NombreTablaGetComprobFiscalImpuorterDetallesCol = ObjMaestra.GetHeaderTableName("Jetta_ISAI_Concepts");
                        break;
                    default:
                        NombreTablaGetComprobFiscalImpuorterDetallesCol = ObjMaestra.GetHeaderTableName("Jetta_CFDI_Conceptos");
                        break;
                }

                string FiltroOrigen = string.Empty;
                string ColumnaOrigen = string.Empty;
                string CamposImpuestos = string.Empty;
                string CamposFactura = string.Empty;
                string CadenaTablaImpuestosDetalles = string.Empty;
                string CadenaTablaImpuestosCabecera = string.Empty;
                // These are the columns copied into #Conceptos. ISSAI runs also put a literal
                // TipoConcepto column in front of them.
                CadenaTablaImpuestosDetalles = "c.ID_Comprob_Fiscal, c.[Base], c.[Tasa], c.[Importe]";

                // With the "0 AS ID, '' AS UUID" prefix this gives the eight-column shape of the
                // empty fallback result.
                CadenaTablaImpuestosCabecera = ", '' AS RFC, '' AS RazonEmisor, '' AS RFCReceptor, '' AS RazonReceptor, 0.00 AS Total, '' AS Estatus_SAT";

                // Each '[' marks where a column prefix goes. Replacing it with an empty string
                // gives a bare list "ID, UUID, RFC, ...", and replacing it with "D." gives "D.ID,
                // D.UUID, ...". The list has ten columns, one per line.
                CamposFactura = " [ID" + System.Environment.NewLine + " ,[UUID" + System.Environment.NewLine + " ,[RFC" + System.Environment.NewLine + " ,[RazonEmisor" + System.Environment.NewLine + " ,[RFCReceptor" + System.Environment.NewLine + " ,[RazonReceptor" + System.Environment.NewLine + " ,[FechaEmisión" + System.Environment.NewLine + " ,[metodoPago" + System.Environment.NewLine + " ,[Total" + System.Environment.NewLine + " ,[Estatus_SAT" + System.Environment.NewLine;

                // This uses the same '[' marker. With no prefix it reads "ID_Comprob_Fiscal AS ID,
                // MAX(Tasa) AS Tasa, SUM(Importe) AS ImpuestoCantidad", giving one row per
                // invoice. Tax rows of 16 at rate 0.16 and 4 at rate 0.08 yield ImpuestoCantidad
                // 20 and Tasa 0.16.
                CamposImpuestos = "[ID_Comprob_Fiscal AS ID, MAX([Tasa) AS Tasa, SUM([Importe) AS ImpuestoCantidad";

                CadenaBuilder.AppendLine();
                // SET NOCOUNT ON hides the rows-affected messages of the many intermediate SELECT
                // INTO, UPDATE and DELETE statements in the batch.
                CadenaBuilder.AppendLine("SET NOCOUNT ON;");

                // OriginType picks the #Conceptos amount filter and the column that must be
                // non-empty for an invoice to be kept. Proveedores keeps Importe > 0 and requires
                // RFC, Clientes keeps Importe <> 0 and requires RFCReceptor, and any other value
                // keeps every amount and requires UUID. All three cases filter on Origen =
                // 'Fecha'.
                switch (OriginType)
                {
                    case CLS_Enums_Info.OriginType.Proveedores:
                        // #Conceptos is created when at least one header name resolved. With ISSAI
                        // it also leaves out rows whose Tasa is NULL.
                        if (!string.IsNullOrEmpty(NombreTablaEncabezado) || !string.IsNullOrEmpty(NombreTablaEncabezado2))
                        {
                            if (CurrentArticle == CLS_Enums_Info.ArticleType.ISSAI)
                                CadenaBuilder.AppendLine(" SELECT 'ISSAI' AS TipoConcepto, " + CadenaTablaImpuestosDetalles + " INTO #Conceptos FROM " + NombreTablaGetComprobFiscalImpuorterDetallesCol + " c ( NOLOCK ) WHERE c.[Importe] > 0 AND c.[Tasa] IS NOT NULL; ");
                            else
                                CadenaBuilder.AppendLine(" SELECT " + CadenaTablaImpuestosDetalles + " INTO #Conceptos FROM " + NombreTablaGetComprobFiscalImpuorterDetallesCol + " c ( NOLOCK ) WHERE c.[Importe] > 0; ");
                        }

                        // The '[' is replaced later by nothing or by "D.", giving "Origen  =
                        // 'Fecha'" or "D.Origen  = 'Fecha'".
                        FiltroOrigen = "[Origen  = 'Fecha'";
                        ColumnaOrigen = "RFC";
                        break;
                    case CLS_Enums_Info.OriginType.Clientes:
                        if (!string.IsNullOrEmpty(NombreTablaEncabezado) || !string.IsNullOrEmpty(NombreTablaEncabezado2))
                        {
                            if (CurrentArticle == CLS_Enums_Info.ArticleType.ISSAI)
                                CadenaBuilder.AppendLine(" SELECT 'ISSAI' AS TipoConcepto, " + CadenaTablaImpuestosDetalles + " INTO #Conceptos FROM " + NombreTablaGetComprobFiscalImpuorterDetallesCol + " c ( NOLOCK ) WHERE c.[Importe] <> 0 AND c.[Tasa] IS NOT NULL; ");
                            else
                                CadenaBuilder.AppendLine(" SELECT " + CadenaTablaImpuestosDetalles + " INTO #Conceptos FROM " + NombreTablaGetComprobFiscalImpuorterDetallesCol + " c ( NOLOCK ) WHERE c.[Importe] <> 0; ");
                        }

                        FiltroOrigen = "[Origen = 'Fecha' ";
                        ColumnaOrigen = "RFCReceptor";
                        break;
                    default:
                        if (!string.IsNullOrEmpty(NombreTablaEncabezado) || !string.IsNullOrEmpty(NombreTablaEncabezado2))
                        {
                            if (CurrentArticle == CLS_Enums_Info.ArticleType.ISSAI)
                                CadenaBuilder.AppendLine(" SELECT 'ISSAI' AS TipoConcepto, " + CadenaTablaImpuestosDetalles + " INTO #Conceptos FROM " + NombreTablaGetComprobFiscalImpuorterDetallesCol + " c ( NOLOCK ) WHERE c.[Tasa] IS NOT NULL; ");
                            else
                                CadenaBuilder.AppendLine(" SELECT " + CadenaTablaImpuestosDetalles + " INTO #Conceptos FROM " + NombreTablaGetComprobFiscalImpuorterDetallesCol + " c ( NOLOCK ); ");
                        }

                        FiltroOrigen = "[Origen = 'Fecha'";
                        ColumnaOrigen = "UUID";
                        break;
                }

                if (!string.IsNullOrEmpty(NombreTablaEncabezado))
                {
                    // The EMITIDAS part runs for UsiControl and Ambos. It leaves only #ResultadoE
                    // behind, which the closing section selects and drops.
                    if (Modulo == CLS_Enums_Info.InvoicesModule.UsiControl || Modulo == CLS_Enums_Info.InvoicesModule.Ambos)
                    {
                        CadenaBuilder.AppendLine(" --FACTURAS EMITIDAS ");
                        CadenaBuilder.AppendLine(" SELECT ");
                        // With '[' removed the column list is unqualified, which works because the
                        // header is the only table in this FROM.
                        CadenaBuilder.AppendLine(CamposFactura.Replace("[", string.Empty));
                        // SELECT INTO takes column types from these expressions. The placeholders
                        // therefore set MONEY for the tax amount and rate and NVARCHAR(MAX) for
                        // PagosRelacionados before the UPDATEs below fill them.
                        CadenaBuilder.AppendLine(" ,'CFDI_COMPROBANTE_FISCAL' AS TipoDocumento, CAST(0 AS MONEY) AS ImpuestoCantidad, CAST(0 AS MONEY) AS Tasa_Impuesto, CAST('' AS NVARCHAR(MAX)) AS PagosRelacionados ");
                        CadenaBuilder.AppendLine(" INTO #FacturasE ");
                        // For Clientes the WHERE reads "Origen = 'Fecha'" followed by "AND
                        // ISNULL(RFCReceptor, '') <> ''", so invoices with a NULL or empty
                        // receiver RFC are left out.
                        CadenaBuilder.AppendLine("     FROM " + NombreTablaEncabezado + " D WHERE " + FiltroOrigen.Replace("[", string.Empty));
                        CadenaBuilder.AppendLine("   AND ISNULL(" + ColumnaOrigen + ", '') <> '' ");
                        CadenaBuilder.AppendLine(";");
                        CadenaBuilder.AppendLine(" --IMPUESTOS EMITIDAS ");
                        // Emitted taxes come from the union of
                        // Jetta_CFDI_Comprob_Fiscal_Importes_D rows and
                        // Jetta_CFDI_Comprob_Fiscal_Conceptos rows. Only invoices whose header has
                        // Origen 'Fecha' are kept, grouped into one row per invoice.
                        CadenaBuilder.AppendLine(" SELECT " + CamposImpuestos.Replace("[", string.Empty));
                        CadenaBuilder.AppendLine(" INTO #ImpuestosE ");
                        CadenaBuilder.AppendLine(" FROM ( SELECT ID_Comprob_Fiscal, Tasa, Importe ");
                        CadenaBuilder.AppendLine("     FROM " + NombreTablaImpuestosDetalle + " ( NOLOCK ) UNION ALL SELECT ID_Comprob_Fiscal, Tasa, Importe ");
                        CadenaBuilder.AppendLine("     FROM " + NombreTablaConceptos + " ( NOLOCK ) ) I WHERE I.ID_Comprob_Fiscal IN ( SELECT Id ");
                        CadenaBuilder.AppendLine("     FROM " + NombreTablaEncabezado + " ( NOLOCK ) WHERE Origen = 'Fecha' ) ");
                        CadenaBuilder.AppendLine(" GROUP BY I.ID_Comprob_Fiscal;");
                        CadenaBuilder.AppendLine(" --ACTUALIZA IMPUESTOS EMITIDAS ");
                        // The INNER JOIN updates only invoices that have tax rows. The rest keep
                        // their zero placeholders.
                        CadenaBuilder.AppendLine(" UPDATE F SET F.ImpuestoCantidad = I.ImpuestoCantidad, F.Tasa_Impuesto = I.Tasa ");
                        CadenaBuilder.AppendLine(" FROM #FacturasE F INNER JOIN #ImpuestosE I ON I.ID = F.ID; ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" --RECEPTORES EMITIDAS ");
                        // SELECT INTO fails if the target table already exists. This guard drops
                        // any #ReceptoresE left in the session first.
                        CadenaBuilder.AppendLine(" IF OBJECT_ID('tempdb..#ReceptoresE') IS NOT NULL DROP TABLE #ReceptoresE; ");
                        CadenaBuilder.AppendLine();
                        // Receiver RFCs come from the resolved Jetta_CFDI_Comprob_Fiscal_C table
                        // matched on Id. They are copied only where the invoice's own RFCReceptor
                        // is NULL or empty.
                        CadenaBuilder.AppendLine(" SELECT C.Id AS ID, C.Rfc_Receptor INTO #ReceptoresE ");
                        CadenaBuilder.AppendLine(" FROM " + NombreTablaCabecera2 + " C ( NOLOCK ) ");
                        CadenaBuilder.AppendLine(" WHERE C.Id IN ( SELECT ID FROM #FacturasE ); ");
                        CadenaBuilder.AppendLine(" UPDATE F SET F.RFCReceptor = R.Rfc_Receptor FROM #FacturasE F INNER JOIN #ReceptoresE R ON R.ID = F.ID WHERE ISNULL(F.RFCReceptor, '') = ''; ");
                        CadenaBuilder.AppendLine();
                        // RazonReceptor is filled from the same table in the same way, only where
                        // it is NULL or empty.
                        CadenaBuilder.AppendLine(" UPDATE F SET F.RazonReceptor = C.RazonReceptor FROM #FacturasE F INNER JOIN " + NombreTablaCabecera2 + " C ( NOLOCK ) ON C.Id = F.ID ");
                        CadenaBuilder.AppendLine(" WHERE ISNULL(F.RazonReceptor, '') = '' ");
                        CadenaBuilder.AppendLine(" ; ");
                        // A NULL Total becomes 0. Estatus_SAT is reduced to two values:
                        // 'CANCELADA' stays, and anything else, NULL included, becomes 'ACTIVA',
                        // because a NULL comparison is not true and falls to ELSE.
                        CadenaBuilder.AppendLine(" UPDATE F SET ");
                        CadenaBuilder.AppendLine(" F.Total = ISNULL(F.Total, 0) ");
                        CadenaBuilder.AppendLine(" , ");
                        CadenaBuilder.AppendLine(" F.Estatus_SAT = (CASE WHEN F.Estatus_SAT = 'CANCELADA' THEN 'CANCELADA' ELSE 'ACTIVA' END) ");
                        CadenaBuilder.AppendLine(" FROM #FacturasE F; ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" --PAGOS RELACIONADOS EMITIDAS ");
                        // #PagosE counts, for each Id, the header rows whose metodoPago is 'PPD'.
                        // PagosRelacionados gets that count as text, for example '1'. Invoices
                        // with no PPD row keep the empty placeholder.
                        CadenaBuilder.AppendLine(" SELECT PR.ID_Comprob_Fiscal AS ID, COUNT(1) AS Pagos ");
                        CadenaBuilder.AppendLine(" INTO #PagosE ");
                        CadenaBuilder.AppendLine(" FROM ( SELECT Id AS ID_Comprob_Fiscal ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine("          FROM " + NombreTablaEncabezado + " ( NOLOCK ) WHERE ISNULL(metodoPago, '') = 'PPD' ) PR ");
                        CadenaBuilder.AppendLine(" GROUP BY PR.ID_Comprob_Fiscal; ");
                        CadenaBuilder.AppendLine(" UPDATE F SET F.PagosRelacionados = CAST(P.Pagos AS NVARCHAR(20)) ");
                        CadenaBuilder.AppendLine(" FROM #FacturasE F INNER JOIN #PagosE P ON P.ID = F.ID; ");
                        CadenaBuilder.AppendLine(" --DATOS ADICIONALES EMITIDAS ");
                        // #AdicionalesE takes discount, subtotal, reference, exchange rate and
                        // payment-method name from the header, defaulting to 0, 0, '', 1 and ''.
                        // OPTION (RECOMPILE) makes SQL Server build a fresh plan for this
                        // statement on every run, sized to the temp table's current rows.
                        CadenaBuilder.AppendLine(" SELECT F.ID, ");
                        CadenaBuilder.AppendLine(" ISNULL(D.Descuento, 0) AS Descuento, ");
                        CadenaBuilder.AppendLine(" ISNULL(D.subTotal, 0) AS subTotal, ");
                        CadenaBuilder.AppendLine(" ISNULL(D.Referencia, '') AS Referencia, ");
                        CadenaBuilder.AppendLine(" ISNULL(D.TipoCambio, 1) AS TipoCambio, ");
                        CadenaBuilder.AppendLine(" ISNULL(D.metodoPagoNombre, '') AS metodoPagoNombre INTO #AdicionalesE ");
                        CadenaBuilder.AppendLine(" FROM " + NombreTablaEncabezado + " D ( NOLOCK ) INNER JOIN #FacturasE F ON F.ID = D.Id ");
                        CadenaBuilder.AppendLine(" OPTION (RECOMPILE); ");
                        CadenaBuilder.AppendLine(" --RESULTADO EMITIDAS ");
                        // The LEFT JOIN keeps invoices with no #AdicionalesE row. This column
                        // order must match the RECIBIDAS result SELECT, because Ambos combines
                        // both results with UNION ALL on SELECT *, which pairs columns by
                        // position.
                        CadenaBuilder.AppendLine(" SELECT F.*, A.Descuento, A.subTotal, A.Referencia, A.TipoCambio, A.metodoPagoNombre ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" INTO #ResultadoE ");
                        CadenaBuilder.AppendLine(" FROM #FacturasE F ");
                        CadenaBuilder.AppendLine(" LEFT JOIN #AdicionalesE A ON A.ID = F.ID; ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" --LIMPIEZA EMITIDAS ");
                        // The ANSI_WARNINGS and ARITHABORT settings changed here stay in force for
                        // the rest of the session batch, including the closing SELECT.
                        CadenaBuilder.AppendLine(" SET ANSI_WARNINGS OFF; ");
                        CadenaBuilder.AppendLine(" DROP TABLE #ImpuestosE; ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" DROP TABLE #ReceptoresE; ");
                        CadenaBuilder.AppendLine(" SET ANSI_WARNINGS ON; ");
                        CadenaBuilder.AppendLine(" DROP TABLE #PagosE; ");
                        CadenaBuilder.AppendLine(" SET ARITHABORT ON; ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" DROP TABLE #AdicionalesE; ");
                        CadenaBuilder.AppendLine(" DROP TABLE #FacturasE; ");
                        CadenaBuilder.AppendLine(" --ORDEN EMITIDAS ");
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoE SET Estatus_SAT = UPPER(Estatus_SAT); ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" --TOTALES EMITIDAS ");
                        // Defaults are applied again because of the LEFT JOIN: invoices with no
                        // #AdicionalesE row have NULL Descuento, subTotal and TipoCambio.
                        // TipoCambio defaults to 1, not 0.
                        CadenaBuilder.AppendLine(" UPDATE R SET ");
                        CadenaBuilder.AppendLine(" Total = ISNULL(Total, 0), ");
                        CadenaBuilder.AppendLine(" Descuento = ISNULL(Descuento, 0), ");
                        CadenaBuilder.AppendLine(" subTotal = ISNULL(subTotal, 0), ");
                        CadenaBuilder.AppendLine(" ImpuestoCantidad = ISNULL(ImpuestoCantidad, 0), ");
                        CadenaBuilder.AppendLine(" TipoCambio = ISNULL(TipoCambio, 1) ");
                        CadenaBuilder.AppendLine(" FROM #ResultadoE R ");
                        CadenaBuilder.AppendLine(" WHERE R.ID IS NOT NULL; ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" --ORIGEN EMITIDAS ");
                        // OriginType also picks what is deleted. Proveedores removes rows with an
                        // empty RFC, Clientes removes rows with an empty RFCReceptor, and other
                        // values remove rows with a NULL ID.
                        if (OriginType == CLS_Enums_Info.OriginType.Proveedores)
                        {
                            CadenaBuilder.AppendLine(" DELETE FROM #ResultadoE WHERE ISNULL(RFC, '') = ''; ");
                        }
                        else if (OriginType == CLS_Enums_Info.OriginType.Clientes)
                        {
                            CadenaBuilder.AppendLine(" DELETE FROM #ResultadoE WHERE ISNULL(RFCReceptor, '') = ''; ");
                        }
                        else
                        {
                            CadenaBuilder.AppendLine(" DELETE FROM #ResultadoE WHERE ID IS NULL; ");
                        }
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" --FIN EMITIDAS ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" CREATE INDEX IX_ResultadoE_ID ON #ResultadoE (ID); ");
                        CadenaBuilder.AppendLine(" CREATE INDEX IX_ResultadoE_RFC ON #ResultadoE (RFC); ");
                        // An RFC or RFCReceptor shorter than 12 characters is replaced by the
                        // fixed literal. The next statement then sets RazonReceptor to 'GENERICO
                        // PUBLICO' wherever RFCReceptor equals that literal, so it must run after
                        // the RFCReceptor update. NULL RFCs stay NULL, because LEN(NULL) < 12 is
                        // not true.
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoE SET RFC = 'XAXX010101ABC' WHERE LEN(RFC) < 12; ");
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoE SET RFCReceptor = 'XAXX010101ABC' WHERE LEN(RFCReceptor) < 12; ");
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoE SET RazonReceptor = 'GENERICO PUBLICO' WHERE RFCReceptor = 'XAXX010101ABC'; ");
                        // These updates turn any remaining NULLs into empty strings or the default
                        // document type, so callers get no NULL in these text columns.
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoE SET Referencia = '' WHERE Referencia IS NULL; ");
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoE SET PagosRelacionados = '' WHERE PagosRelacionados IS NULL; ");
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoE SET metodoPagoNombre = '' WHERE metodoPagoNombre IS NULL; ");
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoE SET TipoDocumento = 'CFDI_COMPROBANTE_FISCAL' WHERE TipoDocumento IS NULL; ");
                        CadenaBuilder.AppendLine(" --FIN RESULTADO EMITIDAS ");
                    }
                }

                if (!string.IsNullOrEmpty(NombreTablaEncabezado2))
                {
                    // The RECIBIDAS part mirrors the EMITIDAS part for AuditaNET and Ambos, using
                    // "D."-qualified columns and the other table family. It leaves only
                    // #ResultadoR behind.
                    if (Modulo == CLS_Enums_Info.InvoicesModule.AuditaNET || Modulo == CLS_Enums_Info.InvoicesModule.Ambos)
                    {
                        CadenaBuilder.AppendLine(" --FACTURAS RECIBIDAS ");
                        CadenaBuilder.AppendLine(" SELECT ");
                        // With '[' replaced by "D.", the columns read "D.ID, D.UUID, ..." against
                        // the Jetta_CFDI_Comprob_Fiscal_D header aliased D.
                        CadenaBuilder.AppendLine(CamposFactura.Replace("[", "D."));
                        CadenaBuilder.AppendLine(" ,'CFDI_COMPROBANTE_FISCAL' AS TipoDocumento, CAST(0 AS MONEY) AS ImpuestoCantidad, CAST(0 AS MONEY) AS Tasa_Impuesto, CAST('' AS NVARCHAR(MAX)) AS PagosRelacionados");
                        CadenaBuilder.AppendLine(" INTO #FacturasR ");
                        CadenaBuilder.AppendLine("   FROM " + NombreTablaEncabezado2 + " D WHERE " + FiltroOrigen.Replace("[", "D."));
                        CadenaBuilder.AppendLine("   AND ISNULL(D." + ColumnaOrigen + ", '') <> '' ");
                        CadenaBuilder.AppendLine(" ;");
                        CadenaBuilder.AppendLine(" --IMPUESTOS RECIBIDAS ");
                        // Here the prefix gives "D.ID_Comprob_Fiscal AS ID, MAX(D.Tasa) AS Tasa,
                        // SUM(D.Importe) AS ImpuestoCantidad". It resolves against the derived
                        // table aliased D just below, not against a header.
                        CadenaBuilder.AppendLine(" SELECT " + CamposImpuestos.Replace("[", "D."));
                        CadenaBuilder.AppendLine(" INTO #ImpuestosR ");
                        // Received taxes combine Jetta_CFDI_Comprob_Fiscal_Con_Importes_D rows
                        // with Jetta_CFDI_Comprob_Fiscal_Timbrado rows, limited to invoices whose
                        // header has Origen 'Fecha'.
                        CadenaBuilder.AppendLine(" FROM ( SELECT C.ID_Comprob_Fiscal, C.Tasa, C.Importe ");
                        CadenaBuilder.AppendLine("     FROM " + NombreTablaConImpuestosDetalle + " C ( NOLOCK ) UNION ALL SELECT ID_Comprob_Fiscal, Tasa, Importe ");
                        CadenaBuilder.AppendLine("     FROM " + NombreTablaTimbrado + " ( NOLOCK ) ) D WHERE D.ID_Comprob_Fiscal IN ( SELECT Id ");
                        CadenaBuilder.AppendLine("     FROM " + NombreTablaEncabezado2 + " ( NOLOCK ) WHERE Origen = 'Fecha' ) ");
                        CadenaBuilder.AppendLine(" GROUP BY D.ID_Comprob_Fiscal;");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" --ACTUALIZA IMPUESTOS RECIBIDAS ");
                        CadenaBuilder.AppendLine(" UPDATE F SET F.ImpuestoCantidad = I.ImpuestoCantidad, F.Tasa_Impuesto = I.Tasa ");
                        CadenaBuilder.AppendLine(" FROM #FacturasR F INNER JOIN #ImpuestosR I ON I.ID = F.ID; ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" --EMISORES RECIBIDAS ");
                        CadenaBuilder.AppendLine(" IF OBJECT_ID('tempdb..#EmisoresR') IS NOT NULL DROP TABLE #EmisoresR; ");
                        CadenaBuilder.AppendLine();
                        // Issuer RFCs come from the resolved CFDIJetta_Comprob_Fiscal_C table and
                        // fill only empty RFC values. RazonEmisor is filled from that table's
                        // socioNombre column in the same way.
                        CadenaBuilder.AppendLine(" SELECT C.Id AS ID, C.Rfc_Emisor INTO #EmisoresR ");
                        CadenaBuilder.AppendLine(" FROM " + NombreTablaCabecera + " C ( NOLOCK ) ");
                        CadenaBuilder.AppendLine(" WHERE C.Id IN ( SELECT ID FROM #FacturasR ); ");
                        CadenaBuilder.AppendLine(" UPDATE F SET F.RFC = E.Rfc_Emisor FROM #FacturasR F INNER JOIN #EmisoresR E ON E.ID = F.ID WHERE ISNULL(F.RFC, '') = ''; ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" UPDATE F SET F.RazonEmisor = C.socioNombre FROM #FacturasR F INNER JOIN " + NombreTablaCabecera + " C ( NOLOCK ) ON C.Id = F.ID ");
                        CadenaBuilder.AppendLine(" WHERE ISNULL(F.RazonEmisor, '') = '' ");
                        CadenaBuilder.AppendLine(" ; ");
                        CadenaBuilder.AppendLine(" UPDATE F SET  ");
                        CadenaBuilder.AppendLine(" F.Total = ISNULL(F.Total, 0)  ");
                        CadenaBuilder.AppendLine(" , ");
                        CadenaBuilder.AppendLine(" F.Estatus_SAT = (CASE WHEN F.Estatus_SAT = 'CANCELADA' THEN 'CANCELADA' ELSE 'ACTIVA' END)  ");
                        CadenaBuilder.AppendLine(" FROM #FacturasR F; ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" --PAGOS RELACIONADOS RECIBIDAS ");
                        CadenaBuilder.AppendLine(" SELECT PR.ID_Comprob_Fiscal AS ID, COUNT(1) AS Pagos  ");
                        CadenaBuilder.AppendLine(" INTO #PagosR ");
                        CadenaBuilder.AppendLine(" FROM ( SELECT Id AS ID_Comprob_Fiscal  ");
                        CadenaBuilder.AppendLine("          FROM " + NombreTablaEncabezado2 + " ( NOLOCK ) WHERE ISNULL(metodoPago, '') = 'PPD' ) PR  ");
                        CadenaBuilder.AppendLine(" GROUP BY PR.ID_Comprob_Fiscal;  ");
                        // PagosRelacionados gets the count of PPD header rows per Id, as in the
                        // EMITIDAS part.
                        CadenaBuilder.AppendLine(" UPDATE F SET F.PagosRelacionados = CAST(P.Pagos AS NVARCHAR(20)) FROM #FacturasR F INNER JOIN #PagosR P ON P.ID = F.ID; ");
                        CadenaBuilder.AppendLine();
                        // These are the same defaults as #AdicionalesE, but TipoCambio comes
                        // before Referencia here. The explicit SELECT into #ResultadoR puts the
                        // shared order back.
                        CadenaBuilder.AppendLine(" SELECT ");
                        CadenaBuilder.AppendLine(" F.ID, ");
                        CadenaBuilder.AppendLine(" ISNULL(D.Descuento, 0) AS Descuento,  ");
                        CadenaBuilder.AppendLine(" ISNULL(D.subTotal, 0) AS subTotal,  ");
                        CadenaBuilder.AppendLine(" ISNULL(D.TipoCambio, 1) AS TipoCambio,  ");
                        CadenaBuilder.AppendLine(" ISNULL(D.Referencia, '') AS Referencia, ");
                        CadenaBuilder.AppendLine(" ISNULL(D.metodoPagoNombre, '') AS metodoPagoNombre ");
                        CadenaBuilder.AppendLine(" INTO #AdicionalesR ");
                        CadenaBuilder.AppendLine(" FROM " + NombreTablaEncabezado2 + " D ( NOLOCK ) INNER JOIN #FacturasR F ON F.ID = D.Id ");
                        CadenaBuilder.AppendLine(" OPTION (RECOMPILE); ");
                        CadenaBuilder.AppendLine(" --RESULTADO RECIBIDAS ");
                        // This keeps #ResultadoE's column order, so the Ambos UNION ALL pairs
                        // matching columns.
                        CadenaBuilder.AppendLine(" SELECT F.*, A.Descuento, A.subTotal, A.Referencia, A.TipoCambio, A.metodoPagoNombre  ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" INTO #ResultadoR ");
                        CadenaBuilder.AppendLine(" FROM #FacturasR F ");
                        CadenaBuilder.AppendLine(" LEFT JOIN #AdicionalesR A ON A.ID = F.ID; ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" --LIMPIEZA RECIBIDAS ");
                        CadenaBuilder.AppendLine(" SET ANSI_WARNINGS OFF; ");
                        CadenaBuilder.AppendLine(" DROP TABLE #ImpuestosR; ");
                        CadenaBuilder.AppendLine(" DROP TABLE #EmisoresR; ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" DROP TABLE #PagosR; ");
                        CadenaBuilder.AppendLine(" SET ANSI_WARNINGS ON; ");
                        CadenaBuilder.AppendLine(" DROP TABLE #AdicionalesR; ");
                        CadenaBuilder.AppendLine(" SET ARITHABORT ON; ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" DROP TABLE #FacturasR; ");
                        CadenaBuilder.AppendLine(" --ORDEN RECIBIDAS ");
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoR SET Estatus_SAT = UPPER(Estatus_SAT); ");
                        CadenaBuilder.AppendLine(" --TOTALES RECIBIDAS ");
                        CadenaBuilder.AppendLine();
                        // Unlike the EMITIDAS totals, Tasa_Impuesto is also defaulted to 0 here.
                        CadenaBuilder.AppendLine(" UPDATE R SET  ");
                        CadenaBuilder.AppendLine(" ImpuestoCantidad = ISNULL(ImpuestoCantidad, 0),  ");
                        CadenaBuilder.AppendLine(" Total = ISNULL(Total, 0), ");
                        CadenaBuilder.AppendLine(" Descuento = ISNULL(Descuento, 0), ");
                        CadenaBuilder.AppendLine(" subTotal = ISNULL(subTotal, 0), ");
                        CadenaBuilder.AppendLine(" Tasa_Impuesto = ISNULL(Tasa_Impuesto, 0), ");
                        CadenaBuilder.AppendLine(" TipoCambio = ISNULL(TipoCambio, 1) ");
                        CadenaBuilder.AppendLine(" FROM #ResultadoR R ");
                        CadenaBuilder.AppendLine(" WHERE R.ID IS NOT NULL;  ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" --ORIGEN RECIBIDAS ");
                        // The deletions by OriginType are the same as in the EMITIDAS part.
                        if (OriginType == CLS_Enums_Info.OriginType.Proveedores)
                        {
                            CadenaBuilder.AppendLine(" DELETE FROM #ResultadoR WHERE ISNULL(RFC, '') = ''; ");
                        }
                        else if (OriginType == CLS_Enums_Info.OriginType.Clientes)
                        {
                            CadenaBuilder.AppendLine(" DELETE FROM #ResultadoR WHERE ISNULL(RFCReceptor, '') = ''; ");
                        }
                        else
                        {
                            CadenaBuilder.AppendLine(" DELETE FROM #ResultadoR WHERE ID IS NULL; ");
                        }
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" --FIN RECIBIDAS ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" CREATE INDEX IX_ResultadoR_ID ON #ResultadoR (ID); ");
                        CadenaBuilder.AppendLine(" CREATE INDEX IX_ResultadoR_RFC ON #ResultadoR (RFC); ");
                        // RFC and receiver-name normalisation is the same as in the EMITIDAS
                        // result, and the same statement order is needed.
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoR SET RFC = 'XAXX010101ABC' WHERE LEN(RFC) < 12; ");
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoR SET RFCReceptor = 'XAXX010101ABC' WHERE LEN(RFCReceptor) < 12; ");
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoR SET RazonReceptor = 'GENERICO PUBLICO' WHERE RFCReceptor = 'XAXX010101ABC'; ");
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoR SET Referencia = '' WHERE Referencia IS NULL; ");
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoR SET PagosRelacionados = '' WHERE PagosRelacionados IS NULL; ");
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoR SET metodoPagoNombre = '' WHERE metodoPagoNombre IS NULL; ");
                        CadenaBuilder.AppendLine(" UPDATE #ResultadoR SET TipoDocumento = 'CFDI_COMPROBANTE_FISCAL' WHERE TipoDocumento IS NULL; ");
                        CadenaBuilder.AppendLine(" --FIN RESULTADO RECIBIDAS ");
                        CadenaBuilder.AppendLine();
                    }
                }

                // The closing SELECT depends on the module and on which header names resolved.
                // When a needed name did not resolve, an empty eight-column result is returned
                // instead of a SELECT on temp tables that were never created. A Modulo value other
                // than Ambos, UsiControl or AuditaNET adds no closing SELECT.
                if (Modulo == CLS_Enums_Info.InvoicesModule.Ambos)
                {
                    if (string.IsNullOrEmpty(NombreTablaEncabezado) && string.IsNullOrEmpty(NombreTablaEncabezado2))
                    {
                        CadenaBuilder.AppendLine(" SELECT TOP 0 0 AS ID, '' AS UUID" + CadenaTablaImpuestosCabecera);
                    }
                    else if (!string.IsNullOrEmpty(NombreTablaEncabezado) && !string.IsNullOrEmpty(NombreTablaEncabezado2))
                    {
                        // The two temp results are combined with UNION ALL on SELECT *, which
                        // pairs columns by position.
                        CadenaBuilder.AppendLine(" --RESULTADO ");
                        CadenaBuilder.AppendLine(" SELECT * FROM #ResultadoE ");
                        CadenaBuilder.AppendLine(" UNION ALL ");
                        CadenaBuilder.AppendLine(" SELECT * FROM #ResultadoR ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" DROP TABLE #ResultadoE; ");
                        CadenaBuilder.AppendLine(" DROP TABLE #ResultadoR; ");
                        // #Conceptos exists only when a header name resolved, so it is dropped
                        // only if OBJECT_ID finds it.
                        CadenaBuilder.AppendLine(" IF OBJECT_ID('tempdb..#Conceptos') IS NOT NULL DROP TABLE #Conceptos; ");
                    }
                    else if (!string.IsNullOrEmpty(NombreTablaEncabezado))
                    {
                        CadenaBuilder.AppendLine(" --RESULTADO EMITIDAS ");
                        CadenaBuilder.AppendLine(" SELECT * FROM #ResultadoE ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" DROP TABLE #ResultadoE; ");
                        CadenaBuilder.AppendLine(" IF OBJECT_ID('tempdb..#Conceptos') IS NOT NULL DROP TABLE #Conceptos; ");
                    }
                    else
                    {
                        CadenaBuilder.AppendLine(" --RESULTADO RECIBIDAS ");
                        CadenaBuilder.AppendLine(" SELECT * FROM #ResultadoR ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" DROP TABLE #ResultadoR; ");
                        CadenaBuilder.AppendLine(" IF OBJECT_ID('tempdb..#Conceptos') IS NOT NULL DROP TABLE #Conceptos; ");
                    }
                }
                else if (Modulo == CLS_Enums_Info.InvoicesModule.UsiControl)
                {
                    if (string.IsNullOrEmpty(NombreTablaEncabezado))
                    {
                        CadenaBuilder.AppendLine(" SELECT TOP 0 0 AS ID, '' AS UUID" + CadenaTablaImpuestosCabecera);
                    }
                    else
                    {
                        CadenaBuilder.AppendLine(" --RESULTADO EMITIDAS ");
                        CadenaBuilder.AppendLine(" SELECT * FROM #ResultadoE ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" DROP TABLE #ResultadoE; ");
                        CadenaBuilder.AppendLine(" IF OBJECT_ID('tempdb..#Conceptos') IS NOT NULL DROP TABLE #Conceptos; ");
                    }
                }
                else if (Modulo == CLS_Enums_Info.InvoicesModule.AuditaNET)
                {
                    if (string.IsNullOrEmpty(NombreTablaEncabezado2))
                    {
                        CadenaBuilder.AppendLine(" SELECT TOP 0 0 AS ID, '' AS UUID" + CadenaTablaImpuestosCabecera);
                    }
                    else
                    {
                        CadenaBuilder.AppendLine(" --RESULTADO RECIBIDAS ");
                        CadenaBuilder.AppendLine(" SELECT * FROM #ResultadoR ");
                        CadenaBuilder.AppendLine();
                        CadenaBuilder.AppendLine(" DROP TABLE #ResultadoR; ");
                        CadenaBuilder.AppendLine(" IF OBJECT_ID('tempdb..#Conceptos') IS NOT NULL DROP TABLE #Conceptos; ");
                    }
                }

                // The whole batch runs in one call with 9999999 as the last SqlHelper argument.
                // The returned DataTable holds the closing SELECT's rows.
                return SqlHelper.ExecuteDatatable(CadenaBuilder.ToString(), NewConnexion, 9999999);

            }
            catch (Exception ex)
            {
                // The "Error en query: " prefix marks failures from this method. As elsewhere,
                // only the inner message is kept.
                throw new Exception(string.Format("Error en query: {0}", ex.Message));
            }
        }
    }
}
