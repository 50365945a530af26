/*
 * Reads and writes daily tally records, one per date and voucher type, in the SAT_CFDI_Diario
 * book, and compares them with per-day counts of invoices stored in gMaestrasat to build a
 * reconciliation DataSet. The constructor resolves the book's header table once. Writes go through
 * Functions.InsertinBook and UpdateinBook, while reads query that table directly and map rows with
 * GetEntityObject(DataRow). Each GetData variant builds one empty Diario per calendar day, merges
 * the book rows into it, then adds the database counts, and a generarRecomendaciones variant turns
 * that list into a message table and a detail table related on Fecha. Most methods rethrow
 * failures as new exceptions whose message carries a method-name prefix.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Data.Sql;
using System.Security.Cryptography;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ESatProcess;
using LORVAVEX.EVRERA.Core.EntityObjects.Global;
using LORVAVEX.MINETRA.CoreFoundation.SATWebServices.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ESatProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

using LORVAVEX.EVRERA.BackgroundTask;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    // these names stand in two of the referenced namespaces: the one this file means
    using Functions = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions;

    public class CLS_SatCfdiDiario_DAL
    {
        /// <summary>
        /// Book name used both by the InsertinBook and UpdateinBook calls and to resolve
        /// HeaderTableName in the constructor, so changing it points every method at a different
        /// book.
        /// </summary>
        public const string BookName = "SAT_CFDI_Diario";
        /// <summary>
        /// Created in the constructor, where it resolves the header table. It is public, so callers
        /// can reach it after construction.
        /// </summary>
        public CLS_MAESTRA MaestraDAL = null;
        /// <summary>
        /// Header table resolved once per instance from BookName. Every read method checks it and
        /// throws "No encontré la tabla de encabezado..." when it is null or empty. The write
        /// methods do not consult it.
        /// </summary>
        private string HeaderTableName;
        private string connectionstring;
       
        /// <summary>
        /// Connection used by the write methods, GetIdCFDIDiario, GetEntityObject(long) and the
        /// ranged queries that take no connection argument. The constructor sets it to
        /// CONFIG.SystemConnectionString. The gMaestrasat counts in GetData and GetDataMultiEmp
        /// read CONFIG.SystemConnectionString directly, so changing this property does not redirect
        /// them.
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// Per-day working record for the reconciliation. SAT-side counts come from the daily book
        /// rows and BD-side counts from gMaestrasat. The three TiposComprobante properties record
        /// which sides, issued, received or both, had a book row, a MasQuinientos flag or a change
        /// timestamp for that day.
        /// </summary>
        public class Diario
        {
            /// <summary>
            /// Counters start at 0 and side markers at Ninguno. A day with no book row and no
            /// stored invoices therefore stays at zero and Ninguno, and the recommendation builders
            /// treat AnalisisExecutado Ninguno as a day with nothing analysed.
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
            /// The values act as two bits: Emitidos is 1, Recibidos is 2, and Ambos is 3, the sum
            /// of both. The merge code in the GetData variants promotes markers with conditionals
            /// rather than bitwise OR. The numeric values surface where MasQuinientos is cast to
            /// int for the "+500" detail column.
            /// </summary>
            public enum TiposComprobante
            {
                Ninguno = 0,
                Emitidos = 1,
                Recibidos = 2,
                Ambos = 3
            };
        }
       

        /// <summary>
        /// Each new instance performs its own GetHeaderTableName lookup, and every later read on
        /// that instance reuses the result.
        /// </summary>
        public CLS_SatCfdiDiario_DAL()
        {
            ConnectionString = CONFIG.SystemConnectionString;
            MaestraDAL = new CLS_MAESTRA();
            HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
        }

        /// <summary>
        /// Writes a full daily record as a new book entry with Fecha, TipoComprobante, Cantidad,
        /// MasQuinientos as 1 or 0, Estatus and IdSolicitud, each turned into text with its field
        /// type. It returns whatever Functions.InsertinBook returns. A null argument throws inside
        /// the try, so the caller sees "Insert: No se recibio parametro para agregar.". Any other
        /// failure is rewrapped the same way, and the inner exception is not kept.
        /// </summary>
        public int Insert(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            List<CLS_FieldValues> _ValoresEncabezado;
            try
            {
                if (CFDIDiarioInfo != null)
                {
                    _ValoresEncabezado = new List<CLS_FieldValues>();
                    // DateTime.ToString() with no format uses the current culture, so the text
                    // handed to the book depends on the thread's culture. The read queries format
                    // dates explicitly as yyyy-MM-dd.
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Fecha, CFDIDiarioInfo.Fecha.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_DATETIME));
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.TipoComprobante, ((int)CFDIDiarioInfo.TipoComprobante).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_INTEGER));
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Cantidad, ((int)CFDIDiarioInfo.Cantidad).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_INTEGER));
                    // The boolean travels as integer text "1" or "0". GetEntityObject(DataRow)
                    // reads it back with Convert.ToBoolean, which only accepts boolean text, so
                    // the stored column has to come back as a boolean for the round trip to work.
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.MasQuinientos, ((int)(CFDIDiarioInfo.MasQuinientos ? 1 : 0)).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_INTEGER));
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Estatus, ((int)CFDIDiarioInfo.Estatus).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_INTEGER));
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.IdSolicitud, ((int)CFDIDiarioInfo.IdSolicitud).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_INTEGER));
                    return Functions.InsertinBook(BookName, _ValoresEncabezado, null, ConnectionString);
                }
                else
                {
                    throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Insert: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Updates the entry whose NUM_DOC equals CFDIDiarioInfo.Id, sending only Fecha,
        /// TipoComprobante, Cantidad and MasQuinientos. Estatus and IdSolicitud are not in this
        /// field list; UpdateBySolicitud is the method that sends those two. Errors come back
        /// prefixed "Update: ".
        /// </summary>
        public int Update(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            List<CLS_FieldValues> _ValoresEncabezado;
            try
            {
                if (CFDIDiarioInfo != null)
                {
                    _ValoresEncabezado = new List<CLS_FieldValues>();
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Fecha, CFDIDiarioInfo.Fecha.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_DATETIME));
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.TipoComprobante, ((int)CFDIDiarioInfo.TipoComprobante).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_INTEGER));
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Cantidad, ((int)CFDIDiarioInfo.Cantidad).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_INTEGER));
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.MasQuinientos, ((int)(CFDIDiarioInfo.MasQuinientos ? 1 : 0)).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_INTEGER));

                    // The target entry is chosen by CFDIDiarioInfo.Id, which
                    // GetEntityObject(DataRow) fills from NUM_DOC. GetIdCFDIDiario finds that id
                    // for a given date and type.
                    return Functions.UpdateinBook(BookName, _ValoresEncabezado, null, CFDIDiarioInfo.Id, ConnectionString);
                }
                else
                {
                    throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Update: {0}", ex.Message));
            }
        }
        /// <summary>
        /// The field list holds only Estatus and IdSolicitud, sent for the entry identified by Id.
        /// Date, type, count and the MasQuinientos flag are not part of this call.
        /// </summary>
        public int UpdateBySolicitud(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            List<CLS_FieldValues> _ValoresEncabezado;
            try
            {
                if (CFDIDiarioInfo != null)
                {
                    _ValoresEncabezado = new List<CLS_FieldValues>();
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Estatus, ((int)CFDIDiarioInfo.Estatus).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_INTEGER));
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.IdSolicitud, ((int)CFDIDiarioInfo.IdSolicitud).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_INTEGER));

                    return Functions.UpdateinBook(BookName, _ValoresEncabezado, null, CFDIDiarioInfo.Id, ConnectionString);
                }
                else
                {
                    throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("UpdateBySolicitud: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Creates an entry with Fecha, TipoComprobante, Estatus and IdSolicitud but no Cantidad or
        /// MasQuinientos. GetEntityObjectByRank, its project variant and GetEntityObjectByRankType
        /// only return rows whose Cantidad is not null. GetEntityObjectByRankStatus has no Cantidad
        /// filter, so whether such an entry appears depends on which query reads it.
        /// </summary>
        public int InsertBySolicitud(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            List<CLS_FieldValues> _ValoresEncabezado;
            try
            {
                if (CFDIDiarioInfo != null)
                {
                    _ValoresEncabezado = new List<CLS_FieldValues>();
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Fecha, CFDIDiarioInfo.Fecha.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_DATETIME));
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.TipoComprobante, ((int)CFDIDiarioInfo.TipoComprobante).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_INTEGER));
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Estatus, ((int)CFDIDiarioInfo.Estatus).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_INTEGER));
                    _ValoresEncabezado.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.IdSolicitud, ((int)CFDIDiarioInfo.IdSolicitud).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTYP_INTEGER));
                    return Functions.InsertinBook(BookName, _ValoresEncabezado, null, ConnectionString);
                }
                else
                {
                    throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InsertBySolicitud: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Looks up the NUM_DOC of the entry for one date and voucher type. The date is written as
        /// yyyy-MM-dd and the type as its integer value; for example, 2024-03-05 and a type of
        /// value 1 give ...='2024-03-05' AND ...=1. It returns 0 when no row matches. With several
        /// matches the first returned row wins, and the query has no ORDER BY.
        /// </summary>
        public int GetIdCFDIDiario(CLS_SatCfdiDiarioInfo DiarioInfo)
        {
            try
            {
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    DataTable dtSQL = SqlHelper.ExecuteDatatable(
                        string.Format("SELECT {0} FROM {1} WHERE {2}='{3}' AND {4}={5} AND {0}>0",
                        CLS_NumDocControl.Columnas.NumDoc,
                        HeaderTableName,
                        CLS_SatCfdiDiarioInfo.FieldNames.Fecha,
                        DiarioInfo.Fecha.ToString("yyyy-MM-dd"),
                        CLS_SatCfdiDiarioInfo.FieldNames.TipoComprobante,
                        (int)DiarioInfo.TipoComprobante),
                        ConnectionString);

                    if (dtSQL != null && dtSQL.Rows.Count > 0)
                    {
                        // int.Parse runs on the text of the first column, so a non-numeric value
                        // throws and is rewrapped as "GetIdCFDIDiario: ...".
                        return int.Parse(dtSQL.Rows[0][0].ToString());
                    }
                    return 0;
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetIdCFDIDiario: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Loads one entry by NUM_DOC. An empty result throws "Datatable vacio", which the catch
        /// turns into "GetEntityObjects: Datatable vacio". A mapping failure is wrapped twice,
        /// because the row overload uses the same prefix, giving "GetEntityObjects:
        /// GetEntityObjects: ...".
        /// </summary>
        public CLS_SatCfdiDiarioInfo GetEntityObject(long Id)
        {
            try
            {
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    DataTable dtSQL = SqlHelper.ExecuteDatatable(
                        string.Format("SELECT * FROM {0} WHERE {1}={2}",
                        HeaderTableName,
                        CLS_NumDocControl.Columnas.NumDoc,
                        Id),
                        ConnectionString);
                    if (dtSQL != null && dtSQL.Rows.Count > 0)
                    {
                        return GetEntityObject(dtSQL.Rows[0]);
                    }
                    throw new Exception("Datatable vacio");
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Returns the entries whose Fecha lies between the two bounds inclusive, skipping NUM_DOC
        /// 0 or below and rows with a null Cantidad. Both bounds are passed as yyyy-MM-dd strings,
        /// so any time of day on InitialDate or FinalDate is dropped; a FinalDate of 2024-03-31
        /// 23:00 is sent as '2024-03-31'. No match gives an empty list, not null.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                List<CLS_SatCfdiDiarioInfo> _lstInfo = new List<CLS_SatCfdiDiarioInfo>();
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // NUM_DOC is written literally in this filter, while GetIdCFDIDiario and
                    // GetEntityObject(long) take the column name from
                    // CLS_NumDocControl.Columnas.NumDoc.
                    DataTable dtSQL = SqlHelper.ExecuteDatatable(
                        string.Format("SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<='{3}' AND NUM_DOC>0 AND {4} is not null",
                        HeaderTableName, 
                        CLS_SatCfdiDiarioInfo.FieldNames.Fecha, 
                        InitialDate.ToString("yyyy-MM-dd"), 
                        FinalDate.ToString("yyyy-MM-dd"),
                        CLS_SatCfdiDiarioInfo.FieldNames.Cantidad),
                        ConnectionString);

                    if (dtSQL != null && dtSQL.Rows.Count > 0)
                    {
                        for (int i = 0; i < dtSQL.Rows.Count; i++)
                        {
                            _lstInfo.Add(GetEntityObject(dtSQL.Rows[i]));
                        }
                    }
                    return _lstInfo;
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Same query and mapping as GetEntityObjectByRank, but run against the caller's
        /// builderconnection instead of ConnectionString. The header table name still comes from
        /// this instance's lookup, and failures carry the "GetEntityObjectByRank" prefix.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankandproject(DateTime InitialDate, DateTime FinalDate,string builderconnection)
        {
            try
            {
                List<CLS_SatCfdiDiarioInfo> _lstInfo = new List<CLS_SatCfdiDiarioInfo>();
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    DataTable dtSQL = SqlHelper.ExecuteDatatable(
                        string.Format("SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<='{3}' AND NUM_DOC>0 AND {4} is not null",
                        HeaderTableName,
                        CLS_SatCfdiDiarioInfo.FieldNames.Fecha,
                        InitialDate.ToString("yyyy-MM-dd"),
                        FinalDate.ToString("yyyy-MM-dd"),
                        CLS_SatCfdiDiarioInfo.FieldNames.Cantidad),
                        builderconnection);

                    if (dtSQL != null && dtSQL.Rows.Count > 0)
                    {
                        for (int i = 0; i < dtSQL.Rows.Count; i++)
                        {
                            _lstInfo.Add(GetEntityObject(dtSQL.Rows[i]));
                        }
                    }
                    return _lstInfo;
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Selects entries in the date range whose Estatus is above 0 and whose TipoComprobante
        /// equals Tipo, the integer value of the type. Unlike the other ranged queries, it does not
        /// require Cantidad to be non-null. Errors use the "GetEntityObjectByRank" prefix.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankStatus(DateTime InitialDate, DateTime FinalDate, int Tipo)
        {
            try
            {
                List<CLS_SatCfdiDiarioInfo> _lstInfo = new List<CLS_SatCfdiDiarioInfo>();
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    DataTable dtSQL = SqlHelper.ExecuteDatatable(
                        string.Format("SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<='{3}' AND {4}>0 AND {5}={6} AND NUM_DOC>0",
                        HeaderTableName,
                        CLS_SatCfdiDiarioInfo.FieldNames.Fecha,
                        InitialDate.ToString("yyyy-MM-dd"),
                        FinalDate.ToString("yyyy-MM-dd"),
                        CLS_SatCfdiDiarioInfo.FieldNames.Estatus,
                        CLS_SatCfdiDiarioInfo.FieldNames.TipoComprobante,
                        Tipo),
                        ConnectionString);
                    if (dtSQL != null && dtSQL.Rows.Count > 0)
                    {
                        for (int i = 0; i < dtSQL.Rows.Count; i++)
                        {
                            _lstInfo.Add(GetEntityObject(dtSQL.Rows[i]));
                        }
                    }
                    return _lstInfo;
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Works like GetEntityObjectByRank, restricted to TipoComprobante = Tipo. Rows with a null
        /// Cantidad are still excluded, and errors again use the "GetEntityObjectByRank" prefix.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankType(DateTime InitialDate, DateTime FinalDate, int Tipo)
        {
            try
            {
                List<CLS_SatCfdiDiarioInfo> _lstInfo = new List<CLS_SatCfdiDiarioInfo>();
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    DataTable dtSQL = SqlHelper.ExecuteDatatable(
                        string.Format("SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<='{3}' AND {4}={5} AND NUM_DOC>0 AND {6} is not null",
                        HeaderTableName,
                        CLS_SatCfdiDiarioInfo.FieldNames.Fecha,
                        InitialDate.ToString("yyyy-MM-dd"),
                        FinalDate.ToString("yyyy-MM-dd"),
                        CLS_SatCfdiDiarioInfo.FieldNames.TipoComprobante,
                        Tipo,
                        CLS_SatCfdiDiarioInfo.FieldNames.Cantidad),
                        ConnectionString);
                    if (dtSQL != null && dtSQL.Rows.Count > 0)
                    {
                        for (int i = 0; i < dtSQL.Rows.Count; i++)
                        {
                            _lstInfo.Add(GetEntityObject(dtSQL.Rows[i]));
                        }
                    }
                    return _lstInfo;
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Maps one header row onto CLS_SatCfdiDiarioInfo. Every column read here, FHA_CAMBIO
        /// included, must exist in the row or the DataRow indexer throws. Failures come back as
        /// "GetEntityObjects: ...".
        /// </summary>
        public CLS_SatCfdiDiarioInfo GetEntityObject(DataRow Row)
        {
            try
            {
                if (Row != null)
                {
                    CLS_SatCfdiDiarioInfo oEntity = new CLS_SatCfdiDiarioInfo();
                    // The DataRow indexer returns DBNull.Value, not null, for a database null, so
                    // this test and the two after it also pass for nulls. NUM_DOC, Fecha and
                    // TipoComprobante therefore need values: the text of a DBNull is empty, and
                    // int.Parse, DateTime.Parse and Enum.Parse all throw on it.
                    if (Row[CLS_NumDocControl.Columnas.NumDoc] != null)
                    {
                        oEntity.Id = int.Parse(Row[CLS_NumDocControl.Columnas.NumDoc].ToString());
                    }
                    if (Row[CLS_SatCfdiDiarioInfo.FieldNames.Fecha] != null)
                    {
                        oEntity.Fecha = DateTime.Parse(Row[CLS_SatCfdiDiarioInfo.FieldNames.Fecha].ToString());
                    }
                    if (Row[CLS_SatCfdiDiarioInfo.FieldNames.TipoComprobante] != null)
                    {
                        // Enum.Parse accepts the stored number as text, such as "1", as well as
                        // member names. A number with no matching member still parses to that
                        // numeric value.
                        oEntity.TipoComprobante = (CLS_SatCfdiDiarioInfo.Tipo)Enum.Parse(typeof(CLS_SatCfdiDiarioInfo.Tipo), Row[CLS_SatCfdiDiarioInfo.FieldNames.TipoComprobante].ToString());
                    }
                    // Cantidad and MasQuinientos are only tested for empty text, which is what a
                    // DBNull yields, so a null leaves the entity's default value.
                    if (!string.IsNullOrEmpty(Row[CLS_SatCfdiDiarioInfo.FieldNames.Cantidad].ToString()))
                    {
                        oEntity.Cantidad = int.Parse(Row[CLS_SatCfdiDiarioInfo.FieldNames.Cantidad].ToString());
                    }
                    if (!string.IsNullOrEmpty(Row[CLS_SatCfdiDiarioInfo.FieldNames.MasQuinientos].ToString()))
                    {
                        // Convert.ToBoolean(string) accepts only "True" or "False" text, in any
                        // case and with surrounding spaces. That is what a bit column gives
                        // through ToString. Numeric text such as "1" throws a FormatException,
                        // which is rewrapped.
                        oEntity.MasQuinientos = Convert.ToBoolean(Row[CLS_SatCfdiDiarioInfo.FieldNames.MasQuinientos].ToString());
                    }
                    if (Row[CLS_SatCfdiDiarioInfo.FieldNames.Estatus] != null && !string.IsNullOrEmpty(Row[CLS_SatCfdiDiarioInfo.FieldNames.Estatus].ToString()))
                    {
                        // A database null for Estatus or IdSolicitud has empty text, so the entity
                        // keeps its defaults for those two.
                        oEntity.Estatus = (CLS_SatCfdiDiarioInfo.TEstatus)Enum.Parse(typeof(CLS_SatCfdiDiarioInfo.TEstatus), Row[CLS_SatCfdiDiarioInfo.FieldNames.Estatus].ToString());
                    }
                    if (Row[CLS_SatCfdiDiarioInfo.FieldNames.IdSolicitud] != null && !string.IsNullOrEmpty(Row[CLS_SatCfdiDiarioInfo.FieldNames.IdSolicitud].ToString()))
                    {
                        oEntity.IdSolicitud = int.Parse(Row[CLS_SatCfdiDiarioInfo.FieldNames.IdSolicitud].ToString());
                    }
                    // Actualizado is derived rather than read from a stored flag: any non-blank
                    // FHA_CAMBIO marks the entry as changed. The GetData merges then fold that
                    // into the day's Actualizado side marker.
                    if (Row["FHA_CAMBIO"] != null && !string.IsNullOrEmpty(Row["FHA_CAMBIO"].ToString().Trim()))
                    {
                        oEntity.Actualizado = true;
                    }
                    else
                    {
                        oEntity.Actualizado = false;
                    }
                    return oEntity;
                }
                else
                {
                    throw new Exception("No se recibio renglon para iniciar objeto");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }
        
        /// <summary>
        /// Reconciles one month, or all of anio when mes is 0, against the system database and
        /// builds the standard recommendation DataSet. CallBack must be non-null, because GetData
        /// reports progress through it before running any query.
        /// </summary>
        public DataSet GetRelacionCFDI(int mes, int anio, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                List<Diario> _lstDatos = GetData(mes, anio,CallBack);
                return generarRecomendaciones(_lstDatos);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetRelacionCFDI: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Project variant. Day counts come from builderconnection, and request status rows from
        /// Solicitud_bal.getEstatus for the same mes and anio feed the Accion and idsolicitud
        /// columns in generarRecomendacioneswithacciones. The walk there reads FechaInicial,
        /// EstatusAuditanet, idsolicitud and actions from each status row, so getEstatus must
        /// supply those columns.
        /// </summary>
        public DataSet GetRelacionCFDIbyproject(int mes, int anio, string builderconnection, CLS_BackgroundCallBack CallBack)
        {
            try
            {

                DataTable dtsolicitudinfoestatus = new DataTable();
                CLS_Solicitud_BAL Solicitud_bal = new CLS_Solicitud_BAL();
                List<Diario> _lstDatos = GetDatabyproject(mes, anio, builderconnection, CallBack);
                dtsolicitudinfoestatus = Solicitud_bal.getEstatus(mes, anio, builderconnection);

                return generarRecomendacioneswithacciones(_lstDatos, dtsolicitudinfoestatus);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetRelacionCFDI: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same as the project variant, but over an arbitrary fechainicial to fechafinal range. The
        /// day list and getEstatusbyFechas both receive those dates, and the day list drops their
        /// time of day.
        /// </summary>
        public DataSet GetRelacionCFDIbyprojectandfechas(DateTime fechainicial,DateTime fechafinal, string builderconnection, CLS_BackgroundCallBack CallBack)
        {
            try
            {

                DataTable dtsolicitudinfoestatus = new DataTable();
                CLS_Solicitud_BAL Solicitud_bal = new CLS_Solicitud_BAL();
                List<Diario> _lstDatos = GetDatabyprojectandfechas(fechainicial,fechafinal,builderconnection, CallBack);
                dtsolicitudinfoestatus = Solicitud_bal.getEstatusbyFechas(fechainicial, fechafinal, builderconnection);

                return generarRecomendacioneswithacciones(_lstDatos, dtsolicitudinfoestatus);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetRelacionCFDI: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Covers whole calendar years from anioinicio to aniofin inclusive against the system
        /// database; for example, 2022 to 2023 gives 730 day rows.
        /// </summary>
        public DataSet GetRelacionCFDIMultiEmp(int anioinicio, int aniofin, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                List<Diario> _lstDatos = GetDataMultiEmp(anioinicio, aniofin, CallBack);
                return generarRecomendaciones(_lstDatos);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetRelacionCFDIMultiEmp: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Uses the same day list as GetRelacionCFDI but the alternative rules in
        /// generarRecomendacionesWS. That builder's message table has no Accion column, and its
        /// detail rows leave Msj5 and "+500" empty.
        /// </summary>
        public DataSet GetRelacionCFDIWS(int mes, int anio, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                List<Diario> _lstDatos = GetData(mes, anio, CallBack);
                return generarRecomendacionesWS(_lstDatos);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetRelacionCFDI: {0}", ex.Message));
            }
        }


        #region relaciondecfdi
        //Ambos XML del SAT
        public List<Diario> GetData(int mes, int anio, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                DateTime _fecha;
                List<Diario> _lstInfo = new List<Diario>();
                int j;
                // When mes is 0, j becomes the sum of the twelve month lengths, for example 366
                // for 2024 and 365 for 2023; otherwise it is that month's length, for example 28
                // for February 2023. A mes outside 1–12 other than 0 makes the DateTime
                // constructor throw, rewrapped as "Consultar: ...".
                if (mes != 0)
                {
                    _fecha = new DateTime(anio, mes, 1);
                    j = DateTime.DaysInMonth(anio, mes);
                }
                else
                {
                    j = 0;
                    _fecha = new DateTime(anio, 1, 1);
                    for (int i = 1; i <= 12; i++)
                    {
                        j += DateTime.DaysInMonth(anio, i);
                    }
                }
                // Adds one Diario per day at midnight, in date order. The later Find calls rely on
                // this list holding exactly one entry for every date the queries below can return.
                for (int i = 0; i < j; i++)
                {
                    _lstInfo.Add(new Diario(_fecha));
                    _fecha = _fecha.AddDays(1);
                }
                // Progress messages go through CallBack.FireEvent, so a null CallBack throws here,
                // before any query runs.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "CFDI SAT", MssgDet = "Consultando en base al cfdi diario." });
                CLS_SatCfdiDiario_BAL bal = new CLS_SatCfdiDiario_BAL();

                
                List<CLS_SatCfdiDiarioInfo> _lstCfdiDiarios;
                if (mes != 0)
                {
                    // Book rows are fetched through CLS_SatCfdiDiario_BAL for the same span as the
                    // day list, first to last day inclusive.
                    _lstCfdiDiarios = bal.GetEntityObjectByRank(new DateTime(anio, mes, 1), new DateTime(anio, mes, DateTime.DaysInMonth(anio, mes)));
                }
                else
                {
                    _lstCfdiDiarios = bal.GetEntityObjectByRank(new DateTime(anio, 1, 1), new DateTime(anio, 12, 31));
                }
                // Each book row updates the day whose Fecha equals its own exactly, time included.
                // If no day matches, Find returns null and the assignment throws, so the whole
                // reconciliation fails with a "Consultar: " message. A second row of the same type
                // for one day overwrites the count set by the first.
                foreach (CLS_SatCfdiDiarioInfo item in _lstCfdiDiarios)
                {
                    if (item.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        // Emitidos rows fill the issued side. Each marker is promoted with a
                        // conditional: Recibidos becomes Ambos and any other value becomes
                        // Emitidos. A day with a Recibidos row followed by an Emitidos row ends
                        // with AnalisisExecutado Ambos. A further Emitidos row for that day sets
                        // it back to Emitidos, since Ambos is not Recibidos.
                        _lstInfo.Find(x => x.Fecha == item.Fecha).CantidadEmitidosSAT = item.Cantidad;
                        if (item.MasQuinientos)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos = _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;
                        }
                        if (item.Actualizado)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado = _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;
                        }
                        _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;
                    }
                    else
                    {
                        // Every type other than Emitidos is counted as received, with the mirror
                        // rule: an Emitidos marker becomes Ambos and any other value becomes
                        // Recibidos.
                        _lstInfo.Find(x => x.Fecha == item.Fecha).CantidadRecibidoSAT = item.Cantidad;
                        if (item.MasQuinientos)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos = _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;
                        }
                        if (item.Actualizado)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado = _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;
                        }
                        _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;
                    }
                }
                // The company record supplies the RFC that separates issued from received invoices
                // in the queries below. A missing record aborts with "Falta configurar los datos
                // de la empresa".
                CLS_CompaniaBAL compBal = new CLS_CompaniaBAL();
                CLS_CompaniaInfo compInfo = compBal.GetCompaniaInfo();
                if (compInfo == null)
                {
                    throw new Exception("Falta configurar los datos de la empresa");
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "CFDI en el sistema.", MssgDet = "Consultando los CFDI ya en el sistema." });
                //Emitidos analizados
                string EmitidosSQL;
                string RecibidosSQL;
                if (mes != 0)
                {
                    // Counts, per invoice date, the gMaestrasat rows that have a 36-character
                    // UUIDSAT, the length of a hyphenated UUID, and that were issued by the
                    // company RFC. mes is formatted without padding, so anio 2024 and mes 3 give
                    // the range '2024-3-01' to '2024-3-31'. Single quotes in the RFC are doubled
                    // before it goes into the string.
                    EmitidosSQL = string.Format("select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}-{1}-01' and '{0}-{1}-{2}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = '{3}' group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, mes, DateTime.DaysInMonth(anio, mes), compInfo.Rfc.Trim().Replace("'", "''"));
                    // Received invoices are those whose receptor is the company and whose emitter
                    // is not, so a self-issued invoice counts only on the issued side. Here the
                    // RFC is quote-escaped but not trimmed in C#, whereas the issued query above
                    // trims it.
                    RecibidosSQL = string.Format("select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}-{1}-01' and '{0}-{1}-{2}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = '{3}' and ltrim(rtrim(RFCEmisorSAT)) <> '{3}' group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, mes, DateTime.DaysInMonth(anio, mes), compInfo.Rfc.Replace("'", "''"));
                }
                else
                {
                    EmitidosSQL = string.Format("select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}-01-01' and '{0}-12-31' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = ltrim(rtrim('{1}')) group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, compInfo.Rfc.Replace("'", "''"));
                    RecibidosSQL = string.Format("select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}-01-01' and '{0}-12-31' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = '{1}' and ltrim(rtrim(RFCEmisorSAT)) <> '{1}' group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, compInfo.Rfc.Trim().Replace("'", "''"));
                }
                // These counts always run on CONFIG.SystemConnectionString, whatever the
                // ConnectionString property holds.
                DataTable dtEmitidos = SqlHelper.ExecuteDatatable(EmitidosSQL, CONFIG.SystemConnectionString);
                foreach (DataRow row in dtEmitidos.Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    int cantidad = Convert.ToInt32(row["cantidad"]);
                    // The grouped query returns only dates that have at least one stored invoice,
                    // so every other day keeps its initial BD count of 0.
                    _lstInfo.Find(x => x.Fecha == _fecha).CantidadEmitidosBD = cantidad;
                }
                //Recibidos analizados
                DataTable dtRecibidos = SqlHelper.ExecuteDatatable(RecibidosSQL, CONFIG.SystemConnectionString);
                foreach (DataRow row in dtRecibidos.Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    int cantidad = Convert.ToInt32(row["cantidad"]);
                    _lstInfo.Find(x => x.Fecha == _fecha).CantidadRecibidosBD = cantidad;
                }

                return _lstInfo;
            }
            catch (Exception ex)
            {
                // The rethrow carries the original message.
                throw new Exception(string.Format("Consultar: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Same pipeline as GetData, except that the book rows come from
        /// GetEntityObjectByRankandProject and both gMaestrasat queries run on builderconnection.
        /// Every count therefore belongs to the project database passed in.
        /// </summary>
        public List<Diario> GetDatabyproject(int mes, int anio, string builderconnection, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                DateTime _fecha;
                List<Diario> _lstInfo = new List<Diario>();
                int j;
                if (mes != 0)
                {
                    _fecha = new DateTime(anio, mes, 1);
                    j = DateTime.DaysInMonth(anio, mes);
                }
                else
                {
                    j = 0;
                    _fecha = new DateTime(anio, 1, 1);
                    for (int i = 1; i <= 12; i++)
                    {
                        j += DateTime.DaysInMonth(anio, i);
                    }
                }
                for (int i = 0; i < j; i++)
                {
                    _lstInfo.Add(new Diario(_fecha));
                    _fecha = _fecha.AddDays(1);
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "CFDI SAT", MssgDet = "Consultando en base al cfdi diario." });
                CLS_SatCfdiDiario_BAL bal = new CLS_SatCfdiDiario_BAL();


                List<CLS_SatCfdiDiarioInfo> _lstCfdiDiarios;
                if (mes != 0)
                {
                    _lstCfdiDiarios = bal.GetEntityObjectByRankandProject(new DateTime(anio, mes, 1), new DateTime(anio, mes, DateTime.DaysInMonth(anio, mes)), builderconnection);
                }
                else
                {
                    _lstCfdiDiarios = bal.GetEntityObjectByRankandProject(new DateTime(anio, 1, 1), new DateTime(anio, 12, 31), builderconnection);
                }
                // The merge follows the rules of GetData: an exact date match, an overwritten
                // count on duplicate rows, and conditional promotion of the side markers.
                foreach (CLS_SatCfdiDiarioInfo item in _lstCfdiDiarios)
                {
                    if (item.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        _lstInfo.Find(x => x.Fecha == item.Fecha).CantidadEmitidosSAT = item.Cantidad;
                        if (item.MasQuinientos)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos = _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;
                        }
                        if (item.Actualizado)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado = _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;
                        }
                        _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;
                    }
                    else
                    {
                        _lstInfo.Find(x => x.Fecha == item.Fecha).CantidadRecibidoSAT = item.Cantidad;
                        if (item.MasQuinientos)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos = _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;
                        }
                        if (item.Actualizado)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado = _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;
                        }
                        _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;
                    }
                }
                CLS_CompaniaBAL compBal = new CLS_CompaniaBAL();
                CLS_CompaniaInfo compInfo = compBal.GetCompaniaInfo();
                if (compInfo == null)
                {
                    throw new Exception("Falta configurar los datos de la empresa");
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "CFDI en el sistema.", MssgDet = "Consultando los CFDI ya en el sistema." });
                //Emitidos analizados
                string EmitidosSQL;
                string RecibidosSQL;
                if (mes != 0)
                {
                    EmitidosSQL = string.Format("select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}-{1}-01' and '{0}-{1}-{2}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = '{3}' group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, mes, DateTime.DaysInMonth(anio, mes), compInfo.Rfc.Trim().Replace("'", "''"));
                    RecibidosSQL = string.Format("select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}-{1}-01' and '{0}-{1}-{2}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = '{3}' and ltrim(rtrim(RFCEmisorSAT)) <> '{3}' group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, mes, DateTime.DaysInMonth(anio, mes), compInfo.Rfc.Replace("'", "''"));
                }
                else
                {
                    EmitidosSQL = string.Format("select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}-01-01' and '{0}-12-31' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = ltrim(rtrim('{1}')) group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, compInfo.Rfc.Replace("'", "''"));
                    RecibidosSQL = string.Format("select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}-01-01' and '{0}-12-31' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = '{1}' and ltrim(rtrim(RFCEmisorSAT)) <> '{1}' group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, compInfo.Rfc.Trim().Replace("'", "''"));
                }
                // These counts use builderconnection, where GetData uses the system connection.
                DataTable dtEmitidos = SqlHelper.ExecuteDatatable(EmitidosSQL, builderconnection);
                foreach (DataRow row in dtEmitidos.Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    int cantidad = Convert.ToInt32(row["cantidad"]);
                    _lstInfo.Find(x => x.Fecha == _fecha).CantidadEmitidosBD = cantidad;
                }
                //Recibidos analizados
                DataTable dtRecibidos = SqlHelper.ExecuteDatatable(RecibidosSQL, builderconnection);
                foreach (DataRow row in dtRecibidos.Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    int cantidad = Convert.ToInt32(row["cantidad"]);
                    _lstInfo.Find(x => x.Fecha == _fecha).CantidadRecibidosBD = cantidad;
                }

                return _lstInfo;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Consultar: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds the day list from the date parts of fechainicial and fechafinal, so times of day
        /// are ignored and both end days are included.
        /// </summary>
        public List<Diario> GetDatabyprojectandfechas(DateTime fechainicial,DateTime fechafinal, string builderconnection, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                List<Diario> _lstInfo = new List<Diario>();
                int j;
                DateTime fechainicialtotal = new DateTime(fechainicial.Year, fechainicial.Month, fechainicial.Day);
                DateTime fechafinaltotal = new DateTime(fechafinal.Year, fechafinal.Month, fechafinal.Day);
                DateTime _fecha = fechainicialtotal;

                // resultado.Days counts the whole days between the two midnights, and the loop
                // runs up to j inclusive; 2024-03-01 to 2024-03-31 gives j 30 and 31 day rows. If
                // fechafinal is earlier than fechainicial, Days is negative and the list stays
                // empty.
                TimeSpan resultado = fechafinaltotal - fechainicialtotal;

                    j = resultado.Days;
                    for (int i = 0; i <= j; i++)
                    {
                        _lstInfo.Add(new Diario(_fecha));
                        _fecha = _fecha.AddDays(1);
                    }
               
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "CFDI SAT", MssgDet = "Consultando en base al cfdi diario." });
                CLS_SatCfdiDiario_BAL bal = new CLS_SatCfdiDiario_BAL();


                // The book rows use the same truncated bounds as the day list, so they cover
                // exactly those days.
                List<CLS_SatCfdiDiarioInfo> _lstCfdiDiarios = bal.GetEntityObjectByRankandProject(fechainicialtotal, fechafinaltotal, builderconnection);
               
                foreach (CLS_SatCfdiDiarioInfo item in _lstCfdiDiarios)
                {
                    if (item.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        _lstInfo.Find(x => x.Fecha == item.Fecha).CantidadEmitidosSAT = item.Cantidad;
                        if (item.MasQuinientos)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos = _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;
                        }
                        if (item.Actualizado)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado = _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;
                        }
                        _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;
                    }
                    else
                    {
                        _lstInfo.Find(x => x.Fecha == item.Fecha).CantidadRecibidoSAT = item.Cantidad;
                        if (item.MasQuinientos)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos = _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;
                        }
                        if (item.Actualizado)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado = _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;
                        }
                        _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;
                    }
                }
                CLS_CompaniaBAL compBal = new CLS_CompaniaBAL();
                CLS_CompaniaInfo compInfo = compBal.GetCompaniaInfo();
                if (compInfo == null)
                {
                    throw new Exception("Falta configurar los datos de la empresa");
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "CFDI en el sistema.", MssgDet = "Consultando los CFDI ya en el sistema." });
                //Emitidos analizados
                string EmitidosSQL;
                string RecibidosSQL;
               
                    // Range bounds are written as yyyy-MM-dd, for example '2024-03-01' to
                    // '2024-03-31'. The issued query trims the RFC on the SQL side, while the
                    // received query trims it in C#.
                    EmitidosSQL = string.Format("select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}' and '{1}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = ltrim(rtrim('{2}')) group by (Convert(date,FechaFacturacionSAT)) order by fecha", fechainicialtotal.ToString("yyyy-MM-dd"), fechafinaltotal.ToString("yyyy-MM-dd"), compInfo.Rfc.Replace("'", "''"));
                    RecibidosSQL = string.Format("select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}' and '{1}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = '{2}' and ltrim(rtrim(RFCEmisorSAT)) <> '{2}' group by (Convert(date,FechaFacturacionSAT)) order by fecha", fechainicialtotal.ToString("yyyy-MM-dd"), fechafinaltotal.ToString("yyyy-MM-dd"), compInfo.Rfc.Trim().Replace("'", "''"));
                
                DataTable dtEmitidos = SqlHelper.ExecuteDatatable(EmitidosSQL, builderconnection);
                foreach (DataRow row in dtEmitidos.Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    int cantidad = Convert.ToInt32(row["cantidad"]);
                    _lstInfo.Find(x => x.Fecha == _fecha).CantidadEmitidosBD = cantidad;
                }
                //Recibidos analizados
                DataTable dtRecibidos = SqlHelper.ExecuteDatatable(RecibidosSQL, builderconnection);
                foreach (DataRow row in dtRecibidos.Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    int cantidad = Convert.ToInt32(row["cantidad"]);
                    _lstInfo.Find(x => x.Fecha == _fecha).CantidadRecibidosBD = cantidad;
                }

                return _lstInfo;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Consultar: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Reconciles whole calendar years against the system database. The day list runs from 1
        /// January of anioinicio to 31 December of aniofin, and the book rows and counts cover the
        /// same span.
        /// </summary>
        public List<Diario> GetDataMultiEmp(int anioinicio, int aniofin, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                List<Diario> _lstInfo = new List<Diario>();
                int j;
                int anios = 1;
                j = 0;
                DateTime _fecha = new DateTime(anioinicio, 01, 01);

                 // anios is the number of years covered, and j sums every month length in them;
                 // 2020 to 2021 gives anios 2 and j 366 + 365 = 731. If aniofin is before
                 // anioinicio, anios is 0 or less, j stays 0 and the day list is empty.
                 anios = anios + (aniofin - anioinicio);
                    for (int i = 1; i <= anios; i++)
                    {
                        for (int mes = 1; mes <= 12; mes++)
                        {
                            j += DateTime.DaysInMonth(anioinicio + i - 1, mes);
                        }

                    }

                for (int i = 0; i < j; i++)
                {
                    _lstInfo.Add(new Diario(_fecha));
                    _fecha = _fecha.AddDays(1);
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "CFDI SAT", MssgDet = "Consultando en base al cfdi diario." });
                CLS_SatCfdiDiario_BAL bal = new CLS_SatCfdiDiario_BAL();


                List<CLS_SatCfdiDiarioInfo> _lstCfdiDiarios;
                    // Book rows for the whole multi-year span come through the BAL in one call.
                    // With an empty day list, any returned row would fail the Find below.
                    _lstCfdiDiarios = bal.GetEntityObjectByRank(new DateTime(anioinicio, 01, 01), new DateTime(aniofin, 12, 31));
                
                foreach (CLS_SatCfdiDiarioInfo item in _lstCfdiDiarios)
                {
                    if (item.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        _lstInfo.Find(x => x.Fecha == item.Fecha).CantidadEmitidosSAT = item.Cantidad;
                        if (item.MasQuinientos)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos = _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;
                        }
                        if (item.Actualizado)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado = _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;
                        }
                        _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;
                    }
                    else
                    {
                        _lstInfo.Find(x => x.Fecha == item.Fecha).CantidadRecibidoSAT = item.Cantidad;
                        if (item.MasQuinientos)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos = _lstInfo.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;
                        }
                        if (item.Actualizado)
                        {
                            _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado = _lstInfo.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;
                        }
                        _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = _lstInfo.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;
                    }
                }
                CLS_CompaniaBAL compBal = new CLS_CompaniaBAL();
                CLS_CompaniaInfo compInfo = compBal.GetCompaniaInfo();
                if (compInfo == null)
                {
                    throw new Exception("Falta configurar los datos de la empresa");
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "CFDI en el sistema.", MssgDet = "Consultando los CFDI ya en el sistema." });
                //Emitidos analizados
                string EmitidosSQL;
                string RecibidosSQL;
               
                    EmitidosSQL = string.Format("select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}-01-01' and '{1}-12-31' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = ltrim(rtrim('{2}')) group by (Convert(date,FechaFacturacionSAT)) order by fecha", anioinicio, aniofin, compInfo.Rfc.Replace("'", "''"));
                    RecibidosSQL = string.Format("select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}-01-01' and '{1}-12-31' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = '{2}' and ltrim(rtrim(RFCEmisorSAT)) <> '{2}' group by (Convert(date,FechaFacturacionSAT)) order by fecha", anioinicio, aniofin, compInfo.Rfc.Trim().Replace("'", "''"));
                
                // These counts also run on CONFIG.SystemConnectionString.
                DataTable dtEmitidos = SqlHelper.ExecuteDatatable(EmitidosSQL, CONFIG.SystemConnectionString);
                foreach (DataRow row in dtEmitidos.Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    int cantidad = Convert.ToInt32(row["cantidad"]);
                    _lstInfo.Find(x => x.Fecha == _fecha).CantidadEmitidosBD = cantidad;
                }
                //Recibidos analizados
                DataTable dtRecibidos = SqlHelper.ExecuteDatatable(RecibidosSQL, CONFIG.SystemConnectionString);
                foreach (DataRow row in dtRecibidos.Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    int cantidad = Convert.ToInt32(row["cantidad"]);
                    _lstInfo.Find(x => x.Fecha == _fecha).CantidadRecibidosBD = cantidad;
                }

                return _lstInfo;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ConsultarMultiEmp: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Turns the day list into a DataSet with two tables. The message table has one row per
        /// day, in input order, with totals, a two-digit month, Msj, Status and an empty Accion.
        /// The detail table holds the per-side counts plus the MasQuinientos text and number. A
        /// null list throws at the foreach and is rethrown with its message only.
        /// </summary>
        DataSet generarRecomendaciones(List<Diario> _Datos)
        {
            try
            {
                DataTable dtPresentacion = new DataTable();
                dtPresentacion.Columns.Add("Fecha", typeof(DateTime));
                dtPresentacion.Columns.Add("SAT", typeof(int));
                dtPresentacion.Columns.Add("BD", typeof(int));
                dtPresentacion.Columns.Add("Status", typeof(int));
                dtPresentacion.Columns.Add("Mes", typeof(string));
                dtPresentacion.Columns.Add("Msj", typeof(string));
                dtPresentacion.Columns.Add("Accion", typeof(string));
                DataTable dtDetalles = new DataTable();
                dtDetalles.Columns.Add("Fecha", typeof(DateTime));
                dtDetalles.Columns.Add("EmitidoSAT", typeof(int));
                dtDetalles.Columns.Add("RecibidoSAT", typeof(int));
                dtDetalles.Columns.Add("EmitidosBD", typeof(int));
                dtDetalles.Columns.Add("RecibidosBD", typeof(int));
                dtDetalles.Columns.Add("Msj5");
                dtDetalles.Columns.Add("+500", typeof(short));
                foreach (Diario item in _Datos)
                {
                    DataRow _New = dtPresentacion.NewRow();
                    DataRow _Det = dtDetalles.NewRow();
                    _Det["Fecha"] = item.Fecha;
                    _Det["EmitidoSAT"] = item.CantidadEmitidosSAT;
                    _Det["RecibidoSAT"] = item.CantidadRecibidoSAT;
                    _Det["EmitidosBD"] = item.CantidadEmitidosBD;
                    _Det["RecibidosBD"] = item.CantidadRecibidosBD;
                    // Msj5 spells out which sides carried the MasQuinientos flag, and "+500"
                    // stores the same marker as a number from 0 to 3.
                    _Det["Msj5"] = item.MasQuinientos == Diario.TiposComprobante.Ninguno ? "" : item.MasQuinientos == Diario.TiposComprobante.Emitidos ? "Análisis de Emitidos supero más de 500 comprobantes en un segundo." : item.MasQuinientos == Diario.TiposComprobante.Recibidos ? "Análisis de Recibidos supero más de 500 comprobantes en un segundo." : "Análisis de Emitidos y Recibidos superaron más de 500 comprobantes en un segundo.";
                    _Det["+500"] = (int)item.MasQuinientos;
                    dtDetalles.Rows.Add(_Det);
                    // Totals add the issued and received sides. SAT 10 + 5 against BD 10 + 5 with
                    // AnalisisExecutado Ambos gives "OK" and Status 1. The same counts with only
                    // Emitidos analysed fall into the next branch instead.
                    int totalXML = item.CantidadEmitidosSAT + item.CantidadRecibidoSAT;
                    int totalBD = item.CantidadEmitidosBD + item.CantidadRecibidosBD;
                    _New["Fecha"] = item.Fecha;
                    _New["SAT"] = totalXML;
                    _New["BD"] = totalBD;
                    _New["Mes"] = item.Fecha.ToString("MM");
                    if (totalXML == totalBD && item.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                    {
                        _New["Msj"] = "OK";
                    }
                    else if (item.AnalisisExecutado != Diario.TiposComprobante.Ambos || (totalBD > totalXML && item.MasQuinientos == Diario.TiposComprobante.Ninguno))
                    {
                        // Reached when a side was never analysed, or when the database holds more
                        // than SAT and no side carried the MasQuinientos flag. Ninguno, or both
                        // SAT sides below their BD counts, gives the general metadata message;
                        // otherwise a side is named. For example, only Emitidos analysed,
                        // Actualizado Emitidos and equal issued counts skip "[E]" and give "[R]",
                        // because AnalisisExecutado is not Recibidos.
                        if (item.AnalisisExecutado == Diario.TiposComprobante.Ninguno || (item.CantidadEmitidosSAT < item.CantidadEmitidosBD && item.CantidadRecibidoSAT < item.CantidadRecibidosBD))
                        {
                            _New["Msj"] = "Analizar por Metadatos";
                        }
                        else
                        {
                            if ((item.AnalisisExecutado != Diario.TiposComprobante.Emitidos && item.AnalisisExecutado != Diario.TiposComprobante.Ambos) || (item.Actualizado != Diario.TiposComprobante.Emitidos && item.Actualizado != Diario.TiposComprobante.Ambos && item.CantidadEmitidosSAT < item.CantidadEmitidosBD))
                            {
                                _New["Msj"] = "Analizar por Metadatos [E]";
                            }
                            else if (item.AnalisisExecutado != Diario.TiposComprobante.Recibidos || item.CantidadRecibidoSAT < item.CantidadRecibidosBD)
                            {
                                _New["Msj"] = "Analizar por Metadatos [R]";
                            }
                        }
                    }
                    else if (totalBD > totalXML && item.MasQuinientos != Diario.TiposComprobante.Ninguno)
                    {
                        // Reached only when both sides were analysed, the database holds more than
                        // SAT and a MasQuinientos marker is set. If neither test matches, as with
                        // marker Recibidos, differing issued counts and equal received counts, Msj
                        // stays DBNull. Its text is empty, so Status becomes 0 with a blank
                        // message.
                        if (item.CantidadEmitidosSAT != item.CantidadEmitidosBD && item.MasQuinientos != Diario.TiposComprobante.Recibidos)
                        {
                            _New["Msj"] = "Metadatos[WS] [E]";
                        }
                        else if (item.MasQuinientos != Diario.TiposComprobante.Emitidos && item.CantidadRecibidoSAT != item.CantidadRecibidosBD)
                        {
                            _New["Msj"] = "Metadatos[WS] [R]";
                        }
                    }
                    else if (totalBD < totalXML)
                    {
                        // Reached with both sides analysed and fewer database rows than SAT.
                        // Example: SAT 600 issued and 100 received against BD 300 and 100. Only
                        // the issued side is short and 600 is not above 2000, so "Descarga +500
                        // [E]" is set. The check below then replaces it with "Descarga UUID",
                        // because both totals are non-zero and 700 − 400 = 300 is under 2000.
                        if (item.CantidadEmitidosSAT > item.CantidadEmitidosBD && item.CantidadRecibidoSAT > item.CantidadRecibidosBD && (item.CantidadEmitidosSAT + item.CantidadRecibidoSAT) < 2000)
                        {
                            _New["Msj"] = "Descarga +500";
                        }
                        else if (item.CantidadEmitidosSAT > item.CantidadEmitidosBD)
                        {
                            _New["Msj"] = item.CantidadEmitidosSAT > 2000 ? "Descarga por WS [E]" : "Descarga +500 [E]";
                        }
                        else if (item.CantidadRecibidoSAT > item.CantidadRecibidosBD)
                        {
                            _New["Msj"] = item.CantidadRecibidoSAT > 2000 ? "Descarga por WS [R]" : "Descarga +500 [R]";
                        }
                        // This replacement applies only when both totals are non-zero and the gap
                        // is under 2000. A day with a BD total of 0 keeps the download message
                        // chosen above.
                        if (totalXML != 0 && totalBD != 0 && totalXML - totalBD < 2000)
                        {
                            _New["Msj"] = totalBD > totalXML ? "Analizar por Metadatos" : "Descarga UUID";
                        }
                    }
                    // Status is 1 only for the exact text "OK". A message left as DBNull reads as
                    // empty text and gives 0.
                    _New["Status"] = _New["Msj"].ToString() == "OK" ? 1 : 0;
                    _New["Accion"]="";
                    dtPresentacion.Rows.Add(_New);
                }
                DataSet _Set = new DataSet();
                _Set.Tables.Add(dtPresentacion);
                _Set.Tables.Add(dtDetalles);
                // The relation links each message row to the detail rows that share its Fecha.
                // Passing false creates no unique or foreign-key constraints, so duplicate dates
                // in the input are not rejected.
                DataRelation _Relacion = new DataRelation("Detalles", dtPresentacion.Columns["Fecha"], dtDetalles.Columns["Fecha"], false);
                _Set.Relations.Add(_Relacion);
                return _Set;
            }
            catch (Exception ex)
            {
                // Only the message survives the rethrow; the original exception type and stack
                // trace are not attached.
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Alternative rule set used by GetRelacionCFDIWS. It ends with an "OK" fallback, so a day
        /// with both SAT sides non-zero and matching totals gets "OK" even when only one side was
        /// analysed. For example, SAT 3 + 2, BD 3 + 2 and AnalisisExecutado Emitidos skip every
        /// branch below and reach that final else.
        /// </summary>
        DataSet generarRecomendacionesWS(List<Diario> _Datos)
        {
            try
            {
                DataTable dtPresentacion = new DataTable();
                dtPresentacion.Columns.Add("Fecha", typeof(DateTime));
                dtPresentacion.Columns.Add("SAT", typeof(int));
                dtPresentacion.Columns.Add("BD", typeof(int));
                dtPresentacion.Columns.Add("Status", typeof(int));
                dtPresentacion.Columns.Add("Mes", typeof(string));
                dtPresentacion.Columns.Add("Msj", typeof(string));
                DataTable dtDetalles = new DataTable();
                dtDetalles.Columns.Add("Fecha", typeof(DateTime));
                dtDetalles.Columns.Add("EmitidoSAT", typeof(int));
                dtDetalles.Columns.Add("RecibidoSAT", typeof(int));
                dtDetalles.Columns.Add("EmitidosBD", typeof(int));
                dtDetalles.Columns.Add("RecibidosBD", typeof(int));
                dtDetalles.Columns.Add("Msj5");
                dtDetalles.Columns.Add("+500", typeof(short));
                foreach (Diario item in _Datos)
                {
                    DataRow _New = dtPresentacion.NewRow();
                    DataRow _Det = dtDetalles.NewRow();
                    _Det["Fecha"] = item.Fecha;
                    _Det["EmitidoSAT"] = item.CantidadEmitidosSAT;
                    _Det["RecibidoSAT"] = item.CantidadRecibidoSAT;
                    _Det["EmitidosBD"] = item.CantidadEmitidosBD;
                    _Det["RecibidosBD"] = item.CantidadRecibidosBD;
                    dtDetalles.Rows.Add(_Det);
                    int totalXML = item.CantidadEmitidosSAT + item.CantidadRecibidoSAT;
                    int totalBD = item.CantidadEmitidosBD + item.CantidadRecibidosBD;
                    _New["Fecha"] = item.Fecha;
                    _New["SAT"] = totalXML;
                    _New["BD"] = totalBD;
                    _New["Mes"] = item.Fecha.ToString("MM");
                    if (totalXML == totalBD && item.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                    {
                        _New["Msj"] = "OK";
                    }
                    else
                    {
                        // This branch is taken when nothing was analysed, either SAT side is zero,
                        // or the database holds more than SAT.
                        if (item.AnalisisExecutado == Diario.TiposComprobante.Ninguno || item.CantidadEmitidosSAT == 0 || item.CantidadRecibidoSAT == 0 || totalBD > totalXML)
                        {
                            // && binds tighter than ||, so the issued side is chosen when issued
                            // SAT is 0 and issued was not analysed, or when received SAT is
                            // non-zero and issued SAT is below issued BD. The received test reads
                            // the same way: received SAT is 0, or issued SAT is non-zero and
                            // received SAT is below received BD. If neither holds, Msj stays empty
                            // and Status is 0.
                            if (item.CantidadEmitidosSAT == 0 && (item.AnalisisExecutado != Diario.TiposComprobante.Emitidos && item.AnalisisExecutado != Diario.TiposComprobante.Ambos) ||
                                item.CantidadRecibidoSAT != 0 && item.CantidadEmitidosSAT < item.CantidadEmitidosBD)
                            {
                                _New["Msj"] = "Metadatos[WS] [E]";
                            }
                            else if (item.CantidadRecibidoSAT == 0 || item.CantidadEmitidosSAT != 0 && item.CantidadRecibidoSAT < item.CantidadRecibidosBD)
                            {
                                _New["Msj"] = "Metadatos[WS] [R]";
                            }
                        }
                        else if (totalBD < totalXML)
                        {
                            // Picks the same download messages as generarRecomendaciones, but the
                            // override below works per side rather than on the totals.
                            if (item.CantidadEmitidosSAT > item.CantidadEmitidosBD && item.CantidadRecibidoSAT > item.CantidadRecibidosBD && (item.CantidadRecibidoSAT + item.CantidadEmitidosSAT) < 2000)
                            {
                                _New["Msj"] = "Descarga +500";
                            }
                            else if (item.CantidadEmitidosSAT > item.CantidadEmitidosBD)
                            {
                                _New["Msj"] = item.CantidadEmitidosSAT > 2000 ? "Descarga por WS [E]" : "Descarga +500 [E]";
                            }
                            else if (item.CantidadRecibidoSAT > item.CantidadRecibidosBD)
                            {
                                _New["Msj"] = item.CantidadRecibidoSAT > 2000 ? "Descarga por WS [R]" : "Descarga +500 [R]";
                            }
                            // When both totals are non-zero, a side whose SAT count exceeds its BD
                            // count by less than 2000 replaces the message with a UUID download
                            // for that side, checking the issued side first. Issued SAT 2500
                            // against BD 1000 first gives "Descarga por WS [E]", then "Descarga
                            // UUID [E]", because the gap of 1500 is under 2000.
                            if (totalXML != 0 && totalBD != 0)
                            {
                                if (item.CantidadEmitidosSAT > item.CantidadEmitidosBD && item.CantidadEmitidosSAT - item.CantidadEmitidosBD < 2000)
                                {
                                    _New["Msj"] = "Descarga UUID [E]";
                                }
                                else if (item.CantidadRecibidoSAT > item.CantidadRecibidosBD && item.CantidadRecibidoSAT - item.CantidadRecibidosBD < 2000)
                                {
                                    _New["Msj"] = "Descarga UUID [R]";
                                }
                            }
                        }
                        else
                        {
                            _New["Msj"] = "OK";
                        }
                    }
                    _New["Status"] = _New["Msj"].ToString() == "OK" ? 1 : 0;
                    dtPresentacion.Rows.Add(_New);
                }
                DataSet _Set = new DataSet();
                _Set.Tables.Add(dtPresentacion);
                _Set.Tables.Add(dtDetalles);
                DataRelation _Relacion = new DataRelation("Detalles", dtPresentacion.Columns["Fecha"], dtDetalles.Columns["Fecha"], false);
                _Set.Relations.Add(_Relacion);
                return _Set;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Builds the same recommendation tables as generarRecomendaciones, then walks the day rows
        /// and the request-status rows together to fill Accion and idsolicitud. The walk assumes
        /// both tables are sorted by date. Days before the first request's start get no request.
        /// </summary>
        DataSet generarRecomendacioneswithacciones(List<Diario> _Datos,DataTable dtsolicitudinfoestatus)
        {
            try
            {
                // The message rules from here to the end of the foreach repeat those of
                // generarRecomendaciones, so a rule change has to be made in both for the two
                // reports to agree.
                DataTable dtPresentacion = new DataTable();
                dtPresentacion.Columns.Add("Fecha", typeof(DateTime));
                dtPresentacion.Columns.Add("SAT", typeof(int));
                dtPresentacion.Columns.Add("BD", typeof(int));
                dtPresentacion.Columns.Add("Status", typeof(int));
                dtPresentacion.Columns.Add("Mes", typeof(string));
                dtPresentacion.Columns.Add("Msj", typeof(string));
                dtPresentacion.Columns.Add("Accion", typeof(string));
                // Filled only by the walk below; days the walk never assigns keep DBNull here.
                dtPresentacion.Columns.Add("idsolicitud", typeof(string));
                DataTable dtDetalles = new DataTable();
                dtDetalles.Columns.Add("Fecha", typeof(DateTime));
                dtDetalles.Columns.Add("EmitidoSAT", typeof(int));
                dtDetalles.Columns.Add("RecibidoSAT", typeof(int));
                dtDetalles.Columns.Add("EmitidosBD", typeof(int));
                dtDetalles.Columns.Add("RecibidosBD", typeof(int));
                dtDetalles.Columns.Add("Msj5");
                dtDetalles.Columns.Add("+500", typeof(short));
                foreach (Diario item in _Datos)
                {
                    DataRow _New = dtPresentacion.NewRow();
                    DataRow _Det = dtDetalles.NewRow();
                    _Det["Fecha"] = item.Fecha;
                    _Det["EmitidoSAT"] = item.CantidadEmitidosSAT;
                    _Det["RecibidoSAT"] = item.CantidadRecibidoSAT;
                    _Det["EmitidosBD"] = item.CantidadEmitidosBD;
                    _Det["RecibidosBD"] = item.CantidadRecibidosBD;
                    _Det["Msj5"] = item.MasQuinientos == Diario.TiposComprobante.Ninguno ? "" : item.MasQuinientos == Diario.TiposComprobante.Emitidos ? "Análisis de Emitidos supero más de 500 comprobantes en un segundo." : item.MasQuinientos == Diario.TiposComprobante.Recibidos ? "Análisis de Recibidos supero más de 500 comprobantes en un segundo." : "Análisis de Emitidos y Recibidos superaron más de 500 comprobantes en un segundo.";
                    _Det["+500"] = (int)item.MasQuinientos;
                    dtDetalles.Rows.Add(_Det);
                    int totalXML = item.CantidadEmitidosSAT + item.CantidadRecibidoSAT;
                    int totalBD = item.CantidadEmitidosBD + item.CantidadRecibidosBD;
                    _New["Fecha"] = item.Fecha;
                    _New["SAT"] = totalXML;
                    _New["BD"] = totalBD;
                    _New["Mes"] = item.Fecha.ToString("MM");
                    if (totalXML == totalBD && item.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                    {
                        _New["Msj"] = "OK";
                    }
                    else if (item.AnalisisExecutado != Diario.TiposComprobante.Ambos || (totalBD > totalXML && item.MasQuinientos == Diario.TiposComprobante.Ninguno))
                    {
                        if (item.AnalisisExecutado == Diario.TiposComprobante.Ninguno || (item.CantidadEmitidosSAT < item.CantidadEmitidosBD && item.CantidadRecibidoSAT < item.CantidadRecibidosBD))
                        {
                            _New["Msj"] = "Analizar por Metadatos";
                        }
                        else
                        {
                            if ((item.AnalisisExecutado != Diario.TiposComprobante.Emitidos && item.AnalisisExecutado != Diario.TiposComprobante.Ambos) || (item.Actualizado != Diario.TiposComprobante.Emitidos && item.Actualizado != Diario.TiposComprobante.Ambos && item.CantidadEmitidosSAT < item.CantidadEmitidosBD))
                            {
                                _New["Msj"] = "Analizar por Metadatos [E]";
                            }
                            else if (item.AnalisisExecutado != Diario.TiposComprobante.Recibidos || item.CantidadRecibidoSAT < item.CantidadRecibidosBD)
                            {
                                _New["Msj"] = "Analizar por Metadatos [R]";
                            }
                        }
                    }
                    else if (totalBD > totalXML && item.MasQuinientos != Diario.TiposComprobante.Ninguno)
                    {
                        if (item.CantidadEmitidosSAT != item.CantidadEmitidosBD && item.MasQuinientos != Diario.TiposComprobante.Recibidos)
                        {
                            _New["Msj"] = "Metadatos[WS] [E]";
                        }
                        else if (item.MasQuinientos != Diario.TiposComprobante.Emitidos && item.CantidadRecibidoSAT != item.CantidadRecibidosBD)
                        {
                            _New["Msj"] = "Metadatos[WS] [R]";
                        }
                    }
                    else if (totalBD < totalXML)
                    {
                        if (item.CantidadEmitidosSAT > item.CantidadEmitidosBD && item.CantidadRecibidoSAT > item.CantidadRecibidosBD && (item.CantidadEmitidosSAT + item.CantidadRecibidoSAT) < 2000)
                        {
                            _New["Msj"] = "Descarga +500";
                        }
                        else if (item.CantidadEmitidosSAT > item.CantidadEmitidosBD)
                        {
                            _New["Msj"] = item.CantidadEmitidosSAT > 2000 ? "Descarga por WS [E]" : "Descarga +500 [E]";
                        }
                        else if (item.CantidadRecibidoSAT > item.CantidadRecibidosBD)
                        {
                            _New["Msj"] = item.CantidadRecibidoSAT > 2000 ? "Descarga por WS [R]" : "Descarga +500 [R]";
                        }
                        if (totalXML != 0 && totalBD != 0 && totalXML - totalBD < 2000)
                        {
                            _New["Msj"] = totalBD > totalXML ? "Analizar por Metadatos" : "Descarga UUID";
                        }
                    }
                    _New["Status"] = _New["Msj"].ToString() == "OK" ? 1 : 0;
                    _New["Accion"] = "";
                    dtPresentacion.Rows.Add(_New);
                }
                // i indexes the current request row, j the next request row, whose FechaInicial
                // closes i's window, and k the day row being assigned. Only k bounds the loop.
                int i=0;
                int j=1;
                int k = 0;
                // With no status rows, no day receives an action or request id. The last request
                // has no next start, so its window stays open to the end of the range.
                DateTime fechaini;
                DateTime fechaini2;

                // Each pass advances either k or j. Once j reaches the row count, i's window has
                // no end, so later passes can only advance k and the loop finishes.
                if (dtPresentacion.Rows.Count > 0 && dtsolicitudinfoestatus.Rows.Count > 0)
                {
                    do
                    {
                        // Every status row reached needs a FechaInicial, since Convert.ToDateTime
                        // throws on DBNull and that aborts the whole DataSet.
                        fechaini = Convert.ToDateTime(dtsolicitudinfoestatus.Rows[i]["FechaInicial"]);
                        fechaini2 = j < dtsolicitudinfoestatus.Rows.Count ? Convert.ToDateTime(dtsolicitudinfoestatus.Rows[j]["FechaInicial"]) : DateTime.MaxValue;

                        DateTime fechareal = Convert.ToDateTime(dtPresentacion.Rows[k]["Fecha"]);

                        // A day belongs to request i when FechaInicial[i] ≤ day < FechaInicial[j].
                        // Example: requests starting on 1 and 10 March, with days 1 to 15 March.
                        // Days 1 to 9 take request 0. On day 10 the window test fails, both
                        // indices move, and days 10 to 15 take request 1, whose next start is
                        // DateTime.MaxValue.
                        if ((fechaini2.Date > fechareal.Date) && fechareal.Date >= fechaini.Date)
                        {
                            // Accion is set only on days whose Status is not 1, while idsolicitud
                            // below is set on every day in the window.
                            if (Convert.ToInt32(dtPresentacion.Rows[k]["Status"]) != 1)
                            {
                                // The status number is turned into the member name of
                                // SolicitudSAT.Status. A value with no matching member
                                // yields null.
                                dtPresentacion.Rows[k]["Accion"] = Enum.GetName(typeof(SolicitudSAT.Status), Convert.ToInt32(dtsolicitudinfoestatus.Rows[i]["EstatusAuditanet"]));
                            }
                            dtPresentacion.Rows[k]["idsolicitud"] = dtsolicitudinfoestatus.Rows[i]["idsolicitud"];

                            k++;
                        }
                        else if (fechareal.Date < fechaini.Date)
                        {
                            k++;
                        }
                        else
                        {
                            // While request i is "Procesando", only j moves forward, so the window
                            // stretches to a later start and i stays current. Otherwise both move
                            // forward by one. Once j passes the last status row, request i stays
                            // open for the remaining days.
                            if (dtsolicitudinfoestatus.Rows[i]["actions"].ToString() == "Procesando")
                            {
                                j++;
                            }
                            else
                            {
                                i++;
                                j++;
                            }
                            

                        }
                    } while (k < dtPresentacion.Rows.Count);
                }

                // Same two-table DataSet and relation as the other builders, with idsolicitud
                // filled for the days the walk assigned.
                DataSet _Set = new DataSet();
                _Set.Tables.Add(dtPresentacion);
                _Set.Tables.Add(dtDetalles);
                DataRelation _Relacion = new DataRelation("Detalles", dtPresentacion.Columns["Fecha"], dtDetalles.Columns["Fecha"], false);
                _Set.Relations.Add(_Relacion);
                return _Set;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        #endregion relaciondecfdi


        /// <summary>
        /// Builds a SQL connection string for a project's eBook database. It reads the DBPROJECTS
        /// row for projectID on the corporate connection and converts it with
        /// CLS_Project.GetEntityObjectDecrypt. It then passes the EbookServer, EbookUser,
        /// EbookPassword and EbookDatabase values to SqlHelper.BuildSQLConnectionString.
        /// </summary>
        public string getProject(int projectID)
        {
            try
            {
                // projectID is an int, so the formatted WHERE clause can only contain a number.
                DataTable dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM DBPROJECTS WHERE PROJECTID={0}", projectID),
CONFIG_CORP.DbMinetraConnectionString, 999);

                CLS_Project cp = new CLS_Project();
                // An unknown projectID returns no rows, and Rows[0] then throws. The catch wraps
                // that as "Error: ...", and unlike the other methods in this class it keeps the
                // original exception as the inner exception.
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo info = cp.GetEntityObjectDecrypt(dt.Rows[0]);

                // The four Ebook values go straight into the connection string builder, so an
                // empty server or database name in the project row only surfaces when the string
                // is used.
                return LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(info.EbookServer, info.EbookUser, info.EbookPassword, info.EbookDatabase);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error: {0}", ex.Message), ex);
            }
        }
    }
}
