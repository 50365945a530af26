/*
 * Reads and writes the daily CFDI count records kept in the SAT_CFDI_Diario book, and compares
 * those counts with the documents already stored in the system to build per-day recommendation
 * tables. Writes go through Functions.InsertinBook and UpdateinBook with lists of field values.
 * Reads run SQL against the book's header table, whose name is resolved in the constructor and
 * shared by every query method. The GetData methods build a grid with one Diario per calendar day,
 * overlay the SAT counts and flags from this book, then overlay the emitted and received counts
 * from the ANALISIS_DESCARGADO_MAESTRA report. The generarRecomendaciones variants turn that grid
 * into a DataSet of daily totals, messages and status flags, and the GetRelacionCFDI methods run
 * the two steps in that order.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Helper;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    /// <summary>
    /// Data access for the SAT_CFDI_Diario book. It holds one record per date and comprobante type,
    /// plus the comparison logic that turns those records into recommendations. An instance keeps a
    /// connection string and a resolved header table name, and all SQL reads depend on both.
    /// </summary>
    public class CLS_SatCfdiDiario_DAL
    {
        /// <summary>
        /// Book name passed to every Functions call and to GetHeaderTableName. Changing it points
        /// all reads and writes at a different book.
        /// </summary>
        public const string BookName = "SAT_CFDI_Diario";
        /// <summary>
        /// Used by the constructor to resolve HeaderTableName. GetEntityObjectByRankMultiEmpresa
        /// replaces it with an instance bound to another connection.
        /// </summary>
        public CLS_MAESTRA MaestraDAL;
        /// <summary>
        /// Connection used by the single-company reads and by all inserts and updates. It starts as
        /// CONFIG.SystemConnectionString and can be changed by callers afterwards.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Physical table behind the book. Every SELECT here formats it into the FROM clause, and
        /// an empty value makes those methods throw "No encontré la tabla de encabezado".
        /// </summary>
        private string HeaderTableName;

        /// <summary>
        /// The header table name is looked up once here. A later change to ConnectionString does
        /// not re-resolve it; only GetEntityObjectByRankMultiEmpresa overwrites it.
        /// </summary>
        public CLS_SatCfdiDiario_DAL()
        {
            ConnectionString = CONFIG.SystemConnectionString;
            MaestraDAL = new CLS_MAESTRA();
            // GetHeaderTableName runs on a fresh CLS_MAESTRA whose connection is not set here. The
            // name therefore comes from that class's own default and not from the ConnectionString
            // assigned just above.
            HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
        }

        /// <summary>
        /// Alta de datos de SatCfdiDiario
        /// </summary>
        public int Insert(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            // Insert writes all six data fields, including Cantidad and MasQuinientos.
            // InsertBySolicitud leaves those two out.
            List<CLS_FieldValues> _LstFieldValues;

            // A null argument throws inside the try. The catch then rewraps it, so the caller sees
            // "Insert: No se recibio parametro para agregar.".
            try
            {
                if (CFDIDiarioInfo != null)
                {
                    _LstFieldValues = new List<CLS_FieldValues>();
                    // DateTime.ToString() with no format uses the current culture. The text is
                    // tagged DateValue so that Functions can interpret it as a date.
                    _LstFieldValues.Add(new CLS_FieldValues("Fecha", CFDIDiarioInfo.Fecha.ToString(), FieldType.DateValue));
                    // Enum members are stored as their numeric value, and GetEntityObject turns
                    // that number back into the enum with Enum.Parse.
                    _LstFieldValues.Add(new CLS_FieldValues("TipoComprobante", ((int)CFDIDiarioInfo.TipoComprobante).ToString(), FieldType.NumericValue));
                    _LstFieldValues.Add(new CLS_FieldValues("Cantidad", CFDIDiarioInfo.Cantidad.ToString(), FieldType.NumericValue));
                    // The boolean is stored as 1 or 0 in a numeric field.
                    _LstFieldValues.Add(new CLS_FieldValues("MasQuinientos", (CFDIDiarioInfo.MasQuinientos ? 1 : 0).ToString(), FieldType.NumericValue));
                    _LstFieldValues.Add(new CLS_FieldValues("Estatus", ((int)CFDIDiarioInfo.Estatus).ToString(), FieldType.NumericValue));
                    _LstFieldValues.Add(new CLS_FieldValues("IdSolicitud", CFDIDiarioInfo.IdSolicitud.ToString(), FieldType.NumericValue));
                    // Returns whatever InsertinBook reports for the new record. No record Id is
                    // taken from the argument, so Functions decides the node.
                    return Functions.InsertinBook(BookName, _LstFieldValues, ConnectionString: ConnectionString);
                }
                else
                    throw new Exception("No se recibio parametro para agregar.");
            }
            catch (Exception error)
            {
                // Only the message text survives, prefixed with the method name. For example, a
                // failure inside InsertinBook with message X reaches the caller as "Insert: X".
                throw new Exception(string.Format("Insert: {0}", error.Message));
            }
        }
        /// <summary>
        /// Actualiza datos de SatCfdiDiario
        /// </summary>
        public int Update(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            // Update rewrites Fecha, TipoComprobante, Cantidad and MasQuinientos, and it leaves
            // Estatus and IdSolicitud as they are.
            List<CLS_FieldValues> _LstFieldValues;

            try
            {
                if (CFDIDiarioInfo != null)
                {
                    _LstFieldValues = new List<CLS_FieldValues>();
                    _LstFieldValues.Add(new CLS_FieldValues("Fecha", CFDIDiarioInfo.Fecha.ToString(), FieldType.DateValue));
                    _LstFieldValues.Add(new CLS_FieldValues("TipoComprobante", ((int)CFDIDiarioInfo.TipoComprobante).ToString(), FieldType.NumericValue));
                    _LstFieldValues.Add(new CLS_FieldValues("Cantidad", CFDIDiarioInfo.Cantidad.ToString(), FieldType.NumericValue));
                    _LstFieldValues.Add(new CLS_FieldValues("MasQuinientos", (CFDIDiarioInfo.MasQuinientos ? 1 : 0).ToString(), FieldType.NumericValue));
                    // The record is chosen by CFDIDiarioInfo.Id as the node id. An Id that matches
                    // no record is handled by UpdateinBook, not here.
                    return Functions.UpdateinBook(BookName, _LstFieldValues, Nodeid: CFDIDiarioInfo.Id, ConnectionString: ConnectionString);
                }
                else
                    throw new Exception("No se recibio parametro para agregar.");
            }
            catch (Exception error)
            {
                // The null-argument message says "agregar" even for updates, so callers that match
                // on text see the same phrase as for Insert.
                throw new Exception(string.Format("Update: {0}", error.Message));
            }
        }

        /// <summary>
        /// Updates only Estatus and IdSolicitud on the record with CFDIDiarioInfo.Id, leaving the
        /// date, type and counts untouched.
        /// </summary>
        public int UpdateBySolicitud(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            List<CLS_FieldValues> _LstFieldValues;

            try
            {
                if (CFDIDiarioInfo != null)
                {
                    _LstFieldValues = new List<CLS_FieldValues>();
                    _LstFieldValues.Add(new CLS_FieldValues("Estatus", ((int)CFDIDiarioInfo.Estatus).ToString(), FieldType.NumericValue));
                    _LstFieldValues.Add(new CLS_FieldValues("IdSolicitud", CFDIDiarioInfo.IdSolicitud.ToString(), FieldType.NumericValue));
                    // The same Nodeid keying as Update applies. The argument must carry the Id of
                    // an existing row, for instance one found with GetIdCFDIDiario.
                    return Functions.UpdateinBook(BookName, _LstFieldValues, Nodeid: CFDIDiarioInfo.Id, ConnectionString: ConnectionString);
                }
                else
                    throw new Exception("No se recibio parametro para agregar.");
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("UpdateBySolicitud: {0}", error.Message));
            }
        }

        /// <summary>
        /// Creates a record with date, type, Estatus and IdSolicitud but no Cantidad or
        /// MasQuinientos. Rows with a NULL Cantidad are filtered out by the range queries that
        /// require Cantidad is not null.
        /// </summary>
        public int InsertBySolicitud(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            List<CLS_FieldValues> _LstFieldValues;

            try
            {
                if (CFDIDiarioInfo != null)
                {
                    _LstFieldValues = new List<CLS_FieldValues>();
                    _LstFieldValues.Add(new CLS_FieldValues("Fecha", CFDIDiarioInfo.Fecha.ToString(), FieldType.DateValue));
                    _LstFieldValues.Add(new CLS_FieldValues("TipoComprobante", ((int)CFDIDiarioInfo.TipoComprobante).ToString(), FieldType.NumericValue));
                    _LstFieldValues.Add(new CLS_FieldValues("Estatus", ((int)CFDIDiarioInfo.Estatus).ToString(), FieldType.NumericValue));
                    _LstFieldValues.Add(new CLS_FieldValues("IdSolicitud", CFDIDiarioInfo.IdSolicitud.ToString(), FieldType.NumericValue));

                    // As in Insert, the return value is passed through from InsertinBook
                    // unchanged.
                    return Functions.InsertinBook(BookName, _LstFieldValues, ConnectionString: ConnectionString);
                }
                else
                    throw new Exception("No se recibio parametro para agregar.");
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("InsertBySolicitud: {0}", error.Message));
            }
        }
        /// <summary>
        /// Obtener el ID del Renglon del CFDIDiario
        /// </summary>
        public int GetIdCFDIDiario(CLS_SatCfdiDiarioInfo DiarioInfo)
        {
            // Looks up an existing record by day and type. The result is 0 when no row matches, so
            // 0 is never a valid record id for callers.
            DataTable _DtbSatCfdiDiario;

            try
            {
                // This check guards the string.Format below, which would otherwise build "SELECT
                // ... FROM " with no table.
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Only the date part of Fecha is used, as yyyy-MM-dd, and NUM_DOC>0 excludes
                    // rows with a non-positive id. For example, a date on day 5 with type Emitidos
                    // (1) filters Fecha='YYYY-MM-05' and TipoComprobante=1.
                    _DtbSatCfdiDiario = SqlHelper.ExecuteDatatable(string.Format(@"SELECT NUM_DOC FROM {0} WHERE {1}='{2}' AND {3}={4} AND NUM_DOC>0",
                        HeaderTableName, "Fecha", DiarioInfo.Fecha.ToString("yyyy-MM-dd"), "TipoComprobante", (int)DiarioInfo.TipoComprobante), ConnectionString);

                    if (_DtbSatCfdiDiario != null && _DtbSatCfdiDiario.Rows.Count > 0)
                    {
                        // When several rows share the same date and type, the first row returned
                        // wins. No ORDER BY is given, so which one is first is up to the database.
                        return int.Parse(_DtbSatCfdiDiario.Rows[0][0].ToString());
                    }
                    else
                        return 0;
                }
                else
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("GetIdCFDIDiario: {0}", error.Message));
            }
        }
        /// <summary>
        /// Obtener los datos de SatCfdiDiario en base al ID
        /// </summary>
        public CLS_SatCfdiDiarioInfo GetEntityObject(long Id)
        {
            // Unlike GetIdCFDIDiario, a missing row is an error here. The caller gets
            // "GetEntityObjects: Datatable vacio" rather than a default object.
            DataTable _DtbSatCfdiDiario;

            try
            {
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    _DtbSatCfdiDiario = SqlHelper.ExecuteDatatable(string.Format(@"SELECT * FROM {0} WHERE NUM_DOC={1}",
                        HeaderTableName, Id), ConnectionString);

                    if (_DtbSatCfdiDiario != null && _DtbSatCfdiDiario.Rows.Count > 0)
                    {
                        // Mapping is delegated to the DataRow overload, so both overloads build
                        // objects the same way.
                        return GetEntityObject(_DtbSatCfdiDiario.Rows[0]);
                    }
                    else
                        throw new Exception("Datatable vacio");
                }
                else
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", error.Message));
            }
        }

        /// <summary>
        /// Reads the rows in a date range from another company's database. On the way it repoints
        /// this instance's MaestraDAL and HeaderTableName at that database, and the
        /// ConnectionString property is left unchanged.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankMultiEmpresa(DateTime InitialDate, DateTime FinalDate, string ConeccionSucursales)
        {
            DataTable _DtbSatCfdiDiario;
            List<CLS_SatCfdiDiarioInfo> _LstSatCfdiDiarioInfo;

            try
            {
                // These two fields stay replaced after the call returns. Later single-company
                // reads on the same instance then use the header table name resolved from
                // ConeccionSucursales.
                MaestraDAL = new CLS_MAESTRA();
                MaestraDAL.ConnectionString = ConeccionSucursales;

                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                _LstSatCfdiDiarioInfo = new List<CLS_SatCfdiDiarioInfo>();

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // BETWEEN includes both endpoints, so a range from day 1 to day 31 returns
                    // both day 1 and day 31. Rows whose Cantidad is NULL are left out.
                    _DtbSatCfdiDiario = SqlHelper.ExecuteDatatable(string.Format(@"SELECT * FROM {0} WHERE {1} between '{2}' AND '{3}' AND NUM_DOC>0 AND {4} is not null",
                        HeaderTableName, "Fecha", InitialDate.ToString("yyyy-MM-dd"), FinalDate.ToString("yyyy-MM-dd"), "Cantidad"), ConeccionSucursales);

                    if (_DtbSatCfdiDiario != null && _DtbSatCfdiDiario.Rows.Count > 0)
                    {
                        foreach (DataRow Row in _DtbSatCfdiDiario.Rows)
                        {
                            _LstSatCfdiDiarioInfo.Add(GetEntityObject(Row));
                        }
                    }
                    // An empty list, not null, is returned when nothing matches, so callers can
                    // loop over the result without a null check.
                    return _LstSatCfdiDiarioInfo;
                }
                else
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("GetEntityObjectByRankMultiEmpresa: {0}", error.Message));
            }

        }
        /// <summary>
        /// Uses &gt;= and &lt;= on the yyyy-MM-dd text, which includes both endpoints like the
        /// multi-company version. It runs on this instance's ConnectionString and HeaderTableName.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            DataTable _DtbSatCfdiDiario;
            List<CLS_SatCfdiDiarioInfo> _LstSatCfdiDiarioInfo;

            try
            {
                _LstSatCfdiDiarioInfo = new List<CLS_SatCfdiDiarioInfo>();

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    _DtbSatCfdiDiario = SqlHelper.ExecuteDatatable(string.Format(@"SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<='{3}' AND NUM_DOC>0 AND {4} is not null",
                        HeaderTableName, "Fecha", InitialDate.ToString("yyyy-MM-dd"), FinalDate.ToString("yyyy-MM-dd"), "Cantidad"), ConnectionString);

                    if (_DtbSatCfdiDiario != null && _DtbSatCfdiDiario.Rows.Count > 0)
                    {
                        foreach (DataRow Row in _DtbSatCfdiDiario.Rows)
                        {
                            _LstSatCfdiDiarioInfo.Add(GetEntityObject(Row));
                        }
                    }
                    // An empty list is returned when no rows match. This matters to GetData, which
                    // loops over the result directly.
                    return _LstSatCfdiDiarioInfo;
                }
                else
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", error.Message));
            }
        }

        /// <summary>
        /// Filters by comprobante type and requires Estatus greater than 0. It does not filter on
        /// Cantidad, so rows written by InsertBySolicitud with a positive Estatus are included.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankStatus(DateTime InitialDate, DateTime FinalDate, int Tipo)
        {
            DataTable _DtbSatCfdiDiario;
            List<CLS_SatCfdiDiarioInfo> _LstSatCfdiDiarioInfo;

            try
            {
                _LstSatCfdiDiarioInfo = new List<CLS_SatCfdiDiarioInfo>();

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Tipo is formatted as a raw integer, so it must be the numeric value of
                    // CLS_SatCfdiDiarioInfo.Tipo, for example 1 for Emitidos if that is its value.
                    _DtbSatCfdiDiario = SqlHelper.ExecuteDatatable(string.Format(@"SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<='{3}' AND {4}>0 AND {5}={6} AND NUM_DOC>0",
                        HeaderTableName, "Fecha", InitialDate.ToString("yyyy-MM-dd"), FinalDate.ToString("yyyy-MM-dd"), "Estatus", "TipoComprobante", Tipo), ConnectionString);

                    if (_DtbSatCfdiDiario != null && _DtbSatCfdiDiario.Rows.Count > 0)
                    {
                        foreach (DataRow Row in _DtbSatCfdiDiario.Rows)
                        {
                            _LstSatCfdiDiarioInfo.Add(GetEntityObject(Row));
                        }
                    }
                    return _LstSatCfdiDiarioInfo;
                }
                else
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", error.Message));
            }
        }

        /// <summary>
        /// Like GetEntityObjectByRank, but it is also restricted to one comprobante type given by
        /// its numeric value.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankType(DateTime InitialDate, DateTime FinalDate, int Tipo)
        {
            DataTable _DtbSatCfdiDiario;
            List<CLS_SatCfdiDiarioInfo> _LstSatCfdiDiarioInfo;

            try
            {
                _LstSatCfdiDiarioInfo = new List<CLS_SatCfdiDiarioInfo>();

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // All three conditions must hold: date within the inclusive range, matching
                    // TipoComprobante, positive NUM_DOC and a non-NULL Cantidad.
                    _DtbSatCfdiDiario = SqlHelper.ExecuteDatatable(string.Format(@"SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<='{3}' AND {4}={5} AND NUM_DOC>0 AND {6} is not null",
                        HeaderTableName, "Fecha", InitialDate.ToString("yyyy-MM-dd"), FinalDate.ToString("yyyy-MM-dd"), "TipoComprobante", Tipo, "Cantidad"), ConnectionString);

                    if (_DtbSatCfdiDiario != null && _DtbSatCfdiDiario.Rows.Count > 0)
                    {
                        foreach (DataRow Row in _DtbSatCfdiDiario.Rows)
                        {
                            _LstSatCfdiDiarioInfo.Add(GetEntityObject(Row));
                        }
                    }
                    return _LstSatCfdiDiarioInfo;
                }
                else
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", error.Message));
            }
        }


        /// <summary>
        /// Maps one header-table row to an entity. The row must contain the columns NUM_DOC, Fecha,
        /// TipoComprobante, Cantidad, MasQuinientos, Estatus, IdSolicitud and FHA_CAMBIO, or the
        /// indexer throws for the missing name.
        /// </summary>
        public CLS_SatCfdiDiarioInfo GetEntityObject(DataRow Row)
        {
            try
            {
                if (Row != null)
                {
                    CLS_SatCfdiDiarioInfo CFDIDiarioInfo = new CLS_SatCfdiDiarioInfo();

                    // NUM_DOC is parsed as int even though GetEntityObject(long) queries by a long
                    // id.
                    if (Row["NUM_DOC"] != null)
                        CFDIDiarioInfo.Id = int.Parse(Row["NUM_DOC"].ToString());

                    if (Row["Fecha"] != null)
                        CFDIDiarioInfo.Fecha = DateTime.Parse(Row["Fecha"].ToString());

                    // Enum.Parse accepts the stored numeric text, such as "1", as well as a member
                    // name, and it throws on text that is neither.
                    if (Row["TipoComprobante"] != null)
                        CFDIDiarioInfo.TipoComprobante = (CLS_SatCfdiDiarioInfo.Tipo)Enum.Parse(typeof(CLS_SatCfdiDiarioInfo.Tipo), Row["TipoComprobante"].ToString());

                    // DBNull turns into an empty string through ToString, so this test leaves
                    // Cantidad at its default when the column is NULL.
                    if (!string.IsNullOrEmpty(Row["Cantidad"].ToString()))
                        CFDIDiarioInfo.Cantidad = int.Parse(Row["Cantidad"].ToString());

                    // Convert.ToBoolean on a string accepts only True or False text
                    // (case-insensitive). This relies on the column reading back in that form, as
                    // a bit column does.
                    if (!string.IsNullOrEmpty(Row["MasQuinientos"].ToString()))
                        CFDIDiarioInfo.MasQuinientos = Convert.ToBoolean(Row["MasQuinientos"].ToString());

                    if (Row["Estatus"] != null && !string.IsNullOrEmpty(Row["Estatus"].ToString()))
                        CFDIDiarioInfo.Estatus = (CLS_SatCfdiDiarioInfo.TEstatus)Enum.Parse(typeof(CLS_SatCfdiDiarioInfo.TEstatus), Row["Estatus"].ToString());

                    if (Row["IdSolicitud"] != null && !string.IsNullOrEmpty(Row["IdSolicitud"].ToString()))
                        CFDIDiarioInfo.IdSolicitud = int.Parse(Row["IdSolicitud"].ToString());

                    // A record counts as updated when its FHA_CAMBIO value is non-blank after
                    // trimming. GetData uses this flag to set Diario.Actualizado.
                    if (Row["FHA_CAMBIO"] != null && !string.IsNullOrEmpty(Row["FHA_CAMBIO"].ToString().Trim()))
                        CFDIDiarioInfo.Actualizado = true;
                    else
                        CFDIDiarioInfo.Actualizado = false;

                    return CFDIDiarioInfo;
                }
                else
                    throw new Exception("No se recibio renglon para iniciar objeto");
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", error.Message));
            }
        }

        /// <summary>
        /// Builds the day grid for one month, or for the whole year when mes is 0, with progress
        /// events. It then turns the grid into the standard recommendation DataSet with a
        /// parent/detail relation.
        /// </summary>
        public DataSet GetRelacionCFDI(int mes, int anio, CLS_BackgroundCallBack CallBack)
        {
            List<Diario> _Datos;

            try
            {
                _Datos = GetData(mes, anio, CallBack);
                // CallBack must not be null, because GetData has already called FireEvent on it
                // several times before this point.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "CFDI en el sistema.", MssgDet = "Generando recomendaciones" });

                return generarRecomendaciones(_Datos);
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("GetRelacionCFDI: {0}", error.Message));
            }
        }

        /// <summary>
        /// Same pipeline as the overload above but without progress reporting, for callers that
        /// have no background callback.
        /// </summary>
        public DataSet GetRelacionCFDI(int mes, int anio)
        {
            List<Diario> _Datos;

            try
            {
                _Datos = GetData(mes, anio);
                return generarRecomendaciones(_Datos);
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("GetRelacionCFDI: {0}", error.Message));
            }
        }
        /// <summary>
        /// Multi-company variant. It reads SAT counts and report counts through ConeccionSucursales
        /// for the given rfc and labels every output row with NameProject. The aux flag extends the
        /// grid back to October of the year before anioinicio.
        /// </summary>
        public DataSet GetRelacionCFDIMultiEmp(int mesinicial, int mesfinal, int anioinicio, int aniofin, CLS_BackgroundCallBack CallBack, string rfc, string ConeccionSucursales, string NameProject, bool aux = false)
        {
            List<Diario> _Datos;

            try
            {
                _Datos = GetDataMultiEmp(mesinicial, mesfinal, anioinicio, aniofin, CallBack, rfc, ConeccionSucursales, aux);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "CFDI en el sistema.", MssgDet = "Generando recomendaciones Multiempresa" });

                // The multi-company generator returns a single table with no detail table or
                // relation, unlike generarRecomendaciones.
                return generarRecomendacionesMultiEmpresa(_Datos, NameProject);
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("GetRelacionCFDIMultiEmp: {0}", error.Message));
            }
        }


        /// <summary>
        /// Uses the same grid as GetRelacionCFDI but the web-service rule set. It produces
        /// different message texts and per-type "Descarga UUID" labels.
        /// </summary>
        public DataSet GetRelacionCFDIWS(int mes, int anio, CLS_BackgroundCallBack CallBack)
        {
            List<Diario> _Datos;

            try
            {
                _Datos = GetData(mes, anio, CallBack);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "CFDI en el sistema.", MssgDet = "Generando recomendaciones Webservice" });

                return generarRecomendacionesWS(_Datos);
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("GetRelacionCFDI: {0}", error.Message));
            }
        }

        /// <summary>
        /// Builds one Diario per day and fills it in this order: SAT counts and flags from this
        /// book, then emitted and received counts from the base report. mes must be 0 to 12; any
        /// other value throws from the DateTime constructor.
        /// </summary>
        public List<Diario> GetData(int mes, int anio, CLS_BackgroundCallBack CallBack)
        {
            DateTime _fecha;
            List<Diario> _Datos;
            int _cantidad;
            CLS_SatCfdiDiario_BAL SatCfdiDiario_BAL;
            List<CLS_SatCfdiDiarioInfo> _LstSatCfdiDiarioInfo;
            CLS_CompaniaInfo CompaniaInfo;
            CLS_CompaniaBAL CompaniaBAL;
            CLS_ReportBAL ReportBAL;
            CLS_ReportInfo ReportInfo;

            try
            {
                //Crear monstruo de datos
                _Datos = new List<Diario>();
                // With mes 0 the grid covers the whole year. For example, a non-leap year gives
                // 31+28+...+31 = 365 days starting on January 1.
                if (mes != 0)
                {
                    _fecha = new DateTime(anio, mes, 1);
                    _cantidad = DateTime.DaysInMonth(anio, mes);
                }
                else
                {
                    _cantidad = 0;
                    _fecha = new DateTime(anio, 1, 1);
                    for (int i = 1; i <= 12; i++)
                        _cantidad += DateTime.DaysInMonth(anio, i);
                }
                // Each day gets its own Diario starting at midnight. Later Find calls compare
                // Fecha for exact equality, so incoming dates must also carry no time of day.
                for (int i = 0; i < _cantidad; i++)
                {
                    _Datos.Add(new Diario(_fecha));
                    _fecha = _fecha.AddDays(1);
                }

                //Consultar valores ya actualizados de CfdiDiario a partir del SAT
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "CFDI SAT", MssgDet = "Consultando en base al cfdi diario." });
                SatCfdiDiario_BAL = new CLS_SatCfdiDiario_BAL();

                // The SAT range matches the grid exactly: the first to the last day of the month,
                // or January 1 to December 31 when mes is 0.
                if (mes != 0)
                    _LstSatCfdiDiarioInfo = SatCfdiDiario_BAL.GetEntityObjectByRank(new DateTime(anio, mes, 1), new DateTime(anio, mes, DateTime.DaysInMonth(anio, mes)));
                else
                    _LstSatCfdiDiarioInfo = SatCfdiDiario_BAL.GetEntityObjectByRank(new DateTime(anio, 1, 1), new DateTime(anio, 12, 31));
                // Every returned Fecha must match a grid day exactly, or Find returns null and the
                // assignment throws, which the catch rewraps as "Consultar: ...".
                foreach (CLS_SatCfdiDiarioInfo item in _LstSatCfdiDiarioInfo)
                {
                    // Each flag merges the two comprobante types. An Emitidos row turns Recibidos
                    // into Ambos and anything else into Emitidos. This gives Ambos only after one
                    // row of each type for the same day.
                    if (item.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        _Datos.Find(x => x.Fecha == item.Fecha).CantidadEmitidosSAT = item.Cantidad;
                        if (item.MasQuinientos == true)
                            _Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos = (_Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                        if (item.Actualizado == true)
                            _Datos.Find(x => x.Fecha == item.Fecha).Actualizado = (_Datos.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                        // AnalisisExecutado is set for every SAT row, whatever its count. A day
                        // therefore reaches Ambos exactly when both an Emitidos and a Received row
                        // exist for it.
                        _Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = (_Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                    }
                    else
                    {
                        // Any type other than Emitidos is treated as received here, so every
                        // remaining Tipo value feeds the received column.
                        _Datos.Find(x => x.Fecha == item.Fecha).CantidadRecibidoSAT = item.Cantidad;
                        if (item.MasQuinientos == true)
                            _Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos = (_Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                        if (item.Actualizado == true)
                            _Datos.Find(x => x.Fecha == item.Fecha).Actualizado = (_Datos.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                        _Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = (_Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                    }
                }

                //Hacer la consulta del reporte base
                CompaniaBAL = new CLS_CompaniaBAL();
                // The company record is only used here for its Rfc, which scopes the report query.
                // A missing record stops the whole analysis.
                CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
                if (CompaniaInfo == null)
                    throw new Exception("Falta configurar los datos de la empresa");

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "CFDI en el sistema.", MssgDet = "Consultando los CFDI ya en el sistema." });
                ReportBAL = new CLS_ReportBAL();
                // The base report is looked up by name. The stored procedure behind it must accept
                // the five parameters passed below and return Fecha and cantidad columns.
                ReportInfo = ReportBAL.GetReport("ANALISIS_DESCARGADO_MAESTRA");
                if (ReportInfo == null)
                    throw new Exception("El reporte base 'ANALISIS_DESCARGADO_MAESTRA' no existe!");

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "CFDI en el sistema.", MssgDet = "Consultando los CFDI Emitidos" });
                // Dates are built without zero padding. For example, mes 3 gives "{anio}-3-01" to
                // "{anio}-3-31", and mes 0 gives "{anio}-01-01" to "{anio}-12-31".
                foreach (DataRow item in ReportBAL.GetReportTableFromStoredProcedure(ReportInfo, new Hashtable { { "@DIRECCION_CFDI", "EMITIDOS" },
                    { "@FHA_INICIAL", mes == 0 ? string.Format("{0}-01-01", anio) : string.Format("{0}-{1}-01", anio, mes) }, { "@FHA_FINAL", mes == 0 ? string.Format("{0}-12-31", anio) : string.Format("{0}-{1}-{2}", anio, mes, DateTime.DaysInMonth(anio, mes)) },
                    { "@RFC", CompaniaInfo.Rfc.Trim() }, { "@LICENCIA", CONFIG.LicenseSerial } }).Rows)
                {
                    // Convert.ToDateTime keeps any time part in the report's Fecha, and a time
                    // part would make the exact Find below match no grid day.
                    _fecha = Convert.ToDateTime(item["Fecha"]);
                    _cantidad = Convert.ToInt32(item["cantidad"]);
                    // Assignment overwrites the day's count, so if the report returned two rows
                    // for one date only the last one is kept.
                    _Datos.Find(x => x.Fecha == _fecha).CantidadEmitidosBD = _cantidad;
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "CFDI en el sistema.", MssgDet = "Consultando los CFDI Recibidos" });
                foreach (DataRow item in ReportBAL.GetReportTableFromStoredProcedure(ReportInfo, new Hashtable { { "@DIRECCION_CFDI", "RECIBIDOS" },
                    { "@FHA_INICIAL", mes == 0 ? string.Format("{0}-01-01", anio) : string.Format("{0}-{1}-01", anio, mes) }, { "@FHA_FINAL", mes == 0 ? string.Format("{0}-12-31", anio) : string.Format("{0}-{1}-{2}", anio, mes, DateTime.DaysInMonth(anio, mes)) },
                    { "@RFC", CompaniaInfo.Rfc.Trim() }, { "@LICENCIA", CONFIG.LicenseSerial } }).Rows)
                {
                    _fecha = Convert.ToDateTime(item["Fecha"]);
                    _cantidad = Convert.ToInt32(item["cantidad"]);
                    _Datos.Find(x => x.Fecha == _fecha).CantidadRecibidosBD = _cantidad;
                }

                return _Datos;
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("Consultar: {0}", error.Message));
            }
        }

        /// <summary>
        /// Identical to the overload above except that it fires no progress events. It suits
        /// callers without a CLS_BackgroundCallBack.
        /// </summary>
        public List<Diario> GetData(int mes, int anio)
        {
            DateTime _fecha;
            List<Diario> _Datos;
            int _cantidad;
            CLS_SatCfdiDiario_BAL SatCfdiDiario_BAL;
            List<CLS_SatCfdiDiarioInfo> _LstSatCfdiDiarioInfo;
            CLS_CompaniaInfo CompaniaInfo;
            CLS_CompaniaBAL CompaniaBAL;
            CLS_ReportBAL ReportBAL;
            CLS_ReportInfo ReportInfo;

            try
            {
                //Crear monstruo de datos
                _Datos = new List<Diario>();
                if (mes != 0)
                {
                    _fecha = new DateTime(anio, mes, 1);
                    _cantidad = DateTime.DaysInMonth(anio, mes);
                }
                else
                {
                    _cantidad = 0;
                    _fecha = new DateTime(anio, 1, 1);
                    for (int i = 1; i <= 12; i++)
                        _cantidad += DateTime.DaysInMonth(anio, i);
                }
                for (int i = 0; i < _cantidad; i++)
                {
                    _Datos.Add(new Diario(_fecha));
                    _fecha = _fecha.AddDays(1);
                }

                //Consultar valores ya actualizados de CfdiDiario a partir del SAT
                SatCfdiDiario_BAL = new CLS_SatCfdiDiario_BAL();

                if (mes != 0)
                    _LstSatCfdiDiarioInfo = SatCfdiDiario_BAL.GetEntityObjectByRank(new DateTime(anio, mes, 1), new DateTime(anio, mes, DateTime.DaysInMonth(anio, mes)));
                else
                    _LstSatCfdiDiarioInfo = SatCfdiDiario_BAL.GetEntityObjectByRank(new DateTime(anio, 1, 1), new DateTime(anio, 12, 31));
                // The same merge rules as in the callback overload apply. Flags combine Emitidos
                // and Recibidos into Ambos, and counts are overwritten per row.
                foreach (CLS_SatCfdiDiarioInfo item in _LstSatCfdiDiarioInfo)
                {
                    if (item.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        _Datos.Find(x => x.Fecha == item.Fecha).CantidadEmitidosSAT = item.Cantidad;
                        if (item.MasQuinientos == true)
                            _Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos = (_Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                        if (item.Actualizado == true)
                            _Datos.Find(x => x.Fecha == item.Fecha).Actualizado = (_Datos.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                        _Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = (_Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                    }
                    else
                    {
                        _Datos.Find(x => x.Fecha == item.Fecha).CantidadRecibidoSAT = item.Cantidad;
                        if (item.MasQuinientos == true)
                            _Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos = (_Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                        if (item.Actualizado == true)
                            _Datos.Find(x => x.Fecha == item.Fecha).Actualizado = (_Datos.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                        _Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = (_Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                    }
                }

                //Hacer la consulta del reporte base
                CompaniaBAL = new CLS_CompaniaBAL();
                CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
                if (CompaniaInfo == null)
                    throw new Exception("Falta configurar los datos de la empresa");

                ReportBAL = new CLS_ReportBAL();
                ReportInfo = ReportBAL.GetReport("ANALISIS_DESCARGADO_MAESTRA");
                if (ReportInfo == null)
                    throw new Exception("El reporte base 'ANALISIS_DESCARGADO_MAESTRA' no existe!");

                // The same report, parameters and date-string format as the callback overload, run
                // first for EMITIDOS and then for RECIBIDOS.
                foreach (DataRow item in ReportBAL.GetReportTableFromStoredProcedure(ReportInfo, new Hashtable { { "@DIRECCION_CFDI", "EMITIDOS" },
                    { "@FHA_INICIAL", mes == 0 ? string.Format("{0}-01-01", anio) : string.Format("{0}-{1}-01", anio, mes) }, { "@FHA_FINAL", mes == 0 ? string.Format("{0}-12-31", anio) : string.Format("{0}-{1}-{2}", anio, mes, DateTime.DaysInMonth(anio, mes)) },
                    { "@RFC", CompaniaInfo.Rfc.Trim() }, { "@LICENCIA", CONFIG.LicenseSerial } }).Rows)
                {
                    _fecha = Convert.ToDateTime(item["Fecha"]);
                    _cantidad = Convert.ToInt32(item["cantidad"]);
                    _Datos.Find(x => x.Fecha == _fecha).CantidadEmitidosBD = _cantidad;
                }
                foreach (DataRow item in ReportBAL.GetReportTableFromStoredProcedure(ReportInfo, new Hashtable { { "@DIRECCION_CFDI", "RECIBIDOS" },
                    { "@FHA_INICIAL", mes == 0 ? string.Format("{0}-01-01", anio) : string.Format("{0}-{1}-01", anio, mes) }, { "@FHA_FINAL", mes == 0 ? string.Format("{0}-12-31", anio) : string.Format("{0}-{1}-{2}", anio, mes, DateTime.DaysInMonth(anio, mes)) },
                    { "@RFC", CompaniaInfo.Rfc.Trim() }, { "@LICENCIA", CONFIG.LicenseSerial } }).Rows)
                {
                    _fecha = Convert.ToDateTime(item["Fecha"]);
                    _cantidad = Convert.ToInt32(item["cantidad"]);
                    _Datos.Find(x => x.Fecha == _fecha).CantidadRecibidosBD = _cantidad;
                }
                return _Datos;
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("Consultar: {0}", error.Message));
            }
        }

        /// <summary>
        /// Builds a multi-year grid and fills it from another company's database. SAT rows come
        /// from GetEntityObjectByRankMultiEmpresa, and report counts come through a CLS_ReportBAL
        /// pointed at ConeccionSucursales and filtered by the rfc argument.
        /// </summary>
        public List<Diario> GetDataMultiEmp(int mesinicial, int mesfinal, int anioinicio, int aniofin, CLS_BackgroundCallBack CallBack, string rfc, string ConeccionSucursales, bool aux=false)
        {
            DateTime _fecha;
            List<Diario> _Datos;
            int _cantidad;
            // Grid length in days, accumulated over the years below and extended by the aux
            // months.
            int _numberOfDays = 0;
            CLS_SatCfdiDiario_BAL SatCfdiDiario_BAL;
            CLS_CompaniaInfo CompaniaInfo;
            CLS_CompaniaBAL CompaniaBAL;
            CLS_ReportBAL ReportBAL;
            CLS_ReportInfo ReportInfo;
            // This local shadows the ConnectionString property, so the SAT query below uses
            // ConeccionSucursales and not this instance's connection.
            string ConnectionString;
            try
            {
                _Datos = new List<Diario>();
                //calcular dias totales
                for (int i = anioinicio; i <= aniofin; i++)
                {
                    // The last year counts months 1 through mesfinal, and every earlier year
                    // counts all 12 months whatever mesinicial is. For example, a non-leap start
                    // year with mesfinal 3 of the next year gives 365 + 31 + 28 + 31 = 455 days.
                    if (i == aniofin)
                    {
                        for (int j = 1; j <= mesfinal; j++)
                        {
                            _numberOfDays += DateTime.DaysInMonth(i, j);
                        }
                    }
                    else if (i == anioinicio)
                    {
                        for (int j = 1; j <= 12; j++)
                        {
                            _numberOfDays += DateTime.DaysInMonth(i, j);
                        }
                    }
                    else
                    {
                        for (int j = 1; j <= 12; j++)
                        {
                            _numberOfDays += DateTime.DaysInMonth(i, j);
                        }
                    }
                }

                //Crear monstruo de datos
                if (aux)
                {
                    // With aux the grid starts on October 1 of the previous year and gains 31 + 30
                    // + 31 = 92 days, so the final day stays the same.
                    _fecha = new DateTime(anioinicio - 1, 10, 1);
                    for (int j = 10; j <= 12; j++)
                        _numberOfDays += DateTime.DaysInMonth(anioinicio - 1, j);
                }
                else
                {
                    _fecha = new DateTime(anioinicio, 1, 1);
                }
                
                // With anioinicio greater than aniofin the year loop adds nothing. The grid then
                // has 0 days, or 92 with aux, and any incoming row fails the Find below.
                for (int i = 0; i < _numberOfDays; i++)
                {
                    _Datos.Add(new Diario(_fecha));
                    _fecha = _fecha.AddDays(1);
                }

                //Consultar valores ya actualizados de CfdiDiario a partir del SAT
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "CFDI SAT - " + rfc, MssgDet = "Consultando en base al cfdi diario. " });
                SatCfdiDiario_BAL = new CLS_SatCfdiDiario_BAL();
                ConnectionString = ConeccionSucursales;
                // The SAT range runs from the first day of mesinicial in anioinicio to the last
                // day of mesfinal in aniofin. This lies inside the grid, which always starts on
                // January 1 or earlier.
                foreach (CLS_SatCfdiDiarioInfo item in SatCfdiDiario_BAL.GetEntityObjectByRankMultiEmpresa(new DateTime(anioinicio, mesinicial, 1), new DateTime(aniofin, mesfinal, DateTime.DaysInMonth(aniofin, mesfinal)), ConnectionString))
                {
                    if (item.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        _Datos.Find(x => x.Fecha == item.Fecha).CantidadEmitidosSAT = item.Cantidad;
                        if (item.MasQuinientos == true)
                            _Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos = (_Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                        if (item.Actualizado == true)
                            _Datos.Find(x => x.Fecha == item.Fecha).Actualizado = (_Datos.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                        _Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = (_Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                    }
                    else
                    {
                        _Datos.Find(x => x.Fecha == item.Fecha).CantidadRecibidoSAT = item.Cantidad;
                        if (item.MasQuinientos == true)
                            _Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos = (_Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                        if (item.Actualizado == true)
                            _Datos.Find(x => x.Fecha == item.Fecha).Actualizado = (_Datos.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                        _Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = (_Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                    }
                }

                //Hacer la consulta del reporte base
                CompaniaBAL = new CLS_CompaniaBAL();
                // The company record is required but only tested for null here. The report filter
                // below uses the rfc argument instead of CompaniaInfo.Rfc.
                CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
                if (CompaniaInfo == null)
                    throw new Exception("Falta configurar los datos de la empresa");

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "CFDI en el sistema - " + rfc, MssgDet = "Consultando los CFDI ya en el sistema. "  });
                // The report definition and its stored procedure are read through
                // ConeccionSucursales, so that database must also contain
                // ANALISIS_DESCARGADO_MAESTRA.
                ReportBAL = new CLS_ReportBAL { ConnectionString = ConeccionSucursales};
                ReportInfo = ReportBAL.GetReport("ANALISIS_DESCARGADO_MAESTRA");
                if (ReportInfo == null)
                    throw new Exception("El reporte base 'ANALISIS_DESCARGADO_MAESTRA' no existe!");

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "CFDI en el sistema - " + rfc, MssgDet = "Consultando los CFDI Emitidos" });

                // The report range matches the SAT range above, written without zero padding. For
                // example, mesinicial 2 gives "{anioinicio}-2-01".
                foreach (DataRow item in ReportBAL.GetReportTableFromStoredProcedure(ReportInfo, new Hashtable { { "@DIRECCION_CFDI", "EMITIDOS" },
                    { "@FHA_INICIAL", string.Format("{0}-{1}-01", anioinicio, mesinicial) }, { "@FHA_FINAL", string.Format("{0}-{1}-{2}", aniofin, mesfinal, DateTime.DaysInMonth(aniofin, mesfinal)) },
                    { "@RFC", rfc.Trim() }, { "@LICENCIA", CONFIG.LicenseSerial } }).Rows)
                {
                    _fecha = Convert.ToDateTime(item["Fecha"]);
                    _cantidad = Convert.ToInt32(item["cantidad"]);
                    _Datos.Find(x => x.Fecha == _fecha).CantidadEmitidosBD = _cantidad;
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "CFDI en el sistema - " + rfc, MssgDet = "Consultando los CFDI Recibidos" });
                foreach (DataRow item in ReportBAL.GetReportTableFromStoredProcedure(ReportInfo, new Hashtable { { "@DIRECCION_CFDI", "RECIBIDOS" },
                    { "@FHA_INICIAL", string.Format("{0}-{1}-01", anioinicio, mesinicial) }, { "@FHA_FINAL", string.Format("{0}-{1}-{2}", aniofin, mesfinal, DateTime.DaysInMonth(aniofin, mesfinal)) },
                    { "@RFC", rfc.Trim() }, { "@LICENCIA", CONFIG.LicenseSerial } }).Rows)
                {
                    _fecha = Convert.ToDateTime(item["Fecha"]);
                    _cantidad = Convert.ToInt32(item["cantidad"]);
                    _Datos.Find(x => x.Fecha == _fecha).CantidadRecibidosBD = _cantidad;
                }
                return _Datos;
            }
            catch (Exception error)
            {
                throw new Exception(string.Format("GetDataMultiEmp: {0}", error.Message));
            }
        }

        /// <summary>
        /// Produces one row per Diario with the SAT and stored totals, the month as two digits, the
        /// project name, a message and a status. The message comes from a chain of rules where the
        /// first matching branch wins, and the later adjustment may override it.
        /// </summary>
        private DataSet generarRecomendacionesMultiEmpresa(List<Diario> _Datos, string NameProject)
        {
            DataTable _tabla;

            try
            {
                _tabla = new DataTable();
                _tabla.Columns.Add("Fecha", typeof(DateTime));
                _tabla.Columns.Add("SAT", typeof(int));
                _tabla.Columns.Add("BD", typeof(int));
                _tabla.Columns.Add("Status", typeof(int));
                _tabla.Columns.Add("Mes", typeof(string));
                _tabla.Columns.Add("Proyecto", typeof(string));
                _tabla.Columns.Add("Msj", typeof(string));

                foreach (Diario item in _Datos)
                {
                    DataRow Row = _tabla.NewRow();

                    // The SAT and stored totals add the emitted and received counts. For example,
                    // 10 emitted and 5 received from SAT give SAT 15.
                    int SAT = (item.CantidadEmitidosSAT + item.CantidadRecibidoSAT), BD = (item.CantidadEmitidosBD + item.CantidadRecibidosBD);
                    Row["Fecha"] = item.Fecha;
                    Row["SAT"] = SAT;
                    Row["BD"] = BD;
                    Row["Mes"] = item.Fecha.ToString("MM");
                    Row["Proyecto"] = NameProject;

                    //Quiero generar un mensaje diciendo el porque los conteo no son iguales.
                    if (SAT == BD && item.AnalisisExecutado == Diario.TiposComprobante.Ambos) //Los conteos son iguales y el analisis fue exitoso para ambos tipos
                    {
                        Row["Msj"] = "OK";
                    }
                    else if (item.AnalisisExecutado != Diario.TiposComprobante.Ambos || (BD > SAT && item.MasQuinientos == Diario.TiposComprobante.Ninguno))
                    {
                        // When no SAT row exists for the day, or both stored counts exceed the SAT
                        // counts, the message is the generic one and no single type is named.
                        if (item.AnalisisExecutado == Diario.TiposComprobante.Ninguno || (item.CantidadEmitidosSAT < item.CantidadEmitidosBD && item.CantidadRecibidoSAT < item.CantidadRecibidosBD))
                        {
                            Row["Msj"] = "Analizar por Metadatos";
                        }
                        else if ((item.AnalisisExecutado != Diario.TiposComprobante.Emitidos && item.AnalisisExecutado != Diario.TiposComprobante.Ambos) ||
                            (item.Actualizado != Diario.TiposComprobante.Emitidos && item.Actualizado != Diario.TiposComprobante.Ambos && item.CantidadEmitidosSAT < item.CantidadEmitidosBD))
                        {
                            Row["Msj"] = "Analizar por Metadatos [E]";
                        }
                        else if (item.AnalisisExecutado != Diario.TiposComprobante.Recibidos || item.CantidadRecibidoSAT < item.CantidadRecibidosBD)
                        {
                            Row["Msj"] = "Analizar por Metadatos [R]";
                        }
                    }
                    else if (BD > SAT && item.MasQuinientos != Diario.TiposComprobante.Ninguno) //Si son mayores hay que indicar que el metadata divido no logro identificar los +500 entonces hay que ejecutar por WS o Metadatos
                    {
                        if (item.CantidadEmitidosSAT != item.CantidadEmitidosBD && item.MasQuinientos != Diario.TiposComprobante.Recibidos)
                            Row["Msj"] = "Metadatos[WS] [E]";
                        else if (item.MasQuinientos != Diario.TiposComprobante.Emitidos && item.CantidadRecibidoSAT != item.CantidadRecibidosBD)
                            Row["Msj"] = "Metadatos[WS] [R]";
                    }
                    else if (BD < SAT) //Si son menores hay que buscar con descarga XML o WS
                    {
                        if (item.CantidadEmitidosSAT > item.CantidadEmitidosBD && item.CantidadRecibidoSAT > item.CantidadRecibidosBD && item.CantidadEmitidosSAT + item.CantidadRecibidoSAT < 2000)
                            Row["Msj"] = "Descarga <2000";
                        else if (item.CantidadEmitidosSAT > item.CantidadEmitidosBD)
                            Row["Msj"] = (item.CantidadEmitidosSAT > 2000 ? "Descarga por WS [E]" : "Descarga <2000 [E]");
                        else if (item.CantidadRecibidoSAT > item.CantidadRecibidosBD)
                            Row["Msj"] = (item.CantidadRecibidoSAT > 2000 ? "Descarga por WS [R]" : "Descarga <2000 [R]");

                        //Sección de ajustes por modificaciones al CFDI
                        if (SAT != 0 && BD != 0 && SAT - BD < 2000)
                            Row["Msj"] = (SAT - BD) % 3 == 0 && item.Actualizado == Diario.TiposComprobante.Ninguno ? "Analizar por Metadatos" : "Descarga UUID";
                    }

                    // Status is 1 only for the exact text "OK". Every other label, or no label at
                    // all, gives 0.
                    if (Row["Msj"].ToString() == "OK")
                        Row["Status"] = 1;
                    else
                        Row["Status"] = 0;
                    _tabla.Rows.Add(Row);
                }

                // The returned DataSet holds just this one table, with no detail table and no
                // relation.
                DataSet _DtsRelacion = new DataSet();
                _DtsRelacion.Tables.Add(_tabla);
                return _DtsRelacion;
            }
            catch (Exception error)
            {
                // The original message text is rethrown as it stands.
                throw new Exception(error.Message);
            }

        }

        /// <summary>
        /// Builds the summary table plus a detail table with per-type counts and the +500 message,
        /// linked by Fecha through the "Detalles" relation. On OK days it also resets the Diario's
        /// MasQuinientos in the caller's list.
        /// </summary>
        private DataSet generarRecomendaciones(List<Diario> _Datos)
        {
            DataTable _tabla;
            bool bandera;

            try
            {
                _tabla = new DataTable();
                _tabla.Columns.Add("Fecha", typeof(DateTime));
                _tabla.Columns.Add("SAT", typeof(int));
                _tabla.Columns.Add("BD", typeof(int));
                _tabla.Columns.Add("Status", typeof(int));
                _tabla.Columns.Add("Mes", typeof(string));
                _tabla.Columns.Add("Msj", typeof(string));

                DataTable _tablaReportes = new DataTable();
                _tablaReportes.Columns.Add("Fecha", typeof(DateTime));
                _tablaReportes.Columns.Add("EmitidoSAT", typeof(int));
                _tablaReportes.Columns.Add("RecibidoSAT", typeof(int));
                _tablaReportes.Columns.Add("EmitidosBD", typeof(int));
                _tablaReportes.Columns.Add("RecibidosBD", typeof(int));
                _tablaReportes.Columns.Add("Msj5", typeof(string));
                // The "+500" column is Int16, and it receives the TiposComprobante numeric value 0
                // to 3.
                _tablaReportes.Columns.Add("+500", typeof(Int16));

                foreach (Diario item in _Datos)
                {
                    DataRow Row = _tabla.NewRow();

                    int SAT = (item.CantidadEmitidosSAT + item.CantidadRecibidoSAT), BD = (item.CantidadEmitidosBD + item.CantidadRecibidosBD);
                    // A day is OK only when the totals match and both types were analysed. The
                    // same test later picks the "OK" message.
                    bandera = (SAT == BD && item.AnalisisExecutado == Diario.TiposComprobante.Ambos);
                    Row["Fecha"] = item.Fecha;
                    Row["SAT"] = SAT;
                    Row["BD"] = BD;
                    Row["Mes"] = item.Fecha.ToString("MM");

                    // This changes the Diario itself before the detail row is built, so OK days
                    // show an empty Msj5 and a 0 in "+500".
                    if (bandera)
                        item.MasQuinientos = Diario.TiposComprobante.Ninguno;

                    DataRow Row2 = _tablaReportes.NewRow();
                    Row2["Fecha"] = item.Fecha;
                    Row2["EmitidoSAT"] = item.CantidadEmitidosSAT;
                    Row2["RecibidoSAT"] = item.CantidadRecibidoSAT;
                    Row2["EmitidosBD"] = item.CantidadEmitidosBD;
                    Row2["RecibidosBD"] = item.CantidadRecibidosBD;
                    // The message names which type went over 500 in a second, based on
                    // MasQuinientos. Ninguno gives an empty string.
                    Row2["Msj5"] = (item.MasQuinientos == Diario.TiposComprobante.Emitidos ? "Análisis de Emitidos supero más de 500 comprobantes en un segundo." :
                                    (item.MasQuinientos == Diario.TiposComprobante.Recibidos ? "Análisis de Recibidos supero más de 500 comprobantes en un segundo." :
                                    (item.MasQuinientos == Diario.TiposComprobante.Ambos ? "Análisis de Emitidos y Recibidos superaron más de 500 comprobantes en un segundo." : "")));
                    Row2["+500"] = (int)item.MasQuinientos;
                    _tablaReportes.Rows.Add(Row2);

                    //Quiero generar un mensaje diciendo el porque los conteo no son iguales.
                    if (bandera)
                    {
                        Row["Msj"] = "OK";
                    }
                    else if (item.AnalisisExecutado != Diario.TiposComprobante.Ambos || (BD > SAT && item.MasQuinientos == Diario.TiposComprobante.Ninguno))
                    {
                        if (item.AnalisisExecutado == Diario.TiposComprobante.Ninguno || (item.CantidadEmitidosSAT < item.CantidadEmitidosBD && item.CantidadRecibidoSAT < item.CantidadRecibidosBD))
                        {
                            Row["Msj"] = "Analizar por Metadatos";
                        }
                        else if ((item.AnalisisExecutado != Diario.TiposComprobante.Emitidos && item.AnalisisExecutado != Diario.TiposComprobante.Ambos &&
                            item.Actualizado != Diario.TiposComprobante.Emitidos && item.Actualizado != Diario.TiposComprobante.Ambos) || (item.CantidadEmitidosSAT < item.CantidadEmitidosBD && item.MasQuinientos == Diario.TiposComprobante.Ninguno))
                        {
                            Row["Msj"] = "Analizar por Metadatos [E]";
                        }
                        else if ((item.AnalisisExecutado != Diario.TiposComprobante.Recibidos && item.AnalisisExecutado != Diario.TiposComprobante.Ambos &&
                            item.Actualizado != Diario.TiposComprobante.Recibidos && item.Actualizado != Diario.TiposComprobante.Ambos) || (item.CantidadRecibidoSAT < item.CantidadRecibidosBD && item.MasQuinientos == Diario.TiposComprobante.Ninguno))
                        {
                            Row["Msj"] = "Analizar por Metadatos [R]";
                        }
                    }

                    else if (BD > SAT && item.MasQuinientos != Diario.TiposComprobante.Ninguno)
                    {
                        if (item.CantidadEmitidosSAT != item.CantidadEmitidosBD && item.MasQuinientos != Diario.TiposComprobante.Recibidos)
                            Row["Msj"] = "Metadatos[WS] [E]";
                        else if (item.MasQuinientos != Diario.TiposComprobante.Emitidos && item.CantidadRecibidoSAT != item.CantidadRecibidosBD)
                            Row["Msj"] = "Metadatos[WS] [R]";
                    }
                    else if (BD < SAT)
                    {
                        // Labels here read "+500" where the multi-company version reads "<2000",
                        // but the thresholds are the same.
                        if (item.CantidadEmitidosSAT > item.CantidadEmitidosBD && item.CantidadRecibidoSAT > item.CantidadRecibidosBD && item.CantidadEmitidosSAT + item.CantidadRecibidoSAT < 2000)
                            Row["Msj"] = "Descarga +500";
                        else if (item.CantidadEmitidosSAT > item.CantidadEmitidosBD)
                            Row["Msj"] = (item.CantidadEmitidosSAT > 2000 ? "Descarga por WS [E]" : "Descarga +500 [E]");
                        else if (item.CantidadRecibidoSAT > item.CantidadRecibidosBD)
                            Row["Msj"] = (item.CantidadRecibidoSAT > 2000 ? "Descarga por WS [R]" : "Descarga +500 [R]");

                        // Inside this branch BD is below SAT, so whenever both totals are non-zero
                        // and the gap is under 2000, this assignment gives "Descarga UUID".
                        if (SAT != 0 && BD != 0 && SAT - BD < 2000)
                            Row["Msj"] = (BD > SAT ? "Analizar por Metadatos" : "Descarga UUID");
                    }

                    if (Row["Msj"].ToString() == "OK")
                        Row["Status"] = 1;
                    else
                        Row["Status"] = 0;
                    _tabla.Rows.Add(Row);
                }

                DataSet _DtsRelacion = new DataSet();
                _DtsRelacion.Tables.Add(_tabla);
                _DtsRelacion.Tables.Add(_tablaReportes);

                // createConstraints is false, so no unique constraint is put on the parent Fecha
                // column. Each Diario adds one row to each table, which gives one detail row per
                // summary row.
                DataRelation ordersDetailRelation = new DataRelation("Detalles", _tabla.Columns["Fecha"], _tablaReportes.Columns["Fecha"], false);
                _DtsRelacion.Relations.Add(ordersDetailRelation);

                return _DtsRelacion;
            }
            catch (Exception error)
            {
                throw new Exception(error.Message);
            }
        }

        /// <summary>
        /// Web-service rule set. It produces the same two tables and relation as
        /// generarRecomendaciones, but the detail table gets only counts (Msj5 and "+500" stay
        /// DBNull), and the labels point to per-type metadata or UUID downloads.
        /// </summary>
        private DataSet generarRecomendacionesWS(List<Diario> _Datos)
        {
            DataTable _tabla;

            try
            {
                _tabla = new DataTable();
                _tabla.Columns.Add("Fecha", typeof(DateTime));
                _tabla.Columns.Add("SAT", typeof(int));
                _tabla.Columns.Add("BD", typeof(int));
                _tabla.Columns.Add("Status", typeof(int));
                _tabla.Columns.Add("Mes", typeof(string));
                _tabla.Columns.Add("Msj", typeof(string));


                DataTable _tablaReportes = new DataTable();
                _tablaReportes.Columns.Add("Fecha", typeof(DateTime));
                _tablaReportes.Columns.Add("EmitidoSAT", typeof(int));
                _tablaReportes.Columns.Add("RecibidoSAT", typeof(int));
                _tablaReportes.Columns.Add("EmitidosBD", typeof(int));
                _tablaReportes.Columns.Add("RecibidosBD", typeof(int));
                _tablaReportes.Columns.Add("Msj5", typeof(string));
                _tablaReportes.Columns.Add("+500", typeof(Int16));


                foreach (Diario item in _Datos)
                {
                    DataRow Row = _tabla.NewRow();

                    DataRow Row2 = _tablaReportes.NewRow();
                    Row2["Fecha"] = item.Fecha;
                    Row2["EmitidoSAT"] = item.CantidadEmitidosSAT;
                    Row2["RecibidoSAT"] = item.CantidadRecibidoSAT;
                    Row2["EmitidosBD"] = item.CantidadEmitidosBD;
                    Row2["RecibidosBD"] = item.CantidadRecibidosBD;
                    _tablaReportes.Rows.Add(Row2);

                    int SAT = (item.CantidadEmitidosSAT + item.CantidadRecibidoSAT), BD = (item.CantidadEmitidosBD + item.CantidadRecibidosBD);
                    Row["Fecha"] = item.Fecha;
                    Row["SAT"] = SAT;
                    Row["BD"] = BD;
                    Row["Mes"] = item.Fecha.ToString("MM");

                    // Days with totals equal and both types analysed are OK, the same as in the
                    // other generators.
                    if (SAT == BD && item.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                        Row["Msj"] = "OK";
                    else if (item.AnalisisExecutado != Diario.TiposComprobante.Ambos || (BD > SAT || (BD == 0 && SAT ==0)))
                    {
                        // Worked case: a day analysed only for Emitidos, with no +500 flag, skips
                        // the first three rules and hits the fourth, giving "Metadatos[WS] [R]".
                        // The missing Recibidos analysis points to the received side.
                        if ((item.AnalisisExecutado == Diario.TiposComprobante.Ninguno && item.MasQuinientos == Diario.TiposComprobante.Ninguno))
                            Row["Msj"] = "Metadatos[WS] [E]";
                        else if ((item.AnalisisExecutado == Diario.TiposComprobante.Emitidos && item.MasQuinientos == Diario.TiposComprobante.Emitidos && item.CantidadEmitidosSAT == 0))
                            Row["Msj"] = "Metadatos[WS] [R]";
                        else if ((item.AnalisisExecutado == Diario.TiposComprobante.Recibidos && item.MasQuinientos == Diario.TiposComprobante.Recibidos && item.CantidadRecibidoSAT == 0))
                            Row["Msj"] = "Metadatos[WS] [E]";
                        else if (item.AnalisisExecutado == Diario.TiposComprobante.Emitidos && item.AnalisisExecutado != Diario.TiposComprobante.Ambos)
                            Row["Msj"] = "Metadatos[WS] [R]";
                        else if (item.AnalisisExecutado == Diario.TiposComprobante.Recibidos && item.AnalisisExecutado != Diario.TiposComprobante.Ambos)
                            Row["Msj"] = "Metadatos[WS] [E]";
                        else if (item.CantidadRecibidoSAT < item.CantidadRecibidosBD)
                            Row["Msj"] = "Metadatos[WS] [R]";
                        else if (item.CantidadEmitidosSAT < item.CantidadEmitidosBD)
                            Row["Msj"] = "Metadatos[WS] [E]";
                    }
                    else if (BD < SAT)
                    {
                        if (item.CantidadEmitidosSAT > item.CantidadEmitidosBD && item.CantidadRecibidoSAT > item.CantidadRecibidosBD && item.CantidadRecibidoSAT + item.CantidadEmitidosSAT < 2000)
                            Row["Msj"] = "Descarga +500";
                        else if (item.CantidadEmitidosSAT > item.CantidadEmitidosBD)
                            Row["Msj"] = (item.CantidadEmitidosSAT > 2000 ? "Descarga por WS [E]" : "Descarga +500 [E]");
                        else if (item.CantidadRecibidoSAT > item.CantidadRecibidosBD)
                            Row["Msj"] = (item.CantidadRecibidoSAT > 2000 ? "Descarga por WS [R]" : "Descarga +500 [R]");

                        // When both totals are non-zero, a per-type gap under 2000 replaces the
                        // label above with a UUID download for that type. Emitted is checked
                        // first, so emitted 10 vs 8 gives "Descarga UUID [E]" even if received
                        // also differs.
                        if (SAT != 0 && BD != 0 )
                        {
                            if (item.CantidadEmitidosSAT > item.CantidadEmitidosBD && ((item.CantidadEmitidosSAT - item.CantidadEmitidosBD) < 2000))
                                Row["Msj"] = "Descarga UUID [E]";
                            else if (item.CantidadRecibidoSAT > item.CantidadRecibidosBD && ((item.CantidadRecibidoSAT - item.CantidadRecibidosBD) < 2000))
                                Row["Msj"] = "Descarga UUID [R]";
                        }
                    }
                    else
                        Row["Msj"] = "OK";

                    // As in the other generators, only the text "OK" gives Status 1.
                    if (Row["Msj"].ToString() == "OK")
                        Row["Status"] = 1;
                    else
                        Row["Status"] = 0;

                    _tabla.Rows.Add(Row);
                }

                DataSet _DtsRelacion = new DataSet();
                _DtsRelacion.Tables.Add(_tabla);
                _DtsRelacion.Tables.Add(_tablaReportes);

                // Same parent/detail link on Fecha without constraints. Consumers can navigate
                // from a summary row to its single detail row through "Detalles".
                DataRelation ordersDetailRelation = new DataRelation("Detalles", _tabla.Columns["Fecha"], _tablaReportes.Columns["Fecha"], false);
                _DtsRelacion.Relations.Add(ordersDetailRelation);

                return _DtsRelacion;
            }
            catch (Exception error)
            {
                throw new Exception(error.Message);
            }
        }

        /// <summary>
        /// Per-day accumulator for the GetData methods. Counts start at 0 and flags at Ninguno, and
        /// only the SAT and report passes change them.
        /// </summary>
        public class Diario
        {
            public Diario(DateTime Fecha)
            {
                this.Fecha = Fecha;
                CantidadEmitidosSAT = 0;
                CantidadRecibidoSAT = 0;
                CantidadEmitidosBD = 0;
                CantidadRecibidosBD = 0;
                // Ninguno until a SAT row for the day is merged in. It becomes Ambos only after
                // rows of both types are merged.
                AnalisisExecutado = TiposComprobante.Ninguno;
                Actualizado = TiposComprobante.Ninguno;
                MasQuinientos = TiposComprobante.Ninguno;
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
            /// The values work as two bits: Emitidos 1, Recibidos 2 and Ambos 3 = 1 + 2. The "+500"
            /// detail column stores these numbers directly.
            /// </summary>
            public enum TiposComprobante { Ninguno = 0, Emitidos = 1, Recibidos = 2, Ambos = 3 }
        }
    }
}
