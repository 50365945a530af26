/*
 * Reloads a product/service key catalog book, reads it back, registers its lookup help and indexes
 * its key column. VerifyData replaces the whole table in one SQL batch and then realigns the
 * book's folio counter. GetCatalogo returns the stored keys, GetClaveProdServHelp finds or creates
 * the help entry tied to the book, and CreateClaveProductoServicioIndex indexes the book's header
 * table. All of them use the same ConnectionString and book name.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using System.ComponentModel;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CatalogosCFDI;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CatalogosCFDI
{
    public class CLS_CFDIClaveProdServDAL
    {
        /// <summary>
        /// Used as a literal table name in the SQL of VerifyData and GetCatalogo, and as the book
        /// name given to the lookups that resolve the book id and header table.
        /// </summary>
        public const string m_BookName = "CFDIClaveProdServSAT";
        /// <summary>
        /// Stays null when the global configuration or its system connection string is missing; set
        /// it before calling any method in that case.
        /// </summary>
        public string ConnectionString { get; set; }

        public CLS_CFDIClaveProdServDAL()
        {
            if (LORVAVEX.EVRERA.GLOBAL.CONFIG != null && !string.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
            {
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            }
        }

        /// <summary>
        /// Rows are read by position: column 0 becomes Clave and column 1 Descripcion, while
        /// Usuario gets the current user's initials on every row.
        /// </summary>
        public bool VerifyData(System.Data.DataTable TablaClaveProdServ)
        {
            StringBuilder strInsertSQL = new StringBuilder();

            if (TablaClaveProdServ != null && TablaClaveProdServ.Rows.Count > 0)
            {
                // The truncate runs first in the same batch, so afterward the table holds only
                // this table's rows.
                strInsertSQL.AppendLine(string.Format("truncate table {0}", m_BookName));

                foreach (DataRow dr in TablaClaveProdServ.Rows)
                {

                    strInsertSQL.AppendLine(string.Format("insert into {0}(Usuario, Clave, Descripcion)", m_BookName));
                    // Single quotes are doubled in all three values so each stays inside its SQL
                    // string literal.
                    strInsertSQL.AppendLine(string.Format("values('{0}', '{1}', '{2}')",
                        Convert.ToString((object)PROCNASA.GLOBAL.gUsuario.Iniciales).Replace("'", "''"), dr[0].ToString().Replace("'", "''"), dr[1].ToString().Replace("'", "''")));
                }

                // Inserted rows without num_doc take it from cve_enc; then fol_act for this book
                // is set one past the highest num_doc, so a maximum of 250 gives 251.
                strInsertSQL.AppendLine(string.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName));
                strInsertSQL.AppendLine("declare @NextFolio int");
                strInsertSQL.AppendLine(string.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName));
                strInsertSQL.AppendLine(string.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName));
            }

            SqlHelper.ExecuteNonQuery(strInsertSQL.ToString(), ConnectionString);
            return true;
        }

        public DataTable GetCatalogo()
        {
            string[] Fields = new string[]{
                "Clave"
            };
            // With one field listed the query is "select Clave from CFDIClaveProdServSAT where
            // num_doc > 0", so rows whose num_doc is not positive are left out.
            return SqlHelper.ExecuteDatatable(string.Format("select {1} from {0} where num_doc > 0"
                , m_BookName, string.Join(",", Fields)), ConnectionString);
        }

        /// <summary>
        /// Returns the Id of the help entry with this description, creating the entry if it is
        /// missing; returns 0 when the book id is not positive.
        /// </summary>
        public int GetClaveProdServHelp()
        {
            try
            {
                int BookId = new CLS_Conf_Bloq() { ConnectionString = ConnectionString }.GetBookId(m_BookName);
                string HelpDescription = "AYUDA-CFDIClaveProdServSAT";

                if (BookId > 0)
                {
                    CLS_HELP TProv = new CLS_HELP();
                    CLS_TabEstInfo TEI = new CLS_TabEstInfo();
                    TEI.Description = HelpDescription;
                    List<CLS_TabEstInfo> HelpList = TProv.FindBy(TEI);

                    if (HelpList != null && HelpList.Count > 0)
                    {
                        return HelpList[0].Id;
                    }
                    else
                    {
                        CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                        TEI.Field1 = "Clave";
                        TEI.Field2 = "Descripcion";
                        TEI.Field3 = "EstimuloFranjaFronteriza";
                        // The prefix is joined with the book id, so book id 37 gives "AF4-37"; TEI
                        // still carries the description searched for above.
                        TEI.Code = "AF4-" + BookId.ToString();
                        TEI.Header1 = "Clave";
                        TEI.Header2 = "Descripcion";
                        TEI.Header3 = "EstimuloFranjaFronteriza";
                        TEI.TableName = maestra.GetHeaderTableName(m_BookName); ;
                        return TProv.Insert(TEI);
                    }
                }
                else
                {
                    return 0;
                }
            }
            catch (Exception e)
            {
                // Callers receive a plain Exception carrying only the original message.
                throw new Exception(e.Message);
            }
        }
        public bool CreateClaveProductoServicioIndex()
        {
            string strTableName = new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(m_BookName);
            if (!string.IsNullOrWhiteSpace(strTableName))
            {
                StringBuilder strQuery = new StringBuilder();
                // Repeated calls skip creation, because the index is built only when no index of
                // that name exists.
                strQuery.AppendLine(string.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_CLAVEPRODUCTOSERVICIO')", strTableName));
                strQuery.AppendLine(string.Format("CREATE NONCLUSTERED INDEX [idx_{0}_CLAVEPRODUCTOSERVICIO] ON [dbo].[{0}] ([{1}] ASC) ", strTableName, CFDIClaveProdServFieldNames.Clave));
                strQuery.AppendLine(string.Format($"INCLUDE ("));
                strQuery.AppendLine(string.Format($"[{CFDIClaveProdServFieldNames.Descripcion}])"));
                strQuery.AppendLine(string.Format($"WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]"));
                SqlHelper.ExecuteNonQuery(strQuery.ToString(), ConnectionString, 900);
                return true;
            }
            else
            {
                throw new Exception(string.Format("No fue posible encontrar la tabla del book [{0}]", m_BookName));
            }
        }
    }
}
