/*
 * Reads an XML file whose "Emisor" table lists column names and types, and uses it in two ways.
 * EstructuraArticulo turns it into an empty DataTable schema, and CadenaSeleccionListSQL turns it
 * into a bracket-quoted SELECT list for a T-SQL batch. The batch reads a catalog table whose name
 * comes from CLS_MAESTRA and appends Existe_RFC, Info and Error columns. Each Validate method
 * delegates to a Consult method, which on failure returns the XML-shaped table holding one error
 * row. GetProyectCorp queries a project table and then replaces the shared PROCNASA.GLOBAL
 * configuration, which the constructor reads. GetTotalInvoices builds a batch that loops over
 * active corporate catalog rows, counts invoices in each remote database and returns their sum.
 */
using System;
using System.Reflection;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Verification
{

    /// <summary>
    /// Datos para la Verificacion RFC-Articulo 69 y 69-B
    /// </summary>
    public class CLS_VerificationDAL
    {

        /// <summary>
        /// Takes the global system connection string only when it is non-empty; otherwise
        /// ConnectionString stays null until a caller assigns it. The constructor reads the global
        /// value once, so a later change by GetProyectCorp does not reach instances that already
        /// exist.
        /// </summary>
        public CLS_VerificationDAL()
        {

            if (!string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {

                this.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;

            }

        }

        private string _connectionString;

        /// <summary>
        /// Only GetTotalInvoices reads this property, for its catalog-name lookup; the Article
        /// methods receive their connection and catalog connection string as arguments instead.
        /// </summary>
        public string ConnectionString
        {
            get { return _connectionString; }
            set { _connectionString = value; }
        }

        /// <summary>
        /// Valida si los RFC del XML estan en la base de datos y lo marca segun corresponda.
        /// </summary>
        public DataTable ValidateListArticle69_V2(string DirXML, SqlConnection Connection, string ConnectionMaestra)
        {

            // Starts as a table with no columns, and it stays that way if EstructuraArticulo
            // throws before dtFinal is reassigned.
            DataTable dtFinal = new DataTable();

            try
            {

                // The schema built here is replaced on the next lines by the query result; the
                // query result is what reaches the caller. ConsultListArticle69_V2 catches its own
                // exceptions, so the catch below only runs when something outside that call fails.
                DataTable dt = EstructuraArticulo(DirXML);
                dtFinal = dt;
                DataTable dtConsultas = ConsultListArticle69_V2(DirXML, Connection, ConnectionMaestra);
                dtFinal = dtConsultas;

                dtFinal.TableName = "TblArticle69";

            }
            catch (Exception ex)
            {

                // Filling this row needs a column at index 1 plus columns named Existe_RFC, Error
                // and Info. The table from EstructuraArticulo has these whenever Emisor lists at
                // least one element of a recognised type. On error the row has Existe_RFC = true,
                // Error = true, and the exception message in Info.
                DataRow drError = dtFinal.NewRow();

                drError[1] = string.Empty;
                drError["Existe_RFC"] = true;
                drError["Error"] = true;
                drError["Info"] = ex.Message.ToString();
                dtFinal.Rows.Add(drError);

                dtFinal.TableName = "TblArticle69";

            }

            return dtFinal;

        }

        /// <summary>
        /// Valida si los RFC del XML estan en la base de datos y lo marca segun corresponda.
        /// </summary>
        public DataTable ValidateListArticle69B_V2(string DirXML, SqlConnection Connection, string ConnectionMaestra)
        {

            // Same flow as ValidateListArticle69_V2, but it calls the 69-B query. The result is
            // still named TblArticle69, so callers cannot tell the two tables apart by TableName.
            DataTable dtFinal = new DataTable();

            try
            {

                DataTable dt = EstructuraArticulo(DirXML);
                dtFinal = dt;
                DataTable dtConsultas = ConsultListArticle69B_V2(DirXML, Connection, ConnectionMaestra);
                dtFinal = dtConsultas;

                dtFinal.TableName = "TblArticle69";

            }
            catch (Exception ex)
            {

                DataRow drError = dtFinal.NewRow();

                drError[1] = string.Empty;
                drError["Existe_RFC"] = true;
                drError["Error"] = true;
                drError["Info"] = ex.Message.ToString();
                dtFinal.Rows.Add(drError);

                dtFinal.TableName = "TblArticle69";

            }

            return dtFinal;

        }

        /// <summary>
        /// Establece la estructura de datos requerida.
        /// </summary>
        public DataTable EstructuraArticulo(string DirXML)
        {

            // Builds one column for each Emisor row, in file order, and then adds Existe_RFC, Info
            // and Error. Type is compared in upper case against STRING, DATETIME and BOOL, and any
            // other type adds no column. Example: rows (RFC, string) and (Fecha, DateTime) give
            // the columns RFC, Fecha, Existe_RFC, Info and Error. If there is no Emisor table, or
            // it has no rows, the table has no columns.
            DataTable dtFinal = new DataTable();

            try
            {

                DataSet ds = new DataSet();
                ds.ReadXml(DirXML);

                if (ds != null)
                {

                    // Si el xml contiene un DataTable Emisor con filas entonces
                    if (ds.Tables.Contains("Emisor") && ds.Tables["Emisor"].Rows.Count > 0)
                    {

                        // Column order follows the row order of Emisor, which is the same order
                        // CadenaSeleccionListSQL uses for the SQL select list. Repeated Element
                        // names or a missing Type or Element column throw, and the catch then
                        // returns the columns added so far.
                        foreach (DataRow dr in ds.Tables["Emisor"].Rows)
                        {

                            // Si el atributo del campo es string
                            if (dr["Type"].ToString().ToUpper() == "STRING")
                                dtFinal.Columns.Add(dr["Element"].ToString(), typeof(string));

                            // Si el atributo del campo es datetime
                            if (dr["Type"].ToString().ToUpper() == "DATETIME")
                                dtFinal.Columns.Add(dr["Element"].ToString(), typeof(DateTime));

                            // Si el atributo del campo es bool
                            if (dr["Type"].ToString().ToUpper() == "BOOL")
                                dtFinal.Columns.Add(dr["Element"].ToString(), typeof(bool));

                        }

                        // Agregamos campos requeridos para la validadcion

                        dtFinal.Columns.Add("Existe_RFC", typeof(bool)); // Esta fila indica si el RFC se encuentra en la base de datos = True, de lo contrario = False
                        dtFinal.Columns.Add("Info", typeof(string)); // Cadena que indica el error si es que Existe_RFC = True;
                        dtFinal.Columns.Add("Error", typeof(bool)); // Indica si existe algún error True, de lo contrario False


                    }

                }

                return dtFinal;

            }
            catch (Exception ex)
            {

                // Any failure, including a missing or unreadable XML file, gives back the partly
                // built table instead of an exception.
                return dtFinal;

            }

        }

        /// <summary>
        /// Builds one batch that copies the catalog rows into #joinLista and then returns them with
        /// fixed status columns. There is no WHERE clause, so every catalog row comes back marked
        /// Existe_RFC = 1, Info 'Sin información' and Error 0.
        /// </summary>
        public DataTable ConsultListArticle69_V2(string DirXML, SqlConnection Connection, string ConnectionMaestra)
        {

            DataTable dtFinal = new DataTable();

            try
            {

                //Tablas del catalogo maestra
                CLS_MAESTRA maestra = new CLS_MAESTRA();
                maestra.ConnectionString = ConnectionMaestra;
                string cat_69;
                // GetHeaderTableName("Cat45") supplies the table name, which is placed unquoted
                // into the FROM clause, so the returned text must be a valid table reference.
                cat_69 = maestra.GetHeaderTableName("Cat45");

                StringBuilder sbNegativaSAT = new StringBuilder("");

                sbNegativaSAT.AppendLine();
                sbNegativaSAT.AppendLine("--------------------------------------------------------------------- ");
                sbNegativaSAT.AppendLine("------Listando la lista------");
                // Drops a #joinLista left on the same connection by an earlier batch; SELECT INTO
                // would fail if the table already existed.
                sbNegativaSAT.AppendLine("IF(Select OBJECT_ID('tempdb..#joinLista')) IS NOT NULL DROP TABLE #joinLista");
                sbNegativaSAT.AppendLine("---Tabla resultado con los datos solicitados en el XML---");
                // Example: Emisor elements RFC and Nombre produce "SELECT CR.conta_cr_rfc, [RFC] ,
                // [Nombre] INTO #joinLista". When the XML yields no elements, the select list is
                // empty and only conta_cr_rfc is copied.
                sbNegativaSAT.AppendLine("SELECT CR.conta_cr_rfc" + CadenaSeleccionListSQL(DirXML) + " INTO #joinLista");
                sbNegativaSAT.AppendLine("FROM " + cat_69 + " as CR");
                sbNegativaSAT.AppendLine("");
                sbNegativaSAT.AppendLine("-------Sentencia + datos adicionales----------");
                // The CASTs give BIT columns, which load as bool, so the result's Existe_RFC and
                // Error columns match the types in the EstructuraArticulo schema.
                sbNegativaSAT.AppendLine("SELECT *, CAST(1 AS BIT) AS Existe_RFC, CAST('Sin información' AS VARCHAR(2500)) AS Info, CAST(0 AS BIT) AS Error");
                sbNegativaSAT.AppendLine("FROM #joinLista");
                sbNegativaSAT.AppendLine("");
                sbNegativaSAT.AppendLine("--- DROP TABLE #joinLista ---");
                // Cleans up the temp table inside the same batch, so the connection can run the
                // next call without a leftover #joinLista.
                sbNegativaSAT.AppendLine("TRUNCATE TABLE #joinLista;");
                sbNegativaSAT.AppendLine("DROP TABLE #joinLista;");

                // SELECT INTO, the DROP statements and TRUNCATE return no rows to the client, so
                // the only result set in the batch is the final SELECT.
                DataTable dt = SqlHelper.ExecuteDatatable(sbNegativaSAT.ToString(), Connection, 999);

                dtFinal = dt;

                return dtFinal;

            }
            catch (Exception ex)
            {

                // Rebuilds the schema from the XML so the caller still gets the expected columns.
                // It then adds a single error row carrying the exception message.
                dtFinal = EstructuraArticulo(DirXML);
                DataRow drError = dtFinal.NewRow();

                drError[1] = string.Empty;
                drError["Existe_RFC"] = true;
                drError["Error"] = true;
                drError["Info"] = ex.Message.ToString();
                dtFinal.Rows.Add(drError);

                return dtFinal;

            }

        }

        /// <summary>
        /// Same batch as ConsultListArticle69_V2, differing only in the catalog key "Cat69". A
        /// change to one query usually has to be made to both to keep the two result shapes in
        /// step.
        /// </summary>
        public DataTable ConsultListArticle69B_V2(string DirXML, SqlConnection Connection, string ConnectionMaestra)
        {

            DataTable dtFinal = new DataTable();

            try
            {

                //Tablas del catalogo maestra
                CLS_MAESTRA maestra = new CLS_MAESTRA();
                maestra.ConnectionString = ConnectionMaestra;
                string cat_69B;
                cat_69B = maestra.GetHeaderTableName("Cat69");

                StringBuilder sbNegativaSAT = new StringBuilder("");

                sbNegativaSAT.AppendLine();
                sbNegativaSAT.AppendLine("--------------------------------------------------------------------- ");
                sbNegativaSAT.AppendLine("------Listando la lista------");
                sbNegativaSAT.AppendLine("IF(Select OBJECT_ID('tempdb..#joinLista')) IS NOT NULL DROP TABLE #joinLista");
                sbNegativaSAT.AppendLine("---Tabla resultado con los datos solicitados en el XML---");
                sbNegativaSAT.AppendLine("SELECT CR.conta_cr_rfc" + CadenaSeleccionListSQL(DirXML) + " INTO #joinLista");
                sbNegativaSAT.AppendLine("FROM " + cat_69B + " as CR");
                sbNegativaSAT.AppendLine("");
                sbNegativaSAT.AppendLine("-------Sentencia + datos adicionales----------");
                sbNegativaSAT.AppendLine("SELECT *, CAST(1 AS BIT) AS Existe_RFC, CAST('Sin información' AS VARCHAR(2500)) AS Info, CAST(0 AS BIT) AS Error");
                sbNegativaSAT.AppendLine("FROM #joinLista");
                sbNegativaSAT.AppendLine("");
                sbNegativaSAT.AppendLine("--- DROP TABLE #joinLista ---");
                sbNegativaSAT.AppendLine("TRUNCATE TABLE #joinLista;");
                sbNegativaSAT.AppendLine("DROP TABLE #joinLista;");

                DataTable dt = SqlHelper.ExecuteDatatable(sbNegativaSAT.ToString(), Connection, 999);

                dtFinal = dt;

                return dtFinal;

            }
            catch (Exception ex)
            {

                dtFinal = EstructuraArticulo(DirXML);
                DataRow drError = dtFinal.NewRow();

                drError[1] = string.Empty;
                drError["Existe_RFC"] = true;
                drError["Error"] = true;
                drError["Info"] = ex.Message.ToString();
                dtFinal.Rows.Add(drError);

                return dtFinal;

            }

        }

        /// <summary>
        /// Returns a string that begins with a comma, ready to append after CR.conta_cr_rfc.
        /// QuoteIdentifier wraps each Element in square brackets and doubles any closing bracket
        /// inside it, so element names cannot end the identifier early.
        /// </summary>
        public string CadenaSeleccionListSQL(string DirXML)
        {

            string CadenaCompleta = "";

            try
            {

                DataSet ds = new DataSet();
                ds.ReadXml(DirXML);

                if (ds != null)
                {

                    // Si el xml contiene un DataTable Emisor con filas entonces
                    if (ds.Tables.Contains("Emisor") && ds.Tables["Emisor"].Rows.Count > 0)
                    {

                        SqlCommandBuilder builder = new SqlCommandBuilder();

                        foreach (DataRow dr in ds.Tables["Emisor"].Rows)
                        {

                            // Each element adds ", [name] ". Example: RFC then Nombre builds ",
                            // [RFC] , [Nombre] ".
                            CadenaCompleta = CadenaCompleta + ", " + builder.QuoteIdentifier(dr["Element"].ToString()) + " ";

                        }

                        // Removes only the final trailing space, giving ", [RFC] , [Nombre]". This
                        // line is reached only when Emisor has rows, so it never runs on an empty
                        // string.
                        CadenaCompleta = CadenaCompleta.Substring(0, CadenaCompleta.Length - 1);

                    }

                }

                return CadenaCompleta;

            }
            catch
            {

                // On a read or parse failure it returns whatever was built so far, which may still
                // end in a space or be empty.
                return CadenaCompleta;

            }

        }

        public DataTable GetProyectCorp(string PathLORVAVEX)
        {

            try
            {

                // CodeBase is a file URI. After GetDirectoryName, removing the "file:\" prefix
                // leaves a plain directory path, and the Corp files are looked up relative to it.
                string projectDir = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase).Replace("file:\\", "");

                string pathCorp = string.Empty;

                // The project list is available only when Corp\config_corp.xml sits under the
                // assembly directory; otherwise the method throws instead of returning an empty
                // table.
                if (File.Exists(projectDir + @"\Corp\config_corp.xml"))
                {

                    // Replaces the global CONFIG_CORP and reads it, and its
                    // DbMinetraConnectionString is the database queried for pry. Other code that
                    // reads CONFIG_CORP afterwards sees this instance.
                    CLS_ConfigCorp confcorp = new CLS_ConfigCorp("config_corp", projectDir);
                    PROCNASA.GLOBAL.CONFIG_CORP = confcorp;
                    PROCNASA.GLOBAL.CONFIG_CORP.Read();
                    pathCorp = PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString;

                    var sbProyectos = new StringBuilder("");

                    sbProyectos.AppendLine("");
                    sbProyectos.AppendLine("SELECT ID, pry_id ");
                    sbProyectos.AppendLine("FROM pry");

                    DataTable dtProyect = SqlHelper.ExecuteDatatable(sbProyectos.ToString(), pathCorp, 999);

                    // Runs after the project query and replaces the global CONFIG with a freshly
                    // read config.99. The copies into the CONN_STRING_* fields must follow Read,
                    // or they would copy values from before the file was read.
                    PROCNASA.GLOBAL.CONFIG = new CLS_Config99("config.99", projectDir);
                    PROCNASA.GLOBAL.CONFIG.Read();

                    PROCNASA.GLOBAL.CONFIG.CONN_STRING_SIST = PROCNASA.GLOBAL.CONFIG.EstuderConnectionString;
                    PROCNASA.GLOBAL.CONFIG.CONN_STRING_PASS = PROCNASA.GLOBAL.CONFIG.PassConnectionString;
                    PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;

                    PROCNASA.GLOBAL.CONFIG.CLAVE_SISTEMA = "ImpuestosNET_2016";

                    return dtProyect;

                }
                else {

                    throw new Exception("No se encontro el directorio Corp");
                
                }

            }
            catch (Exception ex)
            {

                // Callers receive a plain Exception carrying only the message; the original
                // exception type and stack trace are not passed on.
                throw new Exception(ex.Message);

            }

        }

        /// <summary>
        /// Datos para la consulta de Comprobaciones (CFDI)
        /// </summary>
        public DataTable GetTotalInvoices(SqlConnection Connection, CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {

            DataTable dtCfdis = new DataTable();

            try
            {

                CLS_MAESTRA clsMaestra = new CLS_MAESTRA();

                // The catalog names come from this instance's ConnectionString, while the batch
                // itself runs on the Connection argument.
                clsMaestra.ConnectionString = this.ConnectionString;

                string cat_Pry = clsMaestra.GetHeaderTableName("CatCFD");
                string cat_ImpuestosCorp = clsMaestra.GetHeaderTableName("CatImpCorp");

                StringBuilder sbReportes = new StringBuilder("");

                sbReportes.AppendLine("");
                sbReportes.AppendLine("--------------------------------------------------------------------- ");
                sbReportes.AppendLine("--- Tabla dinamica temporal con los datos de acceso a la informacion ");
                sbReportes.AppendLine("-------------------------------------------------------------------- ");
                // Collects the active catalog rows (Inactivo = 0); each holds the server and
                // database whose invoices are counted.
                sbReportes.AppendLine("DECLARE @TableResults AS TABLE (Pry_Id INT, Connection_Params VARCHAR(MAX), BD_Name VARCHAR(MAX)); ");
                sbReportes.AppendLine("");
                sbReportes.AppendLine("INSERT INTO @TableResults ");
                sbReportes.AppendLine("SELECT CatImpCorp.Pry_Id, CatImpCorp.Connection_Params, CatImpCorp.BD_Name ");
                sbReportes.AppendLine("FROM " + cat_ImpuestosCorp + " AS CatImpCorp");
                sbReportes.AppendLine("WHERE CatImpCorp.Inactivo = 0");

                sbReportes.AppendLine("----------------------------------------------------------------------- ");
                sbReportes.AppendLine("--TOTAL DE COMPROBRACIONES (CFDI) " + string.Format("{0:dd/MM/yyyy}", DateTime.Now));
                sbReportes.AppendLine("-------------------------------------------------------------------- ");
                sbReportes.AppendLine("CREATE TABLE #joinOUs(emyma_ou BIGINT, emyma_regid BIGINT, emyma_ordernum BIGINT) ");
                sbReportes.AppendLine("CREATE TABLE #joinTDs(tyma_td BIGINT, tyma_regid BIGINT, tyma_ordernum BIGINT) ");
                // Receives one result row per executed remote batch, and the identity column
                // numbers those rows in insert order.
                sbReportes.AppendLine("CREATE TABLE #join(id INT IDENTITY, Pry_Id INT, Connection_Params VARCHAR(MAX), BD_Name VARCHAR(MAX), DBInstance VARCHAR(MAX), Total BIGINT)");
                sbReportes.AppendLine(" ");
                sbReportes.AppendLine("DECLARE @X INT ");
                sbReportes.AppendLine("DECLARE @TOTAL INT ");
                sbReportes.AppendLine(" ");
                sbReportes.AppendLine("SET @X = 0 ");
                // @TOTAL fixes the iteration count before the loop starts. Example: three active
                // rows run with @X = 0, 1 and 2.
                sbReportes.AppendLine("SET @TOTAL = (SELECT COUNT(*) FROM @TableResults) ");
                sbReportes.AppendLine("");
                sbReportes.AppendLine("--------------------------------------------------------------------- ");
                sbReportes.AppendLine("WHILE (@X < @TOTAL ) ");
                sbReportes.AppendLine("BEGIN ");
                sbReportes.AppendLine(" ");
                sbReportes.AppendLine("--------------------------------------------------------------------- ");
                sbReportes.AppendLine("/* PASO1: RECORRIDO DE TODOS LOS CATALOGOS DE  */ ");
                sbReportes.AppendLine("-------------------------------------------------------------------- ");
                sbReportes.AppendLine(" ");
                sbReportes.AppendLine("DECLARE @IP VARCHAR(MAX), @DB VARCHAR(MAX), @DIR VARCHAR(MAX), @Pry INT, @TotalxDB BIGINT ");
                sbReportes.AppendLine(" ");
                sbReportes.AppendLine("SELECT ");
                sbReportes.AppendLine("     @IP = Connection_Params ");
                sbReportes.AppendLine("	, @DB = BD_Name ");
                sbReportes.AppendLine("	, @Pry = Pry_Id ");
                // @DIR holds the text of the inner batch. The integer values of InvoiceModule and
                // Origen are written into it as literals; for example, Origen 1 and module 2 give
                // "cfd_formato = 1" and "SET @NUM = 2".
                sbReportes.AppendLine("	, @DIR = 'DECLARE @Total INT ");
                sbReportes.AppendLine("      DECLARE @NUM INT ");
                sbReportes.AppendLine("      DECLARE @TOTAL INT ");
                sbReportes.AppendLine("      SET @NUM = " + ((int)InvoiceModule).ToString() + " ");
                sbReportes.AppendLine("      SET @TOTAL = (SELECT COUNT(*) FROM TblCFD WHERE (TblCFD.cfd_formato = " + ((int)Origen).ToString() + ") and (TblCFD.cfd_EstadoP = @NUM)) ");
                sbReportes.AppendLine("	  SELECT @TOTAL AS Total'");
                // ROW_NUMBER() - 1 gives zero-based positions that match @X. Ordering by (select
                // 1) fixes no particular order, so which row lands at each position is not
                // defined, although each position is read once.
                sbReportes.AppendLine("FROM (SELECT ROW_NUMBER() over (order by (select 1)) - 1 RowNum, * ");
                sbReportes.AppendLine("      FROM @TableResults) a ");
                sbReportes.AppendLine(" where RowNum = @X ");
                sbReportes.AppendLine(" ");
                sbReportes.AppendLine("--------------------------------------------------------------------- ");
                sbReportes.AppendLine("/* PASO2: CADENA DE EJECUCION DINAMICA SP_ExecuteSql * CascaraDB */ ");
                sbReportes.AppendLine("-------------------------------------------------------------------- ");
                sbReportes.AppendLine("DECLARE @SQL VARCHAR(8000)  ");
                // Builds a four-part name from the current row, bracketing the server and database
                // values.
                sbReportes.AppendLine("SET @SQL = (SELECT '[' + @IP + '].[' + @DB + '].dbo.sp_executesql @DIR') ");
                sbReportes.AppendLine(" ");
                sbReportes.AppendLine("--------------------------------------------------------------------- ");
                sbReportes.AppendLine("/* PASO3: EJECUTAR CADENA DINAMICA Y ALMACENARLA EN UNA NUEVA TABLA * */ ");
                sbReportes.AppendLine("-------------------------------------------------------------------- ");
                // The columns of the executed result set fill Connection_Params, BD_Name,
                // DBInstance and Total in that order, so they must match this column list in count
                // and type.
                sbReportes.AppendLine("INSERT INTO #join (Connection_Params,BD_Name,DBInstance,Total) EXEC [DB_Corp_FactComp_Proc].[DB_Corp_FactComp].[dbo].[sp_ExecuteSql] @SQL ");
                sbReportes.AppendLine(" ");
                // Pry_Id is set by matching BD_Name, so two catalog rows that share a database
                // name both end up with the Pry_Id of the later one.
                sbReportes.AppendLine("UPDATE #join ");
                sbReportes.AppendLine("SET Pry_Id = @Pry ");
                sbReportes.AppendLine("WHERE BD_Name = @DB ");
                sbReportes.AppendLine("");
                // @X is always below @TOTAL inside the loop, so this always increments and the
                // loop ends after @TOTAL passes.
                sbReportes.AppendLine("IF @X < @TOTAL BEGIN SET @X = @X + 1 END ");
                sbReportes.AppendLine(" ");
                sbReportes.AppendLine("END -- END WHILE");
                sbReportes.AppendLine("");

                sbReportes.AppendLine("--------------------------------------------------------------------- ");
                sbReportes.AppendLine("----OBTENER TOTAL EN TODOS LAS BASES DE DATOS CORPORATIVAS -----------");
                sbReportes.AppendLine("-------------------------------------------------------------------- ");
                sbReportes.AppendLine(" ");
                // SUM over zero rows gives a single row whose Total is NULL, which arrives as
                // DBNull rather than 0.
                sbReportes.AppendLine("SELECT SUM(Total) AS Total FROM #join");
                sbReportes.AppendLine(" ");
                sbReportes.AppendLine("TRUNCATE TABLE #joinOUs");
                sbReportes.AppendLine("DROP TABLE  #joinOUs");
                sbReportes.AppendLine("TRUNCATE TABLE #joinTDs");
                sbReportes.AppendLine("DROP TABLE  #joinTDs");
                sbReportes.AppendLine("TRUNCATE TABLE #join");
                sbReportes.AppendLine("DROP TABLE  #join");

                // The final SELECT is the batch's only client result set, so the returned table
                // has one row with a single Total column.
                DataTable dt000 = SqlHelper.ExecuteDatatable(sbReportes.ToString(), Connection, 999);

                dtCfdis = dt000;

                return dtCfdis;

            }
            catch (Exception ex)
            {

                throw new Exception(ex.Message);

            }

        }

    }

}
