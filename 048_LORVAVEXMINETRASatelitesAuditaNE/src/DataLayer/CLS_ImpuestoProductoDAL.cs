/*
 * Rebuilds tax records for stored XML comprobantes. Each input row supplies a UUID and NUM_DOC.
 * The XmlSAT text is read from gMaestraSAT and deserialized, and each concept's Traslado and
 * Retencion taxes are written into the Aud_ImpuestoProducto header table, keyed by the detail row
 * id of the matching concept. Two save paths also rewrite comprobante-level taxes into
 * Aud_ImpuestosTraslados and Aud_ImpuestosRetenciones. Rows reach the database in one of two ways:
 * through SqlBulkCopy, with Num_Doc values computed in memory from the book's folio, or through
 * T-SQL scripts run by EjecutaInserciones, which number rows with @NextFolio and write the folio
 * back in one transaction. The query methods return the Num_doc/UUID tables that drive the saves.
 * Progress goes out through a CLS_BackgroundCallBack.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using System.Linq;
using System.Collections.Generic;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using System.Xml;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;

using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Data access for the Aud_ImpuestoProducto book. It overrides only BookName from its base and
    /// adds several save routines that share the same lookup steps: by UUID, then deserialize, then
    /// match each concept to a detail row. The routines differ in how they find the detail row,
    /// whether they merge or skip existing taxes, and whether they write by bulk copy or by
    /// generated script.
    /// </summary>
    public class CLS_ImpuestoProductoDAL : CLS_ImpuestoProducto_DAL 
    {
        /// <summary>
        /// Used only by the constructor to resolve HeaderTableName. The save methods build their
        /// own CLS_MAESTRA with ConnectionString assigned before resolving table names.
        /// </summary>
        private CLS_MAESTRA MaestraDAL;
        /// <summary>
        /// Resolved once at construction from BookName. Only UpdateIdDetalle reads it; every other
        /// method resolves the header table name again on each call.
        /// </summary>
        private string HeaderTableName;
        /// <summary>
        /// Public and must be assigned before any Guarda method runs. Those methods call FireEvent
        /// on it with no null check at the start, in their catch blocks and in their finally
        /// blocks. ImpuestosDeLosProductosBradevik ignores this field and reports through its own
        /// callback parameter instead.
        /// </summary>
        public CLS_BackgroundCallBack CallBack;

        /// <summary>
        /// This value is the key for table-name resolution, for the folio row in dbconf_bloq
        /// (des_bloq) and for CLS_Book lookups, so every folio and schema lookup in this class
        /// depends on it.
        /// </summary>
        public override string BookName
        {
            get { return "Aud_ImpuestoProducto"; }
        }
        /// <summary>
        /// Every SqlHelper call, SqlBulkCopy connection and CLS_MAESTRA instance in this class
        /// takes this value. The constructor fills it from configuration, and callers may replace
        /// it afterwards.
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// Takes the connection string from global configuration and resolves the header table name
        /// before any method can run.
        /// </summary>
        public CLS_ImpuestoProductoDAL()
        {
            // When the configuration object is null or its connection string is empty,
            // ConnectionString stays null until a caller assigns one.
            if ((GLOBAL.CONFIG != null) && (!string.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString)))
            {
                ConnectionString = GLOBAL.CONFIG.SystemConnectionString;
            }
            MaestraDAL = new CLS_MAESTRA();
            // The CLS_MAESTRA used here has no ConnectionString set, unlike the instances created
            // inside the save methods.
            HeaderTableName = MaestraDAL.GetHeaderTableName(this.BookName);
        }

        /// <summary>
        /// Saves taxes in batches through SqlBulkCopy. Each taxed concept is matched to its detail
        /// row by five fields, and its taxes are compared with records already stored for that
        /// detail. A tax with no stored match becomes a new row numbered from the book's folio.
        /// Every buffer processed rows, the batch is bulk-inserted and the folio is advanced.
        /// </summary>
        public void GuardaImpuestosDeLosProductos(DataTable dt, int buffer)
        {
            try
            {
                // Paired with the HIDELOADING event in the finally block, so the indicator is
                // hidden on success, error and cancellation alike.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = @"SHOWLOADING" });

                // A fresh CLS_MAESTRA gets ConnectionString before the table name is resolved.
                // headerTableName is later the destination table for InsertBulk.
                var mae = new CLS_MAESTRA();
                mae.ConnectionString = ConnectionString;
                string headerTableName = mae.GetHeaderTableName(BookName);
                // A null table, an empty table or one without a uuid column skips all work, but
                // FINISHED is still raised. DataColumnCollection.Contains ignores case, so the
                // "UUID" alias returned by GetXMLs passes this check.
                if ((dt != null) && (dt.Rows.Count > 0) && (dt.Columns.Contains("uuid")))
                {
                    // Starts at 1, so a flush happens when the count of rows processed in the
                    // batch reaches max. With max = 2, rows 0 and 1 form the first batch. count is
                    // then reset to 0 and incremented to 1, so later batches are also two rows.
                    int count = 1;
                    StringBuilder sbImportCuentasContables = new StringBuilder();
                    // TablaDestino is the header table and TablaOrigen the detail table of
                    // gComprobanteSATENC. The detail-id query below joins them on Num_Doc.
                    var TablaDestino = mae.GetHeaderTableName("gComprobanteSATENC");
                    var TablaOrigen = mae.GetDetailTableName("gComprobanteSATENC");
                    var NumDoctoHolder = new CLS_gMaestraSAT_BAL();
                    CLS_gMaestraSAT_DAL DAL = new CLS_gMaestraSAT_DAL();
                    CLS_Book libro = new CLS_Book();
                    // The book's Id fills CVE_BLOQ on every staged row.
                    var info = libro.GetBook(this.BookName);
                    // An empty table with the book's schema. New tax rows are staged here until
                    // InsertBulk writes and clears them, and the table is then replaced with a
                    // fresh schema copy.
                    var dtEncAux = NumDoctoHolder.GetTableSchema(BookName, "1");
                    // Conseactual is the folio base for the batch and Conse is the offset inside
                    // it. Together they give each staged row its Num_Doc.
                    var Conseactual = DAL.GetFolioOnly(this.BookName);
                    int Conse = 0;
                    int max = buffer;
                    for (int ii = 0; ii < dt.Rows.Count; ii++)
                    {
                        DataRow rw = dt.Rows[ii];
                        var uui = rw["uuid"].ToString().Trim();
                        // NUM_DOC is the gMaestraSAT id that the detail query matches against
                        // IdgMaestraSAT. A DBNull or non-numeric value throws here, and the outer
                        // catch ends the whole run.
                        int ID = Convert.ToInt32(rw["NUM_DOC"]);
                        // EscapeSql doubles single quotes in the UUID before it is put inside the
                        // literal. Rows with num_doc of 0 or lower are ignored, and no match
                        // yields null.
                        Object data = SqlHelper.ExecuteScalar(string.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", "XmlSAT", "gMaestraSAT", "UUIDSAT", EscapeSql(uui)), this.ConnectionString);
                        string xml = @"";
                        if (data != null)
                        {
                            xml = data.ToString().Trim();
                        }

                        // A missing or blank XML skips this row completely, including the count
                        // increment, the progress events and the batch check. The leftover flush
                        // after the loop covers a final row skipped this way.
                        if (string.IsNullOrEmpty(xml))
                        {
                            continue;
                        }

                        // A null result skips concept processing. It also skips the count
                        // increment, the events and the batch check, because those sit inside this
                        // block.
                        var cgd = Guardata.Core.EntityObjects.cfdv3_3.Comprobante.Deserialize(xml);
                        if (cgd != null)
                        {
                            if (cgd.Conceptos != null && cgd.Conceptos.Count > 0)
                            {
                                foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConcepto comprobanteConcepto in cgd.Conceptos)
                                {
                                    if (comprobanteConcepto.Impuestos != null)
                                    {
                                        if (comprobanteConcepto.Impuestos.Traslados != null || comprobanteConcepto.Impuestos.Retenciones != null)
                                        {
                                            // Requires at least one non-empty Traslados or
                                            // Retenciones list. Concepts carrying only empty lists
                                            // are skipped.
                                            if ((comprobanteConcepto.Impuestos.Traslados != null && comprobanteConcepto.Impuestos.Traslados.Count > 0) || (comprobanteConcepto.Impuestos.Retenciones != null && comprobanteConcepto.Impuestos.Retenciones.Count > 0))
                                            {
                                                // Finds the detail row whose header has
                                                // IdgMaestraSAT = ID and whose noIdentificacion,
                                                // Descripcion, Cantidad and Importe equal the
                                                // concept's values. ExecuteScalar yields the first
                                                // column of the first row, so with several matches
                                                // one iddet is taken and with no match the result is
                                                // null.
                                                Object dataHead = SqlHelper.ExecuteScalar(string.Format("select Det.iddet from {0} Det left outer join {1} Enc on (Enc.Num_Doc = Det.Num_doc) where Enc.{2} = {3} and Det.{4} = '{5}' and Det.{6} = '{7}' and Det.{8} = {9} and Det.{10} = {11} and enc.num_doc > 0", TablaOrigen, TablaDestino, "IdgMaestraSAT", ID, "noIdentificacion", EscapeSql(comprobanteConcepto.NoIdentificacion), "Descripcion", EscapeSql(comprobanteConcepto.Descripcion), "Cantidad", comprobanteConcepto.Cantidad, "Importe", comprobanteConcepto.Importe), this.ConnectionString);
                                                int IdDet = 0;

                                                if (dataHead != null)
                                                {
                                                    IdDet = Convert.ToInt32(dataHead);
                                                }

                                                // An IdDet of 0, meaning no matching detail row,
                                                // leaves the concept's taxes unsaved.
                                                if (IdDet > 0)
                                                {
                                                    // Loaded once per concept from the header table.
                                                    // Taxes already stored for this detail are therefore
                                                    // not staged again.
                                                    List<CLS_ImpuestoProductoInfo> imps = new List<CLS_ImpuestoProductoInfo>();
                                                    //Obtiene los impuestos anteriores
                                                    imps = getImpuestos(IdDet);
                                                    if (comprobanteConcepto.Impuestos.Traslados != null && comprobanteConcepto.Impuestos.Traslados.Count > 0)
                                                    {
                                                        foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConceptoImpuestosTraslado Traslado in comprobanteConcepto.Impuestos.Traslados)
                                                        {
                                                            //Primero Verificar que no sea ninguna tasa ya registrada anteriormente
                                                            var add = imps.Find(x => x.IdDetalle == IdDet && string.Compare(x.Impuesto, Traslado.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Traslado.TasaOCuota && string.Compare(x.Tipo, "Traslado", true) == 0 && string.Compare(x.TipoFactor, Traslado.TipoFactor.ToString(), true) == 0);

                                                            // A stored record counts as the same tax when
                                                            // IdDetalle, Impuesto, TasaOCuota, TipoFactor and
                                                            // Tipo "Traslado" agree, with text compared
                                                            // case-insensitively. For a match no row is staged
                                                            // and only the loaded record's Importe grows. Staged
                                                            // rows are not added to imps.
                                                            if (add == null)
                                                            {
                                                                // The new row carries the book bookkeeping columns
                                                                // (CVE_BLOQ, FHA_ALTA, USUARIO, parent markers and
                                                                // CONT_ENC) plus the tax fields taken from the
                                                                // Traslado.
                                                                DataRow currRowAux = dtEncAux.NewRow();
                                                                currRowAux["CVE_BLOQ"] = info.Id;
                                                                // FHA_ALTA is stored as text in year-month-day form
                                                                // with a 24-hour hour that has no leading zero, for
                                                                // example 9:05:07.
                                                                currRowAux["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                                currRowAux["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                                                                currRowAux["NUMDOCPADRE"] = 0;
                                                                currRowAux["BLQPADRE"] = 0;
                                                                currRowAux["CONT_ENC"] = 1;
                                                                // With Conseactual = 500, the first three staged
                                                                // rows of a batch get Num_Doc 500, 501 and 502, and
                                                                // Conse ends at 3.
                                                                currRowAux["Num_Doc"] = (Conseactual + Conse);
                                                                currRowAux["Base"] = Traslado.Base;
                                                                currRowAux["IdDetalle"] = IdDet;
                                                                currRowAux["Importe"] = Traslado.Importe;
                                                                currRowAux["Impuesto"] = Traslado.Impuesto.ToString();
                                                                currRowAux["TasaOCuota"] = Traslado.TasaOCuota;
                                                                currRowAux["Tipo"] = @"Traslado";
                                                                currRowAux["TipoFactor"] = Traslado.TipoFactor.ToString();
                                                                dtEncAux.Rows.Add(currRowAux);
                                                                // Conse grows only when a row is actually staged, so
                                                                // Num_Doc values in a batch are consecutive with no
                                                                // gaps.
                                                                Conse += 1;
                                                            }
                                                            else
                                                            { add.Importe += Traslado.Importe; }
                                                        }
                                                    }
                                                    // Same staging as for Traslados, with Tipo
                                                    // "Retencion". Matching uses the same loaded imps
                                                    // list, so Retencion records stored earlier are also
                                                    // not staged again.
                                                    if (comprobanteConcepto.Impuestos.Retenciones != null && comprobanteConcepto.Impuestos.Retenciones.Count > 0)
                                                    {
                                                        foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConceptoImpuestosRetencion Retencion in comprobanteConcepto.Impuestos.Retenciones)
                                                        {
                                                            //Primero Verificar que no sea ninguna tasa ya registrada anteriormente
                                                            var add = imps.Find(x => x.IdDetalle == IdDet && string.Compare(x.Impuesto, Retencion.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Retencion.TasaOCuota && string.Compare(x.Tipo, "Retencion", true) == 0 && string.Compare(x.TipoFactor, Retencion.TipoFactor.ToString(), true) == 0);

                                                            // No stored Retencion matches on IdDetalle,
                                                            // Impuesto, TasaOCuota and TipoFactor, so a new row
                                                            // is staged with the next Num_Doc.
                                                            if (add == null)
                                                            {
                                                                DataRow currRowAux = dtEncAux.NewRow();
                                                                currRowAux["CVE_BLOQ"] = info.Id;
                                                                currRowAux["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                                currRowAux["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                                                                currRowAux["NUMDOCPADRE"] = 0;
                                                                currRowAux["BLQPADRE"] = 0;
                                                                currRowAux["CONT_ENC"] = 1;
                                                                currRowAux["Num_Doc"] = (Conseactual + Conse);
                                                                currRowAux["Base"] = Retencion.Base;
                                                                currRowAux["IdDetalle"] = IdDet;
                                                                currRowAux["Importe"] = Retencion.Importe;
                                                                currRowAux["Impuesto"] = Retencion.Impuesto.ToString();
                                                                currRowAux["TasaOCuota"] = Retencion.TasaOCuota;
                                                                currRowAux["Tipo"] = @"Retencion";
                                                                currRowAux["TipoFactor"] = Retencion.TipoFactor.ToString();
                                                                dtEncAux.Rows.Add(currRowAux);
                                                                Conse += 1;
                                                            }
                                                            else
                                                            { add.Importe += Retencion.Importe; }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                                // Flushes when the batch count reaches max or at the last input
                                // row. The check runs only for rows whose XML deserialized, so
                                // with max of 0 or less only the last row or the leftover check
                                // after the loop writes anything.
                                if (count == max || (dt.Rows.Count == ii + 1))
                                {
                                    // Passes the number of rows numbered in this batch to
                                    // GetFolio, then re-reads the current folio with GetFolioOnly.
                                    // The next batch numbers its rows from the value read back.
                                    Conseactual = Conse;
                                    DAL.GetFolio(this.BookName, Conseactual);
                                    Conseactual = DAL.GetFolioOnly(this.BookName);
                                    // Shows the splash text before the bulk write, which may take
                                    // a while for a large batch.
                                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Guardando Pagos") });
                                    // Writes the staged rows in their own transaction and clears
                                    // dtEncAux. A failure throws to the outer catch and ends the
                                    // run.
                                    InsertBulk(dtEncAux, headerTableName);
                                    // Replaces the staging table with a new empty copy of the
                                    // schema, so the next batch starts clean.
                                    dtEncAux = NumDoctoHolder.GetTableSchema(BookName, "1");
                                    Conse = 0;
                                    // Set to 0 here and incremented to 1 just below, which keeps
                                    // every batch at exactly max rows.
                                    count = 0;
                                }
                            }
                            count++;
                            // Sends the processed input row back as Obj so the caller can mark it.
                            // PROGRESS sends its index.
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "UPDATEROW", BoolValue = true, Obj = rw });
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", IntValue = ii });
                        }
                    }
                    // Writes rows staged after the last in-loop flush. This happens when the final
                    // input row was skipped because its XML was missing or could not be
                    // deserialized.
                    if (dtEncAux.Rows.Count > 0)
                    {
                        Conseactual = Conse;
                        // Updates the folio for the leftover rows. Nothing is re-read, because no
                        // further batch follows.
                        DAL.GetFolio(this.BookName, Conseactual);
                        InsertBulk(dtEncAux, headerTableName);
                    }
                }

                // Raised only when no exception escaped the processing above.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
            catch (Exception ex)
            {
                // Writes the message to Bitacora.txt, then reports CANCELLED when the callback
                // shows a pending cancellation and ERROR with the message otherwise.
                CLS_FileAccess.WriteTextFile("Bitacora.txt", ex.Message);
                if (CallBack.CancellationPending)
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "CANCELLED" });
                else
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ProcessData: {0}", ex.Message) });
            }
            finally
            {
                // Runs on every exit path, matching the SHOWLOADING sent at the start.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = @"HIDELOADING" });
            }
        }
        //Obtiene los impuestos anteriormente agregados a un Id de detalle 
        public List<CLS_ImpuestoProductoInfo> getImpuestos(int idDet) 
        {
            // Returns the tax records already stored in the header table for one detail id,
            // reading rows with Num_Doc greater than 0 only. An id with no records gives an empty
            // list, never null. Any failure is rethrown with a "getImpuestos:" prefix.
            try
            {
                var mae = new CLS_MAESTRA();
                mae.ConnectionString = ConnectionString;
                string headerTable = mae.GetHeaderTableName(BookName);
                // The header table name is resolved on each call through a CLS_MAESTRA that
                // carries this instance's ConnectionString.
                DataTable dtt = SqlHelper.ExecuteDatatable(string.Format(@"SELECT * FROM {0} WHERE {1} > 0 AND  {2} = {3}", headerTable, "Num_Doc", "IdDetalle", idDet), ConnectionString);
                List<CLS_ImpuestoProductoInfo> imps = new List<CLS_ImpuestoProductoInfo>();
                if (dtt != null && dtt.Rows.Count > 0)
                {
                    foreach (DataRow row in dtt.Rows)
                    {
                        CLS_ImpuestoProductoInfo imp = new CLS_ImpuestoProductoInfo();
                        // Num_Doc maps to Id. Base is not read, so records returned here carry
                        // Base at its default value.
                        imp.Id = Convert.ToInt32(row["Num_Doc"]);
                        imp.IdDetalle = Convert.ToInt32(row["IdDetalle"]);
                        imp.Importe = Convert.ToDecimal(row["Importe"]);
                        imp.Impuesto = row["Impuesto"].ToString();
                        imp.TasaOCuota = Convert.ToDecimal(row["TasaOCuota"]);
                        imp.Tipo = row["Tipo"].ToString();
                        imp.TipoFactor = row["TipoFactor"].ToString();
                        imps.Add(imp);
                    }
                    return imps;
                }
                return imps;
            }
            catch (Exception ex)
            { throw new Exception(String.Format("getImpuestos: {0}", ex.Message)); }
        }
        /// <summary>
        /// Rewrites stored taxes for detail rows that already belong to a gComprobanteSATENC
        /// document. Concepts are matched to the document's detail rows by position and by
        /// NoIdentificacion. The old records of each matched detail are deleted at once, and
        /// guarded inserts are queued. Every buffer rows the queued script runs in one transaction
        /// together with updates that set Actualizado = 1 on gMaestraSAT.
        /// </summary>
        public void GuardaImpuestosDeLosProductosMismoDetalle(DataTable dt, int buffer)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = @"SHOWLOADING" });

                var mae = new CLS_MAESTRA();
                mae.ConnectionString = ConnectionString;
                string headerTableName = mae.GetHeaderTableName(BookName);
                // Without rows or a uuid column nothing is written, but FINISHED is still raised.
                if ((dt != null) && (dt.Rows.Count > 0) && (dt.Columns.Contains("uuid")))
                {
                    // Starts at 0 and a flush happens when it reaches buffer - 1. With buffer = 3,
                    // the rows at indexes 0, 1 and 2 form the first batch. With buffer = 1, every
                    // row flushes.
                    int count = 0;
                    // Accumulates the script for the current batch: guarded inserts for each
                    // matched detail and an Actualizado update for each processed row.
                    StringBuilder sb = new StringBuilder();
                    // Here TablaOrigen is the header table of gComprobanteSATENC, used only to
                    // find the document number for a gMaestraSAT id.
                    var TablaOrigen = mae.GetHeaderTableName("gComprobanteSATENC");
                    CLS_Book libro2 = new CLS_Book();
                    // A single document object is reused for all rows. SetNumDocto points it at
                    // each row's document before its detail rows are read.
                    CLS_Book_Document doc = new CLS_Book_Document(libro2.GetBook("gComprobanteSATENC"));
                    for (int ii = 0; ii < dt.Rows.Count; ii++)
                    {
                        DataRow rw = dt.Rows[ii];
                        var uui = rw["uuid"].ToString().Trim();
                        int ID = Convert.ToInt32(rw["NUM_DOC"]);
                        Object data = SqlHelper.ExecuteScalar(string.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", "XmlSAT", "gMaestraSAT", "UUIDSAT", EscapeSql(uui)), this.ConnectionString);
                        string xml = @"";
                        if (data != null)
                        {
                            xml = data.ToString().Trim();
                        }

                        if (string.IsNullOrEmpty(xml))
                        {
                            continue;
                        }

                        var cgd = Guardata.Core.EntityObjects.cfdv3_3.Comprobante.Deserialize(xml);
                        if (cgd != null)
                        {
                            // Finds the gComprobanteSATENC document linked to this gMaestraSAT id.
                            // When no row matches, ExecuteScalar returns null, and Convert.ToInt32
                            // turns null into 0.
                            int Num_doc = Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("select num_doc from {0} where idgMaestraSAT = {1}", TablaOrigen, ID), this.ConnectionString));
                            doc.SetNumDocto(Num_doc);
                            if (cgd.Conceptos != null && cgd.Conceptos.Count > 0)
                            {
                                // Position in doc.dtDet. It advances on a mismatch and after each
                                // match, and only for concepts that carry at least one tax.
                                int part = 0;
                                foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConcepto comprobanteConcepto in cgd.Conceptos)
                                {
                                    if (comprobanteConcepto.Impuestos != null)
                                    {
                                        if (comprobanteConcepto.Impuestos.Traslados != null || comprobanteConcepto.Impuestos.Retenciones != null)
                                        {
                                            if ((comprobanteConcepto.Impuestos.Traslados != null && comprobanteConcepto.Impuestos.Traslados.Count > 0) || (comprobanteConcepto.Impuestos.Retenciones != null && comprobanteConcepto.Impuestos.Retenciones.Count > 0))
                                            {

                                                // The concept's NoIdentificacion is compared
                                                // case-insensitively with the trimmed detail value.
                                                // With concepts A, B and detail rows X, B, concept A
                                                // mismatches and is skipped with part moved to 1,
                                                // then concept B matches row 1. An index past the
                                                // last detail row throws to the outer catch.
                                                if (string.Compare(comprobanteConcepto.NoIdentificacion, doc.dtDet.Rows[part]["noIdentificacion"].ToString().Trim(), true) != 0)
                                                {
                                                    part++;
                                                }
                                                else
                                                {
                                                    int IdDet = 0;
                                                    // The detail row's Iddet becomes the key for both
                                                    // the delete and the inserts.
                                                    IdDet = Convert.ToInt32(doc.dtDet.Rows[part]["Iddet"]);
                                                    // Runs immediately and outside any transaction, so
                                                    // the delete is committed before the queued inserts
                                                    // run at flush time.
                                                    SqlHelper.ExecuteNonQuery(string.Format("delete {0} where idDetalle = {1}", this.BookName, IdDet), this.ConnectionString);
                                                    // Built fresh for each matched concept. Duplicate
                                                    // taxes are merged within one concept only.
                                                    List<CLS_ImpuestoProductoInfo> imps = new List<CLS_ImpuestoProductoInfo>();

                                                    if (comprobanteConcepto.Impuestos.Traslados != null && comprobanteConcepto.Impuestos.Traslados.Count > 0)
                                                    {
                                                        foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConceptoImpuestosTraslado Traslado in comprobanteConcepto.Impuestos.Traslados)
                                                        {
                                                            //Primero Verificar que no sea ninguna tasa ya registrada anteriormente
                                                            var add = imps.Find(x => x.IdDetalle == IdDet && string.Compare(x.Impuesto, Traslado.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Traslado.TasaOCuota && string.Compare(x.Tipo, "Traslado", true) == 0 && string.Compare(x.TipoFactor, Traslado.TipoFactor.ToString(), true) == 0);

                                                            // With no earlier entry for the same Impuesto,
                                                            // TasaOCuota, TipoFactor and Tipo, a new record is
                                                            // added. Otherwise the amounts add up: two identical
                                                            // Traslados with Importe 10 and 6 become one record
                                                            // with Importe 16.
                                                            if (add == null)
                                                            { var tem = new CLS_ImpuestoProductoInfo();

                                                                tem.Base = Traslado.Base;
                                                                tem.IdDetalle = IdDet;
                                                                tem.Importe = Traslado.Importe;
                                                                tem.Impuesto = Traslado.Impuesto.ToString();
                                                                tem.TasaOCuota = Traslado. TasaOCuota;
                                                                tem.Tipo = "Traslado";
                                                                tem.TipoFactor = Traslado.TipoFactor.ToString();
                                                                imps.Add(tem);
                                                            }
                                                            else
                                                            { add.Importe += Traslado.Importe; }
                                                        }
                                                    }
                                                    // Retenciones are merged into the same list under
                                                    // Tipo "Retencion", so they never combine with
                                                    // Traslados.
                                                    if (comprobanteConcepto.Impuestos.Retenciones != null && comprobanteConcepto.Impuestos.Retenciones.Count > 0)
                                                    {
                                                        foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConceptoImpuestosRetencion Retencion in comprobanteConcepto.Impuestos.Retenciones)
                                                        {
                                                            //Primero Verificar que no sea ninguna tasa ya registrada anteriormente
                                                            var add = imps.Find(x => x.IdDetalle == IdDet && string.Compare(x.Impuesto, Retencion.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Retencion.TasaOCuota && string.Compare(x.Tipo, "Retencion", true) == 0 && string.Compare(x.TipoFactor, Retencion.TipoFactor.ToString(), true) == 0);

                                                            // First Retencion with this Impuesto, TasaOCuota and
                                                            // TipoFactor for the detail, so it is recorded with
                                                            // its own Base and Importe.
                                                            if (add == null)
                                                            {
                                                                var tm = new CLS_ImpuestoProductoInfo();

                                                                tm.Base = Retencion.Base;
                                                                tm.IdDetalle = IdDet;
                                                                tm.Importe = Retencion.Importe;
                                                                tm.Impuesto = Retencion.Impuesto.ToString();
                                                                tm.TasaOCuota = Retencion.TasaOCuota;
                                                                tm.Tipo = "Retencion";
                                                                tm.TipoFactor = Retencion.TipoFactor.ToString();
                                                                imps.Add(tm);

                                                            }
                                                            else
                                                            { add.Importe += Retencion.Importe; }
                                                        }
                                                    }

                                                    // Each merged record becomes one guarded insert
                                                    // appended to the batch script.
                                                    if (imps.Count > 0)
                                                    {
                                                        foreach (var Imp in imps)
                                                        {
                                                            StringBuilder sb3 = new StringBuilder();
                                                            // The insert runs only when no row exists with the
                                                            // same IdDetalle, Tipo, Impuesto and TipoFactor.
                                                            // TasaOCuota is not part of this check. @NextFolio
                                                            // grows only inside the guard, so skipped inserts
                                                            // use no folio numbers.
                                                            sb3.AppendLine(string.Format("if not exists(select num_doc from {0} where IdDetalle = {1} and Tipo = '{2}' and Impuesto = '{3}' and TipoFactor = '{4}')", headerTableName, Imp.IdDetalle, Imp.Tipo, Imp.Impuesto, Imp.TipoFactor));
                                                            sb3.AppendLine(@"begin");
                                                            sb3.AppendLine(string.Format(@"   insert into {0}({1}, {2}, {3}, {4}, {5}, {6}, {7}, {8})", headerTableName, "Num_Doc", "IdDetalle", "Tipo", "Impuesto", "TipoFactor", "TasaOCuota", "Base", "Importe"));
                                                            // The numeric fields go in unquoted through
                                                            // string.Format. Tipo, Impuesto and TipoFactor go in
                                                            // as quoted literals.
                                                            sb3.AppendLine(string.Format(@"   values(@NextFolio, {0}, '{1}', '{2}', '{3}', {4}, {5}, {6});", Imp.IdDetalle, Imp.Tipo, Imp.Impuesto, Imp.TipoFactor, Imp.TasaOCuota, Imp.Base, Imp.Importe));
                                                            // Each inserted row takes the next number.
                                                            // EjecutaInserciones writes the final value back to
                                                            // dbconf_bloq.
                                                            sb3.AppendLine(@"   set @NextFolio = @NextFolio + 1;");
                                                            sb3.AppendLine(@"end");

                                                            sb.AppendLine(sb3.ToString());

                                                        }

                                                    }
                                                    // Moves to the next detail row only after a
                                                    // successful match.
                                                    part++;
                                                }

                                            }
                                        }
                                    }
                                }
                            }
                            // Flushes at buffer - 1 or at the last input row. Like the other
                            // checks, it runs only for rows whose XML deserialized.
                            if (count == buffer - 1 || (ii == dt.Rows.Count - 1))
                            {
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = "Ejecutando Insersiones..." });
                                // Marks this gMaestraSAT row as updated in the same script, so the
                                // flag commits or rolls back together with the batch's inserts.
                                sb.AppendLine(string.Format(@"update {0} set [Actualizado] = 1 where num_doc = {1};", "gMaestraSAT", ID));
                                // Runs the whole batch in one transaction. An error in any
                                // statement rolls back the whole batch and reaches the outer
                                // catch.
                                EjecutaInserciones(sb);
                                sb = new StringBuilder();
                                count = 0;
                            }
                            else
                            { count++;
                                // Rows that do not trigger a flush still queue their Actualizado
                                // update for the next execution.
                                sb.AppendLine(string.Format(@"update {0} set [Actualizado] = 1 where num_doc = {1};", "gMaestraSAT", ID)); }

                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = @"UPDATEROW", BoolValue = true, Obj = rw });
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", IntValue = ii });
                        }
                    }
                    // Runs whatever was queued after the last flush, which happens when the final
                    // input row was skipped for missing XML.
                    if (sb.Length > 0)
                    {
                        EjecutaInserciones(sb);
                    }
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
            catch (Exception ex)
            {
                // Errors are logged to Log.txt here rather than Bitacora.txt, then reported as
                // CANCELLED or ERROR depending on the callback's pending cancellation.
                CLS_FileAccess.WriteTextFile("Log.txt",ex.Message);
                if (CallBack.CancellationPending)
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "CANCELLED" });
                else
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ProcessData: {0}", ex.Message) });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = @"HIDELOADING" });
            }
        }
        /// <summary>
        /// Saves taxes in fixed batches of 500 through generated scripts. Each concept is mapped to
        /// a detail row by position, and a detail's stored taxes are replaced with the merged taxes
        /// from the XML. The comprobante-level Traslados and Retenciones are also rewritten,
        /// including the local taxes inside an implocal:ImpuestosLocales complement.
        /// </summary>
        public void GuardaImpuestosDeLosProductos(DataTable dt)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = @"SHOWLOADING" });

                CLS_MAESTRA mae = new CLS_MAESTRA();
                mae.ConnectionString = ConnectionString;
                string headerTableName = mae.GetHeaderTableName(BookName);
                if ((dt != null) && (dt.Rows.Count > 0) && (dt.Columns.Contains("uuid")))
                {
                    // Fixed here. The overload that takes a buffer argument is a different
                    // routine.
                    int buffer = 500;
                    int count = 0;
                    // Each builder holds one kind of statement, so the flush can run them in a
                    // fixed order. sbImportCuentasContables2 holds detail deletes and sbBulkCP
                    // detail inserts. sbImportCuentasContables3 and sbConceptosCuentasContables
                    // hold the comprobante-level deletes. sbBulkIva holds Traslado inserts and
                    // sbBulkIsr Retencion inserts.
                    StringBuilder sbBulkCP = new StringBuilder();
                    StringBuilder sbBulkIva = new StringBuilder();
                    StringBuilder sbBulkIsr = new StringBuilder();
                    StringBuilder sbImportCuentasContables2 = new StringBuilder();
                    StringBuilder sbImportCuentasContables3 = new StringBuilder();
                    StringBuilder sbConceptosCuentasContables = new StringBuilder();
                    
                    for (int ii = 0; ii < dt.Rows.Count; ii++)
                    {
                        var rw = dt.Rows[ii];
                        var uui = rw["uuid"].ToString().Trim();
                        int ID = Convert.ToInt32(rw["NUM_DOC"]);
                        Object data = SqlHelper.ExecuteScalar(string.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", "XmlSAT", "gMaestraSAT", "UUIDSAT", EscapeSql(uui)), this.ConnectionString);
                        string xml = @"";
                        if (data != null)
                        {
                            xml = data.ToString().Trim();
                        }

                        // A blank XML skips only the tax work. Unlike the buffer overload, the
                        // batch check, count and progress events below still run for every input
                        // row.
                        if (!string.IsNullOrEmpty(xml))
                        {
                            var cgd = Guardata.Core.EntityObjects.cfdv3_3.Comprobante.Deserialize(xml);
                            if (cgd != null)
                            {
                                if (cgd.Conceptos != null && cgd.Conceptos.Count > 0)
                                {
                                    //Recuperamos la tabla que se va a actualizar el impuesto

                                    //De nuevo obtenemos el Num_Doc y el id del detalle
                                    var TablaDestino = mae.GetHeaderTableName("gComprobanteSATENC");
                                    // TablaOrigen is the detail table here. dtD then lists every
                                    // detail id of the comprobante, and concepts are mapped to it
                                    // by position.
                                    var TablaOrigen = mae.GetDetailTableName("gComprobanteSATENC");
                                    DataTable dtD = SqlHelper.ExecuteDatatable(string.Format("select Det.iddet from {0} Det left outer join {1} Enc on (Enc.Num_Doc = Det.Num_doc) where enc.num_doc > 0 and {2} = {3}", TablaOrigen, TablaDestino, "IdgMaestraSAT", ID), this.ConnectionString);
                                    // Tracks the concept's position. Each of the three skip cases
                                    // below advances it, so untaxed concepts still use up a detail
                                    // position.
                                    int part = 0;
                                    foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConcepto comprobanteConcepto in cgd.Conceptos)
                                    {

                                        // A concept without an Impuestos node saves nothing but
                                        // still takes its detail position.
                                        if (comprobanteConcepto.Impuestos == null)
                                        { 
                                            part++;
                                            continue; }
                                        if (comprobanteConcepto.Impuestos.Traslados == null && comprobanteConcepto.Impuestos.Retenciones == null)
                                        {
                                            part++;
                                            continue;
                                        }
                                        // Both lists are null or empty, so there is nothing to
                                        // save. The position still advances.
                                        if ((comprobanteConcepto.Impuestos.Traslados == null || comprobanteConcepto.Impuestos.Traslados.Count <= 0) && (comprobanteConcepto.Impuestos.Retenciones == null || comprobanteConcepto.Impuestos.Retenciones.Count <= 0))
                                        {
                                            part++;
                                            continue;
                                        }

                                        // Runs the same detail query as dtD again, once per taxed
                                        // concept. Its row count decides how the detail id is
                                        // chosen below.
                                        DataTable dataHead = SqlHelper.ExecuteDatatable(string.Format("select Det.iddet from {0} Det left outer join {1} Enc on (Enc.Num_Doc = Det.Num_doc) where Enc.{2} = {3} and enc.num_doc > 0", TablaOrigen, TablaDestino, "IdgMaestraSAT", ID), this.ConnectionString);
                                        int IdDet = 0;

                                        if (dataHead != null && dataHead.Rows.Count > 0)
                                        {
                                            // With several detail rows the concept's position
                                            // selects the row: detail ids 10, 11 and 12 give
                                            // concept index 1 the id 11. With a single detail row,
                                            // every concept gets that row's id.
                                            if (dataHead.Rows.Count > 1 && dtD != null && dtD.Rows.Count > 0)
                                            {
                                                IdDet = Convert.ToInt32(dtD.Rows[part][0]);
                                            }
                                            else
                                            {
                                                IdDet = Convert.ToInt32(dataHead.Rows[0][0]);
                                            }
                                        }

                                        // When no detail id was found, the concept is skipped and
                                        // part does not advance.
                                        if (IdDet > 0)
                                        {
                                            List<CLS_ImpuestoProductoInfo> imps = new List<CLS_ImpuestoProductoInfo>();
                                            if (comprobanteConcepto.Impuestos.Traslados != null && comprobanteConcepto.Impuestos.Traslados.Count > 0)
                                            {
                                                foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConceptoImpuestosTraslado Traslado in comprobanteConcepto.Impuestos.Traslados)
                                                {
                                                    //Primero Verificar que no sea ninguna tasa ya registrada anteriormente
                                                    var add = imps.Find(x => x.IdDetalle == IdDet && string.Compare(x.Impuesto, Traslado.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Traslado.TasaOCuota && string.Compare(x.Tipo, "Traslado", true) == 0 && string.Compare(x.TipoFactor, Traslado.TipoFactor.ToString(), true) == 0);

                                                    // Duplicates within the concept merge into one
                                                    // record whose Importe is the sum of the amounts.
                                                    if (add == null)
                                                    {
                                                        var tem = new CLS_ImpuestoProductoInfo();

                                                        tem.Base = Traslado.Base;
                                                        tem.IdDetalle = IdDet;
                                                        tem.Importe = Traslado.Importe;
                                                        tem.Impuesto = Traslado.Impuesto.ToString();
                                                        tem.TasaOCuota = Traslado.TasaOCuota;
                                                        tem.Tipo = "Traslado";
                                                        tem.TipoFactor = Traslado.TipoFactor.ToString();
                                                        imps.Add(tem);
                                                    }
                                                    else
                                                    { add.Importe += Traslado.Importe; }
                                                }
                                            }
                                            if (comprobanteConcepto.Impuestos.Retenciones != null && comprobanteConcepto.Impuestos.Retenciones.Count > 0)
                                            {
                                                foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConceptoImpuestosRetencion Retencion in comprobanteConcepto.Impuestos.Retenciones)
                                                {
                                                    //Primero Verificar que no sea ninguna tasa ya registrada anteriormente
                                                    var add = imps.Find(x => x.IdDetalle == IdDet && string.Compare(x.Impuesto, Retencion.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Retencion.TasaOCuota && string.Compare(x.Tipo, "Retencion", true) == 0 && string.Compare(x.TipoFactor, Retencion.TipoFactor.ToString(), true) == 0);

                                                    // A new Retencion combination for this detail is
                                                    // recorded. A repeated one has its Importe added to
                                                    // the existing record.
                                                    if (add == null)
                                                    { var tm = new CLS_ImpuestoProductoInfo();

                                                        tm.Base = Retencion.Base;
                                                        tm.IdDetalle = IdDet;
                                                        tm.Importe = Retencion.Importe;
                                                        tm.Impuesto = Retencion.Impuesto.ToString();
                                                        tm.TasaOCuota = Retencion.TasaOCuota;
                                                        tm.Tipo = "Retencion";
                                                        tm.TipoFactor = Retencion.TipoFactor.ToString();
                                                        imps.Add(tm);

                                                    }
                                                    else
                                                    { add.Importe += Retencion.Importe; }
                                                }
                                            }

                                            // One delete is queued per merged record, all for the
                                            // same IdDetalle. Because the deletes run before the
                                            // inserts, the detail's stored taxes are replaced
                                            // rather than added to.
                                            if (imps.Count > 0)
                                            {
                                                //Eliminamos los registros sufientes
                                                foreach (var reg in imps)
                                                {
                                                   
                                                    StringBuilder sb2 = new StringBuilder();
                                                    sb2.AppendLine(string.Format(" delete {0} where IdDetalle = {1}",headerTableName,reg.IdDetalle));
                                                    sbImportCuentasContables2.AppendLine(sb2.ToString());

                                                }
                                                // Unlike the buffer overload, the existence guard
                                                // here includes TasaOCuota. Two rates of the same
                                                // tax on one detail can therefore both be inserted.
                                                foreach (var Imp in imps)
                                                {
                                                    StringBuilder sb3 = new StringBuilder();
                                                    sb3.AppendLine(string.Format("if not exists(select num_doc from {0} where IdDetalle = {1} and Tipo = '{2}' and Impuesto = '{3}' and TipoFactor = '{4}' and TasaOCuota = {5})", headerTableName, Imp.IdDetalle, Imp.Tipo, Imp.Impuesto, Imp.TipoFactor,Imp.TasaOCuota));
                                                    sb3.AppendLine(@"begin");
                                                    sb3.AppendLine(string.Format(@"   insert into {0}({1}, {2}, {3}, {4}, {5}, {6}, {7}, {8})", headerTableName, "Num_Doc", "IdDetalle", "Tipo", "Impuesto", "TipoFactor", "TasaOCuota", "Base", "Importe"));
                                                    sb3.AppendLine(string.Format(@"   values(@NextFolio, {0}, '{1}', '{2}', '{3}', {4}, {5}, {6});", Imp.IdDetalle, Imp.Tipo, Imp.Impuesto, Imp.TipoFactor, Imp.TasaOCuota, Imp.Base, Imp.Importe));
                                                    sb3.AppendLine(@"   set @NextFolio = @NextFolio + 1;");
                                                    sb3.AppendLine(@"end");

                                                    sbBulkCP.AppendLine(sb3.ToString());

                                                }
                                                
                                            }
                                            // Advances to the next detail position after a concept
                                            // with a detail id has been processed.
                                            part++;
                                        }
                                    }

                                    Guardata.Core.EntityObjects.cfdv3_3.Comprobante Complemento = new Guardata.Core.EntityObjects.cfdv3_3.Comprobante();
                                    Complemento.Complemento = new Guardata.Core.EntityObjects.cfdv3_3.ComprobanteComplemento();
                                    Complemento.Complemento.Any = cgd.Complemento.Any;
                                    StringBuilder sbDeleteTraslados = new StringBuilder();
                                    // Queues removal of the comprobante-level Traslados stored
                                    // under this comprobante id, so reprocessing replaces them.
                                    sbDeleteTraslados.AppendLine(string.Format(" delete Aud_ImpuestosTraslados where IdComprobante = {0} ", Convert.ToInt32(ID)));
                                    sbImportCuentasContables3.AppendLine(sbDeleteTraslados.ToString());
                                    StringBuilder sbDeleteRetenciones = new StringBuilder();
                                    // The Retencion removal is queued in its own builder, which
                                    // the flush runs before the inserts.
                                    sbDeleteRetenciones.AppendLine(string.Format(" delete Aud_ImpuestosRetenciones where IdComprobante = {0} ", Convert.ToInt32(ID)));
                                    sbConceptosCuentasContables.AppendLine(sbDeleteRetenciones.ToString());
                                    
                                    // Adds one Aud_ImpuestosTraslados insert per comprobante-level
                                    // Traslado, each numbered by @NextFolio.
                                    foreach (var Tr in cgd.Impuestos.Traslados)
                                    {
                                        StringBuilder sbBulkaux = new StringBuilder();
                                        string strAux = "";

                                        // Maps the Impuesto code to a label. "1" and "001" give
                                        // ISR, "2" and "002" give IVA, and "003" gives IEPS. Any
                                        // other code is stored as an empty string.
                                        switch (Tr.Impuesto)
                                        { case "1":
                                                strAux = "ISR";
                                                break;
                                            case "001":
                                                strAux = "ISR";
                                                break;
                                            case "2":
                                                strAux = "IVA";
                                                break;
                                            case "002":
                                                strAux = "IVA";
                                                break;
                                            case "003":
                                                strAux = "IEPS";
                                                break;
                                            default:
                                                break; }
                                        sbBulkaux.AppendLine(@"insert into Aud_ImpuestosTraslados(NUM_DOC, USUARIO, impuesto, tipoFactor, IdComprobante, tasa, importe)");
                                        // The login is escaped with EscapeSql. The comprobante id,
                                        // rate and amount are written as quoted literals.
                                        sbBulkaux.AppendLine(string.Format(@" values(@NextFolio,'{0}', '{1}', '{2}', '{3}', '{4}','{5}')", EscapeSql(GLOBAL.gUsuario.Login), strAux, Tr.TipoFactor.ToString(),ID, Tr.TasaOCuota, Tr.Importe));
                                        sbBulkaux.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                        sbBulkIva.AppendLine(sbBulkaux.ToString());
                                    }
                                    // Retenciones are optional at comprobante level, so a null
                                    // list adds no inserts.
                                    if (cgd.Impuestos.Retenciones != null)
                                    foreach (var Rt in cgd.Impuestos.Retenciones)
                                    {
                                        StringBuilder sbBulkaux = new StringBuilder();
                                        string strAux = "";
                                        // Uses the same code-to-label mapping as the Traslados,
                                        // with unknown codes stored as an empty string.
                                        switch (Rt.Impuesto)
                                        {
                                            case "1":
                                                strAux = "ISR";
                                                break;
                                            case "001":
                                                strAux = "ISR";
                                                break;
                                            case "2":
                                                strAux = "IVA";
                                                break;
                                            case "002":
                                                strAux = "IVA";
                                                break;

                                            case "003":
                                                strAux = "IEPS";
                                                break;
                                            default:
                                                break;
                                        }
                                        sbBulkaux.AppendLine(@"insert into Aud_ImpuestosRetenciones(NUM_DOC, USUARIO, impuesto, IdComprobante,  importe)");
                                        // Only the user, the label, the comprobante id and the
                                        // amount are stored for a Retencion. There is no rate or
                                        // factor column.
                                        sbBulkaux.AppendLine(string.Format(@" values(@NextFolio,'{0}', '{1}', '{2}', '{3}')", EscapeSql(GLOBAL.gUsuario.Login), strAux.ToString(), ID, Rt.Importe));
                                        sbBulkaux.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                        sbBulkIsr.AppendLine(sbBulkaux.ToString());
                                    }
                                    // Scans the complement elements for the local-taxes node.
                                    // Every other complement element is ignored.
                                    foreach (XmlElement nodo in cgd.Complemento.Any)
                                    {
                                        // Matches on the prefixed element name exactly. The same
                                        // node under another prefix is not picked up.
                                        if (nodo.Name == "implocal:ImpuestosLocales")
                                        {
                                            if (nodo.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
                                            {
                                                for (int i = 0; i < nodo.GetElementsByTagName("implocal:TrasladosLocales").Count; i++)
                                                {
                                                    // Reads the element's outer XML into a DataSet,
                                                    // whose inferred table turns the element's
                                                    // attributes into columns. Those columns supply
                                                    // ImpLocTrasladado, TasadeTraslado and Importe
                                                    // below.
                                                    XmlTextReader tr = new XmlTextReader(nodo.GetElementsByTagName("implocal:TrasladosLocales").Item(i).OuterXml, XmlNodeType.Element, null);
                                                    DataSet ds = new DataSet();
                                                    ds.ReadXml(tr);
                                                    foreach (DataRow drr in ds.Tables[0].Rows)
                                                    {
                                                        StringBuilder sbBulkaux = new StringBuilder();
                                                        sbBulkaux.AppendLine(@"insert into Aud_ImpuestosTraslados(NUM_DOC, USUARIO, impuesto, tipoFactor, IdComprobante, tasa, importe)");
                                                        // Local Traslados are written with an empty
                                                        // tipoFactor. Rate and amount go through
                                                        // Convert.ToDecimal, so a missing or non-numeric
                                                        // attribute throws to the outer catch.
                                                        sbBulkaux.AppendLine(string.Format(@" values(@NextFolio,'{0}', '{1}', '{2}', '{3}', '{4}','{5}')", EscapeSql(GLOBAL.gUsuario.Login), EscapeSql(drr["ImpLocTrasladado"].ToString()), "", ID, Convert.ToDecimal(drr["TasadeTraslado"].ToString()), Convert.ToDecimal(drr["Importe"].ToString())));
                                                        sbBulkaux.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                                        sbBulkIva.AppendLine(sbBulkaux.ToString());
                                                    }
                                                }
                                            }


                                            if (nodo.GetElementsByTagName("implocal:RetencionesLocales").Count > 0)
                                            {
                                                for (int i = 0; i < nodo.GetElementsByTagName("implocal:RetencionesLocales").Count; i++)
                                                {
                                                    // The same DataSet approach loads each
                                                    // RetencionesLocales element. Its ImpLocRetenido and
                                                    // Importe columns feed the Retencion inserts.
                                                    XmlTextReader tr = new XmlTextReader(nodo.GetElementsByTagName("implocal:RetencionesLocales").Item(i).OuterXml, XmlNodeType.Element, null);
                                                    DataSet ds = new DataSet();
                                                    ds.ReadXml(tr);
                                                    foreach (DataRow drr in ds.Tables[0].Rows)
                                                    {
                                                        StringBuilder sbBulkaux = new StringBuilder();
                                                        sbBulkaux.AppendLine(@"insert into Aud_ImpuestosRetenciones(NUM_DOC, USUARIO, impuesto, IdComprobante,  importe)");
                                                        // The local tax name is escaped because it comes
                                                        // straight from the XML attribute text.
                                                        sbBulkaux.AppendLine(string.Format(@" values(@NextFolio,'{0}', '{1}', '{2}','{3}')", EscapeSql(GLOBAL.gUsuario.Login), EscapeSql(drr["ImpLocRetenido"].ToString()), ID, Convert.ToDecimal(drr["Importe"].ToString())));
                                                        sbBulkaux.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                                        sbBulkIsr.AppendLine(sbBulkaux.ToString());
                                                    }
                                                }
                                            }
                                        }
                                    }


                                }
                            }
                        }
                        // Since count starts at 0, the first flush comes at row index 499 after
                        // 500 rows. Afterwards count restarts at 1, so later flushes come every
                        // 499 rows, and the last input row always flushes.
                        if (count == buffer - 1 || (ii == dt.Rows.Count - 1))
                        {
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = "Ejecutando Insersiones..." });
                            // Each builder runs in its own transaction in this order: detail
                            // deletes, detail inserts, Traslado deletes, Retencion deletes,
                            // Traslado inserts, Retencion inserts. The deletes must come first or
                            // the replacing inserts would be removed.
                            EjecutaInserciones(sbImportCuentasContables2);
                            EjecutaInserciones(sbBulkCP);
                            EjecutaInserciones(sbImportCuentasContables3);
                            EjecutaInserciones(sbConceptosCuentasContables);
                            EjecutaInserciones(sbBulkIva);
                            EjecutaInserciones(sbBulkIsr);
                            // Resets the detail insert and detail delete builders for the next
                            // batch.
                            sbBulkCP = new StringBuilder();
                            sbImportCuentasContables2 = new StringBuilder();
                            count = 0;
                        }
                        // Counts every input row, including rows with blank XML, toward the next
                        // flush.
                        count++;

                        // Reports every input row as processed, even those skipped for missing
                        // XML.
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = @"UPDATEROW", BoolValue = true, Obj = rw });
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", IntValue = ii });
                    }
                }
                
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
            catch (Exception ex)
            {
                CLS_FileAccess.WriteTextFile("Bitacora.txt", ex.Message);
                if (CallBack.CancellationPending)
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "CANCELLED" });
                else
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgDet = string.Format("ProcessData: {0}", ex.Message) });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = @"HIDELOADING" });
            }
        }
        private void EjecutaInserciones(StringBuilder InsertScript)
        {
            StringBuilder sbQuery = new StringBuilder();
            sbQuery.AppendLine("begin tran");
            sbQuery.AppendLine("begin try");
            sbQuery.AppendLine(@"declare @NextFolio int;");
            // Reads only the row whose estatus is 'A'. If no such row exists, @NextFolio stays
            // NULL.
            sbQuery.AppendLine(string.Format(@"select @NextFolio = fol_act from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", this.BookName));

            // An empty script still runs the read and the write-back, which leaves fol_act
            // unchanged.
            if (!string.IsNullOrEmpty(InsertScript.ToString()))
            {
                sbQuery.AppendLine(InsertScript.ToString());
            }

            // Runs in the same transaction as the inserts, so the folio moves forward only when
            // every insert commits.
            sbQuery.AppendLine(string.Format(@"update dbconf_bloq set fol_act = @NextFolio where des_bloq = '{0}' and estatus = 'A';", this.BookName));
            sbQuery.AppendLine("commit tran;");
            sbQuery.AppendLine("end try");
            // On any error the whole batch, including the folio update, is rolled back and
            // ERROR_MESSAGE() is raised at severity 16 so the caller receives a database error.
            sbQuery.AppendLine("begin catch");
            sbQuery.AppendLine("rollback tran;");
            sbQuery.AppendLine("declare @ErrMsg nvarchar(4000);");
            sbQuery.AppendLine("select @ErrMsg = ERROR_MESSAGE();");
            sbQuery.AppendLine("raiserror(@ErrMsg, 16, 1);");
            sbQuery.AppendLine("end catch");

            if (!string.IsNullOrEmpty(sbQuery.ToString()))
            {
                
                SqlHelper.ExecuteNonQuery(sbQuery.ToString(), ConnectionString,999);
            }
        }

        /// <summary>
        /// Doubles single quotes so the value can sit inside a T-SQL string literal: a'b becomes
        /// a''b. Null stays null.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Splits on commas, trims each entry, drops empty entries, strips surrounding single
        /// quotes, escapes, and re-quotes. The input " A , 'B',, " gives 'A','B'. Null or blank
        /// input gives an empty string.
        /// </summary>
        private static string QuoteUuidList(string uuids)
        {
            return string.Join(",", (uuids ?? string.Empty).Split(',')
                .Select(u => u.Trim())
                .Where(u => u.Length > 0)
                .Select(u => "'" + EscapeSql(u.Trim('\'')) + "'"));
        }

        /// <summary>
        /// Returns Num_doc and UUID for one year, month and origin, leaving out rows whose
        /// TipoComprobanteSAT is 'PAGO'. Failures are rethrown with a "GetXML:" prefix.
        /// </summary>
        public DataTable GetXMLs(int Year, int Month, string Origin)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.Append(string.Format("SELECT {0},{1} as UUID ", "Num_doc", "UUIDSAT"));
                // The table name comes from the BookName of CLS_gMaestraSAT_DAL, not from this
                // class.
                sb.Append(string.Format("FROM {0} ", new CLS_gMaestraSAT_DAL().BookName));
                // MesSAT holds the Spanish month name, so Month 3 filters on 'Marzo'. Month
                // outside 1 to 12 makes GetMonth throw before any query runs.
                sb.Append(string.Format("WHERE {0} = {1} AND {2} = '{3}' AND {4} = '{5}' AND {6} <> 'PAGO'", "AnioSAT", Year, "MesSAT", this.GetMonth(Month), "OrigenSAT", EscapeSql(Origin), "TipoComprobanteSAT"));
                return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString,999);
            }
            catch (Exception ex)
            { throw new Exception(String.Format("GetXML: {0}", ex.Message)); }
        }

        /// <summary>
        /// Same result shape as GetXMLs, filtered by the FechaFacturacionSAT range and the origin
        /// instead of year and month.
        /// </summary>
        public DataTable GetXMLsRangoFecha(string FhaIni, string FhaFin, string Origin)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.Append(string.Format("SELECT {0},{1} as UUID ", "Num_doc", "UUIDSAT"));
                sb.Append(string.Format("FROM {0} ", new CLS_gMaestraSAT_DAL().BookName));
                // BETWEEN includes both ends. The date strings are compared as given after their
                // quotes are escaped.
                sb.Append(string.Format("WHERE {0} BETWEEN '{1}' and '{2}' and {3} = '{4}' and {5} <> 'PAGO'", "FechaFacturacionSAT", EscapeSql(FhaIni), EscapeSql(FhaFin), "OrigenSAT", EscapeSql(Origin), "TipoComprobanteSAT"));
                return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString,999);
            }
            catch (Exception ex)
            { throw new Exception(String.Format("GetXML: {0}", ex.Message)); }
        }

        /// <summary>
        /// Turns a month number into its Spanish name: 1 gives "Enero" and 12 gives "Diciembre".
        /// </summary>
        public string GetMonth(int Month)
        {
            try
            {
                string[] Months = {"Enero",
                                                "Febrero",
                                                "Marzo",
                                                "Abril",
                                                "Mayo",
                                                "Junio",
                                                "Julio",
                                                "Agosto",
                                                "Septiembre",
                                                "Octubre",
                                                "Noviembre",
                                                "Diciembre"};

                // Month 0 or 13 falls outside the array. The resulting IndexOutOfRangeException is
                // rethrown with a "GetMonth:" prefix.
                return Months[Month - 1];
            }
            catch (Exception ex)
            { throw new Exception(String.Format("GetMonth: {0}", ex.Message)); }
        }

        /// <summary>
        /// Writes all rows of the table to the named destination in one transaction through
        /// SqlBulkCopy, then empties the table. The parameter named BookName hides the property;
        /// callers pass the resolved header table name.
        /// </summary>
        private string InsertBulk(DataTable dt, string BookName)
        {
            try
            {
                using (SqlConnection oConnection = new SqlConnection(this.ConnectionString))
                {
                    oConnection.Open();

                    using (SqlTransaction oTransaction = oConnection.BeginTransaction())
                    {
                        using (SqlBulkCopy oBulkCopy = new SqlBulkCopy(oConnection, SqlBulkCopyOptions.Default, oTransaction))
                        {

                            /* Datos de la tabla de la base de datos donde se guardaran los datos. */
                            oBulkCopy.DestinationTableName = BookName;
                            // One batch holds every row, so the transaction commits the whole
                            // table or none of it. A table with no rows gives a BatchSize of 0,
                            // which SqlBulkCopy treats as a single batch.
                            oBulkCopy.BatchSize = dt.Rows.Count;
                            // Allows up to 9999 seconds before the copy times out.
                            oBulkCopy.BulkCopyTimeout = 9999;

                            try
                            {
                                // The commit follows the write directly, so rows appear only after
                                // every row has been sent.
                                oBulkCopy.WriteToServer(dt);
                                oTransaction.Commit();
                            }
                            catch (Exception ex)
                            {
                                // A failed write is rolled back and rethrown. The outer catch
                                // wraps the message again, so it reaches the caller as
                                // "InsertBulk: InsertBulk: ...".
                                oTransaction.Rollback();
                                throw new Exception(string.Format("InsertBulk: {0}", ex.Message));
                            }

                            oBulkCopy.Close();
                        }
                    }

                    oConnection.Close();
                }
                // Emptied only after a successful commit. A failure leaves the staged rows in
                // place.
                dt.Clear();

                // Every successful call returns an empty string.
                return string.Empty;
            }
            catch (Exception ex)
            { throw new Exception(String.Format("InsertBulk: {0}", ex.Message)); }
        }

        /// <summary>
        /// Bulk-inserts every Traslado and Retencion of each taxed concept. Unlike the first bulk
        /// overload, taxes are neither checked against stored records nor merged. Each input row
        /// has its own try block, so a failure is reported on that row and processing moves on to
        /// the next one.
        /// </summary>
        public void GuardaImpuestosPorConcepto(DataTable dt, int maxImport)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = @"SHOWLOADING" });

                var mae = new CLS_MAESTRA();
                mae.ConnectionString = ConnectionString;
                string headerTableName = mae.GetHeaderTableName(BookName);
                if ((dt != null) && (dt.Rows.Count > 0) && (dt.Columns.Contains("uuid")))
                {
                    // Batch counting as in the first bulk overload: starting at 1, a flush happens
                    // when count reaches maxImport, so each batch holds maxImport rows.
                    int count = 1;
                    StringBuilder sbImportCuentasContables = new StringBuilder();
                    var TablaDestino = mae.GetHeaderTableName("gComprobanteSATENC");
                    var TablaOrigen = mae.GetDetailTableName("gComprobanteSATENC");
                    var NumDoctoHolder = new CLS_gMaestraSAT_BAL();
                    CLS_gMaestraSAT_DAL DAL = new CLS_gMaestraSAT_DAL();
                    CLS_Book libro = new CLS_Book();
                    CLS_BookInfo info = libro.GetBook(this.BookName);
                    // Staging table with the book schema. It is refilled from scratch after each
                    // flush.
                    var dtEncAux = NumDoctoHolder.GetTableSchema(BookName, "1");
                    var Conseactual = DAL.GetFolioOnly(this.BookName);
                    int Conse = 0;

                    for (int ii = 0; ii < dt.Rows.Count; ii++)
                    {
                        // Collects this row's messages. Empty at the end means "OK". Exception
                        // text is appended in the row catch.
                        string errores = string.Empty;
                        try
                        {
                            DataRow rw = dt.Rows[ii];
                            var uui = rw["uuid"].ToString().Trim();
                            int ID = Convert.ToInt32(rw["NUM_DOC"]);
                            Object data = SqlHelper.ExecuteScalar(string.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", "XmlSAT", "gMaestraSAT", "UUIDSAT", EscapeSql(uui)), this.ConnectionString);
                            string xml = @"";
                            if (data != null)
                            {
                                xml = data.ToString().Trim();
                            }

                            if (string.IsNullOrEmpty(xml))
                            {
                                // A missing XML is reported on the row and the loop moves on,
                                // without counting the row toward the batch.
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = @"UPDATEROW", BoolValue = true, Obj = rw, MssgGral = "XML no encontrado"});
                                continue;
                            }

                            var cgd = Guardata.Core.EntityObjects.cfdv3_3.Comprobante.Deserialize(xml);
                            if (cgd == null)
                            {
                                // An XML that cannot be deserialized is reported with its own
                                // message and is not counted toward the batch.
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = @"UPDATEROW", BoolValue = true, Obj = rw, MssgGral = "No se logro leer el XML" });
                                continue;
                            }

                            if (cgd.Conceptos != null && cgd.Conceptos.Count > 0)
                            {
                                //Recuperamos la tabla que se va a actualizar el impuesto

                                //De nuevo obtenemos el Num_Doc y el id del detalle
                                foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConcepto comprobanteConcepto in cgd.Conceptos)
                                {
                                    if (comprobanteConcepto.Impuestos != null)
                                    {
                                        if (comprobanteConcepto.Impuestos.Traslados != null || comprobanteConcepto.Impuestos.Retenciones != null)
                                        {
                                            if ((comprobanteConcepto.Impuestos.Traslados != null && comprobanteConcepto.Impuestos.Traslados.Count > 0) || (comprobanteConcepto.Impuestos.Retenciones != null && comprobanteConcepto.Impuestos.Retenciones.Count > 0))
                                            {
                                                // Same five-field detail match as the first bulk
                                                // overload. No match leaves IdDet at 0 and the
                                                // concept's taxes unsaved.
                                                Object dataHead = SqlHelper.ExecuteScalar(string.Format("select Det.iddet from {0} Det left outer join {1} Enc on (Enc.Num_Doc = Det.Num_doc) where Enc.{2} = {3} and Det.{4} = '{5}' and Det.{6} = '{7}' and Det.{8} = {9} and Det.{10} = {11} and enc.num_doc > 0", TablaOrigen, TablaDestino, "IdgMaestraSAT", ID, "noIdentificacion", EscapeSql(comprobanteConcepto.NoIdentificacion), "Descripcion", EscapeSql(comprobanteConcepto.Descripcion), "Cantidad", comprobanteConcepto.Cantidad, "Importe", comprobanteConcepto.Importe), this.ConnectionString);
                                                int IdDet = 0;

                                                if (dataHead != null)
                                                {
                                                    IdDet = Convert.ToInt32(dataHead);
                                                }

                                                if (IdDet > 0)
                                                {
                                                    List<CLS_ImpuestoProductoInfo> imps = new List<CLS_ImpuestoProductoInfo>();
                                                    if (comprobanteConcepto.Impuestos.Traslados != null && comprobanteConcepto.Impuestos.Traslados.Count > 0)
                                                    {
                                                        if (0 == comprobanteConcepto.Impuestos.Traslados.Count)
                                                        {
                                                            if (!errores.Contains("Impuestos Traslado Importados"))
                                                            {
                                                                errores += "Impuestos Traslado Importados" + ",";
                                                            }
                                                        }
                                                        else
                                                        {
                                                            foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConceptoImpuestosTraslado Traslado in comprobanteConcepto.Impuestos.Traslados)
                                                            {

                                                                // Every Traslado becomes its own staged row with the
                                                                // next Num_Doc. Identical taxes on one concept
                                                                // produce separate rows.
                                                                DataRow currRowAux = dtEncAux.NewRow();
                                                                currRowAux["CVE_BLOQ"] = info.Id;
                                                                currRowAux["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                                currRowAux["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                                                                currRowAux["NUMDOCPADRE"] = 0;
                                                                currRowAux["BLQPADRE"] = 0;
                                                                currRowAux["CONT_ENC"] = 1;
                                                                currRowAux["Num_Doc"] = (Conseactual + Conse);
                                                                currRowAux["Base"] = Traslado.Base;
                                                                currRowAux["IdDetalle"] = IdDet;
                                                                currRowAux["Importe"] = Traslado.Importe;
                                                                currRowAux["Impuesto"] = Traslado.Impuesto.ToString();
                                                                currRowAux["TasaOCuota"] = Traslado.TasaOCuota;
                                                                currRowAux["Tipo"] = @"Traslado";
                                                                currRowAux["TipoFactor"] = Traslado.TipoFactor.ToString();
                                                                dtEncAux.Rows.Add(currRowAux);
                                                                Conse += 1;
                                                            }
                                                        }
                                                    }
                                                    if (comprobanteConcepto.Impuestos.Retenciones != null && comprobanteConcepto.Impuestos.Retenciones.Count > 0)
                                                    {
                                                        // Retenciones are staged one row each, continuing
                                                        // the same Num_Doc sequence as the Traslados.
                                                        foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConceptoImpuestosRetencion Retencion in comprobanteConcepto.Impuestos.Retenciones)
                                                        {

                                                            DataRow currRowAux = dtEncAux.NewRow();
                                                            currRowAux["CVE_BLOQ"] = info.Id;
                                                            currRowAux["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                            currRowAux["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                                                            currRowAux["NUMDOCPADRE"] = 0;
                                                            currRowAux["BLQPADRE"] = 0;
                                                            currRowAux["CONT_ENC"] = 1;
                                                            currRowAux["Num_Doc"] = (Conseactual + Conse);
                                                            currRowAux["Base"] = Retencion.Base;
                                                            currRowAux["IdDetalle"] = IdDet;
                                                            currRowAux["Importe"] = Retencion.Importe;
                                                            currRowAux["Impuesto"] = Retencion.Impuesto.ToString();
                                                            currRowAux["TasaOCuota"] = Retencion.TasaOCuota;
                                                            currRowAux["Tipo"] = @"Retencion";
                                                            currRowAux["TipoFactor"] = Retencion.TipoFactor.ToString();
                                                            dtEncAux.Rows.Add(currRowAux);
                                                            Conse += 1;
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                                // Flush and folio update work as in the first bulk overload. A
                                // failure here is caught by the row catch, so the run continues
                                // with later rows.
                                if (count == maxImport || (dt.Rows.Count == ii + 1))
                                {
                                    Conseactual = Conse;
                                    DAL.GetFolio(this.BookName, Conseactual);
                                    Conseactual = DAL.GetFolioOnly(this.BookName);
                                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Guardando Pagos") });
                                    InsertBulk(dtEncAux, headerTableName);
                                    dtEncAux = NumDoctoHolder.GetTableSchema(BookName, "1");
                                    Conse = 0;
                                    count = 0;
                                }
                            }
                            // Counts only rows that reached the tax processing. Rows skipped for
                            // missing or unreadable XML do not advance the batch.
                            count++;
                            if (string.IsNullOrWhiteSpace(errores))
                            {
                                errores = "OK";
                            }
                            // Sends "OK" or the collected messages as MssgGral so the caller can
                            // show a per-row result.
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = @"UPDATEROW", BoolValue = true, Obj = rw, MssgGral = errores });
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", IntValue = ii });
                        }
                        catch (Exception ex)
                        {
                            // Appends the exception text to this row's messages and reports it.
                            // The loop then continues with the next row.
                            errores += ex.Message;
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = @"UPDATEROW", BoolValue = true, Obj = dt.Rows[ii], MssgGral = errores });
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", IntValue = ii });
                        }
                    }
                }

                // FINISHED is raised even when individual rows failed, because those failures were
                // handled per row.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
            catch (Exception ex)
            {
                CLS_FileAccess.WriteTextFile("Bitacora.txt", ex.Message);
                if (CallBack.CancellationPending)
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "CANCELLED" });
                else
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ProcessData: {0}", ex.Message) });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = @"HIDELOADING" });
            }
        }

        /// <summary>
        /// Builds the source list with optional filters: an origin is always required, while UUIDs,
        /// Year greater than 0 and Month greater than 0 are each added only when given. Every row
        /// gets a Mensaje column that starts as NULL.
        /// </summary>
        public DataTable ObtenerXMLS(int Year, int Month, string Origin, string UUIDs)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.Append(string.Format("SELECT {0},{1} as UUID, CAST(NULL AS NVARCHAR(MAX)) AS Mensaje ", "Num_doc", "UUIDSAT"));
                sb.Append(string.Format("FROM {0} ", new CLS_gMaestraSAT_DAL().BookName));
                sb.Append(string.Format("WHERE {0} = '{1}' ", "OrigenSAT", EscapeSql(Origin)));

                if (!string.IsNullOrWhiteSpace(UUIDs))
                {
                    // The UUID list goes through QuoteUuidList, so "a, b" becomes the literal list
                    // 'a','b'.
                    sb.Append(string.Format("AND {0} in ({1}) ", "UUIDSAT", QuoteUuidList(UUIDs)));
                }

                if (Year > 0)
                {
                    sb.Append(string.Format("AND {0} = {1} ", "AnioSAT", Year));
                }

                if (Month > 0)
                {
                    // Month must be 1 to 12 here. Larger values make GetMonth throw, and the
                    // exception is rewrapped as "GetXML:".
                    sb.Append(string.Format("AND {0} = '{1}' ", "MesSAT", this.GetMonth(Month)));
                }
                return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString, 999);
            }
            catch (Exception ex)
            { throw new Exception(String.Format("GetXML: {0}", ex.Message)); }
        }

        /// <summary>
        /// Fills IDDETALLE on header rows that still hold 0. Each such row is linked to the detail
        /// row in the given table with the same CLAVEGUIDDET. The statement runs on the caller's
        /// transaction, so it commits or rolls back with the caller's work.
        /// </summary>
        public void UpdateIdDetalle(string comprobanteDetTableName, ref SqlTransaction transacConnection)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("UPDATE P SET P.IDDETALLE = C.IDDET FROM " + HeaderTableName + " P");
                // Both sides are collated to the database default so the join works when the two
                // CLAVEGUIDDET columns use different collations.
                sb.AppendLine("INNER JOIN " + comprobanteDetTableName + " C ON P.CLAVEGUIDDET COLLATE DATABASE_DEFAULT =  C.CLAVEGUIDDET COLLATE DATABASE_DEFAULT");
                // Rows already linked are left alone, so running this again changes only newly
                // inserted rows.
                sb.AppendLine("WHERE  P.IDDETALLE = 0");
                sb.AppendLine("");
                SqlHelper.ExecuteDatatable(sb.ToString(), transacConnection);
            }
            catch (Exception ex)
            { throw new Exception("CLS_ImpuestoProductoDAL.UpdateIdDetalle: " + ex.Message); }
        }

        /// <summary>
        /// Looks up Num_doc and UUID for an explicit comma-separated UUID list, with no origin or
        /// date filter.
        /// </summary>
        public DataTable GetXmlsUuid( string UUIDs)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                // The alias is lower-case uuid. The save methods find it either way, because the
                // column check ignores case.
                sb.Append(string.Format("SELECT {0},{1} as uuid ", "Num_doc", "UUIDSAT"));
                sb.Append(string.Format("FROM {0} ", new CLS_gMaestraSAT_DAL().BookName));
                sb.Append(string.Format("where {0} in ({1}) ", "UUIDSAT", QuoteUuidList(UUIDs)));
                return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString, 999);
            }
            catch (Exception ex)
            { throw new Exception(String.Format("GetXML: {0}", ex.Message)); }
        }

        /// <summary>
        /// Runs the same replace logic as the script-based GuardaImpuestosDeLosProductos, with
        /// batches of 1000. It reports through the callback parameter, passing Total with each
        /// progress event. It raises no SHOWLOADING-at-start, FINISHED or HIDELOADING events, and
        /// it rethrows errors instead of reporting them.
        /// </summary>
        public void ImpuestosDeLosProductosBradevik(int Total, DataTable dt, CLS_BackgroundCallBack callback)
        {
            try
            {
                var mae = new CLS_MAESTRA();
                mae.ConnectionString = ConnectionString;
                string headerTableName = mae.GetHeaderTableName(BookName);
                if ((dt != null) && (dt.Rows.Count > 0) && (dt.Columns.Contains("uuid")))
                {
                    // Same counting as the 500-row version: the first batch holds 1000 rows and
                    // later batches 999.
                    int buffer = 1000;
                    int count = 0;
                    StringBuilder sbBulkCP = new StringBuilder();
                    StringBuilder sbBulkIva = new StringBuilder();
                    StringBuilder sbBulkIsr = new StringBuilder();
                    StringBuilder sbImportCuentasContables2 = new StringBuilder();
                    StringBuilder sbImportCuentasContables3 = new StringBuilder();
                    StringBuilder sbConceptosCuentasContables = new StringBuilder();
                    
                    for (int ii = 0; ii < dt.Rows.Count; ii++)
                    {
                        DataRow rw = dt.Rows[ii];
                        var uui = rw["uuid"].ToString().Trim();
                        int ID = Convert.ToInt32(rw["NUM_DOC"]);
                        // Passes 999 as an extra argument to SqlHelper, as the other calls in this
                        // method do.
                        Object data = SqlHelper.ExecuteScalar(string.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", "XmlSAT", "gMaestraSAT", "UUIDSAT", EscapeSql(uui)), this.ConnectionString, 999);
                        string xml = @"";
                        if (data != null)
                        {
                            xml = data.ToString().Trim();
                        }

                        // A blank XML skips the tax work, but the batch check and progress event
                        // still run for the row.
                        if (!string.IsNullOrEmpty(xml))
                        {
                            var cgd = Guardata.Core.EntityObjects.cfdv3_3.Comprobante.Deserialize(xml);
                            if (cgd != null)
                            {
                                if (cgd.Conceptos != null && cgd.Conceptos.Count > 0)
                                {
                                    //Recuperamos la tabla que se va a actualizar el impuesto

                                    //De nuevo obtenemos el Num_Doc y el id del detalle
                                    var TablaDestino = mae.GetHeaderTableName("gComprobanteSATENC");
                                    var TablaOrigen = mae.GetDetailTableName("gComprobanteSATENC");
                                    // Lists every detail id of the comprobante. Concepts are
                                    // mapped to these rows by position when there is more than
                                    // one.
                                    DataTable dtD = SqlHelper.ExecuteDatatable(string.Format("select Det.iddet from {0} Det left outer join {1} Enc on (Enc.Num_Doc = Det.Num_doc) where enc.num_doc > 0 and {2} = {3}", TablaOrigen, TablaDestino, "IdgMaestraSAT", ID), this.ConnectionString, 999);
                                    int part = 0;
                                    foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConcepto comprobanteConcepto in cgd.Conceptos)
                                    {

                                        // Untaxed concepts still advance the detail position,
                                        // which keeps later concepts aligned with their detail
                                        // rows.
                                        if (comprobanteConcepto.Impuestos == null)
                                        {
                                            part++;
                                            continue;
                                        }
                                        if (comprobanteConcepto.Impuestos.Traslados == null && comprobanteConcepto.Impuestos.Retenciones == null)
                                        {
                                            part++;
                                            continue;
                                        }
                                        if ((comprobanteConcepto.Impuestos.Traslados == null || comprobanteConcepto.Impuestos.Traslados.Count <= 0) && (comprobanteConcepto.Impuestos.Retenciones == null || comprobanteConcepto.Impuestos.Retenciones.Count <= 0))
                                        {
                                            part++;
                                            continue;
                                        }

                                        DataTable dataHead = SqlHelper.ExecuteDatatable(string.Format("select Det.iddet from {0} Det left outer join {1} Enc on (Enc.Num_Doc = Det.Num_doc) where Enc.{2} = {3} and enc.num_doc > 0", TablaOrigen, TablaDestino, "IdgMaestraSAT", ID), this.ConnectionString, 999);
                                        int IdDet = 0;

                                        if (dataHead != null && dataHead.Rows.Count > 0)
                                        {
                                            if (dataHead.Rows.Count > 1 && dtD != null && dtD.Rows.Count > 0)
                                            {
                                                // With more than one detail row, the concept's
                                                // position picks its detail id. A position past the
                                                // last row throws and ends the run.
                                                IdDet = Convert.ToInt32(dtD.Rows[part][0]);
                                            }
                                            else
                                            {
                                                IdDet = Convert.ToInt32(dataHead.Rows[0][0]);
                                            }
                                        }

                                        if (IdDet > 0)
                                        {
                                            List<CLS_ImpuestoProductoInfo> imps = new List<CLS_ImpuestoProductoInfo>();
                                            if (comprobanteConcepto.Impuestos.Traslados != null && comprobanteConcepto.Impuestos.Traslados.Count > 0)
                                            {
                                                foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConceptoImpuestosTraslado Traslado in comprobanteConcepto.Impuestos.Traslados)
                                                {
                                                    //Primero Verificar que no sea ninguna tasa ya registrada anteriormente
                                                    var add = imps.Find(x => x.IdDetalle == IdDet && string.Compare(x.Impuesto, Traslado.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Traslado.TasaOCuota && string.Compare(x.Tipo, "Traslado", true) == 0 && string.Compare(x.TipoFactor, Traslado.TipoFactor.ToString(), true) == 0);

                                                    // A new tax combination for this concept is
                                                    // recorded. Repeats add their Importe to the
                                                    // existing record.
                                                    if (add == null)
                                                    {
                                                        var tem = new CLS_ImpuestoProductoInfo();

                                                        tem.Base = Traslado.Base;
                                                        tem.IdDetalle = IdDet;
                                                        tem.Importe = Traslado.Importe;
                                                        tem.Impuesto = Traslado.Impuesto.ToString();
                                                        tem.TasaOCuota = Traslado.TasaOCuota;
                                                        tem.Tipo = "Traslado";
                                                        tem.TipoFactor = Traslado.TipoFactor.ToString();
                                                        imps.Add(tem);
                                                    }
                                                    else
                                                    { add.Importe += Traslado.Importe; }
                                                }
                                            }
                                            if (comprobanteConcepto.Impuestos.Retenciones != null && comprobanteConcepto.Impuestos.Retenciones.Count > 0)
                                            {
                                                foreach (Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConceptoImpuestosRetencion Retencion in comprobanteConcepto.Impuestos.Retenciones)
                                                {
                                                    //Primero Verificar que no sea ninguna tasa ya registrada anteriormente
                                                    var add = imps.Find(x => x.IdDetalle == IdDet && string.Compare(x.Impuesto, Retencion.Impuesto.ToString(), true) == 0 && x.TasaOCuota == Retencion.TasaOCuota && string.Compare(x.Tipo, "Retencion", true) == 0 && string.Compare(x.TipoFactor, Retencion.TipoFactor.ToString(), true) == 0);

                                                    if (add == null)
                                                    {
                                                        var tm = new CLS_ImpuestoProductoInfo();

                                                        tm.Base = Retencion.Base;
                                                        tm.IdDetalle = IdDet;
                                                        tm.Importe = Retencion.Importe;
                                                        tm.Impuesto = Retencion.Impuesto.ToString();
                                                        tm.TasaOCuota = Retencion.TasaOCuota;
                                                        tm.Tipo = "Retencion";
                                                        tm.TipoFactor = Retencion.TipoFactor.ToString();
                                                        imps.Add(tm);

                                                    }
                                                    else
                                                    { add.Importe += Retencion.Importe; }
                                                }
                                            }

                                            // Queues one delete per merged record and then the
                                            // guarded inserts. The flush runs all deletes first,
                                            // so stored taxes for the detail are replaced.
                                            if (imps.Count > 0)
                                            {
                                                //Eliminamos los registros sufientes
                                                foreach (var reg in imps)
                                                {

                                                    StringBuilder sb2 = new StringBuilder();
                                                    sb2.AppendLine(string.Format(" delete {0} where IdDetalle = {1}", headerTableName, reg.IdDetalle));
                                                    sbImportCuentasContables2.AppendLine(sb2.ToString());

                                                }
                                                foreach (var Imp in imps)
                                                {
                                                    StringBuilder sb3 = new StringBuilder();
                                                    // The guard includes TasaOCuota, so different rates
                                                    // of the same tax on one detail are each inserted.
                                                    sb3.AppendLine(string.Format("if not exists(select num_doc from {0} where IdDetalle = {1} and Tipo = '{2}' and Impuesto = '{3}' and TipoFactor = '{4}' and TasaOCuota = {5})", headerTableName, Imp.IdDetalle, Imp.Tipo, Imp.Impuesto, Imp.TipoFactor, Imp.TasaOCuota));
                                                    sb3.AppendLine(@"begin");
                                                    sb3.AppendLine(string.Format(@"   insert into {0}({1}, {2}, {3}, {4}, {5}, {6}, {7}, {8})", headerTableName, "Num_Doc", "IdDetalle", "Tipo", "Impuesto", "TipoFactor", "TasaOCuota", "Base", "Importe"));
                                                    sb3.AppendLine(string.Format(@"   values(@NextFolio, {0}, '{1}', '{2}', '{3}', {4}, {5}, {6});", Imp.IdDetalle, Imp.Tipo, Imp.Impuesto, Imp.TipoFactor, Imp.TasaOCuota, Imp.Base, Imp.Importe));
                                                    sb3.AppendLine(@"   set @NextFolio = @NextFolio + 1;");
                                                    sb3.AppendLine(@"end");

                                                    sbBulkCP.AppendLine(sb3.ToString());

                                                }

                                            }
                                            // The position advances only after a concept whose
                                            // detail id was found.
                                            part++;
                                        }
                                    }

                                    Guardata.Core.EntityObjects.cfdv3_3.Comprobante Complemento = new Guardata.Core.EntityObjects.cfdv3_3.Comprobante();
                                    Complemento.Complemento = new Guardata.Core.EntityObjects.cfdv3_3.ComprobanteComplemento();
                                    Complemento.Complemento.Any = cgd.Complemento.Any;
                                    StringBuilder sbDeleteTraslados = new StringBuilder();
                                    // Queues removal of this comprobante's stored Traslados before
                                    // they are written again.
                                    sbDeleteTraslados.AppendLine(string.Format(" delete Aud_ImpuestosTraslados where IdComprobante = {0} ", Convert.ToInt32(ID)));
                                    sbImportCuentasContables3.AppendLine(sbDeleteTraslados.ToString());
                                    StringBuilder sbDeleteRetenciones = new StringBuilder();
                                    sbDeleteRetenciones.AppendLine(string.Format(" delete Aud_ImpuestosRetenciones where IdComprobante = {0} ", Convert.ToInt32(ID)));
                                    sbConceptosCuentasContables.AppendLine(sbDeleteRetenciones.ToString());

                                    // Each comprobante-level Traslado is labelled by the code
                                    // switch and queued as an insert numbered by @NextFolio.
                                    foreach (var Tr in cgd.Impuestos.Traslados)
                                    {
                                        StringBuilder sbBulkaux = new StringBuilder();
                                        string strAux = "";

                                        switch (Tr.Impuesto)
                                        {
                                            case "1":
                                                strAux = "ISR";
                                                break;
                                            case "001":
                                                strAux = "ISR";
                                                break;
                                            case "2":
                                                strAux = "IVA";
                                                break;
                                            case "002":
                                                strAux = "IVA";
                                                break;
                                            case "003":
                                                strAux = "IEPS";
                                                break;
                                            default:
                                                break;
                                        }
                                        sbBulkaux.AppendLine(@"insert into Aud_ImpuestosTraslados(NUM_DOC, USUARIO, impuesto, tipoFactor, IdComprobante, tasa, importe)");
                                        sbBulkaux.AppendLine(string.Format(@" values(@NextFolio,'{0}', '{1}', '{2}', '{3}', '{4}','{5}')", EscapeSql(GLOBAL.gUsuario.Login), strAux, Tr.TipoFactor.ToString(), ID, Tr.TasaOCuota, Tr.Importe));
                                        sbBulkaux.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                        sbBulkIva.AppendLine(sbBulkaux.ToString());
                                    }
                                    // A null Retenciones list adds no inserts.
                                    if (cgd.Impuestos.Retenciones != null)
                                    foreach (var Rt in cgd.Impuestos.Retenciones)
                                    {
                                        StringBuilder sbBulkaux = new StringBuilder();
                                        string strAux = "";
                                        switch (Rt.Impuesto)
                                        {
                                            case "1":
                                                strAux = "ISR";
                                                break;
                                            case "001":
                                                strAux = "ISR";
                                                break;
                                            case "2":
                                                strAux = "IVA";
                                                break;
                                            case "002":
                                                strAux = "IVA";
                                                break;

                                            case "003":
                                                strAux = "IEPS";
                                                break;
                                            default:
                                                break;
                                        }
                                        sbBulkaux.AppendLine(@"insert into Aud_ImpuestosRetenciones(NUM_DOC, USUARIO, impuesto, IdComprobante,  importe)");
                                        sbBulkaux.AppendLine(string.Format(@" values(@NextFolio,'{0}', '{1}', '{2}', '{3}')", EscapeSql(GLOBAL.gUsuario.Login), strAux.ToString(), ID, Rt.Importe));
                                        sbBulkaux.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                        sbBulkIsr.AppendLine(sbBulkaux.ToString());
                                    }
                                    // Local Traslados and Retenciones from the
                                    // implocal:ImpuestosLocales complement are read through a
                                    // DataSet and queued like the federal ones, with an empty
                                    // tipoFactor for Traslados.
                                    foreach (XmlElement nodo in cgd.Complemento.Any)
                                    {
                                        if (nodo.Name == "implocal:ImpuestosLocales")
                                        {
                                            if (nodo.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
                                            {
                                                for (int i = 0; i < nodo.GetElementsByTagName("implocal:TrasladosLocales").Count; i++)
                                                {
                                                    XmlTextReader tr = new XmlTextReader(nodo.GetElementsByTagName("implocal:TrasladosLocales").Item(i).OuterXml, XmlNodeType.Element, null);
                                                    DataSet ds = new DataSet();
                                                    ds.ReadXml(tr);
                                                    foreach (DataRow drr in ds.Tables[0].Rows)
                                                    {
                                                        StringBuilder sbBulkaux = new StringBuilder();
                                                        sbBulkaux.AppendLine(@"insert into Aud_ImpuestosTraslados(NUM_DOC, USUARIO, impuesto, tipoFactor, IdComprobante, tasa, importe)");
                                                        sbBulkaux.AppendLine(string.Format(@" values(@NextFolio,'{0}', '{1}', '{2}', '{3}', '{4}','{5}')", EscapeSql(GLOBAL.gUsuario.Login), EscapeSql(drr["ImpLocTrasladado"].ToString()), "", ID, Convert.ToDecimal(drr["TasadeTraslado"].ToString()), Convert.ToDecimal(drr["Importe"].ToString())));
                                                        sbBulkaux.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                                        sbBulkIva.AppendLine(sbBulkaux.ToString());
                                                    }
                                                }
                                            }


                                            if (nodo.GetElementsByTagName("implocal:RetencionesLocales").Count > 0)
                                            {
                                                for (int i = 0; i < nodo.GetElementsByTagName("implocal:RetencionesLocales").Count; i++)
                                                {
                                                    XmlTextReader tr = new XmlTextReader(nodo.GetElementsByTagName("implocal:RetencionesLocales").Item(i).OuterXml, XmlNodeType.Element, null);
                                                    DataSet ds = new DataSet();
                                                    ds.ReadXml(tr);
                                                    foreach (DataRow drr in ds.Tables[0].Rows)
                                                    {
                                                        StringBuilder sbBulkaux = new StringBuilder();
                                                        sbBulkaux.AppendLine(@"insert into Aud_ImpuestosRetenciones(NUM_DOC, USUARIO, impuesto, IdComprobante,  importe)");
                                                        sbBulkaux.AppendLine(string.Format(@" values(@NextFolio,'{0}', '{1}', '{2}','{3}')", EscapeSql(GLOBAL.gUsuario.Login), EscapeSql(drr["ImpLocRetenido"].ToString()), ID, Convert.ToDecimal(drr["Importe"].ToString())));
                                                        sbBulkaux.AppendLine("   set @NextFolio = @NextFolio + 1;");
                                                        sbBulkIsr.AppendLine(sbBulkaux.ToString());
                                                    }
                                                }
                                            }
                                        }
                                    }


                                }
                            }
                        }
                        // Flushes at count buffer - 1 or at the last input row. The builders then
                        // run in the same delete-before-insert order as the 500-row version.
                        if (count == buffer - 1 || (ii == dt.Rows.Count - 1))
                        {
                            // Sends the loading message through the callback parameter at each
                            // flush rather than once at the start.
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgGral = "Espere un momento", MssgDet = "Procesando actualización..." });
                            EjecutaInserciones(sbImportCuentasContables2);
                            EjecutaInserciones(sbBulkCP);
                            EjecutaInserciones(sbImportCuentasContables3);
                            EjecutaInserciones(sbConceptosCuentasContables);
                            EjecutaInserciones(sbBulkIva);
                            EjecutaInserciones(sbBulkIsr);
                            sbBulkCP = new StringBuilder();
                            sbImportCuentasContables2 = new StringBuilder();
                            count = 0;
                        }
                        count++;

                        // Reports the row index together with Total as text, so the caller can
                        // show progress against the full count.
                        callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", IntValue = ii, StrValue = Total.ToString() });
                    }
                }
            }
            catch (Exception ex)
            {
                CLS_FileAccess.WriteTextFile("Bitacora.txt", ex.Message);
                    // Logs to Bitacora.txt, then rethrows with the message and stack trace
                    // combined. The caller, not this method, decides how to report the failure.
                    throw new Exception(string.Format("ImpuestosDeLosProductosGalrero:{0}Detalle:{1}", ex.Message, ex.StackTrace));
            }
        }

    }
}
