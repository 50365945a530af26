/*
 * Maintains the SAT product/service key catalog in the CFDIClaveProdServSAT book by sending raw
 * SQL through SqlHelper. VerifyData replaces the table contents with the rows of a DataTable and
 * moves the book's folio counter forward. GetCatalogo reads back the numbered keys,
 * GetClaveProdServHelp finds or registers the book's help entry, and
 * CreateClaveProductoServicioIndex adds a lookup index on the header table. Every method uses
 * ConnectionString, which the constructor fills from the global configuration and a caller may
 * replace.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using System.Collections.Generic;
using System.Data;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CatalogosCFDI
{

    public class CLS_CFDIClaveProdServDAL
    {
        /// <summary>
        /// Book name used both as the table name in the SQL below and as the key for the book, help
        /// and header-table lookups.
        /// </summary>
        public const string m_BookName = "CFDIClaveProdServSAT";

        public string ConnectionString { get; set; }

        public CLS_CFDIClaveProdServDAL()
        {
            if (GLOBAL.CONFIG != null && !string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
        }
        #region Public Methods


        public bool VerifyData(DataTable TablaClaveProdServ)
        {
            StringBuilder sql = new StringBuilder();
            if (TablaClaveProdServ != null && TablaClaveProdServ.Rows.Count > 0)
            {
                sql.AppendLine(string.Format("truncate table {0}", m_BookName));
                foreach (DataRow RowTablaClaveProdServ in TablaClaveProdServ.Rows)
                {
                    sql.AppendLine(string.Format("insert into {0}(Usuario, Clave, Descripcion)", m_BookName));
                    // Each value goes inside single quotes with its apostrophes doubled, so d'or
                    // is written as 'd''or'. Column 0 of the row goes to Clave, column 1 to
                    // Descripcion, and the current user's initials to Usuario.
                    sql.AppendLine(string.Format("values('{0}', '{1}', '{2}')", System.Convert.ToString((object)LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales).Replace("'", "''"), System.Convert.ToString(RowTablaClaveProdServ[0]).Replace("'", "''"), RowTablaClaveProdServ[1].ToString().Replace("'", "''")));
                }
                // Rows just inserted have no num_doc, so they take their cve_enc value. This must
                // run before the MAX below so that the new rows are counted.
                sql.AppendLine(string.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName));
                sql.AppendLine("declare @NextFolio int");
                sql.AppendLine(string.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName));
                // Sets the book's folio counter one past the highest number in use; a max num_doc
                // of 150 sets fol_act to 151.
                sql.AppendLine(string.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName));
            }
            // All statements go to the server as one batch, and the method returns true whenever
            // this call does not throw.
            SqlHelper.ExecuteNonQuery(sql.ToString(), ConnectionString);
            return true;
        }

        /// <summary>
        /// Obtiene el catalogo de ClaveProdServ
        /// </summary>        
        public DataTable GetCatalogo()
        {
            // Returns only the Clave column, and only for rows with a positive num_doc.
            string sql = string.Format("select {1} from {0} where num_doc > 0",
                m_BookName, 
                "Clave");
            return SqlHelper.ExecuteDatatable(sql, ConnectionString);
        }

        public int GetClaveProdServHelp()
        {
            try
            {
                CLS_Conf_Bloq o_conf = new CLS_Conf_Bloq() { ConnectionString = ConnectionString };
                int bookid = o_conf.GetBookId(m_BookName);
                string descriptionHelp = "AYUDA-CFDIClaveProdServSAT";

                // A book id that is not positive skips the lookup, and the method returns 0.
                if (bookid > 0)
                {
                    CLS_HELP helpbook = new CLS_HELP();
                    CLS_TabEstInfo helpinfo = new CLS_TabEstInfo();
                    helpinfo.Description = descriptionHelp;
                    List<CLS_TabEstInfo> lhelps = helpbook.FindBy(helpinfo);

                    if (lhelps != null && lhelps.Count > 0)
                    {
                        return lhelps[0].Id;
                    }
                    else
                    {
                        CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };

                        helpinfo.Field1 = "Clave";
                        helpinfo.Field2 = "Descripcion";
                        helpinfo.Field3 = "EstimuloFranjaFronteriza";
                        // The code joins a fixed prefix to the book id; book 37 gives AF4-37.
                        helpinfo.Code = "AF4-" + bookid;
                        helpinfo.Header1 = "Clave";
                        helpinfo.Header2 = "Descripcion";
                        helpinfo.Header3 = "EstimuloFranjaFronteriza";
                        helpinfo.TableName = objMaestra.GetHeaderTableName(m_BookName);

                        return ((CLS_TAB_EST)helpbook).Insert(helpinfo);
                    }
                }
            }
            catch
                (System.Exception e)
            {
                // The new exception carries only the message, so the original exception type and
                // stack trace are lost.
                throw new System.Exception(e.Message);
            }
            return 0;

        }

        public bool CreateClaveProductoServicioIndex()
        {
            CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
            string tableName = objMaestra.GetHeaderTableName(m_BookName);

            if (!string.IsNullOrWhiteSpace(tableName))
            {
                StringBuilder sbSql = new StringBuilder();
                // The IF guards the one CREATE INDEX statement built over the next lines. For
                // header table T the index is named idx_T_CLAVEPRODUCTOSERVICIO, so a repeated
                // call changes nothing.
                sbSql.AppendLine(string.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_CLAVEPRODUCTOSERVICIO')", tableName));
                sbSql.AppendLine(string.Format("CREATE NONCLUSTERED INDEX [idx_{0}_CLAVEPRODUCTOSERVICIO] ON [dbo].[{0}] ([{1}] ASC) ", tableName,
                    "Clave"));
                // Descripcion is stored in the index leaf level, so lookups by Clave can read it
                // without touching the table.
                sbSql.AppendLine(string.Format("INCLUDE (",new object[0]));
                sbSql.AppendLine(string.Format("[{0}])", "Descripcion"));
                sbSql.AppendLine(string.Format("WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]", new object[0]));

                SqlHelper.ExecuteNonQuery(sbSql.ToString(), ConnectionString, 900);
                return true;
            }
            else
            {
                // Raised when the master lookup returns no header table name; in that case no
                // index statement is sent.
                throw new System.Exception(string.Format("No fue posible encontrar la tabla del book [{0}]", m_BookName));
            }
        }

        #endregion
    }
}
