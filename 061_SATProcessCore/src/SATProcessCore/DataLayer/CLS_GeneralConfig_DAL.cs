/*
 * Reads and writes the general-configuration record for the SAT browser, kept in the table named
 * by BookName, where a row counts as live only while its NUM_DOC is positive. Reads take the live
 * row with the highest NUM_DOC and map each column into a CLS_GeneralConfig_Info, turning nulls
 * into defaults and decrypting the stored password. Insert and Update turn the same object back
 * into a CLS_FieldValues list, writing booleans as 1/0 text and enums as their integer text, and
 * pass it to the book functions. Delete negates NUM_DOC, which removes the row from the NUM_DOC >
 * 0 queries used here. Insert, Update, Delete and IsGeneralConfigEmpty first look up a header
 * table through CLS_MAESTRA and skip their SQL when none is found.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.BusinessLayer;
using SATProcessCore.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;

namespace SATProcessCore.DataLayer
{
    /// <summary>
    /// Data access for the configuration book. One instance holds a connection string and a scratch
    /// header-table name, and builds SQL by interpolating BookName or the looked-up header table
    /// name directly into the query text.
    /// </summary>
    public class CLS_GeneralConfig_DAL
    {
        #region Public Properties

        /// <summary>
        /// Serves two purposes: it is the table name in the direct SELECT and UPDATE statements,
        /// and it is the book key passed to CLS_MAESTRA and to Functions.InsertinBook and
        /// Functions.UpdateinBook.
        /// </summary>
        public const string BookName = "SATBrowserConfig";

        /// <summary>
        /// Used by every method except the parameterless GetGeneralConfigInfo. If the constructor
        /// found no system connection string, this stays null until a caller assigns it.
        /// </summary>
        public String ConnectionString { get; set; }

        #endregion


        #region Private


        /// <summary>
        /// Overwritten by each call to IsGeneralConfigEmpty, Delete, Update and Insert, and read
        /// only later in that same call. It holds no state that carries from one call to the next.
        /// </summary>
        private string HeaderTableName = string.Empty;
        #endregion

        #region Constructors


        /// <summary>
        /// Copies the global system connection string only when it is non-empty, so an empty global
        /// setting leaves ConnectionString null rather than empty.
        /// </summary>
        public CLS_GeneralConfig_DAL()
        {
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Reads from CONFIG.SystemConnectionString directly, so a ConnectionString assigned on
        /// this instance has no effect here. Returns null when the query gives back no table or no
        /// live row.
        /// </summary>
        public CLS_GeneralConfig_Info GetGeneralConfigInfo()
        {
            DataTable dtbl;

            // Picks the newest live row. For example, with rows whose NUM_DOC values are 3, 5 and
            // -8, the -8 row is filtered out and 5 is returned.
            dtbl = SqlHelper.ExecuteDatatable($"select top 1 * from {BookName} where NUM_DOC > 0 order by NUM_DOC desc;", CONFIG.SystemConnectionString);

            if (dtbl != null && dtbl.Rows.Count > 0)
            {
                return GetGeneralConfigInfo(dtbl.Rows[0]);
            }

            return null;
        }

        /// <summary>
        /// Same query and mapping as the parameterless overload, but against the caller's
        /// connection string, so the configuration can be read from a database other than the
        /// system one.
        /// </summary>
        public CLS_GeneralConfig_Info GetGeneralConfigInfo(string ConnectionString)
        {
            DataTable dtbl;

            dtbl = SqlHelper.ExecuteDatatable($"select top 1 * from {BookName} where NUM_DOC > 0 order by NUM_DOC desc;", ConnectionString);

            if (dtbl != null && dtbl.Rows.Count > 0)
            {
                return GetGeneralConfigInfo(dtbl.Rows[0]);
            }

            return null;
        }

        /// <summary>
        /// Converts one row into the info object. Every column named here must exist in the result
        /// set, otherwise the row indexer throws. Nullable flags become false, and nullable enums
        /// and numbers take the defaults chosen below.
        /// </summary>
        private CLS_GeneralConfig_Info GetGeneralConfigInfo(DataRow row)
        {
            CLS_GeneralConfig_Info confInfo = null;
            if (row != null)
            {
                confInfo = new CLS_GeneralConfig_Info();
                confInfo.TipoFecha = row["TipoFecha"].ToString();
                confInfo.Id = Convert.ToInt32(row["NUM_DOC"]);
                confInfo.FolderFacturasEmitidas = row["dirfacEmitidas"].ToString();
                confInfo.FolderFacturasRecibidas = row["dirfacRecibidas"].ToString();
                confInfo.FolderRetencionesEmitidas = row["dirRetEmitidas"].ToString();
                confInfo.FolderRetencionesRecibidas = row["dirRetRecibidas"].ToString();
                confInfo.ImportErrorPath = row["dirError"].ToString();
                confInfo.ImportProcessedPath = row["dirProcessed"].ToString();
                confInfo.ImportXMLPath = row["dirImport"].ToString();
                // The DBNull test runs before Convert.ToBoolean, so a null flag reads as false
                // instead of throwing.
                confInfo.AutoImmportClient = row["importClient"] != DBNull.Value && Convert.ToBoolean(row["importClient"]);
                confInfo.AutoImmportProduct = row["importProduct"] != DBNull.Value && Convert.ToBoolean(row["importProduct"]);
                confInfo.AutoImmportSupplier = row["importSupplier"] != DBNull.Value && Convert.ToBoolean(row["importSupplier"]);
                confInfo.AutoImmportTrabajador = row["importTrabajador"] != DBNull.Value && Convert.ToBoolean(row["importTrabajador"]);
                confInfo.AutoImportSupplierProduct = row["importSupplierProduct"] != DBNull.Value && Convert.ToBoolean(row["importSupplierProduct"]);
                confInfo.AutoImportTrabajadorProduct = row["importTrabajadorProduct"] != DBNull.Value && Convert.ToBoolean(row["importTrabajadorProduct"]);
                confInfo.MostrarImpuestos = row["MostrarImpuestos"] != DBNull.Value && Convert.ToBoolean(row["MostrarImpuestos"]);
                confInfo.MostrarImpuestosSum = row["MostrarImpuestosSum"] != DBNull.Value && Convert.ToBoolean(row["MostrarImpuestosSum"]);
                confInfo.MostrarImpuestosDet = row["MostrarImpuestosDet"] != DBNull.Value && Convert.ToBoolean(row["MostrarImpuestosDet"]);
                // If decrypting the trimmed stored value gives an empty string, the trimmed raw
                // text is used as the password. Otherwise the decrypted text is used, which means
                // Decrypt runs twice on that path.
                if (String.IsNullOrEmpty(CLS_Encryption.Decrypt(row["ContrasenaSAT"].ToString().Trim())))
                {
                    confInfo.ContrasenaSAT = row["ContrasenaSAT"].ToString().Trim();
                }
                else
                {
                    confInfo.ContrasenaSAT = CLS_Encryption.Decrypt(row["ContrasenaSAT"].ToString().Trim());
                }

                confInfo.FormatOutputName = row["FormatOutputName"].ToString().Trim();
                confInfo.ImportarZalbeno = row["ImportarZalbeno"] != DBNull.Value && Convert.ToBoolean(row["ImportarZalbeno"]);
                confInfo.IDProyZalbeno = row["IDProyZalbeno"].ToString();
                // Has no DBNull check. A null column becomes "" through ToString, and int.Parse
                // then throws FormatException, as it does for any non-numeric text. PartDay1 and
                // PartDay2 below work the same way.
                confInfo.IntervalDays = int.Parse(row["IntervalDays"].ToString().Trim());
                confInfo.TryMonth = row["TryMonth"] != DBNull.Value && Convert.ToBoolean(row["TryMonth"]);
                confInfo.PartDay1 = int.Parse(row["PartDay1"].ToString().Trim());
                confInfo.PartDay2 = int.Parse(row["PartDay2"].ToString().Trim());
                // Unlike IntervalDays, a null download frequency is accepted and becomes 0.
                if (row["frecuenciaDescarga"] != DBNull.Value)
                {
                    confInfo.frecuenciaDescarga = int.Parse(row["frecuenciaDescarga"].ToString().Trim());
                }
                else
                {
                    confInfo.frecuenciaDescarga = 0;
                }

                // Insert and Update store the enum as its integer text, and Enum.Parse also
                // accepts numeric text. For example, a stored "1" comes back as the TipoDescarga
                // member whose value is 1. A null column falls back to Preguntar.
                if (row["descargaAutomatica"] != DBNull.Value)
                {
                    confInfo.descargaAutomatica = (CLS_GeneralConfig_Info.TipoDescarga)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoDescarga), row["descargaAutomatica"].ToString().Trim());
                }
                else
                {
                    confInfo.descargaAutomatica = CLS_GeneralConfig_Info.TipoDescarga.Preguntar;
                }

                // A null import mode defaults to Automatica. Each enum column below has its own
                // fallback member.
                if (row["ImportacionAutomatica"] != DBNull.Value)
                {
                    confInfo.ImportacionAutomatica = (CLS_GeneralConfig_Info.TipoImportacion)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoImportacion), row["ImportacionAutomatica"].ToString().Trim());

                }
                else
                {
                    confInfo.ImportacionAutomatica = CLS_GeneralConfig_Info.TipoImportacion.Automatica;
                }

                // A null monitor mode defaults to Automatico.
                if (row["MonitorAutomatico"] != DBNull.Value)
                {
                    confInfo.MonitorAutomatico = (CLS_GeneralConfig_Info.TipoMonitor)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoMonitor), row["MonitorAutomatico"].ToString().Trim());

                }
                else
                {
                    confInfo.MonitorAutomatico = CLS_GeneralConfig_Info.TipoMonitor.Automatico;
                }
                confInfo.VisualizarInmediatamente = row["VisualizarInmediatamente"] != DBNull.Value && Convert.ToBoolean(row["VisualizarInmediatamente"]);
                // A null backup type defaults to Ninguna.
                if (row["TypeBackupZip"] != DBNull.Value)
                {
                    confInfo.TypeBackupZip = (CLS_GeneralConfig_Info.TipoRespaldo)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoRespaldo), row["TypeBackupZip"].ToString().Trim());

                }
                else
                {
                    confInfo.TypeBackupZip = CLS_GeneralConfig_Info.TipoRespaldo.Ninguna;
                }
                // A null zip path becomes an empty string, so callers get an empty path rather
                // than a null one.
                confInfo.DownloadZipPath = (row["DownloadZipPath"] != DBNull.Value ? row["DownloadZipPath"].ToString() : String.Empty);
                confInfo.ForceAnalysis = (row["ForceAnalysis"] != DBNull.Value && Convert.ToBoolean(row["ForceAnalysis"]));
                confInfo.LimpiarBitacora = (row["LimpiarBitacora"] != DBNull.Value && Convert.ToBoolean(row["LimpiarBitacora"]));
                // A null age becomes 0. Any text that is present must parse as an integer,
                // otherwise FormatException is thrown.
                confInfo.DiasAntiguedad = (row["DiasAntiguedad"] == DBNull.Value ? 0 : int.Parse(row["DiasAntiguedad"].ToString().Trim()));
                // Stored as an empty string when null. The writers later call
                // OutputPath.ToString(), which needs a non-null value.
                confInfo.OutputPath = (row["OutputPath"] == DBNull.Value ? "" : row["OutputPath"].ToString().Trim());
                confInfo.VisualizarResumen = row["VisualizarResumen"] != DBNull.Value && Convert.ToBoolean(row["VisualizarResumen"]);

                return confInfo;
            }

            // Both public overloads pass Rows[0] only after checking that Rows.Count > 0, so from
            // those paths this point is reached only with a null row.
            throw new ArgumentNullException("El Valor del registro especificado está vacio.");
        }

        /// <summary>
        /// Returns false when at least one live row exists in the header table. It returns true
        /// both when no live rows exist and when CLS_MAESTRA yields no header table name.
        /// </summary>
        public bool IsGeneralConfigEmpty()
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableName = maestra.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // Loads every live row just to test that the count is above zero.
                    DataTable dtbl = SqlHelper.ExecuteDatatable($"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0", ConnectionString);
                    if (dtbl != null && dtbl.Rows.Count > 0)
                    {
                        return false;
                    }
                    else
                    {
                        return true;
                    }
                }
            }
            catch (Exception ex)
            {
                // The original exception is replaced by a plain Exception that carries only its
                // message, so callers cannot catch by the original exception type.
                throw new Exception(ex.Message);
            }
            // Reached only when the header table name is null or empty, and that case is reported
            // as empty.
            return true;
        }

        /// <summary>
        /// Soft-deletes by negating NUM_DOC rather than removing the row. Returns the count of rows
        /// changed, which is 0 when Id matches nothing or no header table is found.
        /// </summary>
        public int Delete(int Id)
        {

            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableName = maestra.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // For example, Id 7 becomes -7 and drops out of every NUM_DOC > 0 read.
                    // Passing an Id that is already negative, such as -7, turns it back into 7 and
                    // makes that row live again.
                    return (int)SqlHelper.ExecuteScalar($"UPDATE {HeaderTableName} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {Id}; SELECT @@RowCount ", ConnectionString);
                }
            }
            catch (Exception ex)
            {
                // Like the other methods, this rethrows as a plain Exception with only the
                // message.
                throw new Exception(ex.Message);
            }
            return 0;
        }

        /// <summary>
        /// Writes every configuration column back to the record whose NUM_DOC equals
        /// GeneralConfigInfo.Id. Returns the result of Functions.UpdateinBook, or 0 when the info
        /// is null or no header table is found.
        /// </summary>
        public int Update(CLS_GeneralConfig_Info GeneralConfigInfo)
        {
            try
            {
                if (GeneralConfigInfo != null)
                {

                    List<CLS_FieldValues> fields = new List<CLS_FieldValues>();

                    // The column names here must match those read in the private mapping method,
                    // otherwise saved values would not round-trip.
                    fields.Add(new CLS_FieldValues("dirfacEmitidas", GeneralConfigInfo.FolderFacturasEmitidas, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("dirfacRecibidas", GeneralConfigInfo.FolderFacturasRecibidas, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("dirRetEmitidas", GeneralConfigInfo.FolderRetencionesEmitidas, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("dirRetRecibidas", GeneralConfigInfo.FolderRetencionesRecibidas, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("TipoFecha", GeneralConfigInfo.TipoFecha, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("dirImport", GeneralConfigInfo.ImportXMLPath, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("dirProcessed", GeneralConfigInfo.ImportProcessedPath, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("dirError", GeneralConfigInfo.ImportErrorPath, ModEnums.FieldType.Alfanumerico));
                    // Booleans are sent as "1" or "0" text.
                    fields.Add(new CLS_FieldValues("importClient", (GeneralConfigInfo.AutoImmportClient ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("importProduct", (GeneralConfigInfo.AutoImmportProduct ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("importSupplier", (GeneralConfigInfo.AutoImmportSupplier ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("importSupplierProduct", (GeneralConfigInfo.AutoImportSupplierProduct ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("importTrabajador", (GeneralConfigInfo.AutoImmportTrabajador ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("importTrabajadorProduct", (GeneralConfigInfo.AutoImportTrabajadorProduct ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("MostrarImpuestos", (GeneralConfigInfo.MostrarImpuestos ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("MostrarImpuestosSum", (GeneralConfigInfo.MostrarImpuestosSum ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("MostrarImpuestosDet", (GeneralConfigInfo.MostrarImpuestosDet ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    
                    // The password is trimmed and then encrypted before storage. A null password
                    // reaches Encrypt as null through the null-conditional operator. The reader
                    // decrypts this value, or falls back to the raw text if decryption yields
                    // nothing.
                    fields.Add(new CLS_FieldValues("ContrasenaSAT", CLS_Encryption.Encrypt(GeneralConfigInfo.ContrasenaSAT?.Trim()), ModEnums.FieldType.Clave));
                    fields.Add(new CLS_FieldValues("FormatOutputName", GeneralConfigInfo.FormatOutputName, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("ImportarZalbeno", (GeneralConfigInfo.ImportarZalbeno ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("IDProyZalbeno", GeneralConfigInfo.IDProyZalbeno, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("IntervalDays", GeneralConfigInfo.IntervalDays.ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("TryMonth", (GeneralConfigInfo.TryMonth ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("PartDay1", GeneralConfigInfo.PartDay1.ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("PartDay2", GeneralConfigInfo.PartDay2.ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("frecuenciaDescarga", GeneralConfigInfo.frecuenciaDescarga.ToString(), ModEnums.FieldType.Booleano));
                    // Enums are cast to int and sent as text, which is the form the reader feeds
                    // back to Enum.Parse.
                    fields.Add(new CLS_FieldValues("descargaAutomatica", ((int)GeneralConfigInfo.descargaAutomatica).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("ImportacionAutomatica", ((int)GeneralConfigInfo.ImportacionAutomatica).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("MonitorAutomatico", ((int)GeneralConfigInfo.MonitorAutomatico).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("VisualizarInmediatamente", (GeneralConfigInfo.VisualizarInmediatamente ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("DownloadZipPath", GeneralConfigInfo.DownloadZipPath, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("TypeBackupZip", ((int)GeneralConfigInfo.TypeBackupZip).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("ForceAnalysis", (GeneralConfigInfo.ForceAnalysis ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("LimpiarBitacora", (GeneralConfigInfo.LimpiarBitacora ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("DiasAntiguedad", GeneralConfigInfo.DiasAntiguedad.ToString(), ModEnums.FieldType.Booleano));
                    // A null OutputPath makes ToString throw NullReferenceException, which the
                    // catch below rewraps as a plain Exception.
                    fields.Add(new CLS_FieldValues("OutputPath", GeneralConfigInfo.OutputPath.ToString(), ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("VisualizarResumen", (GeneralConfigInfo.VisualizarResumen ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));

                    CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                    // The header table name serves only to decide whether to write at all. The
                    // write itself is addressed by BookName.
                    HeaderTableName = maestra.GetHeaderTableName(BookName);

                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        // Id selects the record to overwrite, so a value loaded through
                        // GetGeneralConfigInfo must keep its Id for the update to land on the same
                        // row.
                        return Functions.UpdateinBook(BookName, fields, null, GeneralConfigInfo.Id, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // Reached when the info is null or no header table name is found, so 0 covers both
            // "nothing to write" and "no header table".
            return 0;
        }

        /// <summary>
        /// Builds the same column set as Update, with the three import directories listed in a
        /// different order, and creates a new record instead of overwriting one. Any column added
        /// to the reader must be added to both lists.
        /// </summary>
        public int Insert(CLS_GeneralConfig_Info GeneralConfigInfo)
        {
            try
            {
                if (GeneralConfigInfo != null)
                {
                    List<CLS_FieldValues> fields = new List<CLS_FieldValues>();

                    fields.Add(new CLS_FieldValues("dirfacEmitidas", GeneralConfigInfo.FolderFacturasEmitidas, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("dirfacRecibidas", GeneralConfigInfo.FolderFacturasRecibidas, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("dirRetEmitidas", GeneralConfigInfo.FolderRetencionesEmitidas, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("dirRetRecibidas", GeneralConfigInfo.FolderRetencionesRecibidas, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("TipoFecha", GeneralConfigInfo.TipoFecha, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("dirError", GeneralConfigInfo.ImportErrorPath, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("dirProcessed", GeneralConfigInfo.ImportProcessedPath, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("dirImport", GeneralConfigInfo.ImportXMLPath, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("importClient", (GeneralConfigInfo.AutoImmportClient ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("importProduct", (GeneralConfigInfo.AutoImmportProduct ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("importSupplier", (GeneralConfigInfo.AutoImmportSupplier ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("importSupplierProduct", (GeneralConfigInfo.AutoImportSupplierProduct ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("importTrabajador", (GeneralConfigInfo.AutoImmportTrabajador ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("importTrabajadorProduct", (GeneralConfigInfo.AutoImportTrabajadorProduct ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("MostrarImpuestos", (GeneralConfigInfo.MostrarImpuestos ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("MostrarImpuestosSum", (GeneralConfigInfo.MostrarImpuestosSum ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("MostrarImpuestosDet", (GeneralConfigInfo.MostrarImpuestosDet ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    // The password is encrypted here exactly as in Update, so records created by
                    // either path decrypt the same way on read.
                    fields.Add(new CLS_FieldValues("ContrasenaSAT", CLS_Encryption.Encrypt(GeneralConfigInfo.ContrasenaSAT?.Trim()), ModEnums.FieldType.Clave));
                    fields.Add(new CLS_FieldValues("FormatOutputName", GeneralConfigInfo.FormatOutputName, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("ImportarZalbeno", (GeneralConfigInfo.ImportarZalbeno ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("IDProyZalbeno", GeneralConfigInfo.IDProyZalbeno, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("IntervalDays", GeneralConfigInfo.IntervalDays.ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("TryMonth", (GeneralConfigInfo.TryMonth ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("PartDay1", GeneralConfigInfo.PartDay1.ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("PartDay2", GeneralConfigInfo.PartDay2.ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("frecuenciaDescarga", GeneralConfigInfo.frecuenciaDescarga.ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("descargaAutomatica", ((int)GeneralConfigInfo.descargaAutomatica).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("ImportacionAutomatica", ((int)GeneralConfigInfo.ImportacionAutomatica).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("MonitorAutomatico", ((int)GeneralConfigInfo.MonitorAutomatico).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("VisualizarInmediatamente", (GeneralConfigInfo.VisualizarInmediatamente ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("DownloadZipPath", GeneralConfigInfo.DownloadZipPath, ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("TypeBackupZip", ((int)GeneralConfigInfo.TypeBackupZip).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("ForceAnalysis", (GeneralConfigInfo.ForceAnalysis ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("LimpiarBitacora", (GeneralConfigInfo.LimpiarBitacora ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("DiasAntiguedad", GeneralConfigInfo.DiasAntiguedad.ToString(), ModEnums.FieldType.Booleano));
                    fields.Add(new CLS_FieldValues("OutputPath", GeneralConfigInfo.OutputPath.ToString(), ModEnums.FieldType.Alfanumerico));
                    fields.Add(new CLS_FieldValues("VisualizarResumen", (GeneralConfigInfo.VisualizarResumen ? 1 : 0).ToString(), ModEnums.FieldType.Booleano));

                    // The same header-table gate as in Update applies: without a header name,
                    // nothing is inserted and 0 is returned.
                    CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                    HeaderTableName = maestra.GetHeaderTableName(BookName);

                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        // Returns the value given back by Functions.InsertinBook. No Id is passed
                        // in; the new record's NUM_DOC is left to that function.
                        return Functions.InsertinBook(BookName, fields, null, ConnectionString);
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
        /// Sets VisualizarResumen to 1 when Enabled is true and 0 otherwise, only on live rows where
        /// it is still null, so values already chosen are left untouched. Any failure returns 0
        /// instead of throwing.
        /// </summary>
        public int UpdateFieldVisualizarResumen(bool Enabled)
        {
            try
            {
                // Unlike Delete, Insert and Update, this statement targets BookName directly, with
                // no header-table lookup through CLS_MAESTRA.
                return (int)SqlHelper.ExecuteNonQuery($"UPDATE {BookName} SET VisualizarResumen = {(Enabled ? 1 : 0)} WHERE NUM_DOC >0 AND VisualizarResumen IS NULL; SELECT @@RowCount ", ConnectionString);
            }
            catch
            {
                return 0;
            }
        }
        #endregion
    }
}
