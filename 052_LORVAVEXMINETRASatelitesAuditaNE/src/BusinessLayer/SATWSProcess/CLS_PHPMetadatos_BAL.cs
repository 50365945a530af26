/*
 * Imports pipe-delimited metadata lines into a SQL Server book table and builds per-day
 * comparisons of SAT counts against database counts. FileToTable parses a file into the shared
 * TablaTemporal. ImportMetadata then creates a session temporary table shaped by the book
 * template, bulk-copies the rows into it and hands it to a stored procedure, all on one open
 * connection. GetListDiariobyFechas builds one Diario per day in a range, fills its SAT counts
 * from the daily summary records and its database counts from the emitted and received queries,
 * and reports progress through a callback between steps. Most other public methods pass straight
 * through to the data-access object created in the constructor and rethrow errors with a
 * method-name prefix.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using static LORVAVEX.EVRERA.GLOBAL;
using System.Data.SqlClient;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.CoreFoundation.HelperWindows.eBook.CoreModuleWindows;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CoreModule;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CoreModule;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SAT.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CoreObjects;
using EN_DM = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    public class CLS_PHPMetadatos_BAL
    {
        /// <summary>
        /// Used both as the key that CreateBookTemp looks up to find the book and its template and
        /// as the book argument of the bulk-insert procedure, so it must match the stored book
        /// name.
        /// </summary>
        public const string BookName = "gPHPMetadatosSAT";
        public string ConnectionString { get; set; }
        /// <summary>
        /// Shared parse buffer filled by FileToTable. Its columns are added once and it is never
        /// cleared here, so rows from successive files accumulate in the same table.
        /// </summary>
        public DataTable TablaTemporal = new DataTable();
        /// <summary>
        /// Version stamped on the template that GetBookStructure describes.
        /// </summary>
        private string TemplateVersion = "1.0.0.0";
        /// <summary>
        /// Data-access object bound to the connection string chosen in the constructor. Assigning
        /// the ConnectionString property later does not change the connection it uses.
        /// </summary>
        private CLS_PHPMetadatos_DAL PHPMetadatosDAL;
        /// <summary>
        /// A null, empty or whitespace argument falls back to the global system connection string.
        /// </summary>
        public CLS_PHPMetadatos_BAL(string ConnectionString = "")
        {
            if (!string.IsNullOrWhiteSpace(ConnectionString))
            {
                this.ConnectionString = ConnectionString;
            }
            else
            {
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            }
            PHPMetadatosDAL = new CLS_PHPMetadatos_DAL(this.ConnectionString);
        }

        /// <summary>
        /// Consulta el registro directamente en la base de datos
        /// </summary>
        /// <param name="Id">Id del registro a consultar</param>
        /// <returns></returns>
        public CLS_PHPMetadatos_Info GetEntityObject(int Id)
        {
            // Returns null both when the lookup finds nothing and when the record comes back with
            // an Id of zero or less. Errors are rethrown as a new Exception carrying only the
            // message, so the original exception type and stack trace are not kept.
            try
            {
                var Result = PHPMetadatosDAL.GetEntityObject(Id);
                if (Result != null && Result.Id > 0) return Result;
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Maps an already-fetched row to an entity through the data-access layer and prefixes any
        /// error message.
        /// </summary>
        public CLS_PHPMetadatos_Info GetEntityObject(DataRow row)
        {
            try
            {
                return PHPMetadatosDAL.GetEntityObject(row);
            }
            catch (Exception ex)
            {
                throw new Exception("BuildMetadatoSatInfo: " + ex.Message);
            }
        }

        /// <summary>
        /// An Id of zero means a new record and goes to Insert. Any other Id, including a negative
        /// one, goes to Update. A null entity does nothing and returns 0; otherwise the data
        /// layer's return value is passed back.
        /// </summary>
        public int Save(CLS_PHPMetadatos_Info PHPMetadatosInfo)
        {
            try
            {
                if (PHPMetadatosInfo != null)
                {
                    if (PHPMetadatosInfo.Id == 0)
                    {
                        return PHPMetadatosDAL.Insert(PHPMetadatosInfo);
                    }
                    else
                    {
                        return PHPMetadatosDAL.Update(PHPMetadatosInfo);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return 0;
        }
        /// <summary>
        /// Función encargada de hacer la eliminación de un registro
        /// </summary>
        /// <param name="Id"></param>
        /// <returns></returns>
        public int Delete(int Id)
        {
            // Passes straight to the data layer with no wrapping of errors.
            return PHPMetadatosDAL.Delete(Id);
        }
        #region Importar
        /// <summary>
        /// Cargar la estructura de la tabla temporal
        /// </summary>
        private void CargarEstructuraTabla()
        {
            // Column positions matter because FileToTable writes by index. Column 0 holds the line
            // number rather than a file value, so the twelve file fields land in columns 1 to 12.
            TablaTemporal.Columns.Add("No", typeof(int));  //0
            TablaTemporal.Columns.Add("UUID"); //1
            TablaTemporal.Columns.Add("RFCEmisor");//2
            TablaTemporal.Columns.Add("NombreEmisor");//3
            TablaTemporal.Columns.Add("RfcReceptor");//4
            TablaTemporal.Columns.Add("NombreReceptor");//5
            TablaTemporal.Columns.Add("RfcPac");//6
            TablaTemporal.Columns.Add("FechaEmision", typeof(DateTime));//7
            TablaTemporal.Columns.Add("FechaCertificacionSat", typeof(DateTime));//8
            TablaTemporal.Columns.Add("Monto", typeof(double));//9
            TablaTemporal.Columns.Add("EfectoComprobante");//10
            TablaTemporal.Columns.Add("Estatus");//11
            TablaTemporal.Columns.Add("FechaCancelacion", typeof(DateTime));//12
        }
        /// <summary>
        /// Reads every line and keeps only those that split into exactly twelve pipe-separated
        /// parts. Other lines, such as a header with a different count, are skipped silently. The
        /// row number is the line's position plus one, so skipped lines leave gaps: with one header
        /// line, the first data row gets No 2. Any conversion error aborts the whole read with a
        /// prefixed message, and rows already added stay in TablaTemporal.
        /// </summary>
        public DataTable FileToTable(string path)
        {
            try
            {
                // Builds the columns only on the first call, since adding them a second time would
                // throw on duplicate names.
                if (TablaTemporal.Columns.Count < 1) CargarEstructuraTabla();
                DataRow row;
                var xmls = File.ReadAllLines(path);
                foreach (var xmlLine in xmls.Select((x, i) => new { Index = i, Item = x }))
                {
                    var xml = xmlLine.Item.Split('|');
                    if (xml.Length == 12)
                    {
                        row = TablaTemporal.NewRow();
                        row[0] = xmlLine.Index + 1;
                        row[1] = xml[0];
                        row[2] = xml[1];
                        row[3] = xml[2];
                        row[4] = xml[3];
                        row[5] = xml[4];
                        row[6] = xml[5];
                        // Dates are parsed with the current culture's rules, so the file's date
                        // format must match the machine settings.
                        row[7] = Convert.ToDateTime(xml[6]);
                        row[8] = Convert.ToDateTime(xml[7]);
                        // The currency symbol and thousands separators are stripped before
                        // parsing, so "$1,234.50" becomes 1234.5. The decimal separator is still
                        // read with the current culture.
                        row[9] = Convert.ToDouble(xml[8].Replace("$", "").Replace(",", ""));
                        row[10] = xml[9];
                        row[11] = xml[10];
                        // A blank cancellation date leaves the cell as DBNull instead of failing
                        // the conversion.
                        if (!string.IsNullOrWhiteSpace(xml[11]))
                        {
                            row[12] = Convert.ToDateTime(xml[11]);
                        }
                        //Agregar fila a la tabla
                        TablaTemporal.Rows.Add(row);
                    }
                };
                // Returns the shared table itself, so callers see and can change TablaTemporal,
                // including rows from earlier files.
                return TablaTemporal;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("FileToTable: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Importa los metadatos a la base de datos mediante una tabla temporal
        /// </summary>
        /// <param name="data">DataTable con la informacion de los metadatos</param>
        public DataTable ImportMetadata(DataTable data)
        {
            // The steps must run in order on one connection. The temporary table exists only in
            // this session, so its creation, the bulk copy and the stored procedure all share
            // cnection, which stays open until the end. The input table is returned unchanged on
            // success. Any failure is rethrown with an "ImportMetadata:" prefix, and the
            // connection is disposed in finally.
            SqlConnection cnection = null;
            try
            {
                //Conecta con SP Directo
                cnection = new SqlConnection(ConnectionString);
                cnection.Open();

                //Generar nombre de tabla temporal.
                var TableName = string.Format("#TEMP_{0}_{1}", BookName, DateTime.Now.Millisecond);
                // An empty field list means no data column matched a template field, which would
                // leave nothing to import.
                var FieldsInsert = CreateBookTemp(BookName, TableName, ref cnection, data);
                if (string.IsNullOrWhiteSpace(FieldsInsert))
                {
                    throw new Exception("FIELDS NO ENCONTRADOS");
                }
                //Insercion a tabla temporal.
                var Resultado = InsertTable(data, TableName, ref cnection);
                //Validar si no hay errores.
                if (!string.IsNullOrWhiteSpace(Resultado))
                {
                    // InsertTable returns the bulk-copy error text instead of throwing, so a
                    // non-empty result is turned into an exception here.
                    throw new Exception(Resultado);
                }
                //Inicio de Importacion
                var Iniciales = gUsuario.Iniciales == null ? null : gUsuario.Iniciales.Replace("'", "''");
                // Passes the initials, temporary table, book name and matched field list, plus the
                // literal 'UUID' and true as the last two arguments, with a 600-second command
                // timeout.
                var resultado = SqlHelper.ExecuteDatatable(
                        string.Format("EXEC [dbo].[SP_BulkInsertToTables] '{0}', '{1}', '{2}', '{3}', 'UUID', {4}",
                        Iniciales, TableName, BookName, FieldsInsert, true), cnection, 600);
                if (resultado != null && resultado.Rows.Count > 0)
                {
                    // The procedure reports problems in an ERRORMESSAGE column of its first row
                    // rather than by raising an error, so that column is checked explicitly.
                    if (!string.IsNullOrEmpty((resultado.Rows[0]["ERRORMESSAGE"].ToString())))
                    {
                        throw new Exception(resultado.Rows[0]["ERRORMESSAGE"].ToString());
                    }
                }
                //Cerrar conexiones;
                cnection.Close();
                return data;
            }
            catch (Exception ex)
            {
                throw new Exception("ImportMetadata: " + ex.Message);
            }
            finally
            {
                if (cnection != null) cnection.Dispose();
            }
        }
        /// <summary>
        /// Returns an empty string on success and also when the table or destination name is
        /// missing, so an empty result alone does not prove that rows were copied. Only the twelve
        /// named columns are mapped, which leaves out the No column from FileToTable. If a mapped
        /// column is absent from the destination table, WriteToServer fails and its message is
        /// returned rather than thrown.
        /// </summary>
        public string InsertTable(DataTable dt, string DestinationTable, ref SqlConnection connection)
        {
            if (dt == null) { return string.Empty; }
            if (string.IsNullOrEmpty(DestinationTable)) { return string.Empty; }
            using (var connect = new SqlBulkCopy(connection))
            {
                try
                {
                    connect.ColumnMappings.Add(new SqlBulkCopyColumnMapping("UUID", "UUID"));
                    connect.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RFCEmisor", "RFCEmisor"));
                    connect.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreEmisor", "NombreEmisor"));
                    connect.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcReceptor", "RfcReceptor"));
                    connect.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreReceptor", "NombreReceptor"));
                    connect.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcPac", "RfcPac"));
                    connect.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaEmision", "FechaEmision"));
                    connect.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCertificacionSat", "FechaCertificacionSat"));
                    connect.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Monto", "Monto"));
                    connect.ColumnMappings.Add(new SqlBulkCopyColumnMapping("EfectoComprobante", "EfectoComprobante"));
                    connect.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Estatus", "Estatus"));
                    connect.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCancelacion", "FechaCancelacion"));
                    // The timeout is in seconds, which is about seven and three-quarter hours.
                    connect.BulkCopyTimeout = 28000;
                    connect.DestinationTableName = DestinationTable;
                    connect.WriteToServer(dt);
                }
                catch (Exception ex)
                {
                    return ex.Message;
                }
            }
            return string.Empty;
        }
        /// <summary>
        /// Crear tabla temporal con el conjunto de datos DataTable 
        /// </summary>
        public string CreateBookTemp(string BookName, string TableNameTemp, ref SqlConnection connection, DataTable data)
        {
            // Walks the incoming DataTable's columns and keeps only those that the book template
            // defines as 'E' section fields. Each template type is translated into a SQL column
            // type: text, key and file types become nvarchar(MAX), numbers become float, dates
            // become datetime and yes/no fields become bit. The temporary table is created with
            // those columns on the caller's connection, and the matched field names are returned
            // comma-joined for the stored procedure.
            var Fields = new List<string>();
            var FieldsInTable = new List<string>();
            // The book is looked up by name to find the template that defines its fields.
            var eBooks = new CLS_Book { ConnectionString = ConnectionString }.GetBook(BookName);
            var Plantilla = new CLS_Template(eBooks.TemplateId, ConnectionString);
            Plantilla.ConnectionString = ConnectionString;
            var Structure = Plantilla;
            if (Structure == null)
            {
                return string.Empty;
            }
            foreach (DataColumn dc in data.Columns)
            {
                if (Structure.Fields.Contains(dc.ColumnName))
                {
                    // Contains only checks the name. GetField with 'E' selects the field for that
                    // section, and a null result skips the column.
                    var biField = Structure.Fields.GetField(dc.ColumnName, 'E');
                    if (biField != null)
                    {
                        FieldsInTable.Add(biField.FieldName);
                        // The type is upper-cased first, so template types match regardless of
                        // their case.
                        switch (biField.FieldType.ToUpper())
                        {
                            case "CLAVE":
                            case "TEXTO":
                            case "ARCHIVO":
                                Fields.Add(string.Format("{0} nvarchar({1})", biField.FieldName, "MAX"));
                                break;
                            case "NUMERO":
                                Fields.Add(string.Format("{0} float", biField.FieldName));
                                break;
                            case "FECHA":
                                Fields.Add(string.Format("{0} datetime", biField.FieldName));
                                break;
                            case "SINO":
                                Fields.Add(string.Format("{0} bit", biField.FieldName));
                                break;
                            default:
                                break;
                        }

                    }
                }
            }
            // Column names are inserted without brackets, so the template's field names must be
            // usable as plain SQL identifiers.
            SqlHelper.ExecuteNonQuery(string.Format("CREATE TABLE [dbo].[{0}] ({1});", TableNameTemp, string.Join(",", Fields)), connection);
            return string.Join(",", FieldsInTable);
        }
        #endregion        
        /// <summary>
        /// Order matters here. The day list is built first, then the company RFC is fetched, and
        /// the two counting passes fill SAT and database counts into the same Diario objects. The
        /// callback gets a splash message before each stage. A range whose start is after its end
        /// is rejected, and equal dates give a one-day list.
        /// </summary>
        public List<Diario> GetListDiariobyFechas(DateTime FechaInicial, DateTime FechaFinal, string builderconnection, CLS_BackgroundCallBack CallBack)
        {
            try
            {

                if (FechaInicial > FechaFinal)
                {
                    throw new Exception("La Fecha Inicial no puede ser mayor a la Fecha Final");
                }
                var List = new List<Diario>();
                var Fecha = FechaInicial;
                // Days counts whole days only, so a time part under a full day is dropped. A start
                // at noon and an end at nine the next morning gives 0 and a single entry.
                int DiffDias = (FechaFinal - FechaInicial).Days;
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Cargando listas...",
                });
                List = CargarListDiario(Fecha, DiffDias, List);
                var objBook = new CLS_CompaniaBAL
                {
                    ConnectionString = builderconnection,
                }.GetCompaniaInfo();
                // Both counting passes need the company RFC, so missing company data stops the
                // process before any count is loaded.
                if (objBook == null)
                {
                    throw new Exception("No se ha configurado los datos de la empresa");
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Realizando conteo de metadatos..",
                });

                List = CargarConteoMetadatos(FechaInicial, FechaFinal, builderconnection, objBook.Rfc, List);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Realizando conteo de comprobantes",
                });
                List = CargarConteodeComprobantes(FechaInicial, FechaFinal, objBook.Rfc, builderconnection, List);
                return List;
            }
            catch (Exception ex)
            {
                throw new Exception("GetListDiariobyFechas: " + ex.Message);
            }
        }

        #region Reportes Consulta Recibido y Emitidos con DataSet
        /// <summary>
        /// Pass-through to the data layer for the per-day emitted counts that
        /// CargarConteodeComprobantes also reads.
        /// </summary>
        public DataTable ConsultarEmitidosBD(DateTime FechaInicial, DateTime FechaFinal, string RFC, string BuilderConneccion)
        {
            return PHPMetadatosDAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, RFC, BuilderConneccion);
        }

        public DataTable ConsultarRecibidosBD(DateTime FechaInicial, DateTime FechaFinal, string RFC, string BuilderConneccion)
        {
            return PHPMetadatosDAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, BuilderConneccion);
        }
        /// <summary>
        /// Builds a two-table DataSet. The first table has one summary row per day with total SAT
        /// and database counts, and the second has a detail row per day with the four separate
        /// counts. The two are linked by Fecha through a relation that creates no constraints. A
        /// day's Status is 1 only when the totals match and both SAT directions were analysed. Each
        /// day is then assigned to a request window from dtSolicitudInfoEstatus, which must be
        /// sorted by FechaInicial and hold at least two rows, because rows 0 and 1 are read before
        /// the loop.
        /// </summary>
        private DataSet generarRecomendacioneswithAcciones(List<Diario> _Datos, DataTable dtSolicitudInfoEstatus, DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                DataTable dtqananleerconacciones = new DataTable();
                dtqananleerconacciones.Columns.Add("Fecha", typeof(DateTime));
                dtqananleerconacciones.Columns.Add("SAT", typeof(int));
                dtqananleerconacciones.Columns.Add("BD", typeof(int));
                dtqananleerconacciones.Columns.Add("Status", typeof(int));
                dtqananleerconacciones.Columns.Add("Mes", typeof(string));
                dtqananleerconacciones.Columns.Add("Msj", typeof(string));
                dtqananleerconacciones.Columns.Add("Accion", typeof(string));
                dtqananleerconacciones.Columns.Add("idsolicitud", typeof(string));
                DataTable dtallvalues = new DataTable();
                dtallvalues.Columns.Add("Fecha", typeof(DateTime));
                dtallvalues.Columns.Add("EmitidoSAT", typeof(int));
                dtallvalues.Columns.Add("RecibidoSAT", typeof(int));
                dtallvalues.Columns.Add("EmitidosBD", typeof(int));
                dtallvalues.Columns.Add("RecibidosBD", typeof(int));
                dtallvalues.Columns.Add("Msj5");
                dtallvalues.Columns.Add("+500", typeof(short));
                var IndexInicialitacion = 0;
                var IndexFinalizacion = 1;
                int Index = 0;
                int CantidadSAT = 0;
                int CantidadBD = 0;
                DateTime _Fecha;
                DateTime _FechaInicial;
                DateTime _FechaFinal;
                _Datos.ForEach(delegate (Diario info)
                {
                    // Totals combine both directions. A day with 3 emitted and 2 received in SAT
                    // and 5 emitted and none received in the database still counts as matching.
                    CantidadSAT = info.CantidadEmitidosSAT + info.CantidadRecibidoSAT;
                    CantidadBD = info.CantidadEmitidosBD + info.CantidadRecibidosBD;

                    DataRow nfila = dtqananleerconacciones.NewRow();
                    nfila["Status"] = 0;
                    nfila["Fecha"] = info.Fecha;
                    nfila["SAT"] = CantidadSAT;
                    nfila["BD"] = CantidadBD;
                    // Only the two-digit month is kept, so days in the same month of different
                    // years share a value.
                    nfila["Mes"] = info.Fecha.ToString("MM");
                    if (CantidadSAT == CantidadBD && info.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                    {
                        nfila["Status"] = 1;
                    }
                    dtqananleerconacciones.Rows.Add(nfila);
                    DataRow row = dtallvalues.NewRow();
                    row["Fecha"] = info.Fecha;
                    row["EmitidoSAT"] = info.CantidadEmitidosSAT;
                    row["RecibidoSAT"] = info.CantidadRecibidoSAT;
                    row["EmitidosBD"] = info.CantidadEmitidosBD;
                    row["RecibidosBD"] = info.CantidadRecibidosBD;
                    dtallvalues.Rows.Add(row);
                });
                _FechaInicial = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[IndexInicialitacion]["FechaInicial"]);
                _FechaFinal = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[IndexFinalizacion]["FechaInicial"]);
                if (dtqananleerconacciones.Rows.Count > 0)
                {
                    // The window runs from the FechaInicial of row IndexInicialitacion up to, but
                    // not including, the FechaInicial of row IndexFinalizacion. A day inside it
                    // takes the window's request id and, unless already matched, an Accion named
                    // from the request's EstatusAuditanet, and then the next day is tried.
                    // Otherwise a window whose request is Procesando is widened by moving only its
                    // end, and any other window is dropped by moving both ends. Days must be in
                    // ascending order, and a day beyond every window runs the indexes past the
                    // table, which ends in an exception.
                    do
                    {
                        _FechaInicial = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[IndexInicialitacion]["FechaInicial"]);
                        _FechaFinal = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[IndexFinalizacion]["FechaInicial"]);
                        _Fecha = Convert.ToDateTime(dtqananleerconacciones.Rows[Index]["Fecha"]);
                        if (_FechaFinal.Date > _Fecha.Date
                            && _Fecha.Date >= _FechaInicial.Date)
                        {
                            if (Convert.ToInt32(dtqananleerconacciones.Rows[Index]["Status"]) != 1)
                            {
                                dtqananleerconacciones.Rows[Index]["Accion"] = Enum.GetName(typeof(SolicitudSAT.Status), Convert.ToInt32(dtSolicitudInfoEstatus.Rows[IndexInicialitacion]["EstatusAuditanet"]));
                            }
                            dtqananleerconacciones.Rows[Index]["idsolicitud"] = dtSolicitudInfoEstatus.Rows[IndexInicialitacion]["idsolicitud"];
                            Index++;
                        }
                        else if (dtSolicitudInfoEstatus.Rows[IndexInicialitacion]["actions"].ToString() == "Procesando")
                        {
                            IndexFinalizacion++;
                        }

                        else
                        {
                            IndexInicialitacion++;
                            IndexFinalizacion++;
                        }
                    } while (Index < dtqananleerconacciones.Rows.Count);
                }

                DataSet ds = new DataSet()
                {
                    Tables = {
                        dtqananleerconacciones,
                        dtallvalues,
                    }
                };
                // The final false means no constraints are created, so duplicate dates do not make
                // adding the relation fail.
                DataRelation drel = new DataRelation("Detalles", dtqananleerconacciones.Columns["Fecha"], dtallvalues.Columns["Fecha"], false);
                ds.Relations.Add(drel);
                return ds;
            }
            catch (Exception ex)
            {
                // The stack trace is appended to the message here, which keeps it visible after
                // the rethrow.
                throw new Exception("generarRecomendacioneswithAcciones: " + ex.Message + " | " + ex.StackTrace);
            }
        }
        #endregion
        /// <summary>
        /// Range query through the data layer against the given connection rather than the one set
        /// in the constructor.
        /// </summary>
        public List<EN_DM.CLS_PHPMetadatos_Info> GetEntityObjectByRankandProject(DateTime InitialDate, DateTime FinalDate, string builderconnection)
        {
            try
            {
                return PHPMetadatosDAL.GetEntityObjectByRankandproject(InitialDate, FinalDate, builderconnection);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Same kind of range query, using the constructor's connection.
        /// </summary>
        public List<EN_DM.CLS_PHPMetadatos_Info> GetEntityObjectByRankFechas(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                return PHPMetadatosDAL.GetEntityObjectByRankFechas(InitialDate, FinalDate);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Returns the data layer's raw table for the date range, using the constructor's
        /// connection.
        /// </summary>
        public DataTable GetMetadatosByFechas(DateTime FechaInicial, DateTime FechaFinal)
        {
            return PHPMetadatosDAL.GetMetadatosByFechas(FechaInicial, FechaFinal);
        }

        /// <summary>
        /// The date and RFC are passed as strings exactly as given, so their format must suit the
        /// data layer's query.
        /// </summary>
        public int ConteoMetadatosEmitidos(string FechaEmision, string RFCEmitido, string Connection)
        {
            try
            {
                return PHPMetadatosDAL.ConteoMetadatosEmitidos(FechaEmision, RFCEmitido, Connection);
            }
            catch (Exception ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + ex.Message);
            }
        }
        /// <summary>
        /// Counterpart for received documents. Its error prefix is the same text as the emitted
        /// count's.
        /// </summary>
        public int ConteoMetadatosRecibidos(string FechaEmision, string RFCEmitido, string Connection)
        {
            try
            {
                return PHPMetadatosDAL.ConteoMetadatosRecibidos(FechaEmision, RFCEmitido, Connection);
            }
            catch (Exception ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + ex.Message);
            }
        }
        /// <summary>
        /// Returns whatever string the data layer gives for the project id, with no error wrapping.
        /// </summary>
        public string getConnectionMinetraCorp(int projectID)
        {
            return PHPMetadatosDAL.getConnectionMinetraCorp(projectID);
        }
        /// <summary>
        /// The bare throw rethrows with the original stack trace intact.
        /// </summary>
        public DataTable GetCanceled(DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                return PHPMetadatosDAL.GetCanceled(FechaInicial, FechaFinal);
            }
            catch (Exception)
            {
                throw;
            }
        }

        #region Funciones Internas
        /// <summary>
        /// Función Interna utilizada para inicilizar la lista de días preparandola para recibir el estado de Descarga 
        /// </summary>
        /// <param name="Fecha">Fecha Inicial</param>
        /// <param name="DiffDias">Indica la diferencia de días</param>
        /// <param name="ListDiario">Lista donde se guardara la información</param>
        private List<Diario> CargarListDiario(DateTime Fecha, int DiffDias, List<Diario> ListDiario)
        {
            // Appends DiffDias + 1 consecutive days, starting at Fecha, to the given list and
            // returns that same list. A DiffDias of 2 adds three entries, and a negative value
            // adds none. Each Diario keeps Fecha's time of day.
            try
            {
                for (int i = 0; i <= DiffDias; i++)
                {
                    ListDiario.Add(new Diario(Fecha));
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
        /// Produces the same day sequence as the overload above, but in a new list.
        /// </summary>
        private List<Diario> CargarListDiario(DateTime Fecha, int DiffDias)
        {
            try
            {
                var Result = new List<Diario>();
                for (int i = 0; i <= DiffDias; i++)
                {
                    Result.Add(new Diario(Fecha));
                    Fecha = Fecha.AddDays(1);
                }
                return Result;
            }
            catch (Exception ex)
            {
                throw new Exception("CargarListDiario: " + ex.Message);
            }
        }
        /// <summary>
        /// Daily summary records for a range, read from the constructor's connection.
        /// </summary>
        private List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            return PHPMetadatosDAL.GetEntityObjectByRank(InitialDate, FinalDate);
        }
        /// <summary>
        /// Fills the SAT counts from the daily summary records read through CLS_SatCfdiDiario_BAL
        /// on the given connection. Days are matched by short date text, so times are ignored and
        /// only the first record per day and direction is used. AnalisisExecutado ends as Ninguno
        /// when neither direction has a record, Emitidos or Recibidos when only one does, and Ambos
        /// when both do. Counts for directions without a record keep their previous values.
        /// </summary>
        private List<Diario> CargarConteoMetadatos(DateTime FechaInicial, DateTime FechaFinal, string ConnectionString, string RFC, List<Diario> ListDiario)
        {
            try
            {
                var resmetadatos = GetEntityObjectByRankandProject(FechaInicial, FechaFinal, ConnectionString);
                var BaseDatosBI = new CLS_SatCfdiDiario_BAL();
                BaseDatosBI.ConnectionString = ConnectionString;
                var resBD = new List<CLS_SatCfdiDiarioInfo>();


                resBD = BaseDatosBI.GetEntityObjectByRank(FechaInicial, FechaFinal);
                /////////loop true list of info and save in ldiario. (cargar condiciones en resultados de metadaos satcfdidiario)
                foreach (Diario idiario in ListDiario)
                {
                    // Reset first so a reused list does not keep an earlier analysis state.
                    idiario.AnalisisExecutado = Diario.TiposComprobante.Ninguno;
                    var dEmitidosSAT = resBD.Find(x => x.Fecha.ToShortDateString() == idiario.Fecha.ToShortDateString() && x.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos);
                    var dRecibidosSAT = resBD.Find(x => x.Fecha.ToShortDateString() == idiario.Fecha.ToShortDateString() && x.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Recibidos);
                    if (dEmitidosSAT != null)
                    {
                        if (dEmitidosSAT.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                        {
                            idiario.CantidadEmitidosSAT = dEmitidosSAT.Cantidad;
                            idiario.AnalisisExecutado = Diario.TiposComprobante.Emitidos;
                        }
                    }
                    if (dRecibidosSAT != null)
                    {
                        if (dRecibidosSAT.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
                        {
                            idiario.CantidadRecibidoSAT = dRecibidosSAT.Cantidad;
                            idiario.AnalisisExecutado = Diario.TiposComprobante.Recibidos;
                        }
                    }
                    // Checked last so that Ambos overrides the single-direction value set above.
                    if (dEmitidosSAT != null && dRecibidosSAT != null)
                    {
                        if (dEmitidosSAT.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos && dRecibidosSAT.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
                        {
                            idiario.AnalisisExecutado = Diario.TiposComprobante.Ambos;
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
        /// Fills database counts from the emitted and received queries. Each day is looked up with
        /// a DataTable filter on Fecha, built from the DateTime formatted with the current culture.
        /// The second column of the first match is taken as the count, and a blank value or no
        /// match gives 0.
        /// </summary>
        private List<Diario> CargarConteodeComprobantes(DateTime FechaInicial, DateTime FechaFinal, string RFC, string ConnectionString, List<Diario> ListDiario)
        {
            try
            {
                DataTable _emitidos = PHPMetadatosDAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);
                DataTable _recibidos = PHPMetadatosDAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);
                foreach (Diario item in ListDiario)
                {
                    DataRow[] searchrows;
                    searchrows = _emitidos.Select(string.Format("Fecha='{0}'", item.Fecha));
                    if (searchrows.Length > 0)
                    {
                        // ItemArray[1] requires the count to be the second column of the query
                        // result.
                        item.CantidadEmitidosBD = string.IsNullOrWhiteSpace(searchrows[0].ItemArray[1].ToString()) ? 0 : Convert.ToInt32(searchrows[0].ItemArray[1]);
                    }
                    else
                    {
                        item.CantidadEmitidosBD = 0;
                    }

                    searchrows = _recibidos.Select(string.Format("Fecha='{0}'", item.Fecha));
                    if (searchrows.Length > 0)
                    {
                        item.CantidadRecibidosBD = string.IsNullOrWhiteSpace(searchrows[0].ItemArray[1].ToString()) ? 0 : Convert.ToInt32(searchrows[0].ItemArray[1]);
                    }
                    else
                    {
                        item.CantidadRecibidosBD = 0;
                    }
                }
                return ListDiario;
            }
            catch (Exception ex)
            {
                throw new Exception("CargarConteoComprobantes: " + ex.Message);
            }
        }
        /// <summary>
        /// Describes the book to the core module: its name, its header table name, and a template
        /// built from GetTemplateFieldCollection and stamped with TemplateVersion. AssemblyName is
        /// passed through unchanged.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                var BookInfo = new CLS_BookInfo
                {
                    Description = BookName,
                    IsForModule = true,
                    Name = BookName,                    
                    HeaderTableName = "gPHPMetadatosSATENC"                    
                };
                var Templateinfo = new CLS_Template(BookName)
                {
                    Description = BookName,
                    Fields = GetTemplateFieldCollection(),
                    Version = TemplateVersion,
                };
                return new CLS_BookStructure(AssemblyName, BookInfo, BookName, Templateinfo);
            }
            catch (Exception ex)
            {

                throw new Exception(string.Format("GetBookStructure:  {0}", ex.Message));
            }
        }
        /// <summary>
        /// Each definition line holds fourteen comma-separated values: X and Y coordinates, field
        /// name, description, type, length, mandatory flag, base field, hidden, multi-line,
        /// read-only, e-mail flag, default value and section letter. The yes/no flags are true only
        /// for the exact text "Si". Tab indexes grow by 5 per field, so the twelve fields get 5
        /// through 60 in list order.
        /// </summary>
        public CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            var collection = new CLS_Template_Field_Collection();
            var list = new List<string>();
            list.Add("14,15,UUID,UUID,Texto,50,No,0,No,No,No,No, ,E");
            list.Add("14,38,RFCEmisor,RFCEmisor,Texto,50,No,0,No,No,No,No, ,E");
            list.Add("268,40,NombreEmisor,NombreEmisor,Texto,500,No,0,No,No,No,No, ,E");
            list.Add("14,62,RfcReceptor,RfcReceptor,Texto,50,No,0,No,No,No,No, ,E");
            list.Add("269,62,NombreReceptor,NombreReceptor,Texto,500,No,0,No,No,No,No, ,E");
            list.Add("12,94,RfcPac,RfcPac,Texto,50,No,0,No,No,No,No, ,E");
            list.Add("4,155,FechaCertificacionSat,FechaCertificacionSat,Fecha,50,No,0,No,No,No,No, ,E");
            list.Add("10,130,FechaEmision,FechaEmision,Fecha,50,No,0,No,No,No,No, ,E");
            list.Add("11,208,Monto,Monto,Numero,50,No,0,No,No,No,No, ,E");
            list.Add("11,233,EfectoComprobante,EfectoComprobante,Texto,50,No,0,No,No,No,No, ,E");
            list.Add("13,259,Estatus,Estatus,Texto,50,No,0,No,No,No,No, ,E");
            list.Add("12,285,FechaCancelacion,FechaCancelacion,Fecha,50,No,0,No,No,No,No, ,E");
            int tabcount = 0, tab = 5;
            foreach (var line in list)
            {
                CLS_Template_Fields field = new CLS_Template_Fields();
                string[] Param = line.Split(',');
                tabcount += tab;
                field.Coord_X = Convert.ToInt32(Param[0]);
                field.Coord_Y = Convert.ToInt32(Param[1]);
                field.TabIndex = tabcount;
                field.FieldName = Param[2];
                field.Description = Param[3];
                // Type names are matched case-sensitively, and an unknown name leaves FieldType at
                // its default. Numeric fields also get an empty Letter.
                switch (Param[4])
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
                // Width is the length clamped to the range 112 to 500: 50 becomes 112, 500 stays
                // 500, and anything larger is capped at 500.
                field.Width = Convert.ToInt32(Param[5]) > 112 ? (Convert.ToInt32(Param[5]) > 500 ? 500 : Convert.ToInt32(Param[5])) : 112;
                // A length or base field of "0" leaves the property at its default instead of
                // setting it to zero.
                if (Param[5] != "0") field.Length = Convert.ToInt32(Param[5]);
                field.isMandatory = Param[6] == "Si";
                if (Param[7] != "0") field.BaseField = Convert.ToInt32(Param[7]);
                field.Hide = Param[8] == "Si";
                field.MultiLine = Param[9] == "Si";
                field.Read_Only = Param[10] == "Si";
                field.IsEmail = Param[11] == "Si";
                // The definitions carry a single space in this position, so each field's default
                // value is that space.
                field.DefaultValue = Param[12];
                // Only E and D set a section and turn on ActualizaChecka. Any other letter leaves
                // both at their defaults.
                if (Param[13] == "E")
                {
                    field.SectionType = 'E';
                    field.ActualizaChecka = true;
                }
                else if (Param[13] == "D")
                {
                    field.SectionType = 'D';
                    field.ActualizaChecka = true;
                }
                collection.Add(field);
            }
            return collection;
        }
        /// <summary>
        /// One day's tally: SAT and database counts for emitted and received documents, and which
        /// directions the SAT analysis found. All counts start at zero and all states at Ninguno.
        /// </summary>
        public class Diario
        {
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
            /// Ambos is used when both Emitidos and Recibidos apply on the same day.
            /// </summary>
            public enum TiposComprobante
            {
                Ninguno,
                Emitidos,
                Recibidos,
                Ambos
            };
        }
        #endregion

    }



}
