/*
 * Compares SAT invoice metadata with the invoices already stored in the system, day by day, and
 * imports SAT metadata in bulk. A single CLS_MetadatosSAT_DAL instance does the data access, and
 * the ConnectionString property writes straight through to it. The import path runs
 * CreateBookTemp, then InsertTable, then a SELECT, then a stored procedure, all on one open
 * connection so that the session temp table stays visible. The reporting path runs
 * GetMetadatosSATbyFechas, then GetMetadatosSAT and GetListDiariobyFechas to build one Diario per
 * day, then generarRecomendacioneswithAcciones, which turns those days and the request rows into
 * two related tables. GetBookStructure and GetTemplateFieldCollection describe the twelve-field
 * template for the book.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using Global;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Business layer for the gMetadatosSAT book; some methods use the instance ConnectionString
    /// and others take an explicit connection string per call.
    /// </summary>
    public class CLS_MetadatosSAT_BAL
    {
        #region Datos de Conexion

        /// <summary>
        /// Owned by this instance, and the only store for ConnectionString, so the connection
        /// string must be set before GetEntityObject, Save or Delete are called.
        /// </summary>
        CLS_MetadatosSAT_DAL MetadatosSATDAL = new CLS_MetadatosSAT_DAL();

        /// <summary>
        /// Copied into the template's Version by GetBookStructure.
        /// </summary>
        private string TemplateVersion = "1.0.0.0";

        /// <summary>
        /// Used as the book name, the book and template description, and the suffix of the import
        /// temp table name.
        /// </summary>
        public const string BookName = "gMetadatosSAT";

        /// <summary>
        /// No local field backs this property; reads and writes go to the DAL instance.
        /// </summary>
        public string ConnectionString
        {
            set { MetadatosSATDAL.ConnectionString = value; }
            get { return MetadatosSATDAL.ConnectionString; }
        }

        #endregion Datos de Conexion

        #region Metodos CRUD

        /// <summary>
        /// Collapses both a missing record and one whose Id is not positive into null, so callers
        /// only need a null check. Failures are rethrown with the message only, so the original
        /// exception type is lost.
        /// </summary>
        public CLS_MetadatoSAT_Info GetEntityObject(int Id)
        {
            try
            {
                CLS_MetadatoSAT_Info temp = MetadatosSATDAL.GetEntityObject(Id);

                if (temp != null && temp.Id > 0)
                    return temp;

                return null;
            }
            catch (Exception exp)
            { throw new Exception(exp.Message); }
        }

        /// <summary>
        /// Maps one already-loaded row through the DAL; the "BuildMetadatoSatInfo:" prefix marks
        /// where a mapping failure came from.
        /// </summary>
        public CLS_MetadatoSAT_Info GetEntityObject(DataRow row)
        {
            try
            {
                return MetadatosSATDAL.GetEntityObject(row);
            }
            catch (Exception exp)
            { throw new Exception("BuildMetadatoSatInfo: " + exp.Message); }
        }

        /// <summary>
        /// An Id of exactly 0 means a new record and goes to Insert; any other Id, negative
        /// included, goes to Update. A null argument skips both and returns 0.
        /// </summary>
        public int Save(CLS_MetadatoSAT_Info MetadatosSATInfo)
        {
            try
            {
                if (MetadatosSATInfo != null)
                {
                    if (MetadatosSATInfo.Id == 0)
                        return MetadatosSATDAL.Insert(MetadatosSATInfo);
                    else
                        return MetadatosSATDAL.Update(MetadatosSATInfo);
                }
            }
            catch (Exception ecx)
            { throw new Exception(ecx.Message); }
            return 0;
        }

        /// <summary>
        /// Unlike the other CRUD methods, this one does not wrap exceptions, so DAL errors reach
        /// the caller unchanged.
        /// </summary>
        public int Delete(int Id)
        {
            return MetadatosSATDAL.Delete(Id);
        }

        #endregion Metodos CRUD

        #region Metodos auxiliares

        /// <summary>
        /// Opens its own connection from ConnectionString rather than using the DAL's. The same
        /// connection is passed by ref to every step because a '#' table in SQL Server is local to
        /// the session that created it. The method returns the rows read back from the temp table,
        /// with FechaEmision trimmed to the day, before the stored procedure copies them on.
        /// </summary>
        public DataTable ImportMetadata(DataTable data)
        {
            SqlConnection connTemp = null;
            try
            {
                connTemp = new SqlConnection(ConnectionString);
                connTemp.Open();
                CLS_UtilImport importData = new CLS_UtilImport();
                string desctBook = CLS_MetadatosSAT_BAL.BookName;
                // Produces "#TEMP_gMetadatosSAT"; SQL Server drops this session temp table when
                // the connection closes.
                string TableTemp = "#TEMP_" + CLS_MetadatosSAT_BAL.BookName;
                // Must run before InsertTable so that the bulk copy has a destination. The
                // returned comma-separated field list is reused as the SELECT column list and as
                // an argument to the stored procedure.
                string _template = CreateBookTemp(CLS_MetadatosSAT_BAL.BookName, TableTemp, ref connTemp, data);
                // InsertTable reports failure as a returned message rather than an exception, and
                // a non-empty message stops the import.
                string insertResult = InsertTable(data, TableTemp, ref connTemp);
                if (!string.IsNullOrEmpty(insertResult))
                    throw new Exception(insertResult);
                //Se quita hora por cambio en tabla
                string query = "SELECT ";
                // FechaEmision is wrapped in DATEADD(dd, DATEDIFF(dd, 0, x), 0), which counts
                // whole days from day zero and adds them back, so a value of 14:35 on some day
                // becomes 00:00 of that same day. Every other field is selected as it is.
                foreach (string s in _template.Split(','))
                {
                    if (s == "FechaEmision")
                    {
                        query += "DATEADD(dd, DATEDIFF(dd, 0, " + s + "), 0) AS " + s + ",";
                    }
                    else
                    {
                        query += s + ",";
                    }
                }
                // TrimEnd removes the comma left after the last column, so "SELECT
                // UUID,RFCEmisor," becomes "SELECT UUID,RFCEmisor FROM #TEMP_gMetadatosSAT".
                query = query.TrimEnd(',') + " FROM " + TableTemp;
                // Reads the temp table before the stored procedure runs, so the returned table
                // shows what was staged. The procedure call that follows passes the user's
                // initials with single quotes doubled, the temp table, the book name, the field
                // list, the key column 'UUID' and a boolean that string.Format renders as True.
                DataTable dtTemp = SqlHelper.ExecuteDatatable(query, connTemp);
                //Se importan datos en tabla final
                SqlHelper.ExecuteDatatable(string.Format("EXEC [dbo].[SP_BulkInsertToTables] '{0}', '{1}', '{2}', '{3}', 'UUID', {4}", (gUsuario.Iniciales ?? "").Replace("'", "''"), TableTemp, desctBook, _template, true), connTemp);
                connTemp.Close();
                return dtTemp;
            }
            catch (Exception exp)
            {
                // The prefix names this method, and only the inner message is kept.
                throw new Exception("ImportMetadata: " + exp.Message);
            }
            finally
            {
                // Disposing on every path closes the connection, which also drops the session temp
                // table even when an earlier step threw.
                if (connTemp != null)
                    connTemp.Dispose();
            }
        }

        /// <summary>
        /// Static and stateless, it uses the caller's connection, which must already be open. A
        /// null table or an empty destination name returns "" without copying, which the caller
        /// cannot tell apart from success. Any failure, including a source table that lacks one of
        /// the twelve mapped columns, comes back as the exception message instead of being thrown.
        /// </summary>
        public static string InsertTable(DataTable dt, string DestinationTable, ref SqlConnection connection)
        {
            if (dt == null)
                return "";

            if (string.IsNullOrEmpty(DestinationTable))
                return "";
            using (var bulkCopy = new SqlBulkCopy(connection))
            {
                try
                {
                    //Asignación de columnas para usarlos en el objeto
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("UUID", "UUID"));
                    // Mappings go by column name, so both the source DataTable and the temp table
                    // must use exactly these names. The column order in either table does not
                    // matter.
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RFCEmisor", "RFCEmisor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreEmisor", "NombreEmisor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcReceptor", "RfcReceptor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreReceptor", "NombreReceptor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcPac", "RfcPac"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCertificacion", "FechaCertificacion"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaEmision", "FechaEmision"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Monto", "Monto"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("EfectoComprobante", "EfectoComprobante"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Estatus", "Estatus"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCancelacion", "FechaCancelacion"));
                    // SqlBulkCopy measures the timeout in seconds, so 1000 allows about 16 minutes
                    // for the copy.
                    bulkCopy.BulkCopyTimeout = 1000;

                    bulkCopy.DestinationTableName = DestinationTable;
                    bulkCopy.BulkCopyTimeout = 1000;
                    // Sends all rows of dt in one operation. Close ends the copy before the using
                    // block disposes it.
                    bulkCopy.WriteToServer(dt);
                    bulkCopy.Close();
                }
                catch (Exception ex)
                {
                    // The using block still disposes bulkCopy when this message is returned.
                    return ex.Message;
                }
            }

            return "";
        }

        /// <summary>
        /// Loads the stored template of the named book and walks the columns of data in their own
        /// order. Each column that is also a template field found in section 'E' gets a SQL column
        /// definition. The method creates the table on the given connection and returns the matched
        /// field names joined by commas, in the same order as the data columns.
        /// </summary>
        public string CreateBookTemp(string BookName, string TableNameTemp, ref SqlConnection connection, DataTable data)
        {
            List<string> _referencesArea = new List<string>();
            List<string> _fields = new List<string>();

            // Goes through CLS_Book to get the book's TemplateId, so the columns come from the
            // template as stored, not from GetTemplateFieldCollection.
            CLS_Template _Template = new CLS_Template(new CLS_Book().GetBook(BookName).TemplateId);

            if (_Template == null)
                return string.Empty;

            foreach (DataColumn c in data.Columns)
            {
                // Data columns with no template field of that name are left out of both the table
                // and the returned list, so they are never imported.
                if (_Template.Fields.Contains(c.ColumnName))
                {
                    CLS_Template_Fields tField = _Template.Fields.GetField(c.ColumnName, 'E');

                    if (tField != null)
                    {
                        _fields.Add(tField.FieldName);
                        switch (tField.FieldType.ToUpper())
                        {
                            case "CLAVE":
                            case "TEXTO":
                            case "ARCHIVO":
                                // nvarchar(n) accepts at most 4000, so longer fields use
                                // nvarchar(MAX). A Length of 150 gives "NombreEmisor
                                // nvarchar(150)", and 5000 gives "X nvarchar(MAX)".
                                _referencesArea.Add(tField.Length > 4000 ? String.Format("{0} nvarchar(MAX)", tField.FieldName) : String.Format("{0} nvarchar({1})", tField.FieldName, tField.Length.ToString()));
                                break;

                            case "NUMERO":
                                // NUMERO maps to float, FECHA to datetime and SINO to bit.
                                _referencesArea.Add(string.Format("{0} float", tField.FieldName));
                                break;

                            case "FECHA":
                                _referencesArea.Add(string.Format("{0} datetime", tField.FieldName));
                                break;

                            case "SINO":
                                _referencesArea.Add(string.Format("{0} bit", tField.FieldName));
                                break;
                        }
                    }
                }
            }

            // Runs on the caller's connection so that later steps on the same session can see the
            // table. The definitions are joined with commas inside the parentheses of CREATE
            // TABLE.
            SqlHelper.ExecuteNonQuery(string.Format("CREATE TABLE [dbo].[{0}] ({1});", TableNameTemp, string.Join(",", _referencesArea)), connection);

            // The names come from tField.FieldName, so their case follows the template rather than
            // the data column names.
            return string.Join(",", _fields);
        }

        #endregion Metodos auxiliares

        /// <summary>
        /// In multi-company mode the connection string is looked up by project id; otherwise the
        /// system connection is used. Convert.ToDateTime parses with the current culture, so a
        /// string in another date format throws, and that error is rethrown with the method name as
        /// a prefix.
        /// </summary>
        public DataSet GetMetadatosSATbyFechas(string fechainicial, string fechafinal, int idproject,LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack)
        {
            try
            {

                string connectionString = string.Empty;
                if (Funciones.EsMultiEmpresa() == true)
                {
                    connectionString = getConnectionMinetraCorp(idproject);
                }
                else
                {
                    connectionString = CONFIG.SystemConnectionString;
                }
                DateTime _IniDate = Convert.ToDateTime(fechainicial);
                DateTime _EndDate = Convert.ToDateTime(fechafinal);

                return GetMetadatosSAT(_IniDate, _EndDate, connectionString,CallBack);
            }
            catch (Exception exc)
            { throw new Exception("GetMetadatosSATbyFechas: " + exc.Message); }
        }
        
        /// <summary>
        /// The day list and the request statuses cover the same date range and the same connection;
        /// generarRecomendacioneswithAcciones merges the two by date. Exceptions are not wrapped
        /// here.
        /// </summary>
        public DataSet GetMetadatosSAT(DateTime FechaInicial, DateTime FechaFinal, string Connection, LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack)
        {
            CLS_Solicitud_BAL _SolicitudBAL = new CLS_Solicitud_BAL();
            _SolicitudBAL.ConnectionString = Connection;
            List<Diario> _Meta = GetListDiariobyFechas(FechaInicial, FechaFinal, Connection, CallBack);

            //Obtengo el id del estatus y la cantidad máxima de solicitud de la base de datos
            DataTable dtSolicitudInfoEstatus = _SolicitudBAL.getEstatusbyFechas(FechaInicial, FechaFinal, Connection);

            //Genero las columnas manualmente
            return generarRecomendacioneswithAcciones(_Meta, dtSolicitudInfoEstatus);
        }

        /// <summary>
        /// First builds one Diario for each calendar day from FechaInicial to FechaFinal inclusive.
        /// It then fills in SAT counts from the metadata records and system counts from two DAL
        /// queries. Each Find looks for a day that the first loop created.
        /// </summary>
        public List<Diario> GetListDiariobyFechas(DateTime FechaInicial, DateTime FechaFinal, string builderconnection, LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack)
        {
            try
            {
                List<Diario> _DiariosMetadatosSAT = new List<Diario>();
                DateTime Fecha = FechaInicial;
                // TimeSpan.Days counts whole days only. With both dates at midnight and three days
                // apart, Variacion is 3 and the loop adds four days.
                int Variacion = FechaFinal.Subtract(FechaInicial).Days;

                for (int f = 0; f <= Variacion; f++)
                {
                    _DiariosMetadatosSAT.Add(new Diario(Fecha));
                    Fecha = Fecha.AddDays(1);
                }

                // The company RFC is read from the same connection and decides whether a record
                // counts as emitted or received. A missing company stops the whole analysis.
                CLS_CompaniaInfo _compania = new CLS_CompaniaBAL { ConnectionString = builderconnection }.GetCompaniaInfo();

                if (_compania == null)
                    throw new Exception("No se ha configurado los datos de la empresa");

                //Idicar a que empieza el recuento en la base de datos
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "CFDI SAT",
                    MssgDet = "Consultando en base al gMaestraSAT."
                });

                // A separate instance bound to builderconnection, whose own DAL serves the range
                // query and the per-day count queries below.
                CLS_MetadatosSAT_BAL BgMetadatosSAT = new CLS_MetadatosSAT_BAL
                {
                    ConnectionString = builderconnection
                };

                // Returns every metadata record dated within the range; the loop below is driven
                // by each record, not by each day.
                List<CLS_MetadatoSAT_Info> _MetadaSATDiarios = BgMetadatosSAT.GetEntityObjectByRankandProject(FechaInicial, FechaFinal, builderconnection);

                // The count query runs once per record, so a day with many records recomputes and
                // overwrites the same count many times. The |= on the flags lets a day collect
                // both kinds: Emitidos (1) | Recibidos (2) gives Ambos (3).
                foreach (CLS_MetadatoSAT_Info iMetadatosSAT in _MetadaSATDiarios)
                {
                    // Uses plain string equality, so the RFCs must match exactly, case included.
                    if (iMetadatosSAT.RFCEmisor == _compania.Rfc)
                    {
                        //Se avigua en la lista y se le actualiza el segundo campo.
                        _DiariosMetadatosSAT.Find(x => x.Fecha.ToShortDateString() == iMetadatosSAT.FechaEmision.ToShortDateString()).CantidadEmitidosSAT = BgMetadatosSAT.ConteoMetadatosEmitidos(iMetadatosSAT.FechaEmision.ToShortDateString(), _compania.Rfc, builderconnection);

                        //Mas de 500
                        //1: Emitidos 2: Recibidos 3: Ambos
                        _DiariosMetadatosSAT.Find(x => x.Fecha.ToShortDateString() == iMetadatosSAT.FechaEmision.ToShortDateString()).MasQuinientos |= Diario.TiposComprobante.Emitidos;

                        //1: Emitidos 2: Recibidos 3: Ambos
                        _DiariosMetadatosSAT.Find(x => x.Fecha.ToShortDateString() == iMetadatosSAT.FechaEmision.ToShortDateString()).Actualizado |= Diario.TiposComprobante.Emitidos;
                    }
                    else
                    {
                        // This mirrors the emitted branch: a day already marked Emitidos or Ambos
                        // becomes Ambos; otherwise it becomes Recibidos.
                        _DiariosMetadatosSAT.Find(x => x.Fecha.ToShortDateString() == iMetadatosSAT.FechaEmision.ToShortDateString()).CantidadRecibidoSAT = BgMetadatosSAT.ConteoMetadatosRecibidos(iMetadatosSAT.FechaEmision.ToShortDateString(), _compania.Rfc, builderconnection);

                        //Mas de 500
                        //1: Emitidos 2: Recibidos 3: Ambos
                        _DiariosMetadatosSAT.Find(x => x.Fecha.ToShortDateString() == iMetadatosSAT.FechaEmision.ToShortDateString()).MasQuinientos |= Diario.TiposComprobante.Recibidos;

                        //1: Emitidos 2: Recibidos 3: Ambos
                        _DiariosMetadatosSAT.Find(x => x.Fecha.ToShortDateString() == iMetadatosSAT.FechaEmision.ToShortDateString()).Actualizado |= Diario.TiposComprobante.Recibidos;
                    }
                }

                //Indicar a que ya empieza a contar las facturas en el sistema.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "CFDI en el sistema.",
                    MssgDet = "Consultando los CFDI ya en el sistema."
                });

                // Each row gives a day ("Fecha") and a total ("cantidad"). Both queries use the
                // MetadatosSATDAL of this instance, with the connection string passed in
                // explicitly.
                DataTable _EmitidosBD = MetadatosSATDAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, _compania.Rfc, builderconnection);
                DataTable _RecibidosBD = MetadatosSATDAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, _compania.Rfc, builderconnection);

                foreach (DataRow dr in _EmitidosBD.Rows)
                {
                    Fecha = Convert.ToDateTime(dr["Fecha"]);
                    //se manda a ir por la CantidadEmitidosBD en la fecha actual que se recorre a lo largo de toda la lista
                    int cantidad = Convert.ToInt32(dr["cantidad"]);
                    // Unlike the SAT loop, which compares short date strings, this Find compares
                    // full DateTime values, so a row matches only if its Fecha equals a generated
                    // day exactly, time of day included.
                    _DiariosMetadatosSAT.Find(x => x.Fecha == Fecha).CantidadEmitidosBD = cantidad;
                }

                foreach (DataRow dr in _RecibidosBD.Rows)
                {
                    Fecha = Convert.ToDateTime(dr["Fecha"]);
                    int cantidad = Convert.ToInt32(dr["cantidad"]);
                    // Same exact-date match as for emitted invoices, filling the received-invoice
                    // count for that day.
                    _DiariosMetadatosSAT.Find(x => x.Fecha == Fecha).CantidadRecibidosBD = cantidad;
                }

                return _DiariosMetadatosSAT;
            }
            catch (Exception exc)
            { throw new Exception("GetListDiariobyFechas: " + exc.Message); }
        }

        /// <summary>
        /// Builds two tables with one row per day. _Diarios holds the combined totals, a
        /// recommended action message and Status, and later a request status and id. dtHeader holds
        /// the four separate counts and the over-500 flag. A relation on Fecha links the two tables
        /// in the returned DataSet.
        /// </summary>
        private DataSet  generarRecomendacioneswithAcciones(List<Diario> _Datos, DataTable dtSolicitudInfoEstatus)
        {
            try
            {
                DataTable _Diarios = new DataTable();
                _Diarios.Columns.Add("Fecha", typeof(DateTime));
                _Diarios.Columns.Add("SAT", typeof(int));
                _Diarios.Columns.Add("BD", typeof(int));
                _Diarios.Columns.Add("Status", typeof(int));
                _Diarios.Columns.Add("Mes", typeof(string));
                _Diarios.Columns.Add("Msj", typeof(string));
                _Diarios.Columns.Add("Accion", typeof(string));
                _Diarios.Columns.Add("idsolicitud", typeof(string));

                DataTable dtHeader = new DataTable();
                dtHeader.Columns.Add("Fecha", typeof(DateTime));
                dtHeader.Columns.Add("EmitidoSAT", typeof(int));
                dtHeader.Columns.Add("RecibidoSAT", typeof(int));
                dtHeader.Columns.Add("EmitidosBD", typeof(int));
                dtHeader.Columns.Add("RecibidosBD", typeof(int));
                // No type is given, so the column holds strings.
                dtHeader.Columns.Add("Msj5");
                // Stores the TiposComprobante value 0 to 3 as a short integer.
                dtHeader.Columns.Add("+500", typeof(Int16));

                //Recorrer la lista del objeto y dentro del dataTable
                foreach (Diario d in _Datos)
                {
                    //Envío a traerme las columnas del dataTable
                    DataRow newRow = _Diarios.NewRow();
                    DataRow newRowHeader = dtHeader.NewRow();

                    newRowHeader["Fecha"] = d.Fecha;
                    newRowHeader["EmitidoSAT"] = d.CantidadEmitidosSAT;
                    newRowHeader["RecibidoSAT"] = d.CantidadRecibidoSAT;
                    newRowHeader["EmitidosBD"] = d.CantidadEmitidosBD;
                    newRowHeader["RecibidosBD"] = d.CantidadRecibidosBD;
                    // Ninguno gives an empty text, Emitidos or Recibidos gives the message for
                    // that side, and any other value, that is Ambos, gives the message for both
                    // sides.
                    newRowHeader["Msj5"] = d.MasQuinientos == Diario.TiposComprobante.Ninguno ? "" :
                                           d.MasQuinientos == Diario.TiposComprobante.Emitidos ? "Análisis de Emitidos supero más de 500 comprobantes en un segundo." :
                                           d.MasQuinientos == Diario.TiposComprobante.Recibidos ? "Análisis de Recibidos supero más de 500 comprobantes en un segundo." :
                                                                                                  "Análisis de Emitidos y Recibidos superaron más de 500 comprobantes en un segundo.";
                    newRowHeader["+500"] = (int)d.MasQuinientos;

                    dtHeader.Rows.Add(newRowHeader);

                    // Emitted and received counts are summed per source, so the first checks
                    // compare only totals. A day with 5 emitted and 0 received in SAT and 0
                    // emitted and 5 received in the system still has equal totals.
                    int CantidadSAT = d.CantidadEmitidosSAT + d.CantidadRecibidoSAT;
                    int CantidadBD = d.CantidadEmitidosBD + d.CantidadRecibidosBD;

                    newRow["Fecha"] = d.Fecha;
                    newRow["SAT"] = CantidadSAT;
                    newRow["BD"] = CantidadBD;
                    // "MM" is the two-digit month, for example "03".
                    newRow["Mes"] = d.Fecha.ToString("MM");

                    //Estatus General
                    //Ok
                    if (CantidadSAT == CantidadBD && d.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                    {
                        newRow["Msj"] = "OK";
                    }//Metadatos
                    else if (!(d.AnalisisExecutado == Diario.TiposComprobante.Ambos) || (CantidadBD > CantidadSAT && (int)d.MasQuinientos == 0))
                    {
                        // Used when no analysis flag is set, or when the system has more than SAT
                        // on both the emitted and the received side.
                        if ((int)d.AnalisisExecutado == 0 || ((d.CantidadEmitidosSAT < d.CantidadEmitidosBD) && d.CantidadRecibidoSAT < d.CantidadRecibidosBD))
                        {
                            newRow["Msj"] = "Analizar por Metadatos";
                        }
                        else
                        {
                            // [E] is chosen when the emitted analysis is missing, or when no
                            // emitted metadata was seen and the system has more emitted than SAT.
                            // Otherwise [R] is chosen when the analysis is not exactly Recibidos
                            // or the system has more received.
                            if ((d.AnalisisExecutado != Diario.TiposComprobante.Emitidos && d.AnalisisExecutado != Diario.TiposComprobante.Ambos)
                                    || (d.Actualizado != Diario.TiposComprobante.Emitidos && d.Actualizado != Diario.TiposComprobante.Ambos && d.CantidadEmitidosSAT < d.CantidadEmitidosBD))
                            {
                                newRow["Msj"] = "Analizar por Metadatos [E]";
                            }
                            else if (d.AnalisisExecutado != Diario.TiposComprobante.Recibidos
                                    || d.CantidadRecibidoSAT < d.CantidadRecibidosBD)
                            {
                                newRow["Msj"] = "Analizar por Metadatos [R]";
                            }
                        }
                    }//Descarga de +500
                    else if (CantidadBD > CantidadSAT && d.MasQuinientos != Diario.TiposComprobante.Ninguno)
                    {
                        // [E] applies when the emitted counts differ and the flag is not Recibidos
                        // alone; [R] applies when the received counts differ and the flag is not
                        // Emitidos alone.
                        if (d.CantidadEmitidosSAT != d.CantidadEmitidosBD && d.MasQuinientos != Diario.TiposComprobante.Recibidos)
                        {
                            newRow["Msj"] = "Metadatos[WS] [E]";
                        }
                        else if (d.MasQuinientos != Diario.TiposComprobante.Emitidos && d.CantidadRecibidoSAT != d.CantidadRecibidosBD)
                        {
                            newRow["Msj"] = "Metadatos[WS] [R]";
                        }
                    }//Descarga por UUID
                    else if (CantidadBD < CantidadSAT)
                    {
                        //Descarga mayor a 500

                        if (d.CantidadEmitidosSAT > d.CantidadEmitidosBD && d.CantidadRecibidoSAT > d.CantidadRecibidosBD && (d.CantidadEmitidosSAT + d.CantidadRecibidoSAT) < 2000)
                        {
                            // Chosen when SAT exceeds the system on both sides and the SAT total
                            // is below 2000.
                            newRow["Msj"] = "Descarga +500";
                        }
                        else if (d.CantidadEmitidosSAT > d.CantidadEmitidosBD)
                        {
                            // Take SAT 3000 emitted and 0 received against 0 and 0 in the system:
                            // the received side does not exceed, so this branch runs, and since
                            // 3000 > 2000 the message is "Descarga por WS [E]".
                            newRow["Msj"] = d.CantidadEmitidosSAT > 2000 ? "Descarga por WS [E]" : "Descarga +500 [E]";
                        }
                        else if (d.CantidadRecibidoSAT > d.CantidadRecibidosBD)
                        {
                            newRow["Msj"] = d.CantidadRecibidoSAT > 2000 ? "Descarga por WS [R]" : "Descarga +500 [R]";
                        }

                        //En el caso de que sea 0 o que la descarga es solamente de 1.
                        if (CantidadSAT != 0 && CantidadBD != 0 && (CantidadSAT - CantidadBD) < 2000)
                        {
                            // Overrides the earlier message when both totals are nonzero and the
                            // gap is under 2000. SAT 120 against 100 in the system gives a gap of
                            // 20 and "Descarga UUID". When either total is 0, the earlier message
                            // is kept.
                            newRow["Msj"] = CantidadBD > CantidadSAT ? "Analizar por Metadatos" : "Descarga UUID";
                        }
                    }

                    // DBNull.ToString() returns "", so a day with no message gets Status 0, the
                    // same as any message other than "OK".
                    newRow["Status"] = newRow["Msj"].ToString() == "OK" ? 1 : 0;

                    //Columna agregada para solicitudes
                    newRow["Accion"] = "";

                    _Diarios.Rows.Add(newRow);
                }

                // With fewer than two rows in dtSolicitudInfoEstatus no day is tagged, because x
                // starts at 1. Consecutive FechaInicial values bound the half-open window
                // [Fecha1, Fecha2) that each request covers.
                int i = 0, x = 1, k = 0;

                DateTime Fecha1 = dtSolicitudInfoEstatus.Rows.Count > x ? Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[i]["FechaInicial"]) : DateTime.MinValue;
                DateTime Fecha2 = dtSolicitudInfoEstatus.Rows.Count > x ? Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[x]["FechaInicial"]) : DateTime.MinValue;

                //Operación para llegar a la parte del codigo ya analizada y no revisar codigo de antemano ya revisado
                if (_Diarios.Rows.Count > 0 && dtSolicitudInfoEstatus.Rows.Count > x)
                {
                    // Walks the days (k) and the request rows (i, x) in step. This only works when
                    // both are in ascending date order. With requests starting on days 1, 4 and 6
                    // and analysis days 1 to 7, days 1–3 get row 0 and days 4–5 get row 1. At day
                    // 6, x moves past the last row and the loop ends, so days 6–7 are not tagged.
                    do
                    {
                        //Operación que detecta la variación de la fecha mediante la lista de solicitudes
                        Fecha1 = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[i]["FechaInicial"]);
                        Fecha2 = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[x]["FechaInicial"]);

                        DateTime FechaAnalisis = Convert.ToDateTime(_Diarios.Rows[k]["Fecha"]);

                        //Se cumple la condición se aplica la acción en el dataTable 
                        if ((Fecha2.Date > FechaAnalisis.Date) &&
                            (FechaAnalisis.Date >= Fecha1.Date))
                        {
                            // Only days not marked OK get a status name in Accion, but every day
                            // inside a window gets the request id.
                            if (Convert.ToInt32(_Diarios.Rows[k]["Status"]) != 1)
                            {
                                // Enum.GetName turns the numeric EstatusAuditanet into the name of
                                // the matching CLS_SolicitudInfo.Estatus member.
                                _Diarios.Rows[k]["Accion"] = Enum.GetName(typeof(CLS_SolicitudInfo.Estatus), Convert.ToInt32(dtSolicitudInfoEstatus.Rows[i]["EstatusAuditanet"]));
                            }

                            //Agregar el id de la solicitud para marcarlo.
                            _Diarios.Rows[k]["idsolicitud"] = dtSolicitudInfoEstatus.Rows[i]["idsolicitud"];
                            k++;
                        }
                        else if (FechaAnalisis.Date < Fecha1.Date)
                        {
                            // The day falls before the current window, so only the day cursor
                            // moves.
                            k++;
                        }
                        else
                        {
                            //Cuando la condción es verdadera aumento un valor para cambiar de fecha de búsqueda
                            if (dtSolicitudInfoEstatus.Rows[i]["actions"].ToString() == "Procesando")
                            {
                                // While row i is "Procesando", only x moves, so the window widens
                                // to the next FechaInicial and row i still supplies the status and
                                // id. Otherwise i and x both move by one, keeping their gap.
                                x++;
                            }
                            else
                            {
                                //Aumento los valores para ir a la fecha siguiente.
                                i++;
                                x++;
                            }
                        }
                    } while (k < _Diarios.Rows.Count && x < dtSolicitudInfoEstatus.Rows.Count);
                }

                // Puts the summary table first and the per-type count table second.
                DataSet ds = new DataSet()
                {
                    Tables = { _Diarios, dtHeader }
                };

                // Parent is _Diarios.Fecha and child is dtHeader.Fecha. Passing false creates no
                // constraints, so no unique key is enforced on the parent Fecha column.
                DataRelation dr = new DataRelation("Detalles", _Diarios.Columns["Fecha"], dtHeader.Columns["Fecha"], false);
                ds.Relations.Add(dr);
                return ds;
            }
            catch (Exception exc)
            { throw new Exception(string.Format(exc.Message)); }
        }

        /// <summary>
        /// Passes the range to the DAL and returns its list; errors get the
        /// "GetEntityObjectByRank:" prefix.
        /// </summary>
        public List<CLS_MetadatoSAT_Info> GetEntityObjectByRankandProject(DateTime InitialDate, DateTime FinalDate, string builderconnection)
        {
            
            try
            {         
                return  MetadatosSATDAL.GetEntityObjectByRankandproject(InitialDate, FinalDate, builderconnection);
            }
            catch (Exception exc)
            { throw new Exception(string.Format("GetEntityObjectByRank: {0}", exc.Message)); }
        }

        /// <summary>
        /// FechaEmision comes as a short date string, the same form GetListDiariobyFechas uses when
        /// it matches days.
        /// </summary>
        public int ConteoMetadatosEmitidos(string FechaEmision, string RFCEmitido, string Connection)
        {
            try
            {
                return MetadatosSATDAL.ConteoMetadatosEmitidos(FechaEmision, RFCEmitido, Connection);
            }
            catch (Exception exc)
            { throw new Exception("ConteoMetadatosEmitidos: " + exc.Message); }
        }

        /// <summary>
        /// Counts received invoices for the given day and RFC, with the date string in the same
        /// short-date format as the emitted count.
        /// </summary>
        public int ConteoMetadatosRecibidos(string FechaEmision, string RFCEmitido, string Connection)
        {
            try
            {
                return MetadatosSATDAL.ConteoMetadatosRecibidos(FechaEmision, RFCEmitido, Connection);
            }
            catch (Exception exc)
            { throw new Exception("ConteoMetadatosEmitidos: " + exc.Message); }
        }

        /// <summary>
        /// Returns the connection string for a project; GetMetadatosSATbyFechas uses it only in
        /// multi-company mode. Exceptions are not wrapped.
        /// </summary>
        public string getConnectionMinetraCorp(int projectID)
        {
            return MetadatosSATDAL.getConnectionMinetraCorp(projectID);

        }

        /// <summary>
        /// Objeto con la estructura de MetadatosSAT
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                // The book uses BookName as both its Name and its Description and is marked as a
                // module book.
                CLS_BookInfo _bookInfo = new CLS_BookInfo
                {
                    Description = CLS_MetadatosSAT_BAL.BookName,
                    IsForModule = true,
                    Name = CLS_MetadatosSAT_BAL.BookName
                };

                // The fields come from GetTemplateFieldCollection and the version from
                // TemplateVersion.
                CLS_Template _template = new CLS_Template(CLS_MetadatosSAT_BAL.BookName)
                {
                    Description = CLS_MetadatosSAT_BAL.BookName,
                    Fields = GetTemplateFieldCollection(),
                    Version = TemplateVersion
                };

                // Joins the assembly name, the book info, the label "MetadatosSAT" and the
                // template into the structure that is returned.
                return new CLS_BookStructure(AssemblyName, _bookInfo, "MetadatosSAT", _template);
            }
            catch (Exception exp)
            { throw new Exception(string.Format("GetBookStructure:  {0}", exp.Message)); }
        }

        /// <summary>
        /// Metodo que crea la planilla
        /// </summary>
        public CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            // Each descriptor is a comma-separated string whose positions follow the header
            // comment below. Index 0 and 1 are coordinates, 2 the field name, 3 the description, 4
            // the type, 5 the length, 6 to 11 yes/no flags, 12 the default value and 13 the
            // section. A value containing a comma would shift every later position.
            CLS_Template_Field_Collection _fields = new CLS_Template_Field_Collection();
            List<string> params_fields = new List<string>();

            //coordenadaX , coordenadaY, Field, Descripcion, Tipo, Longitud, Obligatorio, Base, Oculto, MultiLinea
            //ReadOnvly, Email, Valor por Defecto, EXD

            params_fields.Add("14,15,UUID,UUID,Texto,50,No,0,No,No,No,No, ,E");

            params_fields.Add("14,38,RFCEmisor,RFCEmisor,Texto,50,No,0,No,No,No,No, ,E");

            params_fields.Add("268,40,NombreEmisor,NombreEmisor,Texto,150,No,0,No,No,No,No, ,E");

            params_fields.Add("14,62,RfcReceptor,RfcReceptor,Texto,50,No,0,No,No,No,No, ,E");

            params_fields.Add("269,62,NombreReceptor,NombreReceptor,Texto,150,No,0,No,No,No,No, ,E");

            params_fields.Add("12,94,RfcPac,RfcPac,Texto,50,No,0,No,No,No,No, ,E");

            // Only the FieldName "FechaCertificacion" has to match the bulk-copy column; the
            // description "FechaCertificacionSat" is display text only.
            params_fields.Add("4,155,FechaCertificacion,FechaCertificacionSat,Fecha,50,No,0,No,No,No,No, ,E");

            params_fields.Add("10,130,FechaEmision,FechaEmision,Fecha,50,No,0,No,No,No,No, ,E");

            params_fields.Add("11,208,Monto,Monto,Numero,50,No,0,No,No,No,No, ,E");

            params_fields.Add("11,233,EfectoComprobante,EfectoComprobante,Texto,50,No,0,No,No,No,No, ,E");

            params_fields.Add("13,259,Estatus,Estatus,Texto,50,No,0,No,No,No,No, ,E");

            params_fields.Add("12,285,FechaCancelacion,FechaCancelacion,Fecha,50,No,0,No,No,No,No, ,E");

            // The step is added before each field is assigned, so the twelve fields get TabIndex
            // 5, 10, … 60.
            int _tabIndex = 0;
            int _tabIndexSpace = 5;

            foreach (string s in params_fields)
            {
                CLS_Template_Fields _field = new CLS_Template_Fields();
                string[] strParams_Field = s.Split(',');

                _tabIndex = _tabIndex + _tabIndexSpace;

                _field.Coord_X = Convert.ToInt32(strParams_Field[0]);
                _field.Coord_Y = Convert.ToInt32(strParams_Field[1]);
                _field.TabIndex = _tabIndex;
                _field.FieldName = strParams_Field[2];
                _field.Description = strParams_Field[3];

                // A type text outside these six cases leaves FieldType unset. Numeric fields also
                // clear Letter.
                switch (strParams_Field[4])
                {
                    case "Texto":
                        _field.FieldType = "TEXTO";
                        break;

                    case "Clave":
                        _field.FieldType = "CLAVE";
                        break;

                    case "Numero":
                        _field.FieldType = "NUMERO";
                        _field.Letter = "";
                        break;

                    case "Fecha":
                        _field.FieldType = "FECHA";
                        break;

                    case "Archivo":
                        _field.FieldType = "ARCHIVO";
                        break;

                    case "SINO":
                        _field.FieldType = "SINO";
                        break;
                }

                // Width is the length clamped to the range 112 to 500: a length of 50 gives 112,
                // 150 gives 150 and 800 gives 500.
                _field.Width = Convert.ToInt32(strParams_Field[5]) > 112 ? (Convert.ToInt32(strParams_Field[5]) > 500 ? 500 : Convert.ToInt32(strParams_Field[5])) : 112;

                // A length of "0" leaves Length at its default instead of setting it to zero.
                if (strParams_Field[5] != "0")
                {
                    _field.Length = Convert.ToInt32(strParams_Field[5]);
                }

                // Only the exact text "Si" counts as true; "No" and any other value count as
                // false.
                _field.isMandatory = strParams_Field[6] == "Si" ? true : false;

                if (strParams_Field[7] != "0")
                {
                    _field.BaseField = Convert.ToInt32(strParams_Field[7]);
                }

                _field.Hide = strParams_Field[8] == "Si" ? true : false;
                _field.MultiLine = strParams_Field[9] == "Si" ? true : false;
                _field.Read_Only = strParams_Field[10] == "Si" ? true : false;
                _field.IsEmail = strParams_Field[11] == "Si" ? true : false;
                _field.DefaultValue = strParams_Field[12];

                // Section "E" or "D" sets SectionType and ActualizaChecka, and any other value
                // leaves both unset. Every descriptor above uses "E", the section that
                // CreateBookTemp asks for.
                if (strParams_Field[13] == "E")
                {
                    _field.SectionType = 'E';
                    _field.ActualizaChecka = true;
                }
                else if (strParams_Field[13] == "D")
                {
                    _field.SectionType = 'D';
                    _field.ActualizaChecka = true;
                }

                _fields.Add(_field);
            }

            return _fields;
        }

        #region Classes Diario

        /// <summary>
        /// One calendar day of the comparison: the SAT and system counts for emitted and received
        /// invoices, and three flags of type TiposComprobante.
        /// </summary>
        public class Diario
        {
            /// <summary>
            /// Starts every count at 0 and every flag at Ninguno, so a day with no data still
            /// produces a row.
            /// </summary>
            public Diario(DateTime Fecha)
            {
                this.Fecha = Fecha;
                CantidadEmitidosSAT = 0;
                CantidadRecibidoSAT = 0;
                CantidadEmitidosBD = 0;
                CantidadRecibidosBD = 0;
                AnalisisExecutado = TiposComprobante.Ninguno;
                Actualizado = TiposComprobante.Ninguno;
                MasQuinientos = TiposComprobante.Ninguno;

            }

            //Fecha en que se generan los UUIDs
            public DateTime Fecha { get; set; }

            //Representa la cantidad de UUIDs Sacados del Metadato Emitidos
            public int CantidadEmitidosSAT { get; set; }

            //Representa la cantidad de UUIDs Sacados del Metadato Recibidos
            public int CantidadRecibidoSAT { get; set; }

            //Representa la cantidad de UUIDs Sacados de la Consulta
            public int CantidadEmitidosBD { get; set; }

            //Representa la cantidad de UUIDs Sacados de la Consulta
            public int CantidadRecibidosBD { get; set; }

            //representa el analisis que se ejecuto de Metadatos
            public TiposComprobante AnalisisExecutado { get; set; }

            //Tipo de comprobante con metadatos del SAT encontrados en la fecha
            public TiposComprobante Actualizado { get; set; }

            //Si hay más de 500 en Emitidos y Recibidos
            public TiposComprobante MasQuinientos { get; set; }

            /// <summary>
            /// Emitidos (1) and Recibidos (2) are separate bits and Ambos (3) is their union, which
            /// is why the flag properties are combined with |=.
            /// </summary>
            public enum TiposComprobante
            {
                Ninguno = 0,
                Emitidos = 1,
                Recibidos = 2,
                Ambos = 3,
            }
        }

        #endregion
    }
}
