/*
 * Keeps SAT metadata records for one book and works out, day by day, how the counts reported by
 * SAT compare with the counts held in the database. Single records go to the data-access object:
 * by Id or DataRow, insert or update by Id, and delete. ImportMetadata takes a DataTable in three
 * steps on one open connection. CreateBookTemp builds a session temp table from the book's
 * template, InsertTable bulk-copies the rows into it, and a stored procedure merges them.
 * GetListDiariobyFechas makes one Diario per day, then fills its SAT counts and its database
 * counts in that order. GetBookStructure and GetTemplateFieldCollection describe the book's twelve
 * header fields.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccess;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.DataAccess.Classes;
using System.Reflection;
using LORVAVEX.MINETRA.CoreFoundation.DevExControls.Grids;
using System.Linq;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.Callback;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Holds one data-access object. Methods that take their own connection string argument pass
    /// that string through, and the rest use the string chosen in the constructor.
    /// </summary>
    public class CLS_MetadatosSAT_BAL
    {
        public const String BookName = "gMetadatosSAT";

        /// <summary>
        /// Built once in the constructor from the connection string of that moment. Setting
        /// ConnectionString later changes what ImportMetadata and CreateBookTemp use, but not what
        /// this object uses.
        /// </summary>
        private CLS_MetadatosSAT_DAL MetadatosSATDAL;

        public String ConnectionString { get; set; }
        /// <summary>
        /// Stamped on the template that GetBookStructure returns.
        /// </summary>
        private string TemplateVersion = "1.0.0.2";

        public CLS_MetadatosSAT_BAL(string ConnectionString = "")
        {
            // A null, empty or whitespace argument falls back to the global system connection
            // string.
            if (!string.IsNullOrWhiteSpace(ConnectionString))
                this.ConnectionString = ConnectionString;
            else
                this.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;

            MetadatosSATDAL = new CLS_MetadatosSAT_DAL(this.ConnectionString);
        }

        /// <summary>
        /// Returns null both when the data layer finds nothing and when it returns a record whose
        /// Id is zero or negative. Failures are rethrown as a plain Exception carrying only the
        /// message.
        /// </summary>
        public CLS_MetadatoSAT_Info GetEntityObject(int Id) 
        {
            try
            {
                CLS_MetadatoSAT_Info MetadatosSATInfo = MetadatosSATDAL.GetEntityObject(Id);

                if (MetadatosSATInfo != null && MetadatosSATInfo.Id > 0)
                {
                    return MetadatosSATInfo;
                }
                return null;
            }
            catch (Exception exc)
            {
                throw new Exception(exc.Message);
            }
        }

        /// <summary>
        /// Rethrows any failure with the prefix "BuildMetadatoSatInfo: ".
        /// </summary>
        public CLS_MetadatoSAT_Info GetEntityObject(DataRow row)
        {
            try
            {
                return MetadatosSATDAL.GetEntityObject(row);
            }
            catch (Exception exc)
            {
                throw new Exception("BuildMetadatoSatInfo: " + exc.Message);
            }
        }

        /// <summary>
        /// An Id of 0 means a new record and goes to Insert; any other Id, negative ones included,
        /// goes to Update. The DAL's return value is passed back as is. A null argument returns 0
        /// without touching the database.
        /// </summary>
        public int Save(CLS_MetadatoSAT_Info MetadatosSATInfo)
        {
            try
            {
                if (MetadatosSATInfo != null)
                {
                    if (MetadatosSATInfo.Id == 0)
                    {
                        return MetadatosSATDAL.Insert(MetadatosSATInfo);
                    }
                    else
                    {
                        return MetadatosSATDAL.Update(MetadatosSATInfo);
                    }
                }
            }
            catch (Exception exc)
            {
                throw new Exception(exc.Message);
            }
            return 0;
        }

        /// <summary>
        /// No wrapping here, so data-layer exceptions reach the caller unchanged.
        /// </summary>
        public int Delete(int Id)
        {
            return MetadatosSATDAL.Delete(Id);
        }

        /// <summary>
        /// The temp table is prefixed with '#', so SQL Server ties it to this connection's session.
        /// That is why the create, the bulk copy and the procedure call all share
        /// ConnectionProject, and why the connection stays open until the procedure has run. On
        /// success the input table is returned unchanged.
        /// </summary>
        public DataTable ImportMetadata(DataTable data)
        {
            SqlConnection ConnectionProject = null;
            try
            {
                ConnectionProject = new SqlConnection(ConnectionString);
                ConnectionProject.Open();
                // The suffix is only the current millisecond (0 to 999). For example, a call at
                // 10:15:30.347 gives "#TEMP_gMetadatosSAT_347".
                String TableNameTemp = String.Format("#TEMP_{0}_{1}", BookName, DateTime.Now.Millisecond);
                // CREATE TABLE TEMPORAL
                String Fields = CreateBookTemp(BookName, TableNameTemp, ref ConnectionProject, data);
                // An empty list means no column of data matched a template field, so the import
                // stops before any rows are copied.
                if (String.IsNullOrWhiteSpace(Fields))
                    throw new Exception("FIELDS NO ENCONTRADOS");
                // INSERTAR INFORMACION
                string MsjError = InsertTable(data, TableNameTemp, ref ConnectionProject);
                // InsertTable reports a failure as message text instead of throwing; this turns it
                // back into an exception.
                if (!string.IsNullOrWhiteSpace(MsjError)) throw new Exception(MsjError);

                DataTable ProcessReturn = new DataTable();
                // The procedure gets the user's initials, the temp table name, the book name and
                // the comma-separated field list from CreateBookTemp. It also gets two literal
                // arguments, 'UUID' and 1, whose meaning is set inside the procedure.
                using (SqlCommand Command = new SqlCommand("EXEC [dbo].[SP_BulkInsertToTables] @Usuario, @TableName, @BookName, @Fields, 'UUID', 1", ConnectionProject))
                {
                    // 600 seconds, in place of the default command timeout.
                    Command.CommandTimeout = 600;
                    // The cast to object lets ?? replace null initials with an empty string. A
                    // null passed to AddWithValue would make SqlClient treat the parameter as not
                    // supplied.
                    Command.Parameters.AddWithValue("@Usuario", (object)PROCNASA.GLOBAL.gUsuario.Iniciales ?? string.Empty);
                    Command.Parameters.AddWithValue("@TableName", TableNameTemp);
                    Command.Parameters.AddWithValue("@BookName", BookName);
                    Command.Parameters.AddWithValue("@Fields", Fields);
                    using (SqlDataAdapter Adapter = new SqlDataAdapter(Command))
                    {
                        Adapter.Fill(ProcessReturn);
                    }
                }
                if (ProcessReturn != null && ProcessReturn.Rows.Count > 0)
                {
                    // The procedure reports failure through an ERRORMESSAGE column in its first
                    // result row, and any non-empty text is raised. If the result set has no such
                    // column, the lookup itself throws and is wrapped below.
                    if (!string.IsNullOrEmpty(ProcessReturn.Rows[0]["ERRORMESSAGE"].ToString()))
                    {
                        throw new Exception(ProcessReturn.Rows[0]["ERRORMESSAGE"].ToString());
                    }
                }

                // The connection is released only after the procedure has finished, which also
                // drops the temp table.
                ConnectionProject.Close();
                if (ConnectionProject != null) ConnectionProject.Dispose();
                return data;
            }

            catch (Exception ex)
            {
                // Every failure comes out with the "ImportMetadata: " prefix in front of the inner
                // message. For example, no matching fields gives "ImportMetadata: FIELDS NO
                // ENCONTRADOS".
                if (ConnectionProject != null) ConnectionProject.Dispose();
                throw new Exception("ImportMetadata: " + ex.Message);
            }
        }
        /// <summary>
        /// Returns an empty string for success and the exception message for failure. A null table
        /// or an empty destination name also returns an empty string, without copying anything. The
        /// connection must already be open and must be the one that created the temp table.
        /// </summary>
        public string InsertTable(DataTable dt, string DestinationTable, ref SqlConnection connection)
        {
            if (dt == null) { return string.Empty; }
            if (string.IsNullOrEmpty(DestinationTable)) { return string.Empty; }
            using (SqlBulkCopy blkcopy = new SqlBulkCopy(connection))
            {
                try
                {
                    // The twelve mappings are by column name, so both the source DataTable and the
                    // temp table must have every one of these columns. If any is missing,
                    // WriteToServer fails and its message is returned.
                    blkcopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("UUID", "UUID"));
                    blkcopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RFCEmisor", "RFCEmisor"));
                    blkcopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreEmisor", "NombreEmisor"));
                    blkcopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcReceptor", "RfcReceptor"));
                    blkcopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreReceptor", "NombreReceptor"));
                    blkcopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcPac", "RfcPac"));
                    blkcopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaEmision", "FechaEmision"));
                    blkcopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCertificacionSat", "FechaCertificacionSat"));
                    blkcopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Monto", "Monto"));
                    blkcopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("EfectoComprobante", "EfectoComprobante"));
                    blkcopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Estatus", "Estatus"));
                    blkcopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCancelacion", "FechaCancelacion"));
                    // The timeout is in seconds: 28000 is about 7.8 hours.
                    blkcopy.BulkCopyTimeout = 28000;
                    blkcopy.DestinationTableName = DestinationTable;
                    blkcopy.WriteToServer(dt);
                }
                catch (Exception ex)
                {
                    return ex.Message;
                }
            }
            return string.Empty;
        }
        /// <summary>
        /// Builds the column list from the template tied to the book. Only columns present both in
        /// data and in the template become temp table columns. Returns the comma-separated names of
        /// the matched template fields, in the order of data's columns.
        /// </summary>
        public string CreateBookTemp(string BookName, String TableNameTemp, ref SqlConnection connection, DataTable data)
        {
            List<string> SQLFields = new List<string>();
            List<string> NamesFields = new List<string>();
            // The book is looked up by name, and its TemplateId chooses which stored template
            // defines the columns.
            int TemplateId = new CLS_Book() { ConnectionString = this.ConnectionString }.GetBook(BookName).TemplateId;
            CLS_Template Template = new CLS_Template(TemplateId, this.ConnectionString) { ConnectionString = ConnectionString };
            if (Template == null) { return string.Empty; }

            DataColumnCollection dtColumns = data.Columns;
            foreach(DataColumn c in dtColumns)
                if (Template.Fields.Contains(c.ColumnName))
                {
                    // Only the header-section ('E') definition of a column is used. If the column
                    // has no such definition, it is skipped entirely.
                    CLS_Template_Fields TemplateField = Template.Fields.GetField(c.ColumnName, 'E');
                    if (TemplateField == null) { continue; }
                    NamesFields.Add(TemplateField.FieldName);
                    // ToUpper makes the type match case-insensitive. For example, a template type
                    // "Numero" still maps to float.
                    switch (TemplateField.FieldType.ToUpper())
                    {
                        case "CLAVE":
                        case "TEXTO":
                        case "ARCHIVO":
                            // Every text-like type becomes nvarchar(MAX), whatever length the
                            // template gives it.
                            SQLFields.Add(string.Format("{0} nvarchar({1})", TemplateField.FieldName, "MAX"));
                            break;
                        case "NUMERO":
                            SQLFields.Add(String.Format("{0} float", TemplateField.FieldName));
                            break;
                        case "FECHA":
                            SQLFields.Add(String.Format("{0} datetime", TemplateField.FieldName));
                            break;
                        case "SINO":
                            SQLFields.Add(String.Format("{0} bit", TemplateField.FieldName));
                            break;
                    }
                }
            // For example, data columns UUID (TEXTO) and Monto (NUMERO) give "CREATE TABLE
            // [dbo].[#TEMP_gMetadatosSAT_347] (UUID nvarchar(MAX),Monto float);" and the return
            // value "UUID,Monto". Field names are inserted without brackets, so they must be valid
            // SQL identifiers as they stand.
            string SQL = string.Format("CREATE TABLE [dbo].[{0}] ({1});", TableNameTemp, string.Join(",", SQLFields));
            // Runs on the caller's open connection, so the temp table belongs to that session and
            // InsertTable can see it.
            SqlHelper.ExecuteNonQuery(SQL, connection, null);
            // Retornar campos Insertados
            return string.Join(",", NamesFields);
        }

        /// <summary>
        /// Builds one Diario per calendar day from FechaInicial to FechaFinal, inclusive. It then
        /// loads the company RFC from builderconnection and fills the SAT counts first, then the
        /// database counts. CallBack must not be null; it gets a "SHOWSPLASH" progress event before
        /// each of the three stages. Every failure is rethrown with the "GetListDiariobyFechas: "
        /// prefix.
        /// </summary>
        public List<Diario> GetListDiariobyFechas(DateTime FechaInicial, DateTime FechaFinal, string builderconnection, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                if (FechaInicial > FechaFinal) throw new Exception("La Fecha Inicial no puede ser mayor a la Fecha Final");
                
                List<Diario> ListDiario = new List<Diario>();
                DateTime Fecha = FechaInicial;
                // .Days counts whole 24-hour spans, so the time of day matters. From 1 Jan 00:00
                // to 3 Jan 00:00 gives 2, hence three entries. From 1 Jan 18:00 to 3 Jan 09:00
                // gives 1, hence only two entries: 1 Jan 18:00 and 2 Jan 18:00.
                int DiffDias = FechaFinal.Subtract(FechaInicial).Days;

                // Generar Listado de fechas.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Cargando listas..."
                });
                // Each entry keeps the time-of-day part of FechaInicial, which the date matching
                // in the later stages sees.
                ListDiario = CargarListDiario(Fecha, DiffDias, ListDiario);

                // DATOS de la EMPRESA
                CLS_CompaniaBAL Compania_BAL = new CLS_CompaniaBAL() { ConnectionString = builderconnection };
                // The company data is read through builderconnection, not this object's
                // ConnectionString. Its Rfc is what the database counts are filtered by.
                CLS_CompaniaInfo CompaniaInfo = Compania_BAL.GetCompaniaInfo();
                if (CompaniaInfo == null)
                    throw new Exception("No se ha configurado los datos de la empresa");
                // GENERAR CONTEO DE METADATOS
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                                    {
                                        StepCustom = "SHOWSPLASH",
                                        MssgGral = "Espere un momento",
                                        MssgDet = "Realizando conteo de metadatos.."
                                    });
                // Fills CantidadEmitidosSAT, CantidadRecibidoSAT and AnalisisExecutado on the same
                // Diario objects.
                ListDiario = CargarConteoMetadatos(FechaInicial, FechaFinal, builderconnection, CompaniaInfo.Rfc, ListDiario);

                // GENERAR CONTEO DE COMPROBANTES
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Realizando conteo de comprobantes"
                });
                // Fills CantidadEmitidosBD and CantidadRecibidosBD. It must run after the list is
                // built, because it only updates existing entries.
                ListDiario = CargarConteodeComprobantes(FechaInicial, FechaFinal, CompaniaInfo.Rfc, builderconnection, ListDiario);

                return ListDiario;
            }
            catch (Exception exc)
            {
                throw new Exception("GetListDiariobyFechas: " + exc.Message);
            }
        }

        /// <summary>
        /// Direct pass-through to the data layer, using the given connection string; exceptions are
        /// not wrapped.
        /// </summary>
        public System.Data.DataTable ConsultarEmitidosBD(DateTime FechaInicial,
                                                            DateTime FechaFinal,
                                                            String RFC,
                                                            String BuilderConneccion)
        {
            return this.MetadatosSATDAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, RFC, BuilderConneccion);
        }
        /// <summary>
        /// Direct pass-through to the data layer for received documents, using the given connection
        /// string.
        /// </summary>
        public System.Data.DataTable ConsultarRecibidosBD(DateTime FechaInicial,
                                                            DateTime FechaFinal,
                                                            String RFC,
                                                            String BuilderConneccion)
        {
            return this.MetadatosSATDAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, BuilderConneccion);
        }
                

        /// <summary>
        /// Builds a master table with one row per day and a detail table with that day's four
        /// counts, linked on Fecha. It then gives each day the status and request id of the request
        /// window that contains it. dtSolicitudInfoEstatus needs at least two rows with
        /// FechaInicial, EstatusAuditanet, idsolicitud and actions columns. Failures come out with
        /// the message and stack trace.
        /// </summary>
        private DataSet generarRecomendacioneswithAcciones(List<Diario> _Datos, System.Data.DataTable dtSolicitudInfoEstatus,
                                                    DateTime FechaInicial,
                                                         DateTime FechaFinal)
        {
            try
            {
                System.Data.DataTable dtData = new System.Data.DataTable();
                dtData.Columns.Add("Fecha", typeof(DateTime));
                dtData.Columns.Add("SAT", typeof(int));
                dtData.Columns.Add("BD", typeof(int));
                dtData.Columns.Add("Status", typeof(int));
                dtData.Columns.Add("Mes", typeof(String));
                dtData.Columns.Add("Msj", typeof(String));
                dtData.Columns.Add("Accion", typeof(String));
                dtData.Columns.Add("idsolicitud", typeof(String));
                System.Data.DataTable dtDet = new System.Data.DataTable();
                dtDet.Columns.Add("Fecha", typeof(DateTime));
                dtDet.Columns.Add("EmitidoSAT", typeof(int));
                dtDet.Columns.Add("RecibidoSAT", typeof(int));
                dtDet.Columns.Add("EmitidosBD", typeof(int));
                dtDet.Columns.Add("RecibidosBD", typeof(int));
                dtDet.Columns.Add("Msj5");
                dtDet.Columns.Add("+500", typeof(short));

                int index = 0, indexMax = 1;
                int cantidad = 0;

                int TotalSat = 0;
                int TotalBD = 0;

                foreach (Diario itemDiario in _Datos)
                {
                    // Totals add emitted and received counts. For example, 3 emitted plus 2
                    // received from SAT gives SAT = 5.
                    TotalSat = itemDiario.CantidadEmitidosSAT + itemDiario.CantidadRecibidoSAT;
                    TotalBD = itemDiario.CantidadEmitidosBD + itemDiario.CantidadRecibidosBD;

                    DataRow drData = dtData.NewRow();
                    drData["Status"] = 0;
                    drData["Fecha"] = itemDiario.Fecha;
                    drData["SAT"] = TotalSat;
                    drData["BD"] = TotalBD;
                    // Two-digit month of the day, for example "03" for March.
                    drData["Mes"] = itemDiario.Fecha.ToString("MM");

                    // Status becomes 1 only when the totals agree and both SAT kinds were found
                    // for that day. Equal totals with only one kind found stay at 0.
                    if (TotalSat == TotalBD)
                    {
                        if (itemDiario.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                        {
                            drData["Status"] = 1;
                        }
                    }
                    dtData.Rows.Add(drData);

                    DataRow drDet = dtDet.NewRow();

                    drDet["Fecha"] = itemDiario.Fecha;
                    drDet["EmitidoSAT"] = itemDiario.CantidadEmitidosSAT;
                    drDet["RecibidoSAT"] = itemDiario.CantidadRecibidoSAT;
                    drDet["EmitidosBD"] = itemDiario.CantidadEmitidosBD;
                    drDet["RecibidosBD"] = itemDiario.CantidadRecibidosBD;

                    dtDet.Rows.Add(drDet);
                }

                // These two reads happen before the empty check. With fewer than two request rows
                // they throw even when there are no days, and the catch below wraps that.
                DateTime fechadesde = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[index]["FechaInicial"]);
                DateTime fechaHasta = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[indexMax]["FechaInicial"]);

                if (dtData.Rows.Count > 0)
                {


                    // Rows index and indexMax form a half-open window [FechaInicial of index,
                    // FechaInicial of indexMax). Days are taken in list order, and only a day
                    // inside the current window moves cantidad forward.
                    do
                    {
                        fechadesde = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[index]["FechaInicial"]);
                        fechaHasta = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[indexMax]["FechaInicial"]);
                        DateTime fechaActual = Convert.ToDateTime(dtData.Rows[cantidad]["Fecha"]);

                        // For example, with request rows dated 1 Jan, 10 Jan and 20 Jan, the day 5
                        // Jan falls in [1 Jan, 10 Jan) and takes row 0's status and id.
                        if (fechaHasta.Date > fechaActual.Date && fechaActual.Date >= fechadesde.Date)
                        {
                            // Accion is filled only for days not already marked 1. The text is the
                            // name of the CLS_SolicitudInfo.Estatus member whose value is in
                            // EstatusAuditanet. idsolicitud is set on every day in the window
                            // either way.
                            if (Convert.ToInt32(dtData.Rows[cantidad]["Status"]) != 1)
                                dtData.Rows[cantidad]["Accion"] = Enum.GetName(typeof(CLS_SolicitudInfo.Estatus), Convert.ToInt32(dtSolicitudInfoEstatus.Rows[index]["EstatusAuditanet"]));

                            dtData.Rows[cantidad]["idsolicitud"] = dtSolicitudInfoEstatus.Rows[index]["idsolicitud"];

                            cantidad++;
                        }
                        else
                        {
                            // When the current request is still "Procesando", only the end of the
                            // window moves, so later days keep counting against it. With the rows
                            // above, 12 Jan would then fall in [1 Jan, 20 Jan) and take row 0.
                            // Otherwise the window slides to [10 Jan, 20 Jan).
                            if (dtSolicitudInfoEstatus.Rows[index]["actions"].ToString() == "Procesando")
                            {
                                indexMax++;
                                continue;
                            }
                            else
                            {
                                index++;
                                indexMax++;
                            }

                        }

                    } while (cantidad < dtData.Rows.Count);
                }


                DataSet dtMaster = new DataSet();
                dtMaster.Tables.Add(dtData);
                dtMaster.Tables.Add(dtDet);


                // The last argument, false, creates no constraints, so Fecha need not be unique in
                // the master table. Each master row links to detail rows with exactly the same
                // DateTime, including its time part.
                DataRelation dataRelations = new DataRelation("Detalles",
                    dtData.Columns["Fecha"],
                    dtDet.Columns["Fecha"], false);
                dtMaster.Relations.Add(dataRelations);

                return dtMaster;
            }
            catch (Exception exc)
            {
                throw new Exception("generarRecomendacioneswithAcciones: " + exc.Message + " | " + exc.StackTrace);
            }

        }

        /// <summary>
        /// Uses the given connection string, not this object's. Failures come out with the prefix
        /// "GetEntityObjectByRank: ".
        /// </summary>
        public List<CLS_MetadatoSAT_Info> GetEntityObjectByRankandProject(DateTime InitialDate, DateTime FinalDate, String builderconnection)
        {
            try
            {
                return MetadatosSATDAL.GetEntityObjectByRankandproject(InitialDate, FinalDate, builderconnection);
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", exc.Message));
            }
        }
        /// <summary>
        /// Same as the method above, but runs against the data layer's own connection string.
        /// </summary>
        public List<CLS_MetadatoSAT_Info> GetEntityObjectByRankFechas(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                return MetadatosSATDAL.GetEntityObjectByRankFechas( InitialDate,  FinalDate);
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", exc.Message));
            }
        }
        
        /// <summary>
        /// Pass-through with no wrapping.
        /// </summary>
        public DataTable GetMetadatosByFechas(DateTime FechaInicial, DateTime FechaFinal)
        {
            return this.MetadatosSATDAL.GetMetadatosByFechas(FechaInicial,FechaFinal);
        }
        
        /// <summary>
        /// Dates are passed as strings, so their format must be whatever the data layer's query
        /// expects.
        /// </summary>
        public int  ConteoMetadatosEmitidos(string FechaEmision, string RFCEmitido, String Connection)
        {
            try
            {
                return MetadatosSATDAL.ConteoMetadatosEmitidos(FechaEmision, RFCEmitido, Connection);
            }
            catch (Exception exc)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + exc.Message);
            }
        }

        /// <summary>
        /// The date travels as a string, as in the emitted count. Failures are rethrown as a plain
        /// Exception carrying the message with a prefix.
        /// </summary>
        public int ConteoMetadatosRecibidos(String FechaEmision, String RFCEmitido, String Connection)
        {
            try
            {
                return MetadatosSATDAL.ConteoMetadatosRecibidos(FechaEmision, RFCEmitido, Connection);
            }
            catch (Exception exc)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + exc.Message);
            }
        }

        /// <summary>
        /// Pass-through; the returned string comes straight from the data layer.
        /// </summary>
        public String getConnectionMinetraCorp(int projectID)
        {
            return MetadatosSATDAL.getConnectionMinetraCorp(projectID);
        }

        public DataTable GetCanceled(DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                return MetadatosSATDAL.GetCanceled(FechaInicial, FechaFinal);
            }
            catch (Exception)
            {
                // A bare throw keeps the original exception type and stack trace, unlike most
                // methods here.
                throw;
            }
        }
        
        #region LOGICA

        /// <summary>
        /// Serie de Fechas
        /// </summary>
        /// <param name="Fecha"></param>
        /// <param name="DiffDias"></param>
        /// <param name="ListDiario"></param>
        /// <returns></returns>
        private List<Diario> CargarListDiario(DateTime Fecha, int DiffDias, List<Diario> ListDiario)
        {
            // Appends to the caller's list and returns that same instance. For example, DiffDias =
            // 2 adds three entries; a negative DiffDias adds none.
            try
            {
                for (int Dia = 0; Dia <= DiffDias; Dia++)
                {
                    ListDiario.Add(new Diario(Fecha));
                    Fecha = Fecha.AddDays(1);
                }
                return ListDiario;
            }
            catch (Exception exc)
            {
                throw new Exception("CargarListDiario: " + exc.Message);
            }

        }

        /// <summary>
        /// Serie de Fechas
        /// </summary>
        /// <param name="Fecha"></param>
        /// <param name="DiffDias"></param>
        /// <returns></returns>
        private List<Diario> CargarListDiario(DateTime Fecha, int DiffDias)
        {
            // Same series as the overload above, but in a fresh list.
            try
            {
                var ListDiario = new List<Diario>();

                for (int Dia = 0; Dia <= DiffDias; Dia++)
                {
                    ListDiario.Add(new Diario(Fecha));
                    Fecha = Fecha.AddDays(1);
                }
                return ListDiario;
            }
            catch (Exception exc)
            {
                throw new Exception("CargarListDiario: " + exc.Message);
            }

        }
        /// <summary>
        /// Returns the per-day records of the data layer's own connection. CargarConteoMetadatos
        /// reads them through CLS_SatCfdiDiario_BAL instead.
        /// </summary>
        private List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            return MetadatosSATDAL.GetEntityObjectByRank(InitialDate, FinalDate);
        }

        /// <summary>
        /// Carga los conteos de los registros Guardados
        /// </summary>
        /// <param name="FechaInicial"></param>
        /// <param name="FechaFinal"></param>
        /// <param name="ListDiario"></param>
        /// <returns></returns>
        private List<Diario> CargarConteoMetadatos(DateTime FechaInicial,
                                                    DateTime FechaFinal,
                                                    String ConnectionString, String RFC,
                                                    List<Diario> ListDiario)
        {
            // Fills the SAT counts on each Diario from per-day records held by
            // CLS_SatCfdiDiario_BAL for the date range. Failures are rethrown with the
            // "CargarConteoMetadatos: " prefix.
            try
            {
                // METADATOS
                List<CLS_MetadatoSAT_Info> ListMetadatos = GetEntityObjectByRankandProject(FechaInicial, FechaFinal, ConnectionString);

                // Reads through the connection string passed in, so the records come from the same
                // database as the company data.
                CLS_SatCfdiDiario_BAL SatCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL() { ConnectionString = ConnectionString};
                List<CLS_SatCfdiDiarioInfo> ListSatCfdi = new List<CLS_SatCfdiDiarioInfo>();
                ListSatCfdi = SatCfdiDiarioBAL.GetEntityObjectByRank(FechaInicial, FechaFinal);
                foreach (Diario idiario in ListDiario)
                {
                    // Reset first, so a day with no records ends as Ninguno even if the list was
                    // filled before.
                    idiario.AnalisisExecutado = Diario.TiposComprobante.Ninguno;
                    // Days are compared by ToShortDateString, so the time part is ignored and both
                    // sides use the current culture's format. Find takes the first match, so extra
                    // records for the same day and kind are not counted.
                    CLS_SatCfdiDiarioInfo SatCfdiEmitidoInfo = ListSatCfdi.Find(x=>x.Fecha.ToShortDateString() == idiario.Fecha.ToShortDateString() && x.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos);
                    CLS_SatCfdiDiarioInfo SatCfdiRecibidoInfo = ListSatCfdi.Find(x => x.Fecha.ToShortDateString() == idiario.Fecha.ToShortDateString() && x.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Recibidos);
                    // A day found only as emitted ends as Emitidos, and one found only as received
                    // ends as Recibidos. A count whose record is missing keeps its previous value,
                    // 0 for a new Diario.
                    if (SatCfdiEmitidoInfo != null && SatCfdiEmitidoInfo.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        idiario.CantidadEmitidosSAT = SatCfdiEmitidoInfo.Cantidad;
                        idiario.AnalisisExecutado = Diario.TiposComprobante.Emitidos;
                    }
                    if (SatCfdiRecibidoInfo != null && SatCfdiRecibidoInfo.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
                    {
                        idiario.CantidadRecibidoSAT = SatCfdiRecibidoInfo.Cantidad;
                        idiario.AnalisisExecutado = Diario.TiposComprobante.Recibidos;
                    }
                    // Found as both kinds, the day is upgraded to Ambos, overriding the Recibidos
                    // set just above.
                    if (SatCfdiEmitidoInfo != null && SatCfdiRecibidoInfo != null)
                    {
                        if (SatCfdiEmitidoInfo.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos && SatCfdiRecibidoInfo.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
                        {
                            idiario.AnalisisExecutado = Diario.TiposComprobante.Ambos;
                        }
                    }
                }

                return ListDiario;
            }
            catch (Exception exc)
            {
                throw new Exception("CargarConteoMetadatos: " + exc.Message);
            }
        }

        private List<Diario> CargarConteodeComprobantes(DateTime FechaInicial, DateTime FechaFinal,
                                                              String RFC,
                                                              String ConnectionString,
                                                              List<Diario> ListDiario)
        {
            // Fills the database counts on each Diario from two per-day tables, one for emitted
            // and one for received, filtered by RFC. Failures are rethrown with a prefix.
            try
            {
                DateTime FechaActual = FechaInicial;

                DataTable dtEmitidosBD = MetadatosSATDAL.ConsultarEmitidosBD(FechaInicial,FechaFinal,RFC,ConnectionString);
                DataTable dtRecibidosBD = MetadatosSATDAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);

                foreach (Diario idiario in ListDiario)
                {
                    // The filter text comes from idiario.Fecha's default string form, so the match
                    // includes its time part. It relies on DataTable.Select reading that text back
                    // as the column's value in the current culture.
                    DataRow[] dtemitidos = dtEmitidosBD.Select(String.Format("Fecha='{0}'", idiario.Fecha));
                    if (dtemitidos.Length > 0)
                    {
                        // The count is read from the second column of the first matching row. A
                        // null or blank value, DBNull included since its text is empty, counts as
                        // 0.
                        idiario.CantidadEmitidosBD = string.IsNullOrWhiteSpace(dtemitidos[0].ItemArray[1].ToString()) ? 0 : Convert.ToInt32(dtemitidos[0].ItemArray[1]);
                    }
                    else
                    {
                        // Set to 0 explicitly, so a day absent from the query ends at 0 even if
                        // the list was filled before.
                        idiario.CantidadEmitidosBD = 0; 
                    }
                    
                    // Same date filter as for emitted documents, on the received table.
                    DataRow[] dtRecibidos = dtRecibidosBD.Select(String.Format("Fecha='{0}'", idiario.Fecha));
                    if (dtRecibidos.Length > 0)
                    {
                        idiario.CantidadRecibidosBD = string.IsNullOrWhiteSpace(dtRecibidos[0].ItemArray[1].ToString()) ? 0 : Convert.ToInt32(dtRecibidos[0].ItemArray[1]);
                    }
                    else
                    {
                        idiario.CantidadRecibidosBD = 0;
                    }

                }
                return ListDiario;
            }
            catch (Exception exc)
            {
                throw new Exception("CargarConteoComprobantes: " + exc.Message);
            }
        }

        #endregion

        #region Template fields
        /// <summary>
        /// Retorna la estructura del libro de metadatos
        /// </summary>
        /// <returns></returns>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            // Puts together the book's description: book info with header table
            // "gMetadatosSATENC", and a template named after the book holding the twelve fields
            // from GetTemplateFieldCollection, stamped with TemplateVersion. Failures are rethrown
            // with the "GetBookStructure: " prefix.
            try
            {
                //Asigno el objeto del libro y el objeto del banco de documento
                CLS_BookInfo BookInfo = new CLS_BookInfo
                {
                    Description = BookName,
                    IsForModule = true,
                    Name = BookName,
                    HeaderTableName = "gMetadatosSATENC"
                };
                //Asigno el objeto del template
                CLS_Template Template = new CLS_Template(BookName)
                {
                    Description = BookName,
                    Fields = GetTemplateFieldCollection(),
                    Version = TemplateVersion
                };
                //Creo el objeto de la estructura del libro y regreso el objeto
                return new CLS_BookStructure(AssemblyName, BookInfo, "MetadatosSAT", Template);
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("GetBookStructure:  {0}", exc.Message));
            }
        }

        public CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            // Each definition string has 14 comma-separated parts, read by position. 0 and 1 are
            // coordinates, 2 is the name, 3 the description, 4 the type and 5 the width/length. 6
            // to 11 are Si/No flags (mandatory, base field, hide, multiline, read-only, email), 12
            // the default value and 13 the section. Any value with a comma would shift every later
            // part.
            CLS_Template_Field_Collection Collection = new CLS_Template_Field_Collection();
            List<string> Fields = new List<string>
            {
                "14,15,UUID,UUID,Texto,50,No,0,No,No,No,No, ,E",
                "14,38,RFCEmisor,RFCEmisor,Texto,50,No,0,No,No,No,No, ,E",
                "268,40,NombreEmisor,NombreEmisor,Texto,500,No,0,No,No,No,No, ,E",
                "14,62,RfcReceptor,RfcReceptor,Texto,50,No,0,No,No,No,No, ,E",
                "269,62,NombreReceptor,NombreReceptor,Texto,500,No,0,No,No,No,No, ,E",
                "12,94,RfcPac,RfcPac,Texto,50,No,0,No,No,No,No, ,E",
                "4,155,FechaCertificacionSat,FechaCertificacionSat,Fecha,50,No,0,No,No,No,No, ,E",
                "10,130,FechaEmision,FechaEmision,Fecha,50,No,0,No,No,No,No, ,E",
                "11,208,Monto,Monto,Numero,50,No,0,No,No,No,No, ,E",
                "11,233,EfectoComprobante,EfectoComprobante,Texto,50,No,0,No,No,No,No, ,E",
                "13,259,Estatus,Estatus,Texto,50,No,0,No,No,No,No, ,E",
                "12,285,FechaCancelacion,FechaCancelacion,Fecha,50,No,0,No,No,No,No, ,E"
            };

            // variables de control
            int InitialTabIndex = 0;
            // TabIndex grows by 5 before each field, so the twelve fields get 5, 10, ... 60, in
            // list order, not in screen order.
            int TabIindexInterval = 5;
            foreach (string Field in Fields)
            {
                CLS_Template_Fields TemplateField = new CLS_Template_Fields();
                string[] sField = Field.Split(',');

                InitialTabIndex += TabIindexInterval;
                // Coordenadas
                TemplateField.Coord_X = Convert.ToInt32(sField[0]);
                TemplateField.Coord_Y = Convert.ToInt32(sField[1]);
                TemplateField.TabIndex = InitialTabIndex;

                // Definicion
                TemplateField.FieldName = sField[2];
                TemplateField.Description = sField[3];

                // TIPO
                switch (sField[4])
                {
                    case "Texto":
                        TemplateField.FieldType = "TEXTO";
                        break;
                    case "Clave":
                        TemplateField.FieldType = "CLAVE";
                        break;
                    case "Numero":
                        TemplateField.FieldType = "NUMERO";
                        // Numeric fields also get an empty Letter.
                        TemplateField.Letter = "";
                        break;
                    case "Fecha":
                        TemplateField.FieldType = "FECHA";
                        break;
                    case "Archivo":
                        TemplateField.FieldType = "ARCHIVO";
                        break;
                    case "SINO":
                        TemplateField.FieldType = "SINO";
                        break;
                }
                // The display width is kept between 112 and 500. For example, 50 becomes 112, 200
                // stays 200, and 600 becomes 500.
                TemplateField.Width = Convert.ToInt32(sField[5]) > 112 ? Convert.ToInt32(sField[5]) > 500 ? 500 : Convert.ToInt32(sField[5]) : 112; // Se define el maximo, minimo y intermedio
                // Unlike Width, Length keeps the raw value, such as 50 or 500. A "0" leaves Length
                // at its default.
                if (sField[5] != "0") { TemplateField.Length = Convert.ToInt32(sField[5]); }
                // Only the exact text "Si" turns a flag on; "No" or anything else leaves it false.
                TemplateField.isMandatory = sField[6] == "Si";
                // A "0" leaves BaseField at its default, which is the case for every definition in
                // this list.
                if (sField[7] != "0") { TemplateField.BaseField = Convert.ToInt32(sField[7]); }
                TemplateField.Hide = sField[8] == "Si";
                TemplateField.MultiLine = sField[9] == "Si";
                TemplateField.Read_Only = sField[10] == "Si";
                TemplateField.IsEmail = sField[11] == "Si";
                // Kept verbatim, so every field here gets a single space as its default value.
                TemplateField.DefaultValue = sField[12];
                // Only "E" or "D" sets SectionType and ActualizaChecka. Any other value leaves
                // both at their defaults.
                if (sField[13] == "E")
                {
                    TemplateField.SectionType = 'E';
                    TemplateField.ActualizaChecka = true;
                }
                else if (sField[13] == "D")
                {
                    TemplateField.SectionType = 'D';
                    TemplateField.ActualizaChecka = true;
                }
                Collection.Add(TemplateField);
            }

            return Collection;
        }
        #endregion

        #region CLASES
        /// <summary>
        /// One calendar day of comparison: counts as reported by SAT and as found in the database,
        /// plus which SAT kinds were found for that day.
        /// </summary>
        public class Diario
        {
            /// <summary>
            /// All counts start at 0 and all kinds at Ninguno, so later stages only need to set
            /// what they find.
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

            /// <summary>
            /// The numbers run from 0 to 3. Ambos is assigned directly, not built by combining
            /// Emitidos and Recibidos.
            /// </summary>
            public enum TiposComprobante
            {
                Ninguno = 0,
                Emitidos = 1,
                Recibidos = 2,
                Ambos = 3,
            }

            /// <summary>
            /// Carries the time part of the start date; the date matching in the loading stages
            /// depends on it.
            /// </summary>
            public DateTime Fecha { get; set; }

            // Se utiliza para el analisis
            public Int32 CantidadEmitidosSAT { get; set; }
            /// <summary>
            /// Filled by CargarConteoMetadatos from the per-day SAT records.
            /// </summary>
            public Int32 CantidadRecibidoSAT { get; set; }
            
            // Se utiliza para la generacion
            public Int32 CantidadEmitidosBD { get; set; }
            /// <summary>
            /// Filled by CargarConteodeComprobantes from the database queries.
            /// </summary>
            public Int32 CantidadRecibidosBD { get; set; }

            /// <summary>
            /// Which SAT kinds were found for the day. The master table gives status 1 only for
            /// Ambos with equal totals.
            /// </summary>
            public Diario.TiposComprobante AnalisisExecutado { get; set; }
            public Diario.TiposComprobante Actualizado { get; set; }
            public Diario.TiposComprobante MasQuinientos { get; set; }
        }
        #endregion
    }
}
