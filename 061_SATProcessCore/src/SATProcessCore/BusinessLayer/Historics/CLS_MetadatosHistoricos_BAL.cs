/*
 * Provides the business layer for historic SAT metadata records: single-record reads, saves and
 * deletes, a bulk import from a DataTable, and day-by-day comparisons of metadata counts against
 * invoice counts in the database. Almost every data call goes through one
 * CLS_MetadatosHistoricos_DAL instance, which also holds the connection string. The import takes a
 * per-project lock file and opens one connection. On that connection it creates a temporary table
 * with columns taken from the "MetadatosHistoricos" book template, bulk copies the rows into it,
 * and runs a stored procedure. The comparison builds one Diario per calendar day, fills SAT counts
 * and then database counts according to FindBy, and returns a DataSet of two tables related by
 * date. GetBookStructure and GetTemplateFieldCollection describe the same twelve fields that
 * InsertTable maps.
 */
using Microsoft.Win32.TaskScheduler;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.DataLayer.Historics;
using SATProcessCore.EntityObjects.Historics;
using SATProcessCore.EntityObjects.SATWSProcess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Threading;
using Enums = SATProcessCore.EntityObjects.Enums;
using FindBy = SATProcessCore.EntityObjects.Enums.Search.FindBy;

namespace SATProcessCore.BusinessLayer.Historics
{
    /// <summary>
    /// The only state is the DAL instance and the template version, so an instance can be reused
    /// across calls as long as its connection string stays valid.
    /// </summary>
    public class CLS_MetadatosHistoricos_BAL
    {
        /// <summary>
        /// The same name serves as the book looked up in CreateBookTemp, part of the temporary
        /// table name, an argument to the stored procedure, and the header table name in
        /// GetBookStructure; the detail table becomes "MetadatosHistoricosDET".
        /// </summary>
        public const string BookName = "MetadatosHistoricos";
        /// <summary>
        /// The DAL owns the connection string; every passthrough method below uses it unless the
        /// caller hands in its own connection string.
        /// </summary>
        readonly CLS_MetadatosHistoricos_DAL MetadatosSATDAL;
        /// <summary>
        /// Reads and writes go straight to the DAL, so setting this changes the connection for
        /// later DAL calls, for the SqlConnection opened by ImportHistoricMetadata and for the book
        /// and template loaded in CreateBookTemp.
        /// </summary>
        public string ConnectionString
        {
            get => MetadatosSATDAL.ConnectionString;
            set => MetadatosSATDAL.ConnectionString = value;
        }
        /// <summary>
        /// Stamped onto the template that GetBookStructure builds.
        /// </summary>
        string TemplateVersion = "1.0.0.0";

        /// <summary>
        /// With a null, empty or whitespace argument, the DAL is built with an empty string and
        /// whatever connection string it then reports is written back through the property;
        /// otherwise the argument is passed through unchanged.
        /// </summary>
        public CLS_MetadatosHistoricos_BAL(string ConnectionString = "")
        {
            if (String.IsNullOrWhiteSpace(ConnectionString))
            {
                MetadatosSATDAL = new CLS_MetadatosHistoricos_DAL(string.Empty);
                this.ConnectionString = MetadatosSATDAL.ConnectionString;
            }
            else
                MetadatosSATDAL = new CLS_MetadatosHistoricos_DAL(ConnectionString);
        }

        #region Métodos público

        /// <summary>
        /// Returns null both when the DAL finds nothing and when it returns a record whose ID is
        /// zero or negative, so callers only need a null check. The catch rethrows a plain
        /// Exception carrying only the message, which drops the original type and stack trace.
        /// </summary>
        public CLS_MetadatosHistoricos_Info GetEntityObject(int ID)
        {
            try
            {
                CLS_MetadatosHistoricos_Info metadato = MetadatosSATDAL.GetEntityObject(ID);
                if (metadato != null && metadato.ID > 0)                
                    return metadato;
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Same null rule as the lookup by ID: a record counts as found only when its ID is greater
        /// than zero.
        /// </summary>
        public CLS_MetadatosHistoricos_Info GetEntityObjectByUUID(string UUID)
        {
            try
            {
                CLS_MetadatosHistoricos_Info metadato = MetadatosSATDAL.GetEntityObjectByUUID(UUID);                
                if (metadato != null && metadato.ID > 0)
                    return metadato;
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Maps one DataRow through the DAL without the ID check the lookups apply; failures are
        /// rethrown with the "BuildMetadatoSatInfo: " prefix.
        /// </summary>
        public CLS_MetadatosHistoricos_Info GetEntityObject(DataRow row)
        {
            try
            {
                return MetadatosSATDAL.GetEntityObject(row);                
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("BuildMetadatoSatInfo: {0}", ex.Message));
            }
        }

        /// <summary>
        /// An ID of exactly 0 means a new record and goes to Insert; any other ID, negative ones
        /// included, goes to Update. A null record returns 0 without touching the database, and the
        /// int result is whatever the DAL returns.
        /// </summary>
        public int Save(CLS_MetadatosHistoricos_Info MetadatosSATInfo)
        {
            try
            {
                if (MetadatosSATInfo != null)
                {
                    if (MetadatosSATInfo.ID == 0)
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
        /// Not wrapped, so DAL exceptions reach the caller with their original type.
        /// </summary>
        public int Delete(int ID)
        {
            return MetadatosSATDAL.Delete(ID);
        }

        /// <summary>
        /// Imports a table of historic metadata: lock per project, build a temporary table from the
        /// book template, bulk copy the rows, then let the stored procedure move them into the
        /// book. Any error ends with the lock this import created removed and an exception
        /// prefixed "ImportMetadata: ".
        /// </summary>
        public void ImportHistoricMetadata(DataTable data, int ProjectId = 0)
        {
            // The lock folder lives under the application's base directory and is created when
            // missing, so the CreateNew call below has a folder to write into.
            string LockFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SATProcessTMP", "DescargaMetadatosHistoricos");
            if (!Directory.Exists(LockFolder))
            {
                Directory.CreateDirectory(LockFolder);
            }
            // One lock file per ProjectId, so imports for different projects never wait on each
            // other; calls that keep the default of 0 all share "0.lock".
            string LockFile = Path.Combine(LockFolder, $"{ProjectId}.lock");
            // Set only after this call has created the lock, so the catch never deletes a lock
            // held by another import, for example after this one gave up waiting.
            bool LockOwned = false;
            SqlConnection Connection = null;
            try
            {
                // Checks for the lock up to 13 times, sleeping 10, 20 and 30 seconds on the first
                // three passes and 60 seconds after that: 10 + 20 + 30 + 10 × 60 = 660 seconds.
                // The loop ends early as soon as the file is gone.
                int LockCounter = 0;
                while (LockCounter < 13 && File.Exists(LockFile))
                {
                    LockCounter++;
                    int Seconds;
                    switch (LockCounter)
                    {
                        case 1:
                            Seconds = 10;
                            break;
                        case 2:
                            Seconds = 20;
                            break;
                        case 3:
                            Seconds = 30;
                            break;
                        default:
                            Seconds = 60;
                            break;
                    }
                    Global.Funciones.Log(string.Format("Importación de metadatos en espera {0} segundos...", Seconds), $"DescargaMetadatosHistoricos_{ProjectId}");
                    System.Threading.Thread.Sleep(Seconds * 1000);
                }
                // Both conditions are needed: if the other import removes its lock during the last
                // sleep, the counter is 13 but the file is gone, and this import goes ahead. The
                // exception passes through the catch with LockOwned still false.
                if(LockCounter >= 13 && File.Exists(LockFile))
                {
                    throw new Exception("Hay una importación de metadatos en proceso.");                    
                }
                // FileMode.CreateNew throws an IOException when the file already exists, so a lock
                // created by someone else between the check and this line ends the import through
                // the catch without being deleted.
                new FileStream(LockFile, FileMode.CreateNew).Dispose();
                LockOwned = true;

                // Temporary table creation, bulk copy and the stored procedure all use this one
                // open connection. A # table is a local temporary table that is visible only to
                // the session that created it and is dropped when that session ends.
                Connection = new SqlConnection(ConnectionString);
                Connection.Open();

                // For ProjectId 7 this gives "#TEMP_MetadatosHistoricos_7".
                var TableTempName = $"#TEMP_{BookName}_{ProjectId}";
                // An empty result means no column of the incoming table matched a field in section
                // 'E' of the book's template.
                string FieldsInTable = CreateBookTemp(BookName, TableTempName, ref Connection, data);
                if (string.IsNullOrWhiteSpace(FieldsInTable))
                {
                    throw new Exception("FIELDS NO ENCONTRADOS");
                }
                // InsertTable reports bulk copy failures as returned text rather than exceptions,
                // so a non-empty result is turned into an exception here to reach the common
                // cleanup.
                String ErrorMesstageInserTable = InsertTable(data, TableTempName, ref Connection);
                if (!String.IsNullOrWhiteSpace(ErrorMesstageInserTable))
                {
                    throw new Exception(ErrorMesstageInserTable);
                }
                // Single quotes are doubled because the initials are placed inside a SQL string
                // literal, so O'Neil becomes O''Neil. A null value comes through ?. as null, and
                // interpolation then writes an empty literal.
                string Iniciales = GLOBAL.gUsuario.Iniciales?.Replace("'", "''");
                // The stored procedure runs in the same session, so it can read the temporary
                // table filled by InsertTable.
                var DT = SqlHelper.ExecuteDatatable($"EXEC [dbo].[SP_BulkInsertHistoricMetadata] '{Iniciales}', '{BookName}'", Connection, 900);
                // An ERRORMESSAGE in the first result row is only logged; the import still
                // finishes as a success and its lock is removed.
                if (DT != null && DT.Rows.Count > 0 && !string.IsNullOrEmpty(DT.Rows[0]["ERRORMESSAGE"].ToString()))
                {
                    Global.Funciones.Log($"SP_BulkInsertToTables: {DT.Rows[0]["ERRORMESSAGE"]}", $"DescargaMetadatosHistoricos_{ProjectId}");
                }

                // The connection is closed here on success; on an exception the catch block
                // disposes it.
                Connection.Close();
                if(Connection != null)
                    Connection.Dispose();
                // Removes the lock on the success path so the next import for this project starts
                // at once.
                if (File.Exists(LockFile))
                    File.Delete(LockFile);
                
            }
            catch(Exception ex)
            {
                // The lock file this import created is removed on every failure too, so a failed
                // import does not leave the next one waiting the full eleven minutes.
                Connection?.Dispose();
                if (LockOwned && File.Exists(LockFile))
                    File.Delete(LockFile);
                // Logs to the project's log and rethrows a plain Exception, so callers get the
                // message with the "ImportMetadata: " prefix but not the original exception type.
                Global.Funciones.Log($"ERROR: {ex.Message}", $"DescargaMetadatosHistoricos_{ProjectId}");
                throw new Exception($"ImportMetadata: {ex.Message}");
            }
        }

        /// <summary>
        /// Returns an empty string on success and the error text when the bulk copy fails. A null
        /// table or empty destination name also returns an empty string without copying anything.
        /// </summary>
        public string InsertTable(DataTable dt, string DestinationTable, ref SqlConnection connection)
        {
            if (dt == null)
                return String.Empty;
            if (String.IsNullOrEmpty(DestinationTable))
                return String.Empty;
            // Rewrites FechaCancelacion in the caller's DataTable before copying, so the column
            // must exist in every row's table. Blank values become DBNull. Parsable values are
            // reformatted as "yyyy-MM-dd HH:mm:ss", and a parsed year before 1900 becomes DBNull,
            // so 01/01/0001 is stored as null.
            foreach (DataRow row in dt.Rows)
            {
                var val = row["FechaCancelacion"].ToString();
                if (!String.IsNullOrWhiteSpace(val))
                {
                    try
                    {
                        // Convert.ToDateTime parses with the current culture. A value it cannot
                        // read throws a FormatException that is rethrown as is, so it leaves
                        // InsertTable as an exception rather than as returned text and ends the
                        // import through its catch.
                        DateTime fecha = Convert.ToDateTime(val);
                        row["FechaCancelacion"] = fecha.ToString("yyyy-MM-dd HH:mm:ss");
                        if (fecha.Year < 1900)
                        {
                            row["FechaCancelacion"] = DBNull.Value;
                        }
                    }
                    catch (Exception)
                    {
                        throw;
                    }
                }
                else
                {
                    row["FechaCancelacion"] = DBNull.Value;
                }
            }
            // The bulk copy runs on the caller's already open connection and maps twelve columns
            // by name. Every mapped source column must exist in dt, and every destination column
            // must have been created by CreateBookTemp; a missing one makes WriteToServer fail,
            // and that message is returned.
            using (SqlBulkCopy bulkCopy = new SqlBulkCopy(connection))
            {
                try
                {
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("UUID", "UUID"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RFCEmisor", "RFCEmisor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreEmisor", "NombreEmisor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RFCReceptor", "RFCReceptor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreReceptor", "NombreReceptor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RFCPAC", "RFCPAC"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaEmision", "FechaEmision"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCertificacionSAT", "FechaCertificacionSAT"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Monto", "Monto"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("EfectoComprobante", "EfectoComprobante"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Estatus", "Estatus"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCancelacion", "FechaCancelacion"));
                    // SqlBulkCopy measures this timeout in seconds, so 28000 allows about 7.8
                    // hours for the copy.
                    bulkCopy.BulkCopyTimeout = 28000;
                    bulkCopy.DestinationTableName = DestinationTable;
                    bulkCopy.WriteToServer(dt);
                }

                catch (Exception ex)
                {
                    return ex.Message;
                }
            }
            return string.Empty;
        }

        /// <summary>
        /// Looks up the book by name and loads its template. For each column of data that is a
        /// section 'E' template field, it chooses a SQL type from the field type, creates the
        /// temporary table with those columns in data's column order, indexes it by UUID, and
        /// returns the matched field names joined by commas. The BookName parameter hides the class
        /// constant of the same name.
        /// </summary>
        public string CreateBookTemp(string BookName, string TableNameTemp, ref SqlConnection connection, DataTable data)
        {
            List<string> SQLFields = new List<string>();
            List<string> FieldsInTable = new List<string>();
            CLS_Book BookBAL = new CLS_Book()
            {
                ConnectionString = this.ConnectionString
            };
            CLS_Template TemplateBAL = new CLS_Template(BookBAL.GetBook(BookName).TemplateId, ConnectionString)
            {
                ConnectionString = this.ConnectionString
            };
            var Template = TemplateBAL;
            if (Template == null)
                return String.Empty;

            foreach (DataColumn column in data.Columns)
            {
                if (Template.Fields.Contains(column.ColumnName))
                {
                    // A column whose field is not found in section 'E' is skipped completely: it
                    // gets no SQL column and does not count toward the returned list.
                    var read = Template.Fields.GetField(column.ColumnName, 'E');
                    if (read == null)
                        continue;
                    // The name is recorded before the type switch, so a field with an unknown type
                    // still appears in the returned list even though the default case creates no
                    // column for it.
                    FieldsInTable.Add(read.FieldName);
                    switch (read.FieldType.ToUpper())
                    {
                        case "CLAVE":
                        case "TEXTO":
                        case "ARCHIVO":
                            // UUID is the primary key of the temporary table, so duplicate UUIDs
                            // in the incoming rows make the bulk copy fail, and InsertTable
                            // returns that error.
                            if (read.FieldName == "UUID")
                            {
                                SQLFields.Add($"{read.FieldName} nvarchar(36) PRIMARY KEY");
                            }
                            else
                                SQLFields.Add($"{read.FieldName} nvarchar(256)");
                            // Inside the switch, continue moves on to the next column of the outer
                            // foreach.
                            continue;
                        case "NUMERO":
                            SQLFields.Add($"{read.FieldName} float");
                            continue;
                        case "FECHA":
                            SQLFields.Add($"{read.FieldName} datetime");
                            continue;
                        case "SINO":
                            SQLFields.Add($"{read.FieldName} bit");
                            continue;
                        default:
                            continue;
                    }
                }
            }

            // If no column matched, the column list is empty and the CREATE TABLE statement has
            // nothing to define.
            SqlHelper.ExecuteNonQuery($"CREATE TABLE [dbo].[{TableNameTemp}] ({string.Join(",", SQLFields)});", connection, null, 0);
            // The index name is the temporary name without "#", for example
            // idx_TEMP_MetadatosHistoricos_7_UUID. Creating it requires that the incoming data had
            // a UUID column that became part of the table.
            SqlHelper.ExecuteNonQuery($"CREATE INDEX idx_{TableNameTemp.Replace("#", String.Empty)}_UUID ON {TableNameTemp} ([UUID])", connection, null, 0);
            return string.Join(",", FieldsInTable);
        }

        /// <summary>
        /// Produces the comparison DataSet for a date range. An end date after today is replaced by
        /// the last second of today, so asking for next month ends at today 23:59:59. CallBack must
        /// not be null, because its FireEvent is called here and in GetListDiariobyFechas.
        /// </summary>
        public DataSet GetMetadatosSAT(DateTime FechaInicial, DateTime FechaFinal, string Connection, CLS_BackgroundCallBack CallBack, FindBy searchBy)
        {
            try
            {
                List<Diario> ListDiario;

                if (FechaFinal > DateTime.Today)
                    FechaFinal = DateTime.Today.AddDays(1).AddSeconds(-1);
                CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL(Connection);

                ListDiario = GetListDiariobyFechas(FechaInicial, FechaFinal, Connection, CallBack, searchBy);

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Comparando conteo de metadatos y comprobantes"
                });
                // The list must already hold both SAT and database counts, because the DataSet
                // only copies them.
                return generarRecomendacioneswithAcciones(ListDiario, searchBy);
            }
            catch (Exception ex)
            {
                throw new Exception($"GetMetadatosSAT: {ex.Message}");
            }

        }

        /// <summary>
        /// Builds the per-day list in a fixed order: the day entries, then the company check, then
        /// metadata counts, then database counts, each step filling the same Diario objects. For a
        /// start of 1 March 00:00 and an end of 3 March 23:59:59, the TimeSpan has 2 whole days,
        /// which gives three entries: 1, 2 and 3 March.
        /// </summary>
        public List<Diario> GetListDiariobyFechas(DateTime FechaInicial, DateTime FechaFinal, string builderconnection, CLS_BackgroundCallBack CallBack, FindBy searchBy)
        {
            try
            {
                if (FechaInicial > FechaFinal)
                    throw new Exception("La Fecha Inicial no puede ser mayor a la Fecha Final");
                List<Diario> ListDiario = new List<Diario>();
                DateTime fecha = FechaInicial;
                int diffDias = (FechaFinal - FechaInicial).Days;

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Cargando listas..."
                });

                // The overload used here appends to the list it is given, which is the empty list
                // created just above.
                ListDiario = CargarListDiario(fecha, diffDias, ListDiario);

                CLS_CompaniaBAL bAL = new CLS_CompaniaBAL()
                {
                    ConnectionString = builderconnection
                };
                var company = bAL.GetCompaniaInfo();
                // Both counting steps below need the company RFC, so without company data nothing
                // is counted.
                if (company == null)
                    throw new Exception("No se ha configurado los datos de la empresa");

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Realizando conteo de metadatos.."
                });
                // This call takes the connection string before the RFC, and
                // CargarConteodeComprobantes below takes them the other way around; keep the order
                // when editing either call.
                ListDiario = CargarConteoMetadatos(FechaInicial, FechaFinal, builderconnection, company.Rfc, ListDiario, searchBy);

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Realizando conteo de comprobantes"
                });

                ListDiario = CargarConteodeComprobantes(FechaInicial, FechaFinal, company.Rfc, builderconnection, ListDiario, searchBy);
                return ListDiario;
            }
            catch (Exception Ex)
            {
                throw new Exception($"GetListDiariobyFechas: {Ex.Message}");
            }
        }

        public DataTable ConsultarEmitidosBD(DateTime FechaInicial, DateTime FechaFinal, string RFC, string BuilderConneccion)
        {
            return MetadatosSATDAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, RFC, BuilderConneccion);
        }

        public DataTable ConsultarRecibidosBD(DateTime FechaInicial, DateTime FechaFinal, string RFC, string BuilderConneccion)
        {
            return MetadatosSATDAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, BuilderConneccion);
        }
        #endregion
        #region Métodos privado

        /// <summary>
        /// Builds two tables with one row per day. Encabezado holds the SAT total (emitted plus
        /// received), the database total, Status 1 when the two totals are equal and 0 otherwise,
        /// and the two-digit month. Detalle holds the four separate counts. For SAT 5 + 3 = 8 and
        /// BD 6 + 2 = 8, Status is 1. Counts that the FindBy choice left out keep the constructor's
        /// 0, so they add nothing to either total.
        /// </summary>
        private DataSet generarRecomendacioneswithAcciones(List<Diario> _Datos, FindBy searchBy)
        {
            try
            {
                DataTable dtEncabezado = new DataTable("Encabezado");
                dtEncabezado.Columns.Add("Fecha", typeof(DateTime));
                dtEncabezado.Columns.Add("SAT", typeof(int));
                dtEncabezado.Columns.Add("BD", typeof(int));
                dtEncabezado.Columns.Add("Status", typeof(int));
                dtEncabezado.Columns.Add("Mes", typeof(string));

                DataTable dtDetalle = new DataTable("Detalle");
                dtDetalle.Columns.Add("Fecha", typeof(DateTime));
                dtDetalle.Columns.Add("EmitidoSAT", typeof(int));
                dtDetalle.Columns.Add("RecibidoSAT", typeof(int));
                dtDetalle.Columns.Add("EmitidosBD", typeof(int));
                dtDetalle.Columns.Add("RecibidosBD", typeof(int));

                foreach (Diario dia in _Datos)
                {
                    int total = dia.CantidadEmitidosSAT + dia.CantidadRecibidoSAT;
                    int totalbase = dia.CantidadEmitidosBD + dia.CantidadRecibidosBD;

                    DataRow _r1 = dtEncabezado.NewRow();
                    _r1["Fecha"] = dia.Fecha;
                    _r1["SAT"] = total;
                    _r1["BD"] = totalbase;
                    _r1["Status"] = total == totalbase ? 1 : 0;
                    _r1["Mes"] = dia.Fecha.ToString("MM");
                    dtEncabezado.Rows.Add(_r1);


                    DataRow _r2 = dtDetalle.NewRow();
                    _r2["Fecha"] = dia.Fecha;
                    _r2["EmitidoSAT"] = dia.CantidadEmitidosSAT;
                    _r2["RecibidoSAT"] = dia.CantidadRecibidoSAT;
                    _r2["EmitidosBD"] = dia.CantidadEmitidosBD;
                    _r2["RecibidosBD"] = dia.CantidadRecibidosBD;
                    dtDetalle.Rows.Add(_r2);
                }

                DataSet _ds = new DataSet() { Tables = { dtEncabezado, dtDetalle } };
                // The relation links the tables through Fecha and passes false, so no unique or
                // foreign-key constraint is created and repeated dates do not throw.
                DataRelation relation = new DataRelation("Detalles", dtEncabezado.Columns["Fecha"], dtDetalle.Columns["Fecha"], false);
                _ds.Relations.Add(relation);

                return _ds;
            }
            catch (Exception ex)
            {
                // Unlike the other wrappers, this message also carries the stack trace.
                throw new Exception($"generarRecomendacioneswithAcciones: {ex.Message} | {ex.StackTrace}");
            }
        }

        /// <summary>
        /// Uses the connection string passed in rather than the instance one; failures are reported
        /// with the "GetEntityObjectByRank: " prefix.
        /// </summary>
        public List<CLS_MetadatosHistoricos_Info> GetEntityObjectByRankandProject(DateTime InitialDate, DateTime FinalDate, string builderconnection)
        {
            try
            {
                return MetadatosSATDAL.GetEntityObjectByRankandproject(InitialDate, FinalDate, builderconnection);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }

        private List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            return MetadatosSATDAL.GetEntityObjectByRank(InitialDate, FinalDate);
        }

        public List<CLS_MetadatosHistoricos_Info> GetEntityObjectByRankFechas(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                return MetadatosSATDAL.GetEntityObjectByRankFechas(InitialDate, FinalDate);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }

        public DataTable GetEmitedMetadataByDates(DateTime FechaInicial, DateTime FechaFinal, string RFC)
        {
            return MetadatosSATDAL.GetEmitedMetadataByDates(FechaInicial, FechaFinal, RFC);
        }

        public DataTable GetReceivedMetadataByDate(DateTime FechaInicial, DateTime FechaFinal, string RFC)
        {
            return MetadatosSATDAL.GetReceivedMetadataByDates(FechaInicial, FechaFinal, RFC);
        }

        /// <summary>
        /// Appends DiffDias + 1 entries to the given list, starting at Fecha and adding one day at
        /// a time, so the start's time of day carries over to every entry. DiffDias 0 gives one
        /// entry, and a negative value gives none.
        /// </summary>
        private List<Diario> CargarListDiario(DateTime Fecha, int DiffDias, List<Diario> ListDiario)
        {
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
                throw new Exception($"CargarListDiario: {ex.Message}");
            }
        }

        /// <summary>
        /// Same day sequence as the overload above, but it builds and returns its own list.
        /// </summary>
        private List<Diario> CargarListDiario(DateTime Fecha, int DiffDias)
        {
            try
            {
                List<Diario> ListDiario = new List<Diario>();
                for (int i = 0; i <= DiffDias; i++)
                {
                    ListDiario.Add(new Diario(Fecha));
                    Fecha = Fecha.AddDays(1);
                }
                return ListDiario;
            }
            catch (Exception ex)
            {
                throw new Exception($"CargarListDiario: {ex.Message}");
            }
        }

        /// <summary>
        /// Loads the daily metadata counts for the whole range in one call and then matches them to
        /// each day in memory. Each match compares only the short date text in the current culture,
        /// so time of day is ignored, and it also checks the emitted or received type. Find takes
        /// the first match, and a day with none gets 0. Each FindBy choice also records which
        /// analysis ran in AnalisisExecutado; any other value leaves the Diario as it was built.
        /// </summary>
        private List<Diario> CargarConteoMetadatos(DateTime FechaInicial, DateTime FechaFinal, string ConnectionString, string RFC, List<Diario> ListDiario, FindBy searchBy)
        {
            try
            {
                CLS_SatCfdiDiario_BAL ConteoMetadatosBAL = new CLS_SatCfdiDiario_BAL(ConnectionString);
                List<CLS_SatCfdiDiarioInfo> ListConteoMetadatos = new List<CLS_SatCfdiDiarioInfo>();
                ListConteoMetadatos = ConteoMetadatosBAL.GetEntityObjectByRank(FechaInicial, FechaFinal);
                


                foreach (Diario _diario in ListDiario)
                {
                    switch (searchBy)
                    {
                        case FindBy.Emited:
                            _diario.AnalisisExecutado = Diario.TiposComprobante.Emitidos;
                            var Emitidos = ListConteoMetadatos.Find(x => x.Fecha.ToShortDateString() == _diario.Fecha.ToShortDateString() && x.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos);
                            _diario.CantidadEmitidosSAT = Emitidos != null ? Emitidos.Cantidad : 0;
                            break;
                        case FindBy.Received:
                            _diario.AnalisisExecutado = Diario.TiposComprobante.Recibidos;
                            var Recibidos = ListConteoMetadatos.Find(x => x.Fecha.ToShortDateString() == _diario.Fecha.ToShortDateString() && x.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Recibidos);
                            _diario.CantidadRecibidoSAT = Recibidos != null ? Recibidos.Cantidad : 0;
                            break;
                        case FindBy.Both:
                            _diario.AnalisisExecutado = Diario.TiposComprobante.Ambos;
                            var EmitidosC = ListConteoMetadatos.Find(x => x.Fecha.ToShortDateString() == _diario.Fecha.ToShortDateString() && x.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos);
                            _diario.CantidadEmitidosSAT = EmitidosC != null ? EmitidosC.Cantidad : 0;
                            var RecibidosC = ListConteoMetadatos.Find(x => x.Fecha.ToShortDateString() == _diario.Fecha.ToShortDateString() && x.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Recibidos);
                            _diario.CantidadRecibidoSAT = RecibidosC != null ? RecibidosC.Cantidad : 0;
                            break;
                    }
                }
                return ListDiario;
            }
            catch (Exception ex)
            {
                throw new Exception($"CargarConteoMetadatos: {ex.Message}");
            }
        }

        /// <summary>
        /// Queries only the tables the FindBy choice needs, then for each day selects rows whose
        /// Fecha equals the Diario date written as text, with the time of day included, and reads
        /// the count from the second column of the first matching row. A day with no match gets 0,
        /// so a range that starts at a time other than midnight can find none of the rows.
        /// </summary>
        private List<Diario> CargarConteodeComprobantes(DateTime FechaInicial, DateTime FechaFinal, string RFC, string ConnectionString, List<Diario> ListDiario, FindBy searchBy)
        {
            try
            {
                DataTable Emitidos = null, Recibidos = null;
                switch (searchBy)
                {
                    case FindBy.Emited:
                        Emitidos = MetadatosSATDAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);
                        break;
                    case FindBy.Received:
                        Recibidos = MetadatosSATDAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);
                        break;
                    case FindBy.Both:
                        Emitidos = MetadatosSATDAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);
                        Recibidos = MetadatosSATDAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);
                        break;
                }


                foreach (Diario _diario in ListDiario)
                {
                    switch (searchBy)
                    {
                        case FindBy.Emited:
                            // The ?. here covers the table left null by the switch above; Select
                            // returns an array, so an empty match leaves Length at 0.
                            DataRow[] Filas_dtEmitidos = Emitidos?.Select($"Fecha='{_diario.Fecha}'");
                            _diario.CantidadEmitidosBD = Filas_dtEmitidos != null && Filas_dtEmitidos.Length > 0 ? Convert.ToInt32(Filas_dtEmitidos[0][1]) : 0;
                            break;
                        case FindBy.Received:
                            DataRow[] Filas_dtRecibidos = Recibidos?.Select($"Fecha='{_diario.Fecha}'");
                            _diario.CantidadRecibidosBD = Filas_dtRecibidos != null && Filas_dtRecibidos.Length > 0 ? Convert.ToInt32(Filas_dtRecibidos[0][1]) : 0;
                            break;
                        case FindBy.Both:
                            var EmitidosBoth = Emitidos.Select($"Fecha='{_diario.Fecha}'");
                            var RecibidosBoth = Recibidos.Select($"Fecha='{_diario.Fecha}'");
                            _diario.CantidadEmitidosBD = EmitidosBoth != null && EmitidosBoth.Length > 0 ? Convert.ToInt32(EmitidosBoth[0][1]) : 0;
                            _diario.CantidadRecibidosBD = RecibidosBoth != null && RecibidosBoth.Length > 0 ? Convert.ToInt32(RecibidosBoth[0][1]) : 0;
                            break;
                    }

                }
                return ListDiario;
            }
            catch (Exception ex)
            {
                throw new Exception($"CargarConteoComprobantes: {ex.Message}");
            }
        }

        public DataTable GetTableEmitidos(DateTime fechaInicial, DateTime fechaFinal, string rfc)
        {
            return MetadatosSATDAL.GetTableEmitidos(fechaInicial, fechaFinal, rfc);
        }

        public DataTable GetTableRecibidos(DateTime fechaInicial, DateTime fechaFinal, string rfc)
        {
            return MetadatosSATDAL.GetTableRecibidos(fechaInicial, fechaFinal, rfc);
        }

        public DataTable GetMissingEmitedUUIDs(DateTime StartDate, DateTime EndDate, string CompanyRFC)
        {
            return MetadatosSATDAL.GetMissingEmitedUUIDs(StartDate, EndDate, CompanyRFC);
        }

        public DataTable GetMissingReceivedUUIDs(DateTime StartDate, DateTime EndDate, string CompanyRFC)
        {
            return MetadatosSATDAL.GetMissingReceivedUUIDs(StartDate, EndDate, CompanyRFC);
        }

        /// <summary>
        /// Cuenta la cantidad de Metadatos emitidos del RFC de la empresa
        /// </summary>
        /// <param name="FechaEmision"> Mes/Año de los Metadatos</param>
        /// <param name="RFCEmitido"> RFC del Emisor</param>
        public int ConteoMetadatosEmitidos(string FechaEmision, string RFCEmitido, string Connection)
        {
            try
            {
                return MetadatosSATDAL.ConteoMetadatosEmitidos(FechaEmision, RFCEmitido, Connection);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("ConteoMetadatosEmitidos: {0}", ex.Message));
            }

        }

        /// <summary>
        /// Cuenta la cantidad de Metadatos recibidos a favor del RFC de la empresa
        /// </summary>
        /// <param name="FechaEmision"> Mes/Año de los Metadatos</param>
        /// <param name="RFCEmitido"> RFC del receptor del comprobante</param>
        public int ConteoMetadatosRecibidos(string FechaEmision, string RFCEmitido, string Connection)
        {
            try
            {
                return MetadatosSATDAL.ConteoMetadatosRecibidos(FechaEmision, RFCEmitido, Connection);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("ConteoMetadatosEmitidos: {0}", ex.Message));
            }
        }

        public int GetTotalComprobantes(DateTime FechaInicial, DateTime FechaFinal, string RFC, CLS_SolicitudUsuario_Info.Tipo_Comprobante TipoComprobante)
        {
            return MetadatosSATDAL.GetTotalComprobantes(FechaInicial, FechaFinal, RFC, TipoComprobante);
        }

        /// <summary>
        /// Only InvoiceType.Emited reads emitted cancellations; every other value reads received
        /// ones.
        /// </summary>
        public DataTable GetCanceled(DateTime initialDate, DateTime finalDate, Enums.SolicitudSAT.InvoiceType invoice, string rfc)
        {
            if (invoice == Enums.SolicitudSAT.InvoiceType.Emited)
                return MetadatosSATDAL.GetCanceledEmited(initialDate, finalDate, rfc);
            else
                return MetadatosSATDAL.GetCanceledReceived(initialDate, finalDate, rfc);
        }

        public void CreateSPToBulkHistoricMetadata(int ProjectID)
        {
            MetadatosSATDAL.CreateSPToBulkHistoricMetadata(ProjectID);
        }

        /// <summary>
        /// Without an explicit FindBy, both emitted and received invoices are checked.
        /// </summary>
        public DataTable GetDBMissingInvoicesByDates(DateTime startDate, DateTime endDate, string RFC, Enums.Search.FindBy by = Enums.Search.FindBy.Both)
        {
            return MetadatosSATDAL.GetDBMissingInvoicesByDates(startDate, endDate, RFC, by);
        }

        public DataTable GetAllMissingInvoicesByMetadataInfo(DateTime StartDate, DateTime EndDate)
        {
            return MetadatosSATDAL.GetAllMissingInvoicesByMetadataInfo(StartDate, EndDate);
        }

        public bool BulkHistoricMetadataTogMetadata(CLS_AnalysisDetail_Info detail)
        {
            return MetadatosSATDAL.BulkHistoricMetadataTogMetadata(detail);
        }

        public DataTable GetAllMetadataByDates(DateTime startDate, DateTime endDate)
        {
            return MetadatosSATDAL.GetAllMetadataByDates(startDate, endDate);
        }
        #endregion

        #region Workspaces
        /// <summary>
        /// Describes the book for registration: the header table is named after the book, the
        /// detail table adds "DET", and the template carries the field list from
        /// GetTemplateFieldCollection and TemplateVersion.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                CLS_BookInfo BookInfo = new CLS_BookInfo()
                {
                    Name = BookName,
                    Description = BookName,
                    HeaderTableName = BookName,
                    DetailTableName = $"{BookName}DET",
                    IsForModule = true
                };

                CLS_Template Template = new CLS_Template(BookName)
                {
                    Description = BookName,
                    Fields = GetTemplateFieldCollection(),
                    Version = TemplateVersion
                };
                return new CLS_BookStructure(AssemblyName, BookInfo, BookName, Template);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetBookStructure:  {0}", ex.Message));
            }
        }

        /// <summary>
        /// Every entry is one comma-separated field spec, read by position. Positions 0 and 1 are
        /// the coordinates, 2 the name, 3 the description, 4 the type, 5 the length, 6 to 11 the
        /// "Si"/"No" flags for mandatory, base field, hidden, multi-line, read-only and e-mail, 12
        /// the default value, and 13 the section. Because of the Split on commas, no value can
        /// contain a comma.
        /// </summary>
        public CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            CLS_Template_Field_Collection fc = new CLS_Template_Field_Collection();

            /***************** COLUMMNAS GENERALES ***********************/
            List<String> polizas = new List<String>();
            polizas.Add("14,15,UUID,UUID,Texto,50,No,0,No,No,No,No, ,E");
            polizas.Add("14,38,RFCEmisor,RFCEmisor,Texto,50,No,0,No,No,No,No, ,E");
            polizas.Add("268,40,NombreEmisor,NombreEmisor,Texto,500,No,0,No,No,No,No, ,E");
            polizas.Add("14,62,RFCReceptor,RFCReceptor,Texto,50,No,0,No,No,No,No, ,E");
            polizas.Add("269,62,NombreReceptor,NombreReceptor,Texto,500,No,0,No,No,No,No, ,E");
            polizas.Add("12,94,RFCPAC,RFCPAC,Texto,50,No,0,No,No,No,No, ,E");
            polizas.Add("4,155,FechaCertificacionSAT,FechaCertificacionSAT,Fecha,50,No,0,No,No,No,No, ,E");
            polizas.Add("10,130,FechaEmision,FechaEmision,Fecha,50,No,0,No,No,No,No, ,E");
            polizas.Add("11,208,Monto,Monto,Numero,50,No,0,No,No,No,No, ,E");
            polizas.Add("11,233,EfectoComprobante,EfectoComprobante,Texto,50,No,0,No,No,No,No, ,E");
            polizas.Add("13,259,Estatus,Estatus,Texto,50,No,0,No,No,No,No, ,E");
            polizas.Add("12,285,FechaCancelacion,FechaCancelacion,Fecha,50,No,0,No,No,No,No, ,E");

            // TabI grows by 5 before it is assigned, so the twelve fields get tab indexes 5, 10,
            // and so on up to 60.
            int TabI = 0;
            int TabIncr = 5;
            foreach (string poliza in polizas)
            {
                CLS_Template_Fields field = new CLS_Template_Fields();
                string[] pol_c = poliza.Split(',');
                TabI = TabI + TabIncr;
                field.Coord_X = Convert.ToInt32(pol_c[0]);
                field.Coord_Y = Convert.ToInt32(pol_c[1]);
                field.TabIndex = TabI;
                field.FieldName = pol_c[2];
                field.Description = pol_c[3];
                // The type names are turned into the upper-case names that CreateBookTemp switches
                // on; an unlisted name leaves FieldType unset, and CreateBookTemp would then
                // create no column for that field.
                switch (pol_c[4])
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
                // Width is the length clamped to the range 112 to 500: 50 gives 112, 300 gives 300
                // and 600 gives 500. Length takes the raw value whenever it is not "0".
                field.Width = Convert.ToInt32(pol_c[5]) > 112 ? (Convert.ToInt32(pol_c[5]) > 500 ? 500 : Convert.ToInt32(pol_c[5])) : 112;
                if (pol_c[5] != "0")
                {
                    field.Length = Convert.ToInt32(pol_c[5]);
                }
                field.isMandatory = pol_c[6] == "Si" ? true : false;
                // The base field is set only for values other than "0"; otherwise the field keeps
                // its default.
                if (pol_c[7] != "0")
                {
                    field.BaseField = Convert.ToInt32(pol_c[7]);
                }
                field.Hide = pol_c[8] == "Si" ? true : false;
                field.MultiLine = pol_c[9] == "Si" ? true : false;
                field.Read_Only = pol_c[10] == "Si" ? true : false;
                field.IsEmail = pol_c[11] == "Si" ? true : false;
                field.DefaultValue = pol_c[12];
                // Only "E" and "D" set a section and ActualizaChecka. Every entry above uses "E",
                // which is the section CreateBookTemp asks for when it resolves incoming columns.
                if (pol_c[13] == "E")
                {
                    field.SectionType = 'E';
                    field.ActualizaChecka = true;
                }
                else if (pol_c[13] == "D")
                {
                    field.SectionType = 'D';
                    field.ActualizaChecka = true;
                }
                fc.Add(field);
            }

            return fc;
        }


        /// <summary>
        /// One calendar day of the comparison: the SAT counts come from the daily metadata counts
        /// and the BD counts from invoices stored in the database, and
        /// generarRecomendacioneswithAcciones compares the two.
        /// </summary>
        public class Diario
        {
            public DateTime Fecha { get; set; }
            public int CantidadEmitidosSAT { get; set; }
            public int CantidadRecibidoSAT { get; set; }
            public int CantidadEmitidosBD { get; set; }
            public int CantidadRecibidosBD { get; set; }
            public TiposComprobante AnalisisExecutado { get; set; }
            public TiposComprobante Actualizado { get; set; }
            public TiposComprobante MasQuinientos { get; set; }

            /// <summary>
            /// Records which side an analysis covered; Ambos is what FindBy.Both produces.
            /// </summary>
            public enum TiposComprobante
            {
                Ninguno = 0,
                Emitidos = 1,
                Recibidos = 2,
                Ambos = 3
            }


            /// <summary>
            /// Counts start at 0 and flags at Ninguno, so any count a FindBy choice does not look
            /// up reads as 0 in the totals.
            /// </summary>
            public Diario(DateTime Fecha)
            {
                this.Fecha = Fecha;
                CantidadEmitidosSAT = 0;
                CantidadRecibidoSAT = 0;
                CantidadEmitidosBD = 0;
                CantidadRecibidosBD = 0;
                AnalisisExecutado = Diario.TiposComprobante.Ninguno;
                Actualizado = Diario.TiposComprobante.Ninguno;
                MasQuinientos = Diario.TiposComprobante.Ninguno;
            }
        }
        #endregion
    }
}
