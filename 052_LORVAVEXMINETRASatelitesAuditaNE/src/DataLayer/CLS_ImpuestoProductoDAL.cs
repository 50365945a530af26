/*
 * Loads the tax lines of stored CFDI XML invoices into audit tables and offers the queries that
 * pick which invoices to load. Each Guarda/Impuestos routine walks a DataTable whose rows carry
 * "uuid" and "NUM_DOC". For each row it reads the XmlSAT column of gMaestraSAT, deserializes it
 * into a Comprobante and matches every taxed concept to a detail row of the gComprobanteSATENC
 * book. The tax rows are written either by SqlBulkCopy through InsertBulk, with folios taken from
 * CLS_gMaestraSAT_DAL, or by T-SQL batches that EjecutaInserciones numbers from dbconf_bloq
 * through @NextFolio. All routines share ConnectionString and report progress as
 * CLS_BackgroundResponseInfo events through a CLS_BackgroundCallBack.
 */
#region Using

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;

using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA;

using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using CfdLib = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;

using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using System.Xml;

#endregion

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    // these names stand in two of the referenced namespaces: the one this file means
    using CLS_Book = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book;

    /// <summary>
    /// Data access for the Aud_ImpuestoProducto book, built on the base DAL it inherits from.
    /// Callers set ConnectionString, and CallBack for the event-reporting routines, before calling
    /// any import method; the query helpers GetXMLs, GetXMLsRangoFecha, ObtenerXMLS and GetXmlsUuid
    /// return tables shaped as the input those routines expect.
    /// </summary>
    public class CLS_ImpuestoProductoDAL: Guardata.Core.DataLayer.CLS_ImpuestoProducto_DAL
    {
        #region Private Properties

        /// <summary>
        /// Created in the constructor without a ConnectionString and used there only to resolve
        /// HeaderTableName; the import routines build their own CLS_MAESTRA carrying
        /// ConnectionString instead.
        /// </summary>
        private CLS_MAESTRA MaestraDAL;
        /// <summary>
        /// Resolved once at construction and read only by UpdateIdDetalle; the other methods look
        /// the header table up again on each call.
        /// </summary>
        private string HeaderTableName;
        /// <summary>
        /// Must be assigned before any GuardaImpuestos routine is called, because each one fires
        /// SHOWLOADING on it first and uses it again in its catch and finally blocks;
        /// ImpuestosDeLosProductosBradevik takes its callback as a parameter instead.
        /// </summary>
        public CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// The fixed book name is used to resolve the header table, to reserve folios through
        /// CLS_gMaestraSAT_DAL, to look up fol_act in dbconf_bloq inside EjecutaInserciones and as
        /// the table in the immediate delete of GuardaImpuestosDeLosProductosMismoDetalle.
        /// </summary>
        public override string BookName
        {
            get
            {
                return "Aud_ImpuestoProducto";
            }
        }
        /// <summary>
        /// Every query in the class runs against this value; it stays null unless the constructor
        /// finds a configured system connection string or the caller sets it.
        /// </summary>
        public string ConnectionString { get; set; }
        #endregion
        #region Constructor
        public CLS_ImpuestoProductoDAL()
        {
            // Both checks are needed: GLOBAL.CONFIG may be unset, and an empty
            // SystemConnectionString is not copied, so ConnectionString keeps its default.
            if (GLOBAL.CONFIG != null && !String.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString))
            {
                this.ConnectionString = GLOBAL.CONFIG.SystemConnectionString;                
            }

            this.MaestraDAL = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            // The lookup runs during construction, so it relies only on what CLS_MAESTRA can
            // resolve with no ConnectionString assigned.
            this.HeaderTableName = this.MaestraDAL.GetHeaderTableName(BookName);
        }
        #endregion
        #region Public Methods
        /// <summary>
        /// Bulk-copy import with a per-detail duplicate check against the database: each new tax
        /// row is queued in ImpuestosTable and written by InsertBulk every buffer rows that have
        /// concepts, plus once more at the end. Folios come from CLS_gMaestraSAT_DAL, and each
        /// queued row takes Num_Doc from the base folio plus its offset in the batch.
        /// </summary>
        public void GuardaImpuestosDeLosProductos(System.Data.DataTable dt, int buffer)
        {
            try
            {

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWLOADING",
                });

                var Maseter = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                };

                // Destination table of every InsertBulk call in this method.
                var headerTable = Maseter.GetHeaderTableName(BookName);

                // Without rows or a "uuid" column nothing is imported and the method goes straight
                // to FINISHED. DataTable column lookups ignore case, so the "Num_doc" and "UUID"
                // aliases returned by the query helpers satisfy both "uuid" and "NUM_DOC".
                if (dt != null && dt.Rows.Count > 0 && dt.Columns.Contains("uuid"))
                {
                    // The counter starts at 1 and is reset to 0 and then incremented after each
                    // flush, so batches hold exactly buffer rows: with buffer 3, rows 0, 1 and 2
                    // give counts 1, 2 and 3, and the third triggers the flush.
                    int maxBuffer = 1;
                    
                    //define script de comprobantes
                    string ComprobanteTableName = Maseter.GetHeaderTableName("gComprobanteSATENC");
                    // The detail table is joined to the header table on Num_Doc in the per-concept
                    // lookup below.
                    string ComprobanteDetTableName = Maseter.GetDetailTableName("gComprobanteSATENC");
                    //Refresca esquema
                    CLS_gMaestraSAT_BAL gMaestraSAT = new CLS_gMaestraSAT_BAL();
                    CLS_gMaestraSAT_DAL dal = new CLS_gMaestraSAT_DAL();

                    CLS_Book Book = new CLS_Book();
                    // BookInfo.Id is stamped into CVE_BLOQ of every queued row.
                    CLS_BookInfo BookInfo = Book.GetBook(BookName);

                    // The empty table comes from the book schema; because SqlBulkCopy with default
                    // options maps columns by position, its column order has to match the
                    // destination header table.
                    DataTable ImpuestosTable = gMaestraSAT.GetTableSchema(BookName, "1");

                    // Base folio for the current batch; ActualSerieFolio counts the rows queued
                    // since the last flush and is added to it to number each row.
                    int PostSerieFolio = dal.GetFolioOnly(BookName);
                    int ActualSerieFolio = 0;
                    int MaxBuffer = buffer;

                    for (int i = 0; i < dt.Rows.Count; i++)
                    {
                        DataRow row = dt.Rows[i];
                        string UUIDsat = row["uuid"].ToString().Trim();
                        // NUM_DOC is the gMaestraSAT key of the invoice and is compared with
                        // Enc.IdgMaestraSAT when the concept's detail row is looked up.
                        int NUM_DOC = Convert.ToInt32(row["NUM_DOC"]);

                        // Fetches the stored XML by UUID among gMaestraSAT rows with num_doc > 0;
                        // SqlText doubles any single quote so the UUID stays inside its literal.
                        object xmlSAT = SqlHelper.ExecuteScalar(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", "XmlSAT", "gMaestraSAT", "UUIDSAT", SqlText(UUIDsat)), this.ConnectionString).ToString();
                        string xmlstring = "";

                        if (xmlSAT != null)
                            xmlstring = xmlSAT.ToString().Trim();

                        // Rows without stored XML are skipped entirely: no tax rows, no UPDATEROW
                        // or PROGRESS event, and no increment of the batch counter.
                        if (!String.IsNullOrEmpty(xmlstring))
                        {
                            // Conceptos, Impuestos and Complemento are read from this object
                            // throughout the method.
                            CfdLib.Comprobante Cfdi = CfdLib.Comprobante.Deserialize(xmlstring);

                            if (Cfdi != null)
                            {
                                if (Cfdi.Conceptos != null && Cfdi.Conceptos.Count > 0)
                                {
                                    foreach (CfdLib.ComprobanteConcepto concepto in Cfdi.Conceptos)
                                    {
                                        //Aqui los Impuestos
                                        if (concepto.Impuestos != null)
                                        {
                                            if (concepto.Impuestos.Traslados != null || concepto.Impuestos.Retenciones != null)
                                            {
                                                // Together with the null test above, this lets
                                                // through only concepts that have at least one
                                                // transfer or one withholding.
                                                if ((concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Count > 0) || (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Count > 0))
                                                {
                                                    //Obtengo el Iddet de gComprobanteSATDet
                                                    object Det = SqlHelper.ExecuteScalar(string.Format("select Det.iddet from {5} Det " +
                                                    "left outer join {6} Enc " +
                                                    "on (Enc.Num_Doc = Det.Num_doc) where Enc.{0} = {7} and Det.{1} = '{2}' and Det.{3} = '{4}' and Det.{8} = {9} and Det.{10} = {11} and enc.num_doc > 0",
                                                    "IdgMaestraSAT", "noIdentificacion", SqlText(concepto.NoIdentificacion), "Descripcion", 
                                                    SqlText(concepto.Descripcion), ComprobanteDetTableName, ComprobanteTableName, NUM_DOC,
                                                    "Cantidad", concepto.Cantidad, "Importe", concepto.Importe),
                                                    ConnectionString);

                                                    int IdDet = 0;

                                                    // A missing match leaves IdDet at 0, and the concept
                                                    // is then skipped.
                                                    if (Det != null)
                                                        IdDet = Convert.ToInt32(Det);

                                                    if (IdDet > 0)
                                                    {
                                                        //Inserta los impuestos del producto
                                                        var IList = new List<CLS_ImpuestoProductoInfo>();

                                                        // Tax rows already stored for this detail are loaded
                                                        // so the same tax is not queued twice across runs.
                                                        IList = this.getImpuestos(IdDet);

                                                        if (concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Count > 0)
                                                        {
                                                            foreach (CfdLib.ComprobanteConceptoImpuestosTraslado Traslado in concepto.Impuestos.Traslados)
                                                            {

                                                                // A tax counts as existing when IdDetalle, Impuesto
                                                                // and TipoFactor (case-insensitive), TasaOCuota and
                                                                // Tipo all match. IList holds only rows read from
                                                                // the database; rows queued in ImpuestosTable during
                                                                // this run are not added to it.
                                                                var li = IList.Find(x => x.IdDetalle == IdDet && String.Compare(x.Impuesto, Traslado.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Traslado.TasaOCuota && String.Compare(x.Tipo, "Traslado", true) == 0 && String.Compare(x.TipoFactor, Traslado.TipoFactor.ToString(), true) == 0);

                                                                if (li == null)
                                                                {
                                                                    // Bookkeeping columns are filled the same way for
                                                                    // every queued row: book id, timestamp, user
                                                                    // initials, zero parent document and parent block,
                                                                    // and CONT_ENC 1.
                                                                    DataRow row2 = ImpuestosTable.NewRow();
                                                                    row2["CVE_BLOQ"] = BookInfo.Id;
                                                                    // The timestamp is written as text in the format
                                                                    // yyyy-MM-dd H:mm:ss, with the hour not zero-padded.
                                                                    row2["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                                    row2["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                                                                    row2["NUMDOCPADRE"] = 0;
                                                                    row2["BLQPADRE"] = 0;
                                                                    row2["CONT_ENC"] = 1;
                                                                    // With a base folio of 120, the first three rows
                                                                    // queued in a batch get Num_Doc 120, 121 and 122.
                                                                    row2["Num_Doc"] = PostSerieFolio + ActualSerieFolio;
                                                                    row2["Base"] = Traslado.Base;
                                                                    row2["IdDetalle"] = IdDet;
                                                                    row2["Importe"] = Traslado.Importe;
                                                                    row2["Impuesto"] = Traslado.Impuesto.ToString();
                                                                    row2["TasaOCuota"] = Traslado.TasaOCuota;
                                                                    row2["Tipo"] = "Traslado";
                                                                    row2["TipoFactor"] = Traslado.TipoFactor.ToString();

                                                                    ImpuestosTable.Rows.Add(row2);
                                                                    // The offset grows only when a row is actually
                                                                    // queued, so folios in a batch have no gaps.
                                                                    ActualSerieFolio++;
                                                                }
                                                                else
                                                                {
                                                                    //Actualiza el Importe
                                                                    li.Importe += Traslado.Importe;
                                                                }
                                                            }
                                                        }

                                                        if (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Count > 0)
                                                        {
                                                            foreach (CfdLib.ComprobanteConceptoImpuestosRetencion Retencion in concepto.Impuestos.Retenciones)
                                                            {
                                                                var li = IList.Find(x => x.IdDetalle == IdDet && String.Compare(x.Impuesto, Retencion.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Retencion.TasaOCuota && String.Compare(x.Tipo, "Retencion", true) == 0 && String.Compare(x.TipoFactor, Retencion.TipoFactor.ToString(), true) == 0);

                                                                if (li == null)
                                                                {
                                                                    // Withholdings are queued with the same layout as
                                                                    // transfers, with Tipo set to "Retencion".
                                                                    DataRow row3 = ImpuestosTable.NewRow();
                                                                    row3["CVE_BLOQ"] = BookInfo.Id;
                                                                    row3["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                                    row3["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                                                                    row3["NUMDOCPADRE"] = 0;
                                                                    row3["BLQPADRE"] = 0;
                                                                    row3["CONT_ENC"] = 1;
                                                                    row3["Num_Doc"] = PostSerieFolio + ActualSerieFolio;
                                                                    row3["Base"] = Retencion.Base;
                                                                    row3["IdDetalle"] = IdDet;
                                                                    row3["Importe"] = Retencion.Importe;
                                                                    row3["Impuesto"] = Retencion.Impuesto.ToString();
                                                                    row3["TasaOCuota"] = Retencion.TasaOCuota;
                                                                    row3["Tipo"] = "Retencion";
                                                                    row3["TipoFactor"] = Retencion.TipoFactor.ToString();

                                                                    ImpuestosTable.Rows.Add(row3);
                                                                    ActualSerieFolio++;
                                                                }
                                                                else
                                                                {
                                                                    //Actualiza el Importe
                                                                    li.Importe += Retencion.Importe;
                                                                }
                                                            }
                                                        }
                                                    }
                                                    
                                                }
                                            }
                                        }
                                    }
                                    // The flush test sits inside the block for invoices that have
                                    // concepts, so a row without concepts never triggers it; rows
                                    // left queued at the end are written by the tail flush after
                                    // the loop.
                                    if (maxBuffer == MaxBuffer || dt.Rows.Count == i + 1)
                                    {
                                        // The number of rows queued in this batch is handed to
                                        // dal.GetFolio, and the folio is then read again with
                                        // GetFolioOnly so the next batch is numbered from the new
                                        // value. The rows already queued keep the numbers they got
                                        // from the previous base.
                                        PostSerieFolio = ActualSerieFolio;
                                        dal.GetFolio(BookName, PostSerieFolio);
                                        PostSerieFolio = dal.GetFolioOnly(BookName);
                                        // The splash text is the same fixed message for every
                                        // flush.
                                        CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                                        {
                                            StepCustom = "SHOWSPLASH",
                                            MssgGral = "Por favor espere...",
                                            MssgDet = String.Format("Guardando Pagos")
                                        });
                                        // InsertBulk empties the table after a successful copy,
                                        // and a fresh schema table replaces it before more rows
                                        // are queued.
                                        InsertBulk(ImpuestosTable, headerTable);
                                        ImpuestosTable = gMaestraSAT.GetTableSchema(BookName, "1");
                                        // Both counters restart; maxBuffer returns to 1 through
                                        // the increment below.
                                        ActualSerieFolio = 0;
                                        maxBuffer = 0;
                                    }
                                }
                                // Counts every row whose XML deserialized, with or without
                                // concepts.
                                maxBuffer = maxBuffer + 1;
                                // UPDATEROW hands the input row back to the listener, and PROGRESS
                                // reports its zero-based index.
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                                {
                                    StepCustom = "UPDATEROW",
                                    BoolValue = true,
                                    Obj = row
                                });

                                //Avisa el avance que se lleva del proceso
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                                {
                                    StepCustom = "PROGRESS",
                                    IntValue = i
                                });
                            }
                        }
                    }
                    // Writes whatever is still queued, for example when the last input row had no
                    // XML and the in-loop flush never ran for it. Here the batch size goes to
                    // dal.GetFolio without re-reading the folio afterwards.
                    if (ImpuestosTable.Rows.Count > 0)
                    {
                        dal.GetFolio(BookName, ActualSerieFolio);
                        InsertBulk(ImpuestosTable, headerTable);
                    }
                }
                // FINISHED is sent only when no exception escaped; HIDELOADING is sent in every
                // case from the finally block.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINISHED"
                });
            }
            catch (Exception e)
            {
                // The exception message is written to a text file. The listener then gets
                // CANCELLED if the callback reports a pending cancellation, or otherwise ERROR
                // with the message prefixed by "ProcessData: ".
                CLS_FileAccess.WriteTextFile("Ernesto.txt", e.Message);
                if (CallBack.CancellationPending)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "CANCELLED"
                    });
                }
                else
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "ERROR",
                        StrValue = String.Format("ProcessData: {0}", e.Message)
                    });
                }
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "HIDELOADING"
                });
            }
            
        }
       
        /// <summary>
        /// Returns the tax rows stored for one detail id from the book's header table, skipping
        /// rows with Num_Doc 0 or less. An empty result gives an empty list, never null.
        /// </summary>
        public List<CLS_ImpuestoProductoInfo> getImpuestos(int idDet)
        {
            try
            {
                // The header table name is resolved again on every call, so each concept processed
                // by the first routine costs this lookup plus the select below.
                string header = new CLS_MAESTRA() { ConnectionString = this.ConnectionString }.GetHeaderTableName(this.BookName);
                DataTable dtHijos = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE {1} > 0 AND  {2} = {3}", header, "Num_Doc", "IdDetalle", idDet), this.ConnectionString);

                List<CLS_ImpuestoProductoInfo> List = new List<CLS_ImpuestoProductoInfo>();

                if (dtHijos != null && dtHijos.Rows.Count > 0)
                {

                    foreach (DataRow row in dtHijos.Rows)
                    {
                        // Num_Doc becomes Id; Base is not read, so it keeps the default of
                        // CLS_ImpuestoProductoInfo.
                        CLS_ImpuestoProductoInfo item = new CLS_ImpuestoProductoInfo
                        {
                            Id = Convert.ToInt32(row["Num_Doc"]),
                            IdDetalle = Convert.ToInt32(row["IdDetalle"]),
                            Importe = Convert.ToDecimal(row["Importe"]),
                            Impuesto = row["Impuesto"].ToString(),
                            TasaOCuota = Convert.ToDecimal(row["TasaOCuota"]),
                            Tipo = row["Tipo"].ToString(),
                            TipoFactor = row["TipoFactor"].ToString()
                        };
                        List.Add(item);
                    }
                    return List;
                }

                return List;
            }
            catch (Exception e)
            {
                // Only the message of the original exception is kept, prefixed with the method
                // name.
                throw new Exception(string.Format("getImpuestos: {0}", e.Message));
            }
        }
        /// <summary>
        /// Script-based import that pairs concepts with the document's detail rows by position and
        /// noIdentificacion. For each paired concept it deletes that detail's stored taxes at once,
        /// merges repeated taxes in memory, and queues conditional inserts that EjecutaInserciones
        /// runs every buffer rows. It also marks each processed invoice with Actualizado = 1 in the
        /// same batch.
        /// </summary>
        public void GuardaImpuestosDeLosProductosMismoDetalle(System.Data.DataTable dt, int buffer) {
            try
            {

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWLOADING",
                });

                var Maseter = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                };

                var headerTable = Maseter.GetHeaderTableName(BookName);

                if (dt != null && dt.Rows.Count > 0 && dt.Columns.Contains("uuid"))
                {
                    // This counter starts at 0 and is compared with MaxBuffer - 1 below.
                    int maxBuffer = 0;

                    // Holds the T-SQL for the current batch: conditional inserts and the
                    // Actualizado updates. EjecutaInserciones wraps it in a transaction.
                    StringBuilder SbScript = new StringBuilder();

                    // Only the header name is needed here; detail rows come from doc.dtDet instead
                    // of a join.
                    string ComprobanteTableName = Maseter.GetHeaderTableName("gComprobanteSATENC");

                    int MaxBuffer = buffer;
                    CLS_Book Book = new CLS_Book();
                    // One document object for the gComprobanteSATENC book is reused for every row;
                    // SetNumDocto repositions it on each invoice.
                    CLS_Book_Document doc = new CLS_Book_Document(Book.GetBook("gComprobanteSATENC"));



                    for (int i = 0; i < dt.Rows.Count; i++) {

                        DataRow row = dt.Rows[i];
                        string UUIDsat = row["uuid"].ToString().Trim();
                        int NUM_DOC = Convert.ToInt32(row["NUM_DOC"]);

                        // Same XML lookup by UUID as the other routines.
                        object xmlSAT = SqlHelper.ExecuteScalar(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", "XmlSAT", "gMaestraSAT", "UUIDSAT", SqlText(UUIDsat)), ConnectionString).ToString();
                        string xmlstring = "";

                        if (xmlSAT != null)
                            xmlstring = xmlSAT.ToString().Trim();

                        if (!String.IsNullOrEmpty(xmlstring)) {
                            CfdLib.Comprobante Cfdi = CfdLib.Comprobante.Deserialize(xmlstring);

                            if (Cfdi != null)
                            {
                                // Finds the gComprobanteSATENC header whose idgMaestraSAT is this
                                // invoice. Convert.ToInt32 turns a null result into 0.
                                object Det = SqlHelper.ExecuteScalar(String.Format("select num_doc from {0} where idgMaestraSAT = {1}", ComprobanteTableName, NUM_DOC), ConnectionString);

                                int iddoc = Convert.ToInt32(Det);
                                // From here on, doc.dtDet is indexed by position p, so its rows
                                // have to line up with the order of the XML concepts.
                                doc.SetNumDocto(iddoc);

                                if (Cfdi.Conceptos != null && Cfdi.Conceptos.Count > 0)
                                {
                                    // p advances only for concepts that have taxes. For example,
                                    // if concepts A (taxed), B (untaxed) and C (taxed) meet detail
                                    // rows [A, C], A is paired with row 0, B leaves p at 1, and C
                                    // is paired with row 1.
                                    int p = 0;
                                    foreach (CfdLib.ComprobanteConcepto concepto in Cfdi.Conceptos)
                                    {
                                        //Aqui los Impuestos
                                        if (concepto.Impuestos != null)
                                        {
                                            if (concepto.Impuestos.Traslados != null || concepto.Impuestos.Retenciones != null)
                                            {
                                                if ((concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Count > 0) || (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Count > 0))
                                                {
                                                    // When the detail at p carries a different
                                                    // noIdentificacion (compared case-insensitively),
                                                    // the concept is skipped and p moves on; it is not
                                                    // compared with later rows. Once p passes the last
                                                    // detail row, the indexer throws and the whole run
                                                    // ends in the catch block.
                                                    if (String.Compare(concepto.NoIdentificacion, doc.dtDet.Rows[p]["noIdentificacion"].ToString().Trim(), true) != 0)
                                                    {
                                                        p++;
                                                        continue;
                                                    }

                                                    int IdDet = 0;

                                                    // The delete that follows runs immediately on its
                                                    // own call, outside the batch transaction, against
                                                    // the table named by BookName and for this detail
                                                    // only.
                                                    IdDet = Convert.ToInt32(doc.dtDet.Rows[p]["Iddet"]);


                                                    //Borrar Detalle
                                                    SqlHelper.ExecuteNonQuery(String.Format("delete {0} where idDetalle = {1}", BookName, IdDet), ConnectionString);
                                            
                                                    //Inserta los impuestos del producto
                                                    var IList = new List<CLS_ImpuestoProductoInfo>();

                                                    // IList is built fresh for each concept, so repeated
                                                    // taxes merge in memory: two IVA transfers at 0.16
                                                    // with Importe 16 and 4 become one item with Importe
                                                    // 20, keeping the Base of the first.
                                                    if (concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Count > 0)
                                                    {
                                                        foreach (CfdLib.ComprobanteConceptoImpuestosTraslado Traslado in concepto.Impuestos.Traslados)
                                                        {

                                                            // Same match key as in the bulk routine, but applied
                                                            // to this concept's own list.
                                                            var li = IList.Find(x => x.IdDetalle == IdDet && String.Compare(x.Impuesto, Traslado.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Traslado.TasaOCuota && String.Compare(x.Tipo, "Traslado", true) == 0 && String.Compare(x.TipoFactor, Traslado.TipoFactor.ToString(), true) == 0);

                                                            if (li == null)
                                                            {
                                                                IList.Add(new CLS_ImpuestoProductoInfo
                                                                {
                                                                    Base = Traslado.Base,
                                                                    IdDetalle = IdDet,
                                                                    Importe = Traslado.Importe,
                                                                    Impuesto = Traslado.Impuesto.ToString(),
                                                                    TasaOCuota = Traslado.TasaOCuota,
                                                                    Tipo = "Traslado",
                                                                    TipoFactor = Traslado.TipoFactor.ToString()
                                                                });
                                                            }
                                                            else
                                                            {
                                                                //Actualiza el Importe
                                                                li.Importe += Traslado.Importe;
                                                            }
                                                        }
                                                    }

                                                    // Withholdings merge on the same key with Tipo
                                                    // "Retencion".
                                                    if (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Count > 0)
                                                    {
                                                        foreach (CfdLib.ComprobanteConceptoImpuestosRetencion Retencion in concepto.Impuestos.Retenciones)
                                                        {
                                                            var li = IList.Find(x => x.IdDetalle == IdDet && String.Compare(x.Impuesto, Retencion.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Retencion.TasaOCuota && String.Compare(x.Tipo, "Retencion", true) == 0 && String.Compare(x.TipoFactor, Retencion.TipoFactor.ToString(), true) == 0);

                                                            if (li == null)
                                                            {
                                                                IList.Add(new CLS_ImpuestoProductoInfo
                                                                {
                                                                    Base = Retencion.Base,
                                                                    IdDetalle = IdDet,
                                                                    Importe = Retencion.Importe,
                                                                    Impuesto = Retencion.Impuesto.ToString(),
                                                                    TasaOCuota = Retencion.TasaOCuota,
                                                                    Tipo = "Retencion",
                                                                    TipoFactor = Retencion.TipoFactor.ToString()
                                                                });                                                                
                                                            }
                                                            else
                                                            {
                                                                //Actualiza el Importe
                                                                li.Importe += Retencion.Importe;
                                                            }
                                                        }
                                                    }

                                                    if (IList.Count > 0)
                                                    {
                                                        // Each merged item becomes a guarded insert; the
                                                        // existence test compares IdDetalle, Tipo, Impuesto
                                                        // and TipoFactor only.
                                                        foreach (CLS_ImpuestoProductoInfo item in IList)
                                                        {
                                                            StringBuilder SbTemp = new StringBuilder();
                                                            SbTemp.AppendLine(string.Format("if not exists(select num_doc from {0} where IdDetalle = {1} and Tipo = '{2}' and Impuesto = '{3}' and TipoFactor = '{4}')",
                                                            headerTable, item.IdDetalle, SqlText(item.Tipo), SqlText(item.Impuesto), SqlText(item.TipoFactor)));
                                                            SbTemp.AppendLine("begin");
                                                            SbTemp.AppendLine(string.Format("   insert into {0}({1}, {2}, {3}, {4}, {5}, {6}, {7}, {8})",
                                                            headerTable, "Num_Doc", "IdDetalle", "Tipo", "Impuesto", "TipoFactor", "TasaOCuota", "Base", "Importe"));
                                                            // Text values are quoted and escaped with SqlText;
                                                            // TasaOCuota, Base and Importe are written through
                                                            // string.Format's default formatting.
                                                            SbTemp.AppendLine(string.Format("   values(@NextFolio, {0}, '{1}', '{2}', '{3}', {4}, {5}, {6});",
                                                            item.IdDetalle, SqlText(item.Tipo), SqlText(item.Impuesto), SqlText(item.TipoFactor), item.TasaOCuota, item.Base, item.Importe));
                                                            // The folio advances only inside begin/end, so an
                                                            // item that already exists uses up no folio number.
                                                            SbTemp.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                                            SbTemp.AppendLine("end");

                                                            SbScript.AppendLine(SbTemp.ToString());
                                                        }
                                                    }
                                                    // Moves to the next detail row after a taxed concept
                                                    // is processed.
                                                    p++;
                                                }
                                            }
                                        }
                                    }
                                }

                                // The flush happens after buffer records, or on the last row. The
                                // "Actualizado" update is appended on every row before the check,
                                // so it runs in the same batch as the row's taxes.
                                SbScript.AppendLine(string.Format("update {0} set [Actualizado] = 1 where num_doc = {1};", "gMaestraSAT", NUM_DOC));
                                // With buffer 1 the test value is 0, so every processed row is
                                // flushed on its own; with buffer 0 it is -1 and never matches, so
                                // flushes happen only on the last row and in the tail flush after
                                // the loop.
                                if (maxBuffer == MaxBuffer - 1 || i == dt.Rows.Count - 1)
                                {
                                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() {
                                        StepCustom = "MESSAGE",
                                        StrValue = "Ejecutando Insersiones..."
                                    });
                                    // The batch runs in one transaction that also stores the
                                    // advanced folio back into dbconf_bloq.
                                    EjecutaInserciones(SbScript);
                                    // The next batch starts empty once the current one has run.
                                    SbScript = new StringBuilder();
                                    maxBuffer = 0;
                                }
                                else {
                                    maxBuffer = maxBuffer + 1;
                                }

                                // Like the flush test, these events fire only for rows whose XML
                                // deserialized.
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                                {
                                    StepCustom = "UPDATEROW",
                                    BoolValue = true,
                                    Obj = row
                                });

                                //Avisa el avance que se lleva del proceso
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                                {
                                    StepCustom = "PROGRESS",
                                    IntValue = i
                                });
                            }
                        }
                    }
                    // Runs any script left after the last in-loop flush, for instance when the
                    // final input rows had no XML.
                    if (SbScript.Length > 0)
                        EjecutaInserciones(SbScript);
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINISHED"
                });
            }
            catch (Exception e)
            {
                // Logs the message to a text file, then reports CANCELLED or ERROR in the same way
                // as the first routine.
                CLS_FileAccess.WriteTextFile("Log.txt", e.Message);
                if (CallBack.CancellationPending)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "CANCELLED"
                    });
                }
                else
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "ERROR",
                        StrValue = String.Format("ProcessData: {0}", e.Message)
                    });
                }
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "HIDELOADING"
                });
            }
        }

        /// <summary>
        /// Script-based import that also rebuilds document-level taxes. For each invoice it deletes
        /// and re-inserts product taxes per detail, deletes the Aud_ImpuestosTraslados and
        /// Aud_ImpuestosRetenciones rows for the invoice, and queues inserts for its global
        /// transfers, global withholdings and implocal local taxes. The six script buffers are run
        /// in a fixed order every 500 input rows and on the last row.
        /// </summary>
        public void GuardaImpuestosDeLosProductos(System.Data.DataTable dt)
        {
            try
            {

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWLOADING",
                });

                var Maseter = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                };

                var headerTable = Maseter.GetHeaderTableName(BookName);

                if (dt != null && dt.Rows.Count > 0 && dt.Columns.Contains("uuid"))
                {
                    // Fixed batch size. maxBuffer starts at 0 and flushes at 499, so the first
                    // batch covers 500 rows; the reset to 0 is followed by the increment below, so
                    // later batches cover 499 rows.
                    int MaxBuffer = 500;
                    int maxBuffer = 0;

                    StringBuilder SbImpuestos = new StringBuilder();
                    // SbScript gets the per-detail deletes and SbE the guarded product-tax
                    // inserts; both are cleared after each flush.
                    StringBuilder SbScript = new StringBuilder();

                    StringBuilder SbRetD = new StringBuilder();
                    // SbRetD and SbRetE get the per-invoice deletes of transfers and withholdings,
                    // SbD the transfer inserts and SbImpuestos the withholding inserts.
                    StringBuilder SbRetE = new StringBuilder();
                    StringBuilder SbD = new StringBuilder();
                    StringBuilder SbE = new StringBuilder();

                    for (int i = 0; i < dt.Rows.Count; i++)
                    {
                        DataRow row = dt.Rows[i];
                        string UUIDsat = row["uuid"].ToString().Trim();
                        int NUM_DOC = Convert.ToInt32(row["NUM_DOC"]);

                        object xmlSAT = SqlHelper.ExecuteScalar(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", "XmlSAT", "gMaestraSAT", "UUIDSAT", SqlText(UUIDsat)), ConnectionString).ToString();
                        string xmlstring = "";

                        if (xmlSAT != null)
                            xmlstring = xmlSAT.ToString().Trim();

                        if (!String.IsNullOrEmpty(xmlstring))
                        {
                            CfdLib.Comprobante Cfdi = CfdLib.Comprobante.Deserialize(xmlstring);

                            if (Cfdi != null && Cfdi.Conceptos != null && Cfdi.Conceptos.Count > 0)
                            {
                                // The comprobante table names are resolved again for each invoice.
                                string ComprobanteTableName = Maseter.GetHeaderTableName("gComprobanteSATENC");
                                string ComprobanteDetTableName = Maseter.GetDetailTableName("gComprobanteSATENC");

                                // Dts lists every detail id of the invoice. The query has no ORDER
                                // BY, and the concept loop picks from it by the position r.
                                DataTable Dts = SqlHelper.ExecuteDatatable(String.Format("select Det.iddet from {0} Det " +
                                            "left outer join {1} Enc " +
                                            "on (Enc.Num_Doc = Det.Num_doc) where enc.num_doc > 0 and {2} = {3}",
                                            ComprobanteDetTableName, ComprobanteTableName, "IdgMaestraSAT", NUM_DOC), ConnectionString);
                                
                                // r advances once for each concept without taxes and once for each
                                // taxed concept that got a detail id, keeping it in step with the
                                // concept's position when every lookup succeeds.
                                int r = 0;

                                foreach (CfdLib.ComprobanteConcepto concepto in Cfdi.Conceptos)
                                {
                                    //Aqui los Impuestos
                                    if (concepto.Impuestos == null)
                                    {
                                        // Concepts with no Impuestos element, with neither list,
                                        // or with both lists empty only advance r.
                                        r++;
                                        continue;
                                    }
                                    else
                                    {
                                        if (concepto.Impuestos.Traslados == null && concepto.Impuestos.Retenciones == null)
                                        {
                                            r++;
                                            continue;
                                        }
                                        else
                                        {
                                            if ((concepto.Impuestos.Traslados == null || concepto.Impuestos.Traslados.Count <= 0) && (concepto.Impuestos.Retenciones == null || concepto.Impuestos.Retenciones.Count <= 0))
                                            {
                                                r++;
                                                continue;
                                            }
                                            else
                                            {
                                                //Obtengo el Iddet de gComprobanteSATDet
                                                DataTable Det = SqlHelper.ExecuteDatatable(string.Format("select Det.iddet from {5} Det " +
                                                "left outer join {6} Enc " +
                                                "on (Enc.Num_Doc = Det.Num_doc) where Enc.{0} = {7} and enc.num_doc > 0",
                                                "IdgMaestraSAT", "noIdentificacion", concepto.NoIdentificacion, "Descripcion",
                                                concepto.Descripcion, ComprobanteDetTableName, ComprobanteTableName, NUM_DOC),
                                                ConnectionString);

                                                // The preceding lookup fills only placeholders 0, 5,
                                                // 6 and 7, so it filters by invoice alone;
                                                // noIdentificacion and Descripcion are passed but
                                                // appear nowhere in the query text.
                                                int IdDet = 0;

                                                if (Det != null && Det.Rows.Count > 0)
                                                {

                                                    // With several details the id is taken by position:
                                                    // for details [10, 11, 12] and concepts taxed,
                                                    // untaxed, taxed, r goes 0, 1, 2 and the concepts
                                                    // get 10 and 12. A single detail is used for every
                                                    // taxed concept.
                                                    if (Det.Rows.Count > 1)
                                                    {
                                                        if (Dts != null && Dts.Rows.Count > 0)
                                                        {
                                                            IdDet = Convert.ToInt32(Dts.Rows[r][0]);
                                                        }
                                                        else {
                                                            IdDet = Convert.ToInt32(Det.Rows[0][0]);
                                                        }
                                                    }
                                                    else {
                                                        IdDet = Convert.ToInt32(Det.Rows[0][0]);
                                                    }
                                                    
                                                }
                                                
                                                // IdDet stays 0 only when the lookup returned no
                                                // rows; r is then not advanced.
                                                if (IdDet > 0)
                                                {
                                                    //Inserta los impuestos del producto
                                                    var IList = new List<CLS_ImpuestoProductoInfo>();

                                                    // Repeated taxes of the concept merge in memory on
                                                    // the same key as in the other routines.
                                                    if (concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Count > 0)
                                                    {
                                                        foreach (CfdLib.ComprobanteConceptoImpuestosTraslado Traslado in concepto.Impuestos.Traslados)
                                                        {

                                                            var li = IList.Find(x => x.IdDetalle == IdDet && String.Compare(x.Impuesto, Traslado.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Traslado.TasaOCuota && String.Compare(x.Tipo, "Traslado", true) == 0 && String.Compare(x.TipoFactor, Traslado.TipoFactor.ToString(), true) == 0);

                                                            if (li == null)
                                                            {
                                                                IList.Add(new CLS_ImpuestoProductoInfo
                                                                {
                                                                    Base = Traslado.Base,
                                                                    IdDetalle = IdDet,
                                                                    Importe = Traslado.Importe,
                                                                    Impuesto = Traslado.Impuesto.ToString(),
                                                                    TasaOCuota = Traslado.TasaOCuota,
                                                                    Tipo = "Traslado",
                                                                    TipoFactor = Traslado.TipoFactor.ToString()
                                                                });
                                                            }
                                                            else
                                                            {
                                                                //Actualiza el Importe
                                                                li.Importe += Traslado.Importe;
                                                            }
                                                        }
                                                    }

                                                    if (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Count > 0)
                                                    {
                                                        foreach (CfdLib.ComprobanteConceptoImpuestosRetencion Retencion in concepto.Impuestos.Retenciones)
                                                        {
                                                            var li = IList.Find(x => x.IdDetalle == IdDet && String.Compare(x.Impuesto, Retencion.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Retencion.TasaOCuota && String.Compare(x.Tipo, "Retencion", true) == 0 && String.Compare(x.TipoFactor, Retencion.TipoFactor.ToString(), true) == 0);

                                                            if (li == null)
                                                            {
                                                                IList.Add(new CLS_ImpuestoProductoInfo
                                                                {
                                                                    Base = Retencion.Base,
                                                                    IdDetalle = IdDet,
                                                                    Importe = Retencion.Importe,
                                                                    Impuesto = Retencion.Impuesto.ToString(),
                                                                    TasaOCuota = Retencion.TasaOCuota,
                                                                    Tipo = "Retencion",
                                                                    TipoFactor = Retencion.TipoFactor.ToString()
                                                                });
                                                            }
                                                            else
                                                            {
                                                                //Actualiza el Importe
                                                                li.Importe += Retencion.Importe;
                                                            }
                                                        }
                                                    }

                                                    if (IList.Count > 0)
                                                    {
                                                        // One delete is queued per merged item, so a detail
                                                        // with three distinct taxes gets the same delete
                                                        // three times; all of them run before any insert
                                                        // because SbScript is executed first.
                                                        foreach (CLS_ImpuestoProductoInfo item in IList)
                                                        {
                                                            StringBuilder ScriptDelete = new StringBuilder();
                                                            ScriptDelete.AppendLine(String.Format(" delete {0} where IdDetalle = {1}", headerTable, item.IdDetalle));
                                                            SbScript.AppendLine(ScriptDelete.ToString());
                                                        }

                                                        // The existence test here also compares TasaOCuota,
                                                        // so items that differ only by rate are each
                                                        // inserted.
                                                        foreach (CLS_ImpuestoProductoInfo item in IList)
                                                        {
                                                            StringBuilder SbTemp = new StringBuilder();
                                                            SbTemp.AppendLine(string.Format("if not exists(select num_doc from {0} where IdDetalle = {1} and Tipo = '{2}' and Impuesto = '{3}' and TipoFactor = '{4}' and TasaOCuota = {5})",
                                                            headerTable, item.IdDetalle, SqlText(item.Tipo), SqlText(item.Impuesto), SqlText(item.TipoFactor), item.TasaOCuota));
                                                            SbTemp.AppendLine("begin");
                                                            SbTemp.AppendLine(string.Format("   insert into {0}({1}, {2}, {3}, {4}, {5}, {6}, {7}, {8})",
                                                            headerTable, "Num_Doc", "IdDetalle", "Tipo", "Impuesto", "TipoFactor", "TasaOCuota", "Base", "Importe"));
                                                            SbTemp.AppendLine(string.Format("   values(@NextFolio, {0}, '{1}', '{2}', '{3}', {4}, {5}, {6});",
                                                            item.IdDetalle, SqlText(item.Tipo), SqlText(item.Impuesto), SqlText(item.TipoFactor), item.TasaOCuota, item.Base, item.Importe));
                                                            SbTemp.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                                            SbTemp.AppendLine("end");

                                                            SbE.AppendLine(SbTemp.ToString());
                                                        }
                                                    }
                                                    r++;
                                                }
                                            }
                                        }
                                    }
                                }

                                CfdLib.Comprobante j = new CfdLib.Comprobante();
                                j.Complemento = new CfdLib.ComprobanteComplemento();
                                j.Complemento.Any = Cfdi.Complemento.Any;

                                

                                StringBuilder SbDelete = new StringBuilder();
                                // The invoice's stored global and local taxes are removed before
                                // the re-insert; both delete buffers run after the product inserts
                                // and before SbD and SbImpuestos.
                                SbDelete.AppendLine(String.Format(" delete Aud_ImpuestosTraslados where IdComprobante = {0} ", Convert.ToInt32(NUM_DOC)));
                                SbRetD.AppendLine(SbDelete.ToString());
                                StringBuilder SbDeleteRetenciones = new StringBuilder();
                                SbDeleteRetenciones.AppendLine(String.Format(" delete Aud_ImpuestosRetenciones where IdComprobante = {0} ", Convert.ToInt32(NUM_DOC)));
                                SbRetE.AppendLine(SbDeleteRetenciones.ToString());

                                // Global transfers are mapped from the tax code: "1"/"001" to ISR,
                                // "2"/"002" to IVA and "003" to IEPS; any other code leaves the
                                // name empty.
                                if (Cfdi.Impuestos != null && Cfdi.Impuestos.Traslados != null)
                                foreach (CfdLib.ComprobanteImpuestosTraslado traslado in Cfdi.Impuestos.Traslados)
                                {
                                    StringBuilder SbT = new StringBuilder();
                                    string impuesto = "";
                                    switch (traslado.Impuesto)
                                    {
                                        case "1":
                                        case "001":
                                            impuesto = "ISR";
                                            break;
                                        case "2":
                                        case "002":
                                            impuesto = "IVA";
                                            break;
                                        case "003":
                                            impuesto = "IEPS";
                                            break;
                                    }

                                    // Tasa and importe are written as quoted string literals, so
                                    // the server converts them to the column types.
                                    SbT.AppendLine("insert into Aud_ImpuestosTraslados(NUM_DOC, USUARIO, impuesto, tipoFactor, IdComprobante, tasa, importe)");
                                    SbT.AppendLine(String.Format(" values(@NextFolio,'{0}', '{1}', '{2}', '{3}', '{4}','{5}')", SqlText(GLOBAL.gUsuario.Login), impuesto, traslado.TipoFactor.ToString(), NUM_DOC, traslado.TasaOCuota, traslado.Importe));
                                    SbT.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                    SbD.AppendLine(SbT.ToString());
                                }

                                // Global withholdings use the same code mapping and store no rate
                                // or factor.
                                if (Cfdi.Impuestos != null && Cfdi.Impuestos.Retenciones != null)
                                foreach (CfdLib.ComprobanteImpuestosRetencion retencion in Cfdi.Impuestos.Retenciones)
                                {
                                    StringBuilder SbT = new StringBuilder();
                                    string impuesto = "";
                                    switch (retencion.Impuesto)
                                    {
                                        case "1":
                                        case "001":
                                            impuesto = "ISR";
                                            break;
                                        case "2":
                                        case "002":
                                            impuesto = "IVA";
                                            break;
                                        case "003":
                                            impuesto = "IEPS";
                                            break;
                                    }

                                    SbT.AppendLine("insert into Aud_ImpuestosRetenciones(NUM_DOC, USUARIO, impuesto, IdComprobante,  importe)");
                                    SbT.AppendLine(String.Format(" values(@NextFolio,'{0}', '{1}', '{2}', '{3}')", SqlText(GLOBAL.gUsuario.Login), impuesto.ToString(), NUM_DOC, retencion.Importe));
                                    SbT.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                    SbImpuestos.AppendLine(SbT.ToString());
                                }

                                // Scans the complement's elements by qualified name, so only an
                                // element spelled exactly implocal:ImpuestosLocales is read.
                                foreach (XmlElement xmlNode in Cfdi.Complemento.Any)
                                {
                                    if (xmlNode.Name == "implocal:ImpuestosLocales")
                                    {   //todos los impuestos trasladados
                                        if (xmlNode.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
                                        {
                                            // Each TrasladosLocales element is read into a
                                            // DataSet; its attributes become the columns of the
                                            // first table, which supply ImpLocTrasladado,
                                            // TasadeTraslado and Importe. Local transfers are
                                            // stored with an empty tipoFactor.
                                            for (int hijo = 0; hijo < xmlNode.GetElementsByTagName("implocal:TrasladosLocales").Count; hijo++)
                                            {
                                                XmlTextReader jsonString = new XmlTextReader(xmlNode.GetElementsByTagName("implocal:TrasladosLocales").Item(hijo).OuterXml, System.Xml.XmlNodeType.Element, null);
                                                DataSet ds = new DataSet();
                                                ds.ReadXml(jsonString);

                                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                                {
                                                    StringBuilder SbT = new StringBuilder();
                                                    SbT.AppendLine("insert into Aud_ImpuestosTraslados(NUM_DOC, USUARIO, impuesto, tipoFactor, IdComprobante, tasa, importe)");
                                                    SbT.AppendLine(String.Format(" values(@NextFolio,'{0}', '{1}', '{2}', '{3}', '{4}','{5}')", SqlText(GLOBAL.gUsuario.Login), SqlText(dRow["ImpLocTrasladado"].ToString()), "", NUM_DOC, Convert.ToDecimal(dRow["TasadeTraslado"].ToString()), Convert.ToDecimal(dRow["Importe"].ToString())));
                                                    SbT.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                                    SbD.AppendLine(SbT.ToString());
                                                }

                                            }
                                        }

                                        //todos los impuestos retenidos
                                        if (xmlNode.GetElementsByTagName("implocal:RetencionesLocales").Count > 0)
                                        {
                                            // Each RetencionesLocales element is parsed the same
                                            // way and its ImpLocRetenido and Importe become a
                                            // withholding row.
                                            for (int hijo = 0; hijo < xmlNode.GetElementsByTagName("implocal:RetencionesLocales").Count; hijo++)
                                            {
                                                XmlTextReader jsonString = new XmlTextReader(xmlNode.GetElementsByTagName("implocal:RetencionesLocales").Item(hijo).OuterXml, System.Xml.XmlNodeType.Element, null);
                                                DataSet ds = new DataSet();
                                                ds.ReadXml(jsonString);

                                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                                {
                                                    StringBuilder SbT = new StringBuilder();
                                                    SbT.AppendLine("insert into Aud_ImpuestosRetenciones(NUM_DOC, USUARIO, impuesto, IdComprobante,  importe)");
                                                    SbT.AppendLine(String.Format(" values(@NextFolio,'{0}', '{1}', '{2}','{3}')", SqlText(GLOBAL.gUsuario.Login), SqlText(dRow["ImpLocRetenido"].ToString()), NUM_DOC, Convert.ToDecimal(dRow["Importe"].ToString())));
                                                    SbT.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                                    SbImpuestos.AppendLine(SbT.ToString());
                                                }

                                            }
                                        }
                                    }
                                }
                            }
                        }

                        // Every input row reaches this test, including rows without XML, so the
                        // row count alone decides when a batch runs.
                        if (maxBuffer == MaxBuffer - 1 || dt.Rows.Count == i + 1)
                        {
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                            {
                                StepCustom = "MESSAGE",
                                StrValue = "Ejecutando Insersiones..."
                            });
                            // Each call is a separate transaction, run in this order: detail
                            // deletes, product inserts, invoice deletes, transfer inserts,
                            // withholding inserts. If a later call fails, the earlier ones stay
                            // committed.
                            EjecutaInserciones(SbScript);
                            EjecutaInserciones(SbE);
                            EjecutaInserciones(SbRetD);
                            EjecutaInserciones(SbRetE);
                            EjecutaInserciones(SbD);
                            EjecutaInserciones(SbImpuestos);


                            // SbE and SbScript are replaced with empty builders for the next
                            // batch.
                            SbE = new StringBuilder();
                            SbScript = new StringBuilder();
                            maxBuffer = 0;
                        }
                        // Increments after every row, including right after a reset.
                        maxBuffer = maxBuffer + 1;
                        // UPDATEROW and PROGRESS fire for every input row in this routine, whether
                        // or not it had XML.
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "UPDATEROW",
                            BoolValue = true,
                            Obj = row
                        });

                        //Avisa el avance que se lleva del proceso
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "PROGRESS",
                            IntValue = i
                        });

                    }
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINISHED"
                });
            }
            catch (Exception e)
            {
                CLS_FileAccess.WriteTextFile("Ernesto.txt", e.Message);
                if (CallBack.CancellationPending)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "CANCELLED"
                    });
                }
                else
                {
                    // Here the error text goes in MssgDet, while the other routines put it in
                    // StrValue.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "ERROR",
                        MssgDet = String.Format("ProcessData: {0}", e.Message)
                    });
                }
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "HIDELOADING"
                });
            }
        }

        private void EjecutaInserciones(StringBuilder InsertScript) {

            StringBuilder SbScript = new StringBuilder();

            SbScript.AppendLine("begin tran");
            SbScript.AppendLine("begin try");
            SbScript.AppendLine("declare @NextFolio int;");
            // Only the dbconf_bloq row for this book with estatus 'A' supplies the starting folio.
            SbScript.AppendLine(string.Format("select @NextFolio = fol_act from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", BookName));

            // An empty batch appends nothing, but the folio is still read and written back
            // unchanged.
            if (!string.IsNullOrEmpty(InsertScript.ToString()))
            {
                SbScript.AppendLine(InsertScript.ToString());
            }

            // With fol_act at 100 and three inserts run, the rows get 100, 101 and 102, and
            // fol_act becomes 103.
            SbScript.AppendLine(string.Format("update dbconf_bloq set fol_act = @NextFolio where des_bloq = '{0}' and estatus = 'A';", BookName));

            SbScript.AppendLine("commit tran;");
            SbScript.AppendLine("end try");
            // throw re-raises the original error after the rollback, so the calling routine's
            // catch block receives it.
            SbScript.AppendLine("begin catch");
            SbScript.AppendLine("rollback tran;");
            SbScript.AppendLine("throw;");
            SbScript.AppendLine("end catch");

            // The wrapper lines are always present at this point, so the batch is always sent.
            if (!string.IsNullOrEmpty(SbScript.ToString()))
            {
                SqlHelper.ExecuteNonQuery(SbScript.ToString(), ConnectionString, 999);
            }
        }

        /// <summary>
        /// Doubles single quotes so a value fits inside a quoted T-SQL literal, for example a'b
        /// becomes a''b. Null is returned unchanged, which string.Format writes as empty text.
        /// </summary>
        private static string SqlText(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Turns a comma-separated list into quoted, escaped literals for an IN clause: abc, 'def'
        /// becomes 'abc', 'def'. An empty string gives one empty literal; values must not be null.
        /// </summary>
        private static string SqlTextList(string values)
        {
            StringBuilder list = new StringBuilder();
            foreach (string value in values.Split(','))
            {
                string item = value.Trim().Trim('\'');
                if (list.Length > 0)
                    list.Append(", ");
                list.Append("'").Append(SqlText(item)).Append("'");
            }
            return list.ToString();
        }

        
        /// <summary>
        /// Returns the Num_doc and UUID of the invoices of one year, month and origin, leaving out
        /// comprobantes of type PAGO; the result feeds the import routines directly.
        /// </summary>
        public DataTable GetXMLs(int Year, int Month, string Origin)
        {
            try
            {
                StringBuilder information = new StringBuilder();
                information.Append(string.Format("SELECT {0},{1} as UUID ", "Num_doc", "UUIDSAT"));
                information.Append(string.Format("FROM {0} ", new CLS_gMaestraSAT_DAL().BookName));
                // MesSAT is compared with the Spanish month name from GetMonth, so Month must be
                // between 1 and 12.
                information.Append(string.Format("WHERE {0} = {1} AND {2} = '{3}' AND {4} = '{5}' AND {6} <> 'PAGO'",
                "AnioSAT", Year, "MesSAT", GetMonth(Month), "OrigenSAT", SqlText(Origin), "TipoComprobanteSAT"));

                return SqlHelper.ExecuteDatatable(information.ToString(), ConnectionString, 999);
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("GetXML: {0}", e.Message));
            }
        }
        /// <summary>
        /// Same result shape as GetXMLs, selecting by invoicing date instead of year and month.
        /// </summary>
        public DataTable GetXMLsRangoFecha(string FhaIni, string FhaFin, string Origin)
        {
            try
            {
                StringBuilder information = new StringBuilder();
                information.Append(string.Format("SELECT {0},{1} as UUID ", "Num_doc", "UUIDSAT"));
                information.Append(string.Format("FROM {0} ", new CLS_gMaestraSAT_DAL().BookName));
                // BETWEEN includes both ends; the dates are passed as text and converted by the
                // server.
                information.Append(string.Format("WHERE {0} BETWEEN '{1}' and '{2}' and {3} = '{4}' and {5} <> 'PAGO'",
                "FechaFacturacionSAT", SqlText(FhaIni), SqlText(FhaFin), "OrigenSAT", SqlText(Origin), "TipoComprobanteSAT"));

                return SqlHelper.ExecuteDatatable(information.ToString(), ConnectionString, 999);
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("GetXML: {0}", e.Message));
            }
        }

        /// <summary>
        /// Maps 1 to "Enero" through 12 to "Diciembre"; any other value fails the array index and
        /// is rethrown with the "GetMonth: " prefix.
        /// </summary>
        public string GetMonth(int Month) {
            try
            {
                string[] meses = new string[] { "Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre" };
                return meses[Month - 1];
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("GetMonth: {0}", e.Message));
            }
        }
        /// <summary>
        /// Copies all rows of dt into the named table in one transaction, then clears dt. The
        /// parameter named BookName hides the property of the same name, so the destination is
        /// whatever table name the caller passes.
        /// </summary>
        private string InsertBulk(DataTable dt, string BookName)
        {
            try
            {
                using (SqlConnection cnn = new SqlConnection(ConnectionString))
                {
                    cnn.Open();
                    using (SqlTransaction tran = cnn.BeginTransaction())
                    {
                        // With default options, SqlBulkCopy maps source columns to destination
                        // columns by position.
                        using (SqlBulkCopy bc = new SqlBulkCopy(cnn, SqlBulkCopyOptions.Default, tran))
                        {
                            bc.DestinationTableName = BookName;

                            // The batch size is the row count, so the whole table goes in one
                            // batch; an empty table gives 0, which SqlBulkCopy also treats as a
                            // single batch.
                            bc.BatchSize = dt.Rows.Count;
                            // BulkCopyTimeout is in seconds.
                            bc.BulkCopyTimeout = 9999;
                            try
                            {
                                bc.WriteToServer(dt);
                                tran.Commit();
                            }
                            catch (Exception ex)
                            {

                                // After the rollback the error is wrapped here and again by the
                                // outer catch, so the caller sees the "InsertBulk: " prefix twice.
                                tran.Rollback();
                                throw new Exception(string.Format("InsertBulk: {0}", ex.Message));
                            }
                            bc.Close();
                        }

                    }
                    cnn.Close();
                }
                // Clearing happens only after a successful commit, so the caller's table is empty
                // when this returns.
                dt.Clear();
                return string.Empty;
            }
            catch (Exception e)
            {

                throw new Exception(string.Format("InsertBulk: {0}", e.Message));
            }
        }

        /// <summary>
        /// Bulk-copy import without the duplicate check: every transfer and withholding of a
        /// matched concept becomes a new row. Each input row runs in its own try block, so a
        /// failing invoice is reported through UPDATEROW with its message and the loop goes on.
        /// Batching and folio handling follow the first routine, with maxImport as the batch size.
        /// </summary>
        public void GuardaImpuestosPorConcepto(System.Data.DataTable dt, int maxImport)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWLOADING",
                });
                CLS_MAESTRA Maseter = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                };
                string headerTable = Maseter.GetHeaderTableName(BookName);

                if (dt != null && dt.Rows.Count > 0 && dt.Columns.Contains("uuid"))
                {
                    // Starts at 1 like the first routine, so batches hold exactly maxImport
                    // counted rows.
                    int maxBuffer = 1;

                    //define script de comprobantes
                    string ComprobanteTableName = Maseter.GetHeaderTableName("gComprobanteSATENC");
                    string ComprobanteDetTableName = Maseter.GetDetailTableName("gComprobanteSATENC");
                    //Refresca esquema
                    CLS_gMaestraSAT_BAL gMaestraSAT = new CLS_gMaestraSAT_BAL();
                    CLS_gMaestraSAT_DAL dal = new CLS_gMaestraSAT_DAL();
                    CLS_Book Book = new CLS_Book();
                    CLS_BookInfo BookInfo = Book.GetBook(BookName);

                    DataTable ImpuestosTable = gMaestraSAT.GetTableSchema(BookName, "1");

                    // Base folio for numbering, with ActualSerieFolio counting the rows queued in
                    // the batch.
                    int PostSerieFolio = dal.GetFolioOnly(BookName);
                    int ActualSerieFolio = 0;

                    for (int i = 0; i < dt.Rows.Count; i++)
                    {
                        // Collects the status text reported for the current input row.
                        string msj = string.Empty;
                        try
                        {
                            DataRow row = dt.Rows[i];
                            string UUIDsat = row["uuid"].ToString().Trim();
                            int NUM_DOC = Convert.ToInt32(row["NUM_DOC"]);

                            object xmlSAT = SqlHelper.ExecuteScalar(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", "XmlSAT", "gMaestraSAT", "UUIDSAT", SqlText(UUIDsat)), this.ConnectionString).ToString();
                            string xmlstring = "";

                            if (xmlSAT != null)
                                xmlstring = xmlSAT.ToString().Trim();

                            // A row without XML gets UPDATEROW with a "not found" message and is
                            // skipped; continue also bypasses its PROGRESS event and the batch
                            // counter.
                            if (String.IsNullOrEmpty(xmlstring))
                            {
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                                {
                                    StepCustom = "UPDATEROW",
                                    BoolValue = true,
                                    Obj = row,
                                    MssgGral = "XML no encontrado"
                                });
                                continue;
                            }

                            CfdLib.Comprobante Cfdi = CfdLib.Comprobante.Deserialize(xmlstring);

                            // A row whose XML fails to deserialize is reported and skipped in the
                            // same way.
                            if (Cfdi == null)
                            {
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                                {
                                    StepCustom = "UPDATEROW",
                                    BoolValue = true,
                                    Obj = row,
                                    MssgGral = "No se logro leer el XML"
                                });
                                continue;
                            }

                            if (Cfdi.Conceptos != null && Cfdi.Conceptos.Count > 0)
                            {
                                foreach (CfdLib.ComprobanteConcepto concepto in Cfdi.Conceptos)
                                {
                                    //Aqui los Impuestos
                                    if (concepto.Impuestos != null)
                                    {
                                        if (concepto.Impuestos.Traslados != null || concepto.Impuestos.Retenciones != null)
                                        {
                                            if ((concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Count > 0) || (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Count > 0))
                                            {
                                                //Obtengo el Iddet de gComprobanteSATDet
                                                object Det = SqlHelper.ExecuteScalar(string.Format("select Det.iddet from {5} Det " +
                                                "left outer join {6} Enc " +
                                                "on (Enc.Num_Doc = Det.Num_doc) where Enc.{0} = {7} and Det.{1} = '{2}' and Det.{3} = '{4}' and Det.{8} = {9} and Det.{10} = {11} and enc.num_doc > 0",
                                                "IdgMaestraSAT", "noIdentificacion", SqlText(concepto.NoIdentificacion), "Descripcion",
                                                SqlText(concepto.Descripcion), ComprobanteDetTableName, ComprobanteTableName, NUM_DOC,
                                                "Cantidad", concepto.Cantidad, "Importe", concepto.Importe),
                                                ConnectionString);

                                                int IdDet = 0;

                                                if (Det != null)
                                                    IdDet = Convert.ToInt32(Det);

                                                if (IdDet > 0)
                                                {
                                                    // Rows already stored are not consulted here, so
                                                    // running the same invoice twice queues its taxes
                                                    // twice.
                                                    if (concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Count > 0)
                                                    {
                                                        foreach (CfdLib.ComprobanteConceptoImpuestosTraslado Traslado in concepto.Impuestos.Traslados)
                                                        {
                                                            DataRow row2 = ImpuestosTable.NewRow();
                                                            row2["CVE_BLOQ"] = BookInfo.Id;
                                                            row2["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                            row2["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                                                            row2["NUMDOCPADRE"] = 0;
                                                            row2["BLQPADRE"] = 0;
                                                            row2["CONT_ENC"] = 1;
                                                            row2["Num_Doc"] = PostSerieFolio + ActualSerieFolio;
                                                            row2["Base"] = Traslado.Base;
                                                            row2["IdDetalle"] = IdDet;
                                                            row2["Importe"] = Traslado.Importe;
                                                            row2["Impuesto"] = Traslado.Impuesto.ToString();
                                                            row2["TasaOCuota"] = Traslado.TasaOCuota;
                                                            row2["Tipo"] = "Traslado";
                                                            row2["TipoFactor"] = Traslado.TipoFactor.ToString();

                                                            ImpuestosTable.Rows.Add(row2);
                                                            ActualSerieFolio++;
                                                        }
                                                    }

                                                    if (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Count > 0)
                                                    {
                                                        // The withholdings are imported whether or not the
                                                        // concept also has transfers.
                                                        foreach (CfdLib.ComprobanteConceptoImpuestosRetencion Retencion in concepto.Impuestos.Retenciones)
                                                        {
                                                            DataRow row3 = ImpuestosTable.NewRow();
                                                            row3["CVE_BLOQ"] = BookInfo.Id;
                                                            row3["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                            row3["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                                                            row3["NUMDOCPADRE"] = 0;
                                                            row3["BLQPADRE"] = 0;
                                                            row3["CONT_ENC"] = 1;
                                                            row3["Num_Doc"] = PostSerieFolio + ActualSerieFolio;
                                                            row3["Base"] = Retencion.Base;
                                                            row3["IdDetalle"] = IdDet;
                                                            row3["Importe"] = Retencion.Importe;
                                                            row3["Impuesto"] = Retencion.Impuesto.ToString();
                                                            row3["TasaOCuota"] = Retencion.TasaOCuota;
                                                            row3["Tipo"] = "Retencion";
                                                            row3["TipoFactor"] = Retencion.TipoFactor.ToString();

                                                            ImpuestosTable.Rows.Add(row3);
                                                            ActualSerieFolio++;
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                                // The flush test lies inside the block for invoices that have
                                // concepts, as in the first routine; the tail flush after the loop
                                // writes whatever remains.
                                if (maxBuffer == maxImport || dt.Rows.Count == i + 1)
                                {
                                    PostSerieFolio = ActualSerieFolio;
                                    dal.GetFolio(BookName, PostSerieFolio);
                                    PostSerieFolio = dal.GetFolioOnly(BookName);
                                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                                    {
                                        StepCustom = "SHOWSPLASH",
                                        MssgGral = "Por favor espere...",
                                        MssgDet = String.Format("Guardando Pagos")
                                    });
                                    InsertBulk(ImpuestosTable, headerTable);
                                    ImpuestosTable = gMaestraSAT.GetTableSchema(BookName, "1");
                                    ActualSerieFolio = 0;
                                    maxBuffer = 0;
                                }
                            }

                            // Counts every row that got this far, with or without concepts.
                            maxBuffer = maxBuffer + 1;

                            // On this path msj is still empty, so a successful row is always
                            // reported as "OK".
                            if (String.IsNullOrWhiteSpace(msj))
                            {
                                msj = "OK";
                            }

                            CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                            {
                                StepCustom = "UPDATEROW",
                                BoolValue = true,
                                Obj = row,
                                MssgGral = msj
                            });

                            //Avisa el avance que se lleva del proceso
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                            {
                                StepCustom = "PROGRESS",
                                IntValue = i
                            });
                        }
                        catch (Exception ex)
                        {
                            // On an error the callback gets the record's row with the accumulated
                            // message.
                            msj += ex.Message;
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                            {
                                StepCustom = "UPDATEROW",
                                BoolValue = true,
                                Obj = dt.Rows[i],
                                MssgGral = msj
                            });

                            CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                            {
                                StepCustom = "PROGRESS",
                                IntValue = i
                            });
                        }
                    }
                    // Writes any rows queued after the last in-loop flush, passing the batch size
                    // to dal.GetFolio first.
                    if (ImpuestosTable.Rows.Count > 0)
                    {
                        dal.GetFolio(BookName, ActualSerieFolio);
                        InsertBulk(ImpuestosTable, headerTable);
                    }
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINISHED"
                });
            }
            catch (Exception e)
            {
                CLS_FileAccess.WriteTextFile("Ernesto.txt", e.Message);
                if (CallBack.CancellationPending)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "CANCELLED"
                    });
                }
                else
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "ERROR",
                        StrValue = String.Format("ProcessData: {0}", e.Message)
                    });
                }
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "HIDELOADING"
                });
            }
        }
        /// <summary>
        /// Lists invoices of one origin with an optional UUID list, year and month; Year or Month
        /// at 0 or less drops that filter.
        /// </summary>
        public DataTable ObtenerXMLS(int Year, int Month, string Origin, string UUIDs)
        {
            try
            {
                StringBuilder information = new StringBuilder();
                // Adds an empty NVARCHAR(MAX) column named Mensaje next to Num_doc and UUID.
                information.Append(string.Format("SELECT {0},{1} as UUID, CAST(NULL AS NVARCHAR(MAX)) AS Mensaje ", "Num_doc", "UUIDSAT"));
                information.Append(string.Format("FROM {0} ", new CLS_gMaestraSAT_DAL().BookName));
                information.Append(string.Format("WHERE {0} = '{1}' ", "OrigenSAT", SqlText(Origin)));

                if (!string.IsNullOrWhiteSpace(UUIDs))
                {
                    // The UUID list goes through SqlTextList, so it may be written with or without
                    // quotes around each value.
                    information.Append(string.Format("AND {0} in ({1}) ", "UUIDSAT", SqlTextList(UUIDs)));
                }
                if (Year > 0)
                {
                    information.Append(string.Format("AND {0} = {1} ", "AnioSAT", Year));
                }
                if (Month > 0)
                {
                    information.Append(string.Format("AND {0} = '{1}' ", "MesSAT", GetMonth(Month)));
                }

                return SqlHelper.ExecuteDatatable(information.ToString(), ConnectionString, 999);
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("GetXML: {0}", e.Message));
            }
        }
        /// <summary>
        /// Fills IdDetalle on header rows still at 0 by joining them to the given detail table on
        /// CLAVEGUIDDET, inside the caller's transaction.
        /// </summary>
        public void UpdateIdDetalle(string comprobanteDetTableName, ref SqlTransaction transacConnection)
        {
            try
            {
                System.Text.StringBuilder SbScript = new System.Text.StringBuilder();
                SbScript.AppendLine("UPDATE P SET P.IDDETALLE = C.IDDET FROM " + this.HeaderTableName + " P");
                // Both sides are forced to the database default collation so the comparison works
                // even when the two columns are declared with different collations.
                SbScript.AppendLine("INNER JOIN " + comprobanteDetTableName + " C ON P.CLAVEGUIDDET COLLATE DATABASE_DEFAULT =  C.CLAVEGUIDDET COLLATE DATABASE_DEFAULT");
                SbScript.AppendLine("WHERE  P.IDDETALLE = 0");
                SbScript.AppendLine("");

                // The statement runs on the caller's transaction; the returned table is not used.
                SqlHelper.ExecuteDatatable(SbScript.ToString(), transacConnection);
            }

            catch (Exception e)
            {
                throw new Exception("CLS_ImpuestoProductoDAL.UpdateIdDetalle: " + e.Message);
            }
        }
        #endregion

        /// <summary>
        /// Returns Num_doc and uuid for the listed UUIDs only, with no origin or date filter; UUIDs
        /// must not be null.
        /// </summary>
        public DataTable GetXmlsUuid(string UUIDs)
        {
            try
            {
                StringBuilder information = new StringBuilder();
                information.Append(string.Format("SELECT {0},{1} as uuid ", "Num_doc", "UUIDSAT"));
                information.Append(string.Format("FROM {0} ", new CLS_gMaestraSAT_DAL().BookName));
                information.Append(string.Format("where {0} in ({1}) ",
                "UUIDSAT", SqlTextList(UUIDs)));

                return SqlHelper.ExecuteDatatable(information.ToString(), ConnectionString, 999);
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("GetXML: {0}", e.Message));
            }
        }

        /// <summary>
        /// Guarda los impuestos de los productos
        /// </summary>
        /// <param name="Total"></param>
        /// <param name="dt"></param>
        /// <param name="callback"></param>
        public void ImpuestosDeLosProductosBradevik(int Total, System.Data.DataTable dt, CLS_BackgroundCallBack callback)
        {
            // Same import as GuardaImpuestosDeLosProductos(DataTable), with batches of 1000 rows
            // and 999 passed to every SqlHelper read. It reports through the callback parameter,
            // sends no SHOWLOADING at the start, no UPDATEROW and no FINISHED, and rethrows errors
            // instead of reporting them.
            try
            {
                var Maseter = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                };

                var headerTable = Maseter.GetHeaderTableName(BookName);

                if (dt != null && dt.Rows.Count > 0 && dt.Columns.Contains("uuid"))
                {
                    // maxBuffer starts at 0 and flushes at 999, so the first batch covers 1000
                    // rows and later ones 999.
                    int MaxBuffer = 1000;
                    int maxBuffer = 0;

                    StringBuilder SbImpuestos = new StringBuilder();
                    StringBuilder SbScript = new StringBuilder();

                    StringBuilder SbRetD = new StringBuilder();
                    StringBuilder SbRetE = new StringBuilder();
                    StringBuilder SbD = new StringBuilder();
                    StringBuilder SbE = new StringBuilder();

                    for (int i = 0; i < dt.Rows.Count; i++)
                    {
                        DataRow row = dt.Rows[i];
                        string UUIDsat = row["uuid"].ToString().Trim();
                        int NUM_DOC = Convert.ToInt32(row["NUM_DOC"]);

                        // The XML is fetched by UUID as in the other routines.
                        object xmlSAT = SqlHelper.ExecuteScalar(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", "XmlSAT", "gMaestraSAT", "UUIDSAT", SqlText(UUIDsat)), ConnectionString, 999).ToString();
                        string xmlstring = "";

                        if (xmlSAT != null)
                            xmlstring = xmlSAT.ToString().Trim();

                        if (!String.IsNullOrEmpty(xmlstring))
                        {
                            CfdLib.Comprobante Cfdi = CfdLib.Comprobante.Deserialize(xmlstring);

                            if (Cfdi != null && Cfdi.Conceptos != null && Cfdi.Conceptos.Count > 0)
                            {
                                string ComprobanteTableName = Maseter.GetHeaderTableName("gComprobanteSATENC");
                                string ComprobanteDetTableName = Maseter.GetDetailTableName("gComprobanteSATENC");

                                // Every detail id of the invoice, used by position r when several
                                // details exist.
                                DataTable Dts = SqlHelper.ExecuteDatatable(String.Format("select Det.iddet from {0} Det " +
                                            "left outer join {1} Enc " +
                                            "on (Enc.Num_Doc = Det.Num_doc) where enc.num_doc > 0 and {2} = {3}",
                                            ComprobanteDetTableName, ComprobanteTableName, "IdgMaestraSAT", NUM_DOC), ConnectionString, 999);

                                int r = 0;

                                foreach (CfdLib.ComprobanteConcepto concepto in Cfdi.Conceptos)
                                {
                                    //Aqui los Impuestos
                                    if (concepto.Impuestos == null)
                                    {
                                        r++;
                                        continue;
                                    }
                                    else
                                    {
                                        if (concepto.Impuestos.Traslados == null && concepto.Impuestos.Retenciones == null)
                                        {
                                            r++;
                                            continue;
                                        }
                                        else
                                        {
                                            if ((concepto.Impuestos.Traslados == null || concepto.Impuestos.Traslados.Count <= 0) && (concepto.Impuestos.Retenciones == null || concepto.Impuestos.Retenciones.Count <= 0))
                                            {
                                                r++;
                                                continue;
                                            }
                                            else
                                            {
                                                //Obtengo el Iddet de gComprobanteSATDet
                                                DataTable Det = SqlHelper.ExecuteDatatable(string.Format("select Det.iddet from {5} Det " +
                                                "left outer join {6} Enc " +
                                                "on (Enc.Num_Doc = Det.Num_doc) where Enc.{0} = {7} and enc.num_doc > 0",
                                                "IdgMaestraSAT", "noIdentificacion", concepto.NoIdentificacion, "Descripcion",
                                                concepto.Descripcion, ComprobanteDetTableName, ComprobanteTableName, NUM_DOC), ConnectionString, 999);

                                                // The lookup above filters only by invoice, so it
                                                // returns the same detail set as Dts; the id is
                                                // chosen below exactly as in the 500-row routine.
                                                int IdDet = 0;

                                                if (Det != null && Det.Rows.Count > 0)
                                                {

                                                    // With several details, position r picks the detail
                                                    // id; with one detail, that detail is used for every
                                                    // taxed concept.
                                                    if (Det.Rows.Count > 1)
                                                    {
                                                        if (Dts != null && Dts.Rows.Count > 0)
                                                        {
                                                            IdDet = Convert.ToInt32(Dts.Rows[r][0]);
                                                        }
                                                        else
                                                        {
                                                            IdDet = Convert.ToInt32(Det.Rows[0][0]);
                                                        }
                                                    }
                                                    else
                                                    {
                                                        IdDet = Convert.ToInt32(Det.Rows[0][0]);
                                                    }

                                                }

                                                // Repeated taxes of the concept merge in memory
                                                // before their deletes and guarded inserts are
                                                // queued.
                                                if (IdDet > 0)
                                                {
                                                    //Inserta los impuestos del producto
                                                    var IList = new List<CLS_ImpuestoProductoInfo>();

                                                    if (concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Count > 0)
                                                    {
                                                        foreach (CfdLib.ComprobanteConceptoImpuestosTraslado Traslado in concepto.Impuestos.Traslados)
                                                        {

                                                            var li = IList.Find(x => x.IdDetalle == IdDet && String.Compare(x.Impuesto, Traslado.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Traslado.TasaOCuota && String.Compare(x.Tipo, "Traslado", true) == 0 && String.Compare(x.TipoFactor, Traslado.TipoFactor.ToString(), true) == 0);

                                                            if (li == null)
                                                            {
                                                                IList.Add(new CLS_ImpuestoProductoInfo
                                                                {
                                                                    Base = Traslado.Base,
                                                                    IdDetalle = IdDet,
                                                                    Importe = Traslado.Importe,
                                                                    Impuesto = Traslado.Impuesto.ToString(),
                                                                    TasaOCuota = Traslado.TasaOCuota,
                                                                    Tipo = "Traslado",
                                                                    TipoFactor = Traslado.TipoFactor.ToString()
                                                                });
                                                            }
                                                            else
                                                            {
                                                                //Actualiza el Importe
                                                                li.Importe += Traslado.Importe;
                                                            }
                                                        }
                                                    }

                                                    if (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Count > 0)
                                                    {
                                                        foreach (CfdLib.ComprobanteConceptoImpuestosRetencion Retencion in concepto.Impuestos.Retenciones)
                                                        {
                                                            var li = IList.Find(x => x.IdDetalle == IdDet && String.Compare(x.Impuesto, Retencion.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Retencion.TasaOCuota && String.Compare(x.Tipo, "Retencion", true) == 0 && String.Compare(x.TipoFactor, Retencion.TipoFactor.ToString(), true) == 0);

                                                            if (li == null)
                                                            {
                                                                IList.Add(new CLS_ImpuestoProductoInfo
                                                                {
                                                                    Base = Retencion.Base,
                                                                    IdDetalle = IdDet,
                                                                    Importe = Retencion.Importe,
                                                                    Impuesto = Retencion.Impuesto.ToString(),
                                                                    TasaOCuota = Retencion.TasaOCuota,
                                                                    Tipo = "Retencion",
                                                                    TipoFactor = Retencion.TipoFactor.ToString()
                                                                });
                                                            }
                                                            else
                                                            {
                                                                //Actualiza el Importe
                                                                li.Importe += Retencion.Importe;
                                                            }
                                                        }
                                                    }

                                                    if (IList.Count > 0)
                                                    {
                                                        // Queues one delete per merged item into SbScript,
                                                        // which runs before the inserts in SbE.
                                                        foreach (CLS_ImpuestoProductoInfo item in IList)
                                                        {
                                                            StringBuilder ScriptDelete = new StringBuilder();
                                                            ScriptDelete.AppendLine(String.Format(" delete {0} where IdDetalle = {1}", headerTable, item.IdDetalle));
                                                            SbScript.AppendLine(ScriptDelete.ToString());
                                                        }

                                                        // The existence test includes TasaOCuota, as in the
                                                        // 500-row routine.
                                                        foreach (CLS_ImpuestoProductoInfo item in IList)
                                                        {
                                                            StringBuilder SbTemp = new StringBuilder();
                                                            SbTemp.AppendLine(string.Format("if not exists(select num_doc from {0} where IdDetalle = {1} and Tipo = '{2}' and Impuesto = '{3}' and TipoFactor = '{4}' and TasaOCuota = {5})",
                                                            headerTable, item.IdDetalle, SqlText(item.Tipo), SqlText(item.Impuesto), SqlText(item.TipoFactor), item.TasaOCuota));
                                                            SbTemp.AppendLine("begin");
                                                            SbTemp.AppendLine(string.Format("   insert into {0}({1}, {2}, {3}, {4}, {5}, {6}, {7}, {8})",
                                                            headerTable, "Num_Doc", "IdDetalle", "Tipo", "Impuesto", "TipoFactor", "TasaOCuota", "Base", "Importe"));
                                                            SbTemp.AppendLine(string.Format("   values(@NextFolio, {0}, '{1}', '{2}', '{3}', {4}, {5}, {6});",
                                                            item.IdDetalle, SqlText(item.Tipo), SqlText(item.Impuesto), SqlText(item.TipoFactor), item.TasaOCuota, item.Base, item.Importe));
                                                            SbTemp.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                                            SbTemp.AppendLine("end");

                                                            SbE.AppendLine(SbTemp.ToString());
                                                        }
                                                    }
                                                    r++;
                                                }
                                            }
                                        }
                                    }
                                }

                                CfdLib.Comprobante j = new CfdLib.Comprobante();
                                j.Complemento = new CfdLib.ComprobanteComplemento();
                                j.Complemento.Any = Cfdi.Complemento.Any;



                                // Per-invoice deletes of the global and local tax tables, run
                                // after the product inserts and before the new global and local
                                // rows.
                                StringBuilder SbDelete = new StringBuilder();
                                SbDelete.AppendLine(String.Format(" delete Aud_ImpuestosTraslados where IdComprobante = {0} ", Convert.ToInt32(NUM_DOC)));
                                SbRetD.AppendLine(SbDelete.ToString());
                                StringBuilder SbDeleteRetenciones = new StringBuilder();
                                SbDeleteRetenciones.AppendLine(String.Format(" delete Aud_ImpuestosRetenciones where IdComprobante = {0} ", Convert.ToInt32(NUM_DOC)));
                                SbRetE.AppendLine(SbDeleteRetenciones.ToString());

                                // Global transfers use the same code-to-name mapping as the
                                // 500-row routine; unknown codes give an empty name.
                                if (Cfdi.Impuestos != null && Cfdi.Impuestos.Traslados != null)
                                foreach (CfdLib.ComprobanteImpuestosTraslado traslado in Cfdi.Impuestos.Traslados)
                                {
                                    StringBuilder SbT = new StringBuilder();
                                    string impuesto = "";
                                    switch (traslado.Impuesto)
                                    {
                                        case "1":
                                        case "001":
                                            impuesto = "ISR";
                                            break;
                                        case "2":
                                        case "002":
                                            impuesto = "IVA";
                                            break;
                                        case "003":
                                            impuesto = "IEPS";
                                            break;
                                    }

                                    SbT.AppendLine("insert into Aud_ImpuestosTraslados(NUM_DOC, USUARIO, impuesto, tipoFactor, IdComprobante, tasa, importe)");
                                    SbT.AppendLine(String.Format(" values(@NextFolio,'{0}', '{1}', '{2}', '{3}', '{4}','{5}')", SqlText(GLOBAL.gUsuario.Login), impuesto, traslado.TipoFactor.ToString(), NUM_DOC, traslado.TasaOCuota, traslado.Importe));
                                    SbT.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                    SbD.AppendLine(SbT.ToString());
                                }

                                // Global withholdings are stored with user, name, invoice and
                                // amount only.
                                if (Cfdi.Impuestos != null && Cfdi.Impuestos.Retenciones != null)
                                foreach (CfdLib.ComprobanteImpuestosRetencion retencion in Cfdi.Impuestos.Retenciones)
                                {
                                    StringBuilder SbT = new StringBuilder();
                                    string impuesto = "";
                                    switch (retencion.Impuesto)
                                    {
                                        case "1":
                                        case "001":
                                            impuesto = "ISR";
                                            break;
                                        case "2":
                                        case "002":
                                            impuesto = "IVA";
                                            break;
                                        case "003":
                                            impuesto = "IEPS";
                                            break;
                                    }

                                    SbT.AppendLine("insert into Aud_ImpuestosRetenciones(NUM_DOC, USUARIO, impuesto, IdComprobante,  importe)");
                                    SbT.AppendLine(String.Format(" values(@NextFolio,'{0}', '{1}', '{2}', '{3}')", SqlText(GLOBAL.gUsuario.Login), impuesto.ToString(), NUM_DOC, retencion.Importe));
                                    SbT.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                    SbImpuestos.AppendLine(SbT.ToString());
                                }

                                // Local taxes are read from the implocal:ImpuestosLocales
                                // complement element, transfers into SbD and withholdings into
                                // SbImpuestos.
                                foreach (XmlElement xmlNode in Cfdi.Complemento.Any)
                                {
                                    if (xmlNode.Name == "implocal:ImpuestosLocales")
                                    {   //todos los impuestos trasladados
                                        if (xmlNode.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
                                        {
                                            for (int hijo = 0; hijo < xmlNode.GetElementsByTagName("implocal:TrasladosLocales").Count; hijo++)
                                            {
                                                XmlTextReader jsonString = new XmlTextReader(xmlNode.GetElementsByTagName("implocal:TrasladosLocales").Item(hijo).OuterXml, System.Xml.XmlNodeType.Element, null);
                                                DataSet ds = new DataSet();
                                                ds.ReadXml(jsonString);

                                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                                {
                                                    StringBuilder SbT = new StringBuilder();
                                                    SbT.AppendLine("insert into Aud_ImpuestosTraslados(NUM_DOC, USUARIO, impuesto, tipoFactor, IdComprobante, tasa, importe)");
                                                    SbT.AppendLine(String.Format(" values(@NextFolio,'{0}', '{1}', '{2}', '{3}', '{4}','{5}')", SqlText(GLOBAL.gUsuario.Login), SqlText(dRow["ImpLocTrasladado"].ToString()), "", NUM_DOC, Convert.ToDecimal(dRow["TasadeTraslado"].ToString()), Convert.ToDecimal(dRow["Importe"].ToString())));
                                                    SbT.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                                    SbD.AppendLine(SbT.ToString());
                                                }

                                            }
                                        }

                                        //todos los impuestos retenidos
                                        if (xmlNode.GetElementsByTagName("implocal:RetencionesLocales").Count > 0)
                                        {
                                            for (int hijo = 0; hijo < xmlNode.GetElementsByTagName("implocal:RetencionesLocales").Count; hijo++)
                                            {
                                                XmlTextReader jsonString = new XmlTextReader(xmlNode.GetElementsByTagName("implocal:RetencionesLocales").Item(hijo).OuterXml, System.Xml.XmlNodeType.Element, null);
                                                DataSet ds = new DataSet();
                                                ds.ReadXml(jsonString);

                                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                                {
                                                    StringBuilder SbT = new StringBuilder();
                                                    SbT.AppendLine("insert into Aud_ImpuestosRetenciones(NUM_DOC, USUARIO, impuesto, IdComprobante,  importe)");
                                                    SbT.AppendLine(String.Format(" values(@NextFolio,'{0}', '{1}', '{2}','{3}')", SqlText(GLOBAL.gUsuario.Login), SqlText(dRow["ImpLocRetenido"].ToString()), NUM_DOC, Convert.ToDecimal(dRow["Importe"].ToString())));
                                                    SbT.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                                    SbImpuestos.AppendLine(SbT.ToString());
                                                }

                                            }
                                        }
                                    }
                                }
                            }
                        }

                        // At each flush the callback gets SHOWLOADING with a wait message, then
                        // the six buffers run in the same order as in the 500-row routine.
                        if (maxBuffer == MaxBuffer - 1 || dt.Rows.Count == i + 1)
                        {
                            callback.FireEvent(new CLS_BackgroundResponseInfo()
                            {
                                StepCustom = "SHOWLOADING",
                                MssgGral = "Espere un momento",
                                MssgDet = "Procesando actualización..."
                            });
                            EjecutaInserciones(SbScript);
                            EjecutaInserciones(SbE);
                            EjecutaInserciones(SbRetD);
                            EjecutaInserciones(SbRetE);
                            EjecutaInserciones(SbD);
                            EjecutaInserciones(SbImpuestos);

                            SbE = new StringBuilder();
                            SbScript = new StringBuilder();
                            maxBuffer = 0;
                        }
                        // PROGRESS carries the zero-based row index and, in StrValue, the Total
                        // the caller passed in.
                        maxBuffer = maxBuffer + 1;
                      
                        //Avisa el avance que se lleva del proceso
                        callback.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "PROGRESS",
                            IntValue = i,
                            StrValue = Total.ToString()
                        });

                    }
                }
            }
            catch (Exception e)
            {
                // The message is logged to a text file and rethrown as a new exception whose text
                // holds the original message and its stack trace.
                CLS_FileAccess.WriteTextFile("Ernesto.txt", e.Message);
                throw new System.Exception(string.Format("ImpuestosDeLosProductosGalrero:{0}Detalle:{1}", e.Message, e.StackTrace));
            }
        }
    }
}
