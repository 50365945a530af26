/*
 * Business layer for SAT invoice metadata held in the gMetadatosSAT book. Most public methods
 * forward to a single CLS_MetadatosSAT_DAL instance that is created in the constructor and owns
 * the connection string. ImportMetadata runs the main multi-step path: it serializes imports per
 * project with a lock file, then on one open SqlConnection calls CreateBookTemp to build a session
 * temp table from the book template, InsertTable to bulk-copy the rows, and finally runs
 * SP_BulkInsertMetadata. GetMetadatosSAT builds one Diario per day of a range, fills in SAT
 * metadata counts and database invoice counts, and turns the list into a header/detail DataSet.
 * GetBookStructure and GetTemplateFieldCollection describe the book and its twelve header fields.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using SATProcessCore;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.EntityObjects.SATWSProcess;
using System.IO;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BackgroundTask;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Permissions;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    public class CLS_MetadatosSAT_BAL
    {
        /// <summary>
        /// Used as the book name, header table name, template name and temp-table prefix. The
        /// stored procedure call in ImportMetadata passes the literal 'gMetadatosSAT' on its own,
        /// so renaming this constant does not change that argument.
        /// </summary>
        public const string BookName = "gMetadatosSAT";
        /// <summary>
        /// Single data-layer instance behind nearly every method. The ConnectionString property
        /// reads and writes this instance's value rather than keeping its own copy, so changing it
        /// redirects all later DAL calls.
        /// </summary>
        private CLS_MetadatosSAT_DAL MetadatosSATDAL;
        public string ConnectionString {
            get { return MetadatosSATDAL.ConnectionString; }
            set { MetadatosSATDAL.ConnectionString = value; }
        }
        /// <summary>
        /// Assigned as the template's Version in GetBookStructure.
        /// </summary>
        private string TemplateVersion = "1.0.0.3";

        /// <summary>
        /// An empty or whitespace argument builds the DAL with an empty string and then writes
        /// whatever connection string the DAL holds back through the property. Any other value is
        /// handed to the DAL unchanged.
        /// </summary>
        public CLS_MetadatosSAT_BAL(string ConnectionString = "")
        {
            if (string.IsNullOrWhiteSpace(ConnectionString))
            {
                MetadatosSATDAL = new CLS_MetadatosSAT_DAL("");
                this.ConnectionString = MetadatosSATDAL.ConnectionString;
            }
            else
                MetadatosSATDAL = new CLS_MetadatosSAT_DAL(ConnectionString);
        }
        /// <summary>
        /// Returns null both when the DAL returns null and when the loaded object has an Id of zero
        /// or less, so callers need only a null check. Exceptions are rethrown as a new Exception
        /// that carries only the message.
        /// </summary>
        public CLS_MetadatoSAT_Info GetEntityObject(int Id)
        {
            try
            {
               CLS_MetadatoSAT_Info MetadatosSATInfo = MetadatosSATDAL.GetEntityObject(Id);
                if (MetadatosSATInfo != null && MetadatosSATInfo.Id > 0)
                    return MetadatosSATInfo;
                return null;
            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
        }
        /// <summary>
        /// Builds an entity from a DataRow the caller has already read. Failures are rethrown with
        /// a BuildMetadatoSatInfo prefix.
        /// </summary>
        public CLS_MetadatoSAT_Info GetEntityObject(DataRow row)
        {
            try
            {
                return MetadatosSATDAL.GetEntityObject(row);
            }
            catch (Exception Ex)
            {
                throw new Exception("BuildMetadatoSatInfo: "+Ex.Message);
            }
        }
        /// <summary>
        /// An Id of zero means a new record and goes to Insert; any other Id, negative ones
        /// included, goes to Update. A null argument returns 0 without touching the DAL; otherwise
        /// the result is whatever the DAL call returns.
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
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
            return 0;
        }
        /// <summary>
        /// Forwarded directly; unlike most wrappers here, exceptions are not rewrapped.
        /// </summary>
        public int Delete(int Id)
        {
            return MetadatosSATDAL.Delete(Id);
        }
        /// <summary>
        /// Imports one batch of metadata rows for a project. The steps must run in this order on
        /// one connection: lock, create the temp table, bulk copy into it, then run the stored
        /// procedure. The #-prefixed temp table exists only for the SQL Server session that created
        /// it. Any failure is logged and rethrown with an ImportMetadata prefix.
        /// </summary>
        public void ImportMetadata(System.Data.DataTable data,int ProjectId=0)
        {
            // The lock directory lives under the application base directory, so only processes
            // that share that directory see each other's locks.
            string sPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SATProcessTMP", "DescargaMetadatos");
            if(!Directory.Exists(sPath))
            {
                Directory.CreateDirectory(sPath);
            }
            // One lock file per project, named from ProjectId. The default of 0 gives 0.lock,
            // which every call that omits the project shares.
            string sLockFile = Path.Combine(sPath, $"{ProjectId}.lock");
            bool bLockOwned = false;
            SqlConnection UsarConnection = null;
            try
            {
                // Waits while another import holds the lock: 10, 20 and 30 seconds for the first
                // three tries, then 60 for tries four to thirteen. That is at most 10+20+30+10*60
                // = 660 seconds in total. The loop stops as soon as the lock file disappears.
                int iTryTime = 0;
                while (iTryTime < 13 && File.Exists(sLockFile))
                {
                    iTryTime++;
                    Int32 iSeconds;
                    switch (iTryTime)
                    {
                        case 1:
                            iSeconds = 10;
                            break;
                        case 2:
                            iSeconds = 20;
                            break;
                        case 3:
                            iSeconds = 30;
                            break;
                        default:
                            iSeconds = 60;
                            break;
                    }
                    SATProcessCore.Global.Funciones.Log($"Importación de metadatos en espera {iSeconds} segundos...",$"DescargarMetadatos_{ProjectId}");
                    System.Threading.Thread.Sleep(iSeconds*1000);
                }
                // The call gives up only when all thirteen waits were used and the file still
                // exists. If the lock vanished during the last sleep, iTryTime is 13 but the
                // import goes ahead.
                if(iTryTime>=13 && File.Exists(sLockFile))
                {
                    throw new Exception("Hay una importación de metadatos en proceso.");
                }
                // CreateNew fails when another process took the lock after the existence check.
                new FileStream(sLockFile, FileMode.CreateNew).Dispose();
                // Set only after this call created the file, so the catch block deletes a lock
                // only when it belongs to this call. If CreateNew throws, the other import's lock
                // is left in place.
                bLockOwned = true;

                // Opened once and passed by ref to both helpers and to the stored procedure call,
                // so they all share one session and therefore the same temp table.
                UsarConnection = new SqlConnection(ConnectionString);
                UsarConnection.Open();
                // With ProjectId 7 this gives #TEMP_gMetadatosSAT_7. The leading # makes it a
                // local temp table that SQL Server drops when the session ends.
                string NameTable = $"#TEMP_{BookName}_{ProjectId}";
                var fields = CreateBookTemp(BookName, NameTable, ref UsarConnection, data);

                // CreateBookTemp returns the comma-joined list of template fields found among the
                // data columns; an empty list means none matched.
                if (string.IsNullOrWhiteSpace(fields))
                    throw new Exception("FIELDS NO ENCONTRADOS");
                // InsertTable reports bulk-copy failures as a message instead of throwing, so a
                // non-empty result is turned into an exception here.
                string mssg = InsertTable(data, NameTable, ref UsarConnection);

                if (!string.IsNullOrWhiteSpace(mssg))
                    throw new Exception(mssg);
                else
                {
                    // Runs SP_BulkInsertMetadata with two arguments: the current user's initials,
                    // with single quotes doubled and null treated as empty, and the book name. It
                    // runs on the session that holds the temp table, and the procedure must
                    // already exist in the target database.
                    var dtres = SqlHelper.ExecuteDatatable("EXEC [dbo].[SP_BulkInsertMetadata] '" + (GLOBAL.gUsuario.Iniciales ?? string.Empty).Replace("'", "''") + "', 'gMetadatosSAT'", UsarConnection, 900);
                    if (dtres != null && dtres.Rows.Count > 0)
                    {
                        // An error message returned by the procedure is only logged. The import
                        // still counts as successful and the lock is released below.
                        if (!string.IsNullOrEmpty(dtres.Rows[0]["ERRORMESSAGE"].ToString()))
                        {
                            SATProcessCore.Global.Funciones.Log($"SP_BulkInsertToTables: {dtres.Rows[0]["ERRORMESSAGE"]}", $"DescargarMetadatos_{ProjectId}");
                        }
                    }
                }

                UsarConnection.Close();
                if (UsarConnection != null)
                {
                    UsarConnection.Dispose();
                }
                // The lock is removed on the success path here and, when this call created it, in
                // the catch below on failure, where the connection is disposed too.
                if (File.Exists(sLockFile))
                {
                    File.Delete(sLockFile);
                }
            }
            catch (Exception ex)
            {
                // Null when the failure happened before the connection was created, hence the
                // conditional dispose.
                UsarConnection?.Dispose();
                if (bLockOwned && File.Exists(sLockFile))
                {
                    File.Delete(sLockFile);
                }
                SATProcessCore.Global.Funciones.Log($"ERROR: {ex.Message}",$"DescargarMetadatos_{ProjectId}");
                // Only the message is carried into the new exception; the original exception
                // object is not attached.
                throw new Exception("ImportMetadata: " + ex.Message);
            }
        }

        /// <summary>
        /// Normalizes FechaCancelacion in place on every row, then bulk-copies the table into
        /// DestinationTable. Returns an empty string on success, and also when dt is null or the
        /// table name is empty. A bulk-copy error comes back as its message. Every row must have a
        /// FechaCancelacion column, and a value that cannot be parsed as a date throws.
        /// </summary>
        public string InsertTable(DataTable dt, string DestinationTable, ref SqlConnection connection)
        {
            if (dt == null)
                return string.Empty;
            if (string.IsNullOrEmpty(DestinationTable))
                return string.Empty;
            foreach (DataRow item in dt.Rows)
            {
                string sFedha = item["FechaCancelacion"].ToString();
                // A non-blank value is parsed with the current culture and stored back as
                // yyyy-MM-dd HH:mm:ss text. A parsed year before 1900 becomes DBNull, as does a
                // blank value, so a value that parses to year 1899 ends as DBNull rather than as a
                // date.
                if (!string.IsNullOrWhiteSpace(sFedha))
                {
                    try
                    {
                        DateTime dtFecha = Convert.ToDateTime(sFedha);
                        item["FechaCancelacion"] = dtFecha.ToString("yyyy-MM-dd HH:mm:ss");

                        if (dtFecha.Year < 1900)
                        {
                            item["FechaCancelacion"] = DBNull.Value;
                        }
                    }
                    catch (Exception)
                    {
                        // The bare throw keeps the original parse exception, which
                        // ImportMetadata's catch logs and wraps.
                        throw;
                    }
                }
                else
                {
                    item["FechaCancelacion"] = DBNull.Value;
                }
            }

            // Columns are mapped by name, so dt and the destination must both have all twelve
            // names below. The temp table from CreateBookTemp only has columns for data columns it
            // found in the template.
            using (SqlBulkCopy bulkCopy = new SqlBulkCopy(connection))
            {
                try
                {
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

                    // BulkCopyTimeout is in seconds, so 28000 allows about seven and three quarter
                    // hours for WriteToServer.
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
        /// Builds the session temp table for ImportMetadata from the book's template. Each data
        /// column whose name is a header-section ('E') template field becomes a column whose SQL
        /// type follows the field type. Fields of other types are still listed in the return value
        /// but get no column. The BookName parameter hides the class constant, and the method
        /// returns the comma-joined field names.
        /// </summary>
        public string CreateBookTemp(string BookName, string TableNameTemp, ref SqlConnection connection, DataTable data)
        {
            List<string> strTempFieldList = new List<string>();
            List<string> strFieldList = new List<string>();
            CLS_Book BookBAL = new CLS_Book() { ConnectionString = ConnectionString };
            // The template is looked up through the book's TemplateId, so the book must already
            // exist under BookName.
            CLS_Template templateBAL = new CLS_Template(BookBAL.GetBook(BookName).TemplateId, ConnectionString) { ConnectionString = ConnectionString };
            CLS_Template fieldsInfo = templateBAL;
            if (fieldsInfo == null)
                return string.Empty;
            foreach (DataColumn item in data.Columns)
            {
                // Data columns with no matching template field are skipped and get no temp-table
                // column.
                if (fieldsInfo.Fields.Contains(item.ColumnName))
                {
                    CLS_Template_Fields item2 = fieldsInfo.Fields.GetField(item.ColumnName, 'E');
                    if (item2 != null)
                    {
                        strFieldList.Add(item2.FieldName);
                        // FieldType is compared in upper case, so template types match regardless
                        // of their case.
                        switch (item2.FieldType.ToUpper())
                        {
                            case "CLAVE":
                            case "TEXTO":
                            case "ARCHIVO":
                                // UUID is the primary key with 36 characters, the length of a
                                // hyphenated UUID string, so duplicate UUIDs in the data make the
                                // bulk copy fail. Every other text-like field is nvarchar(256).
                                if (item2.FieldName == "UUID")
                                    strTempFieldList.Add(string.Format("{0} nvarchar({1}) PRIMARY KEY", item2.FieldName, "36"));
                                else
                                    strTempFieldList.Add(string.Format("{0} nvarchar({1})", item2.FieldName, "256"));
                                break;
                            case "NUMERO":
                                strTempFieldList.Add(string.Format("{0} float", item2.FieldName));
                                break;
                            case "FECHA":
                                strTempFieldList.Add(string.Format("{0} datetime", item2.FieldName));
                                break;
                            case "SINO":
                                strTempFieldList.Add(string.Format("{0} bit", item2.FieldName));
                                break;
                            default:
                                break;
                        }
                    }
                }
            }

            //create temp table
            SqlHelper.ExecuteNonQuery(string.Format("CREATE TABLE [dbo].[{0}] ({1});", TableNameTemp, string.Join(",", strTempFieldList)), connection, null, 0);
            // The index name drops the # from the table name, giving idx_TEMP_gMetadatosSAT_7_UUID
            // for project 7. Both statements assume a UUID column was created.
            SqlHelper.ExecuteNonQuery("CREATE INDEX idx_" + TableNameTemp.Replace("#", string.Empty) + "_UUID ON " + TableNameTemp + " ([UUID])", connection, null, 0);

            // Callers only test this for emptiness; the columns already exist by this point.
            return string.Join(",", strFieldList);
        }

        /// <summary>
        /// Caps a future FechaFinal at the last second of today, counts SAT metadata and database
        /// invoices per day, then returns the header/detail DataSet. CallBack is used without a
        /// null check, so it must be supplied.
        /// </summary>
        public DataSet GetMetadatosSAT(DateTime FechaInicial, DateTime FechaFinal, string Connection, LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack, SATProcessCore.EntityObjects.Enums.Search.FindBy searchBy)
        {
            try
            {
                List<Diario> listaObjDiarios;
                if (FechaFinal > DateTime.Today)
                    FechaFinal = DateTime.Today.AddDays(1).AddSeconds(-1);
                CLS_Solicitud_BAL SolicitudSATBAL = new CLS_Solicitud_BAL(Connection);
                listaObjDiarios = GetListDiariobyFechas(FechaInicial, FechaFinal, Connection, CallBack, searchBy);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Comparando conteo de metadatos y comprobantes"
                });

                return generarRecomendacioneswithAcciones(listaObjDiarios, searchBy);
            }
            catch (Exception Ex)
            {
                throw new Exception("GetMetadatosSAT: " + Ex.Message);
            }
        }
        /// <summary>
        /// Builds the per-day list for the range and fills it in two passes for the company RFC
        /// read through CLS_CompaniaBAL: SAT metadata counts first, then database invoice counts.
        /// Throws when the start is after the end or when no company data is configured.
        /// </summary>
        public System.Collections.Generic.List<CLS_MetadatosSAT_BAL.Diario> GetListDiariobyFechas(DateTime FechaInicial, DateTime FechaFinal, string builderconnection, LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack, SATProcessCore.EntityObjects.Enums.Search.FindBy searchBy)
        {
            try
            {
                if (FechaInicial > FechaFinal)
                {
                    throw new Exception("La Fecha Inicial no puede ser mayor a la Fecha Final");
                }
                List<Diario> ListDiario = new List<Diario>();
                DateTime Fecha = FechaInicial;
                // Whole days between the two dates; CargarListDiario adds one more. An initial
                // date at midnight and a final date two days later at 23:59:59 give Days = 2 and
                // three entries, each carrying the initial date's time of day.
                int DiffDias = (FechaFinal - FechaInicial).Days;
                // Each stage reports progress as a SHOWSPLASH step with a general and a detailed
                // message.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Cargando listas..."
                });

                ListDiario = CargarListDiario(Fecha, DiffDias, ListDiario);

                // The RFC read here filters both counting passes.
                CLS_CompaniaInfo objpData = new CLS_CompaniaBAL() { ConnectionString = builderconnection }.GetCompaniaInfo();

                if (objpData == null)
                {
                    throw new Exception("No se ha configurado los datos de la empresa");
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Realizando conteo de metadatos.."
                });

                // This helper takes the connection string before the RFC, while
                // CargarConteodeComprobantes below takes the RFC first.
                ListDiario = CargarConteoMetadatos(FechaInicial, FechaFinal, builderconnection, objpData.Rfc, ListDiario, searchBy);

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Realizando conteo de comprobantes"
                });

                ListDiario= CargarConteodeComprobantes(FechaInicial, FechaFinal, objpData.Rfc, builderconnection, ListDiario, searchBy);

                return ListDiario;
            }
            catch (Exception s)
            {
                throw new Exception("GetListDiariobyFechas: " + s.Message);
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
        /// <summary>
        /// Turns each Diario into one Encabezado row and one Detalle row. For example, 5 emitted
        /// and 3 received in SAT against 4 and 4 in the database give SAT 8, BD 8 and Status 1; any
        /// difference between the totals gives Status 0. Mes is the two-digit month.
        /// </summary>
        private DataSet generarRecomendacioneswithAcciones(List<Diario> _Datos, SATProcessCore.EntityObjects.Enums.Search.FindBy searchBy)
        {
            try
            {

                DataTable headTable = new DataTable("Encabezado");
                headTable.Columns.Add("Fecha", typeof(DateTime));
                headTable.Columns.Add("SAT", typeof(int));//total
                headTable.Columns.Add("BD", typeof(int));//total
                headTable.Columns.Add("Status", typeof(int));
                headTable.Columns.Add("Mes", typeof(string));
                DataTable detailTable = new DataTable("Detalle");
                detailTable.Columns.Add("Fecha", typeof(DateTime));
                detailTable.Columns.Add("EmitidoSAT", typeof(int));
                detailTable.Columns.Add("RecibidoSAT", typeof(int));
                detailTable.Columns.Add("EmitidosBD", typeof(int));
                detailTable.Columns.Add("RecibidosBD", typeof(int));

                foreach (var Diarios in _Datos)
                {
                    var Total_SAT = Diarios.CantidadEmitidosSAT + Diarios.CantidadRecibidoSAT;
                    var Total_BD = Diarios.CantidadEmitidosBD + Diarios.CantidadRecibidosBD;
                    DataRow faderRow = headTable.NewRow();
                    faderRow["Fecha"] = Diarios.Fecha;
                    faderRow["SAT"] = Total_SAT;
                    faderRow["BD"] = Total_BD;
                    faderRow["Status"] = (Total_SAT == Total_BD) ? 1 : 0;
                    faderRow["Mes"] = Diarios.Fecha.ToString("MM");
                    headTable.Rows.Add(faderRow);

                    DataRow computerRow = detailTable.NewRow();
                    computerRow["Fecha"] = Diarios.Fecha;
                    computerRow["EmitidoSAT"] = Diarios.CantidadEmitidosSAT;
                    computerRow["RecibidoSAT"] = Diarios.CantidadRecibidoSAT;
                    computerRow["EmitidosBD"] = Diarios.CantidadEmitidosBD;
                    computerRow["RecibidosBD"] = Diarios.CantidadRecibidosBD;
                    detailTable.Rows.Add(computerRow);
                }
                DataSet dataSet = new DataSet() { Tables = { headTable, detailTable } };
                // The relation is created with createConstraints false, so no unique constraint is
                // placed on the header Fecha column and duplicate days do not fail here.
                DataRelation relation = new DataRelation("Detalles", headTable.Columns["Fecha"], detailTable.Columns["Fecha"], false);
                dataSet.Relations.Add(relation);
                return dataSet;
            }
            catch (Exception ex)
            {
                // Unlike the other wrappers, this one appends the stack trace to the message.
                throw new Exception("generarRecomendacioneswithAcciones: " + ex.Message + " | " + ex.StackTrace);
            }
          }
        public List<CLS_MetadatoSAT_Info> GetEntityObjectByRankandProject(DateTime InitialDate, DateTime FinalDate, string builderconnection)
        {
            try
            {
                return MetadatosSATDAL.GetEntityObjectByRankandproject(InitialDate, FinalDate, builderconnection);
            }
            catch (Exception Ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", Ex.Message));
            }
        }
        public List<CLS_MetadatoSAT_Info> GetEntityObjectByRankFechas(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                return MetadatosSATDAL.GetEntityObjectByRankFechas(InitialDate, FinalDate);
            }
            catch (Exception Ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", Ex.Message));
            }
        }
        public DataTable GetEmitedMetadataByDates(DateTime FechaInicial, DateTime FechaFinal, string RFC)
        {
            return MetadatosSATDAL.GetEmitedMetadataByDates(FechaInicial, FechaFinal, RFC);
        }
        public DataTable GetReceivedMetadataByDate(DateTime FechaInicial, DateTime FechaFinal, string RFC)
        {
            return MetadatosSATDAL.GetReceivedMetadataByDates(FechaInicial,FechaFinal,RFC);
        }
        /// <summary>
        /// The date is passed as a string. Both this and the received variant forward the caller's
        /// connection string rather than using the instance's.
        /// </summary>
        public int ConteoMetadatosEmitidos(string FechaEmision, string RFCEmitido, string Connection)
        {
            try
            {
                return MetadatosSATDAL.ConteoMetadatosEmitidos(FechaEmision, RFCEmitido, Connection);
            }
            catch (Exception Ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + Ex.Message);
            }
        }
        public int ConteoMetadatosRecibidos(string FechaEmision, string RFCEmitido, string Connection)
        {
            try
            {
                return MetadatosSATDAL.ConteoMetadatosRecibidos(FechaEmision, RFCEmitido, Connection);
            }
            catch (Exception Ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + Ex.Message);
            }
        }
        public int GetTotalComprobantes(DateTime FechaInicial, DateTime FechaFinal, string RFC, CLS_SolicitudUsuario_Info.Tipo_Comprobante TipoComprobante)
        {
            return MetadatosSATDAL.GetTotalComprobantes(FechaInicial, FechaFinal, RFC, TipoComprobante);
        }
        public string getConnectionMinetraCorp(int projectID)
        {
            return MetadatosSATDAL.getConnectionMinetraCorp(projectID);
        }
        /// <summary>
        /// Emited selects the emitted query; every other InvoiceType value falls through to the
        /// received query.
        /// </summary>
        public DataTable GetCanceled(DateTime initialDate, DateTime finalDate, SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType invoice, string rfc)
        {
            if (invoice == SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType.Emited)
            {
                return MetadatosSATDAL.GetCanceledEmited(initialDate, finalDate, rfc);
            }
            else
            {
                return MetadatosSATDAL.GetCanceledReceived(initialDate, finalDate, rfc);
            }
        }
        /// <summary>
        /// GetHistoricalRangeByCompany treats a default DateTime result as no invoice found.
        /// </summary>
        public DateTime GetFirstInvoice()
        {
          return MetadatosSATDAL.GetFirstInvoice();
        }
        /// <summary>
        /// Returns a single-row table describing the analysis period for the project. The period
        /// runs from January 1 of the first invoice's year, but no earlier than the year five years
        /// back, to the last second of the previous calendar month. DownloadMissingInvoices starts
        /// false and Information starts empty.
        /// </summary>
        public DataTable GetHistoricalRangeByCompany(Project project)
        {
            try
            {
                DataTable dtRangoFechasPorEmpresa = new DataTable()
                {
                    Columns =
                    {
                        {"ProjectId", typeof(int) },
                        { "Company", typeof(string)},
                        { "StartDate", typeof(DateTime)},
                        { "EndDate", typeof(DateTime) },
                        { "Information", typeof(string) },
                        { "DownloadMissingInvoices", typeof(bool)}
                    }
                };
                var rwPeriodoAnalisis = dtRangoFechasPorEmpresa.NewRow();
                rwPeriodoAnalisis["Information"] = string.Empty;
                rwPeriodoAnalisis["ProjectId"] = project.Id;
                rwPeriodoAnalisis["Company"] = project.Name;
                
                DateTime InitialDate = GetFirstInvoice();
                // A default date, or a year older than five years back, is replaced. Only the year
                // is kept afterwards, so a first invoice in any month of that year still starts
                // the period on January 1.
                if (InitialDate == default(DateTime) || InitialDate.Year < DateTime.Now.AddYears(-5).Year)
                {
                    InitialDate = DateTime.Now.AddYears(-5);
                }

                rwPeriodoAnalisis["StartDate"] = new DateTime(InitialDate.Year, 1, 1, 0, 0, 0);

                // AddMonths(-1) crosses the year boundary, so in January the end date is December
                // 31 of the previous year at 23:59:59.
                DateTime TempDate = DateTime.Now.AddMonths(-1);

                rwPeriodoAnalisis["EndDate"] = new DateTime(TempDate.Year, TempDate.Month, DateTime.DaysInMonth(TempDate.Year, TempDate.Month), 23, 59, 59);
                rwPeriodoAnalisis["DownloadMissingInvoices"] = false;
                dtRangoFechasPorEmpresa.Rows.Add(rwPeriodoAnalisis);

                return dtRangoFechasPorEmpresa;
            }
            catch (Exception Ex)
            {
                throw new Exception("GetHistoricalRangeByCompany: " + Ex.Message);
            }
        }
        /// <summary>
        /// Appends DiffDias + 1 consecutive days to the given list and returns that same list; a
        /// negative DiffDias adds nothing.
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
            catch (Exception Ex)
            {
                throw new Exception("CargarListDiario: " + Ex.Message);
            }
        }
        /// <summary>
        /// Same day sequence as the overload above, but returned in a new list.
        /// </summary>
        private List<Diario> CargarListDiario(DateTime Fecha, int DiffDias)
        {
            try
            {
                var ListDiario = new List<Diario>();

                for (int i = 0; i <= DiffDias; i++)
                {
                    ListDiario.Add(new Diario(Fecha));
                    Fecha = Fecha.AddDays(1);
                }
                return ListDiario;
            }
            catch (Exception Ex)
            {
                throw new Exception("CargarListDiario: " + Ex.Message);
            }
        }
        private List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            return MetadatosSATDAL.GetEntityObjectByRank(InitialDate, FinalDate);
        }
        /// <summary>
        /// Fetches the SAT metadata count tables needed for searchBy. For each day it takes the
        /// second column of the first row whose Fecha equals that day, or 0 when none matches.
        /// Counters for the direction not searched keep the 0 set by the Diario constructor, so
        /// with Emited only, CantidadRecibidoSAT stays 0 and the header totals cover emitted
        /// invoices only.
        /// </summary>
        private List<Diario> CargarConteoMetadatos(DateTime FechaInicial, DateTime FechaFinal, string ConnectionString, string RFC, List<Diario> ListDiario, SATProcessCore.EntityObjects.Enums.Search.FindBy searchBy)
        {
            try
            {
                DataTable dtEmitido = null;
                DataTable dtRecibido = null;
                switch (searchBy)
                {
                    case SATProcessCore.EntityObjects.Enums.Search.FindBy.Emited:
                        dtEmitido = MetadatosSATDAL.GetTableEmitidos(FechaInicial, FechaFinal, RFC);
                        break;
                    case SATProcessCore.EntityObjects.Enums.Search.FindBy.Received:
                        dtRecibido = MetadatosSATDAL.GetTableRecibidos(FechaInicial, FechaFinal, RFC);
                        break;

                    case SATProcessCore.EntityObjects.Enums.Search.FindBy.Both:
                        dtEmitido = MetadatosSATDAL.GetTableEmitidos(FechaInicial, FechaFinal, RFC);
                        dtRecibido = MetadatosSATDAL.GetTableRecibidos(FechaInicial, FechaFinal, RFC);
                        break;
                }
                foreach (Diario Dia in ListDiario)
                {
                    switch (searchBy)
                    {
                        case SATProcessCore.EntityObjects.Enums.Search.FindBy.Emited:
                            {
                                // The filter embeds Dia.Fecha through string.Format, so a match
                                // depends on the DataTable expression parser reading that text as
                                // the same date stored in the Fecha column.
                                var arrDays = dtEmitido?.Select(string.Format("Fecha='{0}'", Dia.Fecha));
                                Dia.CantidadEmitidosSAT = arrDays != null && arrDays.Length > 0 ? Convert.ToInt32(arrDays[0][1]) : 0;
                            }
                            break;
                        case SATProcessCore.EntityObjects.Enums.Search.FindBy.Received:
                            {
                                var arrDays = dtRecibido?.Select(string.Format("Fecha='{0}'", Dia.Fecha));
                                Dia.CantidadRecibidoSAT = arrDays != null && arrDays.Length > 0 ? Convert.ToInt32(arrDays[0][1]) : 0;
                            }
                            break;
                        case SATProcessCore.EntityObjects.Enums.Search.FindBy.Both:
                            // In the Both case both tables must be present, because Select is
                            // called here without the null-conditional used in the
                            // single-direction cases.
                            var arrDaysE = dtEmitido.Select(string.Format("Fecha='{0}'", Dia.Fecha));
                            var arrDaysR = dtRecibido.Select(string.Format("Fecha='{0}'", Dia.Fecha));
                            Dia.CantidadEmitidosSAT = arrDaysE != null && arrDaysE.Length > 0 ? Convert.ToInt32(arrDaysE[0][1]) : 0;
                            Dia.CantidadRecibidoSAT = arrDaysR != null && arrDaysR.Length > 0 ? Convert.ToInt32(arrDaysR[0][1]) : 0;
                            break;
                    }
                }
                return ListDiario;
            }
            catch (Exception Ex)
            {
                throw new Exception("CargarConteoMetadatos: " + Ex.Message);
            }
        }
        /// <summary>
        /// Mirrors CargarConteoMetadatos, but reads invoice counts from the database through
        /// ConsultarEmitidosBD and ConsultarRecibidosBD with the given connection string, and fills
        /// the BD counters instead of the SAT ones.
        /// </summary>
        private List<Diario> CargarConteodeComprobantes(DateTime FechaInicial, DateTime FechaFinal, string RFC, string ConnectionString, List<Diario> ListDiario, SATProcessCore.EntityObjects.Enums.Search.FindBy searchBy)
        {
            try
            {
                DataTable dtEmitidos = null;
                DataTable dtRecibidos = null;
                switch (searchBy)
                {
                    case SATProcessCore.EntityObjects.Enums.Search.FindBy.Emited:
                        dtEmitidos = MetadatosSATDAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);
                        break;
                    case SATProcessCore.EntityObjects.Enums.Search.FindBy.Received:
                        dtRecibidos = MetadatosSATDAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);
                        break;

                    case SATProcessCore.EntityObjects.Enums.Search.FindBy.Both:
                        dtEmitidos = MetadatosSATDAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);
                        dtRecibidos = MetadatosSATDAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);
                        break;
                }
                foreach (Diario Dia in ListDiario)
                {
                    switch (searchBy)
                    {
                        case SATProcessCore.EntityObjects.Enums.Search.FindBy.Emited:
                            {
                                var arrDays = dtEmitidos?.Select(string.Format("Fecha='{0}'", Dia.Fecha));
                                Dia.CantidadEmitidosBD = arrDays != null && arrDays.Length > 0 ? Convert.ToInt32(arrDays[0][1]) : 0;
                            }
                            break;
                        case SATProcessCore.EntityObjects.Enums.Search.FindBy.Received:
                            {
                                var arrDays = dtRecibidos?.Select(string.Format("Fecha='{0}'", Dia.Fecha));
                                Dia.CantidadRecibidosBD = arrDays != null && arrDays.Length > 0 ? Convert.ToInt32(arrDays[0][1]) : 0;
                            }
                            break;
                        case SATProcessCore.EntityObjects.Enums.Search.FindBy.Both:
                            var arrDaysE = dtEmitidos.Select(string.Format("Fecha='{0}'", Dia.Fecha));
                            var arrDaysR = dtRecibidos.Select(string.Format("Fecha='{0}'", Dia.Fecha));
                            Dia.CantidadEmitidosBD = arrDaysE != null && arrDaysE.Length > 0 ? Convert.ToInt32(arrDaysE[0][1]) : 0;
                            Dia.CantidadRecibidosBD = arrDaysR != null && arrDaysR.Length > 0 ? Convert.ToInt32(arrDaysR[0][1]) : 0;
                            break;
                    }
                }
                return ListDiario;
            }
            catch (Exception Ex)
            {
                throw new Exception("CargarConteoComprobantes: " + Ex.Message);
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
        public System.Data.DataTable GetMissingEmitedUUIDs(DateTime StartDate, DateTime EndDate, string CompanyRFC)
        {
            return MetadatosSATDAL.GetMissingEmitedUUIDs(StartDate, EndDate, CompanyRFC);

        }
        public System.Data.DataTable GetMissingReceivedUUIDs(DateTime StartDate, DateTime EndDate, string CompanyRFC)
        {
            return MetadatosSATDAL.GetMissingReceivedUUIDs(StartDate, EndDate, CompanyRFC);

        }
        public void CreateSPToBulkMetadata(int ProjectID)
        {
            MetadatosSATDAL.CreateSPToBulkMetadata(ProjectID);
        }
        /// <summary>
        /// Searches both directions unless the caller narrows it.
        /// </summary>
        public DataTable GetDBMissingInvoicesByDates(DateTime startDate, DateTime endDate, string RFC, SATProcessCore.EntityObjects.Enums.Search.FindBy by = SATProcessCore.EntityObjects.Enums.Search.FindBy.Both)
        {
            return MetadatosSATDAL.GetDBMissingInvoicesByDates(startDate, endDate, RFC, by);
        }
        /// <summary>
        /// As in GetCanceled, only Emited selects the emitted list; any other value returns the
        /// received one.
        /// </summary>
        public List<string> GetCanceledOnDb(DateTime startDate, DateTime endDate, SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType invoiceType, string companyRfc)
        {
            if (invoiceType == SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType.Emited)
            {
                return MetadatosSATDAL.GetCanceledEmitedOnDb(startDate, endDate, companyRfc);
            }
            else
            {
                return MetadatosSATDAL.GetCanceledReceivedOnDb(startDate, endDate, companyRfc);
            }
        }
        /// <summary>
        /// One day of the comparison: four counters filled by the two counting passes and read by
        /// generarRecomendacioneswithAcciones.
        /// </summary>
        public class Diario
        {
            public enum TiposComprobante { Ninguno, Emitidos, Recibidos, Ambos };
            /// <summary>
            /// Counters start at 0, so days with no matching row, or a direction not searched,
            /// report zero. The three TiposComprobante properties start as Ninguno.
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
            #region Definición de propiedades
            public DateTime Fecha { get; set; }
            public int CantidadEmitidosSAT { get; set; }
            public int CantidadRecibidoSAT { get; set; }
            public int CantidadEmitidosBD { get; set; }
            public int CantidadRecibidosBD { get; set; }
            public TiposComprobante AnalisisExecutado { get; set; }
            public TiposComprobante Actualizado { get; set; }
            public TiposComprobante MasQuinientos { get; set; }
            #endregion
        }

        #region "book structure"
        /// <summary>
        /// Obtiene la estructura del libro
        /// </summary>
        /// <param name="AssemblyName">Nombre del ensamblado emisor</param>
        /// <returns></returns>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                // The header table takes the book name, the detail table is gMetadatosSATDET, and
                // IsForModule is set true.
                var bookStructure = new CLS_BookInfo
                {
                    Name = BookName,
                    Description = BookName,
                    HeaderTableName = BookName,
                    DetailTableName = "gMetadatosSATDET",
                    IsForModule = true
                };

                // The template carries the same name and description as the book, the twelve
                // fields built below and TemplateVersion.
                var Template = new CLS_Template(BookName)
                {
                    Description = BookName,
                    Fields = GetTemplateFieldCollection(),
                    Version = TemplateVersion
                };

                return new CLS_BookStructure(AssemblyName, bookStructure, BookName, Template);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetBookStructure:  {0}", ex.Message));
            }
        }

        /// <summary>
        /// Crea la colección de campos del template.
        /// </summary>
        /// <returns></returns>
        public CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            var CollTemplateFields = new CLS_Template_Field_Collection();
            var fieldList = new List<string>();

            // Each entry holds fourteen comma-separated values read by index below. In order they
            // are: X and Y coordinates, field name, description, type, length, mandatory, base
            // field, hide, multiline, read only, email, default value and section. The order of
            // the entries sets the tab order.
            fieldList.Add("14,15,UUID,UUID,Texto,50,No,0,No,No,No,No, ,E");
            fieldList.Add("14,38,RFCEmisor,RFCEmisor,Texto,50,No,0,No,No,No,No, ,E");
            fieldList.Add("268,40,NombreEmisor,NombreEmisor,Texto,500,No,0,No,No,No,No, ,E");
            fieldList.Add("14,62,RfcReceptor,RfcReceptor,Texto,50,No,0,No,No,No,No, ,E");
            fieldList.Add("269,62,NombreReceptor,NombreReceptor,Texto,500,No,0,No,No,No,No, ,E");
            fieldList.Add("12,94,RfcPac,RfcPac,Texto,50,No,0,No,No,No,No, ,E");
            fieldList.Add("4,155,FechaCertificacionSat,FechaCertificacionSat,Fecha,50,No,0,No,No,No,No, ,E");
            fieldList.Add("10,130,FechaEmision,FechaEmision,Fecha,50,No,0,No,No,No,No, ,E");
            fieldList.Add("11,208,Monto,Monto,Numero,50,No,0,No,No,No,No, ,E");
            fieldList.Add("11,233,EfectoComprobante,EfectoComprobante,Texto,50,No,0,No,No,No,No, ,E");
            fieldList.Add("13,259,Estatus,Estatus,Texto,50,No,0,No,No,No,No, ,E");
            fieldList.Add("12,285,FechaCancelacion,FechaCancelacion,Fecha,50,No,0,No,No,No,No, ,E");

            int X = 0;
            int Y = 5;

            foreach (var field in fieldList)
            {
                var fieldInfo = new CLS_Template_Fields();
                var fieldSplited = field.Split(',');

                // X grows by Y before use, so the twelve fields get TabIndex 5, 10 and so on up to
                // 60.
                X += Y;
                fieldInfo.Coord_X = Convert.ToInt32(fieldSplited[0]);
                fieldInfo.Coord_Y = Convert.ToInt32(fieldSplited[1]);
                fieldInfo.TabIndex = X;
                fieldInfo.FieldName = fieldSplited[2];
                fieldInfo.Description = fieldSplited[3];

                //Longitud, Obligatorio*, campo base, No mostrar
                //Multilínea, sólo lectura, Email, Valor por default

                switch (fieldSplited[4])
                {
                    case "Texto":
                        fieldInfo.FieldType = "TEXTO";
                        break;
                    case "Clave":
                        fieldInfo.FieldType = "CLAVE";
                        break;
                    case "Numero":
                        fieldInfo.FieldType = "NUMERO";
                        fieldInfo.Letter = "";
                        break;
                    case "Fecha":
                        fieldInfo.FieldType = "FECHA";
                        break;
                    case "Archivo":
                        fieldInfo.FieldType = "ARCHIVO";
                        break;
                    case "SINO":
                        fieldInfo.FieldType = "SINO";
                        break;
                }

                // Width is the length clamped to 112..500: 50 gives 112, 500 stays 500 and
                // anything above 500 becomes 500. Length keeps the unclamped value unless it is 0.
                fieldInfo.Width = Convert.ToInt32(fieldSplited[5]) <= 112 ? 112 : Convert.ToInt32(fieldSplited[5]) > 500 ? 500 : Convert.ToInt32(fieldSplited[5]);

                if (fieldSplited[5] != "0")
                    fieldInfo.Length = Convert.ToInt32(fieldSplited[5]);

                // Only the exact text Si sets a flag; No or anything else gives false.
                fieldInfo.isMandatory = fieldSplited[6] == "Si" ? true : false;

                if (fieldSplited[7] != "0")
                    fieldInfo.BaseField = Convert.ToInt32(fieldSplited[7]);

                fieldInfo.Hide = fieldSplited[8] == "Si" ? true : false;
                fieldInfo.MultiLine = fieldSplited[9] == "Si" ? true : false;
                fieldInfo.Read_Only = fieldSplited[10] == "Si" ? true : false;
                fieldInfo.IsEmail = fieldSplited[11] == "Si" ? true : false;
                fieldInfo.DefaultValue = fieldSplited[12];
                // E and D set the section and ActualizaChecka; any other value leaves both at
                // their defaults. Every entry above uses E, which CreateBookTemp relies on when it
                // looks fields up with 'E'.
                if (fieldSplited[13] == "E")
                {
                    fieldInfo.SectionType = 'E';
                    fieldInfo.ActualizaChecka = true;
                }
                else if (fieldSplited[13] == "D")
                {
                    fieldInfo.SectionType = 'D';
                    fieldInfo.ActualizaChecka = true;
                }

                CollTemplateFields.Add(fieldInfo);
            }

            return CollTemplateFields;
        }
        #endregion
    }
}
