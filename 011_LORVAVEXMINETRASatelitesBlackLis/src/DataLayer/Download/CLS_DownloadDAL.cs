/*
 * Builds, fills and inspects SQL Server tables whose columns are described by a "Columns" table
 * read from XML, with each row giving a Name, a TipoDato (Text, Entero, Logico and, for temporary
 * tables, Fecha), a LongDato length and a 1-based OrderCSV position. ImportarCSVLN drives the main
 * path: it picks a connection string, reads the column definitions and the CSV, maps each CSV line
 * onto an empty copy of the destination table from GetStructureLN, then calls TruncateTable,
 * BulkIns and UpdateFolioActual in that order. Methods that take no connection argument share the
 * ConnectionString property, which the constructor fills from CONFIG. Table creation is split
 * between AlterTableDinamic/CreateTableDinamic for permanent tables and
 * CreateTableTMP/CreateTableRFCIndividual plus the SqlConnection overloads of the bulk copy for
 * '#' tables. The remaining methods read counts and earliest dates back from the LN69 and LN69B
 * tables and the temporary tables.
 */
using System;
using LORVAVEX.EVRERA.DataAccess;
using System.Data;
using System.Globalization;
using System.Text;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.GeneralConfig;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Funciones;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Download
{
    /// <summary>
    /// Carries no state besides the connection string; every other value comes in through
    /// parameters or is read from the database on each call.
    /// </summary>
    public class CLS_DownloadDAL
    {
        /// <summary>
        /// Stays null when CONFIG.SystemConnectionString is empty, so callers then have to assign
        /// ConnectionString before using any method that does not take its own connection.
        /// </summary>
        private string _connString;
        public const string BookNameLN69 = "LN69";
        public const string BookNameLN69B = "LN69B";
        /// <summary>
        /// The '#' prefix makes SQL Server treat these as local temporary tables, which exist only
        /// within the session (connection) that created them.
        /// </summary>
        public const string BookNameLN69TMP = "#LN69_TMP";
        public const string BookNameLN69BTMP = "#LN69B_TMP";
        public const string BookNameRFC = "#RFCs";

        public string ConnectionString
        {
            get
            {
                return _connString;
            }
            set
            {
                _connString = value;
            }
        }

        public const string XMLName69 = "LN69_Local.xml";

        public const string XMLName69B = "LN69B_Local.xml";

        /// <summary>
        /// Copies the system connection string only when it is non-empty; otherwise
        /// ConnectionString keeps its default of null.
        /// </summary>
        public CLS_DownloadDAL()
        {
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
            }
        }

        /// <summary>
        /// Wraps a column name in brackets and doubles any closing bracket inside it, so the whole
        /// name stays one identifier; for example a]b becomes [a]]b].
        /// </summary>
        private static string QuoteIdentifier(object name)
        {
            return "[" + Convert.ToString(name).Replace("]", "]]") + "]";
        }

        /// <summary>
        /// Accepts only plain digits (after trimming outer spaces) or the word MAX in any case and
        /// returns them normalized, so " 050 " gives "50" and "max" gives "MAX"; a sign, a decimal
        /// point, a value beyond the int range or any other text throws ArgumentException, which
        /// aborts the table statement being built.
        /// </summary>
        private static string VarcharLength(object longDato)
        {
            string sLength = Convert.ToString(longDato).Trim();
            int iLength;
            if (int.TryParse(sLength, NumberStyles.None, CultureInfo.InvariantCulture, out iLength))
            {
                return iLength.ToString(CultureInfo.InvariantCulture);
            }
            if (string.Equals(sLength, "MAX", StringComparison.OrdinalIgnoreCase))
            {
                return "MAX";
            }
            throw new ArgumentException("Longitud de columna no valida: " + sLength);
        }

        #region Metodos para Ingresar la LN

        /// <summary>
        /// Opens its own connection from NewConn and maps IdBook, Folio and NUsuario plus every
        /// column named in the "Columns" table, each to the destination column of the same name;
        /// once any mapping exists SqlBulkCopy sends only mapped columns, and a mapped name missing
        /// from dt or from the table makes WriteToServer throw, unwrapped.
        /// </summary>
        public void BulkIns(DataTable dt, string TableName, DataSet ds, string NewConn)
        {
            using (SqlBulkCopy bulkCopy = new SqlBulkCopy(NewConn))
            {
                bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("IdBook", "IdBook"));
                bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Folio", "Folio"));
                bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NUsuario", "NUsuario"));
                foreach (DataRow dr in ds.Tables["Columns"].Rows)
                {
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping(dr["Name"].ToString(), dr["Name"].ToString()));
                }
                bulkCopy.DestinationTableName = TableName;
                // BulkCopyTimeout is in seconds, so a single write may run for up to 1000 seconds
                // before it is cancelled.
                bulkCopy.BulkCopyTimeout = 1000;
                bulkCopy.WriteToServer(dt);
                bulkCopy.Close();
            }
        }

        /// <summary>
        /// Maps only the defined columns, not IdBook, Folio or NUsuario. Any failure is passed to
        /// the caller.
        /// </summary>
        public void BulkIns(DataTable dt, string TableName, DataSet ds, SqlConnection _Connect)
        {
            try
            {
                // Using the caller's SqlConnection keeps the copy in that connection's session,
                // which is what lets it reach a '#' table created on the same connection.
                using (SqlBulkCopy bulkCopy = new SqlBulkCopy(_Connect))
                {
                    foreach (DataRow dr in ds.Tables["Columns"].Rows)
                    {
                        bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping(dr["Name"].ToString(), dr["Name"].ToString()));
                    }
                    bulkCopy.DestinationTableName = TableName;
                    bulkCopy.BulkCopyTimeout = 1000;
                    bulkCopy.WriteToServer(dt);
                    bulkCopy.Close();
                }
            }
            catch (Exception ex) { throw new Exception("ERROR EN BulkIns: " + ex.Message); }
        }

        /// <summary>
        /// Removes every row of TableName on NewConn; only the message of the inner error is kept
        /// in the rethrown exception.
        /// </summary>
        public void TruncateTable(string TableName, string NewConn)
        {
            try
            {
                SqlHelper.ExecuteNonQuery("TRUNCATE TABLE " + TableName, NewConn);
            }
            catch (Exception ex)
            {
                throw new Exception("ERROR EN TruncateTable: " + ex.Message);
            }
        }

        /// <summary>
        /// Runs against ConnectionString and returns 1 when the statements succeed and 0 when
        /// anything throws, including a bad LongDato from VarcharLength, so the caller gets no
        /// error text.
        /// </summary>
        public int AlterTableDinamic(DataSet ds, string TableName)
        {
            try
            {
                var str = new StringBuilder();

                string sColumStr = string.Empty;

                var dtColumCheck = new DataTable();

                dtColumCheck.Columns.Add("ColumnName", typeof(string));

                // An existing table only gains the columns it lacks; existing columns are never
                // changed or removed.
                if (CheckExistingTable(TableName) == 1)
                {
                    //Se verifica si hay nuevas columnas que se deben agregar a las tablas
                    StringBuilder sbText = new StringBuilder();
                    // With no DataSet, no "Columns" table or an empty one, nothing is executed and
                    // the method still returns 1.
                    if (ds != null && ds.Tables.Contains("Columns") && ds.Tables["Columns"].Rows.Count > 0)
                    {

                        //Se obtiene los columnas de la tabla destino
                        foreach (DataColumn drTablaDestino in SqlHelper.ExecuteDatatable("SELECT * FROM " + TableName, ConnectionString).Columns)
                        {
                            // Id, CrTime and NUsuario are left out of the list of existing
                            // columns.
                            if (drTablaDestino.ColumnName != "Id")
                            {
                                if (drTablaDestino.ColumnName != "CrTime" && drTablaDestino.ColumnName != "NUsuario")
                                {
                                    DataRow dr = dtColumCheck.NewRow();
                                    dr["ColumnName"] = drTablaDestino.ColumnName;
                                    dtColumCheck.Rows.Add(dr);
                                }
                            }
                        }

                        // Declared outside the loop, so a row whose TipoDato matches none of the
                        // three cases keeps the type chosen for the previous missing column.
                        string sTipoDato = string.Empty;

                        foreach (DataRow dr in ds.Tables["Columns"].Rows)
                        {
                            // DataTable.Select compares case-insensitively by default and LIKE
                            // without wildcards matches the whole name, so a column RFC already
                            // present as rfc is not added again.
                            if (dtColumCheck.Select("ColumnName LIKE '" + dr["Name"].ToString() + "'").Length == 0)
                            {
                                if (dr["TipoDato"].ToString() == "Text")
                                {
                                    sTipoDato = "VARCHAR(" + VarcharLength(dr["LongDato"]) + ")";
                                }

                                if (dr["TipoDato"].ToString() == "Entero")
                                {
                                    sTipoDato = "INT";
                                }

                                if (dr["TipoDato"].ToString() == "Logico")
                                {
                                    sTipoDato = "BIT";
                                }

                                // Every missing column becomes its own ALTER TABLE line, added as
                                // NULL so existing rows can take it, and all lines go to the
                                // server as one batch.
                                sbText.AppendLine("ALTER TABLE " + TableName + " ADD " + QuoteIdentifier(dr["Name"]) + " " + sTipoDato + " NULL");

                            }
                        }

                        // The batch is sent only when at least one column was found missing.
                        if (!string.IsNullOrEmpty(sbText.ToString()))
                        {
                            SqlHelper.ExecuteNonQuery(sbText.ToString(), ConnectionString);
                        }

                        //Limpia mi tabla que me ayuda para verificar que columnas se deben agregar a la tabla destino
                        dtColumCheck.Clear();
                    }
                }
                else
                {
                    str = new StringBuilder();
                    // Here Id is a plain INT NOT NULL, unlike the IDENTITY primary key that
                    // DropTablaLN creates.
                    str.AppendLine("CREATE TABLE " + TableName + "(Id INT NOT NULL,");
                    sColumStr = CreateTableDinamic(ds.Tables["Columns"]);
                    str.AppendFormat(sColumStr + ")");

                    if (!string.IsNullOrEmpty(str.ToString()))
                    {
                        SqlHelper.ExecuteNonQuery(str.ToString(), ConnectionString);
                    }
                }

                return 1;
            }
            catch
            {
                // Any failure, from the existence check to the DDL, ends up as 0 here.
                return 0;
            }
        }

        /// <summary>
        /// object_id with type 'U' is non-null only for a user table, so a view or other object
        /// with the same name counts as missing; a null or empty result also yields 0, while query
        /// errors are rethrown wrapped.
        /// </summary>
        public int CheckExistingTable(string TableName)
        {
            try
            {

                var sConn = ConnectionString;

                var sbText = new StringBuilder();
                sbText.AppendLine("IF object_id('" + TableName + "', 'U') is NOT NULL");
                sbText.AppendLine("BEGIN");
                sbText.AppendLine("	SELECT 1 AS TablaValida");
                sbText.AppendLine("END");
                sbText.AppendLine("ELSE BEGIN");
                sbText.AppendLine("	SELECT 0 AS TablaValida");
                sbText.AppendLine("END");

                DataTable dtResult = SqlHelper.ExecuteDatatable(sbText.ToString(), sConn);
                if (dtResult != null)
                {
                    if (dtResult.Rows.Count > 0)
                    {
                        return Convert.ToInt32(dtResult.Rows[0]["TablaValida"].ToString());
                    }
                    else
                    {
                        return 0;
                    }
                }
                else
                {
                    return 0;
                }

            }
            catch (Exception ex)
            {
                throw new Exception("ERROR EN CheckExistingTable: " + ex.Message);
            }
        }

        /// <summary>
        /// Builds the column list for CREATE TABLE; rows (RFC, Text, 13) and (Activo, Logico) give
        /// "[RFC] VARCHAR(13) NULL,[Activo] BIT NULL".
        /// </summary>
        public string CreateTableDinamic(DataTable dt)
        {
            try
            {
                string colum = string.Empty;
                string ColumStr = string.Empty;

                foreach (DataRow dr in dt.Rows)
                {
                    // Only Text, Entero and Logico are recognised; any other TipoDato leaves the
                    // column with no type, because colum is reset after each row.
                    if (dr["TipoDato"].ToString() == "Text")
                    {
                        colum = "VARCHAR(" + VarcharLength(dr["LongDato"]) + ")";
                    }

                    if (dr["TipoDato"].ToString() == "Entero")
                    {
                        colum = "INT";
                    }

                    if (dr["TipoDato"].ToString() == "Logico")
                    {
                        colum = "BIT";
                    }

                    ColumStr = ColumStr + "," + QuoteIdentifier(dr["Name"]) + " " + colum + " NULL";
                    colum = string.Empty;
                }

                // Drops the leading comma; with no rows the string is empty, Substring throws and
                // the error surfaces as ERROR EN CreateTableDinamic.
                ColumStr = ColumStr.Substring(1);

                return ColumStr;
            }
            catch (Exception ex)
            {
                throw new Exception("ERROR EN CreateTableDinamic: " + ex.Message);
            }
        }

        /// <summary>
        /// TOP 0 returns the column names and types with no rows, giving an empty template whose
        /// typed columns shape every row ImportarCSVLN builds.
        /// </summary>
        public DataTable GetStructureLN(string TablaName, string NewConn)
        {
            DataTable dt = new DataTable();
            try
            {
                dt = SqlHelper.ExecuteDatatable("SELECT TOP 0 * FROM " + TablaName, NewConn);
            }
            catch (Exception ex)
            {

                throw new Exception("ERROR AL OBTENER LA ESTRUCTURA DE LN EN LA BASE DE DATOS LOCAL, POR FAVOR VERIFIQUE QUE LA ESTRUCTURA ESTA COMPLETA, ERROR: " + ex.Message);
            }
            return dt;
        }

        /// <summary>
        /// Reads column definitions from DirXML and data from DirCSVLN, turns each CSV line into a
        /// row of the book's header table, replaces that table's contents and records the new folio
        /// count on the book.
        /// </summary>
        public void ImportarCSVLN(string DirXML, string DirCSVLN, string BookName)
        {
            try
            {
                string sNewConn;

                int iTotalRegistros;

                int iIdLibro;

                string sTableName;

                DataTable dtStructureLN = new DataTable();

                CLS_ConfiguracionLNBAL cls_configuracionLNBAL = new CLS_ConfiguracionLNBAL();

                CLS_ConfiguracionLNInfo clS_ConfiguracionLNInfo;

                // A project id above zero selects a project-specific connection string from
                // Funciones; otherwise the shared ConnectionString is used, and every later
                // database call in this method uses the chosen one.
                clS_ConfiguracionLNInfo = cls_configuracionLNBAL.GetGeneralConfigInfo();

                if (clS_ConfiguracionLNInfo.IdProject > 0)
                {
                    Funciones cls_funciones = new Funciones();
                    sNewConn = cls_funciones.NewConnectionString(clS_ConfiguracionLNInfo.IdProject);
                }
                else
                {
                    sNewConn = ConnectionString;
                }

                DataSet ds = new DataSet();

                // The XML must yield a "Columns" table with Name, TipoDato and OrderCSV (and
                // LongDato for text), because the row mapping and BulkIns both read it.
                ds.ReadXml(DirXML);

                DataTable dt = CLS_Excel.GetCSVFile69NewLocal(DirCSVLN);

                CoreFoundation.eBook.BusinessLayer.CLS_Book cls_book = new CoreFoundation.eBook.BusinessLayer.CLS_Book();
                cls_book.ConnectionString = sNewConn;
                CLS_BookInfo clS_BookInfo = new CLS_BookInfo();
                // The id of the book named BookName is written into the IdBook column of every
                // imported row.
                int iIdBook = cls_book.GetBook(BookName).Id;

                //Save book information
                iIdLibro = iIdBook;
                //Save total folios
                iTotalRegistros = 1;

                // The destination table is looked up by book name rather than taken from the XML.
                sTableName = new CLS_MAESTRA() { ConnectionString = sNewConn }.GetHeaderTableName(BookName);

                //Obtiene la estructura de la LN
                dtStructureLN = GetStructureLN(sTableName, sNewConn);

                //Comienza la Lectura del CSV
                foreach (DataRow drCSV in dt.Rows)
                {
                    // Lines whose first cell is exactly "Version 1" are skipped and do not consume
                    // a folio.
                    if (drCSV[0].ToString() != "Version 1")
                    {
                        DataRow drLN = dtStructureLN.NewRow();

                        foreach (DataColumn dc in dtStructureLN.Columns)
                        {
                            try
                            {
                                // Id is never assigned here, and BulkIns has no mapping for it.
                                if (dc.ColumnName != "Id")
                                {
                                    if (dc.ColumnName == "CrTime")
                                    {
                                        // The short date string follows the current culture and is
                                        // converted by the DataTable to the CrTime column's type.
                                        drLN["CrTime"] = DateTime.Now.ToShortDateString();
                                    }
                                    else if (dc.ColumnName == "NUsuario")
                                    {
                                        // The initials come from the gUsuario object of the
                                        // statically imported GLOBAL class.
                                        drLN["NUsuario"] = gUsuario.Iniciales;
                                    }
                                    else if (dc.ColumnName == "IdBook")
                                    {
                                        drLN["IdBook"] = iIdLibro;
                                    }
                                    else if (dc.ColumnName == "Folio")
                                    {
                                        // Folios follow the order of the kept CSV lines, starting
                                        // at 1.
                                        drLN["Folio"] = iTotalRegistros;
                                    }
                                    else if (dc.ColumnName != "LNClass" && dc.ColumnName != "LNValidated" && dc.ColumnName != "LNClassification" && dc.ColumnName != "LNListaVersion" && dc.ColumnName != "NAduanaLN")
                                    {
                                        // These five columns, and any column without a matching
                                        // "Columns" row, are left unset in the new row; the lookup
                                        // is a case-insensitive whole-name match.
                                        DataRow[] drs = ds.Tables["Columns"].Select("Name like '" + dc.ColumnName + "'");

                                        if (drs.Length > 0)
                                        {
                                            if (drs[0]["TipoDato"].ToString() == "Text")
                                            {
                                                // OrderCSV is 1-based, so OrderCSV 3 reads drCSV[2];
                                                // single quotes are removed from text values.
                                                drLN[dc.ColumnName] = drCSV[(Convert.ToInt32(drs[0]["OrderCSV"]) - 1)].ToString().Replace("'", string.Empty);
                                            }

                                            if (drs[0]["TipoDato"].ToString() == "Entero")
                                            {
                                                drCSV[(Convert.ToInt32(drs[0]["OrderCSV"]) - 1)].ToString();

                                                // An empty Entero cell is stored as DBNull;
                                                // otherwise the text is assigned and the DataTable
                                                // converts it to the column's type, throwing if it
                                                // cannot, as with "abc" into an int column.
                                                if (!string.IsNullOrEmpty(drCSV[(Convert.ToInt32(drs[0]["OrderCSV"]) - 1)].ToString()))
                                                {
                                                    drLN[dc.ColumnName] = drCSV[(Convert.ToInt32(drs[0]["OrderCSV"]) - 1)].ToString();
                                                }
                                                else
                                                {
                                                    drLN[dc.ColumnName] = DBNull.Value;
                                                }
                                            }

                                            if (drs[0]["TipoDato"].ToString() == "Logico")
                                            {
                                                // Comparison is done after trimming and
                                                // upper-casing, so " true " gives true; any other
                                                // text, such as 1 or an empty cell, leaves the
                                                // column unset.
                                                if (drCSV[(Convert.ToInt32(drs[0]["OrderCSV"]) - 1)].ToString().ToUpper().Trim() == "FALSE")
                                                {
                                                    drLN[dc.ColumnName] = false;
                                                }
                                                else if (drCSV[(Convert.ToInt32(drs[0]["OrderCSV"]) - 1)].ToString().ToUpper().Trim() == "TRUE")
                                                {
                                                    drLN[dc.ColumnName] = true;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // Only the message is carried over, then wrapped again by the
                                // outer handler.
                                throw new Exception(ex.Message);
                            }
                        }
                        // The row joins the template table only after all its columns were filled,
                        // so a failure leaves no half-built row behind.
                        dtStructureLN.Rows.Add(drLN);

                        iTotalRegistros++;

                    }
                }

                // With no data lines the destination table is neither emptied nor refilled and the
                // book total stays as it was.
                if (dtStructureLN.Rows.Count > 0)
                {
                    // Truncating first makes the header table hold only this import; the truncate
                    // and the copy are separate statements, so a failing copy leaves the table
                    // empty.
                    TruncateTable(sTableName, sNewConn);

                    BulkIns(dtStructureLN, sTableName, ds, sNewConn);

                    // Each CSV row gets the current counter as its folio and then the counter is
                    // increased, so it ends one past the last folio; the book total is set to the
                    // last folio. With 3 data rows the folios are 1, 2 and 3, iTotalRegistros
                    // ends at 4 and TotalFolios is set to 3.
                    UpdateFolioActual(BookName, iTotalRegistros - 1, sNewConn);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Ocurrio el siguiente error al importar el CSV de la LN: " + ex.Message);
            }
        }

        #endregion

        #region Metodos para Recuperar los Conteos Relacionados a la Descarga

        /// <summary>
        /// Returns two rows of four counts each, the first counting matches from #LN69_TMP and the
        /// second from #RFCs, both read on ConnectionString.
        /// </summary>
        public DataTable GetResultImport()
        {
            DataTable dt = new DataTable();

            try
            {
                var str = new StringBuilder("SELECT ");

                str.AppendLine();

                // Each subquery counts the rows of the temporary table whose IDContribuyente
                // appears in LN69 or LN69B with an FDOF on or after the ConsultaAlSAT date,
                // limited to the listed IDMotivo values.
                str.AppendLine("(SELECT ISNULL(COUNT(1),0) FROM " + CLS_DownloadDAL.BookNameLN69TMP + " poden ");

                str.AppendLine("INNER JOIN dbo.LN69 T ON poden.IDContribuyente = T.IDContribuyente ");

                str.AppendLine("WHERE T.FDOF >= CAST(poden.[ConsultaAlSAT] as date) AND T.IDMotivo in (1,2,3,5,7,10,11)) AS 'NReqNuevasReq', ");

                str.AppendLine("(SELECT ISNULL(COUNT(1),0) FROM " + CLS_DownloadDAL.BookNameLN69TMP + " poden ");

                str.AppendLine("INNER JOIN dbo.LN69B T ON poden.IDContribuyente = T.IDContribuyente ");

                str.AppendLine("WHERE T.FDOF >= CAST(poden.[ConsultaAlSAT] as date) AND T.IDMotivo in (2,6,9,10,11)) AS 'NReqNuevasImp', ");

                str.AppendLine("(SELECT ISNULL(COUNT(1),0) FROM " + CLS_DownloadDAL.BookNameLN69TMP + " poden ");

                str.AppendLine("INNER JOIN dbo.LN69 T ON poden.IDContribuyente = T.IDContribuyente ");

                str.AppendLine("WHERE T.FDOF >= CAST(poden.[ConsultaAlSAT] as date) AND T.IDMotivo in (4,5,6,7,8,9,10,11)) AS 'NReqReduReq', ");

                str.AppendLine("(SELECT ISNULL(COUNT(1),0) FROM " + CLS_DownloadDAL.BookNameLN69TMP + " poden ");

                str.AppendLine("INNER JOIN dbo.LN69B T ON poden.IDContribuyente = T.IDContribuyente ");

                str.AppendLine("WHERE T.FDOF >= CAST(poden.[ConsultaAlSAT] as date) AND T.IDMotivo in (4,7,8,9,10,11)) AS 'NReqReduImp' ");
                str.AppendLine();
                // UNION takes its column names from the first SELECT, so the second row's values
                // appear under the NReq names, and identical rows are merged, so the result holds
                // one row when both sets of counts are equal.
                str.AppendLine("UNION");
                str.AppendLine();
                str.AppendLine("SELECT ");
                // Same four counts as above, with #RFCs as the source table.
                str.AppendLine("(SELECT ISNULL(COUNT(1),0) FROM " + CLS_DownloadDAL.BookNameRFC + " poden ");
                str.AppendLine();
                str.AppendLine("INNER JOIN dbo.LN69 T ON poden.IDContribuyente = T.IDContribuyente ");
                str.AppendLine();
                str.AppendLine("WHERE T.FDOF >= CAST(poden.[ConsultaAlSAT] as date) AND T.IDMotivo in (1,2,3,5,7,10,11)) AS 'NRFCReqNuevasReq', ");
                str.AppendLine();
                str.AppendLine("(SELECT ISNULL(COUNT(1),0) FROM " + CLS_DownloadDAL.BookNameRFC + " poden ");
                str.AppendLine();
                str.AppendLine("INNER JOIN dbo.LN69B T ON poden.IDContribuyente = T.IDContribuyente ");
                str.AppendLine();
                str.AppendLine("WHERE T.FDOF >= CAST(poden.[ConsultaAlSAT] as date) AND T.IDMotivo in (2,6,9,10,11)) AS 'NRFCReqNuevasImp', ");
                str.AppendLine();
                str.AppendLine("(SELECT ISNULL(COUNT(1),0) FROM " + CLS_DownloadDAL.BookNameRFC + " poden ");
                str.AppendLine();
                str.AppendLine("INNER JOIN dbo.LN69 T ON poden.IDContribuyente = T.IDContribuyente ");
                str.AppendLine();
                str.AppendLine("WHERE T.FDOF >= CAST(poden.[ConsultaAlSAT] as date) AND T.IDMotivo in (4,5,6,7,8,9,10,11)) AS 'NRFCReqReduReq', ");
                str.AppendLine();
                str.AppendLine("(SELECT ISNULL(COUNT(1),0) FROM " + CLS_DownloadDAL.BookNameRFC + " poden ");
                str.AppendLine();
                str.AppendLine("INNER JOIN dbo.LN69B T ON poden.IDContribuyente = T.IDContribuyente ");
                str.AppendLine();
                str.AppendLine("WHERE T.FDOF >= CAST(poden.[ConsultaAlSAT] as date) AND T.IDMotivo in (4,7,8,9,10,11)) AS 'NRFCReqReduImp' ");

                dt = SqlHelper.ExecuteDatatable(str.ToString(), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("Ocurrio el siguiente error al consultar los Resultados de la Importación:" + ex.Message);
            }
            return dt;
        }

        //Ultima Fecha del documento Relacionado en la descarga 69B
        public string UltimaFechaDoc69B()
        {
            DataTable dtExiste;

            string sFecha;

            try
            {
                // Checking OBJECT_ID first keeps the MIN query from running against a missing
                // table; with no type argument any object with that name passes.
                var str = new StringBuilder("SELECT OBJECT_ID('" + CLS_DownloadDAL.BookNameLN69B.ToString() + "') ObjectID");

                str.AppendLine();

                dtExiste = SqlHelper.ExecuteDatatable(str.ToString(), ConnectionString);

                if (dtExiste.Rows.Count > 0 && dtExiste.Rows[0]["ObjectID"] != DBNull.Value)
                {
                    // Style 103 formats the date as day/month/year with slashes; on an empty table
                    // MIN yields a single NULL row, which ToString turns into an empty string.
                    var strFecha = new StringBuilder("SELECT CONVERT(nvarchar, MIN(T.FDOF), 103) FechaInicio FROM " + CLS_DownloadDAL.BookNameLN69B + " T");

                    strFecha.AppendLine();

                    var dtFechaInicio = SqlHelper.ExecuteDatatable(strFecha.ToString(), ConnectionString);

                    if (dtFechaInicio.Rows.Count > 0)
                    {
                        sFecha = dtFechaInicio.Rows[0]["FechaInicio"].ToString();
                    }
                    else
                    {
                        sFecha = string.Empty;
                    }
                }
                else
                {
                    sFecha = string.Empty;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Ocurrio el siguiente error al consultar Fecha del Ultimo Documento Relacionado en la descarga 69B: " + ex.Message);
            }
            return sFecha;
        }

        //Ultima Fecha del documento Relacionado en la importación 69
        public string UltimaFechaDocSAT69()
        {
            DataTable dtExiste;

            string sFecha;

            try
            {
                // Same existence check as UltimaFechaDoc69B, here for the LN69 temporary table.
                var str = new StringBuilder("SELECT OBJECT_ID('" + CLS_DownloadDAL.BookNameLN69TMP.ToString() + "') ObjectID");

                str.AppendLine();

                dtExiste = SqlHelper.ExecuteDatatable(str.ToString(), ConnectionString);

                if (dtExiste.Rows.Count > 0 && dtExiste.Rows[0]["ObjectID"] != DBNull.Value)
                {
                    // Returns the earliest ConsultaAlSAT date rather than an FDOF date, in the
                    // same day/month/year form.
                    var strFecha = new StringBuilder("SELECT CONVERT(nvarchar, MIN(T.ConsultaAlSAT), 103) FechaInicio FROM " + CLS_DownloadDAL.BookNameLN69TMP + " T");

                    strFecha.AppendLine();

                    var dtFechaInicio = SqlHelper.ExecuteDatatable(strFecha.ToString(), ConnectionString);

                    if (dtFechaInicio.Rows.Count > 0)
                    {
                        sFecha = dtFechaInicio.Rows[0]["FechaInicio"].ToString();
                    }
                    else
                    {
                        sFecha = string.Empty;
                    }
                }
                else
                {
                    sFecha = string.Empty;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Ocurrio el siguiente error al consultar Fecha del Ultimo Documento Relacionado en la Importación 69: " + ex.Message);
            }
            return sFecha;
        }

        //Ultima Fecha del documento Relacionado en la importación 69B
        public string UltimaFechaDocSAT69B()
        {
            DataTable dtExiste;

            string sFecha;

            try
            {
                var str = new StringBuilder("SELECT OBJECT_ID('" + CLS_DownloadDAL.BookNameLN69BTMP.ToString() + "') ObjectID");

                str.AppendLine();

                dtExiste = SqlHelper.ExecuteDatatable(str.ToString(), ConnectionString);

                if (dtExiste.Rows.Count > 0 && dtExiste.Rows[0]["ObjectID"] != DBNull.Value)
                {
                    // Earliest ConsultaAlSAT in the LN69B temporary table; a missing table, an
                    // empty table or all-NULL dates give an empty string.
                    var strFecha = new StringBuilder("SELECT CONVERT(nvarchar, MIN(T.ConsultaAlSAT), 103) FechaInicio FROM " + CLS_DownloadDAL.BookNameLN69BTMP + " T");

                    strFecha.AppendLine();

                    var dtFechaInicio = SqlHelper.ExecuteDatatable(strFecha.ToString(), ConnectionString);

                    if (dtFechaInicio.Rows.Count > 0)
                    {
                        sFecha = dtFechaInicio.Rows[0]["FechaInicio"].ToString();
                    }
                    else
                    {
                        sFecha = string.Empty;
                    }
                }
                else
                {
                    sFecha = string.Empty;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Ocurrio el siguiente error al consultar Fecha del Ultimo Documento Relacionado en la Importación 69B: " + ex.Message);
            }
            return sFecha;
        }

        #endregion

        #region Metodos para Eliminar Informacion

        /// <summary>
        /// Elimina la LN enviada
        /// </summary>
        /// <param name="TableName">Nombre de la LN que se desea eliminar</param>
        public void DropTablaLN(string TableName)
        {
            try
            {
                StringBuilder sQuery = new StringBuilder();
                // Acts only when the table exists: it is dropped and recreated with just an
                // IDENTITY Id primary key, so all data and other columns go; when the table does
                // not exist nothing is created.
                sQuery.AppendLine("IF object_id('" + TableName + "', 'U') IS NOT NULL");
                sQuery.AppendLine("BEGIN DROP TABLE " + TableName + ";");
                sQuery.AppendLine("CREATE TABLE " + TableName);
                sQuery.AppendLine("(Id INT IDENTITY(1,1) PRIMARY KEY NOT NULL)");
                sQuery.AppendLine("END");
                SqlHelper.ExecuteNonQuery(sQuery.ToString(), ConnectionString);
            }
            catch (Exception ex)
            {

                throw new Exception("Ocurrio el siguiente error al eliminar la Lista Negra " + TableName + ":" + ex.Message);
            }
        }

        #endregion

        #region Metodos para Actualizar Folios

        /// <summary>
        /// Sets TotalFolios and stamps LastUpdated with the server time for the book rows matching
        /// BookName.
        /// </summary>
        public void UpdateFolioActual(string BookName, int NuevoTotalFolios, string NewConn)
        {
            try
            {
                StringBuilder sText = new StringBuilder();

                // Single quotes are doubled and a null name becomes empty; because LIKE is used, %
                // or _ in the name act as wildcards and can update more than one book.
                sText.AppendLine(string.Format("UPDATE dbo.Books SET TotalFolios = {0}, LastUpdated = getdate() WHERE BookName like '{1}'", NuevoTotalFolios, (BookName ?? string.Empty).Replace("'", "''")));

                SqlHelper.ExecuteNonQuery(sText.ToString(), NewConn);
            }
            catch (Exception ex)
            {

                throw new Exception("Ocurrio el siguiente error el actualizar el Folio del libro " + BookName + ":" + ex.Message);
            }
        }

        #endregion

        #region Metodos para la descarga SAT.69.Local

        #region Metodos para Ingresar la LN

        /// <summary>
        /// Builds the same column list as CreateTableDinamic, also mapping Fecha to DATE, and
        /// creates the table on the given connection so a '#' table remains reachable by the
        /// SqlConnection overload of BulkIns; on success it always returns an empty string.
        /// </summary>
        public string CreateTableTMP(DataSet ds, string TableName, SqlConnection Connection)
        {
            try
            {
                string colum = string.Empty;

                string ColumStr = string.Empty;

                foreach (DataRow dr in ds.Tables["Columns"].Rows)
                {
                    if (dr["TipoDato"].ToString() == "Text")
                    {
                        colum = "VARCHAR(" + VarcharLength(dr["LongDato"]) + ")";
                    }

                    if (dr["TipoDato"].ToString() == "Entero")
                    {
                        colum = "INT";
                    }

                    if (dr["TipoDato"].ToString() == "Logico")
                    {
                        colum = "BIT";
                    }

                    if (dr["TipoDato"].ToString() == "Fecha")
                    {
                        colum = "DATE";
                    }

                    ColumStr = ColumStr + "," + QuoteIdentifier(dr["Name"]) + " " + colum + " NULL";

                    colum = string.Empty;
                }

                // An empty "Columns" table makes this Substring throw before any statement is
                // sent.
                ColumStr = ColumStr.Substring(1);

                // CREATE TABLE returns no rows; ExecuteDatatable is only used here to run the
                // statement on this connection.
                SqlHelper.ExecuteDatatable("CREATE TABLE " + TableName + "(Id INT NOT NULL," + ColumStr + ")", Connection);

                return string.Empty;
            }
            catch (Exception ex)
            {

                throw new Exception("ERROR EN CreateTableTMP: " + ex.Message);
            }
        }

        /// <summary>
        /// Creates a fixed three-column table whose IDContribuyente and ConsultaAlSAT are the
        /// columns the counts in GetResultImport join and compare on; it always returns an empty
        /// string or throws.
        /// </summary>
        public string CreateTableRFCIndividual(string TableName, SqlConnection Connection)
        {
            string Colum = string.Empty;
            try
            {
                SqlHelper.ExecuteDatatable("CREATE TABLE " + TableName + "(IDContribuyente INT, RFCContribuyente VARCHAR(15), ConsultaAlSAT DATE)", Connection);
                Colum = string.Empty;
                return Colum;
            }
            catch (Exception ex)
            {
                throw new Exception("ERROR EN CreateTableRFCIndividual: " + ex.Message);
            }
        }

        /// <summary>
        /// Without column mappings SqlBulkCopy matches columns by position, so dt must list its
        /// columns in the table's order, for example IDContribuyente, RFCContribuyente,
        /// ConsultaAlSAT for the table from CreateTableRFCIndividual.
        /// </summary>
        public void BulkInsIndividual(DataTable dt, string TableName, SqlConnection _Connect)
        {
            try
            {
                using (SqlBulkCopy bulkCopy = new SqlBulkCopy(_Connect))
                {
                    bulkCopy.DestinationTableName = TableName;
                    bulkCopy.BulkCopyTimeout = 1000;
                    bulkCopy.WriteToServer(dt);
                    bulkCopy.Close();

                }
            }
            catch (Exception ex)
            {
                throw new Exception("ERROR EN BulkInsIndividual: " + ex.Message);
            }
        }

        #endregion

        #endregion
    }
}
