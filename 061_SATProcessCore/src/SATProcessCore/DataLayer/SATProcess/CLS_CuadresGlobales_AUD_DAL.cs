/*
 * Stores and reads monthly reconciliation audit rows in a table whose physical name is resolved
 * once, in the constructor, from the fixed book name. Rows are mapped field by field into
 * CLS_CuadresGlobales_AUD_Info objects, and entity values are turned back into name/value/type
 * lists for the shared book insert and update helpers. Deleting a row negates its NUM_DOC rather
 * than removing it, and most queries keep only rows with NUM_DOC > 0. The instance is usable only
 * if the global system connection string was set before construction; otherwise the table name
 * stays empty and the lookups, Insert and Update return null or 0. Two methods instead take a
 * caller-supplied connection string, for a named stored procedure and for the earliest year in
 * gMaestraSAT.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.EntityObjects.SATProcess;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Text;

namespace SATProcessCore.DataLayer.SATProcess
{
    /// <summary>
    /// Data access for one book; each instance carries its own connection string and resolved table
    /// name, so these should be ready before any method is called.
    /// </summary>
    public class CLS_CuadresGlobales_AUD_DAL
    {
        #region Globals

        /// <summary>
        /// Created only when a system connection string exists, and used only to resolve
        /// HeaderTableName during construction.
        /// </summary>
        private CLS_MAESTRA MaestraDal;

        /// <summary>
        /// The same key is used to look up the table name and to call InsertinBook and
        /// UpdateinBook, so reads and writes target one book.
        /// </summary>
        public const string BookName = "CuadresGlobales_AUD";
        /// <summary>
        /// Filled from global configuration in the constructor; setting it later does not
        /// re-resolve HeaderTableName.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Stays empty when configuration is missing; GetEntityObject(int),
        /// GetEntityObjectbyAnioMesProjectId, Insert and Update check it, while Delete,
        /// GetResultByAnioAndProjectID and GetCuadresGlobales put it into their SQL as it is.
        /// </summary>
        public string HeaderTableName = String.Empty;

        #endregion Globals

        #region Public Methods-Constructor

        /// <summary>
        /// Resolves connection and table name eagerly, so each new instance makes a database lookup
        /// when configuration is present.
        /// </summary>
        public CLS_CuadresGlobales_AUD_DAL()
        {
            // With no configured connection, ConnectionString stays null, MaestraDal stays null
            // and HeaderTableName keeps its empty default.
            if (!string.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
            {
                ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                // The connection string must be set on the helper before the lookup below, which
                // needs it to reach the database.
                MaestraDal = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
            }
        }

        #region Get Methods

        /// <summary>
        /// Matches Id against NUM_DOC and maps only the first row, returning null when the table
        /// name is unresolved or nothing matches; after Delete(7) the row holds -7, so
        /// GetEntityObject(7) returns null.
        /// </summary>
        public CLS_CuadresGlobales_AUD_Info GetEntityObject(int Id)
        {
            if (!String.IsNullOrEmpty(HeaderTableName))
            {
                // SELECT * means every column read by the DataRow overload must exist in the
                // table, since the DataRow indexer throws for an unknown column name.
                DataTable dtReturn = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1};", HeaderTableName, Id), ConnectionString);
                if (dtReturn != null && dtReturn.Rows.Count > 0)
                    return GetEntityObject(dtReturn.Rows[0]);
            }
            return null;
        }

        /// <summary>
        /// Copies each column only when it is not DBNull, so a NULL column leaves that property at
        /// the default a new Info object has; Id comes from NUM_DOC and is negative for a row that
        /// was soft-deleted.
        /// </summary>
        public CLS_CuadresGlobales_AUD_Info GetEntityObject(DataRow row)
        {
            if (row != null)
            {
                CLS_CuadresGlobales_AUD_Info CuadresGlobales_AUD = new CLS_CuadresGlobales_AUD_Info();
                if (row["NUM_DOC"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.Id = Convert.ToInt32(row["NUM_DOC"]);
                }
                if (row["ProjectId"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.ProjectId = Convert.ToInt32(row["ProjectId"]);
                }
                if (row["Anio"] != DBNull.Value)
                {
                    // Anio and NumeroMes are read as double here, although the lookup methods take
                    // them as int.
                    CuadresGlobales_AUD.Anio = Convert.ToDouble(row["Anio"]);
                }
                if (row["NumeroMes"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.NumeroMes = Convert.ToDouble(row["NumeroMes"]);
                }
                if (row["Mes"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.Mes = row["Mes"].ToString();
                }
                if (row["Porcentaje"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.Porcentaje = Convert.ToDouble(row["Porcentaje"]);
                }
                if (row["Proyecto"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.Proyecto = row["Proyecto"].ToString();
                }
                if (row["MetaDatosCompletos"] != DBNull.Value)
                {
                    // Flag columns go through Convert.ToBoolean, which maps a numeric value to
                    // true when it is nonzero.
                    CuadresGlobales_AUD.MetaDatosCompletos = Convert.ToBoolean(row["MetaDatosCompletos"]);
                }
                if (row["PorcentajeMetadatos"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.PorcentajeMetadatos = Convert.ToDouble(row["PorcentajeMetadatos"]);
                }
                if (row["Metadatos"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.Metadatos = Convert.ToInt32(row["Metadatos"]);
                }
                if (row["TotalMetadatos"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.TotalMetadatos = Convert.ToDouble(row["TotalMetadatos"]);
                }
                if (row["CFDI"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.CFDI = Convert.ToInt32(row["CFDI"]);
                }
                if (row["TotalCFDI"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.TotalCFDI = Convert.ToDouble(row["TotalCFDI"]);
                }
                if (row["MetadatosCancelados"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.MetadatosCancelados = Convert.ToInt32(row["MetadatosCancelados"]);
                }
                if (row["CFDICancelados"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.CFDICancelados = Convert.ToInt32(row["CFDICancelados"]);
                }
                if (row["MetadatosVigentes"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.MetadatosVigentes = Convert.ToInt32(row["MetadatosVigentes"]);
                }
                if (row["CFDIVigentes"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.CFDIVigentes = Convert.ToInt32(row["CFDIVigentes"]);
                }
                if (row["CuadraCantidad"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.CuadraCantidad = Convert.ToBoolean(row["CuadraCantidad"]);
                }
                if (row["CuadraTotal"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.CuadraTotal = Convert.ToBoolean(row["CuadraTotal"]);
                }
                if (row["CuadraCancelados"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.CuadraCancelados = Convert.ToBoolean(row["CuadraCancelados"]);
                }
                if (row["CuadraVigentes"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.CuadraVigentes = Convert.ToBoolean(row["CuadraVigentes"]);
                }
                if (row["Cerrado"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.Cerrado = Convert.ToBoolean(row["Cerrado"]);
                }
                return CuadresGlobales_AUD;
            }
            // A null row throws instead of returning null, unlike the Id-based overload, which
            // returns null when no row is found.
            throw new ArgumentNullException("El Valor del registro especificado está vacio.");
        }

        /// <summary>
        /// Fills a caller-supplied object with the same columns as GetEntityObject(DataRow) but
        /// never touches Id, so the caller's Id survives a refresh; the same instance is returned,
        /// and it must be non-null whenever a column is non-null.
        /// </summary>
        public CLS_CuadresGlobales_AUD_Info GetEntityObjectWithOutNUM_DOC(DataRow row, CLS_CuadresGlobales_AUD_Info CuadresGlobales_AUD)
        {
            if (row != null)
            {
                if (row["ProjectId"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.ProjectId = Convert.ToInt32(row["ProjectId"]);
                }
                if (row["Anio"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.Anio = Convert.ToDouble(row["Anio"]);
                }
                if (row["NumeroMes"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.NumeroMes = Convert.ToDouble(row["NumeroMes"]);
                }
                if (row["Mes"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.Mes = row["Mes"].ToString();
                }
                if (row["Porcentaje"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.Porcentaje = Convert.ToDouble(row["Porcentaje"]);
                }
                if (row["Proyecto"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.Proyecto = row["Proyecto"].ToString();
                }
                if (row["MetaDatosCompletos"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.MetaDatosCompletos = Convert.ToBoolean(row["MetaDatosCompletos"]);
                }
                if (row["PorcentajeMetadatos"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.PorcentajeMetadatos = Convert.ToDouble(row["PorcentajeMetadatos"]);
                }
                if (row["Metadatos"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.Metadatos = Convert.ToInt32(row["Metadatos"]);
                }
                if (row["TotalMetadatos"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.TotalMetadatos = Convert.ToDouble(row["TotalMetadatos"]);
                }
                if (row["CFDI"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.CFDI = Convert.ToInt32(row["CFDI"]);
                }
                if (row["TotalCFDI"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.TotalCFDI = Convert.ToDouble(row["TotalCFDI"]);
                }
                if (row["MetadatosCancelados"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.MetadatosCancelados = Convert.ToInt32(row["MetadatosCancelados"]);
                }
                if (row["CFDICancelados"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.CFDICancelados = Convert.ToInt32(row["CFDICancelados"]);
                }
                if (row["MetadatosVigentes"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.MetadatosVigentes = Convert.ToInt32(row["MetadatosVigentes"]);
                }
                if (row["CFDIVigentes"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.CFDIVigentes = Convert.ToInt32(row["CFDIVigentes"]);
                }
                if (row["CuadraCantidad"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.CuadraCantidad = Convert.ToBoolean(row["CuadraCantidad"]);
                }
                if (row["CuadraTotal"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.CuadraTotal = Convert.ToBoolean(row["CuadraTotal"]);
                }
                if (row["CuadraCancelados"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.CuadraCancelados = Convert.ToBoolean(row["CuadraCancelados"]);
                }
                if (row["CuadraVigentes"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.CuadraVigentes = Convert.ToBoolean(row["CuadraVigentes"]);
                }
                if (row["Cerrado"] != DBNull.Value)
                {
                    CuadresGlobales_AUD.Cerrado = Convert.ToBoolean(row["Cerrado"]);
                }
                return CuadresGlobales_AUD;
            }
            // A null row throws even though the target object was supplied, so nothing on that
            // object is changed.
            throw new ArgumentNullException("El Valor del registro especificado está vacio.");
        }

        /// <summary>
        /// The Mes argument is compared with the NumeroMes column, not the text Mes column; NUM_DOC
        /// &gt; 0 skips soft-deleted rows, and TOP 1 without ORDER BY leaves it to the database
        /// which row comes back if several match.
        /// </summary>
        public CLS_CuadresGlobales_AUD_Info GetEntityObjectbyAnioMesProjectId(int Anio, int Mes,int ProjectId)
        {
            if (!String.IsNullOrEmpty(HeaderTableName))
            {
                DataTable dtReturn = SqlHelper.ExecuteDatatable(String.Format("SELECT TOP 1 * FROM {0} WHERE NUM_DOC >0 AND Anio = {1} AND NumeroMes = {2} AND PROJECTID={3}", HeaderTableName, Anio, Mes, ProjectId), ConnectionString);
                if (dtReturn != null && dtReturn.Rows.Count > 0)
                    return GetEntityObject(dtReturn.Rows[0]);
            }
            return null;
        }

        #endregion Get Methods

        #region Transact Methods

        /// <summary>
        /// Returns 0 without touching the database for a null entity or an unresolved table;
        /// otherwise it returns whatever InsertinBook returns, and Id is not part of the field
        /// list.
        /// </summary>
        public int Insert(CLS_CuadresGlobales_AUD_Info CuadresGlobales_AUD)
        {
            try
            {
                if (CuadresGlobales_AUD == null || string.IsNullOrWhiteSpace(HeaderTableName)) return 0;

                List<CLS_FieldValues> Header_Fields = new List<CLS_FieldValues>();
                // Numbers are sent as their default ToString text, so under a culture with a
                // period separator Porcentaje 12.5 becomes "12.5"; each text is paired with a
                // FieldType tag.
                Header_Fields.Add(new CLS_FieldValues("Anio", CuadresGlobales_AUD.Anio.ToString().Trim(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("ProjectId", CuadresGlobales_AUD.ProjectId.ToString().Trim(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("Proyecto", CuadresGlobales_AUD.Proyecto, ModEnums.FieldType.STRING));
                Header_Fields.Add(new CLS_FieldValues("NumeroMes", CuadresGlobales_AUD.NumeroMes.ToString().Trim(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("Mes", CuadresGlobales_AUD.Mes, ModEnums.FieldType.STRING));
                Header_Fields.Add(new CLS_FieldValues("Porcentaje", CuadresGlobales_AUD.Porcentaje.ToString().Trim(), ModEnums.FieldType.Decimal));
                // Flags are written as "1" or "0", the form the read path turns back into true or
                // false through Convert.ToBoolean.
                Header_Fields.Add(new CLS_FieldValues("MetaDatosCompletos", (CuadresGlobales_AUD.MetaDatosCompletos ? "1" : "0"), ModEnums.FieldType.Boolean));
                Header_Fields.Add(new CLS_FieldValues("PorcentajeMetadatos", CuadresGlobales_AUD.PorcentajeMetadatos.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("Metadatos", CuadresGlobales_AUD.Metadatos.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("TotalMetadatos", CuadresGlobales_AUD.TotalMetadatos.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("CFDI", CuadresGlobales_AUD.CFDI.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("TotalCFDI", CuadresGlobales_AUD.TotalCFDI.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("MetadatosCancelados", CuadresGlobales_AUD.MetadatosCancelados.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("CFDICancelados", CuadresGlobales_AUD.CFDICancelados.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("MetadatosVigentes", CuadresGlobales_AUD.MetadatosVigentes.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("CFDIVigentes", CuadresGlobales_AUD.CFDIVigentes.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("CuadraCantidad", (CuadresGlobales_AUD.CuadraCantidad ? "1" : "0"), ModEnums.FieldType.Boolean));
                Header_Fields.Add(new CLS_FieldValues("CuadraTotal", (CuadresGlobales_AUD.CuadraTotal ? "1" : "0"), ModEnums.FieldType.Boolean));
                Header_Fields.Add(new CLS_FieldValues("CuadraCancelados", (CuadresGlobales_AUD.CuadraCancelados ? "1" : "0"), ModEnums.FieldType.Boolean));
                Header_Fields.Add(new CLS_FieldValues("CuadraVigentes", (CuadresGlobales_AUD.CuadraVigentes ? "1" : "0"), ModEnums.FieldType.Boolean));
                Header_Fields.Add(new CLS_FieldValues("Cerrado", (CuadresGlobales_AUD.Cerrado ? "1" : "0"), ModEnums.FieldType.Boolean));
                // The field list here and the one in Update name the same twenty-one columns in
                // the same order, so a new column has to be added to both and to the two row
                // mappers.
                return Functions.InsertinBook(BookName, Header_Fields, null,ConnectionString);
            }
            catch (Exception ex)
            {
                // Callers get a plain Exception carrying only the inner message; the original
                // exception type and stack trace are not kept.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Sends the full field list, so every column is overwritten with the entity's current
        /// values, including properties that were left at their defaults.
        /// </summary>
        public int Update(CLS_CuadresGlobales_AUD_Info CuadresGlobales_AUD)
        {
            try
            {
                if (CuadresGlobales_AUD == null || string.IsNullOrWhiteSpace(HeaderTableName)) return 0;

                List<CLS_FieldValues> Header_Fields = new List<CLS_FieldValues>();
                Header_Fields.Add(new CLS_FieldValues("Anio", CuadresGlobales_AUD.Anio.ToString().Trim(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("ProjectId", CuadresGlobales_AUD.ProjectId.ToString().Trim(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("Proyecto", CuadresGlobales_AUD.Proyecto, ModEnums.FieldType.STRING));
                Header_Fields.Add(new CLS_FieldValues("NumeroMes", CuadresGlobales_AUD.NumeroMes.ToString().Trim(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("Mes", CuadresGlobales_AUD.Mes, ModEnums.FieldType.STRING));
                Header_Fields.Add(new CLS_FieldValues("Porcentaje", CuadresGlobales_AUD.Porcentaje.ToString().Trim(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("MetaDatosCompletos", (CuadresGlobales_AUD.MetaDatosCompletos ? "1" : "0"), ModEnums.FieldType.Boolean));
                Header_Fields.Add(new CLS_FieldValues("PorcentajeMetadatos", CuadresGlobales_AUD.PorcentajeMetadatos.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("Metadatos", CuadresGlobales_AUD.Metadatos.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("TotalMetadatos", CuadresGlobales_AUD.TotalMetadatos.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("CFDI", CuadresGlobales_AUD.CFDI.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("TotalCFDI", CuadresGlobales_AUD.TotalCFDI.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("MetadatosCancelados", CuadresGlobales_AUD.MetadatosCancelados.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("CFDICancelados", CuadresGlobales_AUD.CFDICancelados.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("MetadatosVigentes", CuadresGlobales_AUD.MetadatosVigentes.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("CFDIVigentes", CuadresGlobales_AUD.CFDIVigentes.ToString(), ModEnums.FieldType.Decimal));
                Header_Fields.Add(new CLS_FieldValues("CuadraCantidad", (CuadresGlobales_AUD.CuadraCantidad ? "1" : "0"), ModEnums.FieldType.Boolean));
                Header_Fields.Add(new CLS_FieldValues("CuadraTotal", (CuadresGlobales_AUD.CuadraTotal ? "1" : "0"), ModEnums.FieldType.Boolean));
                Header_Fields.Add(new CLS_FieldValues("CuadraCancelados", (CuadresGlobales_AUD.CuadraCancelados ? "1" : "0"), ModEnums.FieldType.Boolean));
                Header_Fields.Add(new CLS_FieldValues("CuadraVigentes", (CuadresGlobales_AUD.CuadraVigentes ? "1" : "0"), ModEnums.FieldType.Boolean));
                Header_Fields.Add(new CLS_FieldValues("Cerrado", (CuadresGlobales_AUD.Cerrado ? "1" : "0"), ModEnums.FieldType.Boolean));
                // The row to change is selected by the entity's Id, which must be the NUM_DOC
                // value read from the table.
                return Functions.UpdateinBook(BookName, Header_Fields, null, CuadresGlobales_AUD.Id,ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Soft-deletes by negating NUM_DOC: row 15 becomes -15, so a second Delete(15) matches
        /// nothing, and Delete(-15) would flip it back to 15.
        /// </summary>
        public int Delete(int Id)
        {
            return Convert.ToInt32(SqlHelper.ExecuteNonQuery(string.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id), ConnectionString));
        }

        /// <summary>
        /// Runs a stored procedure named by the caller on the caller's connection, not on
        /// ConnectionString, so it works even when this instance has no resolved table; the
        /// procedure must declare exactly these seven parameter names.
        /// </summary>
        public DataTable ExecReconcileMetaVsCFD(int Anio, int Mes, int ProjectId, string Proyecto, int TotalMetatados, int TotalCFDI, double Porcentaje,string Procedure,string NewConnectionString)
        {
            try
            {
                Hashtable parameters = new Hashtable();
                parameters.Add("@ANIO", Anio);
                parameters.Add("@MES", Mes);
                parameters.Add("@PROJECTID", ProjectId);
                parameters.Add("@PROYECTO", Proyecto);
                parameters.Add("@METADATOS", TotalMetatados);
                parameters.Add("@CFDI", TotalCFDI);
                parameters.Add("@PORCENTAJE", Porcentaje);

                return SqlHelper.GetTableFromStoredProcedure(Procedure, parameters, NewConnectionString, 9999);
            }
            catch (Exception ex)
            {
                // Wraps the failure with the class and method name so the source is visible in the
                // message text.
                throw new Exception("CLS_CuadresGlobales_AUD_DAL.ExecReconcileMetaVsCFD: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns the smallest AnioSAT among rows of gMaestraSAT with NUM_DOC &gt; 0 on the given
        /// connection; for years 2019, 2017 and 2021 it returns 2017, and it returns 0 when there
        /// are no such rows.
        /// </summary>
        public int GetAnioInigMaestra(string NewConnectionString)
        {
            try
            {
                DataTable dt_return = SqlHelper.ExecuteDatatable("select top 1 AnioSAT from gMaestraSAT where NUM_DOC >0 order by AnioSAT asc",NewConnectionString);
                if (dt_return != null && dt_return.Rows.Count > 0)
                {
                    // A NULL AnioSAT makes Convert.ToInt32 throw, and that error is wrapped by the
                    // catch below.
                    return Convert.ToInt32(dt_return.Rows[0]["AnioSAT"]);
                }
                return 0;
            }
            catch (Exception ex)
            {
                // Adds the class and method name to the message, as the other query methods do.
                throw new Exception("CLS_CuadresGlobales_AUD_DAL.GetAnioInigMaestra: " + ex.Message);
            }
        }

        /// <summary>
        /// Lists columns explicitly, leaving out NUM_DOC, so the table carries no row key; rows
        /// come only from NUM_DOC &gt; 0, meaning soft-deleted rows are skipped.
        /// </summary>
        public DataTable GetResultByAnioAndProjectID(int Anio, int ProjectId)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("SELECT");
                sb.AppendLine("ProjectId,");
                sb.AppendLine("Proyecto,");
                sb.AppendLine("Anio,");
                sb.AppendLine("NumeroMes,");
                sb.AppendLine("Mes,");
                sb.AppendLine("Porcentaje,");
                sb.AppendLine("MetaDatosCompletos,");
                sb.AppendLine("PorcentajeMetadatos,");
                sb.AppendLine("Metadatos,");
                sb.AppendLine("TotalMetadatos,");
                sb.AppendLine("CFDI,");
                sb.AppendLine("TotalCFDI,");
                sb.AppendLine("MetadatosCancelados,");
                sb.AppendLine("CFDICancelados,");
                sb.AppendLine("MetadatosVigentes,");
                sb.AppendLine("CFDIVigentes,");
                sb.AppendLine("CuadraCantidad,");
                sb.AppendLine("CuadraTotal,");
                sb.AppendLine("CuadraCancelados,");
                sb.AppendLine("CuadraVigentes,");
                sb.AppendLine("Cerrado");
                sb.AppendLine("FROM "+ HeaderTableName);
                sb.AppendLine("WHERE NUM_DOC > 0");
                // The year filter is always applied; only the project filter is optional.
                sb.AppendLine(string.Format("AND {0} = {1}","Anio",Anio));
                // ProjectId 0 means all projects: Anio 2023 with ProjectId 0 filters by year
                // alone, while ProjectId 5 adds AND PROJECTID = 5.
                sb.AppendLine((ProjectId != 0 ? string.Format("AND {0} = {1}", "ProjectId", ProjectId) : string.Empty));

                // The whole SQL text, the resolved table name included, is upper-cased before it
                // runs.
                return SqlHelper.ExecuteDatatable(sb.ToString().ToUpper(), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_CuadresGlobales_AUD_DAL.GetResultByAnioAndProjectID: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns every live row with all columns, NUM_DOC included, unlike
        /// GetResultByAnioAndProjectID.
        /// </summary>
        public DataTable GetCuadresGlobales()
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendFormat("SELECT * FROM {0} WHERE NUM_DOC > 0;", HeaderTableName);

                return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
            }
            catch {  }
            // Reached when the query throws, so a null result can mean a failed query as well as a
            // null result from SqlHelper.
            return null;
        }

        #endregion Transact Methods

        #endregion Public Methods-Constructor
    }
}
