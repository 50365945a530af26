/*
 * Reads and writes a catalog of investigation statuses stored in the "EstatusInvestigacion" book.
 * Every method first asks CLS_MAESTRA for the book's physical header table name and does nothing
 * when that name comes back empty. Reads select rows with a positive Num_Doc and map each DataRow
 * to a CLS_EstatusInvestigacionInfo. Inserts and updates pass only Estatus and Descripcion to the
 * book's InsertinBook and UpdateinBook functions. Delete negates Num_Doc so the row drops out of
 * every positive-Num_Doc read, and InstallDefaultValues combines GetEntityObject, Update and
 * Insert to seed or rewrite the default statuses.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69
{
    /// <summary>
    /// Holds no state between calls except the connection string and the last table name looked up,
    /// so an instance can be reused for any sequence of calls.
    /// </summary>
    public class CLS_EstatusInvestigacionDAL
    {
        /// <summary>
        /// Used for the table-name lookup and for every query; it stays null when the global
        /// configuration has no connection string, until a caller assigns one.
        /// </summary>
        public String ConnectionString { get; set; }
        /// <summary>
        /// Overwritten by each DML method with its latest lookup; the read methods use a local
        /// variable instead and never touch this field.
        /// </summary>
        private String HeaderTableName = string.Empty;

        /// <summary>
        /// Key passed both to GetHeaderTableName and to InsertinBook/UpdateinBook, so it must match
        /// the book's registered name.
        /// </summary>
        public const string BookName = "EstatusInvestigacion";

        public CLS_EstatusInvestigacionDAL()
        {
            // The global value is copied only when non-empty, leaving any later assignment by the
            // caller as the only other source.
            if (!String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            }
        }

        #region[Funciones GetEntityObject]
        /// <summary>
        /// Returns an empty list, never null, when the table name cannot be resolved or the table
        /// has no active rows.
        /// </summary>
        public List<CLS_EstatusInvestigacionInfo> GetEntityObject()
        {
            try
            {
                CLS_EstatusInvestigacionInfo dummyObject = new CLS_EstatusInvestigacionInfo();
                var CatGenarl = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                String headerTableName = CatGenarl.GetHeaderTableName(BookName);
                List<CLS_EstatusInvestigacionInfo> Lista = new List<CLS_EstatusInvestigacionInfo>();
                // Existe is true when no table name was found, so the query below runs only when
                // it is false.
                bool Existe = String.IsNullOrEmpty(headerTableName);
                if (!Existe)
                {
                    // The num_doc > 0 filter hides rows that Delete has negated.
                    var ConsultaDatos = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0;", headerTableName), ConnectionString);
                    foreach (DataRow row in ConsultaDatos.Rows)
                    {
                        Lista.Add(GetEntityObject(row));
                    }
                }
                return Lista;
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as a plain Exception carrying only the original message;
                // the other methods here do the same.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Columns holding DBNull leave the matching property at its default; a missing column name
        /// makes the indexer throw, which is rethrown through the catch below.
        /// </summary>
        public CLS_EstatusInvestigacionInfo GetEntityObject(DataRow row)
        {
            var info = new CLS_EstatusInvestigacionInfo();
            try
            {
                if (row["Num_Doc"] != DBNull.Value)
                {
                    info.Id = Convert.ToInt32(row["Num_Doc"]);
                }
                if (row["Estatus"] != DBNull.Value)
                {
                    info.Estatus = row["Estatus"].ToString();
                }
                if (row["Descripcion"] != DBNull.Value)
                {
                    info.Descripcion = row["Descripcion"].ToString();
                }
                return info;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns null both when the table name is unresolved and when no active row matches.
        /// Because of the num_doc &gt; 0 condition, any id of zero or below yields null: after
        /// Delete(3) the row holds -3, and both GetEntityObject(3) and GetEntityObject(-3) return
        /// null.
        /// </summary>
        public CLS_EstatusInvestigacionInfo GetEntityObject(Int32 id)
        {
            try
            {
                CLS_EstatusInvestigacionInfo dummyObject = new CLS_EstatusInvestigacionInfo();
                var CatGenarl = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                String headerTableName = CatGenarl.GetHeaderTableName(BookName);
                bool Existe = String.IsNullOrEmpty(headerTableName);
                if (!Existe)
                {
                    DataTable ConsultaDatos = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc >0) and (num_doc ={1})", headerTableName, id), ConnectionString);
                    if (ConsultaDatos != null && ConsultaDatos.Rows.Count > 0)
                    {
                        return GetEntityObject(ConsultaDatos.Rows[0]);
                    }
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

        #region[Funciones DML]

        /// <summary>
        /// Returns whatever InsertinBook returns, or 0 when the info is null or the table name is
        /// unresolved. Descripcion must be non-null, since ToString is called on it.
        /// </summary>
        public int Insert(CLS_EstatusInvestigacionInfo Articulo69Info)
        {
            try
            {
                if (Articulo69Info != null)
                {
                    List<CoreFoundation.Common.DataLayer.CLS_FieldValues> _columnList = new List<CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                    _columnList.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("Estatus", Articulo69Info.Estatus, FieldType.varchar));
                    _columnList.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", Articulo69Info.Descripcion.ToString(), FieldType.varchar));

                    var CatGenarl = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                    HeaderTableName = CatGenarl.GetHeaderTableName(BookName);
                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, _columnList, null, ConnectionString);
                    }
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Reads the Estatus and Descripcion columns from the row; a DBNull value becomes an empty
        /// string through ToString, and the row's own key column is not used.
        /// </summary>
        public int Insert(DataRow nRow)
        {
            try
            {
                if (nRow != null)
                {
                    List<CoreFoundation.Common.DataLayer.CLS_FieldValues> _columnList = new List<CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                    _columnList.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("Estatus", nRow["Estatus"].ToString(), FieldType.varchar));
                    _columnList.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", nRow["Descripcion"].ToString(), FieldType.varchar));

                    var CatGenarl = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                    HeaderTableName = CatGenarl.GetHeaderTableName(BookName);
                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, _columnList, null, ConnectionString);
                    }
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Rewrites the row whose Num_Doc equals Id. Int32.MinValue marks "nothing attempted" (null
        /// info or unresolved table), which differs from Insert's 0.
        /// </summary>
        public int Update(CLS_EstatusInvestigacionInfo Articulo69Info)
        {
            try
            {
                if (Articulo69Info != null)
                {
                    List<CoreFoundation.Common.DataLayer.CLS_FieldValues> _columnList = new List<CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                    _columnList.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("Estatus", Articulo69Info.Estatus, FieldType.varchar));
                    _columnList.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", Articulo69Info.Descripcion.ToString(), FieldType.varchar));

                    var CatGenarl = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                    HeaderTableName = CatGenarl.GetHeaderTableName(BookName);
                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, _columnList, null, Articulo69Info.Id, ConnectionString);
                    }
                }
                return Int32.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// The row must carry an "Id" column, which supplies the key passed to UpdateinBook;
        /// Estatus and Descripcion come from the same row.
        /// </summary>
        public int Update(DataRow nRow)
        {
            try
            {
                if (nRow != null)
                {
                    List<CoreFoundation.Common.DataLayer.CLS_FieldValues> _columnList = new List<CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                    _columnList.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("Estatus", nRow["Estatus"].ToString(), FieldType.varchar));
                    _columnList.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", nRow["Descripcion"].ToString(), FieldType.varchar));

                    var CatGenarl = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                    HeaderTableName = CatGenarl.GetHeaderTableName(BookName);
                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, _columnList, null, Convert.ToInt32(nRow["Id"]), ConnectionString);
                    }
                }
                return Int32.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        public int Delete(Int32 id)
        {
            try
            {
                var CatGenarl = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = CatGenarl.GetHeaderTableName(BookName);
                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    return Convert.ToInt32(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@ROWCOUNT;", HeaderTableName, id), ConnectionString));
                }
                return Int32.MinValue;

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns an empty DataTable when the table name is unresolved; otherwise returns NUM_DOC,
        /// Estatus and descripcion of the active rows.
        /// </summary>
        public DataTable ListaEstatusInvestigacion()
        {
            DataTable dt = new DataTable();
            try
            {
                var CatGenarl = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = CatGenarl.GetHeaderTableName(BookName);
                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT NUM_DOC,Estatus,descripcion FROM {0} where NUM_DOC>0;", HeaderTableName), ConnectionString);
                }
                return dt;

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Seeds defaults in three cases, judged from one list read before any write. If rows exist
        /// but none is "En Plazo", Ids 1–4 are rewritten and four statuses are inserted. If rows
        /// exist but none is "Remover Estatus", that status is inserted. If no rows exist, four
        /// defaults are inserted and true is returned. Every other path returns false, even when
        /// writes were made.
        /// </summary>
        public bool InstallDefaultValues()
        {
            try
            {
                var EstatusInvestigacion = GetEntityObject();
                // Both lookups use the snapshot taken before any write, so the second block still
                // inserts "Remover Estatus" after the first block has run.
                var Remover = EstatusInvestigacion.FirstOrDefault(x => x.Estatus == "Remover Estatus");
                var EnPlazo = EstatusInvestigacion.FirstOrDefault(x => x.Estatus == "En Plazo");
                // Example: a table holding four active rows, none named "En Plazo" or "Remover
                // Estatus", ends with rows 1–4 rewritten, five new rows inserted, and a result of
                // false.
                if (EstatusInvestigacion != null && EstatusInvestigacion.Count() > 0 && EnPlazo == null)
                {
                    CLS_EstatusInvestigacionInfo info1 = new CLS_EstatusInvestigacionInfo { Id = 1, Estatus = "En Plazo", Descripcion = "Está dentro del plazo de 30 días hábiles para acreditar las operaciones contando a partir del día en que se publicó el proveedor como Definitivo en el Diario Oficial de la Federación." };
                    // The results of these Update and Insert calls are not checked; rows 1 to 4
                    // are assumed to exist and to be active under those Num_Doc values.
                    Update(info1);
                    CLS_EstatusInvestigacionInfo info2 = new CLS_EstatusInvestigacionInfo { Id = 2, Estatus = "Presentado", Descripcion = "Se presentó documentación al SAT dentro del plazo de 30 días y se encuentra en espera de la resolución." };
                    Update(info2);
                    CLS_EstatusInvestigacionInfo info3 = new CLS_EstatusInvestigacionInfo { Id = 3, Estatus = "Resolución positiva", Descripcion = "El SAT reconoce la existencia de las operaciones." };
                    Update(info3);
                    CLS_EstatusInvestigacionInfo info4 = new CLS_EstatusInvestigacionInfo { Id = 4, Estatus = "Resolución negativa", Descripcion = "El SAT no reconoce la existencia de las operaciones." };
                    Update(info4);
                    // These four entries carry no Id, because InsertinBook does not receive one.
                    CLS_EstatusInvestigacionInfo info5 = new CLS_EstatusInvestigacionInfo { Estatus = "No presentado", Descripcion = "No se entregó documentación al SAT dentro del plazo de 30 días, está en proceso de recabar información y/o ya se cuenta con la documentación en espera de que se ejerzan facultades de comprobación." };
                    Insert(info5);
                    CLS_EstatusInvestigacionInfo info6 = new CLS_EstatusInvestigacionInfo { Estatus = "Autocorrección", Descripcion = "La compañía reconoce el riesgo de las operaciones y optó por autocorregir los cálculos fiscales." };
                    Insert(info6);
                    CLS_EstatusInvestigacionInfo info7 = new CLS_EstatusInvestigacionInfo { Estatus = "Medio de defensa", Descripcion = "El SAT determinó un crédito fiscal y la compañía interpuso un medio de defensa." };
                    Insert(info7);
                    CLS_EstatusInvestigacionInfo info8 = new CLS_EstatusInvestigacionInfo { Estatus = "No aplica", Descripcion = "Es cliente, No se le dio efecto fiscal a los comprobantes, No se tuvieron operaciones." };
                    Insert(info8);
                }
                if (EstatusInvestigacion != null && EstatusInvestigacion.Count() > 0 && Remover == null)
                {
                    CLS_EstatusInvestigacionInfo info1 = new CLS_EstatusInvestigacionInfo { Estatus = "Remover Estatus", Descripcion = "Estatus Sin Definir." };
                    Insert(info1);
                }
                // An unresolved table name also produces an empty list, so this branch then runs,
                // each Insert returns 0, and the method still returns true.
                if (EstatusInvestigacion != null && EstatusInvestigacion.Count() <= 0)
                {
                    // The list is replaced only to collect the four defaults, which are then
                    // inserted in the order they were added.
                    EstatusInvestigacion = new List<CLS_EstatusInvestigacionInfo>();
                    CLS_EstatusInvestigacionInfo info1 = new CLS_EstatusInvestigacionInfo();
                    info1.Estatus = "En Plazo";
                    info1.Descripcion = "Está dentro del plazo de 30 días hábiles para acreditar las operaciones contando a partir del día en que se publicó el proveedor como Definitivo en el Diario Oficial de la Federación.";
                    EstatusInvestigacion.Add(info1);
                    info1 = new CLS_EstatusInvestigacionInfo();
                    info1.Estatus = "En Proceso";
                    info1.Descripcion = "La Investigación esta en Proceso";
                    EstatusInvestigacion.Add(info1);
                    info1 = new CLS_EstatusInvestigacionInfo();
                    info1.Estatus = "Finalizado";
                    info1.Descripcion = "Investigacion Finalizada.";
                    EstatusInvestigacion.Add(info1);
                    info1 = new CLS_EstatusInvestigacionInfo();
                    info1.Estatus = "Remover Estatus";
                    info1.Descripcion = "Estatus Sin Definir.";
                    EstatusInvestigacion.Add(info1);
                    foreach (var item in EstatusInvestigacion)
                    {
                        Insert(item);
                    }
                    // True is returned only for the empty-table seeding path.
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        #endregion
    }
}
