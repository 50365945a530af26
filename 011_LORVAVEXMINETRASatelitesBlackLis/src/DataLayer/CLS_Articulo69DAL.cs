/*
 * Builds and runs SQL Server text for the Article 69 blacklist, matching rows of
 * BLST_ListaNegraIndividual by RFC against supplier, client, entry, exit, credit-note and XML
 * invoice tables. Most table names are first resolved through CLS_MAESTRA.GetHeaderTableName, and
 * in several methods an empty result means returning null, -1, 0 or an empty script instead of
 * querying. Some methods execute through SqlHelper at once, while GetListaRFCIndividual69,
 * GetListaRFCGeneral69 and GetConcentradoXDivisionA69 only return a batch for the caller to run.
 * VerifyDefaultProceduresA69 installs procedures such as uFillGridListaRoja_A69 and
 * uFillGridListaNegraIndividual_A69_Prov, which LoadGridGeneralA69 and InsertBookA69 later call by
 * name. Several methods overwrite the shared _Tabla field with the resolved consult table name.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Funciones;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using Funciones = LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Funciones.Funciones;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer
{
    /// <summary>
    /// clase para consultar facturas Articulo 69
    /// </summary>
    public partial class CLS_Articulo69DAL
    {
        /// <summary>
        /// Nombre del Libro
        /// </summary>
        public const string BookName = "RFCArticulo69";
        /// <summary>
        /// Nombre del archivo XML
        /// </summary>
        public const string XMLName = "BlackList_A69_Local.xml";
        /// <summary>
        /// String de Conexion de la Base de Datos
        /// </summary>
        private string _Connection;
        /// <summary>
        /// Tabla
        /// </summary>
        private string _Tabla = string.Empty;
        /// <summary>
        /// Consulta dinamica a ejecutar
        /// </summary>
        private string SqlQuery = string.Empty;
        /// <summary>
        /// Contiene tabla de proveedores y clientes
        /// </summary>
        private DataTable dtSupplierAndClient = new DataTable();
        /// <summary>
        /// Contiene tabla de la consulta del SQLQUERY
        /// </summary>
        private DataTable dtSQLQuery = new DataTable();
        /// <summary>
        /// Contiene tabla de Clientes por RFC
        /// </summary>
        private DataTable dtClientsByRFC = new DataTable();
        /// <summary>
        /// Variable de Consola para ejecutar QUERIES.
        /// </summary>
        private string PathProc = string.Empty;
        /// <summary>
        /// String de Conexión Global de la SALIDA
        /// </summary>
        private string ConexionGlobalSALIDA = string.Empty;
        /// <summary>
        /// String de Conexión Global de la ENTRADA
        /// </summary>
        private string ConexionGlobalENTRADA = string.Empty;

        /// <summary>
        /// Constructor
        /// </summary>
        public CLS_Articulo69DAL()
        {
            // si está lleno, asignar el valor de la configuración del sistema
            if (!String.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString))
            {
                // When the global setting is null or empty the connection string stays null, so
                // the caller must set ConnectionString before using methods that hand it to
                // CLS_MAESTRA or SqlHelper. GetRFCSListaNegra and LoadConcentradoXDivisionA69 take
                // their own connection string and do not read this property.
                this.ConnectionString = GLOBAL.CONFIG.SystemConnectionString;
            }
        }

        #region Propiedades

        /// <summary>
        /// Obtiene o establece el string de conexión
        /// </summary>
        public string ConnectionString
        {
            get { return _Connection; }
            set { _Connection = value; }
        }

        #endregion

        /// <summary>
        /// Sets ESISTEXT to the given status and ESISUSRID to the current login for every id in a
        /// comma-separated list, in the table resolved from BLST_A69_Consulta. It returns the
        /// number of rows changed, or -1 when that table name cannot be resolved. Non-numeric or
        /// out-of-range ids or status throw FormatException or OverflowException, and the catch
        /// below turns them into a plain Exception.
        /// </summary>
        public int CambiarEstatusInvestigacion(string ListaID, string Estatus)
        {
            try
            {
                CLS_EstatusInvestigacionInfo _EstatusInvestigacionInfo = new CLS_EstatusInvestigacionInfo();
                // The lookup object gets this instance's connection string, so the table name is
                // resolved in the same database the UPDATE runs against.
                CLS_MAESTRA _MAESTRA = new CLS_MAESTRA() { ConnectionString = ConnectionString };

                // A null or empty name from GetHeaderTableName is treated as "table not present"
                // and sends the method to the -1 branch without touching the database.
                string Tabla = _MAESTRA.GetHeaderTableName("BLST_A69_Consulta");

                if (!string.IsNullOrEmpty(Tabla))
                {
                    // Parsing and printing the status again means only a canonical integer reaches
                    // the SQL text. For example " 03" becomes "3", and "3a" throws before any SQL
                    // is built.
                    string EstatusSeguro = int.Parse(Estatus).ToString();
                    // Each comma-separated piece is trimmed and parsed as Int64, then the pieces
                    // are joined again. For example "12, 7 ,40" becomes "12,7,40". An empty list,
                    // or a trailing comma as in "1,2,", leaves an empty piece, and Convert.ToInt64
                    // throws FormatException on it. Duplicate ids are kept as given, and IN
                    // matches each row once anyway.
                    string ListaSegura = string.Join(",", ListaID.Split(',').Select(Id => Convert.ToInt64(Id.Trim()).ToString()));
                    // A null login becomes an empty string. Single quotes are doubled so the value
                    // stays inside its '...' literal, for example a'b becomes a''b.
                    string UsuarioSeguro = (GLOBAL.gUsuario.Login ?? string.Empty).Replace("'", "''");
                    // The table name is placed in the text as GetHeaderTableName returns it.
                    // The result is the number of rows the UPDATE changed.
                    return SqlHelper.ExecuteNonQuery(string.Format("UPDATE {0} SET ESISTEXT = {1}, ESISUSRID = '{2}' WHEre ESISIDLN IN ({3});", Tabla, EstatusSeguro, UsuarioSeguro, ListaSegura), ConnectionString);
                }
                else
                    return -1;

            }
            catch (Exception ex)
            {
                // Only the message is carried over. Callers see a plain Exception, not the
                // original exception type or its stack trace, and the same pattern is repeated in
                // most methods below.
                throw new Exception(ex.Message);
            }
        }

        #region Listar Proveedores / Clientes

        /// <summary>
        /// Returns a single RFC column built from the supplier and client tables. UNION removes
        /// duplicates, so an RFC found in both tables, or twice in one table, comes back once.
        /// Table names are resolved through ConnectionString, but the SELECT runs on the Connection
        /// argument. The result is null when either name cannot be resolved.
        /// </summary>
        public DataTable GetSuppliersAndClient(SqlConnection Connection)
        {
            try
            {
                CLS_MAESTRA _MAESTRA = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                StringBuilder Query = new StringBuilder();

                string SuppName = _MAESTRA.GetHeaderTableName("CONPROVEEDOR"); //Obtener nombre de la tabla de proveedores con prefijo y sufijo.
                string ClientName = _MAESTRA.GetHeaderTableName("CONCLIENT"); //Obtener nombre de la tabla de clientes con prefijo y sufijo
                if (!String.IsNullOrEmpty(SuppName) && !String.IsNullOrEmpty(ClientName))
                {
                    // The three lines are joined with line breaks into one statement, SELECT RFC
                    // FROM <suppliers> UNION SELECT RFC FROM <clients>. Both tables must therefore
                    // have an RFC column of compatible type.
                    Query.AppendLine("SELECT RFC FROM " + SuppName);
                    Query.AppendLine("UNION");
                    Query.AppendLine("SELECT RFC FROM " + ClientName);
                    return SqlHelper.ExecuteDatatable(Query.ToString(), Connection, 999);
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Chooses the client or the supplier table from Origen and returns its RFC column as read,
        /// without removing duplicates. For any other OriginType value Tabla stays empty and the
        /// method returns null. As in GetSuppliersAndClient, the name is resolved through
        /// ConnectionString and the query runs on the passed Connection.
        /// </summary>
        public DataTable GetSuppliersOrClient(CLS_Enums_Info.OriginType Origen, SqlConnection Connection)
        {
            try
            {
                CLS_MAESTRA _MAESTRA = new CLS_MAESTRA();
                _MAESTRA.ConnectionString = ConnectionString;
                StringBuilder Query = new StringBuilder();
                String Tabla = String.Empty;

                // The two checks are independent ifs, but Origen holds one value, so at most one
                // of them assigns Tabla.
                if (Origen == CLS_Enums_Info.OriginType.Clientes)
                    Tabla = _MAESTRA.GetHeaderTableName("CONCLIENT");
                if (Origen == CLS_Enums_Info.OriginType.Proveedores)
                    Tabla = _MAESTRA.GetHeaderTableName("CONPROVEEDOR");


                if (!String.IsNullOrEmpty(Tabla))
                {
                    Query.AppendLine("SELECT RFC FROM " + Tabla);
                    return SqlHelper.ExecuteDatatable(Query.ToString(), Connection);
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        #endregion

        #region Obtener Lista Negra RFCs
        /// <summary>
        /// Método que retorna la consulta de los RFCs que estan registrados en la Lista Negra.
        /// </summary>
        public string GetListaRFCIndividual69()
        {
            CLS_MAESTRA _MAESTRA = null;
            DataTable dtFacturasXML = new DataTable();
            StringBuilder queryA69 = new StringBuilder();

            try
            {
                // Names are resolved through ConnectionString. The consult table's name is also
                // stored in the shared _Tabla field, and here it serves only as the gate for
                // building the script.
                CLS_MAESTRA _MAESTRA2 = new CLS_MAESTRA();
                _MAESTRA2.ConnectionString = ConnectionString;
                _MAESTRA = _MAESTRA2;

                _Tabla = _MAESTRA.GetHeaderTableName("BLST_A69_Consulta");
                string TablaProveedores = _MAESTRA.GetHeaderTableName("CONPROVEEDOR");
                string TablaClientes = _MAESTRA.GetHeaderTableName("CONCLIENT");
                _MAESTRA.GetHeaderTableName("BLST_ListaNegraIndividual");
                string TablaFacturasXML = _MAESTRA.GetHeaderTableName("XML_BINARIOS");

                // When the consult table cannot be resolved, nothing is appended and the caller
                // receives an empty string rather than null.
                if (!string.IsNullOrEmpty(_Tabla))
                {
                    queryA69.AppendLine("DECLARE @Prompt    VARCHAR(8000), ");
                    queryA69.AppendLine("        @SQLQuery  VARCHAR(8000), "); //Estructura Dinamica, sp_sqlexec no soporta cadenas grandes por eso se separa.  
                    queryA69.AppendLine("        @PromptVal VARCHAR(8000), ");
                    queryA69.AppendLine("        @PromptHis VARCHAR(8000), ");
                    queryA69.AppendLine("        @PromptHi2 VARCHAR(8000), ");
                    queryA69.AppendLine("        @PromptFin VARCHAR(8000), ");
                    queryA69.AppendLine("        @PromptFi2 VARCHAR(8000), ");
                    queryA69.AppendLine("        @PathQuery VARCHAR(500), ");
                    queryA69.AppendLine("        @ConexionGlobal VARCHAR(500); ");
                    queryA69.AppendLine("");
                    queryA69.AppendLine("SET @PathQuery         = 'RFCArticulo69';");
                    queryA69.AppendLine("SET @ConexionGlobal    = '';");
                    queryA69.AppendLine("");

                    // A ## table is shared by all sessions on the server under one fixed name, so
                    // any copy left by an earlier run is dropped before SELECT ... INTO creates it
                    // again.
                    queryA69.AppendLine("IF EXISTS (SELECT * FROM tempdb..sysobjects WHERE id=object_id(N'tempdb..##RFCArticulo69_Local') ) ");
                    queryA69.AppendLine("	DROP TABLE ##RFCArticulo69_Local ");
                    queryA69.AppendLine("");

                    // Copies each undeleted blacklist row (ESISISDELETE = 0) into the temp table
                    // and adds the working columns. The ANY_* flags start as empty CHAR(1), the
                    // counters start at 0, ADMINXML_CK, BANDERA and FACTXML start at -1, and
                    // DIVIORG is the constant 2. The UPDATEs below only ever change the ANY_*
                    // flags.
                    queryA69.AppendLine("SELECT ");
                    queryA69.AppendLine("     IND.ESISIDLN,IND.ESISRFC,IND.ESISNOM,IND.ESISURL,IND.ESISISDELETE,CONVERT(CHAR(1), '') ANY_A69,CONVERT(CHAR(1), '') ANY_70,CONVERT(CHAR(1), '') ANY_71,  ");
                    queryA69.AppendLine("     CONVERT(CHAR(1), '') ANY_1305,CONVERT(CHAR(1), '') ANY_205,CONVERT(CHAR(1), '') ANY_206,CONVERT(int, 0) ENTRADAS, CONVERT(int, 0) SALIDAS,  ");
                    queryA69.AppendLine("     CONVERT(int, 0) NOTASCREDI,CONVERT(int, 0) CFDI,CONVERT(int, 0) ADMIN,CONVERT(int, 0) ADMINXML,CONVERT(int, -1) ADMINXML_CK,CONVERT(int, -1) BANDERA,  ");
                    queryA69.AppendLine("     CONVERT(int, -1) FACTXML,CONVERT(VARCHAR(5),'')SUCURSALES,CONVERT(VARCHAR(5),'')SUCURSALESXML,CONVERT(int,0) TCLIENTPROV, 2 DIVIORG  ");
                    queryA69.AppendLine("INTO ##RFCArticulo69_Local  ");
                    queryA69.AppendLine("FROM BLST_ListaNegraIndividual IND  ");
                    queryA69.AppendLine("WHERE IND.ESISISDELETE = 0  ");
                    queryA69.AppendLine("");

                    #region Proveedores
                    ////////  Proveedores  //////////////
                    queryA69.AppendLine("UPDATE COND SET ANY_A69 = 'Y'  ");
                    // Flags with 'Y' each blacklist row whose RFC appears in the resolved supplier
                    // table. Rows with no match keep the empty value, and several matching
                    // suppliers still set the flag only once.
                    queryA69.AppendLine($"FROM ##RFCArticulo69_Local COND INNER JOIN {TablaProveedores}  CON ON (CON.RFC=COND.ESISRFC)  ");
                    queryA69.AppendLine("WHERE COND.ESISISDELETE = 0 ");
                    queryA69.AppendLine("");
                    #endregion

                    #region Clientes
                    ////////  Clientes  //////////////
                    queryA69.AppendLine("UPDATE COND SET ANY_70 = 'Y'  ");
                    // Same pattern against the resolved client table, setting ANY_70.
                    queryA69.AppendLine($"FROM ##RFCArticulo69_Local COND INNER JOIN {TablaClientes} CLI ON (CLI.RFC=COND.ESISRFC) ");
                    queryA69.AppendLine("WHERE COND.ESISISDELETE = 0   ");
                    queryA69.AppendLine("");
                    #endregion

                    #region Entradas
                    //////// Entradas  /////////////
                    queryA69.AppendLine("UPDATE COND SET ANY_71 = 'Y' ");
                    // Entries are matched on PROVRFC and set ANY_71. The COLLATE clause makes the
                    // comparison use SQL_Latin1_General_CP1_CI_AS (case-insensitive,
                    // accent-sensitive), which avoids a collation conflict when the two columns
                    // are declared with different collations.
                    queryA69.AppendLine("FROM ##RFCArticulo69_Local COND INNER JOIN INPENTRADAS ENT ON (ENT.PROVRFC = COND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS) ");
                    queryA69.AppendLine("WHERE COND.ESISISDELETE = 0   ");
                    queryA69.AppendLine("");
                    #endregion

                    #region Salidas
                    //////// Salidas  /////////////
                    queryA69.AppendLine("UPDATE COND SET ANY_1305 = 'Y' ");
                    // Exits are matched with RAZONSOCIALNOMBRE compared against the blacklist RFC,
                    // using the same collation rule, and set ANY_1305.
                    queryA69.AppendLine("FROM ##RFCArticulo69_Local COND INNER JOIN INPSALIDAS SAL  ON (SAL.RAZONSOCIALNOMBRE = COND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS) ");
                    queryA69.AppendLine("WHERE COND.ESISISDELETE = 0  ");
                    queryA69.AppendLine("");
                    #endregion

                    #region Notas de Crédito
                    //////// Notas de Crédito  /////////////
                    queryA69.AppendLine("UPDATE COND SET ANY_205 = 'Y' ");
                    // Credit notes are matched on CLIENTERFC and set ANY_205.
                    queryA69.AppendLine("FROM ##RFCArticulo69_Local COND INNER JOIN INPNOTASDECREDITO NC ON (NC.CLIENTERFC=COND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS) ");
                    queryA69.AppendLine("WHERE COND.ESISISDELETE = 0 ");
                    queryA69.AppendLine("");
                    #endregion

                    #region Facturas CFDI
                    //////// Facturas CFDI  /////////////
                    queryA69.AppendLine("UPDATE COND SET ANY_206 = 'Y' FROM ##RFCArticulo69_Local COND  ");
                    // An XML invoice counts when either its issuer (MXMRFCEMI) or its receiver
                    // (MXMRFCREC) equals the RFC. Only document types CP, TR, ND, NV and SL count,
                    // plus FAC rows that carry a non-null DIVIORG. For example, a FAC row with
                    // DIVIORG NULL leaves ANY_206 empty.
                    queryA69.AppendLine($"INNER JOIN {TablaFacturasXML} FACRXML ON (FACRXML.MXMRFCEMI = COND.ESISRFC OR FACRXML.MXMRFCREC = COND.ESISRFC )  ");
                    queryA69.AppendLine("WHERE COND.ESISISDELETE = 0 AND ((FACRXML.CTRTIPODOC IN ('CP','TR','ND','NV','SL') ) OR (FACRXML.CTRTIPODOC ='FAC' AND FACRXML.DIVIORG IS NOT NULL)) ");
                    queryA69.AppendLine("");
                    #endregion

                    // The result set is the whole temp table sorted by name. The ## table is not
                    // dropped here, so it stays until the session that created it ends or the next
                    // run drops it.
                    queryA69.AppendLine("SELECT * FROM ##RFCArticulo69_Local ORDER BY ESISNOM;");
                }
                return queryA69.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Método que retorna la consulta de los RFCs que estan registrados en la Lista Negra PARA GENERNALES.
        /// </summary>
        public string GetListaRFCGeneral69()
        {
            // Produces the same temp table and the same six flags as GetListaRFCIndividual69. The
            // difference is that each UPDATE is stored in a string variable and run with EXEC, so
            // the single quotes inside each statement are written doubled.
            CLS_MAESTRA _MAESTRA = null;
            DataTable dtFacturasXML = new DataTable();
            StringBuilder queryA69 = new StringBuilder();
            try
            {
                CLS_MAESTRA _MAESTRA2 = new CLS_MAESTRA();
                _MAESTRA2.ConnectionString = ConnectionString;
                _MAESTRA = _MAESTRA2;

                _Tabla = _MAESTRA.GetHeaderTableName("BLST_A69_Consulta");
                string TablaProveedores = _MAESTRA.GetHeaderTableName("CONPROVEEDOR");
                string TablaClientes = _MAESTRA.GetHeaderTableName("CONCLIENT");
                _MAESTRA.GetHeaderTableName("BLST_ListaNegraIndividual");
                string TablaFacturasXML = _MAESTRA.GetHeaderTableName("XML_BINARIOS");

                // An unresolved consult table again yields an empty string.
                if (!string.IsNullOrEmpty( _Tabla))
                {
                    queryA69.AppendLine("DECLARE @Prompt    VARCHAR(8000), ");
                    queryA69.AppendLine("        @SQLQuery  VARCHAR(8000), "); //Estructura Dinamica, sp_sqlexec no soporta cadenas grandes por eso se separa.  
                    queryA69.AppendLine("        @PromptVal VARCHAR(8000), ");
                    queryA69.AppendLine("        @PromptHis VARCHAR(8000), ");
                    queryA69.AppendLine("        @PromptHi2 VARCHAR(8000), ");
                    queryA69.AppendLine("        @PromptFin VARCHAR(8000), ");
                    queryA69.AppendLine("        @PromptFi2 VARCHAR(8000), ");
                    queryA69.AppendLine("        @PathQuery VARCHAR(500), ");
                    queryA69.AppendLine("        @ConexionGlobal VARCHAR(500); ");
                    queryA69.AppendLine("");
                    queryA69.AppendLine("SET @PathQuery         = 'RFCArticulo69';");
                    queryA69.AppendLine("SET @ConexionGlobal    = '';");
                    queryA69.AppendLine("");
                    queryA69.AppendLine("IF EXISTS (SELECT * FROM tempdb..sysobjects WHERE id=object_id(N'tempdb..##RFCArticulo69_Local') ) ");
                    queryA69.AppendLine("	DROP TABLE ##RFCArticulo69_Local ");
                    queryA69.AppendLine("");
                    queryA69.AppendLine("SELECT ");
                    queryA69.AppendLine("     IND.ESISIDLN,IND.ESISRFC,IND.ESISNOM,IND.ESISURL,IND.ESISISDELETE,CONVERT(CHAR(1), '') ANY_A69,CONVERT(CHAR(1), '') ANY_70,CONVERT(CHAR(1), '') ANY_71,  ");
                    queryA69.AppendLine("     CONVERT(CHAR(1), '') ANY_1305,CONVERT(CHAR(1), '') ANY_205,CONVERT(CHAR(1), '') ANY_206,CONVERT(int, 0) ENTRADAS, CONVERT(int, 0) SALIDAS,  ");
                    queryA69.AppendLine("     CONVERT(int, 0) NOTASCREDI,CONVERT(int, 0) CFDI,CONVERT(int, 0) ADMIN,CONVERT(int, 0) ADMINXML,CONVERT(int, -1) ADMINXML_CK,CONVERT(int, -1) BANDERA,  ");
                    queryA69.AppendLine("     CONVERT(int, -1) FACTXML,CONVERT(VARCHAR(5),'')SUCURSALES,CONVERT(VARCHAR(5),'')SUCURSALESXML,CONVERT(int,0) TCLIENTPROV, 2 DIVIORG  ");
                    queryA69.AppendLine("INTO ##RFCArticulo69_Local  ");
                    queryA69.AppendLine("FROM BLST_ListaNegraIndividual IND  ");
                    queryA69.AppendLine("WHERE IND.ESISISDELETE = 0  ");
                    queryA69.AppendLine("");

                    #region Proveedores
                    ////////  Proveedores  //////////////
                    queryA69.AppendLine("SET @Prompt='UPDATE COND SET ANY_A69 = ''Y''   ");
                    queryA69.AppendLine(@"FROM ##RFCArticulo69_Local COND INNER JOIN " + TablaProveedores + " CON ON (CON.RFC=COND.ESISRFC) ");
                    queryA69.AppendLine(@"WHERE COND.ESISISDELETE = 0';  ");
                    queryA69.AppendLine();
                    // @Prompt is reused by most sections below and overwritten each time, so each
                    // EXEC must follow its own SET before the next section assigns the variable
                    // again.
                    queryA69.AppendLine("EXEC(@Prompt);");
                    queryA69.AppendLine("");
                    #endregion

                    #region Clientes
                    ////////  Clientes  //////////////
                    queryA69.AppendLine("SET @SQLQuery='UPDATE COND SET ANY_70 = ''Y''   ");
                    queryA69.AppendLine(@"FROM ##RFCArticulo69_Local COND INNER JOIN " + TablaClientes + " CLI ON (CLI.RFC=COND.ESISRFC) ");
                    queryA69.AppendLine(@"WHERE COND.ESISISDELETE = 0';  ");

                    queryA69.AppendLine();
                    queryA69.AppendLine("EXEC(@SQLQuery );");
                    queryA69.AppendLine("");
                    #endregion

                    #region Entradas
                    //////// Entradas  /////////////
                    queryA69.AppendLine("SET @Prompt='UPDATE COND SET ANY_71 = ''Y''   ");
                    // Same entry match as the individual variant, with the collation clause inside
                    // the dynamic text.
                    queryA69.AppendLine(@"FROM ##RFCArticulo69_Local COND INNER JOIN INPENTRADAS ENT ON (ENT.PROVRFC = COND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS) ");
                    queryA69.AppendLine(@"WHERE COND.ESISISDELETE = 0';  ");
                    queryA69.AppendLine();
                    queryA69.AppendLine("EXEC(@Prompt );");
                    queryA69.AppendLine("");
                    #endregion

                    #region Salidas
                    //////// Salidas  /////////////
                    queryA69.AppendLine("SET @Prompt='UPDATE COND SET ANY_1305 = ''Y''   ");
                    queryA69.AppendLine(@"FROM ##RFCArticulo69_Local COND INNER JOIN INPSALIDAS SAL  ON (SAL.RAZONSOCIALNOMBRE = COND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS) ");
                    queryA69.AppendLine(@"WHERE COND.ESISISDELETE = 0';  ");
                    queryA69.AppendLine();
                    queryA69.AppendLine("EXEC(@Prompt );");
                    queryA69.AppendLine("");
                    #endregion

                    #region Notas de Crédito
                    //////// Notas de Crédito  /////////////
                    queryA69.AppendLine("SET @Prompt='UPDATE COND SET ANY_205 = ''Y''   ");
                    queryA69.AppendLine(@"FROM ##RFCArticulo69_Local COND INNER JOIN INPNOTASDECREDITO NC ON (NC.CLIENTERFC=COND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS) ");
                    queryA69.AppendLine(@"WHERE COND.ESISISDELETE = 0';  ");
                    queryA69.AppendLine();

                    queryA69.AppendLine("EXEC(@Prompt );");
                    queryA69.AppendLine("");
                    #endregion

                    #region Facturas CFDI
                    //////// Facturas CFDI  /////////////
                    queryA69.AppendLine("SET @Prompt='UPDATE COND SET ANY_206 = ''Y''  ");
                    queryA69.AppendLine(@"FROM ##RFCArticulo69_Local COND   ");
                    queryA69.AppendLine(@"INNER JOIN " + TablaFacturasXML + @" FACRXML ON (FACRXML.MXMRFCEMI = COND.ESISRFC OR FACRXML.MXMRFCREC = COND.ESISRFC )   ");
                    // The doubled quotes around CP, TR, ND, NV, SL and FAC turn into ordinary
                    // literals when EXEC runs, which gives the same filter as the individual
                    // variant.
                    queryA69.AppendLine(@"WHERE COND.ESISISDELETE = 0 AND ((FACRXML.CTRTIPODOC IN (''CP'',''TR'',''ND'',''NV'',''SL'' ) ) OR (FACRXML.CTRTIPODOC =''FAC'' AND FACRXML.DIVIORG IS NOT NULL))'; ");
                    queryA69.AppendLine();
                    queryA69.AppendLine("EXEC(@Prompt );");
                    queryA69.AppendLine("");
                    #endregion

                    // The final SELECT runs outside any EXEC, so its rows are what the caller
                    // reads from the batch.
                    queryA69.AppendLine("SELECT * FROM ##RFCArticulo69_Local ORDER BY ESISNOM;");
                }
                return queryA69.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Creates the scalar function dbo.uFormatDate, whose body text comes from
        /// GetFormatDateFunctionBody. The create script is built and sent only when
        /// StoreProcedureExists reports no object named uFormatDate. Other methods in this class
        /// call it with format codes 112 and 103.
        /// </summary>
        public void CreateDefaultFuctionFormatDate()
        {
            StringBuilder sQuery;
            try
            {
                sQuery = new StringBuilder();
                if (SqlHelper.StoreProcedureExists("uFormatDate"))
                    sQuery.AppendLine("DROP FUNCTION [dbo].[uFormatDate];");
                else
                {
                    sQuery.AppendLine("  ");
                    // The function takes a DATETIME and a VARCHAR(3) format code and returns
                    // VARCHAR(10). The body appended next must fit that signature.
                    sQuery.AppendLine("CREATE  FUNCTION [dbo].[uFormatDate]( @dtDate_p DATETIME, @vcFormat_p VARCHAR(3) )  ");
                    sQuery.AppendLine("RETURNS VARCHAR(10)  ");
                    sQuery.AppendLine("AS  ");
                    sQuery.AppendLine(GetFormatDateFunctionBody().ToString());
                    SqlHelper.ExecuteNonQuery(sQuery.ToString(), this.ConnectionString);
                }
            }
            catch (Exception e)
            {
                // Any failure, whether in the existence check, the body builder or the execution,
                // comes back with the "Error al crear el str:" prefix in front of the message.
                throw new Exception(String.Format("Error al crear el str: {0}", e.Message));
            }
        }

        /// <summary>
        /// Método que obtiene los datos de la lista negra A69
        /// </summary>
        /// <param name="Origen">Tipo de origen: Prov o clientes</param>
        /// <param name="Verificar">Tipo de verificación: Solo lista, y Lista y XML</param>
        /// <param name="Connection">Conexión</param>
        /// <returns></returns>
        public DataTable LoadGridIndidualA69(CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.LoadType Verificar, SqlConnection Connection)
        {
            try
            {
                Hashtable parametros = new Hashtable
                {
                    { "@BandVerificar", Verificar },
                    { "@Origen", Convert.ToInt32(Origen) },
                };

                // The extra argument 999 is passed on to SqlHelper unchanged, as in the other grid
                // loaders.
                DataTable Result = SqlHelper.GetTableFromStoredProcedure("uFillGridListaBlancaA69", parametros, Connection, 999);
                return Result;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("Error al obtener la lista negra A69: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Método que obtiene los datos de la lista negra A69
        /// </summary>
        /// <param name="Origen">Tipo de origen: Prov o clientes</param>
        /// <param name="Verificar">Tipo de verificación: Solo lista, y Lista y XML</param>
        /// <param name="TipoVerificacion">Tipo de Verificación: CON XML O SOLO LISTA BLANCA</param>
        /// <param name="Connection">Conexión</param>
        /// <returns></returns>
        public DataTable LoadGridGeneralA69(CLS_Enums_Info.LoadType Verificar, CLS_Enums_Info.VerificationType TipoVerificacion, CLS_Enums_Info.OriginType Origen, SqlConnection Connection)
        {
            try
            {
                Hashtable parametros = new Hashtable
                {
                    { "@BandVerificar", Convert.ToInt32(Verificar) },
                    { "@Origen", Convert.ToInt32(Origen) },
                };

                DataTable Result = SqlHelper.GetTableFromStoredProcedure("uFillGridListaRoja_A69", parametros, Connection, 999);
                return Result;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("Error al obtener la lista negra A69: {0}", ex.Message));
            }
        }
        #endregion

        /// <summary>
        /// Widens six text columns of the resolved consult table to nullable VARCHAR(2000) with
        /// Modern_Spanish_CI_AI, a case- and accent-insensitive collation. It returns SqlHelper's
        /// result, or 0 without touching the database when the table name cannot be resolved. The
        /// table name is also stored in _Tabla.
        /// </summary>
        public int AlaterBook69()
        {
            try
            {
                CLS_MAESTRA _MAESTRA = new CLS_MAESTRA();
                _MAESTRA.ConnectionString = ConnectionString;

                StringBuilder Query = new StringBuilder();
                _Tabla = _MAESTRA.GetHeaderTableName("BLST_A69_Consulta");

                if (!String.IsNullOrEmpty(_Tabla))
                {
                    // Each statement alters one column of the resolved table, and the table name
                    // is concatenated into every line.
                    Query.AppendLine("ALTER TABLE " + _Tabla + " ALTER COLUMN PROVCONCAT VARCHAR(2000) COLLATE Modern_Spanish_CI_AI NULL;");
                    Query.AppendLine("go");
                    Query.AppendLine("ALTER TABLE  " + _Tabla + " ALTER COLUMN PROVRAZONSOC VARCHAR(2000) COLLATE Modern_Spanish_CI_AI NULL;");
                    Query.AppendLine("ALTER TABLE  " + _Tabla + " ALTER COLUMN SUPPRAZONSOC VARCHAR(2000) COLLATE Modern_Spanish_CI_AI NULL;");
                    Query.AppendLine("ALTER TABLE  " + _Tabla + " ALTER COLUMN SUPPCONCAT VARCHAR(2000) COLLATE Modern_Spanish_CI_AI NULL;");
                    Query.AppendLine("ALTER TABLE  " + _Tabla + " ALTER COLUMN SUPPDIV VARCHAR(2000) COLLATE Modern_Spanish_CI_AI NULL;");
                    Query.AppendLine("ALTER TABLE  " + _Tabla + " ALTER COLUMN SUPPRAZONSOCXML VARCHAR(2000) COLLATE Modern_Spanish_CI_AI NULL;");
                    Query.AppendLine("go");

                    return SqlHelper.ExecuteNonQuery(Query.ToString(), ConnectionString);
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }


        }

        #region Metodo para verificar si ya existe los procedimientos que se va a utilizar para la lista A69
        /// <summary>
        /// Chooses a script template, fills in the resolved table names and runs it on
        /// ConnectionString. There is no catch here, so SQL or file errors reach the caller with
        /// their original type, apart from those wrapped inside ProcedureInsertBookA69.
        /// </summary>
        public void VerifyDefaultProceduresA69(Boolean FromCHK)
        {
            CLS_MAESTRA _MAESTRA = new CLS_MAESTRA();
            _MAESTRA.ConnectionString = ConnectionString;

            _Tabla = _MAESTRA.GetHeaderTableName("BLST_A69_Consulta");
            String TablaProvs = _MAESTRA.GetHeaderTableName("CONPROVEEDOR");
            String TablaClientes = _MAESTRA.GetHeaderTableName("CONCLIENT");
            String TablaListaNegra = _MAESTRA.GetHeaderTableName("BLST_ListaNegraIndividual");

            String Query = String.Empty;

            // With FromCHK true the short script only makes sure uFillGridListaRoja_A69 exists.
            // With false the full script is built, and building it reads the invoice XML file
            // named in the general settings.
            Query = (FromCHK ? ProcedureInsertBookA69_CHECK() : ProcedureInsertBookA69());

            // string.Replace swaps every occurrence of the token. When a resolved name is null,
            // each occurrence is removed, so the text still builds but carries no table name. The
            // CHECK template holds none of these tokens, so for that template the replacements
            // change nothing.
            Query = Query.Replace("[HISPATH]", _Tabla);

            Query = Query.Replace("[TABPROVEEDOR]", TablaProvs);
            Query = Query.Replace("[TABCLIENTES]", TablaClientes);
            Query = Query.Replace("[TABLISTANEGRA]", TablaListaNegra);
            // The [GLOBAL] token is replaced with the fixed word GLOBAL rather than a looked-up
            // table name.
            Query = Query.Replace("[GLOBAL]", "GLOBAL");


            SqlHelper.ExecuteNonQuery(Query, ConnectionString);
        }

        /// <summary>
        /// The installer's variant, which the first commit does not hold. The procedures' bodies read the
        /// invoice sources (FacturasXML_A69.xml) that the list download brings into the settings' XML folder,
        /// and the settings are written after this step: the install makes the general grid's procedure with
        /// the parameters LoadGridGeneralA69 passes and an empty body, and the download's script writes it. It
        /// leaves out uFillGridListaNegraIndividual_A69_Prov, which the download's script makes.
        /// </summary>
        public string ProcedureInsertBookA69_CHECK()
        {
            // CREATE runs only under IF NOT EXISTS, so running this text again leaves an existing
            // procedure and its current body untouched. EXEC is needed because CREATE PROCEDURE
            // must be the first statement of its batch and cannot sit directly under IF.
            return "IF NOT EXISTS (SELECT * FROM SYS.PROCEDURES WHERE NAME = 'uFillGridListaRoja_A69')" + Environment.NewLine
                + "    EXEC('CREATE PROCEDURE [dbo].[uFillGridListaRoja_A69] (@BandVerificar INT, @Origen INT) AS BEGIN SET NOCOUNT ON END')";
        }

        /// <summary>
        /// Builds the full install template. It reads FacturasXML_A69.xml from the configured
        /// download folder and turns each row of its Facturas table into comma-separated SELECT
        /// fragments. It then assembles a script that cleans matched RFCs out of the consult table
        /// and creates or alters several procedures with those fragments spliced in. Bracketed
        /// tokens such as [HISPATH] and [TABLISTANEGRA] are left for VerifyDefaultProceduresA69 to
        /// replace.
        /// </summary>
        public string ProcedureInsertBookA69()
        {
            try
            {
                CLS_ConfiguracionLNInfo ConfLNInfo = new CLS_ConfiguracionLNInfo();
                // The settings object built just above is replaced by the one GetGeneralConfigInfo
                // returns, and only DirDescargaXML is read from it.
                ConfLNInfo = new CLS_ConfiguracionLNBAL().GetGeneralConfigInfo();

                //Obtengo facturas xml
                DataSet ds = new DataSet();
                // The path is the folder plus a backslash and the fixed file name. A missing file
                // or folder makes ReadXml throw, which reaches the caller through the catch at the
                // end of the method.
                ds.ReadXml(ConfLNInfo.DirDescargaXML + @"\FacturasXML_A69.xml");

                string PathProvs = String.Empty;
                String TablaProvs = String.Empty;
                String TablaClientes = String.Empty;
                String TablaProvsXML = String.Empty;
                String TablaBase = String.Empty;
                String TablaClientesXML = String.Empty;
                String TablaConcat = String.Empty;
                String TablaConcatXML = String.Empty;

                // DataSet.Tables returns null for a missing table name, so a file without a
                // Facturas table ends in a NullReferenceException. Each row is read through the
                // Global, Clave, Nombre, Tipo and TablaLigada columns.
                foreach (DataRow dr in ds.Tables["Facturas"].Rows)
                {
                    // Global is compared in upper case, so "global" and "GLOBAL" behave alike.
                    // GLOBAL gives "[TABLITEMP]..[TPROV]_<Clave>_", GLOBALSU gives
                    // "[TABLITEMP][TGLOBAL]", DIVISION gives "DIVISION" and DIVISIONSU gives
                    // "[TABLITEMP][TDVGLOBAL]". Any other value leaves PathProvs empty.
                    if (dr["Global"].ToString().ToUpper() == "GLOBAL")
                        PathProvs = "[TABLITEMP]" + "..[TPROV]_" + dr["Clave"].ToString() + "_";

                    if (dr["Global"].ToString().ToUpper() == "GLOBALSU")
                        PathProvs = "[TABLITEMP]" + "[TGLOBAL]";

                    if (dr["Global"].ToString().ToUpper() == "DIVISION")
                        PathProvs = "DIVISION";

                    if (dr["Global"].ToString().ToUpper() == "DIVISIONSU")
                        PathProvs = "[TABLITEMP]" + "[TDVGLOBAL]";

                    // Each row adds one fragment and a comma. For example, Nombre "N1" with Global
                    // "DIVISION" adds "SELECT DISTINCT TRIM(PROVIDERRFC) as RFC FROM
                    // N1_CONINVOICES_DIVISION,".
                    TablaProvs = TablaProvs + "SELECT DISTINCT TRIM(PROVIDERRFC) as RFC FROM " + dr["Nombre"].ToString() + "_CONINVOICES_" + PathProvs + ",";

                    // Unlike Global, Tipo is compared as written, so only the exact text "XML"
                    // enters this branch.
                    if (dr["Tipo"].ToString() == "XML")
                    {
                        if (dr["Global"].ToString().ToUpper() == "GLOBAL")
                            PathProvs = "[TABLITEMP]" + "..[TPROV]_" + dr["Clave"].ToString() + "_";

                        if (dr["Global"].ToString().ToUpper() == "GLOBALSU")
                            PathProvs = "[TABLITEMP]" + "[TGLOBAL]";

                        if (dr["Global"].ToString().ToUpper() == "DIVISION")
                            PathProvs = "DIVISION";

                        if (dr["Global"].ToString().ToUpper() == "DIVISIONSU")
                            PathProvs = "[TABLITEMP]" + "[TDVGLOBAL]";

                        // XML rows build their supplier fragment from TablaLigada instead of
                        // Nombre, and they also add an issuer-RFC select over TablaLigada to
                        // TablaClientes. Only XML rows ever add to these two lists.
                        TablaProvsXML = TablaProvsXML + "SELECT DISTINCT TRIM(PROVIDERRFC) as RFC FROM " + dr["TablaLigada"].ToString() + "_CONINVOICES_" + PathProvs + ",";
                        TablaClientes = TablaClientes + "SELECT DISTINCT TRIM(MXMRFCEMI) AS RFC FROM " + dr["TablaLigada"].ToString() + ",";
                    }

                    // Rows with no linked table, or with Tipo "LOCAL", add a bracket token chosen
                    // by Global, unless Nombre is PRINCIPAL. Under DIVISION only the name
                    // CORPORATIVO gets [TDIVI], and every other name gets [TDVGLOBAL].
                    if ((string.IsNullOrEmpty(dr["TablaLigada"].ToString()) || dr["Tipo"].ToString() == "LOCAL") && dr["Nombre"].ToString().ToUpper() != "PRINCIPAL")
                    {
                        if (dr["Global"].ToString().ToUpper() == "GLOBAL")
                            TablaBase += "[TPROV],";

                        if (dr["Global"].ToString().ToUpper() == "GLOBALSU")
                            TablaBase += "[TGLOBAL],";

                        if (dr["Global"].ToString().ToUpper() == "DIVISION")
                        {
                            if (dr["Nombre"].ToString().ToUpper() == "CORPORATIVO")
                                TablaBase += "[TDIVI],";
                            else
                                TablaBase += "[TDVGLOBAL],";
                        }

                        if (dr["Global"].ToString().ToUpper() == "DIVISIONSU")
                            TablaBase += "[TDVGLOBAL],";
                    }
                    else if (dr["Nombre"].ToString().ToUpper() == "PRINCIPAL")
                        TablaBase = TablaBase + "[TPRINCIPAL]_" + dr["Nombre"].ToString() + ",";
                    else
                        TablaBase = TablaBase + "SELECT DISTINCT TRIM(MXMRFCEMI) AS RFC FROM " + dr["TablaLigada"].ToString() + ",";

                    // Every row with a non-empty Nombre adds to three lists. For Nombre "N1"
                    // TablaConcatXML gets "SELECT DISTINCT TRIM(MXMRFCREC) AS RFC FROM
                    // $CONNAME_N1.dbo.XML_BINARIOS (NOLOCK) X_N1,", and the $CONNAME marker is
                    // replaced after the loop.
                    if (!string.IsNullOrEmpty(dr["Nombre"].ToString()))
                    {
                        if (dr["Global"].ToString().ToUpper() == "GLOBAL")
                            PathProvs = "[TABLITEMP]" + "..[TPROV]_" + dr["Clave"].ToString() + "_";

                        if (dr["Global"].ToString().ToUpper() == "GLOBALSU")
                            PathProvs = "[TABLITEMP]" + "[TGLOBAL]";

                        if (dr["Global"].ToString().ToUpper() == "DIVISION")
                            PathProvs = "DIVISION";

                        if (dr["Global"].ToString().ToUpper() == "DIVISIONSU")
                            PathProvs = "[TABLITEMP]" + "[TDVGLOBAL]";

                        TablaClientesXML = TablaClientesXML + "SELECT DISTINCT TRIM(PROVIDERRFC) as RFC FROM " + dr["Nombre"].ToString() + "_CONINVOICES_" + PathProvs + ",";
                        TablaConcat = TablaConcat + "SELECT DISTINCT TRIM(MXMRFCEMI) AS RFC FROM " + dr["Nombre"].ToString() + ",";
                        TablaConcatXML = TablaConcatXML + "SELECT DISTINCT TRIM(MXMRFCREC) AS RFC FROM $CONNAME_" + dr["Nombre"].ToString() + ".dbo.XML_BINARIOS (NOLOCK) X_" + dr["Nombre"].ToString() + ",";
                    }
                    // The reset keeps a row whose Global matches none of the four values from
                    // reusing the previous row's path.
                    PathProvs = string.Empty;
                }
                // Each Substring drops the trailing comma. A list that stayed empty, such as
                // TablaProvsXML when no row has Tipo "XML", has length 0. Substring(0, -1) then
                // throws ArgumentOutOfRangeException, so every list needs at least one
                // contributing row.
                TablaProvs = TablaProvs.Substring(0, TablaProvs.Length - 1);
                TablaClientes = TablaClientes.Substring(0, TablaClientes.Length - 1);
                TablaProvsXML = TablaProvsXML.Substring(0, TablaProvsXML.Length - 1);
                TablaBase = TablaBase.Substring(0, TablaBase.Length - 1);
                TablaConcat = TablaConcat.Substring(0, TablaConcat.Length - 1);
                TablaClientesXML = TablaClientesXML.Substring(0, TablaClientesXML.Length - 1);
                TablaConcatXML = TablaConcatXML.Substring(0, TablaConcatXML.Length - 1);
                // Continuing the example above, "$CONNAME_N1.dbo.XML_BINARIOS" becomes
                // "[TABTEMP]_N1.dbo.XML_BINARIOS".
                TablaConcatXML = TablaConcatXML.Replace("$CONNAME", "[TABTEMP]");

                StringBuilder Query = new StringBuilder("     DELETE [TABLISTANEGRA] WHERE ESISISDELETE = 1000  ");
                Query.AppendLine();
                Query.AppendLine("");

                // NOCHECK CONSTRAINT ALL turns off foreign-key and check-constraint checking on
                // the consult table while the updates below run. The matching CHECK CONSTRAINT ALL
                // further down turns it back on.
                Query.AppendLine(@" ALTER TABLE [HISPATH]  NOCHECK CONSTRAINT ALL;");

                // Rows whose PROVCONCAT contains a blacklist RFC anywhere (LIKE '%RFC%') are first
                // marked with CMNRENDD = 'B'. The sp_executesql statement then edits only rows
                // carrying that mark.
                Query.AppendLine(@" UPDATE BD SET CMNRENDD = 'B' FROM [TABLISTANEGRA] IND");
                Query.AppendLine(@" INNER JOIN [HISPATH] BD ON (BD.PROVCONCAT COLLATE SQL_Latin1_General_CP1_CI_AS LIKE '%' + IND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS + '%')");
                Query.AppendLine(@" WHERE IND.ESISISDELETE = 1000");
                Query.AppendLine(@" EXEC SP_EXECUTESQL N'");
                Query.AppendLine(@" UPDATE B SET");
                // Inside the N'...' literal the eight quotes become '''' in the executed text, and
                // that is a literal holding one single-quote character. Each matching RFC inside
                // PROVCONCAT is therefore replaced by that character, and ''%'' and ''B'' likewise
                // become '%' and 'B'.
                Query.AppendLine(@" PROVCONCAT = Replace(PROVCONCAT COLLATE SQL_Latin1_General_CP1_CI_AS,IND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS,'''''''')");
                Query.AppendLine(@" FROM [TABLISTANEGRA] IND");
                Query.AppendLine(@" INNER JOIN [HISPATH] B ON (B.PROVCONCAT COLLATE SQL_Latin1_General_CP1_CI_AS LIKE ''%'' + IND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS + ''%'')");
                Query.AppendLine(@" WHERE IND.ESISISDELETE = 1000 AND B.CMNRENDD = ''B'''; ");
                Query.AppendLine(@" ");

                // Same mark-then-replace pair for SUPPCONCAT.
                Query.AppendLine(@" UPDATE BD SET CMNRENDD = 'B' FROM [TABLISTANEGRA] IND");
                Query.AppendLine(@" INNER JOIN [HISPATH] BD ON (BD.SUPPCONCAT COLLATE SQL_Latin1_General_CP1_CI_AS LIKE '%' + IND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS + '%')");
                Query.AppendLine(@" WHERE IND.ESISISDELETE = 1000");
                Query.AppendLine(@" EXEC SP_EXECUTESQL N'");
                Query.AppendLine(@" UPDATE B SET");
                Query.AppendLine(@" SUPPCONCAT = Replace(SUPPCONCAT COLLATE SQL_Latin1_General_CP1_CI_AS,IND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS,'''''''')");
                Query.AppendLine(@" FROM [TABLISTANEGRA] IND");
                Query.AppendLine(@" INNER JOIN [HISPATH] B ON (B.SUPPCONCAT COLLATE SQL_Latin1_General_CP1_CI_AS LIKE ''%'' + IND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS + ''%'')");
                Query.AppendLine(@" WHERE IND.ESISISDELETE = 1000 AND B.CMNRENDD = ''B'''; ");
                Query.AppendLine(@" ");

                // Same pair again for SUPPCONCATXML. Because all three blocks use the same mark, a
                // row marked in one block also passes the CMNRENDD = 'B' test in the later ones.
                Query.AppendLine(@" UPDATE BD SET CMNRENDD = 'B' FROM [TABLISTANEGRA] IND");
                Query.AppendLine(@" INNER JOIN [HISPATH] BD ON (BD.SUPPCONCATXML COLLATE SQL_Latin1_General_CP1_CI_AS LIKE '%' + IND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS + '%')");
                Query.AppendLine(@" WHERE IND.ESISISDELETE = 1000");
                Query.AppendLine(@" EXEC SP_EXECUTESQL N'");
                Query.AppendLine(@" UPDATE B SET");
                Query.AppendLine(@" SUPPCONCATXML = Replace(SUPPCONCATXML COLLATE SQL_Latin1_General_CP1_CI_AS,IND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS,'''''''')");
                Query.AppendLine(@" FROM [TABLISTANEGRA] IND");
                Query.AppendLine(@" INNER JOIN [HISPATH] B ON (B.SUPPCONCATXML COLLATE SQL_Latin1_General_CP1_CI_AS LIKE ''%'' + IND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS + ''%'')");
                Query.AppendLine(@" WHERE IND.ESISISDELETE = 1000 AND B.CMNRENDD = ''B'''; ");
                Query.AppendLine(@" ");

                Query.AppendLine(@" ALTER TABLE [HISPATH]  CHECK CONSTRAINT ALL;");
                Query.AppendLine(@" ");

                Query.AppendLine();
                // A stub is created through EXEC only when the procedure is missing, and the ALTER
                // that follows always installs the real body. The pattern works whether or not the
                // procedure already exists.
                Query.AppendLine("IF NOT EXISTS (SELECT * FROM SYS.PROCEDURES WHERE NAME = 'uFillGridListaRoja_A69')");
                Query.AppendLine("    EXEC('CREATE PROCEDURE [dbo].[uFillGridListaRoja_A69] AS BEGIN DECLARE @Var INT END')");
                Query.AppendLine("go");
                Query.AppendLine();
                // The grid procedure that LoadGridGeneralA69 calls, declared with the two INT
                // parameters that method sends.
                Query.AppendLine("ALTER PROCEDURE [dbo].[uFillGridListaRoja_A69]");
                Query.AppendLine("    (");
                Query.AppendLine("@BandVerificar");
                Query.AppendLine("            INT,");
                Query.AppendLine("            @Origen     INT");
                Query.AppendLine("    )");
                Query.AppendLine("as");
                Query.AppendLine("BEGIN");
                Query.AppendLine("DECLARE @SQLQuery VARCHAR (8000);");
                Query.AppendLine();
                Query.AppendLine(" --- Query Seleccion");
                Query.AppendLine(@" SELECT DISTINCT");
                Query.AppendLine(@" '' Seleccion, C.CMNRENDD Renglon, ESISRFC RFC, ESISNOM RazonSocial,");
                // Each ANY_* flag column is turned into 1 when it holds 'Y' and 0 otherwise, and
                // the result is exposed as A69, A70, A71, A1305, A205 and A206.
                Query.AppendLine(@" CASE ANY_A69 WHEN 'Y' THEN 1 ELSE 0 END as A69,");
                Query.AppendLine(@" CASE ANY_70 WHEN 'Y' THEN 1 ELSE 0 END as A70,");
                Query.AppendLine(@" CASE ANY_71 WHEN 'Y' THEN 1 ELSE 0 END as A71,");
                Query.AppendLine(@" CASE ANY_1305 WHEN 'Y' THEN 1 ELSE 0 END as A1305,");
                Query.AppendLine(@" CASE ANY_205 WHEN 'Y' THEN 1 ELSE 0 END as A205,");
                Query.AppendLine(@" CASE ANY_206 WHEN 'Y' THEN 1 ELSE 0 END as A206,");
                // Builds text from FECHAULTACT formatted by Popd.uFormatDate with code 103,
                // followed by " - " and the time from CONVERT style 108 (hh:mi:ss). FecVencP adds
                // DIASCAD days to that date and prints it with CONVERT style 103 (dd/mm/yyyy).
                Query.AppendLine(@" CONVERT(VARCHAR (10), Popd.uFormatDate(C.FECHAULTACT, 103))+' - '+CONVERT(VARCHAR (10), C.FECHAULTACT, 108) UltActP,");
                Query.AppendLine(@" CONVERT(VARCHAR(10), DATEADD(DAY, C.DIASCAD, CONVERT(VARCHAR(10), Popd.uFormatDate(C.FECHAULTACT, 103),103))  ,103) FecVencP,");
                Query.AppendLine(@" ");
                Query.AppendLine(@" ESISURL URL, ESISNOM RS, 'Graficar' Grafica, '' Exportar,CP.CMNICOID,U.CMNICOID,C.CMNASIGPAS,C.ANOMESANID,C.CMNIFASID,");
                Query.AppendLine(@" CAST(0 AS INT ) AS CONXML_BAN, PROVCONCAT, PROVRAZONSOC, SUPPRAZONSOC, SUPPCONCAT, COLOR_ALERTA");
                Query.AppendLine(@" ,SUPPDIV, SUPPCONCATXML,SUPPRAZONSOCXML, DIVIORG ");
                Query.AppendLine();

                Query.AppendLine(@" FROM [HISPATH] C  ");
                // Both joins to POPCOMCAUSE are LEFT JOINs, so consult rows without a matching
                // cause, by CMNICOID or by CMNICOCLAVEID, are still listed with NULL ids.
                Query.AppendLine(@"  LEFT   JOIN POPCOMCAUSE CP ON (C.CMNICOID = CP.CMNICOID) ");
                Query.AppendLine(@"  LEFT   JOIN POPCOMCAUSE U ON  (C.CMNICOCLAVEID = U.CMNICOID) ");
                Query.AppendLine();
                // Here a blacklist RFC must equal the whole value of PROVCONCAT, SUPPCONCAT or
                // SUPPCONCATXML. This differs from the LIKE matching in the cleanup updates above.
                Query.AppendLine(@" INNER JOIN [TABLISTANEGRA] IND ON ( IND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS = C.PROVCONCAT COLLATE SQL_Latin1_General_CP1_CI_AS ");
                Query.AppendLine(@" OR IND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS = C.SUPPCONCAT COLLATE SQL_Latin1_General_CP1_CI_AS ");
                Query.AppendLine(@" OR IND.ESISRFC COLLATE SQL_Latin1_General_CP1_CI_AS =  C.SUPPCONCATXML COLLATE SQL_Latin1_General_CP1_CI_AS )  ");
                // Rows colored CyanFILL or LightgreenFILL are left out. Only rows marked 'B', or
                // with no mark at all, are returned.
                Query.AppendLine(@" WHERE C.COLOR_ALERTA NOT IN ('CyanFILL','LightgreenFILL') --Se elimina el verificado por el usuario. ");
                Query.AppendLine(@" AND ( C.CMNRENDD =  'B' OR ISNULL(C.CMNRENDD,'') = '' ) ");
                Query.AppendLine("END;");
                Query.AppendLine("go");

                Query.AppendLine(@"/* 2.-TABLA DE CONFIGURACION DE LISTAS */");

                Query.AppendLine(" /* 3.-Procedimiento que guarda proceso para actualizar Tablas*/");
                // Installs uGuarda_ProcesoActualizaTablas. It counts the consult table's rows,
                // takes the next id as MAX(CONTULTAPID)+1 from BLST_ConsultaA69, inserts a log row
                // with GETDATE and the user, and returns the id as the procedure's return value.
                // Any incoming @NoProceso is overwritten, and an empty log table gives
                // ISNULL(NULL,0)+1 = 1.
                Query.AppendLine("IF NOT EXISTS (SELECT * FROM SYS.PROCEDURES WHERE NAME = 'uGuarda_ProcesoActualizaTablas')");
                Query.AppendLine("	EXEC ('CREATE PROCEDURE [dbo].[uGuarda_ProcesoActualizaTablas] AS BEGIN DECLARE @Var INT END')");
                Query.AppendLine("GO");

                Query.AppendLine();
                Query.AppendLine("ALTER PROCEDURE [dbo].[uGuarda_ProcesoActualizaTablas]");
                Query.AppendLine("	( ");
                Query.AppendLine("@NoProceso				AS INT, ");
                Query.AppendLine("@Usuario					AS VARCHAR(10) ");
                Query.AppendLine("	) ");
                Query.AppendLine("AS ");
                Query.AppendLine("BEGIN ");
                Query.AppendLine(" ");
                Query.AppendLine("    DECLARE @NumeroRegistros		INT ");
                Query.AppendLine(" ");
                Query.AppendLine("	SET NOCOUNT ON ");
                Query.AppendLine(" ");
                Query.AppendLine("      SELECT  @NumeroRegistros = COUNT(1) ");
                Query.AppendLine("      FROM  [HISPATH] ");
                Query.AppendLine(" ");
                Query.AppendLine("    SELECT	@NoProceso= ISNULL(MAX(CONTULTAPID), 0) +1  ");
                Query.AppendLine("	       	FROM	[BLST_ConsultaA69]  ");
                Query.AppendLine(" ");
                Query.AppendLine(" ");
                Query.AppendLine("	INSERT INTO [BLST_ConsultaA69] (CONTULTAPID, CONTULTAPFEC, CONTULTAUSR, CONTULTANREG ");
                Query.AppendLine("									 ) ");
                Query.AppendLine(" ");
                Query.AppendLine("			VALUES (@NoProceso, GETDATE(), @Usuario, @NumeroRegistros ");
                Query.AppendLine(" ");
                Query.AppendLine("				) ");
                Query.AppendLine(" ");
                Query.AppendLine("	SET NOCOUNT OFF ");
                Query.AppendLine("	   ");
                Query.AppendLine("RETURN (@NoProceso) ");
                Query.AppendLine("END ");
                Query.AppendLine("");
                Query.AppendLine("go");

                Query.AppendLine();
                Query.AppendLine("/* 4.-Tabla de Almacenamiento de RFCs y sus consultas asociadas */");
                // Installs uGuarda_ConsultaRFCA69, an upsert keyed on process id, RFC and DIVIORG.
                // An existing row gets only its origin and color updated and keeps its stored
                // names, while a new key inserts all seven values.
                Query.AppendLine("IF NOT EXISTS (SELECT * FROM SYS.PROCEDURES WHERE NAME = 'uGuarda_ConsultaRFCA69')");
                Query.AppendLine("    EXEC ('CREATE PROCEDURE [dbo].[uGuarda_ConsultaRFCA69] AS BEGIN DECLARE @Var INT END')");
                Query.AppendLine("GO");
                Query.AppendLine();
                Query.AppendLine("ALTER PROCEDURE [dbo].[uGuarda_ConsultaRFCA69]");
                Query.AppendLine("    ( ");
                Query.AppendLine("@NoProceso				AS INT, ");
                Query.AppendLine("@RFC		  				AS VARCHAR(14),");
                Query.AppendLine("@NombreProv				AS VARCHAR(100),");
                Query.AppendLine("@NombreClie 	     		AS VARCHAR(100), ");
                Query.AppendLine("@Colors 	     		    AS VARCHAR(20), ");
                Query.AppendLine("@TipoOrigen				AS INT, ");
                Query.AppendLine("@DivisionOrigen			AS Varchar(30) ");
                Query.AppendLine("    ) ");
                Query.AppendLine("AS ");
                Query.AppendLine("BEGIN ");
                Query.AppendLine("");
                Query.AppendLine("	SET NOCOUNT ON ");
                Query.AppendLine("    IF EXISTS (SELECT CONTULTAPID FROM BLST_ConsultaRFCA69 (NOLOCK) WHERE CONTULTAPID = @NoProceso AND CONTULTARFC = @RFC AND DIVIORG = @DivisionOrigen)  ");
                Query.AppendLine(" ");
                Query.AppendLine("    UPDATE	BLST_ConsultaRFCA69 ");
                Query.AppendLine("    	SET	 CONTULTARETAD = @TipoOrigen, CONTULTACOLOR = @Colors");
                Query.AppendLine("    WHERE	CONTULTAPID = @NoProceso AND CONTULTARFC = @RFC AND DIVIORG = @DivisionOrigen ");
                Query.AppendLine(" ");
                Query.AppendLine("    ELSE ");
                Query.AppendLine("     ");
                Query.AppendLine("    INSERT INTO  BLST_ConsultaRFCA69 (CONTULTAPID, CONTULTARFC, CONTULTANOMPROV, CONTULTANOMCLIE, CONTULTACOLOR, CONTULTARETAD, DIVIORG ");
                Query.AppendLine("									 ) ");
                Query.AppendLine("VALUES (@NoProceso, @RFC, @NombreProv, @NombreClie, @Colors, @TipoOrigen, @DivisionOrigen");
                Query.AppendLine("  ");
                Query.AppendLine("	) ");
                Query.AppendLine(" ");
                Query.AppendLine("	SET NOCOUNT OFF ");
                Query.AppendLine(" ");
                Query.AppendLine("END");
                Query.AppendLine("go");
                Query.AppendLine();



                Query.AppendLine();
                Query.AppendLine(" /* 1.-Procedimiento de Consulta de RFCs presentes en contrarecibos y/o facturas XML*/ ");
                Query.AppendLine("");
                // Installs uFillGridListaNegraA69. Its body EXECs text spliced from the
                // comma-joined fragments TablaProvs, TablaProvsXML and TablaClientesXML computed
                // above, then drops TblLocalNegraXDiv.
                Query.AppendLine("IF NOT EXISTS (SELECT * FROM SYS.PROCEDURES WHERE NAME = 'uFillGridListaNegraA69')");
                Query.AppendLine("    EXEC ('CREATE PROCEDURE [dbo].[uFillGridListaNegraA69] AS BEGIN DECLARE @Var INT END')");
                Query.AppendLine();
                Query.AppendLine("go");
                Query.AppendLine();
                Query.AppendLine("ALTER PROCEDURE [dbo].[uFillGridListaNegraA69]");
                Query.AppendLine("(");
                Query.AppendLine("@Usuario     VARCHAR(10)");
                Query.AppendLine(",     @Origen     INT");
                Query.AppendLine(")");
                Query.AppendLine("AS ");
                Query.AppendLine("BEGIN ");
                Query.AppendLine("	DECLARE @IdConsulta AS INT, ");
                Query.AppendLine("	@DivisionOrigen Varchar(30) ");
                Query.AppendLine("	SET NOCOUNT ON ");
                Query.AppendLine(" ");

                Query.AppendLine("		EXEC('");
                Query.AppendLine("+  " + TablaProvs + "  +");
                Query.AppendLine("+  " + TablaProvs + "  +");
                Query.AppendLine("+  " + TablaProvsXML + "  +");
                Query.AppendLine("+  " + TablaClientesXML + "  + ');");


                Query.AppendLine("		SET NOCOUNT OFF");
                Query.AppendLine("		DROP TABLE  TblLocalNegraXDiv");
                Query.AppendLine("	END");
                Query.AppendLine("");
                Query.AppendLine("go");
                Query.AppendLine("");
                Query.AppendLine("go");
                Query.AppendLine();
                Query.AppendLine("/* Change */");

                Query.AppendLine();
                Query.AppendLine("/* 1.- Procedimiento de Consulta de RFCs presentes en contrarecibos y/o facturas XML*/");
                Query.AppendLine("");
                // For uFillGridByProv only the stub is created when missing, and no ALTER gives it
                // a body in this script.
                Query.AppendLine("IF NOT EXISTS (SELECT * FROM SYS.PROCEDURES WHERE NAME = 'uFillGridByProv')");
                Query.AppendLine("    EXEC ('CREATE PROCEDURE [dbo].[uFillGridByProv] AS BEGIN DECLARE @Var INT END')");
                Query.AppendLine("go");
                Query.AppendLine();

                Query.AppendLine();
                Query.AppendLine(); Query.AppendLine(); Query.AppendLine();
                Query.AppendLine(@"/* SP A69 MASIVO */");


                // Installs uFillGridListaNegraA69_Prov, whose EXEC text is spliced from
                // TablaClientes and TablaBase, including any bracket tokens TablaBase holds.
                Query.AppendLine("IF NOT EXISTS (SELECT * FROM SYS.PROCEDURES WHERE NAME = 'uFillGridListaNegraA69_Prov')");
                Query.AppendLine("    EXEC ('CREATE PROCEDURE [dbo].[uFillGridListaNegraA69_Prov] AS BEGIN DECLARE @Var INT END')");

                Query.AppendLine();
                Query.AppendLine("go");
                Query.AppendLine();
                Query.AppendLine("ALTER PROCEDURE[dbo].[uFillGridListaNegraA69_Prov]");
                Query.AppendLine("    (");
                Query.AppendLine("            @Usuario     VARCHAR(10),");
                Query.AppendLine("            @Origen     INT");
                Query.AppendLine("    )");
                Query.AppendLine("as");
                Query.AppendLine("BEGIN");
                Query.AppendLine();
                Query.AppendLine("DECLARE @IdConsulta AS INT ,");
                Query.AppendLine("@DivisionOrigen Varchar(30)");
                Query.AppendLine("--");
                Query.AppendLine("SET NOCOUNT ON");
                Query.AppendLine();

                Query.AppendLine("	EXEC('");
                Query.AppendLine("+  " + TablaClientes + "  + ");
                Query.AppendLine("+  " + TablaBase + "  +");

                Query.AppendLine("') ");
                Query.AppendLine("SET NOCOUNT OFF ");
                Query.AppendLine("DROP TABLE  TblLocalNegraXDiv ");
                Query.AppendLine("END;");
                Query.AppendLine();
                Query.AppendLine("go");
                Query.AppendLine();
                Query.AppendLine(@"/*--------------*/");
                Query.AppendLine(); Query.AppendLine(); Query.AppendLine();
                Query.AppendLine(@"/* SP A69 INDIVIDUAL */");


                Query.AppendLine();
                Query.AppendLine();
                // Installs the procedure InsertBookA69 calls. The _CHECK template does not contain
                // it.
                Query.AppendLine("IF NOT EXISTS (SELECT * FROM SYS.PROCEDURES WHERE NAME = 'uFillGridListaNegraIndividual_A69_Prov')");
                Query.AppendLine("    EXEC ('CREATE PROCEDURE [dbo].[uFillGridListaNegraIndividual_A69_Prov] AS BEGIN DECLARE @Var INT END')");

                Query.AppendLine();
                Query.AppendLine("go");
                Query.AppendLine();
                Query.AppendLine("ALTER PROCEDURE[dbo].[uFillGridListaNegraIndividual_A69_Prov]");
                Query.AppendLine("(");
                Query.AppendLine("    @Usuario     VARCHAR(10),");
                Query.AppendLine("    @Origen     INT");
                Query.AppendLine(")");
                Query.AppendLine("AS");
                Query.AppendLine("BEGIN");
                Query.AppendLine("    DECLARE @IdConsulta AS INT,");
                Query.AppendLine("@DivisionOrigen Varchar(30)");
                Query.AppendLine("    SET NOCOUNT ON");
                Query.AppendLine();
                Query.AppendLine();
                Query.AppendLine("    EXEC('");
                Query.AppendLine("+  " + TablaConcat + "  +");
                Query.AppendLine("+  " + TablaConcat + "  +");
                // Stripping the SELECT prefix leaves the bare names. For example, the list "SELECT
                // DISTINCT TRIM(MXMRFCEMI) AS RFC FROM N1,SELECT DISTINCT TRIM(MXMRFCEMI) AS RFC
                // FROM N2" becomes "N1,N2_".
                Query.AppendLine("+  " + TablaConcat.Replace("SELECT DISTINCT TRIM(MXMRFCEMI) AS RFC FROM ", string.Empty) + "_");
                // The same list with the prefix replaced by two quotes and all square brackets
                // removed. The example above becomes "''N1,''N2".
                Query.AppendLine("+  " + TablaConcat.Replace("SELECT DISTINCT TRIM(MXMRFCEMI) AS RFC FROM ", "''").Replace("[", string.Empty).Replace("]", string.Empty));
                Query.AppendLine("+  " + TablaConcatXML);
                Query.AppendLine("');");
                Query.AppendLine();
                Query.AppendLine("    SET NOCOUNT OFF;");
                Query.AppendLine();
                Query.AppendLine("    DROP TABLE  TblLocalNegraXDiv");
                Query.AppendLine("END;");
                Query.AppendLine();
                Query.AppendLine("go");

                // The returned text still holds the placeholders, so it is meant to pass through
                // VerifyDefaultProceduresA69 before it is executed.
                return Query.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        #endregion

        #region Metodo para insertar los datos obtenidos de la lista negra A69


        /// <summary>
        /// Método que inserta los datos de A69 en base de datos para ser accesados por SP
        /// </summary>
        /// <param name="Origen">Indicar si la consulta es de clientes o proveedores</param>
        /// <param name="Usuario">Usuario autenticado</param>
        /// <param name="Connection">Conexión a la BD</param>
        public DataTable InsertBookA69(CLS_Enums_Info.OriginType Origen, String Usuario, SqlConnection Connection)
        {
            try
            {
                Hashtable parametros = new Hashtable
                {
                    { "@Usuario", Usuario },
                    { "@Origen", Convert.ToInt32(Origen) },
                };
                // The procedure must already exist on Connection's database. The full
                // ProcedureInsertBookA69 script is what installs it.
                DataTable Result = SqlHelper.GetTableFromStoredProcedure("uFillGridListaNegraIndividual_A69_Prov", parametros, Connection, 999);
                return Result;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("Error al obtener la lista negra individual A69: {0}", ex.Message));
            }
        }
        #region LISTA NEGRA A69 PARA GENERNALES
        /// <summary>
        /// Método que retorna la Lista Negra de los RFCs que estan registrados en la Lista Negra.
        /// </summary>
        public DataTable GetRFCSListaNegra(string ConexionSucursales, string Empresa, string Division, CLS_Enums_Info.OriginType OriginType, string DivisionOrigen)
        {
            DataTable dt = new DataTable();
            StringBuilder Query = new StringBuilder();
            try
            {
                CLS_MAESTRA MAESTRA = new CLS_MAESTRA();
                MAESTRA.ConnectionString = ConexionSucursales;

                _Tabla = MAESTRA.GetHeaderTableName("BLST_A69_Consulta");
                string TablaOrigen = string.Empty;

                // TablaOrigen is only a label written into the summary row. The default case
                // stores "IND", while the FROM clause below still reads CONPROVEEDOR for that
                // case.
                switch (OriginType)
                {
                    case CLS_Enums_Info.OriginType.Proveedores:
                        TablaOrigen = "CONPROVEEDOR";
                        break;
                    case CLS_Enums_Info.OriginType.Clientes:
                        TablaOrigen = "CONCLIENT";
                        break;
                    default:
                        TablaOrigen = "IND";
                        break;
                }

                if (!String.IsNullOrEmpty(_Tabla))
                {
                    Query.AppendLine("SET NOCOUNT ON");
                    Query.AppendLine("-- PRIMERO SE ALMACENAN LOS REGISTROS COINCIDENTES CON LISTA NEGRA ");
                    Query.AppendLine();
                    Query.AppendLine("DECLARE @MyConsulta AS INT");
                    Query.AppendLine();

                    // The next consult id is MAX+1. For example, a highest CONTULTAPID of 41 gives
                    // 42, and an empty table gives ISNULL(NULL,0)+1 = 1.
                    Query.AppendLine("SELECT @MyConsulta = ISNULL(MAX(CONTULTAPID),0)+1 FROM " + _Tabla);
                    Query.AppendLine();

                    // The INSERT has no column list, so the nine values, from id and date to
                    // COUNT(1), must match the consult table's column order exactly.
                    Query.AppendLine("INSERT INTO " + _Tabla);
                    // Division, DivisionOrigen and Empresa go through EscaparTexto, so an embedded
                    // quote stays inside its literal. For example, O'X is written as 'O''X'.
                    Query.AppendLine("SELECT @MyConsulta, GETDATE(),'SYSTEM','" + EscaparTexto(Division) + "','" + EscaparTexto(DivisionOrigen) + "','" + EscaparTexto(Empresa) + "',");
                    Query.AppendLine("'" + _Tabla + "','" + TablaOrigen + "',COUNT(1) ");
                    switch (OriginType)
                    {
                        case CLS_Enums_Info.OriginType.Proveedores:
                            Query.AppendLine("FROM CONPROVEEDOR (NOLOCK) PROV ");
                            break;
                        case CLS_Enums_Info.OriginType.Clientes:
                            Query.AppendLine("FROM CONCLIENT (NOLOCK) PROV ");
                            break;
                        default:
                            Query.AppendLine("FROM CONPROVEEDOR (NOLOCK) PROV ");
                            break;
                    }
                    // Comparing both sides in Modern_Spanish_CI_AI makes the match ignore case and
                    // accents.
                    Query.AppendLine("INNER JOIN BLST_ListaNegraIndividual (NOLOCK) IND ON (IND.ESISRFC COLLATE Modern_Spanish_CI_AI = PROV.RFC COLLATE Modern_Spanish_CI_AI) ");
                    Query.AppendLine("WHERE IND.ESISISDELETE = 0  ");
                    Query.AppendLine();

                    Query.AppendLine("-- SE CONSULTAN LOS DATOS AGRUPANDO Y SUMANDO EL NUMERO DE COINCIDENCIAS ");
                    Query.AppendLine("SELECT A69.DIVISION, A69.ORIGEN, A69.SUCURSAL, A69.RFC, A69.RAZONSOCIAL, A69.A69, A69.F71, A69.F205, A69.F206, A69.A70, A69.A1305  ");
                    Query.AppendLine("FROM " + _Tabla + " A69 (NOLOCK)  ");
                    Query.AppendLine("INNER JOIN BLST_ListaNegraIndividual (NOLOCK) IND ON IND.ESISRFC=A69.RFC ");
                    Query.AppendLine("WHERE IND.ESISISDELETE = 0  ");
                    // Both the stored FECHACONSULTA and GETDATE() are passed through uFormatDate
                    // with code 112, and a row is kept only when the two results are equal.
                    Query.AppendLine("AND dbo.uFormatDate(A69.FECHACONSULTA, 112) = dbo.uFormatDate(GETDATE(), 112) ");

                    dt = SqlHelper.ExecuteDatatable(Query.ToString(), ConexionSucursales);
                }
                else
                {
                    Query.AppendLine("SET NOCOUNT ON");
                    Query.AppendLine("SELECT A69.DIVISION, A69.ORIGEN, A69.SUCURSAL, A69.RFC, A69.RAZONSOCIAL, A69.A69, A69.F71, A69.F205, A69.F206, A69.A70, A69.A1305   ");
                    Query.AppendLine("FROM BLST_A69_Consulta A69 (NOLOCK) INNER JOIN BLST_ListaNegraIndividual (NOLOCK) IND ON IND.ESISRFC=A69.RFC WHERE IND.ESISISDELETE = 0   ");

                    dt = SqlHelper.ExecuteDatatable(Query.ToString(), ConexionSucursales);
                }
                return dt;
            }
            catch (Exception ex)
            {

                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Duplica las comillas simples de un valor que se inserta como texto en la consulta
        /// </summary>
        private static string EscaparTexto(string Valor)
        {
            // A null value becomes an empty string, and every single quote is doubled. For
            // example, a'b becomes a''b and an empty value stays empty.
            return (Valor ?? string.Empty).Replace("'", "''");
        }

        /// <summary>
        /// Método que retorna la consulta que concentra por división la Lista Negra A69.
        /// </summary>
        public string GetConcentradoXDivisionA69()
        {
            try
            {
                StringBuilder Query = new StringBuilder();

                CLS_MAESTRA MAESTRA = new CLS_MAESTRA();
                MAESTRA.ConnectionString = ConnectionString;

                _Tabla = MAESTRA.GetHeaderTableName("BLST_A69_Consulta");

                Query.AppendLine(" DECLARE @BandError AS INT = 0 ");
                Query.AppendLine(" DECLARE @MsgError AS VARCHAR(MAX) = '' ");
                Query.AppendLine(" DECLARE @DATE DATETIME ");
                Query.AppendLine("  ");
                Query.AppendLine("SET NOCOUNT ON ");
                Query.AppendLine(" ");
                Query.AppendLine(" --BORRRAR REGISTROS ANTERIORES. ");
                // DATEDIFF in days greater than 0 removes only rows dated before today, so running
                // the batch twice on one day keeps the first run's rows.
                Query.AppendLine("DELETE " + _Tabla + " WHERE DATEDIFF(DD,dbo.uFormatDate(FECHACONSULTA, 112), dbo.uFormatDate(GETDATE(),112)) > 0 ");
                Query.AppendLine();

                Query.AppendLine("DECLARE @NOMBREDIVISION AS VARCHAR (50) ");
                Query.AppendLine("DECLARE @NOMBRESUCURSAL AS VARCHAR (100) ");
                Query.AppendLine("DECLARE @DIVISION AS VARCHAR (50)");
                Query.AppendLine(" ");
                Query.AppendLine("DECLARE @SQL AS NVARCHAR(4000)");
                Query.AppendLine(" ");
                // Each EMPRESAS row supplies DIVISION, DIVNOM and NOMBRESUCURSAL, and the loop
                // runs until @@FETCH_STATUS stops being 0.
                Query.AppendLine("DECLARE CURSMAS CURSOR FOR ");
                Query.AppendLine("SELECT DIVISION,DIVNOM,NOMBRESUCURSAL  FROM EMPRESAS");
                Query.AppendLine(" ");
                Query.AppendLine("OPEN CURSMAS ");
                Query.AppendLine("FETCH NEXT FROM CURSMAS ");
                Query.AppendLine("INTO @DIVISION ,@NOMBREDIVISION ,@NOMBRESUCURSAL");
                Query.AppendLine("WHILE @@FETCH_STATUS = 0 ");
                Query.AppendLine("BEGIN ");

                // Each division runs in its own TRY. A failure only sets @BandError and @MsgError,
                // and the loop moves on. Both are reset at the start of every pass, so after the
                // loop they describe only the last division.
                Query.AppendLine(" BEGIN TRY ");
                Query.AppendLine(" SET @BandError = 0 ");
                Query.AppendLine(" SET @MsgError  = '' ");
                // @DATE is the latest FECHACONSULTA in the literal BLST_A69_Consulta table, so the
                // inserted rows carry that date rather than the current time.
                Query.AppendLine(" SELECT @DATE=MAX(FECHACONSULTA) FROM BLST_A69_Consulta");
                Query.AppendLine(" SET @SQL = ");
                // Values map by position. FECHACONSULTA gets @DATE, DIVISION gets @DIVNOM, ORIGEN
                // gets @NOMSUC, SUCURSAL gets @DIVISION, and F71, F205 and F206 take the summed
                // A71, A205 and A206.
                Query.AppendLine("'INSERT INTO " + _Tabla + "(FECHACONSULTA,DIVISION,ORIGEN,SUCURSAL,RFC,RAZONSOCIAL,A69,F71,F205,F206,A70,A1305)' + ");
                Query.AppendLine("'SELECT  DISTINCT @DATE,@DIVNOM,@NOMSUC,@DIVISION, ");
                // Each UNION ALL branch contributes a 1 in one column, and the outer GROUP BY adds
                // them. For example, an RFC present as a supplier and as a client with one credit
                // note gets A69 = 2, A70 = 1 and A205 = 1. That holds only where the name text
                // agrees, because rows are grouped by RFC and RAZONSOCIAL together.
                Query.AppendLine("RFC,RAZONSOCIAL,SUM(A69)A69,SUM(A71)A71,SUM(A205)A205,SUM(A206)A206,SUM(A70)A70,SUM(A1305)A1305 FROM ('+ ");
                Query.AppendLine("'SELECT DISTINCT PROV.RFC,PROV.NOMBRE RAZONSOCIAL,1 AS A69,0 AS A71,0 AS A205,0 AS A206,0 AS A70,0 AS A1305 FROM '+ ");
                Query.AppendLine("'CONPROVEEDOR (NOLOCK) PROV INNER JOIN BLST_ListaNegraIndividual IND ON IND.ESISRFC=PROV.RFC '+ ");
                Query.AppendLine("'WHERE IND.ESISISDELETE=0 ' + ");
                Query.AppendLine("'UNION ALL SELECT DISTINCT CLI.RFC,CLI.RAZONSOCIAL,1 AS A69,0 AS A71,0 AS A205,0 AS A206,0 AS A70,0 AS A1305 FROM '+ ");
                Query.AppendLine("'CONCLIENT (NOLOCK) CLI INNER JOIN BLST_ListaNegraIndividual IND ON IND.ESISRFC=CLI.RFC '+ ");
                Query.AppendLine("'WHERE IND.ESISISDELETE=0 ' + ");
                Query.AppendLine("'UNION ALL SELECT DISTINCT COND.ESISRFC,COND.ESISNOM,0 AS A69,1 AS A71,0 AS A205,0 AS A206,0 AS A70,0 AS A1305 '+ ");
                Query.AppendLine("'FROM INPENTRADAS ENT '+ ");
                Query.AppendLine("'INNER JOIN BLST_ListaNegraIndividual COND ON (COND.ESISRFC = ENT.PROVRFC COLLATE SQL_Latin1_General_CP1_CI_AS) '+ ");
                Query.AppendLine("'WHERE COND.ESISISDELETE=0 ' + ");
                Query.AppendLine("'UNION ALL SELECT DISTINCT COND.ESISRFC,COND.ESISNOM,0 AS A69,0 AS A71,1 AS A205,0 AS A206,0 AS A70,0 AS A1305 '+ ");
                Query.AppendLine("'FROM INPNOTASDECREDITO NC '+ ");
                Query.AppendLine("'INNER JOIN BLST_ListaNegraIndividual COND ON COND.ESISRFC=NC.CLIENTERFC COLLATE SQL_Latin1_General_CP1_CI_AS '+ ");
                Query.AppendLine("'WHERE COND.ESISISDELETE=0 ' + ");
                Query.AppendLine("'UNION ALL SELECT DISTINCT COND.ESISRFC,COND.ESISNOM,0 AS A69,0 AS A71,0 AS A205,1 AS A206,0 AS A70,0 AS A1305 '+ ");
                Query.AppendLine("'FROM '+ ");
                Query.AppendLine("'XML_BINARIOS FACRXML '+ ");
                Query.AppendLine("'INNER JOIN BLST_ListaNegraIndividual COND ON (FACRXML.MXMRFCEMI = COND.ESISRFC OR FACRXML.MXMRFCREC = COND.ESISRFC ) '+ ");
                Query.AppendLine("'WHERE COND.ESISISDELETE=0 and (CTRTIPODOC IN (''CP'',''TR'',''ND'',''NV'',''SL'' ) OR (FACRXML.CTRTIPODOC in (''FAC'') and DIVIORG IS NOT NULL))  '+ ");
                Query.AppendLine("'UNION ALL SELECT DISTINCT COND.ESISRFC,COND.ESISNOM,0 AS A69,0 AS A71,0 AS A205,0 AS A206,1 AS A70,0 AS A1305 '+ ");
                Query.AppendLine("'FROM CONCLIENT CLI '+ ");
                Query.AppendLine("'INNER JOIN BLST_ListaNegraIndividual COND ON COND.ESISRFC=CLI.RFC '+ ");
                Query.AppendLine("'WHERE COND.ESISISDELETE=0 ' + ");
                Query.AppendLine("'UNION ALL SELECT DISTINCT COND.ESISRFC,COND.ESISNOM,0 AS A69,0 AS A71,0 AS A205,0 AS A206,0 AS A70,1 AS A1305 '+ ");
                Query.AppendLine("'FROM INPSALIDAS SAL '+ ");
                Query.AppendLine("'INNER JOIN BLST_ListaNegraIndividual COND ON COND.ESISRFC=SAL.RAZONSOCIALNOMBRE COLLATE SQL_Latin1_General_CP1_CI_AS '+ ");
                Query.AppendLine("'WHERE COND.ESISISDELETE=0 '  + ");
                // INPSALIDAS and mgwSalidas are each matched twice, once on RAZONSOCIALNOMBRE and
                // once on RELACIONADA. All four branches feed A1305.
                Query.AppendLine("'UNION ALL SELECT DISTINCT COND.ESISRFC,COND.ESISNOM,0 AS A69,0 AS A71,0 AS A205,0 AS A206,0 AS A70,1 AS A1305 '+ ");
                Query.AppendLine("'FROM mgwSalidas SAL '+ ");
                Query.AppendLine("'INNER JOIN BLST_ListaNegraIndividual COND ON COND.ESISRFC=SAL.RAZONSOCIALNOMBRE COLLATE SQL_Latin1_General_CP1_CI_AS '+ ");
                Query.AppendLine("'WHERE COND.ESISISDELETE=0 '  + ");
                Query.AppendLine("'UNION ALL SELECT DISTINCT COND.ESISRFC,COND.ESISNOM,0 AS A69,0 AS A71,0 AS A205,0 AS A206,0 AS A70,1 AS A1305 '+ ");
                Query.AppendLine("'FROM INPSALIDAS SAL '+ ");
                Query.AppendLine("'INNER JOIN BLST_ListaNegraIndividual COND ON COND.ESISRFC=SAL.RELACIONADA COLLATE SQL_Latin1_General_CP1_CI_AS '+ ");
                Query.AppendLine("'WHERE COND.ESISISDELETE=0 '  + ");
                Query.AppendLine("'UNION ALL SELECT DISTINCT COND.ESISRFC,COND.ESISNOM,0 AS A69,0 AS A71,0 AS A205,0 AS A206,0 AS A70,1 AS A1305 '+ ");
                Query.AppendLine("'FROM mgwSalidas SAL '+ ");
                Query.AppendLine("'INNER JOIN BLST_ListaNegraIndividual COND ON COND.ESISRFC=SAL.RELACIONADA COLLATE SQL_Latin1_General_CP1_CI_AS '+ ");
                Query.AppendLine("'WHERE COND.ESISISDELETE=0 '  + ");
                Query.AppendLine("') AS DATOS GROUP BY RFC,RAZONSOCIAL ORDER BY RAZONSOCIAL'");
                Query.AppendLine(" ");
                // sp_executesql binds @DIVNOM, @NOMSUC, @DIVISION and @DATE inside @SQL to the
                // cursor values and the date, so those values need no quoting in the dynamic text.
                Query.AppendLine(" EXECUTE sp_executesql @SQL, N'@DIVNOM VARCHAR(50),@NOMSUC VARCHAR(100),@DIVISION VARCHAR(50),@DATE DATETIME', ");
                Query.AppendLine("@DIVNOM=@NOMBREDIVISION, @NOMSUC=@NOMBRESUCURSAL, @DIVISION=@DIVISION,@DATE=@DATE ");
                Query.AppendLine(" END TRY ");
                Query.AppendLine("BEGIN CATCH ");
                Query.AppendLine("");
                Query.AppendLine(" SET @BandError = 1");
                Query.AppendLine(" SET @MsgError  = ERROR_MESSAGE()");
                Query.AppendLine(" 			");
                Query.AppendLine(" END CATCH ");
                Query.AppendLine("");

                Query.AppendLine("FETCH NEXT FROM CURSMAS ");
                Query.AppendLine("INTO @DIVISION,@NOMBREDIVISION,@NOMBRESUCURSAL");
                Query.AppendLine("END ");
                Query.AppendLine("CLOSE CURSMAS ");
                Query.AppendLine("DEALLOCATE CURSMAS ");
                Query.AppendLine(" ");
                Query.AppendLine("SET NOCOUNT OFF ");

                return Query.ToString();
            }
            catch (Exception ex)
            {
                // Exceptions raised while building the text come back with the "Error al guardar
                // registros consolidados por división:" prefix.
                throw new Exception("Error al guardar registros consolidados por división: " + ex.Message);
            }
        }

        /// <summary>
        /// Método que obtiene los datos del concentrado de A69 por división
        /// </summary>
        /// <param name="TotalFacturas">Total contabilizado</param>
        /// <param name="Modulo">Origen de las facturas</param>
        /// <param name="OriginType">Tipo de origen</param>
        /// <param name="Division">Divisón</param>
        /// <param name="DivisionOrigen">División Origen</param>
        /// <param name="Empresa">Nombre de la empresa</param>
        /// <param name="Detalles">Detalle</param>
        /// <param name="Connection">Conexión</param>
        /// <returns></returns>
        public DataTable LoadConcentradoXDivisionA69(CLS_Enums_Info.TotalInvoices TotalFacturas, CLS_Enums_Info.InvoicesModule Modulo, CLS_Enums_Info.OriginType OriginType, String Division, String DivisionOrigen, String Empresa, CLS_Enums_Info.ConcentratedReport Detalles, String Connection)
        {
            try
            {
                Funciones Funciones = new Funciones();

                if (Funciones.VerifyIfStoredExists("uFillConcentradoA69PorDiv", Connection))
                {
                    Hashtable parametros = new Hashtable
                    {
                        { "@Total", Convert.ToInt32(TotalFacturas) },
                        { "@Modulo", Convert.ToInt32(Modulo) },
                        { "@Origen", Convert.ToInt32(OriginType) },
                        { "@DIVISION", Division },
                        { "@DIVISIONORIGEN", DivisionOrigen },
                        { "@EMPRESA", Empresa },
                        { "@DETALLES", Convert.ToInt32(Detalles) },
                    };
                    // The procedure receives @DIVISION, @DIVISIONORIGEN and @EMPRESA exactly as
                    // the caller passes them, with null included, since no conversion happens
                    // here.
                    DataTable Result = SqlHelper.GetTableFromStoredProcedure("uFillConcentradoA69PorDiv", parametros, Connection, 999);
                    return Result;
                }
                else
                    return null;
            }
            catch (Exception ex)
            {
                // Errors come back prefixed with the message about the per-division A69 summary,
                // and the original exception type is not kept.
                throw new Exception(String.Format("Error al obtener el conceptrado por División A69: {0}", ex.Message));
            }
        }
        #endregion
        #endregion
    }
}
