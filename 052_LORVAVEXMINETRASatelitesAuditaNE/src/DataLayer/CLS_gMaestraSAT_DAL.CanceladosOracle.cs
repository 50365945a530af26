/*
 * Exports cancelled invoice UUIDs from an in-memory audit table into an Oracle table, and serves
 * the SQL Server side of the SAT master book: it builds that audit table's empty shape, reads and
 * updates single records, installs and runs two report procedures, and deletes records in cascade.
 * GetStructureFenreVik supplies the columns that GetCanceladosOracle reads (UUIDSAT, FechaNum) and
 * writes back (Exportado), so its result is the expected DT_Aud shape.
 * VerifyStoredProcedureComprobantesSAT creates or alters the procedures that
 * ObtenerComprobantesSAT and ObtenerComplementosPagoSAT call, so it has to run first. The deletion
 * path relies on call order on one SQL transaction: CreateTableUUIDS_TMP, then ExecDeleteUUIDs,
 * which reads whatever rows are in #UUIDExistentes, then DROPTableUUIDS_TMP. The methods share the
 * inherited ConnectionString, BookName and HeaderTableName, and several of them overwrite
 * HeaderTableName.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.Common.Interfaces;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.DataAccess;
using System.Collections;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using Oracle.ManagedDataAccess.Client;
using appGlobal = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        #region Métodos Públicos
        /// <summary>
        /// Each read returns a new CLS_gMaestraSATFieldNames, so inherited code that resolves
        /// columns through FieldName uses the SAT column set.
        /// </summary>
        public override CLS_gMaestraInfo.FieldNames FieldName
        {
            get { return new CLS_gMaestraSATFieldNames(); }
        }

        /// <summary>
        /// Runs ListaUUIDs as the entire Oracle SELECT, which gives the rows already stored. If it
        /// returns none, every DT_Aud row is inserted. Otherwise only rows whose UUIDSAT is not
        /// among the returned FACT_UUID values are inserted. The inserts go through a
        /// builder-generated INSERT inside one ReadCommitted transaction. Only after the commit are
        /// the sent rows marked in their Exportado column. The method returns the same DT_Aud
        /// instance it received, modified in place, not ReturnDt.
        /// </summary>
        public DataTable GetCanceladosOracle(string m_Servidor , string m_protocolo, string m_puerto, string m_Service_Name,string m_database, string m_usuario, string m_password,string ListaUUIDs,DataTable DT_Aud,SplashScreenManager SP, string TablaCancelaciones)
        {
            StringBuilder Strings = new StringBuilder();
            DataTable ReturnDt;
            string m_lstUUids = string.Empty;
            List<DataRow> filasExportadas = new List<DataRow>();
            // Connects through an inline TNS descriptor built from protocol, host, port and
            // service name, with a 60-second connection timeout; m_database is not part of it.
            OracleConnection connectionOracle = new OracleConnection(
                string.Format("Data Source=(DESCRIPTION=(ADDRESS=(PROTOCOL={0})(HOST={1})(PORT={2}))(CONNECT_DATA=(SERVICE_NAME={3})));User Id = {4}; Password = {5}; Connection Timeout=60; ",
                m_protocolo, m_Servidor, m_puerto, m_Service_Name, m_usuario, m_password)
                );
            try
            {
                DataSet DataSetSelect = new DataSet();
               
                DataSet DataSetInsert = new DataSet();
               
                connectionOracle.Open();            
                OracleCommand SelectCommand = new OracleCommand();
                SelectCommand.Connection = connectionOracle;
                // string.Format("{0}") leaves the text unchanged, so the caller's string is
                // executed verbatim as the query.
                SelectCommand.CommandText = string.Format("{0}",ListaUUIDs);
                SelectCommand.CommandType = CommandType.Text;
                OracleDataAdapter DataAdapterSelect = new OracleDataAdapter();
                DataAdapterSelect.SelectCommand = SelectCommand;
                // The DataSet is new, so the filled table is its only table; Tables[0] and
                // Tables[TablaCancelaciones] below name the same table. The connection is already
                // open, so Fill leaves it open for the transaction.
                DataAdapterSelect.Fill(DataSetInsert,string.Format("{0}",TablaCancelaciones));
                
                // OracleCommandBuilder derives its INSERT from the SELECT's schema, so the query
                // has to read the target table and return the four FACT_ columns that new rows set
                // below.
                OracleCommandBuilder cb = new OracleCommandBuilder(DataAdapterSelect);
                // The generated command is assigned to InsertCommand explicitly so the transaction
                // can be attached to it before Update runs.
                DataAdapterSelect.InsertCommand = cb.GetInsertCommand();                
                ReturnDt = DataSetInsert.Tables[0];
                // The transaction starts after Fill, so the read above is not part of it; only the
                // inserts sent by Update commit or roll back together.
                OracleTransaction OracleTransaction = connectionOracle.BeginTransaction(IsolationLevel.ReadCommitted);
                DataAdapterSelect.InsertCommand.Transaction = OracleTransaction;
                // An empty result means none of the audit rows is in Oracle yet, so every row in
                // DT_Aud is queued.
                if (ReturnDt.Rows.Count == 0)
                {
                    try 
                    {
                        int linea = 0;
                        foreach (DataRow _DR_Aud in DT_Aud.Rows)
                        {
                            linea++;
                            // The splash manager is used on every row, so SP must not be null
                            // whenever DT_Aud has rows.
                            SP.SetWaitFormDescription("Exportando " + linea.ToString() + " de " + DT_Aud.Rows.Count.ToString());
                            // Rows are collected here but marked as exported only after the
                            // commit, so a failed export leaves DT_Aud unmarked.
                            filasExportadas.Add(_DR_Aud);
                            DataRow _DR = DataSetInsert.Tables[TablaCancelaciones].NewRow();
                            _DR["FACT_UUID"] = _DR_Aud["UUIDSAT"].ToString();
                            // Builds today's date as yyyyMMdd with zero padding; for month 3 and
                            // day 5 the text is the year followed by "03" and "05".
                            _DR["FACT_FCARGA"] = DateTime.Today.Year.ToString() + DateTime.Today.Month.ToString().PadLeft(2, '0') + DateTime.Today.Day.ToString().PadLeft(2, '0');
                            _DR["FACT_HCARGA"] = DateTime.Now.ToString("HHmmss");
                            // FechaNum comes from GetStructureFenreVik as yyyyMMdd, or '00000000'
                            // when there is no cancellation date.
                            _DR["FACT_FCANC"] = _DR_Aud["FechaNum"].ToString();
                            DataSetInsert.Tables[TablaCancelaciones].Rows.Add(_DR);
                        }
                        
                    }
                    catch(Exception ex)
                    {
                        // Only in-memory row building can fail here, so nothing has been sent yet.
                        // The error is rethrown as a plain Exception that carries only the
                        // message.
                        OracleTransaction.Rollback();
                        connectionOracle.Close();
                        throw new Exception(ex.Message);
                    }

          
                }
                else
                {
                    if (ReturnDt.Rows.Count > 0)
                    {
                        foreach (DataRow _DR in ReturnDt.Rows)
                        {                        
                            // Builds a quoted, comma-separated list for the filter below; stored
                            // UUIDs A and B give 'A','B'.
                            if (string.IsNullOrEmpty(m_lstUUids)) { m_lstUUids = "'" + _DR["FACT_UUID"].ToString() + "'"; }
                            else { m_lstUUids = m_lstUUids + ",'" + _DR["FACT_UUID"].ToString() + "'"; }                        
                        }
                    }
                    // DataTable.Select keeps only audit rows that are not stored yet. If Oracle
                    // holds A and B and DT_Aud holds A, B and C, only C is queued. The rows are
                    // DT_Aud's own, so the later Exportado mark lands on them.
                    DataRow[] CurRows = DT_Aud.Select(string.Format("UUIDSAT NOT IN ({0})", m_lstUUids));
                    int linea2 = 0;
                    foreach (DataRow _DR_Aud in CurRows)
                    {
                        linea2++;
                        // The counter counts only new rows but the total is all of DT_Aud, so with
                        // one new row out of three the text reads "Exportando 1 de 3".
                        SP.SetWaitFormDescription("Exportando " + linea2.ToString() + " de " + DT_Aud.Rows.Count.ToString());
                        filasExportadas.Add(_DR_Aud);
                        DataRow _DR = DataSetInsert.Tables[TablaCancelaciones].NewRow();
                        _DR["FACT_UUID"] = _DR_Aud["UUIDSAT"].ToString();
                        _DR["FACT_FCARGA"] = DateTime.Today.Year.ToString() + DateTime.Today.Month.ToString().PadLeft(2, '0') + DateTime.Today.Day.ToString().PadLeft(2, '0');
                        _DR["FACT_HCARGA"] = DateTime.Now.ToString("HHmmss");
                        _DR["FACT_FCANC"] =  _DR_Aud["FechaNum"].ToString();
                        DataSetInsert.Tables[TablaCancelaciones].Rows.Add(_DR);
                    }
                }
                    
                try
                {
                    // Update sends only rows in the Added state through InsertCommand. Rows loaded
                    // by Fill are Unchanged and are not sent again.
                    DataAdapterSelect.Update(DataSetInsert, TablaCancelaciones);
                    OracleTransaction.Commit();                    
                }
                catch (Exception ex)
                {
                    // Rolling back removes every insert from this batch, so Oracle never keeps
                    // part of an export. Because marking happens after this block, DT_Aud stays
                    // unmarked on failure.
                    OracleTransaction.Rollback();
                    connectionOracle.Close();
                    throw new Exception(ex.Message);
                }
                // DT_Aud needs a writable text column named Exportado, which GetStructureFenreVik
                // provides as an empty string.
                foreach (DataRow _DR_Exp in filasExportadas)
                {
                    _DR_Exp["Exportado"] = "Exportado";
                }
                connectionOracle.Dispose();
                return DT_Aud;
            }
            catch (Exception ex )
            {
                connectionOracle.Close();
                throw new Exception(ex.Message);
            }
            finally
            {
                // Runs on every exit path, including after a catch block has already closed the
                // connection.
                connectionOracle.Close();
            }
        }


        /// <summary>
        /// Returns the empty audit table used as DT_Aud: the SAT master columns plus FechaNum,
        /// Exportado and RFCEmpresa. The WHERE clause yields the schema with no rows.
        /// </summary>
        public DataTable GetStructureFenreVik()
        {
            StringBuilder strQry = new StringBuilder();
            string filtroCte = string.Empty;
            string filtroCteRec = string.Empty;
            CLS_GeneralConfig_BAL _GeneralConfigBAL = new CLS_GeneralConfig_BAL();
            _GeneralConfigBAL.GetGeneralConfigInfo();
            try
            {
                // ISNULL turns missing VAT, subtotal and total amounts into 0 for any caller that
                // fills rows through this same column list.
                strQry.AppendLine("SELECT UUIDSAT,TipoComprobanteSAT,OrigenSAT ,FolioSAT ,SerieSAT , RFCEmisorSAT  ,RazonSocialEmisorSAT, RFCReceptorSAT , RazonSocialReceptorSAT,ISNULL(IvaSAT,0) as IvaSAT ,ISNULL(SubtotalSAT,0) as SubtotalSAT,ISNULL(TotalSAT,0) as TotalSAT,FechaCancelacionSAT,");
                strQry.AppendLine("case ");
                strQry.AppendLine("when isnull(FechaCancelacionSAT,'')<>'' then ");
                // STR(n, 2) right-aligns the month and day in two characters, and REPLACE turns
                // the leading space into '0'. Month 3 gives " 3" and then "03", so the result is
                // yyyyMMdd.
                strQry.AppendLine("CAST(YEAR (FechaCancelacionSAT) AS nvarchar(10)) + CAST(REPLACE(STR(MONTH (FechaCancelacionSAT), 2), SPACE(1), '0') AS nvarchar (5)) +CAST(REPLACE(STR(DAY (FechaCancelacionSAT), 2), SPACE(1), '0') AS nvarchar (5))");
                strQry.AppendLine("\telse ");
                strQry.AppendLine("\t\t'00000000'");
                // Exportado starts empty and is set to "Exportado" by GetCanceladosOracle once a
                // row is committed to Oracle.
                strQry.AppendLine("\tend AS FechaNum,'' as Exportado,'' as RFCEmpresa");
                // 1>2 is never true, so the query returns column metadata only.
                strQry.AppendLine(string.Format("FROM gMaestraSAT   WHERE 1>2"));
                return SqlHelper.ExecuteDatatable(strQry.ToString(), ConnectionString);
            }
            catch (Exception e) { throw new Exception(e.Message); }
        }
        /// <summary>
        /// Writes only Observaciones1 of record gMaestraInfo.ID in the book named by BookName,
        /// using Conn rather than the inherited ConnectionString. Returns 0 when gMaestraInfo is
        /// null or the book has no header table name. Otherwise it returns whatever
        /// Functions.UpdateinBook returns. Errors are rethrown with the prefix "UpdateMetadata:".
        /// </summary>
        public int UpdateCalendarioPago(CLS_gMaestraInfo gMaestraInfo , string Conn)
        {
            try
            {
                if (gMaestraInfo != null)
                {
                    List<CLS_FieldValues> fieldValues = new List<CLS_FieldValues>();
                    fieldValues.Add(new CLS_FieldValues(FieldName.Observaciones1, gMaestraInfo.Observaciones1, FieldType.varchar));
                    CLS_MAESTRA _MAESTRA = new CLS_MAESTRA { ConnectionString = Conn };
                    // This assigns the inherited HeaderTableName field, so the lookup also changes
                    // shared state that later calls read.
                    HeaderTableName = _MAESTRA.GetHeaderTableName(BookName);

                    // The table name is used only as an existence check; the update itself goes
                    // through the book name.
                    if (!string.IsNullOrWhiteSpace(HeaderTableName))
                    {
                        return Functions.UpdateinBook(BookName, fieldValues, null,gMaestraInfo.ID, Conn);
                    }
                }

                return 0;
            }
            catch (Exception ex)
            {

                throw new Exception(string.Format("UpdateMetadata: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Finds the book's physical header table on conn and loads the first row whose UUIDSAT
        /// matches exactly. The row is mapped through the base GetEntityObjects with the SAT field
        /// names. Returns null when the book has no header table or nothing matches; when several
        /// rows match, only the first is used.
        /// </summary>
        public CLS_gMaestraInfo GetEntityObjectsByUUIDFenreVik(string UUID, string conn)
        {
            try
            {
                CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();
                CLS_MAESTRA _MAESTRA = new CLS_MAESTRA { ConnectionString = conn };
                HeaderTableName = _MAESTRA.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // A null UUID becomes an empty string, and single quotes are doubled, so a'b
                    // is sent as 'a''b'.
                    DataTable datatable = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE UUIDSAT = '{1}'", HeaderTableName, (UUID ?? string.Empty).Replace("'", "''")), conn);
                    if (datatable != null && datatable.Rows.Count > 0)
                    {
                        return base.GetEntityObjects(datatable.Rows[0], new CLS_gMaestraSATFieldNames());
                    }
                }
               
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

            return null;
        }
        /// <summary>
        /// Installs the two report procedures from resource scripts so that the script can be
        /// rerun. When a procedure already exists, the script's CREATE PROCEDURE text is changed to
        /// ALTER PROCEDURE. Replace is case-sensitive, so the resource has to contain that keyword
        /// in exactly this case.
        /// </summary>
        public void VerifyStoredProcedureComprobantesSAT()
        {
          
            string sqlDropStored = Resources.sp_AuditaNet_ComprobantesSAT.ToString();
            if (verifyIfStoredExists("usp_RPT_AuditaNet_ComprobantesSAT"))
            {
                sqlDropStored = sqlDropStored.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }
            // The script runs on the inherited ConnectionString, so the procedures are created in
            // that database, which the report methods below also use.
            SqlHelper.ExecuteNonQuery(sqlDropStored, ConnectionString);

            sqlDropStored = Resources.sp_AuditaNet_ComplementosPagoSAT.ToString();
            if (verifyIfStoredExists("usp_RPT_AuditaNet_ComplementosPagoSAT"))
            {
                sqlDropStored = sqlDropStored.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }
            SqlHelper.ExecuteNonQuery(sqlDropStored, ConnectionString);
        }

        /// <summary>
        /// Checks sysobjects by name only, so an object of any type with that name counts as
        /// existing. The query returns 1 or 0, which Convert.ToBoolean maps to true or false.
        /// </summary>
        bool verifyIfStoredExists(string StoredName)
        {
            try
            {
                var sql = new StringBuilder();
                sql.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" + StoredName + "') BEGIN");
                sql.AppendLine("SELECT 1");
                sql.AppendLine("END");
                sql.AppendLine("ELSE BEGIN");
                sql.AppendLine("SELECT 0");
                sql.AppendLine("END");
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(sql.ToString(), ConnectionString));
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        #region INFORMACION INICIO COMPROBANTES

        /// <summary>
        /// Calls the same procedure twice with the same filters, first for headers (ENCABEZADO) and
        /// then for concept lines (CONCEPTOS). It links them through the "Conceptos" relation on
        /// UUIDSAT. That DataRelation constructor also creates constraints. Header UUIDSAT values
        /// must therefore be unique, and each concept's UUIDSAT must exist among the headers, or
        /// Relations.Add throws. Any such error comes back with the prefix
        /// "ObtenerComprobantesSAT:".
        /// </summary>
        public DataSet ObtenerComprobantesSAT(DateTime fechaInicio, DateTime fechafin, string Origen, string tipoFecha,string UUIDs,string RFCs)
        {
            try
            {
                Hashtable htData = new Hashtable();
                htData.Add("@FHINICIO", fechaInicio);
                htData.Add("@FHFIN", fechafin);
                htData.Add("@ORIGEN", Origen);
                // A null tipoFecha throws here, and the error comes back wrapped by the catch
                // below.
                htData.Add("@TIPOFECHA", tipoFecha.ToUpper());
                htData.Add("@TIPOCOMPROBANTE", "ENCABEZADO");
                htData.Add("@UUIDS", UUIDs);
                htData.Add("@RFCS", RFCs);
                DataTable dtEncabezado = SqlHelper.GetTableFromStoredProcedure("usp_RPT_AuditaNet_ComprobantesSAT", htData, ConnectionString);


                DataSet dsComprobantesReporteSAT = new DataSet();
                dsComprobantesReporteSAT.Tables.Add(dtEncabezado);

                // Only the type parameter changes, so both result sets cover the same dates,
                // origin, UUIDs and RFCs.
                htData["@TIPOCOMPROBANTE"] = "CONCEPTOS";
                DataTable dtConceptos = SqlHelper.GetTableFromStoredProcedure("usp_RPT_AuditaNet_ComprobantesSAT", htData, ConnectionString);
                dsComprobantesReporteSAT.Tables.Add(dtConceptos);

                DataRelation Conceptos = new DataRelation("Conceptos",
                                    dtEncabezado.Columns["UUIDSAT"],
                                    dtConceptos.Columns["UUIDSAT"]);
                dsComprobantesReporteSAT.Relations.Add(Conceptos);

                return dsComprobantesReporteSAT;
            }
            catch (Exception ex) { throw new Exception(string.Format("ObtenerComprobantesSAT: {0}", ex.Message)); }          
        }

        public DataSet ObtenerComplementosPagoSAT(DateTime fechaInicio, DateTime fechafin, string Origen, string tipoFecha, string UUIDs, string RFCs)
        {
            try
            {
                Hashtable htData = new Hashtable();
                htData.Add("@FECHAINICIO", fechaInicio);
                htData.Add("@FECHAFIN", fechafin);
                htData.Add("@ORIGEN", Origen);
                htData.Add("@TIPOFECHA", tipoFecha.ToUpper());
                htData.Add("@TIPO", "PAGOS");
                htData.Add("@UUID", UUIDs);
                htData.Add("@RFCS", RFCs);

                DataTable dtPagos = SqlHelper.GetTableFromStoredProcedure("usp_RPT_AuditaNet_ComplementosPagoSAT", htData, ConnectionString);

                DataSet dsComprobantesReporteSAT = new DataSet();
                dsComprobantesReporteSAT.Tables.Add(dtPagos);

                if (dtPagos != null && dtPagos.Rows.Count > 0)
                {
                    htData["@TIPO"] = "FACTURAS";
                    DataTable dtFacturas = SqlHelper.GetTableFromStoredProcedure("usp_RPT_AuditaNet_ComplementosPagoSAT", htData, ConnectionString);
                    dsComprobantesReporteSAT.Tables.Add(dtFacturas);

                    // Tables[0] is the payments table and Tables[1] the invoices table. Each
                    // invoice's "UUID COMPLEMENTO" has to match a payment's UUIDSAT, and payment
                    // UUIDSAT values have to be unique, or the constraint check in Relations.Add
                    // throws.
                    DataRelation Impuestos = new DataRelation("Impuestos",
                                        dsComprobantesReporteSAT.Tables[0].Columns["UUIDSAT"],
                                        dsComprobantesReporteSAT.Tables[1].Columns["UUID COMPLEMENTO"]);
                    dsComprobantesReporteSAT.Relations.Add(Impuestos);
                }
                
                return dsComprobantesReporteSAT;
            }
            catch (Exception ex) { throw new Exception(string.Format("ObtenerComprobantesSAT: {0}", ex.Message)); }
        }


        #region CALNOVIO CUSTOM
        /// <summary>
        /// #UUIDExistentes is a session temp table in SQL Server, so it exists only on this
        /// transaction's connection. ExecDeleteUUIDs and DROPTableUUIDS_TMP have to use the same
        /// transaction. Calling this twice on one session fails because the table already exists.
        /// </summary>
        public void CreateTableUUIDS_TMP(ref System.Data.SqlClient.SqlTransaction transacConnection)
        {
            try
            {
                SqlHelper.ExecuteDatatable(@"CREATE TABLE #UUIDExistentes(NUM_DOC numeric (9, 0), UUID NVARCHAR(50))",transacConnection);
                
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_gMaestraSAT_DAL.CreateTableUUIDS_TMP: " + ex.Message);
            }
        }
        /// <summary>
        /// Fails if #UUIDExistentes was never created on this session or was already dropped.
        /// </summary>
        public void DROPTableUUIDS_TMP(ref System.Data.SqlClient.SqlTransaction transacConnection)
        {
            try
            {
                SqlHelper.ExecuteDatatable(@"DROP TABLE #UUIDExistentes", transacConnection);

            }
            catch (Exception ex)
            {
                throw new Exception("CLS_gMaestraSAT_DAL.DROPTableUUIDS_TMP: " + ex.Message);
            }
        }

        /// <summary>
        /// Deletes every master record matched by #UUIDExistentes together with its dependent rows,
        /// in one SQL batch on the caller's transaction. Commit or rollback is left to the caller.
        /// Physical table names are looked up beforehand on the inherited ConnectionString, outside
        /// that transaction.
        /// </summary>
        public void ExecDeleteUUIDs(ref System.Data.SqlClient.SqlTransaction transacConnection)
        {
            try
            {
                CLS_MAESTRA _MAESTRA = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                string gMaestraSAT = _MAESTRA.GetHeaderTableName("gMaestraSAT");
                string gComprobanteSATENC = _MAESTRA.GetHeaderTableName("gComprobanteSATENC");
                string gComprobanteSATDET = _MAESTRA.GetDetailTableName("gComprobanteSATENC");
                string ACuentaTercerosSAT = _MAESTRA.GetHeaderTableName("ACuentaTercerosSAT");
                string ImpuestosTraslados = _MAESTRA.GetHeaderTableName("Aud_ImpuestosTraslados");
                string ImpuestosRetenciones = _MAESTRA.GetHeaderTableName("Aud_ImpuestosRetenciones");
                string ComplementosPagosPagoSAT = _MAESTRA.GetHeaderTableName("ComplementosPagosPagoSAT");
                string ComplementosPagosDoctoRelacionadoSAT = _MAESTRA.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                string ComplementosPagoImpuestosSAT = _MAESTRA.GetHeaderTableName("ComplementosPagosImpuestosSAT");
                string ComplementosPagoTrasladosSAT =  _MAESTRA.GetHeaderTableName("ComplementosPagosTrasladoSAT");
                string ComplementosPagoRetencionSAT = _MAESTRA.GetHeaderTableName("ComplementosPagosRetencionSAT");
                string ComplementosPagoTotalesSAT = _MAESTRA.GetHeaderTableName("ComplementosPagosTotalesSAT");
                string RecibosSAT = _MAESTRA.GetHeaderTableName("gRecibosSAT");
                string ComercioExteriorSAT = _MAESTRA.GetHeaderTableName("ComercioExteriorSAT");
                string ComercioExteriorMercanciaSAT = _MAESTRA.GetHeaderTableName("ComercioExteriorMercanciaSAT");
                string MercanciaDescripcionEspecificaSAT = _MAESTRA.GetHeaderTableName("MercanciaDescripcionEspecificaSAT");
                string Aud_ImpuestoProducto = _MAESTRA.GetHeaderTableName("Aud_ImpuestoProducto");
                string AddendaNumOrden = _MAESTRA.GetHeaderTableName("AddendaNumOrdenSAT");
                string EstadoDeCuentaCombustible = _MAESTRA.GetHeaderTableName("EstadoDeCuentaCombustibleSAT");
                string ValesDeDespensaSAT = _MAESTRA.GetHeaderTableName("ValesDeDespensaSAT");
                string ValesDeDespensaDetalleSAT = _MAESTRA.GetDetailTableName("ValesDeDespensaSAT");
                string TipoRelacionCFDISAT = _MAESTRA.GetHeaderTableName("TipoRelacionCFDISAT");
                string UUIDRelacionadoCFDISAT = _MAESTRA.GetHeaderTableName("UUIDRelacionadoCFDISAT");
              
                StringBuilder Strings = new StringBuilder();
                // Each temp table holds ids captured before a parent delete. Later deletes join to
                // these captured ids, because the parent rows they depend on are already gone by
                // then.
                Strings.AppendLine(@"CREATE TABLE #UUIDSELIMINAR(NUM_DOC INT, UUID NVARCHAR(50))");
                Strings.AppendLine(@"CREATE TABLE #GCOMPENC (NUM_DOC INT , IDMAESTRASAT INT)");
                Strings.AppendLine(@"CREATE TABLE #GCOMPDET (NUM_DOC INT , IDDET INT)");
                Strings.AppendLine(@"CREATE TABLE #IDSPAGOS(NUM_DOC INT)");
                Strings.AppendLine(@"CREATE TABLE #IDCOMERCIO (NUM_DOC INT)");
                Strings.AppendLine(@"CREATE TABLE #IDCOMERCIOM (NUM_DOC INT)");
                Strings.AppendLine(@"CREATE TABLE #IDVALES(NUM_DOC INT)");
                Strings.AppendLine(@"CREATE TABLE #IDIMPUESTOS(NUM_DOC INT)");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--GMAESTRASAT");
                Strings.AppendLine(@"INSERT INTO #UUIDSELIMINAR");
                // Matching is by prefix: a listed UUID ABC selects both ABC and any UUIDSAT that
                // starts with ABC. COLLATE DATABASE_DEFAULT on both sides lets the temp table,
                // which lives in tempdb, be compared with the book table. Only positive NUM_DOC
                // rows are selected.
                Strings.AppendLine(@"SELECT G.NUM_DOC, G.UUIDSAT FROM #UUIDEXISTENTES U INNER JOIN "+ gMaestraSAT + @" G ON G.UUIDSAT COLLATE DATABASE_DEFAULT LIKE U.UUID +'%' COLLATE DATABASE_DEFAULT WHERE G.NUM_DOC > 0");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"DELETE G FROM GMAESTRASAT G INNER JOIN #UUIDSELIMINAR U ON G.NUM_DOC = U.NUM_DOC ");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--GCOMPROBANTESATENC");
                Strings.AppendLine(@"INSERT INTO #GCOMPENC");
                // Captures each comprobante header's NUM_DOC linked to a matched master, so detail
                // lines and receipts can still be found after the headers are deleted.
                Strings.AppendLine(@"SELECT C.NUM_DOC, C.IDGMAESTRASAT FROM #UUIDSELIMINAR U INNER JOIN " + gComprobanteSATENC + @" C ON C.IDGMAESTRASAT = U.NUM_DOC ");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"DELETE C FROM " + gComprobanteSATENC + @" C INNER JOIN #GCOMPENC GC ON GC.NUM_DOC = C.NUM_DOC ");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--GCOMPROBANTESATDET");
                Strings.AppendLine(@"INSERT INTO #GCOMPDET");
                // Detail lines share their header's NUM_DOC. IDDET is kept because product taxes
                // reference detail lines by it.
                Strings.AppendLine(@"SELECT D.NUM_DOC, D.IDDET FROM #GCOMPENC GC INNER JOIN " + gComprobanteSATDET + @" D ON GC.NUM_DOC = D.NUM_DOC");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"DELETE D FROM " + gComprobanteSATDET + @" D INNER JOIN #GCOMPDET GC ON GC.NUM_DOC = D.NUM_DOC ");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--AUD_IMPUESTOPRODUCTO");
                // Product taxes hang off detail lines through IDDETALLE = IDDET, which is why
                // #GCOMPDET had to be filled first.
                Strings.AppendLine(@"DELETE P FROM " + Aud_ImpuestoProducto + @" P INNER JOIN #GCOMPDET D ON D.IDDET = P.IDDETALLE WHERE P.NUM_DOC >0");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--IMPUESTOSTRASLADOS");
                // Transferred and withheld taxes point straight at the master through
                // IDCOMPROBANTE, so they need no intermediate ids.
                Strings.AppendLine(@"DELETE C FROM " + ImpuestosTraslados + @" C INNER JOIN #UUIDSELIMINAR U ON C.IDCOMPROBANTE = U.NUM_DOC ");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--IMPUESTOSRETENCIONES");
                Strings.AppendLine(@"DELETE C FROM " + ImpuestosRetenciones + @" C INNER JOIN #UUIDSELIMINAR U ON C.IDCOMPROBANTE = U.NUM_DOC ");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--COMPLEMENTOSPAGOSPAGOSAT");
                Strings.AppendLine(@"INSERT INTO #IDSPAGOS");
                // Payment complements reference the master through OPERACIONIDSAT. Their own
                // NUM_DOC values, kept in #IDSPAGOS, identify related documents and payment tax
                // headers below.
                Strings.AppendLine(@"SELECT P.NUM_DOC FROM " + ComplementosPagosPagoSAT + @" P INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = P.OPERACIONIDSAT WHERE P.NUM_DOC > 0");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"DELETE P FROM " + ComplementosPagosPagoSAT + @" P INNER JOIN #IDSPAGOS U ON U.NUM_DOC = P.NUM_DOC WHERE P.NUM_DOC >0");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--COMPLEMENTOSPAGOSDOCTORELACIONADOSAT");
                Strings.AppendLine(@"DELETE D FROM "+ ComplementosPagosDoctoRelacionadoSAT + @" D INNER JOIN #IDSPAGOS U ON U.NUM_DOC = D.OPERACIONIDSAT WHERE D.NUM_DOC > 0");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--COMPLEMENTOSPAGOSIMPUESTOSSAT");
                Strings.AppendLine(@"INSERT INTO #IDIMPUESTOS ");
                // Payment tax headers hang off payments. Their ids are captured because transfer
                // and withholding rows reference them.
                Strings.AppendLine(@"SELECT I.NUM_DOC FROM " + ComplementosPagoImpuestosSAT + @" I INNER JOIN #IDSPAGOS P ON P.NUM_DOC = I.OPERACIONIDSAT WHERE I.NUM_DOC > 0");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"DELETE I FROM " + ComplementosPagoImpuestosSAT + @" I INNER JOIN #IDIMPUESTOS IMP ON IMP.NUM_DOC = I.NUM_DOC");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--COMPLEMENTOSPAGOSTRASLADOSAT");
                Strings.AppendLine(@"DELETE T FROM " + ComplementosPagoTrasladosSAT + @" T INNER JOIN #IDIMPUESTOS IMP ON IMP.NUM_DOC = T.OPERACIONIDSAT");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--COMPLEMENTOSPAGOSRETENCIONSAT");
                Strings.AppendLine(@"DELETE R FROM " + ComplementosPagoRetencionSAT + @" R INNER JOIN #IDIMPUESTOS IMP ON IMP.NUM_DOC = R.OPERACIONIDSAT");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--COMPLEMENTOSPAGOSTOTALES");
                // Payment totals reference the master record directly through OperacionIdSAT.
                Strings.AppendLine(@"DELETE D FROM " + ComplementosPagoTotalesSAT + @" D INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = D.OperacionIdSAT WHERE D.NUM_DOC > 0");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--GRECIBOSSAT");
                // Receipts reference comprobante headers, not masters, so this uses #GCOMPENC.
                Strings.AppendLine(@"DELETE R FROM " + RecibosSAT + @" R INNER JOIN #GCOMPENC C ON C.NUM_DOC = R.COMPROBANTEIDSAT WHERE R.NUM_DOC >0");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--COMERCIOEXTERIORSAT");
                Strings.AppendLine(@"INSERT INTO #IDCOMERCIO ");
                // Foreign-trade data is three levels deep, and each level's ids are captured
                // before that level is deleted: header, then goods, then specific descriptions.
                Strings.AppendLine(@"SELECT C.NUM_DOC FROM " + ComercioExteriorSAT + @" C INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = C.OPERACIONIDSAT WHERE C.NUM_DOC > 0");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"DELETE C FROM " + ComercioExteriorSAT + @" C INNER JOIN #IDCOMERCIO U ON U.NUM_DOC = C.NUM_DOC");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--COMERCIOEXTERIORMERCANCIASAT");
                Strings.AppendLine(@"INSERT INTO #IDCOMERCIOM");
                Strings.AppendLine(@"SELECT CM.NUM_DOC FROM " + ComercioExteriorMercanciaSAT + @" CM INNER JOIN #IDCOMERCIO IC ON IC.NUM_DOC = CM.OPERACIONIDSAT ");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"DELETE CM FROM " + ComercioExteriorMercanciaSAT + @" CM INNER JOIN #IDCOMERCIOM IC ON IC.NUM_DOC = CM.NUM_DOC ");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--MERCANCIADESCRIPCIONESPECIFICASAT");
                Strings.AppendLine(@"DELETE MD FROM " + MercanciaDescripcionEspecificaSAT + @" MD INNER JOIN #IDCOMERCIOM IC ON IC.NUM_DOC = MD.OPERACIONIDSAT ");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--ADDENDANUMORDENSAT");
                // Addenda and fuel statement rows are matched by exact UUID text, not by numeric
                // id.
                Strings.AppendLine(@"DELETE AN FROM " + AddendaNumOrden + @" AN INNER JOIN #UUIDSELIMINAR U ON U.UUID COLLATE DATABASE_DEFAULT = AN.UUIDSAT COLLATE DATABASE_DEFAULT");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--ESTADODECUENTACOMBUSTIBLESAT");
                Strings.AppendLine(@"DELETE AN FROM " + EstadoDeCuentaCombustible + @" AN INNER JOIN #UUIDSELIMINAR U ON U.UUID COLLATE DATABASE_DEFAULT = AN.UUID COLLATE DATABASE_DEFAULT");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--VALESDEDESPENSASAT");
                Strings.AppendLine(@"INSERT INTO #IDVALES");
                // The voucher detail table shares NUM_DOC with its header, so the same captured
                // ids delete both levels.
                Strings.AppendLine(@"SELECT V.NUM_DOC FROM " + ValesDeDespensaSAT + @" V INNER JOIN #UUIDSELIMINAR U ON U.UUID COLLATE DATABASE_DEFAULT = V.UUIDSAT COLLATE DATABASE_DEFAULT WHERE V.NUM_DOC > 0");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"DELETE V FROM " + ValesDeDespensaSAT + @" V INNER JOIN #IDVALES IV ON IV.NUM_DOC = V.NUM_DOC ");
                Strings.AppendLine(@"DELETE DV FROM "+ ValesDeDespensaDetalleSAT + @" DV INNER JOIN #IDVALES IV ON IV.NUM_DOC = DV.NUM_DOC WHERE DV.NUM_DOC > 0");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--ACUENTATERCEROSSAT");
                Strings.AppendLine(@"DELETE CT FROM " + ACuentaTercerosSAT + @" CT INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = CT.GMAESTRASATID");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--TipoRelacionCFDISAT");
                // Relation rows are deleted only when both the operation id and the master UUID
                // match the captured pair.
                Strings.AppendLine(@"DELETE TRC FROM " + TipoRelacionCFDISAT + @" TRC INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = TRC.IdOperacion AND U.UUID COLLATE DATABASE_DEFAULT = TRC.UUIDMaestra COLLATE DATABASE_DEFAULT WHERE TRC.NUM_DOC > 0");
                Strings.AppendLine(@"");
                Strings.AppendLine(@"--UUIDRelacionadoCFDISAT");
                Strings.AppendLine(@"DELETE URC FROM " + UUIDRelacionadoCFDISAT + @" URC INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = URC.IdOperacion AND U.UUID COLLATE DATABASE_DEFAULT = URC.UUIDMaestra COLLATE DATABASE_DEFAULT WHERE URC.NUM_DOC > 0");
                Strings.AppendLine(@"");
                // Drops only the temp tables this batch created; #UUIDExistentes stays until
                // DROPTableUUIDS_TMP.
                Strings.AppendLine(@"DROP TABLE #GCOMPENC");
                Strings.AppendLine(@"DROP TABLE #GCOMPDET");
                Strings.AppendLine(@"DROP TABLE #IDSPAGOS");
                Strings.AppendLine(@"DROP TABLE #IDIMPUESTOS");
                Strings.AppendLine(@"DROP TABLE #IDCOMERCIO");
                Strings.AppendLine(@"DROP TABLE #IDCOMERCIOM");
                Strings.AppendLine(@"DROP TABLE #IDVALES");
                Strings.AppendLine(@"DROP TABLE #UUIDSELIMINAR");
                Strings.ToString();
                SqlHelper.ExecuteDatatable(Strings.ToString(), transacConnection);
            }
            catch(Exception ex)
            {
                throw new Exception("CLS_gMaestraSAT_DAL.ExecDeleteUUIDs: " + ex.Message);
            }
        }
        #endregion CALNOVIO CUSTOM

        #endregion INFORMACION FIN COMPROBANTES

        #endregion
    }


}
