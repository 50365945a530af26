/*
 * Imports electronic invoice (CFDI) XML stored in the gmaestrasat table into master-data books:
 * clients, suppliers, employees, products, supplier products, payroll concepts and tax lines, plus
 * optional invoice detail lines. The order is fixed. GetData fills dtCFDIs, then ProcessCFDIs runs
 * ReadXML on each row. ReadXML appends rows to per-book DataTables it creates on demand and
 * registers each book in dtBooks. ImportData then moves each registered book through a session
 * temp table and a stored procedure, and clears all that state. Progress and results reach the
 * caller only through CallBack events. ExecuteAuto alternates the load and process steps.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using ComprobanteConcepto = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto;
using ComprobanteImpuestosRetencion =
 LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteImpuestosRetencion;
using ComprobanteImpuestosTraslado =
 LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteImpuestosTraslado;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    /// <summary>
    /// Holds state between calls, so a single instance must see GetData, then ProcessCFDIs, in that
    /// order; ImportData is normally reached through ProcessCFDIs.
    /// </summary>
    public class CLS_UtilImport
    {
        #region Atributos

        /// <summary>
        /// Client rows taken from the receiver of invoices the company issued; created on first use
        /// in ReadXML and deduplicated by RFC before import.
        /// </summary>
        private DataTable dtClient;
        /// <summary>
        /// Supplier rows taken from the issuer of invoices the company received; deduplicated by
        /// RFC before import.
        /// </summary>
        private DataTable dtSupplier;
        /// <summary>
        /// Employee rows read from payroll receipts; deduplicated by NumEmpleado before import.
        /// </summary>
        private DataTable dtEmployee;
        /// <summary>
        /// Product rows from the concepts of invoices the company issued; deduplicated by Clave
        /// before import.
        /// </summary>
        private DataTable dtProduct;
        /// <summary>
        /// Supplier product rows from the concepts of received invoices; deduplicated by the pair
        /// Clave and RFCProveedor.
        /// </summary>
        private DataTable dtSupplierProduct;
        /// <summary>
        /// Payroll concept rows (perceptions, overtime, deductions, incapacities); deduplicated by
        /// the pair Clave and CodigoProducto.
        /// </summary>
        private DataTable dtEmployeeConcept;
        /// <summary>
        /// Transferred tax lines, one per tax element, keyed to the invoice by IdComprobante;
        /// imported without deduplication.
        /// </summary>
        private DataTable dtTaxesTras;
        /// <summary>
        /// Withheld tax lines, filled like dtTaxesTras and likewise imported without deduplication.
        /// </summary>
        private DataTable dtTaxesRet;
        /// <summary>
        /// Registry of books to import, one row per book with its temp table name, field list, key
        /// fields and overwrite flag; Book is the primary key so rows can be found by name.
        /// </summary>
        private DataTable dtBooks;
        private string RFCCompany = string.Empty;
        /// <summary>
        /// Bookkeeping columns removed from every header table before rows are added;
        /// DataColumnCollection.Remove throws if any of these names is missing from a book's
        /// header.
        /// </summary>
        private string[] colsDefault = new[]
            { "CVE_ENC", "CVE_BLOQ", "NUM_DOC", "FHA_ALTA", "FHA_CAMBIO", "USUARIO", "ULTIMOUSR", "ACTUALIZADO", "NUMDOCPADRE", "BLQPADRE", "CONT_ENC" };

        /// <summary>
        /// Kept only so the per-row progress message can show the requested date range.
        /// </summary>
        private DateTime InitialDate;
        private DateTime FinalDate;
        /// <summary>
        /// Used to read the CFDI version from the raw XML before choosing which model to
        /// deserialize.
        /// </summary>
        private CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();

        #endregion


        #region Propiedades

        /// <summary>
        /// Receives every UI notification (grid loads, enable/disable, messages, next step); must
        /// be assigned before GetData, ProcessCFDIs, ImportData or ExecuteAuto, since each calls it
        /// unguarded.
        /// </summary>
        public CLS_BackgroundCallBack CallBack { get; set; }
        /// <summary>
        /// Each Import flag makes ReadXML create and register its book on the first processed
        /// invoice and add matching rows from then on.
        /// </summary>
        public bool ImportTaxes { get; set; }
        public bool ImportClient { get; set; }
        public bool ImportSupplier { get; set; }
        public bool ImportEmployee { get; set; }
        public bool ImportProduct { get; set; }
        public bool ImportSupplierProduct { get; set; }
        public bool ImportEmployeeConcept { get; set; }
        public bool ImportConcept { get; set; }
        /// <summary>
        /// Its Rfc is the reference GetOrigen compares against the issuer and receiver RFCs to
        /// classify each invoice.
        /// </summary>
        public CLS_CompaniaInfo CompanyInfo { get; set; }
        /// <summary>
        /// Rows with columns Id, UUID, Fecha, XML and Resultado; null means nothing has been
        /// loaded, which ProcessCFDIs reports instead of processing.
        /// </summary>
        public DataTable dtCFDIs { get; set; }
        /// <summary>
        /// Either "LOADDATA" or "PROCESSCFDIS"; any other value makes ExecuteAuto do nothing.
        /// </summary>
        public string AUTOStep { get; set; }
        /// <summary>
        /// Numeric suffix that selects the DBENC and DBDET tables used when ImportConcept writes
        /// invoice detail lines.
        /// </summary>
        public int Concept_CVE_BLOQ { get; set; }

        #endregion


        #region Constructores

        /// <summary>
        /// Loads the company info at construction and prepares an empty dtBooks registry;
        /// CompanyInfo can still be replaced afterward, and GetOrigen reads whatever value is
        /// current.
        /// </summary>
        public CLS_UtilImport()
        {
            if (CompanyInfo == null)
            {
                CompanyInfo = new CLS_CompaniaBAL().GetCompaniaInfo();
            }

            InicializeDtBooks();
        }

        #endregion


        #region Metodos

        /// <summary>
        /// Loads candidate invoices into dtCFDIs and shows them, disabling the UI while the query
        /// runs. With UUIDs empty the date range applies; otherwise only the listed UUIDs are
        /// fetched and the dates are used only for later messages.
        /// </summary>
        public void GetData(DateTime _InitialDate, DateTime _FinalDate, string UUIDs)
        {
            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "CHANGEENABLED", BoolValue = false });
            InitialDate = _InitialDate;
            FinalDate = _FinalDate;
            // Clearing the grid first keeps the previous result from staying on screen during a
            // query that may run up to 1800 seconds.
            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = null });
            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "WAITGRID" });
            // The lower bound is midnight and the upper bound is 23:59:59, so BETWEEN covers both
            // whole days inclusively; for example, two equal dates select that single day.
            var InitDate = new DateTime(InitialDate.Year, InitialDate.Month, InitialDate.Day, 0, 0, 0);
            var FinalDate1 = new DateTime(FinalDate.Year, FinalDate.Month, FinalDate.Day, 23, 59, 59);
            var sql = string.Format("select num_doc as [Id], uuidsat as [UUID], fechafacturacionsat as [Fecha], xmlsat as [XML], '' as [Resultado] from gmaestrasat where num_doc>0 and fechafacturacionsat between '{0}' and '{1}'", InitDate.ToString("yyyy-MM-dd H:mm:ss"), FinalDate1.ToString("yyyy-MM-dd H:mm:ss"));
            if (!string.IsNullOrEmpty(UUIDs))
            {
                // Accepts a comma-separated list with optional spaces and single quotes, so "'A',
                // 'B'" yields A and B; empty pieces between commas are dropped.
                var uuidList = UUIDs.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries)
                    .Select(u => u.Trim().Trim('\'').Trim())
                    .ToList();
                // One parameter per UUID (@uuid0, @uuid1, ...) so the values are sent as command
                // parameters rather than pasted into the IN list.
                var paramNames = uuidList.Select((u, i) => "@uuid" + i).ToList();
                sql = string.Format("select num_doc as [Id], uuidsat as [UUID], fechafacturacionsat as [Fecha], xmlsat as [XML], '' as [Resultado] from gmaestrasat where num_doc>0 and uuidsat in ({0})", string.Join(",", paramNames));

                var dtResult = new DataTable();
                using (var connection = new SqlConnection(CONFIG.CONN_STRING_BOOK))
                using (var command = new SqlCommand(sql, connection))
                {
                    command.CommandTimeout = 1800;
                    for (var i = 0; i < uuidList.Count; i++)
                    {
                        command.Parameters.AddWithValue(paramNames[i], uuidList[i]);
                    }

                    using (var adapter = new SqlDataAdapter(command))
                    {
                        adapter.Fill(dtResult);
                    }
                }

                // The query result replaces dtCFDIs entirely; any earlier result is discarded.
                dtCFDIs = dtResult;
            }
            else
            {
                dtCFDIs = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_BOOK, 1800);
            }
            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = dtCFDIs });
            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "NOWAITGRID" });
            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "CHANGEENABLED", BoolValue = true });
        }

        /// <summary>
        /// Runs ReadXML over every loaded invoice, builds a result grid with one message per
        /// invoice, then calls ImportData for everything gathered and reports the combined outcome.
        /// Invoices that fail still appear in the grid with their error text, and processing
        /// continues with the next one.
        /// </summary>
        public void ProcessCFDIs()
        {
            if (dtCFDIs != null)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "CHANGEENABLED", BoolValue = false });

                var xml = string.Empty;
                var msg = string.Empty;

                StreamReader reader;

                // Clone copies only the schema, so dtProcess starts empty and gets one row per
                // source row; the XML column is never copied, keeping the result grid light.
                var dtProcess = dtCFDIs.Clone();
                var cont = 0;
                foreach (DataRow rw in dtCFDIs.Rows)
                {
                    // The progress text is "<range> - n de total [UUID]", for example "... - 3 de
                    // 10 [uuid]" for the third of ten rows.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "PROGRAMMESSAGE",
                        MssgGral = string.Format("{3} - {1} de {2} [{0}]", rw["UUID"].ToString(), ++cont, dtCFDIs.Rows.Count
                            , string.Format("{0} a {1}", InitialDate.ToShortDateString(), FinalDate.ToShortDateString()))
                    });

                    var _rw = dtProcess.NewRow();
                    _rw["Id"] = rw["Id"];
                    _rw["UUID"] = rw["UUID"];
                    _rw["Fecha"] = rw["Fecha"];

                    try
                    {
                        if (rw["XML"] != DBNull.Value && !string.IsNullOrWhiteSpace(rw["XML"].ToString()))
                        {
                            xml = rw["XML"].ToString();
                            // Removes whitespace between tags, so "</a>\n  <b>" becomes "</a><b>",
                            // before the XML is deserialized.
                            xml = Regex.Replace(xml, @">\s+<", "><");

                            // Round-trips the string through UTF-8 bytes and a reader, which
                            // returns the same text; the result is what ReadXML receives.
                            using (reader = new StreamReader(new MemoryStream(Encoding.UTF8.GetBytes(xml ?? "")), Encoding.UTF8))
                            {
                                xml = reader.ReadToEnd();
                                reader.Close();
                            }

                            // ReadXML signals success with an empty string; any other text is
                            // rethrown so the catch below and the success path both set msg.
                            msg = ReadXML(xml, Convert.ToInt32(_rw["Id"].ToString()));
                            if (string.IsNullOrEmpty(msg))
                            {
                                msg = "OK";
                            }
                            else
                            {
                                throw new Exception(msg);
                            }
                        }
                        else
                        {
                            msg = "No tiene XML";
                        }
                    }
                    catch (Exception ex)
                    {
                        msg = ex.Message;
                    }
                    finally
                    {
                        // Runs on every path, so each source row yields exactly one result row;
                        // resetting xml and msg keeps values from leaking to the next iteration.
                        _rw["Resultado"] = msg;
                        dtProcess.Rows.Add(_rw);
                        xml = string.Empty;
                        msg = string.Empty;
                    }
                }

                // Imports everything ReadXML accumulated across all invoices in one pass; the
                // result is the joined error messages of failed books, or empty.
                var result = ImportData();
                var MsgFinal = string.IsNullOrEmpty(result) ? "Proceso finalizado correctamente" : string.Format("Proceso finalizado: {0}", result);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWMSSG", MssgGral = MsgFinal });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = dtProcess });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "CHANGEENABLED", BoolValue = true });
            }
            else
            {
                // Reached when GetData has not run, or after a previous import set dtCFDIs back to
                // null.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWMSSG", MssgGral = "Primero debe consultar los comprobantes, clic el botón Buscar." });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = null });
            }
        }

        /// <summary>
        /// Imports each registered book on its own connection. Each book gets a temp table created
        /// from its template, receives the book's rows and is applied by SP_BulkInsertToTables. A
        /// failure in one book is recorded and the loop moves on. Returns failures as
        /// "message|message|", or empty when all succeed. If dtBooks is null nothing is done and no
        /// state is reset.
        /// </summary>
        public string ImportData()
        {
            var msg = string.Empty;
            if (dtBooks != null)
            {
                SqlConnection connection;
                foreach (DataRow rw in dtBooks.Rows)
                {
                    // A fresh connection per book matters: the temp table name starts with "#", so
                    // SQL Server makes it a local temporary table visible only to this session.
                    // Creating, filling and applying it must therefore all use this same
                    // connection.
                    connection = new SqlConnection(CONFIG.CONN_STRING_BOOK);

                    try
                    {
                        connection.Open();

                        CallBack.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "PROGRAMMESSAGE",
                            MssgGral = string.Format("Procesando Book [{0}]", rw["Book"].ToString())
                        });

                        //Creamos la tabla temporal
                        CreateBookTemp(rw["Book"].ToString(), rw["TableTemp"].ToString(), ref connection);

                        //Cargamos la información a la tabla temporal
                        var resultado = CLS_SATProcess_DAL.InsertTable(GetDataTempByBookName(rw["Book"].ToString()), rw["TableTemp"].ToString(), ref connection);
                        if (string.IsNullOrEmpty(resultado))
                        {
                            //Aplicando la información al book correspondiente
                            DataTable dt_res = SqlHelper.ExecuteDatatable(string.Format("EXEC [dbo].[{0}] '{1}', '{2}', '{3}', '{4}', '{5}', {6}",
                                "SP_BulkInsertToTables",
                                gUsuario.Iniciales,
                                rw["TableTemp"].ToString(),
                                rw["Book"].ToString(),
                                rw["Fields"].ToString(),
                                rw["FieldsKey"].ToString(),
                                rw["Overwrite"]
                            ), connection);

                            // The procedure reports failure as text in the first cell of its
                            // result; any non-empty value there is turned into this book's error.
                            if (dt_res != null && dt_res.Rows.Count > 0 && dt_res.Rows[0][0] != DBNull.Value && !string.IsNullOrEmpty(dt_res.Rows[0][0].ToString()))
                            {
                                throw new Exception(dt_res.Rows[0][0].ToString());

                            }
                        }
                        else
                        {
                            throw new Exception(resultado);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Errors are accumulated rather than rethrown, so later books are still
                        // attempted; each message ends with "|".
                        msg = msg + string.Format("{0}|", ex.Message);
                    }
                    finally
                    {
                        connection.Close();
                        connection.Dispose();
                    }
                }
                // Clears every accumulated table and the registry whether or not books failed, so
                // a new run must call GetData again and ReadXML starts new tables and registers
                // books anew.
                dtCFDIs = null;
                dtBooks = null;
                dtClient = null;
                dtSupplier = null;
                dtEmployee = null;
                dtProduct = null;
                dtSupplierProduct = null;
                dtEmployeeConcept = null;
                dtTaxesTras = null;
                dtTaxesRet = null;
            }


            return msg;
        }

        /// <summary>
        /// Performs one automatic step and names the next in a NEXTSTEP event ("LOADDATA" leads to
        /// "PROCESSCFDIS" and back); the caller is expected to set AUTOStep from that value and
        /// call again.
        /// </summary>
        public void ExecuteAuto(DateTime _InitialDate, DateTime _FinalDate)
        {
            switch (AUTOStep)
            {
                case "LOADDATA":
                    // Passes an empty UUID list so the load always uses the date range.
                    GetData(_InitialDate, _FinalDate, string.Empty);
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "NEXTSTEP", StrValue = "PROCESSCFDIS" });
                    break;
                case "PROCESSCFDIS":
                    ProcessCFDIs();
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "NEXTSTEP", StrValue = "LOADDATA" });
                    break;
            }
        }

        #region Lectura XML CFDI
        /// <summary>
        /// Classifies an invoice by checking, in order: a payroll complement, then the company as
        /// issuer ("Clientes"), then the company as receiver ("Proveedores"). An invoice both
        /// issued and received by the company is classified as "Clientes". RFC comparisons are
        /// exact string matches.
        /// </summary>
        private string GetOrigen(List<XmlElement> Any, string rfcEmisor, string rfcReceptor)
        {
            string origen = string.Empty;
            // The element name is compared upper-cased, so "nomina12:Nomina" also matches; a
            // payroll complement wins over both RFC checks.
            if (Any.ToList().Exists(x => x.Name.ToUpper() == "NOMINA12:NOMINA"))
                origen = "Recibos de Nómina";

            if (string.IsNullOrEmpty(origen))
            {
                if (rfcEmisor == CompanyInfo.Rfc)
                    origen = "Clientes";
            }
            if (string.IsNullOrEmpty(origen))
            {
                if (rfcReceptor == CompanyInfo.Rfc)
                    origen = "Proveedores";
            }

            // An invoice with no payroll complement where neither RFC is the company's is rejected
            // with an exception, which ReadXML turns into its error text.
            if (string.IsNullOrEmpty(origen))
                throw new Exception("El comprobante no a esta empresa");

            // A payroll receipt is accepted only when the company is its issuer, even though the
            // complement alone decided its origin.
            if (origen == "Recibos de Nómina" && CompanyInfo.Rfc != rfcEmisor)
                throw new Exception("El comprobante no pertenece a esta empresa");

            return origen;
        }

        /// <summary>
        /// Parses one CFDI, classifies it with GetOrigen and appends rows to every enabled book;
        /// tax lines and invoice detail lines use Num_Doc, the invoice's Id. Returns empty on
        /// success or "ReadXML: &lt;message&gt;" on any exception. Rows already added to earlier
        /// books before a failure stay in their tables.
        /// </summary>
        public string ReadXML(string XMLString, int Num_Doc)
        {
            try
            {
                var comprobante33 = new Comprobante();
                var comprobante32 = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();

                var version = gMaestraBAL.GetVersionComprobante(XMLString);
                // Only the exact string "3.3" selects the 3.3 model; every other version,
                // including an empty one, is parsed with the 3.2 model.
                var is33 = version == "3.3";

                if (is33)
                {
                    comprobante33 = Comprobante.Deserialize(XMLString);
                }
                else
                {
                    comprobante32 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.Deserialize(XMLString);
                }

                // Complemento, Emisor and Receptor are dereferenced directly, so an invoice
                // missing any of them ends in the catch block with a null reference message.
                var origen = GetOrigen((is33 ? comprobante33.Complemento.Any : comprobante32.Complemento.Any), (is33 ? comprobante33.Emisor.Rfc : comprobante32.Emisor.rfc), (is33 ? comprobante33.Receptor.Rfc : comprobante32.Receptor.rfc));

                if (ImportClient)
                {
                    // The book is created and registered on the first processed invoice while the
                    // flag is set, even if that invoice does not match, so every enabled book is
                    // imported.
                    if (dtClient == null)
                    {
                        dtClient = new CLS_BookDataset("eClient", "1>2").HeaderTable;
                        foreach (string colToRemove in colsDefault)
                        {
                            dtClient.Columns.Remove(colToRemove);
                        }

                        // Clients are matched on RFC and existing records are not overwritten
                        // (overwrite false).
                        AddBookToImport("eClient", new string[] { "RFC" }, false);
                    }

                    // Only invoices the company issued contribute clients, and the client is the
                    // invoice receiver.
                    if (origen == "Clientes")
                    {
                        if (is33)
                        {
                            dtClient.Rows.Add(FillRowClientFrom33(dtClient.NewRow(), comprobante33));
                        }
                        else
                        {
                            dtClient.Rows.Add(FillRowClientFrom32(dtClient.NewRow(), comprobante32));
                        }
                    }
                }

                if (ImportSupplier)
                {
                    if (dtSupplier == null)
                    {
                        dtSupplier = new CLS_BookDataset("eSupplier", "1>2").HeaderTable;
                        foreach (string colToRemove in colsDefault)
                        {
                            dtSupplier.Columns.Remove(colToRemove);
                        }

                        AddBookToImport("eSupplier", new string[] { "RFC" }, false);
                    }

                    // Only invoices the company received contribute suppliers, taken from the
                    // issuer.
                    if (origen == "Proveedores")
                    {
                        if (is33)
                        {
                            dtSupplier.Rows.Add(FillRowSupplierFrom33(dtSupplier.NewRow(), comprobante33));
                        }
                        else
                        {
                            dtSupplier.Rows.Add(FillRowSupplierFrom32(dtSupplier.NewRow(), comprobante32));
                        }
                    }
                }

                if (ImportEmployee)
                {
                    if (dtEmployee == null)
                    {
                        dtEmployee = new CLS_BookDataset("eEmployee", "1>2").HeaderTable;
                        foreach (string colToRemove in colsDefault)
                        {
                            dtEmployee.Columns.Remove(colToRemove);
                        }

                        // Employees are matched on NumEmpleado rather than RFC.
                        AddBookToImport("eEmployee", new string[] { "NumEmpleado" }, false);
                    }

                    if (origen == "Recibos de Nómina")
                    {
                        if (is33)
                        {
                            dtEmployee.Rows.Add(FillRowEmployeeFrom33(dtEmployee.NewRow(), comprobante33));
                        }
                        else
                        {
                            dtEmployee.Rows.Add(FillRowEmployeeFrom32(dtEmployee.NewRow(), comprobante32));
                        }
                    }
                }

                if (ImportProduct)
                {
                    if (dtProduct == null)
                    {
                        dtProduct = new CLS_BookDataset("eProduct", "1>2").HeaderTable;
                        foreach (string colToRemove in colsDefault)
                        {
                            dtProduct.Columns.Remove(colToRemove);
                        }

                        AddBookToImport("eProduct", new string[] { "Clave" }, false);
                    }

                    // Products come only from invoices the company issued.
                    if (origen == "Clientes")
                    {

                        if (is33)
                        {
                            foreach (ComprobanteConcepto concepto in comprobante33.Conceptos)
                            {
                                // For 3.3 invoices, concepts whose ClaveProdServ equals "01010101"
                                // are skipped; the 3.2 branch below has no such filter because
                                // that model has no ClaveProdServ here.
                                if (concepto.ClaveProdServ != "01010101")
                                {
                                    dtProduct.Rows.Add(FillRowProductFrom33(dtProduct.NewRow(), concepto));
                                }
                            }
                        }
                        else
                        {
                            foreach (var concepto in comprobante32.Conceptos)
                            {
                                dtProduct.Rows.Add(FillRowProductFrom32(dtProduct.NewRow(), concepto));
                            }
                        }
                    }
                }

                if (ImportSupplierProduct)
                {
                    if (dtSupplierProduct == null)
                    {
                        dtSupplierProduct = new CLS_BookDataset("eProductSupplier", "1>2").HeaderTable;
                        foreach (string colToRemove in colsDefault)
                        {
                            dtSupplierProduct.Columns.Remove(colToRemove);
                        }

                        // Supplier products are keyed by product code plus supplier RFC, so the
                        // same code from two suppliers gives two records.
                        AddBookToImport("eProductSupplier", new string[] { "Clave", "RFCProveedor" }, false);
                    }

                    if (origen == "Proveedores")
                    {
                        if (is33)
                        {
                            foreach (ComprobanteConcepto concepto in comprobante33.Conceptos)
                            {
                                if (concepto.ClaveProdServ != "01010101")
                                {
                                    dtSupplierProduct.Rows.Add(FillRowProductSupplierFrom33(dtSupplierProduct.NewRow(), concepto, comprobante33));
                                }
                            }
                        }
                        else
                        {
                            foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto concepto in comprobante32.Conceptos)
                            {
                                dtSupplierProduct.Rows.Add(FillRowProductSupplierFrom32(dtSupplierProduct.NewRow(), concepto, comprobante32));
                            }
                        }
                    }
                }

                if (ImportEmployeeConcept)
                {
                    if (dtEmployeeConcept == null)
                    {
                        dtEmployeeConcept = new CLS_BookDataset("eProductTrabajador", "1>2").HeaderTable;
                        foreach (string colToRemove in colsDefault)
                        {
                            dtEmployeeConcept.Columns.Remove(colToRemove);
                        }

                        AddBookToImport("eProductTrabajador", new string[] { "Clave", "CodigoProducto" }, false);
                    }


                    if (origen == "Recibos de Nómina")
                    {
                        if (is33)
                        {
                            // Exactly one of the two models is passed, and the raw XML goes along
                            // because the payroll data is read from it through a DataSet.
                            FillDtEmployeeConceptFrom12(comprobante33, null, XMLString);
                        }
                        else
                        {
                            FillDtEmployeeConceptFrom12(null, comprobante32, XMLString);
                        }
                    }
                }

                // Tax lines are collected from every invoice regardless of origin, and both tax
                // books are registered with overwrite true and keyed by IdComprobante.
                if (ImportTaxes)
                {
                    if (dtTaxesTras == null)
                    {
                        dtTaxesTras = new CLS_BookDataset("Aud_ImpuestosTraslados", "1>2").HeaderTable;
                        foreach (string colToRemove in colsDefault)
                        {
                            dtTaxesTras.Columns.Remove(colToRemove);
                        }

                        AddBookToImport("Aud_ImpuestosTraslados", new string[] { "IdComprobante" }, true);
                    }
                    if (dtTaxesRet == null)
                    {
                        dtTaxesRet = new CLS_BookDataset("Aud_ImpuestosRetenciones", "1>2").HeaderTable;
                        foreach (string colToRemove in colsDefault)
                        {
                            dtTaxesRet.Columns.Remove(colToRemove);
                        }

                        AddBookToImport("Aud_ImpuestosRetenciones", new string[] { "IdComprobante" }, true);
                    }


                    if (is33)
                    {
                        // Missing Impuestos or an absent list simply adds no rows; each traslado
                        // and retención becomes its own row tagged with Num_Doc.
                        if ((comprobante33.Impuestos != null) && (comprobante33.Impuestos.Traslados != null))
                        {
                            foreach (ComprobanteImpuestosTraslado traslado in comprobante33.Impuestos.Traslados)
                            {
                                dtTaxesTras.Rows.Add(FillRowTrasladoFrom33(dtTaxesTras.NewRow(), traslado, Num_Doc));
                            }
                        }
                        if ((comprobante33.Impuestos != null) && (comprobante33.Impuestos.Retenciones != null))
                        {
                            foreach (ComprobanteImpuestosRetencion retencion in comprobante33.Impuestos.Retenciones)
                            {
                                dtTaxesRet.Rows.Add(FillRowRetencionFrom33(dtTaxesRet.NewRow(), retencion, Num_Doc));
                            }
                        }
                    }
                    else
                    {
                        if ((comprobante32.Impuestos != null) && (comprobante32.Impuestos.Traslados != null))
                        {
                            foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosTraslado traslado in comprobante32.Impuestos.Traslados)
                            {
                                dtTaxesTras.Rows.Add(FillRowTrasladoFrom32(dtTaxesTras.NewRow(), traslado, Num_Doc));
                            }
                        }
                        if ((comprobante32.Impuestos != null) && (comprobante32.Impuestos.Retenciones != null))
                        {
                            foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosRetencion retencion in comprobante32.Impuestos.Retenciones)
                            {
                                dtTaxesRet.Rows.Add(FillRowRetencionFrom32(dtTaxesRet.NewRow(), retencion, Num_Doc));
                            }
                        }
                    }
                }

                // Writes the invoice's concepts as detail lines of the DBENC record linked to it
                // through IDGMAESTRASAT. This goes straight to the database, outside the dtBooks
                // import. Nothing is written when no such record exists.
                if (ImportConcept)
                {
                    // Concept_CVE_BLOQ picks the table pair, so a value of 7 reads DBENC7 and
                    // writes DBDET7.
                    var rw = SqlHelper.ExecuteDatatable(string.Format("SELECT C.NUM_DOC FROM DBENC{0} C WHERE C.NUM_DOC>0 AND C.IDGMAESTRASAT={1};", Concept_CVE_BLOQ, Num_Doc), CONFIG.CONN_STRING_BOOK, 900);
                    if (rw != null && rw.Rows.Count > 0 && rw.Rows[0][0] != DBNull.Value && !string.IsNullOrWhiteSpace(rw.Rows[0][0].ToString()))
                    {

                        var Num_DocDBENC = Convert.ToInt32(rw.Rows[0][0].ToString());

                        // Existing detail lines are deleted first, so reprocessing an invoice
                        // replaces its lines rather than duplicating them. Each statement runs
                        // separately, so a failure partway keeps the delete and any lines already
                        // inserted.
                        SqlHelper.ExecuteNonQuery(string.Format("DELETE FROM DBDET{0} WHERE NUM_DOC={1};", Concept_CVE_BLOQ, Num_DocDBENC), CONFIG.CONN_STRING_BOOK, 900);

                        var QueryInsertConcept = string.Empty;
                        QueryInsertConcept += string.Format("INSERT INTO DBDET{0} (CVE_BLOQ,CVE_ENC,NUM_DOC,FHA_ALTA,FHA_CAMBIO,ACTUALIZADO,USUARIO,CONT_DET,", Concept_CVE_BLOQ);
                        QueryInsertConcept += string.Format("Descripcion,noIdentificacion,unidad,ClaveProducto,ClaveProdServ,ClaveUnidad,Cantidad,valorUnitario,Importe,DescuentoConcepto,");
                        QueryInsertConcept += string.Format("TrasladoImpuesto,TrasladoTipoFactor,RetencionImpuesto,RetencionTipoFactor,TrasladoBase,TrasladoTasaoCuota,TrasladoImporte,RetencionBase,RetencionTasaoCuota,RetencionImporte)");
                        QueryInsertConcept += " VALUES (";
                        // NUM_DOC and CVE_ENC both receive the header's NUM_DOC, both dates are
                        // set by getdate(), ACTUALIZADO is null and USUARIO holds the user's
                        // initials with quotes doubled.
                        QueryInsertConcept += string.Format("{0},{1},{2},{3},{4},{5},'{6}',", Concept_CVE_BLOQ, Num_DocDBENC, Num_DocDBENC, "getdate()", "getdate()", "null", EscapeSql(gUsuario.Iniciales));
                        var ContDet = 0;

                        var Descripcion = "";
                        var noIdentificacion = "";
                        var unidad = "";
                        // ClaveProducto is never assigned in either branch, so it is always
                        // written as an empty string.
                        var ClaveProducto = "";
                        var ClaveProdServ = "";
                        var ClaveUnidad = "";
                        decimal Cantidad = 0;
                        decimal valorUnitario = 0;
                        decimal Importe = 0;
                        decimal DescuentoConcepto = 0;
                        var TrasladoImpuesto = "";
                        var TrasladoTipoFactor = "";
                        var RetencionImpuesto = "";
                        var RetencionTipoFactor = "";
                        decimal TrasladoBase = 0;
                        decimal TrasladoTasaoCuota = 0;
                        decimal TrasladoImporte = 0;
                        decimal RetencionBase = 0;
                        decimal RetencionTasaoCuota = 0;
                        decimal RetencionImporte = 0;

                        if (is33)
                        {
                            foreach (var concepto in comprobante33.Conceptos)
                            {
                                Descripcion = concepto.Descripcion;
                                noIdentificacion = concepto.NoIdentificacion;
                                unidad = concepto.Unidad;
                                ClaveProdServ = concepto.ClaveProdServ;
                                ClaveUnidad = concepto.ClaveUnidad;
                                Cantidad = concepto.Cantidad;
                                valorUnitario = concepto.ValorUnitario;
                                Importe = concepto.Importe;
                                DescuentoConcepto = concepto.Descuento;
                                // Tax fields are reset for every concept so a concept without
                                // taxes does not inherit the previous concept's values.
                                TrasladoImpuesto = TrasladoTipoFactor = RetencionImpuesto = RetencionTipoFactor = "";
                                TrasladoBase = TrasladoTasaoCuota = TrasladoImporte = RetencionBase = RetencionTasaoCuota = RetencionImporte = 0;
                                // Only the first traslado and the first retención of each concept
                                // are stored; further tax entries are ignored.
                                if ((concepto.Impuestos != null) && (concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Count > 0))
                                {
                                    TrasladoImpuesto = concepto.Impuestos.Traslados[0].Impuesto.ToString();
                                    // A one-character tax code is left-padded to three digits, so
                                    // "2" becomes "002"; longer codes pass unchanged.
                                    if (TrasladoImpuesto.Length == 1)
                                        TrasladoImpuesto = string.Format("00{0}", concepto.Impuestos.Traslados[0].Impuesto);
                                    TrasladoTipoFactor = concepto.Impuestos.Traslados[0].TipoFactor.ToString();
                                    TrasladoBase = concepto.Impuestos.Traslados[0].Base;
                                    TrasladoTasaoCuota = concepto.Impuestos.Traslados[0].TasaOCuota;
                                    TrasladoImporte = concepto.Impuestos.Traslados[0].Importe;
                                }
                                if ((concepto.Impuestos != null) && (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Count > 0))
                                {
                                    RetencionImpuesto = concepto.Impuestos.Retenciones[0].Impuesto;
                                    RetencionTipoFactor = concepto.Impuestos.Retenciones[0].TipoFactor.ToString();
                                    RetencionBase = concepto.Impuestos.Retenciones[0].Base;
                                    RetencionTasaoCuota = concepto.Impuestos.Retenciones[0].TasaOCuota;
                                    RetencionImporte = concepto.Impuestos.Retenciones[0].Importe;
                                }

                                SqlHelper.ExecuteNonQuery(QueryInsertConcept + string.Format("{0},", ++ContDet)
                                    + string.Format("'{0}','{1}','{2}','{3}','{4}','{5}',", EscapeSql(Descripcion), EscapeSql(noIdentificacion), EscapeSql(unidad), EscapeSql(ClaveProducto), EscapeSql(ClaveProdServ), EscapeSql(ClaveUnidad))
                                    + string.Format("{0},{1},{2},{3},", Cantidad, valorUnitario, Importe, DescuentoConcepto)
                                    + string.Format("'{0}','{1}','{2}','{3}',", EscapeSql(TrasladoImpuesto), EscapeSql(TrasladoTipoFactor), EscapeSql(RetencionImpuesto), EscapeSql(RetencionTipoFactor))
                                    + string.Format("{0},{1},{2},{3},{4},{5}", TrasladoBase, TrasladoTasaoCuota, TrasladoImporte, RetencionBase, RetencionTasaoCuota, RetencionImporte) + ");", CONFIG.CONN_STRING_BOOK, 900);
                            }
                        }
                        else
                        {
                            // The 3.2 branch sets only description, identification, unit,
                            // quantity, unit value and amount. ClaveProdServ, ClaveUnidad,
                            // discount and all tax columns keep their initial empty or zero
                            // values.
                            foreach (var concepto in comprobante32.Conceptos)
                            {
                                Descripcion = concepto.descripcion;
                                noIdentificacion = concepto.noIdentificacion;
                                unidad = concepto.unidad;
                                Cantidad = concepto.cantidad;
                                valorUnitario = concepto.valorUnitario;
                                Importe = concepto.importe;
                                SqlHelper.ExecuteNonQuery(QueryInsertConcept + string.Format("{0},", ++ContDet)
                                    + string.Format("'{0}','{1}','{2}','{3}','{4}','{5}',", EscapeSql(Descripcion), EscapeSql(noIdentificacion), EscapeSql(unidad), EscapeSql(ClaveProducto), EscapeSql(ClaveProdServ), EscapeSql(ClaveUnidad))
                                    + string.Format("{0},{1},{2},{3},", Cantidad, valorUnitario, Importe, DescuentoConcepto)
                                    + string.Format("'{0}','{1}','{2}','{3}',", EscapeSql(TrasladoImpuesto), EscapeSql(TrasladoTipoFactor), EscapeSql(RetencionImpuesto), EscapeSql(RetencionTipoFactor))
                                    + string.Format("{0},{1},{2},{3},{4},{5}", TrasladoBase, TrasladoTasaoCuota, TrasladoImporte, RetencionBase, RetencionTasaoCuota, RetencionImporte) + ");", CONFIG.CONN_STRING_BOOK, 900);
                            }
                        }
                    }
                }

                return string.Empty;
            }
            catch (Exception ex)
            {
                return string.Format("ReadXML: {0}", ex.Message);
            }
        }
        /// <summary>
        /// Client data comes from the receiver, and the receiver name fills both RazonSocial and
        /// NombreComercial.
        /// </summary>
        public DataRow FillRowClientFrom33(DataRow rw, Comprobante comprobante)
        {
            rw["RFC"] = comprobante.Receptor.Rfc;
            rw["RazonSocial"] = comprobante.Receptor.Nombre;
            rw["NombreComercial"] = comprobante.Receptor.Nombre;
            rw["UsoCFDI"] = comprobante.Receptor.UsoCFDI;
            rw["NumRegIdTrib"] = comprobante.Receptor.NumRegIdTrib;
            rw["ResidenciaFiscal"] = comprobante.Receptor.ResidenciaFiscal;
            return rw;
        }

        /// <summary>
        /// Supplier data comes from the issuer; no address is set for 3.3 invoices.
        /// </summary>
        public DataRow FillRowSupplierFrom33(DataRow rw, Comprobante comprobante)
        {
            rw["RFC"] = comprobante.Emisor.Rfc;
            rw["RazonSocial"] = comprobante.Emisor.Nombre;
            rw["NombreComercial"] = comprobante.Emisor.Nombre;
            return rw;
        }

        /// <summary>
        /// Builds the employee from the payroll complement's receiver data, plus the issuing
        /// company's RFC and name. EstatusMigracionZalbeno always starts at 0.
        /// </summary>
        public DataRow FillRowEmployeeFrom33(DataRow rw, Comprobante comprobante)
        {
            var employeeObject = new CLS_ReciboBAL().CreateReceptorNominaObject(comprobante.Complemento.Any);

            rw["RFC"] = comprobante.Receptor.Rfc;
            rw["Nombre"] = comprobante.Receptor.Nombre;
            rw["NumEmpleado"] = employeeObject.Receptor.NumEmpleado;
            rw["Curp"] = employeeObject.Receptor.Curp;
            rw["Departamento"] = employeeObject.Receptor.Departamento;
            rw["Puesto"] = employeeObject.Receptor.Puesto;
            rw["Antiguedad"] = employeeObject.Receptor.Antigüedad;
            rw["NumSeguridadSocial"] = employeeObject.Receptor.NumSeguridadSocial;
            rw["RiesgoPuesto"] = employeeObject.Receptor.RiesgoPuesto;
            rw["TipoRegimen"] = employeeObject.Receptor.TipoRegimen;
            rw["TipoJornada"] = employeeObject.Receptor.TipoJornada;
            rw["TipoContrato"] = employeeObject.Receptor.TipoContrato;
            rw["Sindicalizado"] = employeeObject.Receptor.Sindicalizado;
            // A minimum or maximum DateTime from the complement is replaced by the current time
            // through ValidDate.
            rw["FechaInicioRelLaboral"] = ValidDate(employeeObject.Receptor.FechaInicioRelLaboral);
            rw["PeriodicidadPago"] = employeeObject.Receptor.PeriodicidadPago;
            rw["SalarioBaseCotApor"] = employeeObject.Receptor.SalarioBaseCotApor;
            rw["SalarioDiarioIntegrado"] = employeeObject.Receptor.SalarioDiarioIntegrado;
            rw["CuentaBancaria"] = employeeObject.Receptor.CuentaBancaria;
            rw["Banco"] = employeeObject.Receptor.Banco;
            rw["ClaveEntFed"] = employeeObject.Receptor.ClaveEntFed;
            rw["RFCEmpresa"] = comprobante.Emisor.Rfc;
            rw["RazonSocial"] = comprobante.Emisor.Nombre;
            rw["MetodoDePago"] = comprobante.MetodoPago;
            rw["EstatusMigracionZalbeno"] = 0;
            return rw;
        }

        public DataRow FillRowProductFrom33(DataRow rw, ComprobanteConcepto concepto)
        {
            // For 3.3 products the code is trimmed and lower-cased, so " ABC1 " and "abc1" merge
            // into one product when deduplicated by Clave. Concepts without an identification all
            // share the key "Sin clasificar" and collapse to one row.
            rw["Clave"] = !string.IsNullOrWhiteSpace(concepto.NoIdentificacion) ? concepto.NoIdentificacion.Trim().ToLower() : "Sin clasificar";
            rw["Descripcion"] = concepto.Descripcion;
            rw["Medida"] = concepto.Unidad;
            rw["ValorUnitario"] = concepto.ValorUnitario;
            return rw;
        }

        public DataRow FillRowProductSupplierFrom33(DataRow rw, ComprobanteConcepto concepto, Comprobante comprobante)
        {
            // Unlike FillRowProductFrom33, the code is used as is, so keys differing only in case
            // or spaces stay distinct.
            rw["Clave"] = !string.IsNullOrWhiteSpace(concepto.NoIdentificacion) ? concepto.NoIdentificacion : "Sin clasificar";
            rw["Descripcion"] = concepto.Descripcion;
            rw["Medida"] = concepto.Unidad;
            rw["ValorUnitario"] = concepto.ValorUnitario;
            rw["RFCProveedor"] = comprobante.Emisor.Rfc;
            rw["RazonSocialProveedor"] = comprobante.Emisor.Nombre;
            return rw;
        }

        /// <summary>
        /// Parses the payroll complement into one or more Nomina12 entities and adds a row per
        /// perception, overtime entry, deduction and incapacity. CodigoProducto is set to P, H, D
        /// or I, which separates equal Clave values of different kinds during deduplication. If
        /// neither model is given the list stays empty and no rows are added.
        /// </summary>
        public void FillDtEmployeeConceptFrom12(Comprobante comprobante33, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante comprobante32, string strXML)
        {
            DataSet dsRecibo = new DataSet();
            // The whole CFDI XML is loaded into a DataSet, which the CLS_ReciboBAL methods read
            // instead of the deserialized object.
            dsRecibo.ReadXml(new StringReader(strXML));
            var nominaList = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
            if (comprobante33 != null)
                nominaList = new CLS_ReciboBAL().CreateNomina12Object3_3_List(dsRecibo, comprobante33);
            else if (comprobante32 != null)
                nominaList = new CLS_ReciboBAL().CreateNomina12Object3_3_List(dsRecibo, comprobante32);

            dsRecibo.Dispose();

            foreach (var nomina in nominaList)
            {
                if (nomina.Percepciones != null && nomina.Percepciones.Percepciones != null && nomina.Percepciones.Percepciones.Count > 0)
                {
                    foreach (var percepcion in nomina.Percepciones.Percepciones)
                    {
                        var rw = dtEmployeeConcept.NewRow();
                        rw["Clave"] = percepcion.Clave;
                        rw["Descripcion"] = percepcion.Concepto;
                        // Every payroll concept row gets the fixed unit "Servicio" and a unit
                        // value of 0; only code, description and kind come from the receipt.
                        rw["Medida"] = "Servicio";
                        rw["CodigoProducto"] = "P";//Percepciones
                        rw["ValorUnitario"] = 0;
                        dtEmployeeConcept.Rows.Add(rw);
                        if (percepcion.HorasExtra != null && percepcion.HorasExtra.Count > 0)
                        {
                            foreach (var hextra in percepcion.HorasExtra)
                            {
                                var rw2 = dtEmployeeConcept.NewRow();
                                // Overtime rows use the hours type as both code and description,
                                // and each belongs under the perception that contained it.
                                rw2["Clave"] = hextra.TipoHoras;
                                rw2["Descripcion"] = hextra.TipoHoras;
                                rw2["Medida"] = "Servicio";
                                rw2["CodigoProducto"] = "H";//Horas Extra
                                rw2["ValorUnitario"] = 0;
                                dtEmployeeConcept.Rows.Add(rw2);
                            }
                        }
                    }
                }

                if (nomina.Deducciones != null && nomina.Deducciones.Deducciones != null && nomina.Deducciones.Deducciones.Count > 0)
                {
                    foreach (var deduccion in nomina.Deducciones.Deducciones)
                    {
                        var rw = dtEmployeeConcept.NewRow();
                        rw["Clave"] = deduccion.Clave;
                        rw["Descripcion"] = deduccion.Concepto;
                        rw["Medida"] = "Servicio";
                        rw["CodigoProducto"] = "D";//Deducciones
                        rw["ValorUnitario"] = 0;
                        dtEmployeeConcept.Rows.Add(rw);
                    }
                }

                if (nomina.Incapacidades != null && nomina.Incapacidades.Count > 0)
                {
                    foreach (var incapacidad in nomina.Incapacidades)
                    {
                        var rw = dtEmployeeConcept.NewRow();
                        // Incapacity rows likewise use the incapacity type as both code and
                        // description.
                        rw["Clave"] = incapacidad.TipoIncapacidad;
                        rw["Descripcion"] = incapacidad.TipoIncapacidad;
                        rw["Medida"] = "Servicio";
                        rw["CodigoProducto"] = "I";//Incapacidades
                        rw["ValorUnitario"] = 0;
                        dtEmployeeConcept.Rows.Add(rw);
                    }
                }
            }

        }

        /// <summary>
        /// Maps tax codes 001, 002 and 003 to ISR, IVA and IEPS; any other code leaves the impuesto
        /// column unset.
        /// </summary>
        public DataRow FillRowTrasladoFrom33(DataRow rw, ComprobanteImpuestosTraslado traslado, int Num_doc)
        {
            switch (traslado.Impuesto)
            {
                case "001":
                    rw["impuesto"] = "ISR";
                    break;
                case "002":
                    rw["impuesto"] = "IVA";
                    break;
                case "003":
                    rw["impuesto"] = "IEPS";
                    break;
            }

            rw["IdComprobante"] = Num_doc;
            rw["tipoFactor"] = traslado.TipoFactor.ToString();
            // The rate is 0 when the factor's text is "EXENTO"; otherwise the decimal rate is
            // converted to float through its string form, for example 0.160000 becomes 0.16f.
            rw["tasa"] = traslado.TipoFactor.ToString() == "EXENTO" ? 0 : float.Parse(traslado.TasaOCuota.ToString());
            rw["importe"] = float.Parse(traslado.Importe.ToString());
            return rw;
        }

        /// <summary>
        /// Withholdings record only the tax name, invoice id and amount; the factor and rate
        /// columns are left unset.
        /// </summary>
        public DataRow FillRowRetencionFrom33(DataRow rw, ComprobanteImpuestosRetencion retencion, int Num_doc)
        {
            switch (retencion.Impuesto)
            {
                case "001":
                    rw["impuesto"] = "ISR";
                    break;
                case "002":
                    rw["impuesto"] = "IVA";
                    break;
                case "003":
                    rw["impuesto"] = "IEPS";
                    break;
            }

            rw["IdComprobante"] = Num_doc;
            rw["importe"] = float.Parse(retencion.Importe.ToString());
            return rw;
        }



        /// <summary>
        /// 3.2 invoices carry an optional receiver address; the null-conditional access leaves each
        /// address column null when Domicilio is absent.
        /// </summary>
        public DataRow FillRowClientFrom32(DataRow rw, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante comprobante)
        {
            rw["RFC"] = comprobante.Receptor.rfc;
            rw["RazonSocial"] = comprobante.Receptor.nombre;
            rw["NombreComercial"] = comprobante.Receptor.nombre;
            rw["Calle"] = comprobante.Receptor.Domicilio?.calle;
            rw["CodigoPostal"] = comprobante.Receptor.Domicilio?.codigoPostal;
            rw["Colonia"] = comprobante.Receptor.Domicilio?.colonia;
            rw["Estado"] = comprobante.Receptor.Domicilio?.estado;
            rw["Localidad"] = comprobante.Receptor.Domicilio?.localidad;
            rw["Municipio"] = comprobante.Receptor.Domicilio?.municipio;
            rw["NoExterior"] = comprobante.Receptor.Domicilio?.noExterior;
            rw["NoInterior"] = comprobante.Receptor.Domicilio?.noInterior;
            rw["Pais"] = comprobante.Receptor.Domicilio?.pais;
            rw["Referencia"] = comprobante.Receptor.Domicilio?.referencia;
            return rw;
        }

        /// <summary>
        /// Uses the issuer's DomicilioFiscal, with each column left null when that element is
        /// missing.
        /// </summary>
        public DataRow FillRowSupplierFrom32(DataRow rw, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante comprobante)
        {
            rw["RFC"] = comprobante.Emisor.rfc;
            rw["RazonSocial"] = comprobante.Emisor.nombre;
            rw["NombreComercial"] = comprobante.Emisor.nombre;
            rw["Calle"] = comprobante.Emisor.DomicilioFiscal?.calle;
            rw["CodigoPostal"] = comprobante.Emisor.DomicilioFiscal?.codigoPostal;
            rw["Colonia"] = comprobante.Emisor.DomicilioFiscal?.colonia;
            rw["Estado"] = comprobante.Emisor.DomicilioFiscal?.estado;
            rw["Localidad"] = comprobante.Emisor.DomicilioFiscal?.localidad;
            rw["Municipio"] = comprobante.Emisor.DomicilioFiscal?.municipio;
            rw["NoExterior"] = comprobante.Emisor.DomicilioFiscal?.noExterior;
            rw["NoInterior"] = comprobante.Emisor.DomicilioFiscal?.noInterior;
            rw["Pais"] = comprobante.Emisor.DomicilioFiscal?.pais;
            rw["Referencia"] = comprobante.Emisor.DomicilioFiscal?.referencia;
            return rw;
        }

        /// <summary>
        /// Same mapping as FillRowEmployeeFrom33, but the payment method comes from the 3.2
        /// attribute metodoDePago.
        /// </summary>
        public DataRow FillRowEmployeeFrom32(DataRow rw, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante comprobante)
        {
            var employeeObject = new CLS_ReciboBAL().CreateReceptorNominaObject(comprobante.Complemento.Any);

            rw["RFC"] = comprobante.Receptor.rfc;
            rw["Nombre"] = comprobante.Receptor.nombre;
            rw["NumEmpleado"] = employeeObject.Receptor.NumEmpleado;
            rw["Curp"] = employeeObject.Receptor.Curp;
            rw["Departamento"] = employeeObject.Receptor.Departamento;
            rw["Puesto"] = employeeObject.Receptor.Puesto;
            rw["Antiguedad"] = employeeObject.Receptor.Antigüedad;
            rw["NumSeguridadSocial"] = employeeObject.Receptor.NumSeguridadSocial;
            rw["RiesgoPuesto"] = employeeObject.Receptor.RiesgoPuesto;
            rw["TipoRegimen"] = employeeObject.Receptor.TipoRegimen;
            rw["TipoJornada"] = employeeObject.Receptor.TipoJornada;
            rw["TipoContrato"] = employeeObject.Receptor.TipoContrato;
            rw["Sindicalizado"] = employeeObject.Receptor.Sindicalizado;
            rw["FechaInicioRelLaboral"] = ValidDate(employeeObject.Receptor.FechaInicioRelLaboral);
            rw["PeriodicidadPago"] = employeeObject.Receptor.PeriodicidadPago;
            rw["SalarioBaseCotApor"] = employeeObject.Receptor.SalarioBaseCotApor;
            rw["SalarioDiarioIntegrado"] = employeeObject.Receptor.SalarioDiarioIntegrado;
            rw["CuentaBancaria"] = employeeObject.Receptor.CuentaBancaria;
            rw["Banco"] = employeeObject.Receptor.Banco;
            rw["ClaveEntFed"] = employeeObject.Receptor.ClaveEntFed;
            rw["RFCEmpresa"] = comprobante.Emisor.rfc;
            rw["RazonSocial"] = comprobante.Emisor.nombre;
            rw["MetodoDePago"] = comprobante.metodoDePago;
            rw["EstatusMigracionZalbeno"] = 0;
            return rw;
        }

        /// <summary>
        /// The 3.2 product code is neither trimmed nor lower-cased; an empty one becomes "Sin
        /// clasificar".
        /// </summary>
        public DataRow FillRowProductFrom32(DataRow rw, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto concepto)
        {
            rw["Clave"] = !string.IsNullOrWhiteSpace(concepto.noIdentificacion) ? concepto.noIdentificacion : "Sin clasificar";
            rw["Descripcion"] = concepto.descripcion;
            rw["Medida"] = concepto.unidad;
            rw["ValorUnitario"] = concepto.valorUnitario;
            return rw;
        }

        public DataRow FillRowProductSupplierFrom32(DataRow rw, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto concepto, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante comprobante)
        {
            rw["Clave"] = !string.IsNullOrWhiteSpace(concepto.noIdentificacion) ? concepto.noIdentificacion : "Sin clasificar";
            rw["Descripcion"] = concepto.descripcion;
            rw["Medida"] = concepto.unidad;
            rw["ValorUnitario"] = concepto.valorUnitario;
            rw["RFCProveedor"] = comprobante.Emisor.rfc;
            rw["RazonSocialProveedor"] = comprobante.Emisor.nombre;
            return rw;
        }

        /// <summary>
        /// For 3.2 the impuesto text is copied from the XML without mapping, and rate and amount
        /// are converted to float through their string forms.
        /// </summary>
        public DataRow FillRowTrasladoFrom32(DataRow rw, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosTraslado traslado, int Num_doc)
        {
            rw["IdComprobante"] = Num_doc;
            rw["impuesto"] = traslado.impuesto;
            rw["tasa"] = float.Parse(traslado.tasa.ToString());
            rw["importe"] = float.Parse(traslado.importe.ToString());
            return rw;
        }

        public DataRow FillRowRetencionFrom32(DataRow rw, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosRetencion retencion, int Num_doc)
        {
            rw["IdComprobante"] = Num_doc;
            rw["impuesto"] = retencion.impuesto;
            rw["importe"] = float.Parse(retencion.importe.ToString());
            return rw;
        }
        #endregion

        /// <summary>
        /// Registers a book for ImportData with a temp table name made of "#", the book name and
        /// the current date-time parts without zero padding. For example, month 3 and second 5
        /// appear as "3" and "5". The Fields column stays empty until CreateBookTemp fills it.
        /// </summary>
        private void AddBookToImport(string BookName, string[] fieldsKey, bool overwrite)
        {
            // dtBooks is null after an import, so it is rebuilt here before the first book of a
            // new run is added.
            InicializeDtBooks();

            var TableTempName = string.Format("#{0}{1}{2}{3}{4}{5}{6}", BookName, DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second);

            var row = dtBooks.NewRow();
            row["Book"] = BookName;
            row["TableTemp"] = TableTempName;
            row["FieldsKey"] = string.Join(",", fieldsKey);
            row["Overwrite"] = overwrite;
            // Book is the primary key, so registering the same book twice before an import throws
            // a constraint exception; ReadXML avoids this by registering only when the book's
            // table is still null.
            dtBooks.Rows.Add(row);
        }

        /// <summary>
        /// Builds the temp table from the book's template, one column per DataTable column that the
        /// template also defines, typed by the field's template type. It stores the chosen field
        /// names in dtBooks["Fields"] for the stored procedure. Returns without creating anything
        /// when the template is null.
        /// </summary>
        private void CreateBookTemp(string BookName, string TableNameTemp, ref SqlConnection connection)
        {
            var ls_cols_db = new List<string>();
            var ls_cols_book = new List<string>();

            var bk = new CLS_Book().GetBook(BookName);
            var plantilla = new CLS_Template(bk.TemplateId);
            if (plantilla == null)
            {
                return;
            }
            foreach (DataColumn col in GetColsTableTempByBookName(BookName))
            {
                // DataTable columns that the template does not define are left out of the temp
                // table and of the field list.
                if (plantilla.Fields.Contains(col.ColumnName))
                {
                    var plantillaField = plantilla.Fields.GetField(col.ColumnName, 'E');
                    if (plantillaField != null)
                    {
                        // The name is added before its type is checked, so a field whose type
                        // matches no case below is listed in Fields yet has no column in the temp
                        // table.
                        ls_cols_book.Add(plantillaField.FieldName);
                        switch (plantillaField.FieldType.ToUpper())
                        {
                            case "CLAVE":
                            case "TEXTO":
                            case "ARCHIVO":
                                // Text-like fields map to nvarchar of the template length when it
                                // is at most 4000, otherwise nvarchar(MAX); for example length 150
                                // gives nvarchar(150) and 8000 gives nvarchar(MAX).
                                ls_cols_db.Add(string.Format("{0} nvarchar({1})", plantillaField.FieldName, plantillaField.Length <= 4000 ? plantillaField.Length.ToString() : "MAX"));
                                break;
                            case "NUMERO":
                                ls_cols_db.Add(string.Format("{0} float", plantillaField.FieldName));
                                break;
                            case "FECHA":
                                ls_cols_db.Add(string.Format("{0} datetime", plantillaField.FieldName));
                                break;
                            case "SINO":
                                ls_cols_db.Add(string.Format("{0} bit", plantillaField.FieldName));
                                break;
                        }
                    }
                }
            }

            SqlHelper.ExecuteNonQuery(string.Format("CREATE TABLE [dbo].[{0}] ({1});", TableNameTemp, string.Join(",", ls_cols_db)), connection);

            // Find relies on Book being dtBooks' primary key; it is called three times to edit the
            // same registry row.
            dtBooks.Rows.Find(BookName).BeginEdit();
            dtBooks.Rows.Find(BookName)["Fields"] = string.Join(",", ls_cols_book);
            dtBooks.Rows.Find(BookName).EndEdit();
        }

        /// <summary>
        /// Returns the rows to send for a book. The six master books are first deduplicated by
        /// their key columns, replacing the stored table, while the two tax books are sent in full.
        /// An unknown name returns null.
        /// </summary>
        private DataTable GetDataTempByBookName(string BookName)
        {
            switch (BookName)
            {
                case "eClient":
                    return GetReadyData(ref dtClient, new string[] { "RFC" });
                case "eSupplier":
                    return GetReadyData(ref dtSupplier, new string[] { "RFC" });
                case "eEmployee":
                    return GetReadyData(ref dtEmployee, new string[] { "NumEmpleado" });
                case "eProduct":
                    return GetReadyData(ref dtProduct, new string[] { "Clave" });
                case "eProductSupplier":
                    return GetReadyData(ref dtSupplierProduct, new string[] { "Clave", "RFCProveedor" });
                case "eProductTrabajador":
                    return GetReadyData(ref dtEmployeeConcept, new string[] { "Clave", "CodigoProducto" });
                case "Aud_ImpuestosTraslados":
                    return dtTaxesTras;
                case "Aud_ImpuestosRetenciones":
                    return dtTaxesRet;
                default:
                    return null;
            }
        }

        /// <summary>
        /// Keeps only the first row of each distinct key combination and replaces the caller's
        /// table with the result through ref. Two client rows with RFC "AAA" and different names
        /// yield one row, the one added first. The new table copies column names and types only.
        /// </summary>
        private DataTable GetReadyData(ref DataTable dt, string[] colsName)
        {
            var dtClave = dt.DefaultView.ToTable(true, colsName);
            var dtNew = new DataTable();
            foreach (DataColumn col in dt.Columns)
            {
                dtNew.Columns.Add(new DataColumn(col.ColumnName, col.DataType));
            }

            foreach (DataRow rw in dtClave.Rows)
            {
                var filter = new List<string>();
                for (var x = 0; x < colsName.Length; x++)
                {
                    // Key values are quoted inside a DataTable filter expression, with single
                    // quotes doubled. A key that is null in the source matches no row, so the [0]
                    // below throws, and ImportData records that as the book's error.
                    filter.Add(string.Format("{0}='{1}'", colsName[x], EscapeSql(rw[x].ToString())));
                }
                dtNew.ImportRow(dt.Select(string.Join(" AND ", filter))[0]);
            }
            dt = dtNew;

            return dt;
        }

        /// <summary>
        /// Returns the columns of a book's table, which must already exist; a table that was never
        /// created makes the property access throw.
        /// </summary>
        private DataColumnCollection GetColsTableTempByBookName(string BookName)
        {
            switch (BookName)
            {
                case "eClient":
                    return dtClient.Columns;
                case "eSupplier":
                    return dtSupplier.Columns;
                case "eEmployee":
                    return dtEmployee.Columns;
                case "eProduct":
                    return dtProduct.Columns;
                case "eProductSupplier":
                    return dtSupplierProduct.Columns;
                case "eProductTrabajador":
                    return dtEmployeeConcept.Columns;
                case "Aud_ImpuestosTraslados":
                    return dtTaxesTras.Columns;
                case "Aud_ImpuestosRetenciones":
                    return dtTaxesRet.Columns;
                default:
                    return null;
            }
        }

        /// <summary>
        /// Creates the registry only if it does not exist, so calling it again keeps rows already
        /// registered.
        /// </summary>
        private void InicializeDtBooks()
        {
            if (dtBooks == null)
            {
                dtBooks = new DataTable();
                dtBooks.Columns.Add(new DataColumn { ColumnName = "Book", DataType = typeof(string) });
                dtBooks.Columns.Add(new DataColumn { ColumnName = "TableTemp", DataType = typeof(string) });
                dtBooks.Columns.Add(new DataColumn { ColumnName = "Fields", DataType = typeof(string) });
                dtBooks.Columns.Add(new DataColumn { ColumnName = "FieldsKey", DataType = typeof(string) });
                dtBooks.Columns.Add(new DataColumn { ColumnName = "Overwrite", DataType = typeof(bool) });
                dtBooks.PrimaryKey = new[] { dtBooks.Columns[0] };
            }
        }

        /// <summary>
        /// Creates a table from ready-made column definitions such as "Name nvarchar(50)", wrapping
        /// any error with a "CreateTableTemp:" prefix.
        /// </summary>
        public void CreateTableTemp(string tableName, string[] columns, ref SqlConnection ConnectionString)
        {
            try
            {
                SqlHelper.ExecuteNonQuery(string.Format("CREATE TABLE [dbo].[{0}] ({1});", tableName, string.Join(",", columns)), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CreateTableTemp: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Inserts a DataTable into the table named by its TableName on the given connection; only
        /// exceptions are reported, prefixed with "InsertDataTable:".
        /// </summary>
        public void InsertDataTable(DataTable dt, ref SqlConnection Connection)
        {
            try
            {
                CLS_SATProcess_DAL.InsertTable(dt, dt.TableName, ref Connection);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InsertDataTable: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Replaces the extreme values DateTime.MinValue (the default for an unset date) and
        /// DateTime.MaxValue with the current time; any other date passes unchanged.
        /// </summary>
        public DateTime ValidDate(DateTime date)
        {
            if (date <= DateTime.MinValue || date >= DateTime.MaxValue) return DateTime.Now;
            return date;
        }

        /// <summary>
        /// Doubles single quotes for use inside quoted SQL or filter literals, so O'Brien becomes
        /// O''Brien; null stays null, which string.Format then writes as nothing.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        #endregion
    }
}
