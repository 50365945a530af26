/*
 * Generates and runs SQL Server text for the A69B book. It adds publication columns to the book
 * table, and it creates or alters the book's stored procedure from a resource script or from a
 * list read out of a downloaded XML file. It also builds batch scripts that match the list RFCs
 * against the supplier and client tables, and it calls stored procedures through SqlHelper with
 * Hashtable parameter lists. Physical table names are resolved on each call through
 * CLS_MAESTRA.GetHeaderTableName. They are put into the SQL either by direct concatenation or by
 * replacing tokens such as #TABLEBook, which VerifyDefaultProceduresA69B fills in. Every method
 * that resolves the book table overwrites the shared _HeaderName field first, and nearly every
 * failure is rethrown as a plain Exception carrying only the original message. Values placed
 * inside SQL literals go through EscapeSql, RFC-derived column names through QuoteIdentifier, and
 * comma-built lists through TrimLast.
 */
using System;
using System.Data;
using System.Collections;
using LORVAVEX.EVRERA.DataAccess;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using System.Collections.Generic;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.GeneralConfig;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using System.Text;
using System.Xml;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Funciones;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer
{
    /// <summary>
    /// CLS_Articulo69BDAL
    /// </summary>
    public class CLS_Articulo69BDAL
    {
        #region Constants

        /// <summary>
        /// Book's name
        /// </summary>
        public const string BookName = "RFCArticulo69B";

        /// <summary>
        /// XML's Name
        /// </summary>
        public const string XMLName = "BlackList_A69B_Local.xml";

        #endregion

        #region Variables

        /// <summary>
        /// Backing value of ConnectionString. It stays null when the global system connection
        /// string is empty at construction, and each CLS_MAESTRA created by this class copies it
        /// before resolving table names.
        /// </summary>
        private string _ConnectionString;
        /// <summary>
        /// Holds the book table name from the most recent resolution. Each method that needs it
        /// resolves it again first, and GetRFCSListaNegra resolves it against the connection string
        /// it receives. After that call the field holds the name found through that other
        /// connection, not through ConnectionString.
        /// </summary>
        private string _HeaderName = string.Empty;

        #endregion

        #region Constructor
        /// <summary>
        /// Contructor
        /// </summary>
        public CLS_Articulo69BDAL()
        {
            // The global value is copied only when it is non-empty; otherwise ConnectionString
            // stays null and has to be assigned before any method that resolves table names or
            // runs SQL.
            if (!string.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
            {
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            }
        }
        #endregion

        #region Propertys

        /// <summary>
        /// Connection
        /// </summary>
        public string ConnectionString
        {
            get { return this._ConnectionString; }
            set { this._ConnectionString = value; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Adds the publication columns to the table of the book A69B.
        /// </summary>
        /// <returns>Affected records</returns>
        public int AlaterBook69B()
        {
            // The helper gets this instance's connection string, because GetHeaderTableName looks
            // up the physical table behind a book key through it.
            CLS_MAESTRA clsArticuloCO = new CLS_MAESTRA();
            clsArticuloCO.ConnectionString = this.ConnectionString;

            StringBuilder sText = new StringBuilder();
            // Stays 0 when the book has no table, so 0 can mean either that no table was found or
            // that the batch reported no rows.
            int Valor = 0;

            DataTable DT = new DataTable();
            try
            {
                // An empty name means the book has no table, and the method then returns 0 without
                // sending anything to the server.
                this._HeaderName = clsArticuloCO.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(this._HeaderName))
                {
                    // COL_LENGTH returns NULL only when the column is missing, so the whole block
                    // runs only when PublicacionCFDIsDefinitivosDOF is absent. Once that one
                    // column exists, a rerun adds nothing, whatever the state of the other nine
                    // columns.
                    sText.AppendLine(@"IF COL_LENGTH('" + this._HeaderName + @"', 'PublicacionCFDIsDefinitivosDOF') IS NULL");
                    sText.AppendLine(@"BEGIN");
                    // The resolved name is concatenated as is, both into the COL_LENGTH literal
                    // and after ALTER TABLE, so it must already be a valid table reference for the
                    // target database.
                    sText.AppendLine(@"  ALTER TABLE " + this._HeaderName + @" ADD [PublicacionCFDIsDefinitivosDOF] varchar(2) NULL;");
                    sText.AppendLine(@"  ALTER TABLE " + this._HeaderName + @" ADD [RFCsDeduccionesDefinitivasIvaAcreditableDOF] varchar(2) NULL;");
                    sText.AppendLine(@"  ALTER TABLE " + this._HeaderName + @" ADD [Periodo] date NULL;");
                    sText.AppendLine(@"  ALTER TABLE " + this._HeaderName + @" ADD [BajaIndividual] date NULL;");
                    sText.AppendLine(@"  ALTER TABLE " + this._HeaderName + @" ADD [DeduccionIndividual] date NULL;");
                    sText.AppendLine(@"  ALTER TABLE " + this._HeaderName + @" ADD [BajaGeneral] date NULL;");
                    sText.AppendLine(@"  ALTER TABLE " + this._HeaderName + @" ADD [DeduccionGeneral] date NULL;");
                    sText.AppendLine(@"  ALTER TABLE " + this._HeaderName + @" ADD [PresuntosDOF] date NULL;");
                    sText.AppendLine(@"  ALTER TABLE " + this._HeaderName + @" ADD [DeduccionesDOF] date NULL;");
                    sText.AppendLine(@"  ALTER TABLE " + this._HeaderName + @" ADD [PublicacionSentenciasFavorablesDOF] date NULL;");
                    sText.AppendLine(@"END");

                    // All ten ALTER statements go in one batch, and the result is whatever count
                    // SqlHelper.ExecuteNonQuery reports for that batch.
                    Valor = SqlHelper.ExecuteNonQuery(sText.ToString(), this.ConnectionString);
                }
                else
                {
                    Valor = 0;
                }
            }
            catch (Exception EX)
            {
                // Callers receive a plain Exception with only the original message; the original
                // type and stack trace do not travel with it.
                throw new Exception(EX.Message);
            }

            return Valor;
        }

        /// <summary>
        /// Creates or alters the procedure of the book A69B.
        /// </summary>
        public void VerifyDefaultProceduresA69B(bool FromCHK)
        {
            // Funciones supplies VerifyIfStoredExists, which decides later whether the script is
            // sent as CREATE or ALTER.
            CLS_MAESTRA clsArticuloCO = new CLS_MAESTRA();
            Funciones FUN = new Funciones();
            clsArticuloCO.ConnectionString = this.ConnectionString;
            string strsp1A69B;
            string _HeaderArticuloCO;
            string _HeaderArticuloCOCBVDAT;
            string _HeaderDireccionCO;

            // Four names are resolved: the book table and the tables whose names fill the
            // supplier, client and address tokens (#TABLEPROVEEDORS, #TABLECLIENTS and
            // #TABLEADRESS).
            this._HeaderName = clsArticuloCO.GetHeaderTableName(BookName);
            _HeaderArticuloCO = clsArticuloCO.GetHeaderTableName(ArticuloCO.TableName);
            _HeaderArticuloCOCBVDAT = clsArticuloCO.GetHeaderTableName(ArticuloCOCBVDAT.TableName);
            _HeaderDireccionCO = clsArticuloCO.GetHeaderTableName(DireccionCO.TableName);

            strsp1A69B = string.Empty;

            // True takes the stored script from the project resource A69B_SP; false builds the
            // script from the downloaded XML list. Both sources have to use the same tokens and
            // start with CREATE PROCEDURE for the steps below to work.
            if (FromCHK)
            {
                strsp1A69B = MyProject.Resources.A69B_SP;
            }
            else
            {
                strsp1A69B = ProcedureInsertBookA69B();
            }

            // Each Replace swaps every exact, case-sensitive occurrence. None of the four table
            // tokens is a prefix of another, so the order of these calls does not change the
            // result. A null resolved name makes Replace remove the token entirely.
            strsp1A69B = strsp1A69B.Replace("#TABLEBook", this._HeaderName);
            strsp1A69B = strsp1A69B.Replace("#TABLEPROVEEDORS", _HeaderArticuloCO);
            strsp1A69B = strsp1A69B.Replace("#TABLECLIENTS", _HeaderArticuloCOCBVDAT);
            strsp1A69B = strsp1A69B.Replace("#TABLEADRESS", _HeaderDireccionCO);
            // The schema token becomes a fixed schema name, so the generated procedure is created
            // under that schema with the name RFCArticulo69B.
            strsp1A69B = strsp1A69B.Replace("#ESQUEMALIBRO", "minetralibro");

            // When a procedure named BookName already exists, the text is switched from CREATE
            // PROCEDURE to ALTER PROCEDURE. This lets the method run repeatedly. Only the exact
            // upper-case phrase is swapped, and every occurrence of it is swapped.
            if (FUN.VerifyIfStoredExists(BookName, this.ConnectionString))
            {
                strsp1A69B = strsp1A69B.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }

            // The whole text is sent as one batch. SQL Server requires CREATE or ALTER PROCEDURE
            // to be the first statement of its batch, so the source text must begin with it.
            SqlHelper.ExecuteNonQuery(strsp1A69B, this.ConnectionString);
        }

        /// <summary>
        /// Create the procedure from existing tables in order get information
        /// from book A69.
        /// </summary>
        public string ProcedureInsertBookA69B()
        {
            // Eight accumulators, each built row by row as a comma-separated list and trimmed of
            // its final comma after the loop.
            string strDOFHREF = string.Empty;
            string strRazonFacturas = string.Empty;
            string sParam = string.Empty;
            string sRFCs = string.Empty;
            string strCodigoEstatus = string.Empty;
            string sParamEstatus = string.Empty;
            string strRFC69 = string.Empty;
            string sParamEstatusDefinitivo = string.Empty;

            // The default instance is replaced by the configuration from GetGeneralConfigInfo,
            // which supplies DirDescargaXML, the folder that holds the downloaded XML file.
            CLS_ConfiguracionLNInfo _CLS_ConfiguracionLNInfo = new CLS_ConfiguracionLNInfo();

            try
            {
                CLS_ConfiguracionLNBAL _CLS_ConfiguracionLNBAL = new CLS_ConfiguracionLNBAL();
                _CLS_ConfiguracionLNInfo = _CLS_ConfiguracionLNBAL.GetGeneralConfigInfo();

                DataSet dsSource = new DataSet();
                // DTD processing is ignored and no resolver is set, so DTD declarations and
                // external entities in the downloaded file are not fetched while it is parsed.
                XmlReaderSettings xmlSettings = new XmlReaderSettings();
                xmlSettings.DtdProcessing = DtdProcessing.Ignore;
                xmlSettings.XmlResolver = null;
                // A missing file or folder makes XmlReader.Create throw, and the error is
                // rewrapped by the catch at the end of the method.
                using (XmlReader xmlReader = XmlReader.Create(_CLS_ConfiguracionLNInfo.DirDescargaXML + "\\" + XMLName, xmlSettings))
                {
                    // ReadXml infers tables from the element structure of the file. The loop below
                    // needs a table named Lista80960 with the columns SituacionContribuyente,
                    // RazonSocialFactureros, RFC, TipoPublicacion and NumeroFechaPublicacionSAT. A
                    // missing table gives a null reference, and a missing column throws on first
                    // access.
                    dsSource.ReadXml(xmlReader);
                }

                strRazonFacturas = string.Empty;
                strCodigoEstatus = string.Empty;
                sParamEstatus = string.Empty;
                strDOFHREF = string.Empty;
                sParam = string.Empty;
                sRFCs = string.Empty;
                strRFC69 = string.Empty;
                sParamEstatusDefinitivo = string.Empty;

                // Each row first picks a WHERE-style fragment in strRazonFacturas from the
                // upper-cased SituacionContribuyente, compared against four exact labels. The row
                // then feeds up to three groups of lists. A label matching none of the four leaves
                // the fragment empty, because the fragment is cleared at the end of every row.
                foreach (DataRow dr in dsSource.Tables["Lista80960"].Rows)
                {
                    // DEFINITIVOS and DEFINITIVO are separate exact matches, so at most one of the
                    // four label checks applies to a row.
                    if (dr["SituacionContribuyente"].ToString().ToUpper() == "DEFINITIVOS")
                    {
                        // The company name is escaped before it goes between quotes: O'Neil
                        // becomes O''Neil, which keeps the generated fragment one string literal.
                        strRazonFacturas = "Presunto.facturote.razonSocial = '" + EscapeSql(dr["RazonSocialFactureros"].ToString()) + "' or ";
                    }

                    if (dr["SituacionContribuyente"].ToString().ToUpper() == "DEFINITIVO")
                    {
                        strRazonFacturas = "Presunto.facturote.razonSocial like '' or ";
                    }

                    if (dr["SituacionContribuyente"].ToString().ToUpper() == "INFORMADO PACI")
                    {
                        strRazonFacturas = "INFORMADO PACI";
                    }

                    if (dr["SituacionContribuyente"].ToString().ToUpper() == "HABILITADO")
                    {
                        strRazonFacturas = "Lba-Dof.razonSocial like '' or ";
                    }

                    // Every row adds an entry, even one with an empty RFC, which adds [] followed
                    // by its fragment. Example: RFC ABC with DEFINITIVO appends [ABC] =
                    // Presunto.facturote.razonSocial like '' or , and the comma is the list
                    // separator.
                    strCodigoEstatus = strCodigoEstatus + EscapeSql(QuoteIdentifier(dr["RFC"].ToString())) + " = " + strRazonFacturas + ",";

                    // This comparison is case-sensitive, unlike the situation checks. The four
                    // checks inside produce the same fragment already chosen above, so
                    // strRazonFacturas keeps its value.
                    if (dr["TipoPublicacion"].ToString() == "No aplica")
                    {
                        if (dr["SituacionContribuyente"].ToString().ToUpper() == "DEFINITIVOS")
                        {
                            strRazonFacturas = "Presunto.facturote.razonSocial = '" + EscapeSql(dr["RazonSocialFactureros"].ToString()) + "' or ";
                        }

                        if (dr["SituacionContribuyente"].ToString().ToUpper() == "DEFINITIVO")
                        {
                            strRazonFacturas = "Presunto.facturote.razonSocial like '' or ";
                        }

                        if (dr["SituacionContribuyente"].ToString().ToUpper() == "INFORMADO PACI")
                        {
                            strRazonFacturas = "INFORMADO PACI";
                        }

                        if (dr["SituacionContribuyente"].ToString().ToUpper() == "HABILITADO")
                        {
                            strRazonFacturas = "Lba-Dof.razonSocial like '' or ";
                        }

                        // Keys the same fragment by the bracketed publication value. Example: X1
                        // gives [X1] = fragment, and the next line adds @X1 to sParamEstatus
                        // without brackets.
                        strRFC69 = strRFC69 + EscapeSql(QuoteIdentifier(dr["NumeroFechaPublicacionSAT"].ToString())) + " = " + strRazonFacturas + ",";
                        sParamEstatus = sParamEstatus + "@" + EscapeSql(dr["NumeroFechaPublicacionSAT"].ToString()) + ",";
                    }

                    // There are three ways to extend strDOFHREF. A row with no publication value,
                    // or with TipoPublicacion HABILITADO (case-sensitive), adds NULL or a quoted
                    // link chosen by situation, as long as its RFC is not the D.O.F. concept
                    // label. The label row adds NULL followed by its raw RFC text. Any other row
                    // adds @ and its publication value.
                    if ((string.IsNullOrEmpty(dr["NumeroFechaPublicacionSAT"].ToString()) || dr["TipoPublicacion"].ToString() == "HABILITADO")
                        && dr["RFC"].ToString().ToUpper() != "CONCEPTO DE D.O.F.")
                    {
                        if (dr["SituacionContribuyente"].ToString().ToUpper() == "DEFINITIVOS")
                        {
                            // A DEFINITIVOS row adds NULL followed by a comma, while a DEFINITIVO
                            // row below adds the same entry with an extra space. A row matching
                            // none of the four labels adds nothing in this branch.
                            strDOFHREF += "NULL,";
                        }

                        if (dr["SituacionContribuyente"].ToString().ToUpper() == "DEFINITIVO")
                        {
                            strDOFHREF += "NULL, ";
                        }

                        if (dr["SituacionContribuyente"].ToString().ToUpper() == "INFORMADO PACI")
                        {
                            // The upper-cased RFC is compared with a label that keeps its accented
                            // letter. This picks the first of the two link literals for that one
                            // label and the second for every other INFORMADO PACI row.
                            if (dr["RFC"].ToString().ToUpper() == "PUBLICACIÓN 69-B SAT")
                            {
                                strDOFHREF += "'http://omawww.sat.gob.mx/cifras_sat/Paginas/datos/vinculo.html?page=ListaOperacionesEFOS.html', ";
                            }
                            else
                            {
                                strDOFHREF += "'http://omawww.sat.gob.mx/cifras_sat/Paginas/datos/vinculo.html?page=ListaOperacionesEFOSDefinitivos.html', ";
                            }
                        }

                        if (dr["SituacionContribuyente"].ToString().ToUpper() == "HABILITADO")
                        {
                            strDOFHREF += "'http://omawww.sat.gob.mx/cifras_sat/Paginas/datos/vinculo.html?page=ListaOperacionesEFOSDefinitivos.html', ";
                        }
                    }
                    else if (dr["RFC"].ToString().ToUpper() == "CONCEPTO DE D.O.F.")
                    {
                        // The raw RFC text is not escaped here; the quotes in the whole strDOFHREF
                        // list are doubled once, when it is embedded into the procedure text.
                        strDOFHREF = strDOFHREF + "NULL," + dr["RFC"].ToString() + ",";
                    }
                    else
                    {
                        strDOFHREF = strDOFHREF + "@" + EscapeSql(dr["NumeroFechaPublicacionSAT"].ToString()) + ",";
                    }

                    // Only rows with a non-empty RFC feed the three RFC lists. The fragment is
                    // recomputed the same way as at the top of the loop, so it still matches the
                    // row's situation.
                    if (!string.IsNullOrEmpty(dr["RFC"].ToString()))
                    {
                        if (dr["SituacionContribuyente"].ToString().ToUpper() == "DEFINITIVOS")
                        {
                            strRazonFacturas = "Presunto.facturote.razonSocial = '" + EscapeSql(dr["RazonSocialFactureros"].ToString()) + "' or ";
                        }

                        if (dr["SituacionContribuyente"].ToString().ToUpper() == "DEFINITIVO")
                        {
                            strRazonFacturas = "Presunto.facturote.razonSocial like '' or ";
                        }

                        if (dr["SituacionContribuyente"].ToString().ToUpper() == "INFORMADO PACI")
                        {
                            strRazonFacturas = "INFORMADO PACI";
                        }

                        if (dr["SituacionContribuyente"].ToString().ToUpper() == "HABILITADO")
                        {
                            strRazonFacturas = "Lba-Dof.razonSocial like '' or ";
                        }

                        // Example for RFC ABC: sParamEstatusDefinitivo gains [ABC] = fragment,
                        // sParam gains @[ABC], and sRFCs gains normal.[ABC] = TMP.[ABC], each
                        // followed by a comma.
                        sParamEstatusDefinitivo = sParamEstatusDefinitivo + EscapeSql(QuoteIdentifier(dr["RFC"].ToString())) + " = " + strRazonFacturas + ",";
                        sParam = sParam + "@" + EscapeSql(QuoteIdentifier(dr["RFC"].ToString())) + ",";
                        sRFCs = sRFCs + "normal." + EscapeSql(QuoteIdentifier(dr["RFC"].ToString())) + " = TMP." + EscapeSql(QuoteIdentifier(dr["RFC"].ToString())) + ",";
                    }

                    // Clearing here keeps a row whose situation matches no label from reusing the
                    // previous row's fragment.
                    strRazonFacturas = string.Empty;
                }

                // Drops only the final separator: @[A],@[B], becomes @[A],@[B]. Lists that
                // received nothing stay empty.
                strCodigoEstatus = TrimLast(strCodigoEstatus);
                sParamEstatus = TrimLast(sParamEstatus);
                strRFC69 = TrimLast(strRFC69);
                strDOFHREF = TrimLast(strDOFHREF);
                sParam = TrimLast(sParam);
                sParamEstatusDefinitivo = TrimLast(sParamEstatusDefinitivo);
                sRFCs = TrimLast(sRFCs);
                // Each separator comma becomes OR, so two RFCs give normal.[A] = TMP.[A] OR
                // normal.[B] = TMP.[B]. A comma inside an RFC value would be replaced as well.
                sRFCs = sRFCs.Replace(",", " OR ");

                // The tokens #ESQUEMALIBRO, #TABLECLIENTS, #TABLEPROVEEDORS, #TABLEADRESS and
                // #TABLEBook are left in the text for VerifyDefaultProceduresA69B to replace. The
                // initial content has no line break, so the AppendLine call that follows ends the
                // header line.
                StringBuilder sql = new StringBuilder(@"CREATE PROCEDURE #ESQUEMALIBRO.RFCArticulo69B");
                sql.AppendLine();
                // These two parameter names are what InsertBookA69B's Hashtable keys must resolve
                // to when this generated version is installed.
                sql.AppendLine(@"  @Origen int,");
                sql.AppendLine(@"  @Usuario varchar(30)");
                sql.AppendLine();
                sql.AppendLine(@"AS");
                sql.AppendLine(@"BEGIN");
                sql.AppendLine(@" SET NOCOUNT ON;");
                sql.AppendLine(@" DECLARE @HREF nvarchar(Max);");
                sql.AppendLine(@" DECLARE @FechaDOF nvarchar(Max);");
                sql.AppendLine(@" DECLARE @CodRFC69B int;");
                sql.AppendLine();
                sql.AppendLine(@" DECLARE @QueryString nvarchar(Max);");
                sql.AppendLine(@" DECLARE @CodigoEstatus varchar(30);");
                sql.AppendLine(@" DECLARE @parameterDefinition nvarchar(Max);");
                sql.AppendLine(@" DECLARE @NombreRFCs nvarchar(Max);");
                sql.AppendLine(@" DECLARE @Periodo date;");
                sql.AppendLine(@" DECLARE @Registros int;");
                sql.AppendLine();
                // @Origen 2 selects the client work table and any other value the supplier table.
                // The chosen table name is then concatenated into the dynamic statements below.
                sql.AppendLine(@" SET @CodigoEstatus = case @Origen when 2 then 'TMPclienteEfos' else 'TMPproveedorEfos' end");
                sql.AppendLine();
                sql.AppendLine(@" SET @Periodo = GETDATE();");
                sql.AppendLine(@" IF @Origen = 2");
                sql.AppendLine(@"  SET @NombreRFCs = 'Clientes'");
                sql.AppendLine(@" ELSE SET @NombreRFCs = 'Proveedores';");
                sql.AppendLine();
                // Only the calling user's rows are cleared before refilling, so runs by different
                // users do not remove each other's rows from the shared work tables.
                sql.AppendLine(@" IF @Origen = 2");
                sql.AppendLine(@"  DELETE FROM TMPclienteEfos WHERE Usuario = @Usuario");
                sql.AppendLine(@" ELSE DELETE FROM TMPproveedorEfos WHERE Usuario = @Usuario;");
                sql.AppendLine();
                // Clients are copied directly. Suppliers are copied, given addresses through a
                // dynamic join on RFC, stripped of rows with a null or empty RFC, and then given
                // addresses a second time. @Registros adds the copied supplier rows to the rows
                // touched by the first address update.
                sql.AppendLine(@" IF @Origen = 2");
                sql.AppendLine(@" BEGIN");
                sql.AppendLine(@"  INSERT INTO TMPclienteEfos (RFC, RazonSocial, Usuario)");
                sql.AppendLine(@"  SELECT CLI.RFC, CLI.RazonSocial, @Usuario FROM #TABLECLIENTS CLI;");
                sql.AppendLine(@"END");
                sql.AppendLine(@"ELSE");
                sql.AppendLine(@" BEGIN -- Proveedores");
                sql.AppendLine(@" SET @QueryString = N'';");
                sql.AppendLine(@"  INSERT INTO TMPproveedorEfos (RFC, RazonSocial, Usuario) SELECT PRO.RFC, PRO.RazonSocial, @Usuario FROM #TABLEPROVEEDORS PRO;");
                sql.AppendLine(@" SET @Registros = @@ROWCOUNT;");
                sql.AppendLine();
                sql.AppendLine(@" SET @QueryString = N'';");
                sql.AppendLine(@" SET @QueryString = @QueryString + N'UPDATE TMP SET TMP.Direccion = DIR.Direccion '");
                sql.AppendLine(@" + N'FROM ' + @CodigoEstatus + N' TMP '");
                sql.AppendLine(@" + N'INNER JOIN #TABLEADRESS DIR ON DIR.RFC = TMP.RFC;';");
                sql.AppendLine(@" EXECUTE(@QueryString);");
                sql.AppendLine(@" SET @Registros = @Registros + @@ROWCOUNT;");
                sql.AppendLine(@" SET @QueryString = N'';");
                sql.AppendLine(@" SET @QueryString = @QueryString + N'DELETE TMP FROM ' + @CodigoEstatus + N' TMP WHERE ISNULL(TMP.RFC, '''') = '''';';");
                sql.AppendLine(@" EXEC(@QueryString);");
                sql.AppendLine();
                sql.AppendLine(@" SET @QueryString = N'';");
                sql.AppendLine(@" SET @QueryString = @QueryString + N'UPDATE TMP SET TMP.Direccion = DIR.Direccion '");
                sql.AppendLine(@" + N'FROM ' + @CodigoEstatus + N' TMP '");
                sql.AppendLine(@" + N'INNER JOIN #TABLEADRESS DIR ON DIR.RFC = TMP.RFC;';");
                sql.AppendLine(@" EXECUTE(@QueryString);");
                sql.AppendLine(@"END");
                sql.AppendLine();
                sql.AppendLine(@" /*Estatus*/");
                // strCodigoEstatus is embedded inside an N'...' literal, so its quotes are doubled
                // once more. For example, like '' in the fragment becomes like '''' in the
                // procedure text and like '' again in @QueryString when it runs.
                sql.AppendLine(@" SET @QueryString = N'UPDATE TMPArticulo69BDOFIndicadoresRFC SET " + EscapeSql(strCodigoEstatus) + "';");
                sql.AppendLine(@" SET @HREF = N'" + EscapeSql(strCodigoEstatus) + "';");
                // The user value is wrapped in quotes inside the dynamic WHERE text; the
                // surrounding tripled quotes produce one quote on each side of it in @QueryString.
                sql.AppendLine(@" SET @QueryString = @QueryString + N' WHERE Usuario = ''' + @Usuario + N''';';");
                sql.AppendLine(@" SET @FechaDOF = N'UPDATE TMP SET " + EscapeSql(strRFC69) + "';");
                sql.AppendLine(@" EXECUTE (@QueryString);");
                sql.AppendLine(@" SET @NombreRFCs = N'" + EscapeSql(sParamEstatusDefinitivo) + "';");
                sql.AppendLine();
                sql.AppendLine(@" /*HREF*/");
                // @HREF, which still holds the status assignments, is concatenated after the
                // column assignment and executed against the origin work table.
                sql.AppendLine(@" SET @QueryString = N'UPDATE TMP SET [RFCsPresuntos_Link] = ' + @HREF");
                sql.AppendLine(@" + N' FROM ' + @CodigoEstatus + N' TMP;'");
                sql.AppendLine(@" EXECUTE(@QueryString);");
                sql.AppendLine(@" /*Fecha DOF*/");
                // @FechaDOF was set to the UPDATE text built from strRFC69, and that text is
                // concatenated here as the assigned value.
                sql.AppendLine(@" SET @QueryString = N'UPDATE TMP SET TMP.[RFCsPresuntos_Date] = ' + @FechaDOF + N' FROM ' + @CodigoEstatus + N' TMP;'");
                sql.AppendLine(@" EXECUTE(@QueryString);");
                sql.AppendLine();
                sql.AppendLine(@" /*12 atributos por RFC*/");
                // The parameter definition is set to the bare @ list built from the publication
                // values, and @CodRFC69B is fixed at 12.
                sql.AppendLine(@" SET @parameterDefinition = N'");
                sql.AppendLine(@"  " + sParamEstatus);
                sql.AppendLine(@" ';");
                sql.AppendLine(@" SET @CodRFC69B = 12;");
                sql.AppendLine();
                sql.AppendLine(@" /*DOF*/");
                // @HREF is reassigned to the escaped strDOFHREF list. The closing quote is on the
                // next line, so the literal ends with a line break.
                sql.AppendLine(@" SET @HREF = N'" + EscapeSql(strDOFHREF));
                sql.AppendLine(@" ';");
                // When @FechaDOF is null it becomes today's date in style 112, which is yyyymmdd:
                // for example 20240131 for January 31, 2024.
                sql.AppendLine(@" SET @FechaDOF = ISNULL(@FechaDOF, CONVERT(nvarchar(30), GETDATE(), 112));");
                sql.AppendLine();
                // Drops a #TempRFCs left in the same session so that the CREATE TABLE that follows
                // cannot collide with it.
                sql.AppendLine(@" IF OBJECT_ID(N'tempdb..#TempRFCs') IS NOT NULL");
                sql.AppendLine(@"  BEGIN");
                sql.AppendLine(@"    DROP TABLE #TempRFCs");
                sql.AppendLine(@"  END");
                sql.AppendLine(@" CREATE TABLE #TempRFCs (");
                sql.AppendLine(@"  Id int IDENTITY(1,1),");
                sql.AppendLine(@"  RFC varchar(13) NULL,");
                sql.AppendLine(@"  RazonSocial nvarchar(500) NULL,");
                sql.AppendLine(@"  Estatus varchar(30) NULL,");
                sql.AppendLine(@"  Porcentaje decimal(18,2) NULL,");
                // sParam is appended as a T-SQL line comment. Carriage returns and line feeds are
                // replaced with spaces so the comment cannot spill onto the next generated line.
                sql.AppendLine(@"  Parametros nvarchar(Max) NULL); -- " + sParam.Replace("\r", " ").Replace("\n", " "));
                // Copies this user's indicator rows with Porcentaje 0 and an empty Parametros
                // value, and then copies their Estatus back to the origin work table by RFC.
                sql.AppendLine(@" INSERT INTO #TempRFCs (RFC, RazonSocial, Estatus, Porcentaje, Parametros)");
                sql.AppendLine(@" SELECT TMP.RFC, TMP.RazonSocial, TMP.Estatus, 0,");
                sql.AppendLine(@"  N''");
                sql.AppendLine(@" FROM TMPArticulo69BDOFIndicadoresRFC TMP");
                sql.AppendLine(@" WHERE TMP.Usuario = @Usuario; -- " + sParam.Replace("\r", " ").Replace("\n", " "));
                sql.AppendLine(@" IF @Origen = 2");
                sql.AppendLine(@" BEGIN");
                sql.AppendLine(@"  UPDATE TMP SET TMP.Estatus = RFC.Estatus");
                sql.AppendLine(@"  FROM TMPclienteEfos TMP INNER JOIN #TempRFCs RFC ON RFC.RFC = TMP.RFC;");
                sql.AppendLine(@" END");
                sql.AppendLine(@" ELSE");
                sql.AppendLine(@" BEGIN");
                sql.AppendLine(@"  UPDATE TMP SET TMP.Estatus = RFC.Estatus");
                sql.AppendLine(@"  FROM TMPproveedorEfos TMP INNER JOIN #TempRFCs RFC ON RFC.RFC = TMP.RFC;");
                sql.AppendLine(@"  SET @Registros = @@ROWCOUNT;");
                sql.AppendLine(@"END");
                sql.AppendLine();
                sql.AppendLine(@" /*Parametros*/");
                sql.AppendLine(@" DECLARE @Columnas nvarchar(Max);");
                sql.AppendLine(@" DECLARE @Valores nvarchar(Max);");
                sql.AppendLine(@" DECLARE @Tipos nvarchar(Max);");
                sql.AppendLine();
                sql.AppendLine(@" /*Columnas*/");
                // @Columnas is sParam without @, so @[A],@[B] gives [A],[B]. @Tipos turns @ into
                // @p and each comma into nvarchar(Max), and the next line closes the last type:
                // @p[A] nvarchar(Max), @p[B] followed by nvarchar(Max).
                sql.AppendLine(@" SET @Columnas = N'" + sParam.Replace("@", string.Empty) + "';");
                sql.AppendLine(@" SET @Tipos = N'" + sParam.Replace("@", "@p").Replace(",", " nvarchar(Max), ").Replace(";", " nvarchar(Max), "));
                sql.AppendLine(@" nvarchar(Max)';");
                sql.AppendLine(@" SET @parameterDefinition = @Tipos;");
                sql.AppendLine(@" SET @Valores = @Columnas;");
                sql.AppendLine();
                sql.AppendLine(@" /*Consulta*/");
                // The dynamic query selects the RFC columns from the book table (alias normal) and
                // joins the indicator rows of this user. The join compares RFCs under a case- and
                // accent-insensitive collation, so abc and ABC match.
                sql.AppendLine(@" SET @QueryString = N'SELECT ' + @Columnas");
                sql.AppendLine(@" + N' FROM #TABLEBook normal'");
                sql.AppendLine(@" + N' INNER JOIN TMPArticulo69BDOFIndicadoresRFC TMP ON normal.RFC collate SQL_Latin1_General_CP1_CI_AI = TMP.RFC'");
                sql.AppendLine(@" + N' WHERE TMP.Usuario = @Usuario'");
                sql.AppendLine();
                sql.AppendLine(@" /*RFCs*/");
                // The OR chain from sRFCs compares each bracketed column of the book with the same
                // column of the indicator table, and a row needs only one equal pair to be
                // returned.
                sql.AppendLine(@" SET @QueryString = @QueryString + N' AND (" + sRFCs);
                sql.AppendLine(@")';");
                // sp_executesql passes @Usuario as a declared parameter, so the user name in this
                // query is bound rather than concatenated. @Registros is then set to the number of
                // rows the query returned.
                sql.AppendLine(@" EXEC sp_executesql @QueryString, N'@Usuario varchar(30)', @Usuario = @Usuario;");
                sql.AppendLine(@" SET @Registros = @@ROWCOUNT;");
                sql.AppendLine();
                sql.AppendLine(@" /*Periodo*/");
                // Stamps this user's indicator rows with @Periodo, which was set from GETDATE at
                // the start and converted to a date.
                sql.AppendLine(@" UPDATE TMPArticulo69BDOFIndicadoresRFC SET Periodo = @Periodo");
                sql.AppendLine(@" WHERE Usuario = @Usuario;");
                sql.AppendLine();
                sql.AppendLine(@" /*Resultado*/");
                // This one-row result carries the count, and the user's indicator rows are deleted
                // right after it is returned.
                sql.AppendLine(@" SELECT @Registros Registros;");
                sql.AppendLine();
                sql.AppendLine(@" /*Limpieza*/");
                sql.AppendLine(@" DELETE FROM TMPArticulo69BDOFIndicadoresRFC WHERE Usuario = @Usuario;");
                sql.AppendLine();
                sql.AppendLine(@" IF OBJECT_ID(N'tempdb..#TempRFCs') IS NOT NULL");
                sql.AppendLine(@"  BEGIN");
                sql.AppendLine(@"    DROP TABLE #TempRFCs");
                sql.AppendLine(@"  END");
                sql.AppendLine(@" /*Temporales*/");
                // Clears the variables and drops a #TempParametros if one exists in the session,
                // then restores row-count messages.
                sql.AppendLine(@" SET @QueryString = NULL;");
                sql.AppendLine(@" SET @parameterDefinition = NULL;");
                sql.AppendLine(@" IF OBJECT_ID(N'tempdb..#TempParametros') IS NOT NULL");
                sql.AppendLine(@"  BEGIN");
                sql.AppendLine(@"    DROP TABLE #TempParametros");
                sql.AppendLine(@"  END");
                sql.AppendLine(@" SET NOCOUNT OFF;");
                sql.AppendLine();
                sql.AppendLine(@"END");

                // The text is returned with every token still in place; it runs only after
                // VerifyDefaultProceduresA69B replaces the tokens.
                return sql.ToString();
            }
            catch (Exception ex)
            {
                // Errors from configuration, XML loading or the loop are rewrapped with their
                // message only.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Gets the script that updates the individual list of proveedores and clientes of Lista 69B (HTML)
        /// </summary>
        /// <returns>SQL instruction</returns>
        public string GetListaRFCIndividual69B()
        {
            CLS_MAESTRA clsArticuloCO = new CLS_MAESTRA();
            string _HeaderArticuloCO;
            string _HeaderArticuloCOCBVDAT;
            string _HeaderDireccionCO;
            string _EsquemaLibro;
            string _HeaderParam;

            DataTable DT = new DataTable();

            StringBuilder sText = new StringBuilder();

            try
            {
                // The same four lookups as in VerifyDefaultProceduresA69B are made, plus the table
                // behind param.TableName, which later supplies company names.
                clsArticuloCO.ConnectionString = this.ConnectionString;
                this._HeaderName = clsArticuloCO.GetHeaderTableName(BookName);
                _HeaderArticuloCO = clsArticuloCO.GetHeaderTableName(ArticuloCO.TableName);
                _HeaderArticuloCOCBVDAT = clsArticuloCO.GetHeaderTableName(ArticuloCOCBVDAT.TableName);
                _HeaderDireccionCO = clsArticuloCO.GetHeaderTableName(DireccionCO.TableName);
                // A fixed schema name qualifies the second RFCArticulo69BLN reference in the
                // delete step.
                _EsquemaLibro = "minetralibro";
                _HeaderParam = clsArticuloCO.GetHeaderTableName(param.TableName);

                // When the book has no table, the method returns an empty string instead of a
                // script, so callers must check for empty text before executing it.
                if (!string.IsNullOrEmpty(this._HeaderName))
                {
                    sText.AppendLine(@"SET NOCOUNT ON;");
                    sText.AppendLine(@"DECLARE @Origen int;");
                    sText.AppendLine(@"DECLARE @Usuario varchar(30);");
                    sText.AppendLine(@"DECLARE @RazonSocial nvarchar(500);");
                    sText.AppendLine(@"DECLARE @Registros int;");
                    sText.AppendLine();
                    sText.AppendLine(@" DECLARE @QueryString nvarchar(Max);");
                    sText.AppendLine(@" DECLARE @CodigoEstatus varchar(30);");
                    sText.AppendLine();
                    // Drops and recreates #RFCsLista so that a script run twice in one session
                    // starts from an empty list.
                    sText.AppendLine(@"IF OBJECT_ID(N'tempdb..#RFCsLista') IS NOT NULL");
                    sText.AppendLine(@" DROP TABLE #RFCsLista;");
                    sText.AppendLine(@"CREATE TABLE #RFCsLista (");
                    sText.AppendLine(@" idtmp varchar(20) NULL,");
                    sText.AppendLine(@" RFC varchar(13) NULL,");
                    sText.AppendLine(@" RazonSocial nvarchar(500) NULL,");
                    sText.AppendLine(@" Origen int NULL);");
                    sText.AppendLine();
                    // Seeds the list with every RFCArticulo69BLN row that has an RFC; idtmp and
                    // RFC both get the RFC, and Origen starts at 0.
                    sText.AppendLine(@"INSERT INTO #RFCsLista (idtmp, RFC, RazonSocial, Origen)");
                    sText.AppendLine(@"SELECT LN.RFC, LN.RFC, LN.RazonSocial, 0");
                    sText.AppendLine(@"FROM RFCArticulo69BLN LN");
                    sText.AppendLine(@"WHERE ISNULL(RFC, '') <> '';");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Proveedores*/");
                    // The supplier match sets Origen 1 and the client match runs after it, so an
                    // RFC found in both tables ends with Origen 2.
                    sText.AppendLine(@"UPDATE LST SET");
                    sText.AppendLine(@" LST.Origen = 1");
                    sText.AppendLine(@"FROM #RFCsLista LST INNER JOIN " + _HeaderArticuloCO + @" PRO ON PRO.RFC = LST.RFC");
                    sText.AppendLine();
                    sText.AppendLine(@"UPDATE LST SET");
                    sText.AppendLine(@" LST.Origen = 2");
                    sText.AppendLine(@"FROM #RFCsLista LST INNER JOIN " + _HeaderArticuloCOCBVDAT + @" CLI ON CLI.RFC = LST.RFC");
                    sText.AppendLine();
                    sText.AppendLine(@"UPDATE LST SET");
                    sText.AppendLine(@" LST.idtmp = ''");
                    sText.AppendLine(@"FROM #RFCsLista LST LEFT OUTER JOIN RFCArticulo69BLN LN ON LN.RFC = LST.RFC");
                    sText.AppendLine(@"WHERE ISNULL(LN.RFC, '') = ''");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Individual*/");
                    sText.AppendLine(@"PRINT '';");
                    sText.AppendLine(@"SET @QueryString = N'';");
                    sText.AppendLine(@"SET @CodigoEstatus = 'INDIVIDUAL';");
                    // The right outer join brings in every client row. A client RFC that was
                    // already seeded is inserted again as a separate row with Origen 2.
                    sText.AppendLine(@"INSERT INTO #RFCsLista (RFC, RazonSocial, Origen)");
                    sText.AppendLine(@"SELECT CLI.RFC, CLI.RazonSocial, 2");
                    sText.AppendLine(@"FROM #RFCsLista LST RIGHT OUTER JOIN " + _HeaderArticuloCOCBVDAT + @" CLI ON CLI.RFC = LST.RFC");
                    sText.AppendLine();
                    // Rows of RFCArticulo69BLN with a null or empty RFC are added with Origen 3;
                    // the deletion of empty names further on decides whether they survive.
                    sText.AppendLine(@"INSERT INTO #RFCsLista (RFC, RazonSocial, Origen)");
                    sText.AppendLine(@"SELECT LN.RFC, LN.RazonSocial, 3");
                    sText.AppendLine(@"FROM RFCArticulo69BLN LN");
                    sText.AppendLine(@"WHERE ISNULL(LN.RFC, '') = ''");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Clientes*/");
                    sText.AppendLine(@"OPTION (RECOMPILE);");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Proveedores individuales*/");
                    // The supplier pass mirrors the client pass with Origen 1, so a supplier RFC
                    // already in the list is added again.
                    sText.AppendLine(@"INSERT INTO #RFCsLista (RFC, RazonSocial, Origen)");
                    sText.AppendLine(@"SELECT PRO.RFC, PRO.RazonSocial, 1");
                    sText.AppendLine(@"FROM #RFCsLista LST RIGHT OUTER JOIN " + _HeaderArticuloCO + @" PRO ON PRO.RFC = LST.RFC");
                    sText.AppendLine();
                    sText.AppendLine(@"INSERT INTO #RFCsLista (RFC, RazonSocial, Origen)");
                    sText.AppendLine(@"SELECT LN.RFC, LN.RazonSocial, 3");
                    sText.AppendLine(@"FROM RFCArticulo69BLN LN");
                    sText.AppendLine(@"WHERE ISNULL(LN.RFC, '') = ''");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Depuracion*/");
                    sText.AppendLine(@"OPTION (RECOMPILE);");
                    sText.AppendLine(@"PRINT '';");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Proveedores y clientes encontrados*/");
                    // Company names are overwritten from the table behind param.TableName wherever
                    // the RFC matches, and rows left with a null or empty name are then removed.
                    sText.AppendLine(@"UPDATE LST SET LST.RazonSocial = PAR.RazonSocial FROM #RFCsLista LST INNER JOIN " + _HeaderParam + @" PAR ON PAR.RFC = LST.RFC;");
                    sText.AppendLine();
                    sText.AppendLine(@"DELETE LST");
                    sText.AppendLine(@"FROM #RFCsLista LST");
                    sText.AppendLine(@"WHERE ISNULL(LST.RazonSocial, '') = '';");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Libro*/");
                    // Book rows are marked for inclusion when their idtmp equals a listed RFC.
                    // This runs before the names are normalized, because the match uses RFC only.
                    sText.AppendLine(@"UPDATE BOOK SET BOOK.Incluir = 'S' FROM " + this._HeaderName + @" BOOK");
                    sText.AppendLine(@"INNER JOIN #RFCsLista LST ON LST.RFC = BOOK.idtmp;");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Razones sociales*/");
                    // Names are trimmed and upper-cased so that the final ORDER BY RazonSocial
                    // sorts on the normalized text.
                    sText.AppendLine(@"UPDATE LST SET LST.RazonSocial = UPPER(LTRIM(RTRIM(LST.RazonSocial)))");
                    sText.AppendLine(@"FROM #RFCsLista LST;");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Lista negra*/");
                    // The left join does not filter the rows, so the delete removes exactly the
                    // RFCArticulo69BLN rows whose RFC is null or empty.
                    sText.AppendLine(@"DELETE LN");
                    sText.AppendLine(@"FROM RFCArticulo69BLN LN");
                    sText.AppendLine(@"LEFT OUTER JOIN " + _EsquemaLibro + @".RFCArticulo69BLN BLN ON BLN.RFC = LN.RFC");
                    sText.AppendLine(@"WHERE ISNULL(LN.RFC, '') = ''");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Totales*/");
                    sText.AppendLine();
                    // The script returns more than one result set: first this count, later the
                    // full list. A reader that takes only the first table gets the count.
                    sText.AppendLine(@"SELECT COUNT(*) FROM #RFCsLista; -- " + _EsquemaLibro);
                    sText.AppendLine(@"SET @Registros = (SELECT COUNT(*) FROM #RFCsLista);");
                    sText.AppendLine(@"/*Sin registros*/");
                    sText.AppendLine(@"IF @Registros = 0");
                    sText.AppendLine(@"PRINT '';");
                    sText.AppendLine();
                    // Stamps the update date on every RFCArticulo69BLN row whose RFC remains in
                    // the list.
                    sText.AppendLine(@"UPDATE LN SET");
                    sText.AppendLine(@" LN.FechaActualizacion = GETDATE()");
                    sText.AppendLine(@"FROM RFCArticulo69BLN LN INNER JOIN #RFCsLista LST ON LST.RFC = LN.RFC;");
                    sText.AppendLine();
                    // The list is returned ordered by the normalized name. PRINT output travels as
                    // server messages, not as rows.
                    sText.AppendLine(@"SELECT idtmp, RFC, RazonSocial, Origen FROM #RFCsLista ORDER BY RazonSocial;");
                    sText.AppendLine(@"IF @Registros = 0 PRINT 'Sin registros';");
                    sText.AppendLine(@"DROP TABLE #RFCsLista;");
                    sText.AppendLine();
                    sText.AppendLine(@" IF OBJECT_ID(N'tempdb..#TempParametros') IS NOT NULL");
                    sText.AppendLine(@"  BEGIN");
                    sText.AppendLine(@"    DROP TABLE #TempParametros");
                    sText.AppendLine(@"  END");
                    sText.AppendLine(@" SET NOCOUNT OFF;");
                    sText.AppendLine();
                }

                // Returns the script for the caller to execute; nothing is run against the
                // database here.
                return sText.ToString();
            }
            catch (Exception expGeneral)
            {
                throw new Exception(expGeneral.Message);
            }
        }

        /// <summary>
        /// Gets the script that updates the general list of proveedores and clientes of Lista 69B
        /// </summary>
        /// <returns>SQL instruction</returns>
        public string GetListaRFCGeneral69B()
        {
            CLS_MAESTRA clsArticuloCO = new CLS_MAESTRA();
            string _HeaderArticuloCO;
            string _HeaderArticuloCOCBVDAT;
            string _HeaderDireccionCO;
            string _EsquemaLibro;
            string _HeaderParam;

            DataTable DT = new DataTable();

            StringBuilder sText = new StringBuilder();

            try
            {
                clsArticuloCO.ConnectionString = this.ConnectionString;
                this._HeaderName = clsArticuloCO.GetHeaderTableName(BookName);
                _HeaderArticuloCO = clsArticuloCO.GetHeaderTableName(ArticuloCO.TableName);
                _HeaderArticuloCOCBVDAT = clsArticuloCO.GetHeaderTableName(ArticuloCOCBVDAT.TableName);
                _HeaderDireccionCO = clsArticuloCO.GetHeaderTableName(DireccionCO.TableName);
                _EsquemaLibro = "minetralibro";
                _HeaderParam = clsArticuloCO.GetHeaderTableName(param.TableName);

                // As in the individual script, an unresolved book table gives back an empty
                // string.
                if (!string.IsNullOrEmpty(this._HeaderName))
                {
                    sText.AppendLine(@"SET NOCOUNT ON;");
                    sText.AppendLine(@"DECLARE @Origen int;");
                    sText.AppendLine(@"DECLARE @Usuario varchar(30);");
                    sText.AppendLine(@"DECLARE @RazonSocial nvarchar(500);");
                    sText.AppendLine(@"DECLARE @Registros int;");
                    sText.AppendLine();
                    sText.AppendLine(@" DECLARE @QueryString nvarchar(Max);");
                    sText.AppendLine(@" DECLARE @CodigoEstatus varchar(30);");
                    sText.AppendLine();
                    sText.AppendLine(@"IF OBJECT_ID(N'tempdb..#RFCsLista') IS NOT NULL");
                    sText.AppendLine(@" DROP TABLE #RFCsLista;");
                    // The extra Lista column carries ListaRFCGeneral so that it can be written
                    // back to RFCArticulo69BLN after the filtering.
                    sText.AppendLine(@"CREATE TABLE #RFCsLista (");
                    sText.AppendLine(@" idtmp varchar(20) NULL,");
                    sText.AppendLine(@" RFC varchar(13) NULL,");
                    sText.AppendLine(@" RazonSocial nvarchar(500) NULL,");
                    sText.AppendLine(@" Origen int NULL,");
                    sText.AppendLine(@" Lista nvarchar(Max) NULL);");
                    sText.AppendLine();
                    // UNION removes duplicate RFC and Origen pairs, so an RFC present in both
                    // tables yields two rows, one with Origen 1 and one with Origen 2. Only RFCs
                    // with a non-empty ListaRFCGeneral are taken, and Lista stays null in this
                    // pass.
                    sText.AppendLine(@"INSERT INTO #RFCsLista (idtmp, RFC, RazonSocial, Origen)");
                    sText.AppendLine(@"SELECT LN.RFC, LN.RFC, LN.RazonSocial, ORG.Origen FROM RFCArticulo69BLN LN INNER JOIN (");
                    sText.AppendLine(@" SELECT");
                    sText.AppendLine(@"  PRO.RFC, 1 Origen");
                    sText.AppendLine(@"  FROM " + _HeaderArticuloCO + @" PRO UNION");
                    sText.AppendLine();
                    sText.AppendLine(@" SELECT");
                    sText.AppendLine(@"  CLI.RFC, 2 Origen");
                    sText.AppendLine(@"  FROM " + _HeaderArticuloCOCBVDAT + @" CLI");
                    sText.AppendLine();
                    sText.AppendLine();
                    sText.AppendLine(@") ORG ON ORG.RFC = LN.RFC");
                    sText.AppendLine(@"WHERE ISNULL(LN.ListaRFCGeneral, '') <> ''");
                    sText.AppendLine();
                    // The extra (NULL, 0) row never joins, because an equality with NULL is never
                    // true. Only client RFCs come through here, this time with Lista filled and no
                    // filter on ListaRFCGeneral.
                    sText.AppendLine(@"INSERT INTO #RFCsLista (idtmp, RFC, RazonSocial, Origen, Lista)");
                    sText.AppendLine(@"SELECT LN.RFC, LN.RFC, LN.RazonSocial, ORG.Origen, LN.ListaRFCGeneral FROM RFCArticulo69BLN LN INNER JOIN (");
                    sText.AppendLine(@"  SELECT");
                    sText.AppendLine(@"   CLI.RFC, 2 Origen");
                    sText.AppendLine(@"   FROM " + _HeaderArticuloCOCBVDAT + @" CLI");
                    sText.AppendLine();
                    sText.AppendLine();
                    sText.AppendLine(@"  UNION SELECT NULL, 0");
                    sText.AppendLine(@") ORG ON ORG.RFC = LN.RFC");
                    sText.AppendLine();
                    // The supplier pass keeps the ListaRFCGeneral filter that the client pass does
                    // not have.
                    sText.AppendLine(@"INSERT INTO #RFCsLista (idtmp, RFC, RazonSocial, Origen, Lista) SELECT LN.RFC, LN.RFC, LN.RazonSocial, ORG.Origen, LN.ListaRFCGeneral FROM RFCArticulo69BLN LN INNER JOIN (");
                    sText.AppendLine(@"  SELECT");
                    sText.AppendLine(@"   PRO.RFC, 1 Origen");
                    sText.AppendLine(@"   FROM " + _HeaderArticuloCO + @" PRO UNION");
                    sText.AppendLine();
                    sText.AppendLine();
                    sText.AppendLine(@"  SELECT NULL, 0");
                    sText.AppendLine(@") ORG ON ORG.RFC = LN.RFC");
                    sText.AppendLine(@"WHERE ISNULL(LN.ListaRFCGeneral, '') <> ''");
                    sText.AppendLine(@"PRINT '';");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Proveedores y clientes encontrados*/");
                    sText.AppendLine(@"UPDATE LST SET LST.RazonSocial = PAR.RazonSocial FROM #RFCsLista LST INNER JOIN " + _HeaderParam + @" PAR ON PAR.RFC = LST.RFC;");
                    sText.AppendLine();
                    // This intermediate result set returns idtmp and name for every row with an
                    // RFC, before the book is updated.
                    sText.AppendLine(@"SELECT idtmp, RazonSocial FROM #RFCsLista");
                    sText.AppendLine(@"WHERE ISNULL(RFC, '') <> '';");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Libro*/");
                    // Unlike the individual script, the book is matched on company name and
                    // limited to rows with Origen above 0. It runs before the upper-case
                    // normalization, so the database collation decides whether names that differ
                    // in case match.
                    sText.AppendLine(@"UPDATE BOOK SET");
                    sText.AppendLine(@" BOOK.Incluir = 'S' FROM " + this._HeaderName + @" BOOK");
                    sText.AppendLine(@"INNER JOIN #RFCsLista LST ON LST.RazonSocial = BOOK.RazonSocial");
                    sText.AppendLine(@"WHERE LST.Origen > 0;");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Razones sociales*/");
                    sText.AppendLine();
                    sText.AppendLine(@"UPDATE LST SET");
                    sText.AppendLine(@" LST.RazonSocial = UPPER(LTRIM(RTRIM(LST.RazonSocial)))");
                    sText.AppendLine(@"FROM #RFCsLista LST;");
                    sText.AppendLine();
                    // Drops rows that carry neither a list value nor an origin, so the write-back
                    // below only considers rows from the supplier or client passes.
                    sText.AppendLine(@"DELETE LST");
                    sText.AppendLine(@"FROM #RFCsLista LST");
                    sText.AppendLine(@"WHERE ISNULL(LST.Lista, '') = ''");
                    sText.AppendLine(@"AND LST.Origen = 0;");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Lista general*/");
                    // Writes Lista back to ListaRFCGeneral; rows from the first insert have a null
                    // Lista and are skipped by the WHERE clause.
                    sText.AppendLine(@"UPDATE LN SET");
                    sText.AppendLine(@" LN.ListaRFCGeneral = LST.Lista");
                    sText.AppendLine(@"FROM RFCArticulo69BLN LN");
                    sText.AppendLine(@"INNER JOIN #RFCsLista LST ON LST.RFC = LN.RFC");
                    sText.AppendLine(@"WHERE ISNULL(LST.Lista, '') <> '';");
                    sText.AppendLine();
                    // Adds RFCArticulo69BLN RFCs that are not yet in the list but exist in the
                    // schema-qualified table of the same name, each with Origen 0.
                    sText.AppendLine(@"INSERT INTO #RFCsLista (idtmp, RFC, RazonSocial, Origen)");
                    sText.AppendLine(@"SELECT LN.RFC, LN.RFC, LN.RazonSocial, 0");
                    sText.AppendLine(@"FROM RFCArticulo69BLN LN");
                    sText.AppendLine(@"LEFT OUTER JOIN #RFCsLista LST ON LST.RFC = LN.RFC");
                    sText.AppendLine(@"INNER JOIN " + _EsquemaLibro + @".RFCArticulo69BLN BLN ON BLN.RFC = LN.RFC");
                    sText.AppendLine(@"WHERE LST.RFC IS NULL;");
                    sText.AppendLine();
                    sText.AppendLine(@"/*Totales*/");
                    // This count of rows with a general list is overwritten a few lines later by
                    // @@ROWCOUNT, so the PRINT messages depend only on how many rows the final
                    // SELECT returns.
                    sText.AppendLine(@"SELECT @Registros = COUNT(*) FROM RFCArticulo69BLN LN -- " + _EsquemaLibro);
                    sText.AppendLine(@"WHERE ISNULL(LN.ListaRFCGeneral, '') <> ''");
                    sText.AppendLine();
                    sText.AppendLine(@"UPDATE LN SET");
                    sText.AppendLine(@" LN.FechaActualizacion = GETDATE()");
                    sText.AppendLine(@"FROM RFCArticulo69BLN LN INNER JOIN #RFCsLista LST ON LST.RFC = LN.RFC;");
                    sText.AppendLine();
                    sText.AppendLine(@"SELECT idtmp, RFC, RazonSocial, Origen FROM #RFCsLista ORDER BY RazonSocial;");
                    sText.AppendLine();
                    // @@ROWCOUNT here is the row count of the preceding SELECT; for example, 5
                    // rows returned prints the updated-list message.
                    sText.AppendLine(@"SET @Registros = @@ROWCOUNT;");
                    sText.AppendLine(@"IF @Registros > 0");
                    sText.AppendLine(@" PRINT 'Lista general actualizada';");
                    sText.AppendLine(@"IF @Registros = 0");
                    sText.AppendLine(@" PRINT 'Sin registros';");
                    sText.AppendLine(@"DROP TABLE #RFCsLista;");
                    sText.AppendLine();
                    sText.AppendLine(@" IF OBJECT_ID(N'tempdb..#TempParametros') IS NOT NULL");
                    sText.AppendLine(@"  BEGIN");
                    sText.AppendLine(@"    DROP TABLE #TempParametros");
                    sText.AppendLine(@"  END");
                    sText.AppendLine(@" SET NOCOUNT OFF;");
                }

                return sText.ToString();
            }
            catch (Exception expGeneral)
            {
                throw new Exception(expGeneral.Message);
            }
        }

        /// <summary>
        /// Load grid with RFC's master.
        /// </summary>
        /// <param name="Origen">Saber si RFC pertenece a proveedores o a clientes</param>
        /// <returns>Grid with RFC's.</returns>
        public DataTable LoadGridIndidualA69B(CLS_Enums_Info.OriginType Origen,
                                          CLS_Enums_Info.LoadType Verificar,
                                          CLS_Enums_Info.VerificationType TipoVerificacion,
                                          string RFCs,
                                          SqlConnection Connection)
        {
            // Only Verificar and Origen are sent, each enum converted to its underlying int.
            // Hashtable.Add throws when the two key constants are equal.
            DataTable DataTab;
            Hashtable lstParam;
            try
            {
                lstParam = new Hashtable();

                lstParam.Add(param.ID_TMPVERIFICA, Convert.ToInt32(Verificar));
                lstParam.Add(Origin.ColumnName, Convert.ToInt32(Origen));

                DataTab = SqlHelper.GetTableFromStoredProcedure(LoadGridIndividualA69.ProcedureName, lstParam, Connection, 999);
            }
            catch (Exception ex)
            {
                // The message is rewrapped with a Spanish prefix naming the individual master
                // table.
                throw new Exception(string.Format("Error al cargar la tabla maestra individual A69B: {0}", ex.Message));
            }
            return DataTab;
        }

        /// <summary>
        /// Load grid with RFC's master.
        /// </summary>
        /// <param name="Origen">Saber si RFC pertenece a proveedores o a clientes</param>
        /// <returns>Grid with RFC's.</returns>
        public DataTable LoadGridGeneralA69B(CLS_Enums_Info.LoadType Verificar,
                                          CLS_Enums_Info.VerificationType TipoVerificacion,
                                          CLS_Enums_Info.OriginType Origen,
                                          SqlConnection Connection)
        {
            // Builds the same two parameters as the individual loader but calls the general-list
            // procedure.
            DataTable DataTab;
            Hashtable lstParam;
            try
            {
                lstParam = new Hashtable();

                lstParam.Add(param.ID_TMPVERIFICA, Convert.ToInt32(Verificar));
                lstParam.Add(Origin.ColumnName, Convert.ToInt32(Origen));

                DataTab = SqlHelper.GetTableFromStoredProcedure(LoadGridGeneralA69.ProcedureName, lstParam, Connection, 999);
            }
            catch (Exception ex)
            {
                // The rewrapped message names the general master table, so the two loaders can be
                // told apart in logs.
                throw new Exception(string.Format("Error al cargar la tabla maestra general A69B: {0}", ex.Message));
            }
            return DataTab;
        }

        /// <summary>
        /// Get list from proveedores that are in lista negra.
        /// </summary>
        /// <returns>List.</returns>
        public DataTable InsertBookA69B(CLS_Enums_Info.OriginType Origen,
                                          string Usuario,
                                          SqlConnection Connection)
        {
            // Runs the procedure named BookName, which VerifyDefaultProceduresA69B creates or
            // alters; its origin value 2 selects the client work table inside that procedure.
            DataTable DataTab;
            Hashtable lstParam;
            try
            {
                lstParam = new Hashtable();
                lstParam.Add(param.User, Usuario);
                // The origin enum is converted to int because the generated procedure declares
                // @Origen as int.
                lstParam.Add(LoadConcentradoA69B.Origin, Convert.ToInt32(Origen));
                DataTab = SqlHelper.GetTableFromStoredProcedure(BookName, lstParam, Connection, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error al procesar el libro A69B: {0}", ex.Message));
            }
            return DataTab;
        }

        /// <summary>
        /// Cambiar el estatus para el proveedor de la investigación en Clientes y Proveedores.
        /// </summary>
        /// <param name="ListaID">Proveedor a investigar</param>
        /// <param name="Estatus">Estatus de la investigación del proveedor</param>
        /// <returns>Regresa el numero de registros afectados</returns>
        public int CambiarEstatusInvestigacion(string ListaID, string Estatus)
        {
            string strTabla;
            int Valor;

            try
            {
                // The info object is created but no value from it is read here.
                CLS_EstatusInvestigacionInfo DTInfo = new CLS_EstatusInvestigacionInfo();

                CLS_MAESTRA clsArticuloCO = new CLS_MAESTRA();
                clsArticuloCO.ConnectionString = this.ConnectionString;

                // An empty table name makes the method return -1, which callers can tell apart
                // from 0, the count for an RFC that matched no row.
                strTabla = clsArticuloCO.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(strTabla))
                {
                    // The batch runs the UPDATE and then SELECT @@ROWCOUNT. The UPDATE produces no
                    // result set, so ExecuteScalar reads the count; one matching idtmp gives 1.
                    // The status, the login and the list id are escaped, and the table name is
                    // inserted as resolved.
                    Valor = Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("UPDATE {0} SET EstatusInvestigacion = '{1}', UsuarioInvestigacion = '{2}', FechaInvestigacion = GETDATE() WHERE idtmp = '{3}'; SELECT @@ROWCOUNT;", strTabla, EscapeSql(Estatus), EscapeSql(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login), EscapeSql(ListaID)), this.ConnectionString));
                }
                else
                {
                    Valor = -1;
                }

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

            return Valor;
        }

        /// <summary>
        /// Gets the RFCs of 69 B (A69)
        /// </summary>
        /// <returns>RFCs of the Book A69B, empty when the book is not defined.</returns>
        public DataTable GetRFCSListaNegra(string ConexionSucursales, string Empresa, string Division, CLS_Enums_Info.OriginType OriginType, string DivisionOrigen)
        {
            // Starts as an empty table with no columns, which is what callers receive when the
            // book table cannot be resolved.
            DataTable DT = new DataTable();
            StringBuilder sText = new StringBuilder();

            try
            {
                string SQL = string.Empty;

                CLS_MAESTRA Querys = new CLS_MAESTRA();
                // Both the table-name lookup and the query use ConexionSucursales instead of this
                // instance's ConnectionString.
                Querys.ConnectionString = ConexionSucursales;
                // Proveedores reads TMPProveedoresAll, Clientes reads TMPClientesAll, and any
                // other origin falls back to TMPProveedores.
                switch (OriginType)
                {
                    case CLS_Enums_Info.OriginType.Proveedores:
                        SQL = "TMPProveedoresAll";
                        break;
                    case CLS_Enums_Info.OriginType.Clientes:
                        SQL = "TMPClientesAll";
                        break;
                    default:
                        SQL = "TMPProveedores";
                        break;
                }
                this._HeaderName = Querys.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(this._HeaderName))
                {
                    sText.AppendLine(@"SELECT");
                    sText.AppendLine(@" TMP.idtmp,");
                    sText.AppendLine(@" TMP.RFC,");
                    sText.AppendLine(@" TMP.RazonSocial,");
                    sText.AppendLine(@" TMP.Direccion,");
                    sText.AppendLine(@" TMP.Periodo,");
                    // Registros counts the book rows whose idtmp is both the current row's idtmp
                    // and an RFC in the origin table.
                    sText.AppendLine(@" (SELECT COUNT(*) FROM " + this._HeaderName + @" BOOK INNER JOIN " + SQL);
                    sText.AppendLine(@" ORG ON ORG.RFC = BOOK.idtmp WHERE BOOK.idtmp = TMP.idtmp) Registros,");
                    // The CASE stops at the first true branch. A row with both PresuntosDOF and
                    // DeduccionesDOF set is reported as PRESUNTO, and a company check is reached
                    // only when all three publication dates are null.
                    sText.AppendLine(@" CASE");
                    sText.AppendLine(@" WHEN TMP.PresuntosDOF IS NOT NULL THEN 'PRESUNTO'");
                    sText.AppendLine(@" WHEN TMP.DeduccionesDOF IS NOT NULL THEN 'DEFINITIVO'");
                    sText.AppendLine(@" WHEN TMP.PublicacionSentenciasFavorablesDOF IS NOT NULL THEN 'FAVORABLE'");
                    sText.AppendLine(@" WHEN TMP.empresa IN (");
                    // The three codes are escaped and compared as literals against TMP.empresa, so
                    // a row whose company equals any of them reports EMPRESA.
                    sText.AppendLine(@"'" + EscapeSql(Division) + "', '" + EscapeSql(DivisionOrigen) + "', '" + EscapeSql(Empresa) + "') THEN 'EMPRESA'");
                    // The related check reads a table named after the book table with the _CBV2
                    // suffix, and it must exist in the branch database for the query to compile.
                    sText.AppendLine(@" WHEN EXISTS (SELECT 1 FROM " + this._HeaderName + @"_CBV2 CBV INNER JOIN " + SQL + @" ORG ON ORG.RFC = CBV.RFC WHERE CBV.RFC = TMP.idtmp) THEN 'RELACIONADO'");
                    sText.AppendLine(@" ELSE 'NO'");
                    sText.AppendLine(@"END");
                    sText.AppendLine(@" Estatus,");
                    sText.AppendLine(@" TMP.Incluir");
                    sText.AppendLine(@"FROM RFCLISTANEGRABook TMP");
                    sText.AppendLine(@"ORDER BY TMP.idtmp");

                    // The query runs on ConexionSucursales, the same connection that resolved the
                    // book name above.
                    DT = SqlHelper.ExecuteDatatable(sText.ToString(), ConexionSucursales);
                }
            }
            catch (Exception expGeneral)
            {
                throw new Exception(expGeneral.Message);
            }

            return DT;
        }

        /// <summary>
        /// Gets the Concentrate of a Division for 69 B (A69)
        /// </summary>
        /// <returns>SQL instruction</returns>
        public string GetConcentradoXDivisionA69B()
        {
            try
            {
                StringBuilder sText = new StringBuilder();
                CLS_MAESTRA clsArticuloCO = new CLS_MAESTRA();
                clsArticuloCO.ConnectionString = this.ConnectionString;
                // Unlike the other builders, this one does not check for an empty name; an empty
                // value is concatenated where the book table is expected.
                this._HeaderName = clsArticuloCO.GetHeaderTableName(BookName);
                // The schema token is left for the caller to replace before running the text, as
                // VerifyDefaultProceduresA69B does for the book procedure.
                sText.AppendLine(@"CREATE PROCEDURE #ESQUEMALIBRO.LoadConcentradoA69B");
                sText.AppendLine(@" @TotalFacturas int, @Modulo varchar(10), @Origen int,");
                sText.AppendLine(@" @Division varchar(10), @DivisionOrigen varchar(10),");
                sText.AppendLine(@" @Empresa varchar(10), @Detalles int");
                sText.AppendLine();
                sText.AppendLine(@"SET NOCOUNT ON;");
                sText.AppendLine(@"DECLARE @FechaInicial date;");
                sText.AppendLine(@"DECLARE @FechaFinal date;");
                sText.AppendLine(@"DECLARE @Tabla nvarchar(128);");
                sText.AppendLine(@"DECLARE @QueryString nvarchar(Max) = N'';");
                sText.AppendLine(@"DECLARE @Meses int;");
                sText.AppendLine(@"DECLARE @Pagos int;");
                sText.AppendLine(@"DECLARE @Registros int;");
                sText.AppendLine();
                // The start date is a fixed literal, and the end date is the current date.
                sText.AppendLine(@"SET @FechaInicial = '20130101';");
                sText.AppendLine(@"SET @FechaFinal = GETDATE();");
                sText.AppendLine(@"SET @Tabla = case @Origen when 2 then 'TMPclienteEfos' else 'TMPproveedorEfos' end;");
                sText.AppendLine(@"DECLARE @Total decimal(18,2) = 0;");
                sText.AppendLine(@"SET @Meses = 0;");
                sText.AppendLine(@"SET @Pagos = 0;");
                sText.AppendLine();
                sText.AppendLine(@"IF OBJECT_ID(N'tempdb..#Concentrado') IS NOT NULL");
                sText.AppendLine(@" DROP TABLE #Concentrado;");
                sText.AppendLine();
                // With @Detalles 1, #Concentrado is filled from the rows marked Incluir = 'S', and
                // every amount column starts at 0.
                sText.AppendLine(@"IF @Detalles = 1");
                sText.AppendLine(@"BEGIN -- Detalle");
                sText.AppendLine(@" SET @Registros = @@ROWCOUNT;");
                sText.AppendLine(@" SELECT TMP.idtmp Codigo, @Modulo Modulo, TMP.RFC RFCOriginal, TMP.RazonSocial RazonSocialRelacionada, TMP.Direccion Direccion,");
                sText.AppendLine(@"  0 Pagos_DirecPPD, 0 Pagado_DirecPPD, 0 SinPago_DirecPPD, 0 Facturas_DirecPPD, 0 Total_DirecPPD,");
                sText.AppendLine(@"  0 Pagos_DirecPUE, 0 Pagado_DirecPUE, 0 SinPago_DirecPUE, 0 Facturas_DirecPUE, 0 Total_DirecPUE");
                sText.AppendLine(@" INTO #Concentrado");
                sText.AppendLine(@" FROM RFCLISTANEGRABook TMP");
                sText.AppendLine(@" WHERE TMP.Incluir = 'S';");
                sText.AppendLine(@" EXECUTE(@QueryString);");
                sText.AppendLine(@"END");
                sText.AppendLine();
                sText.AppendLine(@"IF OBJECT_ID(N'tempdb..#Concentrado') IS NOT NULL");
                // Addresses are refreshed from the book table only for rows whose company equals
                // @Division.
                sText.AppendLine(@"UPDATE CON SET CON.Direccion = TMP.Direccion FROM #Concentrado CON INNER JOIN " + this._HeaderName + @" TMP ON TMP.idtmp = CON.Codigo");
                sText.AppendLine(@"WHERE TMP.empresa = @Division;");
                sText.AppendLine();
                sText.AppendLine(@"SELECT");
                sText.AppendLine(@" CON.Codigo,");
                sText.AppendLine(@" CON.Modulo,");
                sText.AppendLine(@" CON.RFCOriginal,");
                sText.AppendLine(@" TMP.Periodo,");
                sText.AppendLine(@" CON.RazonSocialRelacionada,");
                // Total is the PPD amount plus the PUE amount, and the threshold flags below are
                // computed from this sum.
                sText.AppendLine(@" CON.Total_DirecPPD + CON.Total_DirecPUE Total,");
                sText.AppendLine(@" CASE");
                sText.AppendLine(@" WHEN TMP.PresuntosDOF IS NOT NULL THEN 'PRESUNTO'");
                sText.AppendLine(@" WHEN TMP.DeduccionesDOF IS NOT NULL THEN 'DEFINITIVO'");
                sText.AppendLine(@" WHEN TMP.PublicacionSentenciasFavorablesDOF IS NOT NULL THEN 'FAVORABLE'");
                sText.AppendLine(@" ELSE 'SIN PUBLICACION'");
                sText.AppendLine(@" END Estatus69,");
                // Example: a total of 5000000 gives S for the first flag and N for the second,
                // because the second needs at least 60000000.
                sText.AppendLine(@" CASE WHEN CON.Total_DirecPPD + CON.Total_DirecPUE >= 3000000 THEN 'S' ELSE 'N' END Monto3a5MillonesOperaciones,");
                sText.AppendLine(@" CASE WHEN CON.Total_DirecPPD + CON.Total_DirecPUE >= 60000000 THEN 'S' ELSE 'N' END Mayor60MillonesOperaciones,");
                sText.AppendLine(@" @Division Division,");
                sText.AppendLine(@" @DivisionOrigen DivisionOrigen");
                sText.AppendLine(@"INTO #Resultado");
                sText.AppendLine(@"FROM #Concentrado CON LEFT OUTER JOIN RFCLISTANEGRABook TMP ON TMP.idtmp = CON.Codigo");
                sText.AppendLine();
                // Counts the rows joined to book entries still marked for inclusion; the left join
                // gives unmatched rows a null Incluir, which the ISNULL turns into a non-match.
                sText.AppendLine(@"SELECT COUNT(*) Registros,");
                sText.AppendLine(@" @DivisionOrigen DivisionOrigen");
                sText.AppendLine(@"INTO #Totales");
                sText.AppendLine(@"FROM #Concentrado CON LEFT OUTER JOIN RFCLISTANEGRABook TMP ON TMP.idtmp = CON.Codigo");
                sText.AppendLine(@"WHERE ISNULL(TMP.Incluir, '') = 'S'");
                sText.AppendLine();
                sText.AppendLine(@"SELECT");
                sText.AppendLine(@" CON.Modulo,");
                sText.AppendLine(@" SUM(CON.Total_DirecPPD + CON.Total_DirecPUE) Total");
                sText.AppendLine(@"INTO #TotalesModulo");
                sText.AppendLine(@"FROM #Concentrado CON LEFT OUTER JOIN RFCLISTANEGRABook TMP ON TMP.idtmp = CON.Codigo");
                sText.AppendLine();
                sText.AppendLine(@"SELECT COUNT(*) Facturas,");
                sText.AppendLine(@" SUM(CON.Total_DirecPPD + CON.Total_DirecPUE) Total");
                sText.AppendLine(@"INTO #TotalGeneral");
                sText.AppendLine(@"FROM #Concentrado CON LEFT OUTER JOIN RFCLISTANEGRABook TMP ON TMP.idtmp = CON.Codigo");
                sText.AppendLine(@"WHERE ISNULL(TMP.Incluir, '') = 'S'");
                sText.AppendLine(@"GROUP BY CON.Modulo;");
                // With @Detalles 1 the detail rows at or above @TotalFacturas and the general
                // totals are returned; otherwise the per-module totals are returned.
                sText.AppendLine(@"IF @Detalles = 1");
                sText.AppendLine(@" SELECT * FROM #Resultado");
                sText.AppendLine(@" WHERE Total >= @TotalFacturas");
                sText.AppendLine(@" SELECT * FROM #TotalGeneral;");
                sText.AppendLine(@"ELSE");
                sText.AppendLine(@" SELECT * FROM #TotalesModulo;");
                sText.AppendLine();
                sText.AppendLine(@"IF @Detalles = 2");
                sText.AppendLine(@" SELECT * FROM #TotalGeneral;");
                sText.AppendLine(@"ELSE");
                sText.AppendLine(@" SELECT Modulo, SUM(Total) Total");
                sText.AppendLine(@" FROM #Resultado");
                sText.AppendLine(@" WHERE Total >= @TotalFacturas");
                sText.AppendLine(@" GROUP BY Modulo");
                sText.AppendLine(@" ORDER BY Modulo;");
                // DATEDIFF with MONTH counts month boundaries crossed, so January 31 to February 1
                // counts as 1.
                sText.AppendLine(@"SET @Meses = DATEDIFF(MONTH, @FechaInicial, @FechaFinal);");
                sText.AppendLine(@"IF OBJECT_ID(N'tempdb..#Resultado') IS NOT NULL");
                sText.AppendLine(@" DROP TABLE #Resultado;");
                sText.AppendLine();
                // @Pagos is the row count of #Concentrado and @Total the sum of both amount
                // columns; SUM over no rows gives NULL, which the ISNULL below turns into 0.
                sText.AppendLine(@"SET @Pagos = (SELECT COUNT(*) FROM #Concentrado);");
                sText.AppendLine(@"SET @Total = (SELECT SUM(Total_DirecPPD + Total_DirecPUE) FROM #Concentrado);");
                sText.AppendLine(@"IF OBJECT_ID(N'tempdb..#Resultado') IS NOT NULL");
                sText.AppendLine(@" DROP TABLE #Resultado;");
                sText.AppendLine(@"IF OBJECT_ID(N'tempdb..#Totales') IS NOT NULL");
                sText.AppendLine(@"WHERE ISNULL(TMP.Incluir, '') = 'S'");
                sText.AppendLine(@" DROP TABLE #Totales;");
                sText.AppendLine(@"OPTION (RECOMPILE);");
                sText.AppendLine(@" EXECUTE(@QueryString);");
                sText.AppendLine();
                sText.AppendLine(@"/*Libro*/");
                sText.AppendLine(@"UPDATE TMP SET");
                sText.AppendLine(@" TMP.Incluir = 'S' FROM " + this._HeaderName + @" TMP");
                sText.AppendLine();
                sText.AppendLine(@" ELSE 'NO'");
                sText.AppendLine(@"END");
                sText.AppendLine(@" Estatus,");
                sText.AppendLine(@" TMP.Incluir");
                sText.AppendLine();
                sText.AppendLine(@"IF OBJECT_ID(N'tempdb..#TotalesModulo') IS NOT NULL");
                sText.AppendLine(@" DROP TABLE #TotalesModulo;");
                sText.AppendLine(@"IF OBJECT_ID(N'tempdb..#TotalGeneral') IS NOT NULL");
                sText.AppendLine(@" DROP TABLE #TotalGeneral;");
                sText.AppendLine(@"SET @Total = ISNULL(@Total, 0);");
                sText.AppendLine();
                sText.AppendLine(@"/*Meses de pago*/");
                sText.AppendLine(@"SET @Meses = ISNULL(@Meses, 0);");
                sText.AppendLine();
                sText.AppendLine(@"/*Numero de pagos*/");
                sText.AppendLine(@"SET @Pagos = ISNULL(@Pagos, 0);");
                sText.AppendLine();
                sText.AppendLine(@"/*Promedio de pagos*/");
                sText.AppendLine(@"WHERE ISNULL(LN.RFC, '') = ''");
                sText.AppendLine();
                sText.AppendLine(@"/*Periodo*/");
                sText.AppendLine();
                sText.AppendLine(@"UPDATE CON SET");
                sText.AppendLine(@" CON.Modulo = @Modulo");
                sText.AppendLine(@"FROM #Concentrado CON");
                sText.AppendLine(@"WHERE CON.Modulo IS NULL;");
                sText.AppendLine();
                sText.AppendLine(@"/*Empresa*/");
                sText.AppendLine(@"SET @Tabla = @Empresa;");
                sText.AppendLine();
                sText.AppendLine(@"/*Registros*/");
                sText.AppendLine();
                sText.AppendLine(@"GROUP BY CON.Modulo;");
                sText.AppendLine(@"SELECT @Registros = COUNT(*) FROM #Concentrado;");
                // The summary row reports the count, total, months and payments after the ISNULL
                // defaults have been applied.
                sText.AppendLine(@"SELECT @Registros Registros, @Total Total, @Meses MesesPago, @Pagos NumeroPagos;");
                sText.AppendLine();
                sText.AppendLine(@"IF OBJECT_ID(N'tempdb..#Concentrado') IS NOT NULL");
                sText.AppendLine(@" DROP TABLE #Concentrado;");
                sText.AppendLine(@"SET @QueryString = NULL;");
                sText.AppendLine(@" DROP TABLE #Totales;");
                sText.AppendLine(@"SET @Tabla = NULL;");
                sText.AppendLine(@"SET @FechaInicial = NULL;");
                sText.AppendLine(@"SET @FechaFinal = NULL;");
                sText.AppendLine(@"SET @Meses = NULL;");
                sText.AppendLine(@" SET @Registros = @@ROWCOUNT;");
                sText.AppendLine(@"SET @Pagos = NULL;");
                sText.AppendLine(@"END");
                sText.AppendLine(@"SET NOCOUNT OFF;");
                // The record count is also returned as the procedure's return value.
                sText.AppendLine(@"RETURN @Registros;");
                sText.AppendLine(@"/*Fin*/");
                sText.AppendLine(@"--LoadConcentradoA69B");
                sText.AppendLine(@"--#TABLEBook");
                sText.AppendLine(@"--A69B");

                // The text is returned without being executed; the schema token and the commented
                // book token remain in it.
                return sText.ToString();
            }
            catch (Exception expGeneral)
            {
                // The rewrapped message is prefixed with a Spanish description naming the division
                // concentrate.
                throw new Exception("Error al generar el concentrado por división A69B: " + expGeneral.Message);
            }
        }

        /// <summary>
        /// Load the concentrate by division.
        /// </summary>
        /// <param name="TotalFacturas">Total de facturas</param>
        /// <param name="Modulo">Modulo de facturas</param>
        /// <param name="OriginType">Proveedores o clientes</param>
        /// <param name="Division">Division</param>
        /// <param name="DivisionOrigen">Division de origen</param>
        /// <param name="Empresa">Empresa</param>
        /// <param name="Detalles">Tipo de reporte</param>
        /// <param name="Connection">Conexion</param>
        /// <returns>Grid with proveedores from concentrate, null when the procedure does not exist.</returns>
        public DataTable LoadConcentradoXDivisionA69B(CLS_Enums_Info.TotalInvoices TotalFacturas,
                                          CLS_Enums_Info.InvoicesModule Modulo,
                                          CLS_Enums_Info.OriginType OriginType,
                                          string Division,
                                          string DivisionOrigen,
                                          string Empresa,
                                          CLS_Enums_Info.ConcentratedReport Detalles,
                                          string Connection)
        {
            Hashtable lstParam;
            DataTable DataTab;
            try
            {
                Funciones FUN = new Funciones();
                // The procedure's existence is checked on the given connection string. When it is
                // missing, the method returns null rather than an empty table, so callers must
                // check for null.
                if (FUN.VerifyIfStoredExists(LoadConcentradoA69B.ProcedureName, Connection))
                {
                    lstParam = new Hashtable();
                    lstParam.Add(LoadConcentradoA69B.TotalFacturas, Convert.ToInt32(TotalFacturas));
                    // Modulo is passed as the enum value itself, while the other enum arguments
                    // are converted to int before they are added.
                    lstParam.Add(LoadConcentradoA69B.Modulo, Modulo);
                    lstParam.Add(LoadConcentradoA69B.Origin, Convert.ToInt32(OriginType));
                    lstParam.Add(LoadConcentradoA69B.Division, Division);
                    lstParam.Add(LoadConcentradoA69B.DivisionOrigen, DivisionOrigen);
                    // The company code is added under the key named Global, so the procedure
                    // receives it under that parameter name.
                    lstParam.Add(LoadConcentradoA69B.Global, Empresa);
                    lstParam.Add(LoadConcentradoA69B.Detalles, Convert.ToInt32(Detalles));
                    DataTab = SqlHelper.GetTableFromStoredProcedure(LoadConcentradoA69B.ProcedureName, lstParam, Connection, 999);
                }
                else
                {
                    DataTab = null;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error al cargar el concentrado A69B: {0}", ex.Message));
            }
            return DataTab;
        }

        /// <summary>
        /// Doubles the single quotes of a value placed inside a SQL literal.
        /// </summary>
        private static string EscapeSql(string value)
        {
            // Doubles each single quote so the value stays one SQL literal: O'Neil becomes
            // O''Neil. Null is returned as null.
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Delimits a value used as a SQL identifier with brackets.
        /// </summary>
        private static string QuoteIdentifier(string value)
        {
            // Wraps the value in brackets and doubles any closing bracket: A]B becomes [A]]B].
            // Null becomes [].
            return "[" + (value ?? string.Empty).Replace("]", "]]") + "]";
        }

        /// <summary>
        /// Removes the last character of a value when it is not empty.
        /// </summary>
        private static string TrimLast(string value)
        {
            // Removes one trailing character, normally a list separator: a,b, becomes a,b. An
            // empty string is returned unchanged, and a null value throws.
            return value.Length > 0 ? value.Substring(0, value.Length - 1) : value;
        }
        #endregion
    }
}
