/*
 * Keeps the SAT invoice metadata book: it reads and saves single records, bulk-imports a DataTable
 * of metadata, and builds a per-day comparison of SAT counts against database counts. Most record
 * and count methods hand their work to the data-layer object created in the constructor.
 * ImportMetadata runs three steps on one open connection: it creates a session temp table from the
 * book template, bulk-copies the rows into it, and runs a stored procedure that merges them by
 * UUID. GetListDiariobyFechas builds one Diario per calendar day, then fills it in two passes,
 * first SAT summary counts and then database counts. GetBookStructure and
 * GetTemplateFieldCollection describe the book's twelve header fields, the same twelve columns
 * InsertTable maps.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Business layer for the gMetadatosSAT book; one instance holds one data-layer object and one
    /// connection string, and all methods use them.
    /// </summary>
    public class CLS_MetadatosSAT_BAL
    {
        public const string BookName = "gMetadatosSAT";
        private CLS_MetadatosSAT_DAL MetadatosSATDAL;
        public string ConnectionString { get; set; }
        /// <summary>
        /// Version stamped on the template that GetBookStructure builds.
        /// </summary>
        private string TemplateVersion = "1.0.0.2";

        /// <summary>
        /// An empty or whitespace argument falls back to the global system connection string, so
        /// ConnectionString is set after construction whichever argument is given.
        /// </summary>
        public CLS_MetadatosSAT_BAL(string ConnectionString = "")
        {
            if (!string.IsNullOrWhiteSpace(ConnectionString))
            {
                this.ConnectionString = ConnectionString;
            }
            else
            {
                this.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            }
            MetadatosSATDAL = new CLS_MetadatosSAT_DAL(ConnectionString);
        }
        #region "Manejos de Registros"

        /// <summary>
        /// Retorna el Objeto CLS_MetadatoSAT_Info de la tabla gMetadatosSATENC
        /// </summary>
        /// <param name="Id">Id del Metadato</param>
        /// <returns></returns>
        public CLS_MetadatoSAT_Info GetEntityObject(Int32 Id)
        {
            // Returns null both when the data layer finds nothing and when it returns an object
            // whose Id is zero or negative, so callers only ever receive records that have a
            // positive Id.
            try
            {
                var metadatosENC = MetadatosSATDAL.GetEntityObject(Id);

                if (metadatosENC != null && metadatosENC.Id > 0)
                {
                    return metadatosENC;
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                // Rethrows as a new Exception that carries only the original message; the inner
                // exception and its stack trace are not attached.
                throw new Exception(ex.Message);
            }

        }

        /// <summary>
        /// Retorna el Objeto CLS_MetadatoSAT_Info de la tabla gMetadatosSATENC
        /// </summary>
        /// <param name="row">Row con los campos del Metadato</param>
        /// <returns></returns>
        public CLS_MetadatoSAT_Info GetEntityObject(DataRow row)
        {
            // Hands the row to the data layer to map; any mapping error comes back with the
            // "BuildMetadatoSatInfo: " prefix.
            try
            {
                return MetadatosSATDAL.GetEntityObject(row);
            }
            catch (Exception ex)
            {
                throw new Exception("BuildMetadatoSatInfo: " + ex.Message);
            }
        }

        /// <summary>
        /// Guarda el Metadato en BD
        /// </summary>
        /// <param name="MetadatosSATInfo">Metadato a Guardar</param>
        /// <returns>Id de la tabla gMetadatosSATENC del Objeto Guardado</returns>
        public Int32 Save(CLS_MetadatoSAT_Info MetadatosSATInfo)
        {
            try
            {
                // A null argument skips both branches and falls through to return 0, so 0 means
                // "nothing saved" rather than an error.
                if (MetadatosSATInfo != null)
                {
                    // Id 0 marks a new record and is inserted; any other Id is treated as existing
                    // and updated; the data layer's return value is passed back as is.
                    if (MetadatosSATInfo.Id == 0)
                        return MetadatosSATDAL.Insert(MetadatosSATInfo);
                    else
                        return MetadatosSATDAL.Update(MetadatosSATInfo);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return 0;
        }

        /// <summary>
        /// Elimina el Metadato en BD
        /// </summary>
        /// <param name="Id">Id del Metadato</param>
        /// <returns></returns>
        public Int32 Delete(int Id)
        {
            // Unlike the other record methods this one has no try/catch, so data-layer exceptions
            // reach the caller unchanged.
            return MetadatosSATDAL.Delete(Id);
        }
        /// <summary>
        /// Imports metadata rows in three steps that must share one open connection, then returns
        /// the same DataTable it was given. Any failure at any step is rethrown with the
        /// "ImportMetadata: " prefix, and the connection is disposed in finally.
        /// </summary>
        public DataTable ImportMetadata(DataTable data)
        {
            SqlConnection connection = null;
            try
            {
                connection = new SqlConnection(ConnectionString);
                connection.Open();
                // The "#" prefix makes this a SQL Server local temp table, which exists only on
                // the session that created it. That is why the same connection object is passed by
                // ref to CreateBookTemp and InsertTable and is then used for the procedure call.
                // The millisecond suffix ranges from 0 to 999.
                string TableTempName = string.Format("#TEMP_{0}_{1}", CLS_MetadatosSAT_BAL.BookName, DateTime.Now.Millisecond);
                // Returns the comma-joined names of the template fields that matched the input
                // columns; an empty list means no column matched and the import stops before any
                // data is copied.
                string campos = CreateBookTemp(CLS_MetadatosSAT_BAL.BookName, TableTempName, ref connection, data);
                if (string.IsNullOrWhiteSpace(campos))
                {
                    throw new Exception("FIELDS NO ENCONTRADOS");
                }
                // InsertTable reports failure as a non-empty message string instead of throwing,
                // so the message is turned into an exception here.
                string InsertTableTemp = InsertTable(data, TableTempName, ref connection);
                if (!string.IsNullOrWhiteSpace(InsertTableTemp))
                {
                    throw new Exception(InsertTableTemp);
                }
                var DataTableResult = new DataTable();
                // The literal 'UUID' is passed as the procedure's fifth argument, the same key
                // column the bulk copy maps first; @Actualizar is always true here.
                using (SqlCommand command = new SqlCommand("EXEC [dbo].[SP_BulkInsertToTables] @Usuario, @Tabla, @Libro, @Campos, 'UUID', @Actualizar", connection))
                {
                    command.CommandTimeout = 600;
                    // The null-coalescing keeps the parameter's value from ever being null,
                    // because SqlClient treats a parameter whose Value is null as not supplied.
                    // Missing user initials are therefore sent as an empty string.
                    command.Parameters.AddWithValue("@Usuario", (object)PROCNASA.GLOBAL.gUsuario.Iniciales ?? string.Empty);
                    command.Parameters.AddWithValue("@Tabla", TableTempName);
                    command.Parameters.AddWithValue("@Libro", CLS_MetadatosSAT_BAL.BookName);
                    command.Parameters.AddWithValue("@Campos", campos);
                    command.Parameters.AddWithValue("@Actualizar", true);
                    using (SqlDataAdapter adapter = new SqlDataAdapter(command))
                    {
                        adapter.Fill(DataTableResult);
                    }
                }
                // Only the first result row is checked, and it must contain an ERRORMESSAGE
                // column; a non-empty message becomes an exception, while an empty result set
                // counts as success.
                if (DataTableResult != null && DataTableResult.Rows.Count > 0)
                {
                    string ErrorMessage = DataTableResult.Rows[0]["ERRORMESSAGE"].ToString();
                    if (!string.IsNullOrEmpty(ErrorMessage))
                    {
                        throw new Exception(ErrorMessage);
                    }
                }
                connection.Close();
                return data;
            }
            catch (Exception ex)
            {
                throw new Exception("ImportMetadata: " + ex.Message);
            }
            finally
            {
                if (connection != null)
                {
                    connection.Dispose();
                }
            }

        }

        /// <summary>
        /// Inserta la Tabla Temporal con los datos cargados
        /// </summary>
        /// <param name="dt">Tabla a Insertar</param>
        /// <param name="DestinationTable">Tabla Destino</param>
        /// <param name="connection">Conexion del Servidor</param>
        /// <returns></returns>
        public string InsertTable(DataTable dt, string DestinationTable, ref SqlConnection connection)
        {
            // A null table or a blank destination name returns the empty string, which the caller
            // reads as success even though nothing was written.
            if (dt == null)
            {
                return string.Empty;
            }
            if (string.IsNullOrEmpty(DestinationTable))
            {
                return string.Empty;
            }
            using (SqlBulkCopy bulkCopy = new SqlBulkCopy(connection))
            {
                try
                {
                    // These twelve source-to-destination mappings are the same field names
                    // GetTemplateFieldCollection defines. Each mapped column must exist in the
                    // source table, and if one is missing WriteToServer fails and its message is
                    // returned.
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("UUID", "UUID"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RFCEmisor", "RFCEmisor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreEmisor", "NombreEmisor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcReceptor", "RfcReceptor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreReceptor", "NombreReceptor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcPac", "RfcPac"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaEmision", "FechaEmision"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCertificacionSat", "FechaCertificacionSat"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Monto", "Monto"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("EfectoComprobante", "EfectoComprobante"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Estatus", "Estatus"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCancelacion", "FechaCancelacion"));
                    // The timeout is in seconds (28000, close to eight hours), far longer than the
                    // 600 seconds allowed for the merge procedure.
                    bulkCopy.BulkCopyTimeout = 28000;
                    bulkCopy.DestinationTableName = DestinationTable;
                    bulkCopy.WriteToServer(dt);
                }
                catch (Exception ex)
                {
                    // Errors are returned as text rather than thrown, and the using block still
                    // disposes the bulk copy.
                    return ex.Message;
                }
            }
            return string.Empty;
        }

        /// <summary>
        /// Crea Tabla Temporal con los Cambpos A Cargar
        /// </summary>
        /// <param name="BookName">Nombre del Libro</param>
        /// <param name="TableNameTemp">Nombre de la tabla Temporal</param>
        /// <param name="connection">Conexion del Servidor</param>
        /// <param name="data">Infotmacion a crear la Tabla</param>
        /// <returns></returns>
        public string CreateBookTemp(string BookName, string TableNameTemp, ref SqlConnection connection, DataTable data)
        {
            // _campos collects SQL column definitions for the CREATE TABLE statement, and
            // Camposstr collects the bare field names returned to the caller; both are filled in
            // the same loop.
            List<string> _campos = new List<string>();
            List<string> Camposstr = new List<string>();
            CLS_Book book_BAL = new CLS_Book();
            book_BAL.ConnectionString = ConnectionString;
            // The template is found through the book record stored under BookName, so the temp
            // table's columns follow the template saved in the database, not
            // GetTemplateFieldCollection.
            CLS_Template template = new CLS_Template(book_BAL.GetBook(BookName).TemplateId, ConnectionString);
            template.ConnectionString = ConnectionString;

            if (template == null)
            {
                return string.Empty;
            }
            // Only input columns that match a template field in section 'E' are used, and they
            // keep the order of the DataTable's columns. For example, columns UUID, Monto and
            // Extra, with UUID as TEXTO and Monto as NUMERO, produce "UUID nvarchar(MAX),Monto
            // float" and the return value "UUID,Monto", while Extra is ignored.
            foreach (DataColumn item in data.Columns)
            {
                if (template.Fields.Contains(item.ColumnName))
                {
                    CLS_Template_Fields fiel = template.Fields.GetField(item.ColumnName, 'E');
                    if (fiel != null)
                    {
                        Camposstr.Add(fiel.FieldName);
                        // The template type picks the SQL type: CLAVE, TEXTO and ARCHIVO become
                        // nvarchar(MAX), NUMERO becomes float, FECHA becomes datetime and SINO
                        // becomes bit. The comparison ignores case because FieldType is
                        // upper-cased first.
                        switch (fiel.FieldType.ToUpper())
                        {
                            case "CLAVE":
                                _campos.Add(string.Format("{0} nvarchar({1})", fiel.FieldName, "MAX"));
                                break;
                            case "TEXTO":
                                _campos.Add(string.Format("{0} nvarchar({1})", fiel.FieldName, "MAX"));
                                break;
                            case "NUMERO":
                                _campos.Add(string.Format("{0} float", fiel.FieldName));
                                break;
                            case "FECHA":
                                _campos.Add(string.Format("{0} datetime", fiel.FieldName));
                                break;
                            case "ARCHIVO":
                                _campos.Add(string.Format("{0} nvarchar({1})", fiel.FieldName, "MAX"));
                                break;
                            case "SINO":
                                _campos.Add(string.Format("{0} bit", fiel.FieldName));
                                break;
                        }
                    }
                }
            }
            // Field names are put into the statement without brackets, so they must be valid plain
            // SQL identifiers; the table is created on the caller's open connection so it stays
            // visible there.
            SqlHelper.ExecuteNonQuery(string.Format("CREATE TABLE [dbo].[{0}] ({1});", TableNameTemp, string.Join(",", _campos)), connection, null, 0);
            return string.Join(",", Camposstr);
        }
        #endregion
        #region"Copas_Locales_V2"

        /// <summary>
        /// One calendar day of the comparison: SAT-side counts of issued and received invoices,
        /// database-side counts of the same, and TiposComprobante markers that say which kinds the
        /// SAT data covered.
        /// </summary>
        public class Diario
        {
            /// <summary>
            /// Every count starts at 0 and every marker at Ninguno, so a day with no SAT summary
            /// and no database rows stays at zero.
            /// </summary>
            public Diario(DateTime Fecha)
            {
                this.Fecha = Fecha;
                this.CantidadEmitidosSAT = 0;
                this.CantidadRecibidoSAT = 0;
                this.CantidadEmitidosBD = 0;
                this.CantidadRecibidosBD = 0;
                this.AnalisisExecutado = TiposComprobante.Ninguno;
                this.Actualizado = TiposComprobante.Ninguno;
                this.MasQuinientos = TiposComprobante.Ninguno;
            }

            public DateTime Fecha { get; set; }
            public int CantidadEmitidosSAT { get; set; }
            public int CantidadRecibidoSAT { get; set; }
            public int CantidadEmitidosBD { get; set; }
            public int CantidadRecibidosBD { get; set; }
            public TiposComprobante AnalisisExecutado { get; set; }
            public TiposComprobante Actualizado { get; set; }
            public TiposComprobante MasQuinientos { get; set; }

            /// <summary>
            /// Ambos (3) is set on its own by CargarConteoMetadatos when both kinds are found for a
            /// day; it is not built by combining the other values.
            /// </summary>
            public enum TiposComprobante : int
            {
                Ninguno = 0,
                Emitidos = 1,
                Recibidos = 2,
                Ambos = 3,
            }
        }

        /// <summary>
        /// Runs the whole daily comparison in a fixed order: it builds the day list, loads the
        /// company RFC, adds the SAT summary counts and then the database counts, and sends a
        /// splash message through CallBack before each stage. Any error, including a null CallBack,
        /// is rethrown with the "GetListDiariobyFechas: " prefix.
        /// </summary>
        public List<Diario> GetListDiariobyFechas(DateTime FechaInicial, DateTime FechaFinal, string builderconnection, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                if (FechaInicial > FechaFinal)
                {
                    throw new Exception("La Fecha Inicial no puede ser mayor a la Fecha Final");
                }
                var ListDiario = new List<Diario>();

                DateTime Fecha = FechaInicial;
                // TimeSpan.Days counts whole days only, and the list gets Days + 1 entries. For
                // example, 1 Jan to 3 Jan at the same time gives 2, so three days are built. 1 Jan
                // 18:00 to 3 Jan 06:00 gives 1, so only 1 Jan and 2 Jan are built, both at 18:00.
                var DiffDias = (FechaFinal - FechaInicial).Days;
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Cargando listas..."
                });
                ListDiario = CargarListDiario(Fecha, DiffDias, ListDiario);
                // The company record is read through builderconnection, not this instance's
                // ConnectionString, and its Rfc is the RFC used for the database counts.
                var CompaniaInfo = new CLS_CompaniaBAL { ConnectionString = builderconnection }.GetCompaniaInfo();
                if (CompaniaInfo == null)
                {
                    throw new Exception("No se ha configurado los datos de la empresa");
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Realizando conteo de metadatos.."
                });
                ListDiario = CargarConteoMetadatos(FechaInicial, FechaFinal, builderconnection, CompaniaInfo.Rfc, ListDiario);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Realizando conteo de comprobantes"
                });
                ListDiario = CargarConteodeComprobantes(FechaInicial, FechaFinal, CompaniaInfo.Rfc, builderconnection, ListDiario);
                return ListDiario;
            }
            catch (Exception ex)
            {
                throw new Exception("GetListDiariobyFechas: " + ex.Message);
            }
        }
        /// <summary>
        /// Returns the database-side issued data for the range and RFC; CargarConteodeComprobantes
        /// reads the count from the second column of each row.
        /// </summary>
        public DataTable ConsultarEmitidosBD(DateTime FechaInicial, DateTime FechaFinal, string RFC, string BuilderConneccion)
        {
            return MetadatosSATDAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, RFC, BuilderConneccion);
        }
        public DataTable ConsultarRecibidosBD(DateTime FechaInicial, DateTime FechaFinal, string RFC, string BuilderConneccion)
        {
            return MetadatosSATDAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, BuilderConneccion);
        }
        /// <summary>
        /// Builds a two-table DataSet. _Cuentas has one row per day with SAT and database totals, a
        /// match status and the request that covered the day; _Detalles has the same days split
        /// into issued and received counts; the two are linked on Fecha.
        /// </summary>
        private DataSet generarRecomendacioneswithAcciones(List<Diario> _Datos, DataTable dtSolicitudInfoEstatus, DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                var _Cuentas = new DataTable();
                _Cuentas.Columns.Add("Fecha", typeof(DateTime));
                _Cuentas.Columns.Add("SAT", typeof(Int32));
                _Cuentas.Columns.Add("BD", typeof(Int32));
                _Cuentas.Columns.Add("Status", typeof(Int32));
                _Cuentas.Columns.Add("Mes", typeof(string));
                _Cuentas.Columns.Add("Msj", typeof(string));
                _Cuentas.Columns.Add("Accion", typeof(string));
                _Cuentas.Columns.Add("idsolicitud", typeof(string));

                var _Detalles = new DataTable();
                _Detalles.Columns.Add("Fecha", typeof(DateTime));
                _Detalles.Columns.Add("EmitidoSAT", typeof(Int32));
                _Detalles.Columns.Add("RecibidoSAT", typeof(Int32));
                _Detalles.Columns.Add("EmitidosBD", typeof(Int32));
                _Detalles.Columns.Add("RecibidosBD", typeof(Int32));
                _Detalles.Columns.Add("Msj5");
                _Detalles.Columns.Add("+500", typeof(short));

                // i walks the _Cuentas rows, while pos and k point into dtSolicitudInfoEstatus:
                // row pos gives the start of the current request window and row k gives the
                // exclusive end.
                var i = 0;
                var k = 1;
                var pos = 0;
                int Total;
                int TotalAuditaNet = 0;
                DateTime FechaInicio, fechaFin, Filahoy;

                foreach (var item in _Datos)
                {
                    Total = (item.CantidadEmitidosSAT + item.CantidadRecibidoSAT);
                    TotalAuditaNet = (item.CantidadEmitidosBD + item.CantidadRecibidosBD);
                    var newrow = _Cuentas.NewRow();
                    newrow["Status"] = 0;
                    newrow["Fecha"] = item.Fecha;
                    newrow["SAT"] = Total;
                    newrow["BD"] = TotalAuditaNet;
                    newrow["Mes"] = item.Fecha.ToString("MM");


                    // Status 1 requires equal totals and SAT summaries for both kinds; equal
                    // totals on a day marked only Emitidos or Recibidos stay at 0.
                    if (Total == TotalAuditaNet)
                    {
                        if (item.AnalisisExecutado == CLS_MetadatosSAT_BAL.Diario.TiposComprobante.Ambos)
                        {
                            newrow["Status"] = 1;
                        }
                    }


                    _Cuentas.Rows.Add(newrow);

                    var row = _Detalles.NewRow();
                    row["Fecha"] = item.Fecha;
                    row["EmitidoSAT"] = item.CantidadEmitidosSAT;
                    row["RecibidoSAT"] = item.CantidadRecibidoSAT;
                    row["EmitidosBD"] = item.CantidadEmitidosBD;
                    row["RecibidosBD"] = item.CantidadRecibidosBD;
                    _Detalles.Rows.Add(row);
                }


                // Rows 0 and 1 are read before the loop, so dtSolicitudInfoEstatus needs at least
                // two rows, ordered by FechaInicial, with a later row starting after the last day.
                // Otherwise pos or k runs past the table and the index error is rethrown with its
                // stack trace.
                FechaInicio = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[pos]["FechaInicial"]);
                fechaFin = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[k]["FechaInicial"]);
                if (_Cuentas.Rows.Count > 0)
                {
                    do
                    {
                        FechaInicio = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[pos]["FechaInicial"]);
                        fechaFin = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[k]["FechaInicial"]);
                        Filahoy = Convert.ToDateTime(_Cuentas.Rows[i]["Fecha"]);
                        // For example, with requests starting 1 Jan, 4 Jan and 7 Jan and days 1
                        // Jan to 5 Jan: days 1 to 3 fall in the first window and take row 0. On 4
                        // Jan the window moves to rows 1 and 2, so days 4 and 5 take row 1.
                        if (fechaFin.Date > Filahoy.Date && Filahoy.Date >= FechaInicio.Date)
                        {
                            // Days already marked as matching (Status 1) get no Accion text but
                            // still record which request covered them.
                            if (Convert.ToInt32(_Cuentas.Rows[i]["Status"]) != 1)
                            {
                                // Accion is the name of the CLS_SolicitudInfo.Estatus member whose
                                // numeric value is in EstatusAuditanet; a value with no member
                                // gives null.
                                _Cuentas.Rows[i]["Accion"] = Enum.GetName(typeof(CLS_SolicitudInfo.Estatus), Convert.ToInt32(dtSolicitudInfoEstatus.Rows[pos]["EstatusAuditanet"]));
                            }
                            _Cuentas.Rows[i]["idsolicitud"] = dtSolicitudInfoEstatus.Rows[pos]["idsolicitud"];
                            i++;
                        }
                        else if (dtSolicitudInfoEstatus.Rows[pos]["actions"].ToString() == "Procesando")
                        {
                            k++;
                        }
                        else
                        {
                            pos++;
                            k++;
                        }
                    } while (i < _Cuentas.Rows.Count);
                }
                var ds = new DataSet
                {
                    Tables = { _Cuentas, _Detalles }
                };
                // Passing false for createConstraints means Fecha does not have to be unique in
                // _Cuentas.
                var dr = new DataRelation("Detalles", _Cuentas.Columns["Fecha"], _Detalles.Columns["Fecha"], false);
                ds.Relations.Add(dr);
                return ds;
            }
            catch (Exception ex)
            {
                throw new Exception("generarRecomendacioneswithAcciones: " + ex.Message + " | " + ex.StackTrace);
            }
        }
        /// <summary>
        /// The error prefix "GetEntityObjectByRank: " is shared with GetEntityObjectByRankFechas,
        /// so the text alone does not tell which method failed.
        /// </summary>
        public List<CLS_MetadatoSAT_Info> GetEntityObjectByRankandProject(DateTime InitialDate, DateTime FinalDate, string builderconnection)
        {
            try
            {
                return this.MetadatosSATDAL.GetEntityObjectByRankandproject(InitialDate, FinalDate, builderconnection);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }
        public List<CLS_MetadatoSAT_Info> GetEntityObjectByRankFechas(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                return this.MetadatosSATDAL.GetEntityObjectByRankFechas(InitialDate, FinalDate);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }
        public DataTable GetMetadatosByFechas(DateTime FechaInicial, DateTime FechaFinal)
        {
            return MetadatosSATDAL.GetMetadatosByFechas(FechaInicial, FechaFinal);
        }
        /// <summary>
        /// The date and RFC are passed to the data layer as strings, exactly as given.
        /// </summary>
        public int ConteoMetadatosEmitidos(string FechaEmision, string RFCEmitido, string Connection)
        {
            try
            {
                return MetadatosSATDAL.ConteoMetadatosEmitidos(FechaEmision, RFCEmitido, Connection);
            }
            catch (Exception ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + ex.Message);
            }           
        }
        public int ConteoMetadatosRecibidos(string FechaEmision, string RFCEmitido, string Connection)
        {
            try
            {
                return MetadatosSATDAL.ConteoMetadatosRecibidos(FechaEmision, RFCEmitido, Connection);
            }
            catch (Exception ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + ex.Message);
            }
        }
        public string getConnectionMinetraCorp(int projectID)
        {
            return MetadatosSATDAL.getConnectionMinetraCorp(projectID);
        }

        /// <summary>
        /// A bare throw rethrows the original exception with its stack trace, unlike the wrappers
        /// above, which create new exceptions.
        /// </summary>
        public DataTable GetCanceled(DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                return this.MetadatosSATDAL.GetCanceled(FechaInicial, FechaFinal);
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Appends DiffDias + 1 consecutive days to the given list and keeps any entries already in
        /// it; a negative DiffDias adds nothing.
        /// </summary>
        private List<Diario> CargarListDiario(DateTime Fecha, int DiffDias, List<Diario> ListDiario)
        {
            try
            {
                for (int i = 0; i <= DiffDias; i++)
                {
                    ListDiario.Add(new Diario(Fecha));
                    // Each entry keeps the time of day of the starting date, because AddDays moves
                    // only the date.
                    Fecha = Fecha.AddDays(1);
                }
                return ListDiario;
            }
            catch (Exception ex)
            {
                throw new Exception("CargarListDiario: " + ex.Message);
            }
        }
        /// <summary>
        /// Same day generation as the overload above, but into a new list.
        /// </summary>
        private List<Diario> CargarListDiario(DateTime Fecha, int DiffDias)
        {
            try
            {
                var listDiario = new List<Diario>();
                for (int i = 0; i <= DiffDias; i++)
                {
                    listDiario.Add(new Diario(Fecha));
                    Fecha = Fecha.AddDays(1);
                }
                return listDiario;
            }
            catch (Exception ex)
            {
                throw new Exception("CargarListDiario: " + ex.Message);
            }
        }

        private List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            return MetadatosSATDAL.GetEntityObjectByRank(InitialDate, FinalDate);
        }
        /// <summary>
        /// Fills the SAT-side counts from the daily summaries that CLS_SatCfdiDiario_BAL returns
        /// for the range, read through the given connection string.
        /// </summary>
        private List<Diario> CargarConteoMetadatos(DateTime FechaInicial, DateTime FechaFinal, string ConnectionString, string RFC, List<Diario> ListDiario)
        {
            try
            {
                GetEntityObjectByRankandProject(FechaInicial, FechaFinal, ConnectionString);
                CLS_SatCfdiDiario_BAL pMetadatoSATBAL = new CLS_SatCfdiDiario_BAL();
                pMetadatoSATBAL.ConnectionString = ConnectionString;
                List<CLS_SatCfdiDiarioInfo> Metadatos = new List<CLS_SatCfdiDiarioInfo>();
                Metadatos = pMetadatoSATBAL.GetEntityObjectByRank(FechaInicial, FechaFinal);
                foreach (Diario Daily in ListDiario)
                {
                    // The marker is reset for every day before the lookups, so running this again
                    // on the same list does not leave markers from an earlier pass; counts for
                    // days with no summary are left as they were.
                    Daily.AnalisisExecutado = Diario.TiposComprobante.Ninguno;
                    // Days are matched by ToShortDateString on both sides, so the time of day is
                    // ignored. Find returns the first summary for that date and type, so a second
                    // one for the same date and type is ignored.
                    CLS_SatCfdiDiarioInfo emitido = Metadatos.Find(x => x.Fecha.ToShortDateString() == Daily.Fecha.ToShortDateString() && x.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos);
                    CLS_SatCfdiDiarioInfo Recibido = Metadatos.Find(x => x.Fecha.ToShortDateString() == Daily.Fecha.ToShortDateString() && x.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Recibidos);

                    if (emitido != null && emitido.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        Daily.CantidadEmitidosSAT = emitido.Cantidad;
                        Daily.AnalisisExecutado = Diario.TiposComprobante.Emitidos;
                    }
                    if (Recibido != null && Recibido.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
                    {
                        Daily.CantidadRecibidoSAT = Recibido.Cantidad;
                        // The checks run in order: issued only gives Emitidos, received only gives
                        // Recibidos, and when both are found the final check overwrites the marker
                        // with Ambos.
                        Daily.AnalisisExecutado = Diario.TiposComprobante.Recibidos;
                    }
                    if (emitido != null && Recibido != null)
                    {
                        if (emitido.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos && Recibido.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
                        {
                            Daily.AnalisisExecutado = Diario.TiposComprobante.Ambos;
                        }
                    }
                }
                return ListDiario;
            }
            catch (Exception ex)
            {
                throw new Exception("CargarConteoMetadatos: " + ex.Message);
            }
        }
        /// <summary>
        /// Fills the database-side counts from the issued and received tables for the company RFC;
        /// both queries run once for the whole range, not once per day.
        /// </summary>
        private List<Diario> CargarConteodeComprobantes(DateTime FechaInicial, DateTime FechaFinal, string RFC, string ConnectionString, List<Diario> ListDiario)
        {
            try
            {
                DataTable _Emitidos = MetadatosSATDAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);
                DataTable _Recibidos = MetadatosSATDAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);

                foreach (Diario daily in ListDiario)
                {
                    // The filter compares the Fecha column with the day's default DateTime string,
                    // so a day matches only when that comparison succeeds for a row's Fecha value.
                    DataRow[] Emitidos = _Emitidos.Select(string.Format("Fecha='{0}'", daily.Fecha));
                    if (Emitidos.Length > 0)
                    {
                        // The count is read from the second column of the first matching row; a
                        // blank value becomes 0, and no matching row also gives 0.
                        daily.CantidadEmitidosBD = string.IsNullOrWhiteSpace(Emitidos[0].ItemArray[1].ToString()) ? 0 : Convert.ToInt32(Emitidos[0].ItemArray[1]);
                    }
                    else
                    {
                        daily.CantidadEmitidosBD = 0;
                    }
                    DataRow[] Recibidos = _Recibidos.Select(string.Format("Fecha='{0}'", daily.Fecha));
                    if (Recibidos.Length > 0)
                    {
                        daily.CantidadRecibidosBD = string.IsNullOrWhiteSpace(Recibidos[0].ItemArray[1].ToString()) ? 0 : Convert.ToInt32(Recibidos[0].ItemArray[1]);
                    }
                    else
                    {
                        daily.CantidadRecibidosBD = 0;
                    }
                }
                return ListDiario;
            }
            catch (Exception ex)
            {
                throw new Exception("CargarConteoComprobantes: " + ex.Message);
            }
        }

        #endregion
        #region "Book "

        /// <summary>
        /// Describes the book to the book framework: a module book whose header table is
        /// gMetadatosSATENC, with a template named after BookName that carries TemplateVersion and
        /// the field list from GetTemplateFieldCollection. Any error is rethrown with the
        /// "GetBookStructure: " prefix.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                CLS_BookInfo BookInfo = new CLS_BookInfo
                {
                    Description = CLS_MetadatosSAT_BAL.BookName,
                    IsForModule = true,
                    Name = CLS_MetadatosSAT_BAL.BookName,
                    HeaderTableName = "gMetadatosSATENC"
                };
                CLS_Template tplBook = new CLS_Template(CLS_MetadatosSAT_BAL.BookName)
                {
                    Description = CLS_MetadatosSAT_BAL.BookName,
                    Fields = GetTemplateFieldCollection(),
                    Version = this.TemplateVersion
                };
                CLS_BookStructure Structure = new CLS_BookStructure(AssemblyName, BookInfo, "MetadatosSAT", tplBook);
                return Structure;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetBookStructure:  {0}", ex.Message));
            }
        }

        public CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            // Each entry is one field as fourteen comma-separated positions: X, Y, name,
            // description, type, length, mandatory, base field, hide, multiline, read-only, email,
            // default value and section. A value cannot contain a comma because the entries are
            // split on commas.
            CLS_Template_Field_Collection Fields = new CLS_Template_Field_Collection();
            List<string> Campos = new List<string>();
            Campos.Add("14,15,UUID,UUID,Texto,50,No,0,No,No,No,No, ,E");
            Campos.Add("14,38,RFCEmisor,RFCEmisor,Texto,50,No,0,No,No,No,No, ,E");
            Campos.Add("268,40,NombreEmisor,NombreEmisor,Texto,500,No,0,No,No,No,No, ,E");
            Campos.Add("14,62,RfcReceptor,RfcReceptor,Texto,50,No,0,No,No,No,No, ,E");
            Campos.Add("269,62,NombreReceptor,NombreReceptor,Texto,500,No,0,No,No,No,No, ,E");
            Campos.Add("12,94,RfcPac,RfcPac,Texto,50,No,0,No,No,No,No, ,E");
            Campos.Add("4,155,FechaCertificacionSat,FechaCertificacionSat,Fecha,50,No,0,No,No,No,No, ,E");
            Campos.Add("10,130,FechaEmision,FechaEmision,Fecha,50,No,0,No,No,No,No, ,E");
            Campos.Add("11,208,Monto,Monto,Numero,50,No,0,No,No,No,No, ,E");
            Campos.Add("11,233,EfectoComprobante,EfectoComprobante,Texto,50,No,0,No,No,No,No, ,E");
            Campos.Add("13,259,Estatus,Estatus,Texto,50,No,0,No,No,No,No, ,E");
            Campos.Add("12,285,FechaCancelacion,FechaCancelacion,Fecha,50,No,0,No,No,No,No, ,E");
            // Tab indexes step by TabSequence starting from it, so the twelve fields get 5, 10, 15
            // and so on up to 60, in list order rather than screen position.
            int TabINdex = 0;
            int TabSequence = 5;



            foreach (var str in Campos)
            {
                CLS_Template_Fields field = new CLS_Template_Fields();
                var Posicion = str.Split(',');
                TabINdex += TabSequence;
                field.Coord_X = Convert.ToInt32(Posicion[0]);
                field.Coord_Y = Convert.ToInt32(Posicion[1]);
                field.TabIndex = TabINdex;
                field.FieldName = Posicion[2];
                field.Description = Posicion[3];
                // Mixed-case type names map to the upper-case names CreateBookTemp switches on; a
                // type outside the list leaves FieldType unset, and Numero also clears Letter.
                switch (Posicion[4])
                {
                    case "Texto":
                        field.FieldType = "TEXTO";
                        break;
                    case "Clave":
                        field.FieldType = "CLAVE";
                        break;
                    case "Numero":
                        field.FieldType = "NUMERO";
                        field.Letter = "";
                        break;
                    case "Fecha":
                        field.FieldType = "FECHA";
                        break;
                    case "Archivo":
                        field.FieldType = "ARCHIVO";
                        break;
                    case "SINO":
                        field.FieldType = "SINO";
                        break;
                }
                // Width is the length clamped to the range 112 to 500: 50 gives 112, 500 gives
                // 500, and 800 would give 500.
                field.Width = (Convert.ToInt32(Posicion[5]) > 112 ? (Convert.ToInt32(Posicion[5]) > 500 ? 500 : Convert.ToInt32(Posicion[5])) : 112);
                if (Posicion[5] != "0")
                {
                    field.Length = Convert.ToInt32(Posicion[5]);
                }
                // Only the exact text "Si" turns a flag on, so "No", "si" or any other value gives
                // false.
                field.isMandatory = Posicion[6] == "Si" ? true : false;
                if (Posicion[7] != "0")
                {
                    field.BaseField = Convert.ToInt32(Posicion[7]);
                }
                field.Hide = Posicion[8] == "Si" ? true : false;
                field.MultiLine = Posicion[9] == "Si" ? true : false;
                field.Read_Only = Posicion[10] == "Si" ? true : false;
                field.IsEmail = Posicion[11] == "Si" ? true : false;
                // The default value is taken as written, so the single space in these entries is
                // kept as the default.
                field.DefaultValue = Posicion[12];
                // "E" or "D" sets the section and turns on ActualizaChecka; any other text leaves
                // both at their defaults. All twelve entries here use "E", the section
                // CreateBookTemp reads.
                if (Posicion[13] == "E")
                {
                    field.SectionType = 'E';
                    field.ActualizaChecka = true;
                }
                else if (Posicion[13] == "D")
                {
                    field.SectionType = 'D';
                    field.ActualizaChecka = true;
                }


                Fields.Add(field);
            }
            return Fields;
        }
        #endregion
    }
}
