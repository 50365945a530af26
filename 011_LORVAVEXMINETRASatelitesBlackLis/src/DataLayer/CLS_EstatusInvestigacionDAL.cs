/*
 * Reads and writes the investigation-status catalog, which is kept in a book table whose physical
 * name is looked up from BookName through CLS_MAESTRA on every call. Reads run SELECT statements
 * through SqlHelper and turn each DataRow into a CLS_EstatusInvestigacionInfo with the DataRow
 * overload of GetEntityObject. Inserts and updates instead pass field/value lists to the eBOOK
 * Functions helpers, while Delete runs its own SQL. Every method needs ConnectionString to be set
 * first, either here from the global configuration or later by the caller. InstallDefaultValues
 * uses GetEntityObject and Insert to seed the catalog.
 */
namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using LORVAVEX.EVRERA.DataAccess;
    using CoreFoundation.Common.DataLayer;
    using CoreFoundation.eBOOK.DataLayer;
    using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;

    /// <summary>
    /// Book Name             : EstatusInvestigacion
    /// SubjectArea Name      : EstatusInvestigacion
    /// Header Table Name     : BK_EstatusInvestigacion
    /// Header Table Label    : BK_Etiqueta_EstatusInvestigacion
    /// </summary >
    public class CLS_EstatusInvestigacionDAL
    {
        #region [ Constructors ]

        /// <summary>
        /// Copies the global system connection string only when it is non-empty; otherwise
        /// ConnectionString stays null until a caller assigns it, and every query below depends on
        /// it.
        /// </summary>
        public CLS_EstatusInvestigacionDAL()
        {
            if (!string.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
        }

        #endregion

        #region [ Variable Declaration ]

        /// <summary>
        /// Key used both to resolve the physical header table name and to address the book in
        /// InsertinBook and UpdateinBook.
        /// </summary>
        public const string BookName = "EstatusInvestigacion";

        private string mConnectionString;

        /// <summary>
        /// Overwritten by each insert, update, delete and list call with the freshly resolved table
        /// name, whereas the GetEntityObject overloads keep the name in a local variable.
        /// </summary>
        private string mHeaderTableName = string.Empty;

        #endregion

        #region [ Properties ]

        public string ConnectionString
        {
            get
            {
                return this.mConnectionString;
            }

            set
            {
                this.mConnectionString = value;
            }
        }

        #endregion

        #region [ Private Methods ]

        #endregion

        #region [ Public Methods ]

        #region [ GET ]

        public List<CLS_EstatusInvestigacionInfo> GetEntityObject()
        {
            try
            {
                CLS_EstatusInvestigacionInfo entityX = new CLS_EstatusInvestigacionInfo();
                // The table name is resolved again on each call; an empty result means the book
                // could not be resolved, and the method then returns an empty list rather than
                // null.
                string headerTableName = new CLS_MAESTRA() { ConnectionString = this.ConnectionString }.GetHeaderTableName(BookName);

                List<CLS_EstatusInvestigacionInfo> entity = new List<CLS_EstatusInvestigacionInfo>();
                if (!string.IsNullOrEmpty(headerTableName))
                {
                    // Each row is mapped through the DataRow overload, which reads
                    // BK_EstatusInvestigacion_Id, the key of the header table aliased here.
                    foreach (System.Data.DataRow row in SqlHelper.ExecuteDatatable($"select *, {headerTableName}_Id as Id from {headerTableName}", this.ConnectionString).Rows)
                        entity.Add(this.GetEntityObject(row));
                }

                return entity;
            }
            catch (Exception ex)
            {
                // Callers receive a plain Exception that carries only the original message, so the
                // original exception type and stack are not passed on; every method below follows
                // the same pattern.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Builds one entity from a row, so the row must contain the three BK_ columns read below.
        /// Any column holding DBNull leaves that property at its default, for example Id stays 0.
        /// </summary>
        public CLS_EstatusInvestigacionInfo GetEntityObject(DataRow row)
        {
            try
            {

                CLS_EstatusInvestigacionInfo entity = new CLS_EstatusInvestigacionInfo();

                #region [ Principal ]


                if (row["BK_EstatusInvestigacion_Id"] != DBNull.Value)
                    entity.Id = Convert.ToInt32(row["BK_EstatusInvestigacion_Id"]);

                if (row["BK_Estatus_EstatusInvestigacion"] != DBNull.Value)
                    entity.Estatus = row["BK_Estatus_EstatusInvestigacion"].ToString();

                if (row["BK_Descripcion_EstatusInvestigacion"] != DBNull.Value)
                    entity.Descripcion = row["BK_Descripcion_EstatusInvestigacion"].ToString();

                return entity;
                #endregion
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }
        /// <summary>
        /// Returns null both when the book's table cannot be resolved and when no row has the given
        /// id. When several rows match, only the first one is mapped.
        /// </summary>
        public CLS_EstatusInvestigacionInfo GetEntityObject(int id)
        {
            try
            {
                CLS_EstatusInvestigacionInfo entity = new CLS_EstatusInvestigacionInfo();
                string headerTableName = new CLS_MAESTRA() { ConnectionString = this.ConnectionString }.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(headerTableName))
                {
                    // Unlike the list query, no Id alias is added here, because the DataRow
                    // mapping reads BK_EstatusInvestigacion_Id directly.
                    DataTable dtResult = SqlHelper.ExecuteDatatable($"select * from {headerTableName} where BK_EstatusInvestigacion_Id = {id}", this.ConnectionString);
                    if (dtResult != null && dtResult.Rows.Count > 0)
                        return this.GetEntityObject(dtResult.Rows[0]);

                    return null;
                }

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        #endregion

        #region [ INSERT ]
        /// <summary>
        /// Returns whatever InsertinBook returns, or 0 when the argument is null or the table name
        /// cannot be resolved.
        /// </summary>
        public int Insert(CLS_EstatusInvestigacionInfo Articulo69Info)
        {
            try
            {
                if (Articulo69Info != null)
                {

                    // These column names must match the ones read in GetEntityObject(DataRow) so
                    // that an inserted record can be read back. The Id is not sent, and the
                    // Descripcion value goes through ToString.
                    List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> fieldsValuesBook = new List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>()
                    {
 
                        #region [ Crear Logica de campos Libro ]


                        new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues( "BK_Estatus_EstatusInvestigacion", Articulo69Info.Estatus, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING),
                        new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues( "BK_Descripcion_EstatusInvestigacion", Articulo69Info.Descripcion.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING)
 
                        #endregion

                    };

                    CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA functions = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                    // The name is checked only to confirm that the book is resolvable;
                    // InsertinBook itself receives BookName, not this table name.
                    this.mHeaderTableName = functions.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(this.mHeaderTableName))
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, fieldsValuesBook, null, this.ConnectionString);
                }

                return 0;
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }
        /// <summary>
        /// Inserta un registro desde un Row
        /// </summary>
        /// <param name="nRow"></param>
        /// <returns></returns>
        public int Insert(System.Data.DataRow nRow)
        {
            try
            {
                // Row-based variant for callers holding a DataRow, for example from
                // ListaEstatusInvestigacion. A DBNull column becomes an empty string through
                // ToString instead of being skipped.
                if (nRow != null)
                {

                    List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> fieldsValuesBook = new List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>()
                    {

                        #region [ Crear Logica de campos Libro ]


                        new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues( "BK_Estatus_EstatusInvestigacion", nRow["BK_Estatus_EstatusInvestigacion"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING),
                        new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues( "BK_Descripcion_EstatusInvestigacion", nRow["BK_Descripcion_EstatusInvestigacion"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING)

                        #endregion

                     };

                    CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA functions = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                    this.mHeaderTableName = functions.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(this.mHeaderTableName))
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, fieldsValuesBook, null, this.ConnectionString);
                }

                return 0;
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        #endregion ]

        #region [ UPDATE ]
        /// <summary>
        /// Writes both catalog fields to the record identified by Id. It returns int.MinValue, not
        /// the 0 used by Insert, when the argument is null or the book cannot be resolved.
        /// </summary>
        public int Update(CLS_EstatusInvestigacionInfo Articulo69Info)
        {
            try
            {
                if (Articulo69Info != null)
                {

                    List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> fieldsValuesBook = new List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>()
                    {

                        #region [ Crear Logica de campos Libro ]


                        new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues( "BK_Estatus_EstatusInvestigacion", Articulo69Info.Estatus, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING),
                        new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues( "BK_Descripcion_EstatusInvestigacion", Articulo69Info.Descripcion.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING)


                    #endregion

                };

                    CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA functions = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                    this.mHeaderTableName = functions.GetHeaderTableName(BookName);
                    // The target record is chosen only by the entity's Id, so an entity with Id 0
                    // (never loaded from the table) updates whatever record 0 means to
                    // UpdateinBook.
                    if (!string.IsNullOrEmpty(this.mHeaderTableName))
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, fieldsValuesBook, null, Articulo69Info.Id, this.ConnectionString);
                }
                return int.MinValue;
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }
        /// <summary>
        /// Actualiza un registro desde un Row
        /// </summary>
        /// <param name="nRow"></param>
        /// <returns></returns>
        public int Update(System.Data.DataRow nRow)
        {
            try
            {
                if (nRow != null)
                {

                    List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> fieldsValuesBook = new List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>()
                    {

                        #region [ Crear Logica de campos Libro ]


                        new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues( "BK_Estatus_EstatusInvestigacion", nRow["BK_Estatus_EstatusInvestigacion"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING),
                        new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues( "BK_Descripcion_EstatusInvestigacion", nRow["BK_Descripcion_EstatusInvestigacion"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING)


                    #endregion

                };

                    CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA functions = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                    this.mHeaderTableName = functions.GetHeaderTableName(BookName);
                    // The row must carry a non-null BK_EstatusInvestigacion_Id, because
                    // Convert.ToInt32 on DBNull throws before UpdateinBook is reached.
                    if (!string.IsNullOrEmpty(this.mHeaderTableName))
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, fieldsValuesBook, null, Convert.ToInt32(nRow["BK_EstatusInvestigacion_Id"]), this.ConnectionString);
                }
                return int.MinValue;
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        #endregion ]

        #region [ DELETE ]
        /// <summary>
        /// Elimina un registro por su Id
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        public int Delete(int id)
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA functions = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                this.mHeaderTableName = functions.GetHeaderTableName(BookName);
                // The batch deletes and then selects @@ROWCOUNT, so the scalar is the number of
                // rows removed: 1 when the id existed, 0 when it did not. int.MinValue is returned
                // only when the table name cannot be resolved.
                if (!string.IsNullOrEmpty(this.mHeaderTableName))
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("Delete from {0} WHERE BK_EstatusInvestigacion_Id = {1}; SELECT @@ROWCOUNT;", mHeaderTableName, id), this.ConnectionString));

                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        #endregion ]

        #region [ CUSTOM METHODS ]

        /// <summary>
        /// Returns the raw table with an added Id alias column. When the book cannot be resolved,
        /// the result is an empty DataTable with no columns rather than null.
        /// </summary>
        public System.Data.DataTable ListaEstatusInvestigacion()
        {
            System.Data.DataTable dtResult = new System.Data.DataTable();

            try
            {

                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA functions = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                this.mHeaderTableName = functions.GetHeaderTableName(BookName);
                // The assignment to dtResult inside the return has no later effect; the query
                // result is returned directly.
                if (!string.IsNullOrEmpty(mHeaderTableName))
                    return dtResult = SqlHelper.ExecuteDatatable(string.Format("Select *, BK_EstatusInvestigacion_Id as Id from {0}", mHeaderTableName), this.ConnectionString);

                return dtResult;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Installs the default values.
        /// </summary>
        /// <returns></returns>
        public bool InstallDefaultValues()
        {
            try
            {
                // GetEntityObject never returns null here; it either throws or returns a list,
                // which is empty when the table is empty or cannot be resolved.
                List<CLS_EstatusInvestigacionInfo> listaEstatus = this.GetEntityObject();
                // Exact, case-sensitive comparison on Estatus; a row stored as "En Investigacion"
                // would not count as present.
                CLS_EstatusInvestigacionInfo Estatus = listaEstatus.Where(a => a.Estatus == "En investigacion").FirstOrDefault();

                // Case where the catalog already has entries but lacks "En investigacion". For
                // example, with only "Legal" and "Judicial" stored, that single status is
                // inserted, and the method still returns false because the next branch needs an
                // empty list.
                if (listaEstatus != null && listaEstatus.Count > 0 && Estatus == null)
                {
                    CLS_EstatusInvestigacionInfo encurso = new CLS_EstatusInvestigacionInfo()
                    {
                        Estatus = "En investigacion",
                        Descripcion = "El caso se encuentra en investigacion",
                    };
                    this.Insert(encurso);
                }
                // Case of an empty catalog. All four defaults are inserted in this order. If the
                // table cannot be resolved, each Insert returns 0 and nothing is written, yet the
                // method still returns true.
                if (listaEstatus != null && listaEstatus.Count <= 0)
                {
                    listaEstatus = new List<CLS_EstatusInvestigacionInfo>();

                    CLS_EstatusInvestigacionInfo particular = new CLS_EstatusInvestigacionInfo();
                    particular.Estatus = "En estudio";
                    particular.Descripcion = "El caso se encuentra en estudio";
                    listaEstatus.Add(particular);

                    particular = new CLS_EstatusInvestigacionInfo();
                    particular.Estatus = "Legal";
                    particular.Descripcion = "El caso se lleva a una audiencia de carcter legal";
                    listaEstatus.Add(particular);

                    particular = new CLS_EstatusInvestigacionInfo();
                    particular.Estatus = "Judicial";
                    particular.Descripcion = "El caso sigue un proceso judicial";
                    listaEstatus.Add(particular);

                    particular = new CLS_EstatusInvestigacionInfo();
                    particular.Estatus = "En investigacion";
                    particular.Descripcion = "El caso se encuentra en investigacion";
                    listaEstatus.Add(particular);

                    foreach (CLS_EstatusInvestigacionInfo estatus in listaEstatus)
                        this.Insert(estatus);

                    // True means only that the empty-catalog branch ran; the results of the
                    // individual Insert calls are not checked.
                    return true;
                }
                // Reached when the catalog already had rows, whether or not the missing "En
                // investigacion" status was just added.
                return false;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }


        #endregion


        #endregion
    }
}
