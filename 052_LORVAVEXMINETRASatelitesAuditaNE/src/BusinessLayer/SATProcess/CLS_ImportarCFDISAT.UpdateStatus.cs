/*
 * Records the progress of a SAT import session in the database and marks CFDI rows in a master
 * table as cancelled, by building T-SQL batches as strings and running them through SqlHelper
 * against ConnectionString. Each document row in SATProcessCFDI is flagged by appending an
 * 'Importado:' marker to its URL, and ImportCFDIFinish treats the session as done once no row for
 * SesionId lacks that marker. UpdateSATProcess and UpdateImportSATProcess set the finish and retry
 * columns of the session's SATProcess row. The three UpdatagMaestraCancelado overloads set the
 * cancelled flag and status text in the table that gMaestraDAl resolves for gMaestraSAT, choosing
 * rows by a session date window, by a comma-separated UUID list, or by UUID and date pairs. Most
 * batches wrap their work in a transaction that rolls back on a SQL error, and
 * UpdateSATProcessCFDI and all three overloads discard any exception.
 */
#pragma warning disable 0472
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    using Ionic.Zip;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Miscellany.UserConfiguration;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
    using LORVAVEX.MINETRA.CoreFoundation.eBOOK.Lib;
    using LORVAVEX.MINETRA.CoreFoundation.Filters;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.AccessControlManager;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.AccessControlManager.RestrictionOptions;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Configuracion;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Miscellany.Permissions;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Miscellany.RulesAndAlerts;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Contracts;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
    using LORVAVEX.EVRERA;
    using LORVAVEX.EVRERA.DataAccess;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Net.NetworkInformation;
    using System.Windows.Forms;

    internal partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// Validar que terminó el proceso de importación
        /// </summary>
        private bool ImportCFDIFinish()
        {
            // Counts this session's SATProcessCFDI rows whose URL does not yet contain the marker
            // that UpdateSATProcessCFDI appends. For example, 3 rows with 2 marked gives a count
            // of 1, so the method returns false. A session with no rows gives 0 and counts as
            // finished. The cast assumes the first cell of the first row is a boxed int, which is
            // what SQL Server returns for COUNT.
            if ((int)SqlHelper.ExecuteDatatable(string.Format("SELECT count(SessionId) as cont FROM {0} "
                                               + "WHERE SessionId={1} and URL not like '%Importado:%' ", "SATProcessCFDI", SesionId), (string)this.ConnectionString).Rows[0][0] > 0)
            {
                return false;
            }
            else
            {
                return true;
            }
        }
        
        /// <summary>
        /// Cerrar la sesión del proceso de importación
        /// </summary>
        private void UpdateSATProcessCFDI(bool EstatusImportacion, string Mensaje, string UUIDACT)
        {
            // Any exception is discarded, so the caller is not told whether the row was marked.
            // The SQL CATCH rolls back without raising the error again, so errors inside the batch
            // never reach the C# catch either.
            try
            {
                // The WHERE clause matches on UUID alone, so rows with that UUID in every session
                // are updated, not just rows in SesionId. Each call appends another '|Importado:'
                // segment to URL, so calling it twice for one UUID leaves two markers. Either
                // marker satisfies the NOT LIKE test in ImportCFDIFinish.
                SqlHelper.ExecuteNonQuery(string.Empty
                                        + string.Format("BEGIN TRY {0}", "\n")
                                        + string.Format("  BEGIN TRANSACTION {0}", "\n")
                                        + string.Format("    UPDATE {0} SET Imported={1}, URL=(URL + '|Importado:{2}') where UUID='{3}' {4}", "SATProcessCFDI", (EstatusImportacion) ? 1 : 0, Funciones.sqlEscape(Mensaje), Funciones.sqlEscape(UUIDACT), "\n")
                                        + string.Format("  COMMIT TRANSACTION {0}", "\n")
                                        + string.Format("END TRY {0}", "\n")
                                        + string.Format("BEGIN CATCH {0}", "\n")
                                        + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n")
                                        + string.Format("END CATCH {0}", "\n"), this.ConnectionString);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Cerrar la sesión del proceso de importación
        /// </summary>
        private void UpdateSATProcess(int EstatusImportacion)
        {
            try
            {
                // Sets ImportFinished for this session's process row. Errors inside the batch are
                // rolled back by the SQL CATCH and raised again to the caller, as are connection
                // or command failures, which reach the catch below.
                SqlHelper.ExecuteNonQuery(string.Empty
                                        + string.Format("BEGIN TRY {0}", "\n")
                                        + string.Format("  BEGIN TRANSACTION {0}", "\n")
                                        + string.Format("    UPDATE {0} SET ImportFinished={1} where ProcessId={2} {3}", "SATProcess", EstatusImportacion, SesionId, "\n")
                                        + string.Format("  COMMIT TRANSACTION {0}", "\n")
                                        + string.Format("END TRY {0}", "\n")
                                        + string.Format("BEGIN CATCH {0}", "\n")
                                        + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n")
                                        + string.Format("  DECLARE @ErrMsg NVARCHAR(4000) SELECT @ErrMsg = ERROR_MESSAGE() RAISERROR('%s', 16, 1, @ErrMsg) {0}", "\n")
                                        + string.Format("END CATCH {0}", "\n"), this.ConnectionString);
            }
            catch (Exception ex)
            {
                // Only the message text is kept, with a method prefix. The original exception is
                // not attached as InnerException, so its type and stack trace are lost.
                throw new Exception(string.Format("UpdateSATProcess: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Sets the finish flag of this session's SATProcess row and, depending on the row's state,
        /// resets its retry counter to 0. T picks the column pair: 0 uses ImportFinished and
        /// RetryImport, and any other value uses ImportFinished2 and RetryImportReceived.
        /// </summary>
        private void UpdateImportSATProcess(int EstatusImportacion, int T, string ErrorMessage)
        {
            try
            {
                string fieldImportFinished = (T == 0) ? "ImportFinished" : "ImportFinished2";
                string fieldRetryImport = (T == 0) ? "RetryImport" : "RetryImportReceived";

                string Query = string.Empty;
                Query += string.Format("BEGIN TRY {0}", "\n");
                Query += string.Format("  BEGIN TRANSACTION {0}", "\n");

                // With no error text, the finish flag is set and the retry counter is always
                // reset. The text of ErrorMessage is never written to the database; it only
                // decides which branch is built.
                if (string.IsNullOrEmpty(ErrorMessage))
                {
                    Query += string.Format("    UPDATE {0} SET {4}={1}, {5}=0 where ProcessId={2} {3}", "SATProcess", EstatusImportacion, SesionId, "\n", fieldImportFinished, fieldRetryImport);
                }
                else
                {
                    Query += string.Format("  DECLARE @SEARCH AS BIT {0}", "\n");
                    Query += string.Format("  DECLARE @DOWNLOAD AS BIT {0}", "\n");
                    Query += string.Format("  DECLARE @COMMENTS AS NVARCHAR(4000) {0}", "\n");
                    // If no SATProcess row matches, the variables stay NULL. The IF below is then
                    // false and the ELSE branch runs an UPDATE that affects no rows.
                    Query += string.Format("  SELECT TOP 1 @SEARCH = SearchFinished, @DOWNLOAD=DownloadFinished, @COMMENTS=Comments FROM {0} WHERE ProcessId = {1} {2} ", "SATProcess", this.SesionId, "\n");
                    // Only when search and download have both finished and Comments is empty or
                    // NULL is the retry counter left unchanged. In every other state it is reset
                    // to 0 along with the finish flag.
                    Query += string.Format("  IF @SEARCH=1 AND @DOWNLOAD=1 AND ISNULL(@COMMENTS,'')='' BEGIN {0}", "\n");
                    Query += string.Format("      UPDATE {0} SET {4}={1} where ProcessId={2} {3}", "SATProcess", EstatusImportacion, SesionId, "\n", fieldImportFinished);
                    Query += string.Format("  END ELSE BEGIN {0}", "\n");
                    Query += string.Format("      UPDATE {0} SET {4}={1}, {5}=0 where ProcessId={2} {3}", "SATProcess", EstatusImportacion, SesionId, "\n", fieldImportFinished, fieldRetryImport);
                    Query += string.Format("  END {0}", "\n");
                }
                Query += string.Format("  COMMIT TRANSACTION {0}", "\n");
                Query += string.Format("END TRY {0}", "\n");
                Query += string.Format("BEGIN CATCH {0}", "\n");
                // Unlike UpdateSATProcess, this CATCH rolls back without RAISERROR. A SQL error
                // inside the batch is therefore not reported, and only connection or command
                // failures reach the catch below.
                Query += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                Query += string.Format("END CATCH {0}", "\n");

                SqlHelper.ExecuteNonQuery(Query, this.ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("UpdateSATProcess: {0}", ex.Message));
            }
        }

        

        /// <summary>
        /// Marks as cancelled the master rows whose UUIDSAT is listed as Cancelled=1 in this
        /// session's SATProcessCFDI and whose chosen date falls within the session's InitialDate to
        /// FinalDate window.
        /// </summary>
        public void UpdatagMaestraCancelado()
        {
            try
            {
                //Actualizar Status de CFDI en Maestra a cancelado
                string FechaCompara = string.Empty;
                string tGMaestraSAT = this.gMaestraDAl.GetHeaderTableName("gMaestraSAT");

                // Both the accented and the unaccented spelling of the setting select the invoice
                // date. Any other value compares on the stamping date instead.
                if (ConfGeneralInfo.TipoFecha == "Fecha de Facturación" || ConfGeneralInfo.TipoFecha == "Fecha de Facturacion")
                    FechaCompara = "FechaFacturacionSAT";
                else
                    FechaCompara = "FechaTimbradoSAT";

                //Actualizar la maestra
                SqlHelper.ExecuteNonQuery(string.Empty
                                        + string.Format("BEGIN TRY {0}", "\n")
                                        + string.Format("  BEGIN TRANSACTION {0}", "\n")
                                        + string.Format("      DECLARE @FHAINI DATE {0}", "\n")
                                        + string.Format("      DECLARE @FHAFINAL DATE {0}", "\n")
                                        + string.Format("      SELECT @FHAINI=InitialDate,@FHAFINAL=FinalDate FROM SATProcess WHERE ProcessId={0} {1}", SesionId, "\n")
                                        + string.Format("      UPDATE {0} SET CanceladoSAT=1,InformacionSAT='Cancelado', FechaCambioEstatusSAT = case when FechaCambioEstatusSAT is null then '{4}' else FechaCambioEstatusSAT end WHERE (dateadd(DD,DATEDIFF(DD,0,{1}),0) BETWEEN dateadd(DD,DATEDIFF(DD,0,@FHAINI),0) AND dateadd(DD,DATEDIFF(DD,0,@FHAFINAL),0) ) AND (UUIDSAT IN (select UUID from SATProcessCFDI where SessionId={2} AND Cancelled=1)) {3}", tGMaestraSAT, FechaCompara, SesionId, "\n", System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"))
                                        + string.Format("  COMMIT TRANSACTION {0}", "\n")
                                        + string.Format("END TRY {0}", "\n")
                                        + string.Format("BEGIN CATCH {0}", "\n")
                                        + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n")
                                        + string.Format("END CATCH {0}", "\n"), this.ConnectionString);
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Marks as cancelled every master row whose UUIDSAT appears in the comma-separated list,
        /// with no date window and no session filter. Returning early on an empty list also avoids
        /// building an empty IN (), which is invalid SQL.
        /// </summary>
        public void UpdatagMaestraCancelado(string UUIDs)
        {
            try
            {
                //Sino hay uuids a cancelar no se realiza nada
                if (string.IsNullOrEmpty(UUIDs))
                    return;

                string ListaUUIDs = BuildUUIDList(UUIDs);
                if (string.IsNullOrEmpty(ListaUUIDs))
                    return;

                string tGMaestraSAT = this.gMaestraDAl.GetHeaderTableName("gMaestraSAT");

                string FechaCompara = string.Empty;
                // Only the accented spelling selects the invoice date here. The unaccented
                // spelling that the parameterless overload also accepts falls through to the
                // stamping date.
                if (ConfGeneralInfo.TipoFecha == "Fecha de Facturación")
                    FechaCompara = "FechaFacturacionSAT";
                else
                    FechaCompara = "FechaTimbradoSAT";

                //Actualizar la maestra
                SqlHelper.ExecuteNonQuery(string.Empty
                                        + string.Format("BEGIN TRY {0}", "\n")
                                        + string.Format("  BEGIN TRANSACTION {0}", "\n")
                                        + string.Format("      UPDATE {0} SET CanceladoSAT=1,InformacionSAT='Cancelado', FechaCambioEstatusSAT = case when FechaCambioEstatusSAT is null then '{4}' else FechaCambioEstatusSAT end WHERE UUIDSAT IN ({5}) {3}", tGMaestraSAT, FechaCompara, SesionId, "\n", System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"), ListaUUIDs)
                                        + string.Format("  COMMIT TRANSACTION {0}", "\n")
                                        + string.Format("END TRY {0}", "\n")
                                        + string.Format("BEGIN CATCH {0}", "\n")
                                        + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n")
                                        + string.Format("END CATCH {0}", "\n"), this.ConnectionString);
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Normalizes a comma-separated UUID list into quoted SQL literals. It trims spaces, then
        /// any surrounding single quotes, then spaces again, and drops entries that end up empty.
        /// For example, " 'A', B ,,''" becomes "'A','B'". Each value passes through
        /// Funciones.sqlEscape before it is quoted. A null argument would throw on Split, so
        /// callers check for it first.
        /// </summary>
        private static string BuildUUIDList(string UUIDs)
        {
            List<string> valores = new List<string>();
            foreach (string valor in UUIDs.Split(','))
            {
                string uuid = valor.Trim().Trim('\'').Trim();
                if (uuid.Length > 0)
                    valores.Add(string.Format("'{0}'", Funciones.sqlEscape(uuid)));
            }
            return string.Join(",", valores);
        }

        /// <summary>
        /// Each entry holds a UUID at index 0 and an optional cancellation date at index 1. All
        /// entries become separate UPDATE statements inside one transaction, so a SQL error in any
        /// one of them rolls back the whole list.
        /// </summary>
        public void UpdatagMaestraCancelado(List<string[]> UUIDs)
        {
            try
            {

                //Sino hay uuids a cancelar no se realiza nada
                if (UUIDs == null || UUIDs.Count < 1)
                    return;

                string FechaCompara = string.Empty;
                if (ConfGeneralInfo.TipoFecha == "Fecha de Facturación")
                    FechaCompara = "FechaFacturacionSAT";
                else
                    FechaCompara = "FechaTimbradoSAT";

                string ConditionQuery = string.Empty;
                string tGMaestraSAT = this.gMaestraDAl.GetHeaderTableName("gMaestraSAT");

                ConditionQuery += string.Format("BEGIN TRY {0}", "\n");
                ConditionQuery += string.Format("  BEGIN TRANSACTION {0}", "\n");

                // An empty array entry throws on UUID[0] while the batch is still being built. The
                // empty catch then swallows that exception before any SQL has run, so no entry in
                // the list is updated.
                foreach (string[] UUID in UUIDs)
                {
                    // The cancellation date is only written when [1] exists and parses.
                    // DateTime.TryParse uses the current culture. An entry without a usable date
                    // is still marked cancelled, without the date.
                    DateTime FechaCancelacion;
                    string ComplementoCancelacion = (UUID.Length < 2 || string.IsNullOrEmpty(UUID[1]) || !DateTime.TryParse(UUID[1].Trim(), out FechaCancelacion)) ? "" : string.Format(", FechaCancelacionSAT = '{0}'", FechaCancelacion.ToString("yyyy-MM-dd H:mm:ss"));

                    // The current time is read again for each entry, so entries in one batch can
                    // carry FechaCambioEstatusSAT values that differ by a second.
                    ConditionQuery += string.Format("      UPDATE {0} SET CanceladoSAT=1,InformacionSAT='Cancelado', FechaCambioEstatusSAT = case when FechaCambioEstatusSAT is null then '{4}' else FechaCambioEstatusSAT end {6}  WHERE UUIDSAT='{5}' {3}", tGMaestraSAT, FechaCompara, SesionId, "\n", System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"), Funciones.sqlEscape(UUID[0]), ComplementoCancelacion);

                }

                ConditionQuery += string.Format("  COMMIT TRANSACTION {0}", "\n");
                ConditionQuery += string.Format("END TRY {0}", "\n");
                ConditionQuery += string.Format("BEGIN CATCH {0}", "\n");
                ConditionQuery += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                ConditionQuery += string.Format("END CATCH {0}", "\n");


                //Actualizar la maestra
                SqlHelper.ExecuteNonQuery(ConditionQuery, this.ConnectionString);
            }
            catch (System.Exception)
            {
            }
        }

        #region Funciones de Prueba 

        /// <summary>
        /// Calls IsXmlValid 150000 times on one local file, then shows a message box when the loop
        /// ends.
        /// </summary>
        public void test_fileValid()
        {
            for (int i = 0; i < 150000; i++)
            {
                string path = "C:\\Users\\usuario1\\Desktop\\IO\\Entradas\\AuditaNET\\test\\nominas\\D51B40D8-0CDA-4DDE-B09E-028C6D92FC5C.xml";
                IsXmlValid(path);
            }
            MessageBox.Show("fin");
        }
        /// <summary>
        /// Runs one local CFDI 3.3 file through the readers used by the import. It validates the
        /// file, reads its text, deserializes it into Comprobante, and extracts the metadata and
        /// the tax and payment details. It also resolves the names of the related tables.
        /// </summary>
        public void testfilexml()
        {
            var file = @"C:\Users\usuario2\Desktop\Prueba Import XMl\P\08AABC5F-A552-4509-8C49-91F6864D995B.xml";
            var bitacora = new CLS_BitacoraInfo();

            var facturakInfo = new CLS_CompaniaBAL().GetCompaniaInfo();

            Comprobante comprobante = new Comprobante();
            var metadatGuardata = new CLS_gMaestraInfo();
            var processor = new CLS_IoXML_BAL() { FacturakInfo = facturakInfo };
            processor.IsValid(file);

            metadatGuardata.XML = processor.ReadTextFile(file);

            comprobante = Comprobante.LoadFromFile(file);


            metadatGuardata = processor.GetXMLInfo3_3(metadatGuardata, comprobante, bitacora);

            //gMaestraMetadataTable
            processor.GetImpuestosTrasladados();
            processor.GetImpuestosRetenidos();
            processor.GetPagos();

            //Tablas complementos TFD
            var Aud_ImpuestosTraslados = this.gMaestraDAl.GetHeaderTableName("Aud_ImpuestosTraslados");
            var Aud_ImpuestosRetenciones = this.gMaestraDAl.GetHeaderTableName("Aud_ImpuestosRetenciones");

            //Tablas para complemento recibo de nómina
            var gComprobanteSATENC = this.gMaestraDAl.GetHeaderTableName("gComprobanteSATENC");
            var gComprobanteSATENCDet = this.gMaestraDAl.GetDetailTableName("gComprobanteSATENC");
            var ComplementosPagosPagoSAT = this.gMaestraDAl.GetHeaderTableName("ComplementosPagosPagoSAT");
            var ComplementosPagosDoctoRelacionadoSAT = this.gMaestraDAl.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
            var ComplementosPagosImpuestosSAT = this.gMaestraDAl.GetHeaderTableName("ComplementosPagosImpuestosSAT");
            var ComplementosPagosRetencionSAT = this.gMaestraDAl.GetHeaderTableName("ComplementosPagosRetencionSAT");
            var ComplementosPagosTrasladoSAT = this.gMaestraDAl.GetHeaderTableName("ComplementosPagosTrasladoSAT");

            var gRecibosSAT = this.gMaestraDAl.GetHeaderTableName("gRecibosSAT");
            var recibo = new CLS_ReciboSAT_BAL();

            var comprobanteAudnet = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();
            var nomina = new CFDLib.Entities.Complementos.Nomina12.NominaEntity();

            // Builds the header object in two steps. The static overload creates it from the
            // metadata, with null as its first argument, and the 3.3 instance overload then fills
            // it from the deserialized comprobante and the file.
            CLS_gComprobanteInfo metadataCab = CLS_IoXMLBAL.CreategComprobanteObject(null, metadatGuardata, 0);
            metadataCab = new CLS_IoXMLBAL().CreategComprobanteObject3_3(metadataCab, comprobante, file);

            var UUID = metadatGuardata.uuid;

            var comprobanteAudnetN = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();
            // For payroll receipts, the 3.3 data is copied into a 3.2 Comprobante because
            // CreateNomina12Object3_3 takes that type. The receiver address is filled with empty
            // strings.
            if (metadatGuardata.Origen == "Recibos de Nómina")
            {
                comprobanteAudnet.Complemento = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteComplemento();
                comprobanteAudnet.Complemento.Any = comprobante.Complemento.Any;

                comprobanteAudnet.Emisor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteEmisor();
                comprobanteAudnet.Emisor.rfc = comprobante.Emisor.Rfc;
                comprobanteAudnet.Emisor.nombre = comprobante.Emisor.Nombre;

                comprobanteAudnet.Receptor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteReceptor();
                comprobanteAudnet.Receptor.rfc = comprobante.Receptor.Rfc;
                comprobanteAudnet.Receptor.nombre = comprobante.Receptor.Nombre;

                comprobanteAudnet.Receptor.Domicilio = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.t_Ubicacion();
                comprobanteAudnet.Receptor.Domicilio.calle = "";
                comprobanteAudnet.Receptor.Domicilio.noExterior = "";
                comprobanteAudnet.Receptor.Domicilio.noInterior = "";
                comprobanteAudnet.Receptor.Domicilio.referencia = "";
                comprobanteAudnet.Receptor.Domicilio.colonia = "";
                comprobanteAudnet.Receptor.Domicilio.localidad = "";
                comprobanteAudnet.Receptor.Domicilio.municipio = "";
                comprobanteAudnet.Receptor.Domicilio.estado = "";
                comprobanteAudnet.Receptor.Domicilio.pais = "";
                comprobanteAudnet.Receptor.Domicilio.codigoPostal = "";


                comprobanteAudnet.serie = comprobante.Serie;
                comprobanteAudnet.folio = comprobante.Folio;
                comprobanteAudnet.Moneda = comprobante.Moneda;
                comprobanteAudnet.TipoCambio = comprobante.TipoCambio.ToString();
                comprobanteAudnet.metodoDePago = comprobante.MetodoPago;
                comprobanteAudnet.condicionesDePago = comprobante.CondicionesDePago;
                comprobanteAudnet.formaDePago = comprobante.FormaPago;
                comprobanteAudnet.subTotal = comprobante.SubTotal;
                comprobanteAudnet.total = comprobante.Total;

                comprobanteAudnet.Conceptos = new List<LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto>();
                foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto comprobanteConcepto in comprobante.Conceptos)
                {
                    LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto noimpl = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto();
                    noimpl.cantidad = comprobanteConcepto.Cantidad;
                    noimpl.descripcion = comprobanteConcepto.Descripcion;
                    noimpl.importe = comprobanteConcepto.Importe;
                    noimpl.noIdentificacion = comprobanteConcepto.NoIdentificacion;
                    // The 3.2 unidad field receives the 3.3 unit key, ClaveUnidad, because the
                    // copy has no separate unit text.
                    noimpl.unidad = comprobanteConcepto.ClaveUnidad;
                    noimpl.valorUnitario = comprobanteConcepto.ValorUnitario;

                    comprobanteAudnet.Conceptos.Add(noimpl);
                }

                // This indexing throws if the comprobante has no concepts.
                comprobanteAudnet.Conceptos[0].descripcion = comprobante.Conceptos[0].Descripcion;

                DataSet dsdatar = new DataSet();
                // DataSet.ReadXml infers a schema from the file and creates one table for each
                // repeated element. CreateNomina12Object3_3 reads the payroll data from those
                // tables.
                dsdatar.ReadXml(file);
                recibo.CreateNomina12Object3_3(dsdatar, comprobanteAudnet);
            }

            CLS_gMaestraSAT_DAL gMaestraSatDal = new CLS_gMaestraSAT_DAL();

        }


        #endregion Funciones de Prueba 

    }
}
