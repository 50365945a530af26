/*
 * Loads SAT invoice metadata into the database and compares, day by day, the counts SAT reports
 * with the counts found in the database. An import runs FileToTable first, which parses a
 * pipe-delimited file into the shared TablaTemporal. ImportMetadata then opens one connection,
 * creates a temporary table through CreateBookTemp, fills it with InsertTable and hands it to a
 * stored procedure. GetListDiariobyFechas builds one Diario per day and fills it with SAT daily
 * counts and then database counts. GetBookStructure and GetTemplateFieldCollection describe the
 * book's twelve fields, and most other public methods wrap the data-access object with a
 * method-name prefix on errors.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.EVRERA.DataAccess;
using System.IO;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using System.Reflection;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Instances keep state between calls: TablaTemporal holds every row parsed so far, so one
    /// instance used for two files carries the rows of both.
    /// </summary>
    public class CLS_PHPMetadatos_BAL
    {
        /// <summary>
        /// Serves as the book looked up for its template, part of the temporary table name, the
        /// book argument of the procedure and the name of the template built in GetBookStructure.
        /// </summary>
        public const string BookName = "gPHPMetadatosSAT";
        /// <summary>
        /// Built once in the constructor from the connection string chosen there, while
        /// ImportMetadata and CreateBookTemp read the ConnectionString property when they run, so
        /// changing the property later affects only those two paths.
        /// </summary>
        CLS_PHPMetadatos_DAL PHPMetadatosDAL;
        /// <summary>
        /// Version stamped on the template that GetBookStructure builds.
        /// </summary>
        string TemplateVersion = "1.0.0.0";
        public string ConnectionString { get; set; }
        /// <summary>
        /// Filled by FileToTable; its columns are added on first use and its rows are never cleared
        /// here, so repeated calls append.
        /// </summary>
        public DataTable TablaTemporal = new DataTable();

        public CLS_PHPMetadatos_BAL(string ConnectionString = "")
        {
            // A null, empty or whitespace-only argument falls back to the system connection string
            // from CONFIG.
            if (!string.IsNullOrWhiteSpace(ConnectionString))
                this.ConnectionString = ConnectionString;
            else
                this.ConnectionString = CONFIG.SystemConnectionString;
            PHPMetadatosDAL = new CLS_PHPMetadatos_DAL(this.ConnectionString);
        }

        public CLS_PHPMetadatos_Info GetEntityObject(int Id)
        {
            try
            {
                CLS_PHPMetadatos_Info _Info = PHPMetadatosDAL.GetEntityObject(Id);
                // A returned object whose Id is zero or less counts as not found, so callers only
                // need a null check.
                return (_Info != null && _Info.Id > 0 ? _Info : null);
            }
            catch (Exception ex)
            {
                // Only the message is carried over; the original exception type, stack trace and
                // inner exception are not passed on.
                throw new Exception(ex.Message);
            }
        }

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
        /// An Id of 0 marks a new record and is inserted; any other Id, negative ones included,
        /// goes to Update. A null argument returns 0 without touching the database, and otherwise
        /// the result is whatever Insert or Update returns.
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

        public int Delete(int Id)
        {
            return PHPMetadatosDAL.Delete(Id);
        }

        //Method working with temporal table
        void CargarEstructuraTabla()
        {
            // Thirteen columns: "No" holds the 1-based line number from the file, and the other
            // twelve match, in order, the twelve pipe-separated values of a line and the names
            // mapped in InsertTable. Columns without a type are strings, the three dates are
            // DateTime and Monto is double.
            TablaTemporal.Columns.Add("No", typeof(int));
            TablaTemporal.Columns.Add("UUID");
            TablaTemporal.Columns.Add("RFCEmisor");
            TablaTemporal.Columns.Add("NombreEmisor");
            TablaTemporal.Columns.Add("RfcReceptor");
            TablaTemporal.Columns.Add("NombreReceptor");
            TablaTemporal.Columns.Add("RfcPac");
            TablaTemporal.Columns.Add("FechaEmision", typeof(DateTime));
            TablaTemporal.Columns.Add("FechaCertificacionSat", typeof(DateTime));
            TablaTemporal.Columns.Add("Monto", typeof(double));
            TablaTemporal.Columns.Add("EfectoComprobante");
            TablaTemporal.Columns.Add("Estatus");
            TablaTemporal.Columns.Add("FechaCancelacion", typeof(DateTime));
        }

        /// <summary>
        /// Reads the whole file into memory and keeps only lines that split into exactly 12 values
        /// on '|'; other lines, blank ones included, are skipped without error. Values are placed
        /// by position, not by header, so a header line with 12 values would reach the date
        /// conversion and make the method throw.
        /// </summary>
        public DataTable FileToTable(string path)
        {
            try
            {
                // The structure is built only the first time, so a later call reuses the columns
                // and adds to the rows already present.
                if (TablaTemporal.Columns.Count < 1) CargarEstructuraTabla();
                DataRow dr; string[] s = File.ReadAllLines(path); string[] d;
                for (int i = 0; i < s.Length; i++)
                {
                    d = s[i].Split('|');
                    if (d.Length == 12)
                    {
                        dr = TablaTemporal.NewRow();
                        dr[0] = i + 1;
                        dr[1] = d[0];
                        dr[2] = d[1];
                        dr[3] = d[2];
                        dr[4] = d[3];
                        dr[5] = d[4];
                        dr[6] = d[5];
                        // Dates and the amount are parsed with the current culture, and any value
                        // that fails to convert aborts the rest of the file through the catch
                        // below, leaving the rows already added in TablaTemporal.
                        dr[7] = Convert.ToDateTime(d[6]);
                        dr[8] = Convert.ToDateTime(d[7]);
                        // The currency sign and thousands separators are removed first, so
                        // "$1,234.50" becomes "1234.50" before conversion in a culture that uses
                        // '.' for decimals.
                        dr[9] = Convert.ToDouble(d[8].Replace("$", "").Replace(",", ""));
                        dr[10] = d[9];
                        dr[11] = d[10];
                        // A blank cancellation date leaves the column as DBNull instead of failing
                        // the conversion.
                        if (!string.IsNullOrWhiteSpace(d[11]))
                            dr[12] = Convert.ToDateTime(d[11]);
                        TablaTemporal.Rows.Add(dr);
                    }
                }
                return TablaTemporal;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("FileToTable: {0}", ex.Message));
            }
        }

        //"Ebook" invoca a la SP "SP_BulkInsertToTables"
        //Crea estr. de tabla de acuerdo a la entidad y pasa como parámetro al SP "SP_BulkInsertToTables"
        public DataTable ImportMetadata(DataTable data)
        {
            // All three steps share this one connection because the table name starts with '#',
            // which makes it a local temporary table visible only to the session that created it.
            // The data table is returned unchanged.
            SqlConnection connection = null;
            try
            {
                connection = new SqlConnection(ConnectionString);
                connection.Open();
                // Millisecond only ranges from 0 to 999, giving names such as
                // "#TEMP_gPHPMetadatosSAT_417".
                string DestinationTableTemp = string.Format("#TEMP_{0}_{1}", BookName, DateTime.Now.Millisecond);
                // This must run before InsertTable, because the bulk copy needs the destination
                // table to exist and the returned column list is also passed to the procedure.
                string FieldNameCollection = CreateBookTemp(BookName, DestinationTableTemp, ref connection, data);
                if (string.IsNullOrWhiteSpace(FieldNameCollection))
                    throw new Exception("FIELDS NO ENCONTRADOS");

                // InsertTable reports failure as a returned message rather than an exception, so
                // it is turned into one here.
                string errormessage1 = InsertTable(data, DestinationTableTemp, ref connection);

                if (!string.IsNullOrWhiteSpace(errormessage1))
                    throw new Exception(errormessage1);

                // Single quotes in the user's initials are doubled so the value stays inside its
                // quoted literal in the EXEC text.
                string iniciales = Convert.ToString(GLOBAL.gUsuario.Iniciales).Replace("'", "''");
                DataTable tabledata = SqlHelper.ExecuteDatatable(string.Format("EXEC [dbo].[SP_BulkInsertToTables] '{0}', '{1}', '{2}', '{3}', 'UUID', {4}", iniciales, DestinationTableTemp, BookName, FieldNameCollection, true), connection, 600);

                // A non-empty ERRORMESSAGE returned by the procedure is raised as an exception, so
                // import errors reported this way reach the caller.
                if (tabledata != null && tabledata.Rows.Count > 0)
                {
                    if (!string.IsNullOrEmpty(tabledata.Rows[0]["ERRORMESSAGE"].ToString()))
                    {
                        throw new Exception(tabledata.Rows[0]["ERRORMESSAGE"].ToString());
                    }
                }
                connection.Close();
                if (connection != null) connection.Dispose();

                return data;
            }
            catch (Exception ex)
            {
                // Every failure, including one reported by the procedure, reaches the caller with
                // the "ImportMetadata: " prefix, and the finally block disposes the connection on
                // every path.
                throw new Exception("ImportMetadata: " + ex.Message);
            }
            finally
            {
                if (connection != null) connection.Dispose();
            }
        }

        /// <summary>
        /// A null table or an empty destination name returns an empty string, which the caller
        /// reads as success. Each of the twelve mappings needs a source column of that name in dt
        /// and a destination column of that name in the table. The "No" column is not mapped and is
        /// not copied.
        /// </summary>
        public string InsertTable(DataTable dt, string DestinationTable, ref SqlConnection connection)
        {
            if (dt == null) return string.Empty;
            if (string.IsNullOrEmpty(DestinationTable)) return string.Empty;

            using (SqlBulkCopy sb = new SqlBulkCopy(connection))
            {
                try
                {
                    sb.ColumnMappings.Add("UUID", "UUID");
                    sb.ColumnMappings.Add("RFCEmisor", "RFCEmisor");
                    sb.ColumnMappings.Add("NombreEmisor", "NombreEmisor");
                    sb.ColumnMappings.Add("RfcReceptor", "RfcReceptor");
                    sb.ColumnMappings.Add("NombreReceptor", "NombreReceptor");
                    sb.ColumnMappings.Add("RfcPac", "RfcPac");
                    sb.ColumnMappings.Add("FechaEmision", "FechaEmision");
                    sb.ColumnMappings.Add("FechaCertificacionSat", "FechaCertificacionSat");
                    sb.ColumnMappings.Add("Monto", "Monto");
                    sb.ColumnMappings.Add("EfectoComprobante", "EfectoComprobante");
                    sb.ColumnMappings.Add("Estatus", "Estatus");
                    sb.ColumnMappings.Add("FechaCancelacion", "FechaCancelacion");
                    // BulkCopyTimeout is in seconds, so 28000 allows almost eight hours (28000 /
                    // 3600 is about 7.8).
                    sb.BulkCopyTimeout = 28000;
                    sb.DestinationTableName = DestinationTable;
                    sb.WriteToServer(dt);
                }
                catch (Exception ex)
                {
                    // The error is returned as text for the caller to handle, and the using block
                    // still disposes the bulk copy.
                    return ex.Message;
                }
            }
            return string.Empty;
        }

        /// <summary>
        /// Builds a CREATE TABLE from the stored template of BookName. A column of data gets a
        /// table column only when its name is a template field in section 'E', and its SQL type
        /// follows the field type. Returns the field names joined by commas, in data's column
        /// order, for the procedure call.
        /// </summary>
        public string CreateBookTemp(string BookName, string TableNameTemp, ref SqlConnection connection, DataTable data)
        {
            List<string> fieldsCustom = new List<string>();
            List<string> FieldNameTemp = new List<string>();
            // The template is reached through the book's TemplateId, so the stored template, not
            // GetTemplateFieldCollection, decides which columns exist.
            int templateId = new CLS_Book() { ConnectionString = ConnectionString }.GetBook(BookName).TemplateId;
            CLS_Template template = new CLS_Template(templateId, ConnectionString) { ConnectionString = ConnectionString };

            if (template == null) return string.Empty;

            DataColumnCollection columns = data.Columns;
            foreach (DataColumn dc in columns)
            {
                if (template.Fields.Contains(dc.ColumnName))
                {
                    CLS_Template_Fields tff = template.Fields.GetField(dc.ColumnName, 'E');
                    if (tff == null) { continue; }

                    FieldNameTemp.Add(tff.FieldName);//FIELD_NAME

                    // Key, text and file fields become nvarchar(MAX), numbers become float, dates
                    // become datetime and yes/no fields become bit.
                    switch (tff.FieldType.ToUpper())
                    {
                        case "CLAVE":
                        case "TEXTO":
                        case "ARCHIVO":
                            fieldsCustom.Add(string.Format("{0} nvarchar({1})", tff.FieldName, "MAX"));
                            break;
                        case "NUMERO":
                            fieldsCustom.Add(string.Format("{0} float", tff.FieldName));
                            break;
                        case "FECHA":
                            fieldsCustom.Add(string.Format("{0} datetime", tff.FieldName));
                            break;
                        case "SINO":
                            fieldsCustom.Add(string.Format("{0} bit", tff.FieldName));
                            break;
                    }
                }
            }

            // Runs on the passed connection, which ImportMetadata keeps open so the temporary
            // table lives until that connection closes.
            string queryTableCreate = string.Format("CREATE TABLE [dbo].[{0}] ({1});", TableNameTemp, string.Join(",", fieldsCustom));
            SqlHelper.ExecuteNonQuery(queryTableCreate, connection, null, 0);
            return string.Join(",", FieldNameTemp);
        }

        /// <summary>
        /// Produces one Diario per calendar day in the range, filled in three steps that must stay
        /// in this order: build the days, add the SAT counts, then add the database counts.
        /// CallBack gets a SHOWSPLASH message before each step and must not be null.
        /// builderconnection serves the company lookup and both counting steps.
        /// </summary>
        public List<Diario> GetListDiariobyFechas(DateTime FechaInicial, DateTime FechaFinal, string builderconnection, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                if (FechaInicial > FechaFinal) throw new Exception("La Fecha Inicial no puede ser mayor a la Fecha Final");
                List<Diario> ListDiario = new List<Diario>();
                DateTime Fecha = FechaInicial;
                // Days drops partial days. From 1 Jan 00:00 to 3 Jan 00:00 it gives 2, and the
                // inclusive loop yields three entries. From 1 Jan 18:00 to 3 Jan 06:00 it gives 1,
                // which yields only two entries, 1 Jan and 2 Jan, both at 18:00.
                int DiffDias = (FechaFinal - FechaInicial).Days;

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Cargando listas..."
                });

                ListDiario = CargarListDiario(Fecha, DiffDias, ListDiario);

                // REALIZAR EL CONTEO
                CLS_CompaniaBAL compBAL = new CLS_CompaniaBAL() { ConnectionString = builderconnection };
                CLS_CompaniaInfo compInfo = compBAL.GetCompaniaInfo();

                // Both counting steps receive the company RFC, so the method stops here when no
                // company is configured.
                if (compInfo == null) throw new Exception("No se ha configurado los datos de la empresa");

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Realizando conteo de metadatos.."
                });

                // Conteo metadatos SAT
                ListDiario = CargarConteoMetadatos(FechaInicial, FechaFinal, builderconnection, compInfo.Rfc, ListDiario);

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento",
                    MssgDet = "Realizando conteo de comprobantes"
                });

                // Conteo Comprobantes BD
                ListDiario = CargarConteodeComprobantes(FechaInicial, FechaFinal, compInfo.Rfc, builderconnection, ListDiario);

                return ListDiario;
            }
            catch (Exception ex)
            {
                // Inner methods add their own prefix, so messages stack, for example
                // "GetListDiariobyFechas: CargarConteoMetadatos: ...".
                throw new Exception("GetListDiariobyFechas: " + ex.Message);
            }
        }

        public DataTable ConsultarEmitidosBD(DateTime FechaInicial, DateTime FechaFinal, string RFC, string BuilderConneccion)
        {
            return PHPMetadatosDAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, RFC, BuilderConneccion);
        }

        public DataTable ConsultarRecibidosBD(DateTime FechaInicial, DateTime FechaFinal, string RFC, string BuilderConneccion)
        {
            return PHPMetadatosDAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, BuilderConneccion);
        }

        /// <summary>
        /// Builds a two-table DataSet linked by Fecha. The first table has one summary row per day
        /// with totals, a status and the matching request, and the second has one detail row per
        /// day with the four counts. Status is 1 only when the SAT and database totals are equal
        /// and both SAT types were counted for that day.
        /// </summary>
        private DataSet generarRecomendacioneswithAcciones(List<Diario> _Datos, DataTable dtSolicitudInfoEstatus, DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                DataTable tdReporte = new DataTable();
                tdReporte.Columns.Add("Fecha", typeof(DateTime));
                tdReporte.Columns.Add("SAT", typeof(int));
                tdReporte.Columns.Add("BD", typeof(int));
                tdReporte.Columns.Add("Status", typeof(int));
                tdReporte.Columns.Add("Mes", typeof(string));
                tdReporte.Columns.Add("Msj", typeof(string));
                tdReporte.Columns.Add("Accion", typeof(string));
                tdReporte.Columns.Add("idsolicitud", typeof(string));

                DataTable ReportSubDetail = new DataTable();
                ReportSubDetail.Columns.Add("Fecha", typeof(DateTime));
                ReportSubDetail.Columns.Add("EmitidoSAT", typeof(int));
                ReportSubDetail.Columns.Add("RecibidoSAT", typeof(int));
                ReportSubDetail.Columns.Add("EmitidosBD", typeof(int));
                ReportSubDetail.Columns.Add("RecibidosBD", typeof(int));
                ReportSubDetail.Columns.Add("Msj5");
                ReportSubDetail.Columns.Add("+500", typeof(short));

                // Row and Row2 index two consecutive rows of dtSolicitudInfoEstatus whose
                // FechaInicial values bound a half-open interval [start, end), and Tmp walks the
                // day rows. The table needs at least two rows, since index 1 is read before the
                // loop.
                int Row = 0;
                int Row2 = 1;
                int Tmp = 0;
                int iSAT = 0;
                int iBD = 0;

                foreach (Diario item in _Datos)
                {
                    iSAT = item.CantidadEmitidosSAT + item.CantidadRecibidoSAT;
                    iBD = item.CantidadEmitidosBD + item.CantidadRecibidosBD;

                    DataRow row = tdReporte.NewRow();
                    row["Status"] = 0;
                    row["Fecha"] = item.Fecha;
                    row["SAT"] = iSAT;
                    row["BD"] = iBD;
                    // "MM" gives a two-digit month, such as "03" for March.
                    row["Mes"] = item.Fecha.ToString("MM");
                    if (iSAT == iBD && item.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                    {
                        row["Status"] = 1;
                    }
                    tdReporte.Rows.Add(row);

                    DataRow row2 = ReportSubDetail.NewRow();
                    row2["Fecha"] = item.Fecha;
                    row2["EmitidoSAT"] = item.CantidadEmitidosSAT;
                    row2["RecibidoSAT"] = item.CantidadRecibidoSAT;
                    row2["EmitidosBD"] = item.CantidadEmitidosBD;
                    row2["RecibidosBD"] = item.CantidadRecibidosBD;
                    ReportSubDetail.Rows.Add(row2);
                }

                var dtInitial = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[Row]["FechaInicial"]);
                var dtFinal = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[Row2]["FechaInicial"]);
                if (tdReporte.Rows.Count > 0)
                {
                    // A day must fall inside the current interval before Tmp moves on. Days arrive
                    // in ascending order from CargarListDiario, so the interval only moves
                    // forward. For example, with starts of 1, 5 and 9 Jan and a day of 6 Jan, [1,
                    // 5) misses, both indexes advance, and [5, 9) matches.
                    do
                    {
                        dtInitial = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[Row]["FechaInicial"]);
                        dtFinal = Convert.ToDateTime(dtSolicitudInfoEstatus.Rows[Row2]["FechaInicial"]);
                        var dtCalendar = Convert.ToDateTime(tdReporte.Rows[Tmp]["Fecha"]);
                        if (dtFinal.Date > dtCalendar.Date && dtCalendar.Date >= dtInitial.Date)
                        {
                            // A day that is already reconciled keeps an empty Accion but still
                            // gets the request id.
                            if (Convert.ToInt32(tdReporte.Rows[Tmp]["Status"]) != 1)
                            {
                                tdReporte.Rows[Tmp]["Accion"] = Enum.GetName(
                                typeof(CLS_SolicitudInfo.Estatus),
                                Convert.ToInt32(dtSolicitudInfoEstatus.Rows[Row]["EstatusAuditanet"])
                                );
                            }
                            tdReporte.Rows[Tmp]["idsolicitud"] = dtSolicitudInfoEstatus.Rows[Row]["idsolicitud"];
                            Tmp++;
                        }
                        else
                        {
                            // When the start row's actions is "Procesando", only the end moves,
                            // which widens the interval while keeping that request's start and id;
                            // otherwise both indexes move to the next pair. A day outside every
                            // interval pushes Row2 past the last row, and the resulting index
                            // error is rethrown below with its stack trace.
                            if (dtSolicitudInfoEstatus.Rows[Row]["actions"].ToString() == "Procesando")
                                Row2 += 1;
                            else { Row += 1; Row2 += 1; }
                        }
                    }
                    while (Tmp < tdReporte.Rows.Count);
                }

                var ds = new DataSet();
                ds.Tables.Add(tdReporte);
                ds.Tables.Add(ReportSubDetail);

                // The last argument, false, creates the relation without constraints.
                DataRelation relation = new DataRelation("Detalles",
                tdReporte.Columns["Fecha"],
                ReportSubDetail.Columns["Fecha"], false);

                ds.Relations.Add(relation);
                return ds;
            }
            catch (Exception ex)
            {
                throw new Exception("generarRecomendacioneswithAcciones: " + ex.Message + " | " + ex.StackTrace);
            }
        }

        public List<CLS_PHPMetadatos_Info> GetEntityObjectByRankandProject(DateTime InitialDate, DateTime FinalDate, string builderconnection)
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

        public List<CLS_PHPMetadatos_Info> GetEntityObjectByRankFechas(DateTime InitialDate, DateTime FinalDate)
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

        public DataTable GetMetadatosByFechas(DateTime FechaInicial, DateTime FechaFinal)
        {
            return PHPMetadatosDAL.GetMetadatosByFechas(FechaInicial, FechaFinal);
        }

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

        public string getConnectionMinetraCorp(int projectID)
        {
            return PHPMetadatosDAL.getConnectionMinetraCorp(projectID);
        }

        /// <summary>
        /// Unlike the other wrappers, "throw;" lets the original exception and its stack trace pass
        /// through unchanged.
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

        /// <summary>
        /// Appends DiffDias + 1 days, starting at Fecha, to the given list and returns that same
        /// list. A DiffDias of 0 adds one day and a negative value adds none. Every entry keeps
        /// Fecha's time of day.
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
                throw new Exception("CargarListDiario: " + ex.Message);
            }
        }

        /// <summary>
        /// Same stepping as the overload above, but it starts from a new list on each call.
        /// </summary>
        private List<Diario> CargarListDiario(DateTime Fecha, int DiffDias)
        {
            try
            {
                List<Diario> listDiario = new List<Diario>();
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
            return PHPMetadatosDAL.GetEntityObjectByRank(InitialDate, FinalDate);
        }

        /// <summary>
        /// For each day, finds the SAT daily record of each type whose date prints the same under
        /// ToShortDateString, so the time of day is ignored, and copies its Cantidad. Only the
        /// first match per type is used. AnalisisExecutado ends as Ninguno, Emitidos, Recibidos or
        /// Ambos depending on which records were found.
        /// </summary>
        private List<Diario> CargarConteoMetadatos(DateTime FechaInicial, DateTime FechaFinal, string ConnectionString, string RFC, List<Diario> ListDiario)
        {
            try
            {
                List<CLS_PHPMetadatos_Info> MetadatosBD = GetEntityObjectByRankandProject(FechaInicial, FechaFinal, ConnectionString);
                CLS_SatCfdiDiario_BAL satCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL() { ConnectionString = ConnectionString };
                List<CLS_SatCfdiDiarioInfo> SatCfdiDiario = new List<CLS_SatCfdiDiarioInfo>();
                SatCfdiDiario = satCfdiDiarioBAL.GetEntityObjectByRank(FechaInicial, FechaFinal);

                foreach (Diario item in ListDiario)
                {
                    // Reset first so that a list counted before does not keep an old result. A
                    // count whose type has no record is not reset and keeps its previous value,
                    // which is zero for a fresh Diario.
                    item.AnalisisExecutado = Diario.TiposComprobante.Ninguno;
                    CLS_SatCfdiDiarioInfo infoE = SatCfdiDiario.Find(x => x.Fecha.ToShortDateString() == item.Fecha.ToShortDateString() && x.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos);
                    CLS_SatCfdiDiarioInfo infoR = SatCfdiDiario.Find(x => x.Fecha.ToShortDateString() == item.Fecha.ToShortDateString() && x.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Recibidos);

                    if (infoE != null)
                    {
                        if (infoE.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                        {
                            item.CantidadEmitidosSAT = infoE.Cantidad;
                            item.AnalisisExecutado = Diario.TiposComprobante.Emitidos;
                        }
                    }
                    if (infoR != null)
                    {
                        if (infoR.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
                        {
                            item.CantidadRecibidoSAT = infoR.Cantidad;
                            // When both records exist, this briefly becomes Recibidos and is then
                            // set to Ambos below.
                            item.AnalisisExecutado = Diario.TiposComprobante.Recibidos;
                        }
                    }

                    if (infoE != null && infoR != null)
                    {
                        if (infoE.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos && infoR.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
                        {
                            item.AnalisisExecutado = Diario.TiposComprobante.Ambos;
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
        /// Queries the emitted and received totals once for the whole range, then matches each day
        /// with DataTable.Select on Fecha. The count comes from the second column of the first
        /// matching row, and a blank value or no matching row gives 0.
        /// </summary>
        private List<Diario> CargarConteodeComprobantes(DateTime FechaInicial, DateTime FechaFinal, string RFC, string ConnectionString, List<Diario> ListDiario)
        {
            try
            {
                DateTime Fecha = FechaInicial;
                DataTable EmitidosBD = PHPMetadatosDAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);
                DataTable RecibidosBD = PHPMetadatosDAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);

                foreach (var item in ListDiario)
                {
                    // item.Fecha goes into the filter in its default ToString form, time of day
                    // included.
                    DataRow[] datoEmitido = EmitidosBD.Select(string.Format("Fecha='{0}'", item.Fecha));
                    if (datoEmitido.Length > 0)
                    {
                        item.CantidadEmitidosBD = string.IsNullOrWhiteSpace(datoEmitido[0].ItemArray[1].ToString()) ?
                            0 : Convert.ToInt32(datoEmitido[0].ItemArray[1]);
                    }
                    else
                    {
                        item.CantidadEmitidosBD = 0;
                    }

                    DataRow[] datoRecibido = RecibidosBD.Select(string.Format("Fecha='{0}'", item.Fecha));
                    if (datoRecibido.Length > 0)
                    {
                        item.CantidadRecibidosBD = string.IsNullOrWhiteSpace(datoRecibido[0].ItemArray[1].ToString()) ?
                            0 : Convert.ToInt32(datoRecibido[0].ItemArray[1]);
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
        /// Describes the book with header table "gPHPMetadatosSATENC" and a template named
        /// BookName, carrying the fields from GetTemplateFieldCollection and TemplateVersion.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                CLS_BookInfo BookInfo = new CLS_BookInfo() { Description = BookName, IsForModule = true, Name = BookName, HeaderTableName = "gPHPMetadatosSATENC" };
                CLS_Template Template = new CLS_Template(BookName) { Description = BookName, Fields = GetTemplateFieldCollection(), Version = TemplateVersion };
                return new CLS_BookStructure(AssemblyName, BookInfo, BookName, Template);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetBookStructure:  {0}", ex.Message));
            }
        }

        /// <summary>
        /// Each string holds 14 comma-separated values read by position: X, Y, field name,
        /// description, type, length, mandatory, base field, hidden, multiline, read-only, e-mail,
        /// default value and section. Values therefore cannot contain commas, and "Si" is the only
        /// text that turns a flag on.
        /// </summary>
        public CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            CLS_Template_Field_Collection tfc = new CLS_Template_Field_Collection();
            List<string> Fields = new List<string>
            {
              @"14,15,UUID,UUID,Texto,50,No,0,No,No,No,No, ,E",
              @"14,38,RFCEmisor,RFCEmisor,Texto,50,No,0,No,No,No,No, ,E" ,
              @"268,40,NombreEmisor,NombreEmisor,Texto,500,No,0,No,No,No,No, ,E" ,
              @"14,62,RfcReceptor,RfcReceptor,Texto,50,No,0,No,No,No,No, ,E" ,
              @"269,62,NombreReceptor,NombreReceptor,Texto,500,No,0,No,No,No,No, ,E" ,
              @"12,94,RfcPac,RfcPac,Texto,50,No,0,No,No,No,No, ,E" ,
              @"4,155,FechaCertificacionSat,FechaCertificacionSat,Fecha,50,No,0,No,No,No,No, ,E" ,
              @"10,130,FechaEmision,FechaEmision,Fecha,50,No,0,No,No,No,No, ,E" ,
              @"11,208,Monto,Monto,Numero,50,No,0,No,No,No,No, ,E" ,
              @"11,233,EfectoComprobante,EfectoComprobante,Texto,50,No,0,No,No,No,No, ,E" ,
              @"13,259,Estatus,Estatus,Texto,50,No,0,No,No,No,No, ,E" ,
              @"12,285,FechaCancelacion,FechaCancelacion,Fecha,50,No,0,No,No,No,No, ,E" 
            };
            int TabIndex = 0;
            int TIOffset = 5;
            foreach (var item in Fields)
            {
                CLS_Template_Fields tf = new CLS_Template_Fields();
                string[] parameters = item.Split(',');

                // TabIndex grows by 5 before use, so the fields get 5, 10, ... 60 in list order.
                TabIndex += TIOffset;
                tf.Coord_X = Convert.ToInt32(parameters[0]);
                tf.Coord_Y = Convert.ToInt32(parameters[1]);
                tf.TabIndex = TabIndex;
                tf.FieldName = parameters[2];
                tf.Description = parameters[3];

                // A type that matches none of these cases leaves FieldType unset, and "Numero"
                // also clears Letter.
                switch (parameters[4])
                {
                    case "Texto": tf.FieldType = "TEXTO"; break;
                    case "Clave": tf.FieldType = "CLAVE"; break;
                    case "Numero":
                        tf.FieldType = "NUMERO";
                        tf.Letter = "";
                        break;
                    case "Fecha": tf.FieldType = "FECHA"; break;
                    case "Archivo": tf.FieldType = "ARCHIVO"; break;
                    case "SINO": tf.FieldType = "SINO"; break;
                }
                // Width is the length clamped to 112..500: 50 gives 112, 500 stays 500 and 800
                // would give 500.
                tf.Width = Convert.ToInt32(parameters[5]) > 112 ?
                    (Convert.ToInt32(parameters[5]) > 500 ? 500 : Convert.ToInt32(parameters[5])) :
                    112;

                // A length of "0" leaves Length at its default, and a base field of "0" below does
                // the same for BaseField.
                if (parameters[5] != "0") { tf.Length = Convert.ToInt32(parameters[5]); }

                tf.isMandatory = (parameters[6] == "Si" ? 1 : 0) != 0;

                if (parameters[7] != "0") { tf.BaseField = Convert.ToInt32(parameters[7]); }

                tf.Hide = (parameters[8] == "Si" ? 1 : 0) != 0;
                tf.MultiLine = (parameters[9] == "Si" ? 1 : 0) != 0;
                tf.Read_Only = (parameters[10] == "Si" ? 1 : 0) != 0;
                tf.IsEmail = (parameters[11] == "Si" ? 1 : 0) != 0;
                tf.DefaultValue = parameters[12];

                // Only sections 'E' and 'D' set SectionType and ActualizaChecka. CreateBookTemp
                // asks for fields in section 'E', which all twelve fields here use.
                if (parameters[13] == "E") { tf.SectionType = 'E'; tf.ActualizaChecka = true; }
                else if (parameters[13] == "D") { tf.SectionType = 'D'; tf.ActualizaChecka = true; }

                tfc.Add(tf);
            }

            return tfc;
        }

        /// <summary>
        /// One calendar day of the comparison, holding the SAT emitted and received counts, the
        /// database emitted and received counts, and which SAT types were found. The constructor
        /// starts every count at zero and every status at Ninguno.
        /// </summary>
        public class Diario
        {
            public enum TiposComprobante { Ninguno, Emitidos, Recibidos, Ambos }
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
        }
    }
}
