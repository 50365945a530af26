/*
 * Keeps the database bookkeeping for an SAT import session and checks downloaded CFDI XML files.
 * Status reads and writes go to SATProcess, keyed by ProcessId = SesionId, and to SATProcessCFDI,
 * whose URL column gets an "|Importado:" marker from UpdateSATProcessCFDI that ImportCFDIFinish
 * later looks for. The UpdatagMaestraCancelado overloads copy cancellations into the SAT master
 * table. Each write is sent as one T-SQL batch inside BEGIN TRY, a transaction and a CATCH that
 * rolls back. IsXmlValid loads a file into a DataSet while Relations_CollectionChanged renames
 * each relation as it is created, and two test methods drive parsing on fixed files.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.ComponentModel;
using System.Windows.Forms;

using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System.Windows.Forms.VisualStyles;
using Ionic.Zip;
using System.ServiceModel.Description;
using CFDLib.Entities.Complementos.Nomina12;
using DevExpress.Utils.Extensions;

namespace AuditaNET.Classes
{
    internal partial class CLS_ImportarCFDISAT
    {
        #region metodos

        #region AuditaNET Custom

        /// <summary>
        /// Creates the six books used while importing catalogs, all on the connection string of
        /// gMaestraBALBooks. Each one is opened with the condition "1 &gt; 2", which no row can
        /// satisfy.
        /// </summary>
        private void InicializarBooksAdicionales(CLS_gMaestraSAT_BAL gMaestraBALBooks)
        {
            ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            // Suppliers use the same eClient book as clients, each in its own dataset.
            SuppliersDataset = new CLS_BookDataset("eClient", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            TrabajadorDataset = new CLS_BookDataset("eEmployee", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, gMaestraBALBooks.ConnectionString);
        }

        #region ImportarSATBAL
        /// <summary>
        /// Copies row i of dt into a new row, skipping XmlSAT, which keeps its column default.
        /// NUM_DOC is renumbered as i + 1, so numbering is 1-based: i = 0 gives NUM_DOC 1. i must
        /// be a valid row index. NewRow creates the row but does not add it, so the caller must add
        /// it to dt.
        /// </summary>
        private DataRow AddGenericRow(DataTable dt, int i)
        {
            DataRow dr = dt.NewRow();

            foreach (DataColumn dc in dt.Columns)
            {
                if (dc.ColumnName != "XmlSAT") { dr[dc.ColumnName] = dt.Rows[i][dc.ColumnName]; }
                // Runs after the copy on the line above, so the copied NUM_DOC value is replaced.
                if (dc.ColumnName == "NUM_DOC") { dr[dc.ColumnName] = i + 1; }

            }

            return dr;
        }
        #endregion

        #endregion

        #region LOGICA PARA IMPORTAR LO DESCARGADO CON SATDOWNLOADER

        /// <summary>
        /// Funcion que indica si el archivo es un archivo de tipo xml
        /// </summary>
        /// <param name="XmlFullPath"></param>
        /// <returns></returns>
        public bool IsXmlValid(string XmlFullPath)
        {
            try
            {
                // A new DataSet and a zeroed DataSetCounter on every call make the suffixes added
                // by Relations_CollectionChanged start at 0 for each file.
                DataSet DSAuxiliar = new DataSet();
                DataSetCounter = 0;
                // The handler has to be attached before ReadXml, because relations are created
                // while the XML is read and its tables are inferred.
                DSAuxiliar.Relations.CollectionChanged += new CollectionChangeEventHandler(Relations_CollectionChanged);
                DSAuxiliar.ReadXml(XmlFullPath);
           
                DSAuxiliar.Dispose();
                return true;
            }
            catch (Exception ex)
            {
                // The message is lowered, so the match ignores case. A column-name clash during
                // schema inference and any error that mentions InformacionAduanera both still
                // count as valid. Every other exception returns false, including a file that is
                // missing or unreadable.
                if (ex.Message.ToString().ToLower().Contains("cannot add a column named"))
                {
                    return true;
                }
                else if (ex.Message.ToString().ToLower().Contains("informacionaduanera"))
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            
        }

        /// <summary>
        /// Runs on each change to the relation collection during ReadXml. It appends the current
        /// counter to the new relation's name and to its child table's name, then increments the
        /// counter. Example: if the first relation's child table is T, it becomes T0, and the next
        /// relation gets suffix 1.
        /// </summary>
        void Relations_CollectionChanged(object sender, EventArgs e)
        {
            DataRelation relacion = (System.Data.DataRelation) ((CollectionChangeEventArgs)e).Element;
            relacion.ChildTable.TableName += DataSetCounter.ToString();
            relacion.RelationName += DataSetCounter.ToString();
            DataSetCounter++;
        }

        #region Control Import Tables vs SATProcess
        /// <summary>
        /// Carga los datos del proceso de importacion de facturas de una session
        /// </summary>
        /// <returns></returns>
        private DataTable CargarStatusProcesos()
        {
            // SesionId is placed in the query unquoted, so it must be numeric.
            DataTable myDataTable = new DataTable();

            try
            {
                // Returns the session's SATProcess flags and dates. A failure is passed on to the
                // caller with its own message.
                string strSql = String.Format(
                                            "SELECT {0}," +
                                                   "{1}," +
                                                   "{2}," +
                                                   "{3}," +
                                                   "{4}," +
                                                   "{5}," +
                                                   "{6}," +
                                                   "{7}," +
                                                   "{8}," +
                                                   "{9}," +
                                                   "{10}," +
                                                   "{11} " +
                                            "FROM {12} WHERE {13}={14}", "SearchFinished", "DownloadFinished", "ImportClients", "ImportSuppliers", "ImportProducts", "ImportEmployes", "ImportSuplierProduct", "ImportEmployesProduct", "Overwrite", "InitialDate", "FinalDate", "KeepFiles", "SATProcess", "ProcessId", SesionId);


                // An empty table comes back when no SATProcess row has this ProcessId, so callers
                // must check Rows.Count before they read the row.
                myDataTable = SqlHelper.ExecuteDatatable(strSql, ConnectionString);
                return myDataTable;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Valida si se han importado todo los archivos
        /// </summary>
        /// <returns></returns>
        private bool ImportCFDIFinish()
        {
            string strSql1;

            // Counts this session's SATProcessCFDI rows whose URL does not yet carry the
            // "Importado:" marker. A row with a NULL URL makes NOT LIKE unknown, so that row is
            // not counted either.
            strSql1 = string.Format("SELECT count(SessionId) as cont FROM {0} WHERE {1}={2} and {3} not like {4} ", "SATProcessCFDI", "SessionId", SesionId, "URL", "'%Importado:%'");

            // COUNT returns one int row, so the unboxing cast holds. Any pending row means the
            // import is not finished. A session with no rows at all reports finished.
            if((int)SqlHelper.ExecuteDatatable (strSql1, ConnectionString).Rows[0][0] > 0) return false;
           
            return true; 
        }

        /// <summary>
        /// Actualiza el estatus de un registro del control de importacion
        /// </summary>
        private void UpdateSATProcessCFDI(bool EstatusImportacion, string Mensaje, string UUIDACT)
        {
            try
            {
                string strSql;

                // Sets Imported to 1 or 0 and appends "|Importado:" plus the escaped message to
                // URL. It matches on UUID alone, so every SATProcessCFDI row with that UUID
                // changes, in any session. Each call adds another marker, and ImportCFDIFinish
                // needs only one.
                strSql = 
                    string.Empty + 
                    string.Format("BEGIN TRY {0}", "\n") +
                    string.Format("  BEGIN TRANSACTION {0}", "\n") +
                    string.Format("    UPDATE {0} SET {1}={2}, URL=(URL + '|Importado:{3}') where UUID='{4}' {5}", "SATProcessCFDI", "Imported", (EstatusImportacion == true) ? 1 : 0, Funciones.sqlEscape(Mensaje), Funciones.sqlEscape(UUIDACT), "\n") +
                    string.Format("  COMMIT TRANSACTION {0}", "\n") +
                    string.Format("END TRY {0}", "\n") +
                    string.Format("BEGIN CATCH {0}", "\n") +
                    string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                    string.Format("END CATCH {0}", "\n");

                // Errors that the T-SQL CATCH handles are rolled back and not raised again.
                // Exceptions on the C# side are caught below and not passed on, so the caller gets
                // no sign of the outcome.
                SqlHelper.ExecuteNonQuery(strSql, ConnectionString);
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Actualiza el estatus de un registro del control de importacion
        /// </summary>
        private void UpdateSATProcess(int EstatusImportacion)
        {

            try
            {
                string strSql;

                // Writes the given value straight into ImportFinished for the session's row. The
                // value is not range-checked here.
                strSql =
                    string.Empty +
                    string.Format("BEGIN TRY {0}", "\n") +
                    string.Format("  BEGIN TRANSACTION {0}", "\n") +
                    string.Format("    UPDATE {0} SET {1}={2} where {3}={4} {5}", "SATProcess", "ImportFinished", EstatusImportacion, "ProcessId", SesionId, "\n") +
                    string.Format("  COMMIT TRANSACTION {0}", "\n") +
                    string.Format("END TRY {0}", "\n") +
                    string.Format("BEGIN CATCH {0}", "\n") +
                    string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                    string.Format("END CATCH {0}", "\n");

                SqlHelper.ExecuteNonQuery(strSql, ConnectionString);
            }
            catch (Exception ex)
            {
                // Only failures that reach the client arrive here, because the CATCH in the batch
                // handles statement errors. They are rethrown with a prefixed message, and the
                // original exception is not attached.
                throw new Exception(String.Format("UpdateSATProcess: {0}", ex.Message));
            }

        }

        /// <summary>
        /// T chooses the column pair. 0 means ImportFinished with RetryImport, and any other value
        /// means ImportFinished2 with RetryImportReceived.
        /// </summary>
        private void UpdateImportSATProcess(int EstatusImportacion, int T, string ErrorMessage)
        {
            try
            {

                string Sqlset;
                string SqlReset;

                Sqlset = (T == 0) ? "ImportFinished" : "ImportFinished2";
                SqlReset = (T == 0) ? "RetryImport" : "RetryImportReceived";

                string strSql = string.Empty;
                    strSql += string.Format("BEGIN TRY {0}", "\n");
                    strSql += string.Format("  BEGIN TRANSACTION {0}", "\n");
                // With no error message, the status is set and the retry column is reset to 0
                // unconditionally. With a message, only its presence decides the branch, and its
                // text is not written.
                if (ErrorMessage == null || ErrorMessage == string.Empty)
                {
                    strSql += string.Format("    UPDATE {0} SET {1}={2}, {6}=0 where {3}={4} {5}", "SATProcess", Sqlset, EstatusImportacion, "ProcessId", SesionId, "\n", SqlReset);
                }
                else
                {
                    strSql += string.Format("  DECLARE @SEARCH AS BIT {0}", "\n");
                    strSql += string.Format("  DECLARE @DOWNLOAD AS BIT {0}", "\n");
                    strSql += string.Format("  DECLARE @COMMENTS AS NVARCHAR(4000) {0}", "\n");
                    // When no SATProcess row matches, the variables stay NULL, the IF fails, and
                    // the ELSE update finds no row, so nothing changes.
                    strSql += string.Format("  SELECT TOP 1 @SEARCH = SearchFinished, @DOWNLOAD=DownloadFinished, @COMMENTS=Comments FROM {0} WHERE ProcessId = {1} {2} ", "SATProcess", SesionId, "\n");
                    // Example: T = 1, ErrorMessage "timeout", SearchFinished = 1, DownloadFinished
                    // = 1 and Comments NULL. Here only ImportFinished2 is set, and
                    // RetryImportReceived keeps its value. If either flag is 0 or Comments has
                    // text, RetryImportReceived is also set to 0.
                    strSql += string.Format("  IF @SEARCH=1 AND @DOWNLOAD=1 AND ISNULL(@COMMENTS,'')='' BEGIN {0}", "\n");
                    strSql += string.Format("      UPDATE {0} SET {1}={2} where {3}={4} {5}", "SATProcess", Sqlset, EstatusImportacion, "ProcessId", SesionId, "\n");
                    strSql += string.Format("  END ELSE BEGIN {0}", "\n");
                    strSql += string.Format("      UPDATE {0} SET {1}={2}, {6}=0 where {3}={4} {5}", "SATProcess", Sqlset, EstatusImportacion, "ProcessId", SesionId, "\n", SqlReset);
                    strSql += string.Format("  END {0}", "\n");
                }
                    strSql += string.Format("  COMMIT TRANSACTION {0}", "\n");
                    strSql += string.Format("END TRY {0}", "\n");
                    strSql += string.Format("BEGIN CATCH {0}", "\n");
                    strSql += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                    strSql += string.Format("END CATCH {0}", "\n");

                SqlHelper.ExecuteNonQuery(strSql, ConnectionString);
            }
            catch (Exception ex)
            {
                // The message uses the same "UpdateSATProcess:" prefix as the method above, so
                // both report failures under one label.
                throw new Exception(String.Format("UpdateSATProcess: {0}", ex.Message));
            }
        }

        public void UpdatagMaestraCancelado()
        {
            try
            {
                string strSql = string.Empty;

                // The master table's real name is resolved through gMaestraDAl rather than written
                // here.
                string TablaCFDISAT = gMaestraDAl.GetHeaderTableName("gMaestraSAT");
                string FechaConFiltro = "";

                // Only the exact text "Fecha de Facturación", accent included, selects the invoice
                // date column. Any other TipoFecha value falls back to FechaTimbradoSAT.
                if (ConfGeneralInfo.TipoFecha == "Fecha de Facturación")
                {
                    FechaConFiltro = "FechaFacturacionSAT";
                }
                else
                {
                    FechaConFiltro = "FechaTimbradoSAT";
                }

                // The batch reads the session's InitialDate and FinalDate. It then marks as
                // cancelled every master row whose chosen date lies in that range and whose UUID
                // belongs to one of the session's SATProcessCFDI rows with Cancelled = 1. DATEADD
                // with DATEDIFF against day 0 cuts each value to midnight, so the range is
                // inclusive by whole days: a row stamped at 18:30 on FinalDate still matches.
                // FechaCambioEstatusSAT is filled only when NULL, which keeps the first change
                // time, taken from the client clock.
                strSql = 
                    string.Empty + 
                    string.Format("BEGIN TRY {0}", "\n") +
                    string.Format("  BEGIN TRANSACTION {0}", "\n") +
                    string.Format("      DECLARE @FHAINI DATE {0}", "\n") +
                    string.Format("      DECLARE @FHAFINAL DATE {0}", "\n") +
                    string.Format("      SELECT @FHAINI=InitialDate,@FHAFINAL=FinalDate FROM SATProcess WHERE ProcessId={0} {1}", SesionId, "\n") +
                    string.Format("      UPDATE {0} SET CanceladoSAT=1,InformacionSAT='Cancelado', FechaCambioEstatusSAT = case when FechaCambioEstatusSAT is null then '{4}' else FechaCambioEstatusSAT end WHERE (dateadd(DD,DATEDIFF(DD,0,{1}),0) BETWEEN dateadd(DD,DATEDIFF(DD,0,@FHAINI),0) AND dateadd(DD,DATEDIFF(DD,0,@FHAFINAL),0) ) AND (UUIDSAT IN (select UUID from SATProcessCFDI where {2}={3} AND Cancelled=1)) {5}", TablaCFDISAT, FechaConFiltro, "SessionId", SesionId, System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"), "\n") +
                    string.Format("  COMMIT TRANSACTION {0}", "\n") +
                    string.Format("END TRY {0}", "\n") +
                    string.Format("BEGIN CATCH {0}", "\n") +
                    string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                    string.Format("END CATCH {0}", "\n");

                SqlHelper.ExecuteNonQuery(strSql, ConnectionString);
            }
            catch (Exception ex)
            {
            }
        }

        public void UpdatagMaestraCancelado(string UUIDs)
        {
            try
            {
                // UUIDs is a comma-separated list. Null, empty, or a list that reduces to no
                // entries returns without touching the database.
                if (UUIDs == null || UUIDs == string.Empty)
                    return;
                string listaUUIDs = ListaUUIDsSql(UUIDs);
                if (listaUUIDs == string.Empty)
                    return;
                string strSql = string.Empty;

                string FechaConFiltro = "";
                if (ConfGeneralInfo.TipoFecha == "Fecha de Facturación")
                {
                    FechaConFiltro = "FechaFacturacionSAT";
                }
                else
                {
                    FechaConFiltro = "FechaTimbradoSAT";
                }

                // This overload matches on the UUID list alone, with no session or date-range
                // filter. It writes to the table named gMaestraSat here instead of going through
                // GetHeaderTableName.
                strSql =
                    string.Empty +
                    string.Format("BEGIN TRY {0}", "\n") +
                    string.Format("  BEGIN TRANSACTION {0}", "\n") +
                    string.Format("      UPDATE {0} SET CanceladoSAT=1,InformacionSAT='Cancelado', FechaCambioEstatusSAT = case when FechaCambioEstatusSAT is null then '{4}' else FechaCambioEstatusSAT end WHERE UUIDSAT IN ({5}) {3}", "gMaestraSat", FechaConFiltro, SesionId, "\n", System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"), listaUUIDs) +
                    string.Format("  COMMIT TRANSACTION {0}", "\n") +
                    string.Format("END TRY {0}", "\n") +
                    string.Format("BEGIN CATCH {0}", "\n") +
                    string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                    string.Format("END CATCH {0}", "\n");


                SqlHelper.ExecuteNonQuery(strSql, ConnectionString);
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Splits on commas, trims spaces and single quotes, drops empty pieces, then escapes and
        /// quotes each piece. Example: " 'A', B ,," gives the pieces "'A'", "B", "" and "", which
        /// turn into "'A','B'".
        /// </summary>
        private static string ListaUUIDsSql(string UUIDs)
        {
            return string.Join(",", UUIDs.Split(',')
                .Select(u => u.Trim().Trim('\'').Trim())
                .Where(u => u != string.Empty)
                .Select(u => "'" + Funciones.sqlEscape(u) + "'"));
        }

        /// <summary>
        /// Each entry holds the UUID at index 0 and an optional cancellation date at index 1. One
        /// UPDATE per entry goes into a single transaction, so an error in any statement rolls back
        /// all of them.
        /// </summary>
        public void UpdatagMaestraCancelado(List<string[]> UUIDs)
        {
            try
            {
                // An empty list returns early. An entry that is an empty array throws at ss[0]
                // before anything is sent, and the catch below then ends the call with no updates.
                if (UUIDs == null || UUIDs.Count < 1)
                    return;
                string strSql = string.Empty;

                string FechaConFiltro = "";
                if (ConfGeneralInfo.TipoFecha == "Fecha de Facturación")
                {
                    FechaConFiltro = "FechaFacturacionSAT";
                }
                else
                {
                    FechaConFiltro = "FechaTimbradoSAT";
                }

                // sqlFechaCancelacion is set again for every entry, so a date from one entry never
                // carries over to the next.
                string sqlFechaCancelacion = string.Empty;
                string TablaCFDISAT = gMaestraDAl.GetHeaderTableName("gMaestraSAT");

                strSql =
                    string.Empty +
                    string.Format("BEGIN TRY {0}", "\n") +
                    string.Format("  BEGIN TRANSACTION {0}", "\n");

                    foreach (string[] ss in UUIDs)
                    {
                        // The cancellation date is only written when ss[1] exists and parses
                        // with the current culture. An entry without a usable date is still
                        // marked cancelled, without the date.
                        DateTime fechaCancelacion;
                        sqlFechaCancelacion = (ss.Length < 2 || string.IsNullOrEmpty(ss[1]) || !DateTime.TryParse(ss[1].Trim(), out fechaCancelacion)) ? "" : string.Format(", FechaCancelacionSAT = '{0}'", fechaCancelacion.ToString("yyyy-MM-dd H:mm:ss"));

                        // The escaped UUID is compared with UUIDSAT only. Each statement takes its
                        // own timestamp from the client clock and, as in the other overloads,
                        // keeps the first status-change time.
                        strSql +=
                            string.Format("      UPDATE {0} SET CanceladoSAT=1,InformacionSAT='Cancelado', FechaCambioEstatusSAT = case when FechaCambioEstatusSAT is null then '{4}' else FechaCambioEstatusSAT end {6}  WHERE UUIDSAT='{5}' {3}", TablaCFDISAT, FechaConFiltro, SesionId, "\n", System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"), Funciones.sqlEscape(ss[0]), sqlFechaCancelacion);
                    }

                strSql +=
                    string.Format("  COMMIT TRANSACTION {0}", "\n") +
                    string.Format("END TRY {0}", "\n") +
                    string.Format("BEGIN CATCH {0}", "\n") +
                    string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                    string.Format("END CATCH {0}", "\n");

                SqlHelper.ExecuteNonQuery(strSql, ConnectionString);
            }
            catch (Exception ex)
            {
            }
        }

        #endregion

        #region LOGICA PUEBAS

        /// <summary>
        /// Calls IsXmlValid 150,000 times on one fixed file, ignores every result, and shows a
        /// message box when it is done.
        /// </summary>
        public void test_fileValid()
        {
            for (int i = 0; i < 150000; i++)
            {
                string xmlPath = @"C:\Users\usuario1\Desktop\IO\Entradas\AuditaNET\test\nominas\D51B40D8-0CDA-4DDE-B09E-028C6D92FC5C.xml";
                IsXmlValid(xmlPath);
            }
            MessageBox.Show("fin");
        }

        /// <summary>
        /// Runs the parsing chain on one fixed file and saves nothing. CLS_IoXML_BAL checks the
        /// file and reads its text, the same file is loaded as a CFDI 3.3 object, and header data,
        /// taxes and payments are extracted. Table names are then resolved and a comprobante object
        /// is built from both results.
        /// </summary>
        public void testfilexml()
        {
            string filename = "";
            filename = @"C:\Users\usuario2\Desktop\Prueba Import XMl\P\08AABC5F-A552-4509-8C49-91F6864D995B.xml";

            CLS_BitacoraInfo bitacora = new CLS_BitacoraInfo();


            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL companiaBL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo cia = companiaBL.GetCompaniaInfo();


            LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante cfdi = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante();
            CLS_gMaestraInfo maestraInfo = new CLS_gMaestraInfo();
            CLS_IoXML_BAL ioxml = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_IoXML_BAL();
            ioxml.FacturakInfo = cia;
            ioxml.IsValid(filename);//verificación de archivo valido

            maestraInfo.XML = ioxml.ReadTextFile(filename);
            cfdi = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(filename);

            maestraInfo = ioxml.GetXMLInfo3_3(maestraInfo, cfdi, bitacora);

            ioxml.GetImpuestosTrasladados();
            ioxml.GetImpuestosRetenidos();
            ioxml.GetPagos();


            string tablaH = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosTraslados");
            string tablaD = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosRetenciones");

            string tablaH_CPago = gMaestraDAl.GetHeaderTableName("gComprobanteSATENC");
            string tablaD_CPago = gMaestraDAl.GetDetailTableName("gComprobanteSATENC");

            string tablaH_CPagoPagoSAT = gMaestraDAl.GetHeaderTableName("ComplementosPagosPagoSAT");
            string tablaH_CPagoPagoDoctoR = gMaestraDAl.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
            string tablaH_CPagoPagoImpuestos = gMaestraDAl.GetHeaderTableName("ComplementosPagosImpuestosSAT");
            string tablaH_CPagoPagoRetencion = gMaestraDAl.GetHeaderTableName("ComplementosPagosRetencionSAT");
            string tablaH_CPagoPagoTraslado = gMaestraDAl.GetHeaderTableName("ComplementosPagosTrasladoSAT");

            string tablaEncabezadoReciboNomina = gMaestraDAl.GetHeaderTableName("gRecibosSAT");

            CLS_ReciboSAT_BAL reciboSAT = new CLS_ReciboSAT_BAL();
            LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante cfdiNomina = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();
            NominaEntity nomina = new NominaEntity();

            CLS_gComprobanteInfo gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(null, maestraInfo, 0);
            gComprobanteInfo = new CLS_IoXMLBAL().CreategComprobanteObject3_3(gComprobanteInfo, cfdi, filename);

            string uuid = maestraInfo.uuid;
            LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante cfdiRecibo = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();

            /* Recibo de nómina */
            if (maestraInfo.Origen == "Recibos de Nómina")
            {
                // For payroll receipts, the 3.3 data are copied field by field into a 3.2
                // Comprobante. CreateNomina12Object3_3 receives that object together with a
                // DataSet read from the same file.
                cfdiNomina.Complemento = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteComplemento();
                cfdiNomina.Complemento.Any = cfdi.Complemento.Any;

                cfdiNomina.Emisor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteEmisor();
                cfdiNomina.Emisor.rfc = cfdi.Emisor.Rfc;
                cfdiNomina.Emisor.nombre = cfdi.Emisor.Nombre;

                cfdiNomina.Receptor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteReceptor();
                cfdiNomina.Receptor.rfc = cfdi.Receptor.Rfc;
                cfdiNomina.Receptor.nombre = cfdi.Receptor.Nombre;
                cfdiNomina.Receptor.Domicilio = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.t_Ubicacion();
                cfdiNomina.Receptor.Domicilio.calle = "";
                cfdiNomina.Receptor.Domicilio.noExterior = "";
                cfdiNomina.Receptor.Domicilio.noInterior = "";
                cfdiNomina.Receptor.Domicilio.referencia = "";
                cfdiNomina.Receptor.Domicilio.colonia = "";
                cfdiNomina.Receptor.Domicilio.localidad = "";
                cfdiNomina.Receptor.Domicilio.municipio = "";
                cfdiNomina.Receptor.Domicilio.estado = "";
                cfdiNomina.Receptor.Domicilio.pais = "";
                cfdiNomina.Receptor.Domicilio.codigoPostal = "";

                cfdiNomina.serie = cfdi.Serie;
                cfdiNomina.folio = cfdi.Folio;
                cfdiNomina.Moneda = cfdi.Moneda;
                // TipoCambio is a string in the 3.2 type, so the 3.3 value is turned into text
                // with ToString under the current culture.
                cfdiNomina.TipoCambio = cfdi.TipoCambio.ToString();
                cfdiNomina.metodoDePago = cfdi.MetodoPago;
                cfdiNomina.condicionesDePago = cfdi.CondicionesDePago;
                cfdiNomina.formaDePago = cfdi.FormaPago;
                cfdiNomina.subTotal = cfdi.SubTotal;
                cfdiNomina.total = cfdi.Total;

                cfdiNomina.Conceptos = new List<LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto>();
                DataSet ds;

                foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto concepto in cfdi.Conceptos)
                {
                    LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto conceptoNomina = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto();
                    conceptoNomina.cantidad = concepto.Cantidad;
                    conceptoNomina.descripcion = concepto.Descripcion;
                    conceptoNomina.importe = concepto.Importe;
                    conceptoNomina.noIdentificacion = concepto.NoIdentificacion;
                    // The 3.3 unit key ClaveUnidad fills the 3.2 unidad field.
                    conceptoNomina.unidad = concepto.ClaveUnidad;
                    conceptoNomina.valorUnitario = concepto.ValorUnitario;
                    cfdiNomina.Conceptos.Add(conceptoNomina);
                }
                // Indexing [0] requires the CFDI to have at least one concept, or this line
                // throws.
                cfdiNomina.Conceptos[0].descripcion = cfdi.Conceptos[0].Descripcion;

                ds = new DataSet();
                // The file is read a second time into a DataSet, separate from the Comprobante
                // objects built above.
                ds.ReadXml(filename);
                reciboSAT.CreateNomina12Object3_3(ds, cfdiNomina);
            }
            /* END * Recibo de nómina */

            CLS_gMaestraSAT_DAL maestraSATDal = new CLS_gMaestraSAT_DAL();
        }

        #endregion

        #endregion

        #endregion
    }
}
