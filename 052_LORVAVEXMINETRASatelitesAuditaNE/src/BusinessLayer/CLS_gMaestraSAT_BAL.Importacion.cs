using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The SAT master's members that AuditaNET's windows call, written from those callers: the SAT-portal download's
    /// import of one CFDI file (xANC200012, xANC210011_NEW, xANC210013, xANC490010), the payments reports and queries
    /// of CLS_gMaestraSAT_DAL, and the external payments database (xANC690010, xANC700010) read through Guardata's
    /// CLS_InterfazSql_BAL.
    /// </summary>
    public partial class CLS_gMaestraSAT_BAL
    {
        /// <summary>
        /// Completes the portal row's record (gMaestraInfo, built by CLS_SATBot.GetgMaestraInfoFromData) with its XML
        /// file and saves it with its header and lines in the SAT books; a payroll receipt also stores its receipt.
        /// A CFDI already stored, or one that can't be saved, throws: the callers log the message per file.
        /// </summary>
        public void ImportComprobante(ref CLS_gMaestraInfo gMaestraInfo, ref CLS_BitacoraInfo BitacoraInfo, CLS_CompaniaInfo CompanyInfo, FileInfo File, DataRow Row)
        {
            if (BitacoraInfo == null)
                BitacoraInfo = new CLS_BitacoraInfo();
            if (ExistComprobante(gMaestraInfo.uuid))
                throw new Exception(string.Format("Ya existe el comprobante {0}", gMaestraInfo.uuid));

            gMaestraInfo.XML = System.IO.File.ReadAllText(File.FullName);
            gMaestraInfo.VersionCFDI = GetVersionComprobante(gMaestraInfo.XML);
            DateTime invoiceDate = gMaestraInfo.FechaTimbrado != DateTime.MinValue ? gMaestraInfo.FechaTimbrado : gMaestraInfo.FechaFacturacion;
            gMaestraInfo.Año = invoiceDate.Year;
            gMaestraInfo.Mes = SATProcessCore.Global.Funciones.GetMonthName(invoiceDate);
            if (gMaestraInfo.Origen == "Recibos de Nómina")
            {
                var comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(File.FullName);
                var reciboBAL = new CLS_ReciboSAT_BAL();
                string version = "";
                gMaestraInfo.ClaveNomina = reciboBAL.Save(File.FullName, comprobante, ref version, gMaestraInfo.uuid);
                if (comprobante.Conceptos != null && comprobante.Conceptos.Count > 0)
                    gMaestraInfo.TipoNomina = comprobante.Conceptos[0].descripcion;
                if (version == "1.2")
                    reciboBAL.FillgMaestraObjectWithRecibo12(ref gMaestraInfo, File.FullName);
                else
                    reciboBAL.FillgMaestraObjectWithRecibo(ref gMaestraInfo, File.FullName);
            }
            gMaestraInfo.AgrupacionId = new CLS_AgrupacionesSAT_BAL().GetAgrupacionSinClasificar(gMaestraInfo.Origen, gMaestraInfo.TipoComprobante).Id;

            int maestraId = Save(gMaestraInfo, File.FullName, null);
            if (maestraId <= 0)
                throw new Exception(string.Format("No he podido guardar el comprobante {0}", gMaestraInfo.uuid));
            gMaestraInfo.ID = maestraId;
            var comprobanteInfo = Facturak.Business.CLS_IoXMLBAL.CreategComprobanteObject(File.FullName, maestraId, gMaestraInfo.VersionCFDI, ConnectionString);
            if (comprobanteInfo == null)
                throw new Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.");
            new CLS_gComproanteSAT_BAL { ConnectionString = ConnectionString }.Save(comprobanteInfo);
            BitacoraInfo.IdgMaestra = maestraId;
            BitacoraInfo.Message = "Importado ok...";
        }

        /// <summary>
        /// The day-by-day import of xANC210013: each file is imported as ImportComprobante does, and the book counters
        /// that the caller hands on advance once per file. The tables stay the caller's buffers, written by Processdts.
        /// </summary>
        public void ImportComprobante2(ref CLS_gMaestraInfo gMaestraInfo, ref CLS_BitacoraInfo BitacoraInfo, CLS_CompaniaInfo CompanyInfo, FileInfo File, DataRow Row,
            ref DataTable gMaestra, ref DataTable gCompraEnc, ref DataTable gCompraEncPartidas, ref DataTable gImpuestosTraslados, ref DataTable gImpuestosRetenciones,
            ref DataTable gCompraPagosPago, ref DataTable gCompraPagosDocto, ref DataTable gCompraPagosImpuestos, ref DataTable gCompraPagosTraslado, ref DataTable gCompraPagosRetencion,
            ref DataTable gRecibos, int CP_PEND_MOV_PART, int CP_BLOQ, ref int CNT_FIRMA, ref int CNT_LOTE, ref int CP_BLOQ_LOTE,
            ref int CP_BLQTRANS, ref int CP_BLQREL, ref int CP_BLQIMP, ref int CP_BLQTRAS, ref int CP_BLQ_RECIBOS)
        {
            ImportComprobante(ref gMaestraInfo, ref BitacoraInfo, CompanyInfo, File, Row);
            CNT_FIRMA++;
            CNT_LOTE++;
            CP_BLOQ_LOTE++;
            CP_BLQTRANS++;
            CP_BLQREL++;
            CP_BLQIMP++;
            CP_BLQTRAS++;
            if (gMaestraInfo.Origen == "Recibos de Nómina")
                CP_BLQ_RECIBOS++;
        }

        /// <summary>
        /// Writes the rows buffered in the tables of the day's import (named by GetTableSchema's book: the log rows
        /// that xANC210013 adds) into their books, in one transaction.
        /// </summary>
        public void Processdts(DataTable gMaestra, DataTable gCompraEnc, DataTable gCompraEncPartidas, DataTable gImpuestosTraslados, DataTable gImpuestosRetenciones,
            DataTable gCompraPagosPago, DataTable gCompraPagosDocto, DataTable gCompraPagosImpuestos, DataTable gCompraPagosTraslado, DataTable gCompraPagosRetencion,
            DataTable gBitacora, DataTable gRecibos, int CP_PEND_MOV_PART, int CP_BLOQ, int CNT_FIRMA, int CNT_LOTE, int CP_BLOQ_LOTE,
            int CP_BLQTRANS, int CP_BLQREL, int CP_BLQIMP, int CP_BLQTRAS, int CT_BITACORA, int CP_BLQ_RECIBOS)
        {
            var tables = new[] { gMaestra, gCompraEnc, gCompraEncPartidas, gImpuestosTraslados, gImpuestosRetenciones, gCompraPagosPago, gCompraPagosDocto,
                gCompraPagosImpuestos, gCompraPagosTraslado, gCompraPagosRetencion, gBitacora, gRecibos }.Where(t => t != null && t.Rows.Count > 0 && !string.IsNullOrEmpty(t.TableName)).ToList();
            if (tables.Count == 0)
                return;
            using (var connection = new System.Data.SqlClient.SqlConnection(ConnectionString))
            {
                connection.Open();
                using (var transaction = connection.BeginTransaction())
                {
                    foreach (DataTable table in tables)
                    {
                        using (var bulk = new System.Data.SqlClient.SqlBulkCopy(connection, System.Data.SqlClient.SqlBulkCopyOptions.Default, transaction))
                        {
                            bulk.DestinationTableName = table.TableName;
                            foreach (DataColumn column in table.Columns)
                                bulk.ColumnMappings.Add(column.ColumnName, column.ColumnName);
                            bulk.WriteToServer(table);
                        }
                    }
                    transaction.Commit();
                }
            }
        }

        /// <summary>
        /// One day's rows of the payment complements report of its month (the report of
        /// GetOrCreateReporteComprobantesConPagoLineal, run with @ANIO and @MES), for xANC260111's export of a sheet per day.
        /// </summary>
        public DataTable GetComprobantesDetails(int Anio, int Mes, DateTime Fecha)
        {
            var report = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL().GetReport(GetOrCreateReporteComprobantesConPagoLineal());
            if (report == null || string.IsNullOrEmpty(report.SQLStatement))
                return null;
            var parameters = new System.Collections.Hashtable { { "@ANIO", Anio }, { "@MES", Mes } };
            DataTable month = SqlHelper.ExecuteDatatable(report.SQLStatement, parameters, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 900);
            if (month == null || !month.Columns.Contains("FechaPago"))
                return month;
            DataTable day = month.Clone();
            foreach (DataRow row in month.Rows)
            {
                DateTime date;
                if (row["FechaPago"] != DBNull.Value && DateTime.TryParse(Convert.ToString(row["FechaPago"]), out date) && date.Date == Fecha.Date)
                    day.ImportRow(row);
            }
            return day;
        }

        public List<string> getuuids(string fecha)
        {
            return m_gMaestraSATDAL.getuuids(fecha);
        }

        public DataTable GetFacturasPagosGeneric(int satellite, string UUID, CLS_Pago.FieldNames FieldsPagosPago, CLS_DoctoRelacionado.FieldNames FieldsDocRel, CLS_gMaestraInfo.FieldNames FieldsMaestra)
        {
            return m_gMaestraSATDAL.GetFacturasPagosGeneric(satellite, UUID, FieldsPagosPago, FieldsDocRel, FieldsMaestra);
        }

        public DataTable GetComprobantesRechazados(int ANIO, int MES, int FILTROFECHA, string ORIGEN)
        {
            return m_gMaestraSATDAL.GetComprobantesRechazados(ANIO, MES, FILTROFECHA, ORIGEN);
        }

        public DataTable GetResumenAnualPagos(int Anio, string Origen, string FechaPago)
        {
            return m_gMaestraSATDAL.GetResumenAnualPagos(Anio, Origen, FechaPago);
        }

        public DataTable GetResumenAnualPagos2(int Anio, string Origen, string FechaPago)
        {
            return m_gMaestraSATDAL.GetResumenAnualPagos2(Anio, Origen, FechaPago);
        }

        public DataTable GetResumenAnualPagosG(int Anio, string Origen, string FechaPago)
        {
            return m_gMaestraSATDAL.GetResumenAnualPagosG(Anio, Origen, FechaPago);
        }

        /// <summary>The CFDI (TypeData "FACTURAS") or payment complements ("PAGOS") of the period, headers with their details.</summary>
        public DataSet ObtenerComprobatesSAT(DateTime fechaInicio, DateTime fechafin, string Origen, string tipoFecha, string UUIDs, string RFCs, string TypeData)
        {
            return TypeData == "PAGOS"
                ? m_gMaestraSATDAL.ObtenerComplementosPagoSAT(fechaInicio, fechafin, Origen, tipoFecha, UUIDs, RFCs)
                : m_gMaestraSATDAL.ObtenerComprobantesSAT(fechaInicio, fechafin, Origen, tipoFecha, UUIDs, RFCs);
        }

        // The external database of the ERP payments (xANC690010's settings, xANC700010's import).
        private static CLS_InterfazSql_BAL ExternalDatabase(string ConnectionString)
        {
            return new CLS_InterfazSql_BAL { ConnectionString = ConnectionString };
        }

        public DataTable GetDatabases(string ConnectionString)
        {
            return ExternalDatabase(ConnectionString).GetDatabases();
        }

        public DataTable GetTablesName(string ConnectionString)
        {
            return ExternalDatabase(ConnectionString).GetTablesName();
        }

        public List<string> GetTableColumns(string TableName, string ConnectionString)
        {
            return ExternalDatabase(ConnectionString).GetTableColumns(TableName, ConnectionString);
        }

        public int GetTotalCFDIExternalBD(string TableName, string Filter, string ConnectionString)
        {
            return ExternalDatabase(ConnectionString).GetTotalCFDI(TableName, Filter, ConnectionString);
        }

        /// <summary>The external table's rows that Filter (a condition, with its order) selects.</summary>
        public DataTable GetImportPagosSQL(string TableName, string Filter, string ConnectionString)
        {
            return SqlHelper.ExecuteDatatable(string.Format("select * from {0} where {1}", TableName, Filter), ConnectionString);
        }

        /// <summary>Marks the external rows of Ids (a comma-separated list of the Id column) as taken: Procesado = 1, the column xANC700010's filter reads.</summary>
        public void UpdatePagosExterno(string TableName, string Ids, string ConnectionString)
        {
            if (string.IsNullOrEmpty(Ids))
                return;
            ExternalDatabase(ConnectionString).UpdateStatuImport(TableName, Ids.Split(',').ToList(), "Procesado", "Id", "1", ConnectionString);
        }
    }
}
