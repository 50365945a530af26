/*
 * Reads and maintains SAT invoice records stored in a header "book" table and a detail "book"
 * table. The logical book names come from the overridden properties, and each method except the
 * log insert resolves the physical table names afresh through CLS_MAESTRA using the current
 * ConnectionString. GetStoredProcedureScript builds a T-SQL script that joins detail, header and
 * gMaestra rows for a list of gMaestra ids. The Alter and Verify methods reshape individual
 * columns. InsertMetadata, UpdateMetadata and GetIDByUUID write or look up header records.
 * insertaBitacora writes one fixed log row through a separate configured connection string.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using System.Data.SqlClient;

using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Common;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Specialises the generic comprobante data layer for SAT data by swapping in SAT book names
    /// and SAT field-name sets, so base-class logic that reads BookName, FieldName or
    /// DetalleFieldName works against the SAT tables and columns.
    /// </summary>
    public class CLS_gComprobanteSAT_DAL : CLS_gComprobanteDAL
    {
        #region Variables and Props
        /// <summary>
        /// Backing instance for the FieldName override, so every column name used below for the
        /// header comes from the SAT field-name set.
        /// </summary>
        private CLS_gComprobanteSATFieldNames _FieldNames = new CLS_gComprobanteSATFieldNames();
        /// <summary>
        /// Backing instance for the DetalleFieldName override, supplying the SAT column names used
        /// for detail-table columns in the script.
        /// </summary>
        private CLS_gComprobanteDetalleSATFieldNames _detalleFIeldNames = new CLS_gComprobanteDetalleSATFieldNames();

        public override object BookDetailName
        {
            get { return "gComprobanteSATDET"; }
        }

        /// <summary>
        /// Logical book name that each method passes to CLS_MAESTRA to look up the physical header
        /// and detail tables, and that the book helpers in Functions receive for inserts and
        /// updates.
        /// </summary>
        public override object BookName
        {
            get { return "gComprobanteSATENC"; }
        }

        public override CLS_gComprobanteInfo.FieldNames FieldName
        {
            get { return _FieldNames; }
        }
        public override CLS_gComprobanteDetalleInfo.FieldNames DetalleFieldName
        {
            get { return _detalleFIeldNames; }
        }


        #endregion

        #region Script
        public override string GetStoredProcedureScript()
        {
            CLS_MAESTRA maestraDAL = new CLS_MAESTRA { ConnectionString = ConnectionString };
            string headerTable = maestraDAL.GetHeaderTableName(BookName.ToString());
            string detailTable = maestraDAL.GetDetailTableName(BookName.ToString());

            // Both tables must be registered for the book; if either lookup gives null or empty,
            // the method skips the build and returns an empty string.
            if (!string.IsNullOrEmpty(detailTable) && !string.IsNullOrEmpty(headerTable))
            {

                // This instance is used only for its BookName, which serves directly as a table
                // name in the select list and the join. Unlike the header and detail names, it is
                // not resolved through CLS_MAESTRA.
                var gMaestraDAL = new CLS_gMaestraSAT_DAL();
                StringBuilder SbScript = new StringBuilder();
                // Everything appended after this line becomes the contents of a single N'...'
                // string literal, up to the quote that closes it in the WHERE fragment. A single
                // quote inside any column or table name would therefore end the literal early.
                SbScript.AppendLine("Declare @nQuery nvarchar(max)");

                // Each fragment ends with a comma so that the next fragment continues the same
                // select list. Append and AppendLine differ only in the line breaks placed inside
                // the dynamic text, and SQL treats those breaks as whitespace.
                SbScript.Append(string.Format("SET @nQuery = N'SELECT {0}.{1}, {0}.{2}, {0}.{3},{4}.TIPOCOMPROBANTESAT,{4}.ORIGENSAT, ",
                                               headerTable.ToUpper(),
                                               FieldName.IdgMaestra.ToUpper(),
                                               FieldName.Total.ToUpper(),
                                               FieldName.Subtotal.ToUpper(),
                                               gMaestraDAL.BookName.ToUpper()));

                SbScript.Append(string.Format("{0}.{1}, {0}.{2}, {0}.{3}, ",
                                               headerTable.ToUpper(),
                                               FieldName.Iva.ToUpper(),
                                               FieldName.FechaTimbrado.ToUpper(),
                                               FieldName.UUID.ToUpper()));

                SbScript.AppendLine(string.Format("{0}.{1}, {0}.{2}, {0}.{3}, ",
                                                   headerTable.ToUpper(),
                                                   FieldName.Serie.ToUpper(),
                                                   FieldName.SelloSAT.ToUpper(),
                                                   FieldName.SelloCFD.ToUpper()));

                SbScript.Append(string.Format("{0}.{1}, {0}.{2}, {0}.{3}, ",
                                               headerTable.ToUpper(),
                                               FieldName.ReceptorRFC.ToUpper(),
                                               FieldName.ReceptorRazonSocial.ToUpper(),
                                               FieldName.ReceptorPais.ToUpper()));

                SbScript.AppendLine(string.Format("{0}.{1}, {0}.{2}, {0}.{3}, ",
                                                   headerTable.ToUpper(),
                                                   FieldName.ReceptorNoExterior.ToUpper(),
                                                   FieldName.ReceptorMunicipio.ToUpper(),
                                                   FieldName.ReceptorEstado.ToUpper()));


                SbScript.AppendLine(string.Format("{0}.{1}, {0}.{2}, {0}.{3}, ",
                                                    headerTable.ToUpper(),
                                                    FieldName.ReceptorColonia.ToUpper(),
                                                    FieldName.ReceptorCodigoPostal.ToUpper(),
                                                    FieldName.ReceptorCalle.ToUpper()));

                SbScript.Append(string.Format("{0}.{1}, {0}.{2}, {0}.{3}, ",
                                               headerTable.ToUpper(),
                                               FieldName.NoCertificadoSAT.ToUpper(),
                                               FieldName.FormaDePago.ToUpper(),
                                               FieldName.Folio.ToUpper()));



                SbScript.AppendLine(string.Format("{0}.{1}, {0}.{2}, {0}.{3}, ",
                                                   headerTable.ToUpper(),
                                                   FieldName.EmisorRFC.ToUpper(),
                                                   FieldName.EmisorRazonSocial.ToUpper(),
                                                   FieldName.EmisorPais.ToUpper()));

                SbScript.Append(string.Format("{0}.{1}, {0}.{2}, {0}.{3}, ",
                                               headerTable.ToUpper(),
                                               FieldName.EmisorNoExterior.ToUpper(),
                                               FieldName.EmisorMunicipio.ToUpper(),
                                               FieldName.EmisorEstado.ToUpper()));


                SbScript.AppendLine(string.Format("{0}.{1}, {0}.{2}, {0}.{3},{0}.{4}, {0}.{5}, {0}.{6}, ",
                                                   headerTable.ToUpper(),
                                                   FieldName.EmisorColonia.ToUpper(),
                                                   FieldName.EmisorCodigoPostal.ToUpper(),
                                                   FieldName.EmisorCalle.ToUpper(),
                                                   FieldName.ReceptorUsoCFDI,
                                                   FieldName.CfdiRelacionadoTipoRelacion,
                                                   FieldName.CfdiRelacionadoUUID));

                // These four columns come from the gMaestra table joined further down. They are
                // named by literals rather than by the field-name objects.
                SbScript.AppendLine(string.Format("{0}.{1}, {0}.{2}, {0}.{3}, {0}.{4},  ",
                                   gMaestraDAL.BookName.ToUpper(),
                                   "FechaFacturacionSAT".ToUpper(),
                                   "VersionSAT",
                                   "MonedaSAT",
                                   "LugarExpedicionSAT"));

                SbScript.AppendLine(string.Format("{0}.{1}, {0}.{2}, ",
                    headerTable.ToUpper(),
                    FieldName.Descuento.ToUpper(),
                    FieldName.CondicionesDePago.ToUpper()));


                // Detail-line columns. Because the query starts from the detail table, the result
                // has one row per invoice line, with the header and gMaestra values repeated on
                // each row.
                SbScript.Append(string.Format("{0}.{1}, {0}.{2}, {0}.{3}, ",
                                               detailTable.ToUpper(),
                                               DetalleFieldName.ValorUnitario.ToUpper(),
                                               DetalleFieldName.Importe.ToUpper(),
                                               DetalleFieldName.Cantidad.ToUpper()));

                SbScript.AppendLine(string.Format("{0}.{1}, {0}.{2}, {0}.{3}, {0}.{4}, {0}.{5}, ",
                                                   detailTable.ToUpper(),
                                                   DetalleFieldName.Unidad.ToUpper(),
                                                   DetalleFieldName.NoIdentificacion.ToUpper(),
                                                   DetalleFieldName.Descripcion.ToUpper(),
                                                   DetalleFieldName.ClaveProdServ,
                                                   DetalleFieldName.ClaveUnidad));

                SbScript.AppendLine(string.Format("{0}.{1},{0}.{2},{0}.{3},{0}.{4},{0}.{5},",
                                            headerTable.ToUpper(),
                                            FieldName.ReceptorResidenciafiscal.ToUpper(),
                                            FieldName.ReceptorNumRegIdTrib.ToUpper(),
                                            FieldName.PeriodicidadSAT.ToUpper(),
                                            FieldName.Meses.ToUpper(),
                                            FieldName.Exportacion.ToUpper()));

                // This is the last select item, so it has no trailing comma. Its final item is the
                // detail table's ObjetoImp column, while the first three items come from the
                // header.
                SbScript.AppendLine(string.Format("{0}.{1},{0}.{2},{0}.{3},{4}.{5}",
                                           headerTable.ToUpper(),
                                           FieldName.EmisorFacAtrAdquerente.ToUpper(),
                                           FieldName.DomicilioFiscalReceptor.ToUpper(),
                                           FieldName.RegimenFiscalReceptor.ToUpper(),
                                           detailTable.ToUpper(),
                                           DetalleFieldName.ObjetoImp.ToUpper()));

                // Detail is the driving table. The inner join and the WHERE test that follow both
                // use header columns, so detail rows with no matching header do not appear in the
                // result.
                SbScript.AppendLine(string.Format("FROM {0} LEFT OUTER JOIN {1} ON {0}.NUM_DOC = {1}.NUM_DOC",
                                detailTable.ToUpper(),
                                headerTable.ToUpper()));

                // Links each header to its gMaestra row: the header's IdgMaestra value must equal
                // the gMaestra NUM_DOC.
                SbScript.AppendLine(string.Format("JOIN {0} ON {0}.NUM_DOC = {1}.{2}",
                                  gMaestraDAL.BookName.ToUpper(),
                                  headerTable.ToUpper(),
                                  FieldName.IdgMaestra.ToUpper()));


                // The quote before +@gMaestraIds+ closes the literal, the variable is concatenated
                // in, and ')' plus the final quote reopen and close the literal. For example,
                // '5,7' produces "<header>.<IdgMaestra column> IN (5,7)".
                SbScript.AppendLine(string.Format(" WHERE  {0}.{1} IN ('+@gMaestraIds+')'",
                                               headerTable.ToUpper(),
                                               FieldName.IdgMaestra.ToUpper()));

                SbScript.AppendLine("exec (@nQuery)");

                return SbScript.ToString();
            }

            // An empty string means that one of the book's tables is not registered.
            return "";
        }
        #endregion
        /// <summary>
        /// se amplía el campo CfdiRelacionadoUUIDSAT a Nvarchar(4000)
        /// </summary>
        public void AltergComprobanteENC()
        {
            // The IF EXISTS guard means a missing column or table is skipped, and a repeated call
            // only re-applies the same Nvarchar(4000) nullable type to the column. Nothing runs
            // when no header table is registered.
            try
            {
                CLS_MAESTRA maestraDAL = new CLS_MAESTRA { ConnectionString = ConnectionString };
                string headerTable = maestraDAL.GetHeaderTableName(BookName.ToString());
                if (!string.IsNullOrEmpty(headerTable))
                {

                    SqlHelper.ExecuteNonQuery(string.Format("IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE (TABLE_NAME='{0}') AND (COLUMN_NAME='{1}')) BEGIN ALTER TABLE {0} ALTER COLUMN [{1}] Nvarchar(4000) null; END",
                                                                headerTable, "CfdiRelacionadoUUIDSAT"), ConnectionString, 99);
                }
            }
            catch (Exception ex)
            {
                // Only the message is kept, prefixed with the method name; the original exception
                // object is not attached to the new one.
                throw new Exception(string.Format("AltergComprobanteENC: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Writes eight header fields to the record whose Id is gComprobanteSAT.Id. Date and number
        /// values are converted with ToString and tagged with a field type for the book helper.
        /// InvoiceDate, which InsertMetadata sends, is not part of this list. The method returns 0
        /// when the input is null or no header table is registered, and otherwise returns the
        /// helper's result.
        /// </summary>
        public int UpdateMetadata(CLS_gComprobanteInfo gComprobanteSAT)
        {
            int retval = 0;
            try
            {
                if (gComprobanteSAT != null)
                {

                    List<CLS_FieldValues> LsFieldValues = new List<CLS_FieldValues>();
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.UUID, gComprobanteSAT.UUID));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.EmisorRFC, gComprobanteSAT.EmisorRFC));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.EmisorRazonSocial, gComprobanteSAT.EmisorRazonSocial));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.ReceptorRFC, gComprobanteSAT.ReceptorRFC));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.ReceptorRazonSocial, gComprobanteSAT.ReceptorRazonSocial));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gComprobanteSAT.FechaTimbrado.ToString(), ModEnums.FieldType.Date));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.Total, gComprobanteSAT.Total.ToString(), ModEnums.FieldType.Currency));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.IdgMaestra, gComprobanteSAT.IdgMaestra.ToString(), ModEnums.FieldType.Currency));


                    CLS_MAESTRA maestraDAL = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    string headerTable = maestraDAL.GetHeaderTableName(BookName.ToString());
                    if (!string.IsNullOrWhiteSpace(headerTable))
                    {
                        // The record to change is identified by gComprobanteSAT.Id. The null
                        // argument is passed through to UpdateinBook unchanged.
                        retval = Functions.UpdateinBook(BookName.ToString(), LsFieldValues, null, gComprobanteSAT.Id, ConnectionString);

                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("UpdateMetadata: {0}", ex.Message));
            }
            return retval;
        }
        /// <summary>
        /// Builds the same field list as UpdateMetadata plus InvoiceDate and hands it to
        /// InsertinBook. No Id is sent because the row is new. The method returns 0 when the input
        /// is null or no header table exists, and otherwise returns whatever integer the helper
        /// returns.
        /// </summary>
        public int InsertMetadata(CLS_gComprobanteInfo gComprobanteSAT)
        {
            int retval = 0;
            try
            {
                if (gComprobanteSAT != null)
                {

                    List<CLS_FieldValues> LsFieldValues = new List<CLS_FieldValues>();
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.UUID, gComprobanteSAT.UUID));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.EmisorRFC, gComprobanteSAT.EmisorRFC));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.EmisorRazonSocial, gComprobanteSAT.EmisorRazonSocial));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.ReceptorRFC, gComprobanteSAT.ReceptorRFC));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.ReceptorRazonSocial, gComprobanteSAT.ReceptorRazonSocial));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gComprobanteSAT.FechaTimbrado.ToString(), ModEnums.FieldType.Date));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.Total, gComprobanteSAT.Total.ToString(), ModEnums.FieldType.Currency));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.InvoiceDate, gComprobanteSAT.InvoiceDate.ToString(), ModEnums.FieldType.Date));
                    LsFieldValues.Add(new CLS_FieldValues(FieldName.IdgMaestra, gComprobanteSAT.IdgMaestra.ToString(), ModEnums.FieldType.Currency));


                    CLS_MAESTRA maestraDAL = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    string headerTable = maestraDAL.GetHeaderTableName(BookName.ToString());
                    if (!string.IsNullOrWhiteSpace(headerTable))
                    {
                        retval = Functions.InsertinBook(BookName.ToString(), LsFieldValues, null, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InsertMetadata: {0}", ex.Message));
            }
            return retval;
        }
        /// <summary>
        /// get the header Num_Doc by UUID
        /// </summary>
        public int GetIDByUUID(string UUID)
        {
            // Looks up the header Num_Doc for a UUID and returns 0 when no header table is
            // registered or no row matches.
            try
            {
                CLS_MAESTRA maestraDAL = new CLS_MAESTRA { ConnectionString = ConnectionString };
                string headerTable = maestraDAL.GetHeaderTableName(BookName.ToString());
                if (!string.IsNullOrEmpty(headerTable))
                {
                    // A null UUID is treated as empty, and single quotes are doubled so the value
                    // stays inside its literal; for example, ab'c becomes 'ab''c'. The NUM_DOC > 0
                    // test also excludes NULLs, so the int.Parse below always receives a number.
                    DataTable dtRslt = SqlHelper.ExecuteDatatable(string.Format("SELECT {0} FROM {1} WHERE ({2} = '{3}') AND (NUM_DOC > 0)",
                                                                               "Num_Doc",
                                                                               headerTable,
                                                                               "UUIDSAT",
                                                                               (UUID ?? string.Empty).Replace("'", "''")), ConnectionString);
                    // If several headers share the UUID, the first returned row is used. With no
                    // ORDER BY, which row comes first is not fixed.
                    if (dtRslt != null)
                        if (dtRslt.Rows.Count > 0)
                            return int.Parse(dtRslt.Rows[0]["Num_Doc"].ToString());
                }
                return 0;
            }
            catch (Exception ex)
            {
                // The prefix in this message differs from the method's name, so keep that in mind
                // when searching logs for failures from this method.
                throw new Exception(string.Format("GetEntityObjectsByUUID: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Agrega la columna IvaTraslado al detalle si no existe
        /// </summary>
        public void AlterTableFieldIva()
        {
            // Adds a Float column IvaTraslado to the detail table only when it is absent, so the
            // call can be repeated safely at startup or upgrade. Nothing runs when no detail table
            // is registered.
            try
            {
                var maestraDAL = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                var detailTable = maestraDAL.GetDetailTableName(BookName.ToString());

                if (!string.IsNullOrEmpty(detailTable))
                {
                    SqlHelper.ExecuteNonQuery(string.Format(@"IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE (TABLE_NAME='{0}') AND (COLUMN_NAME='{1}')) ALTER TABLE {0} ADD [{1}] Float; ",
                                            detailTable, "IvaTraslado"), ConnectionString, 99);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }


        /// <summary>
        /// Same guarded pattern as AlterTableFieldIva, applied to the IEPSTraslado column of the
        /// detail table.
        /// </summary>
        public void AlterTableFieldIEPS()
        {
            try
            {
                var maestraDAL = new CLS_MAESTRA { ConnectionString = ConnectionString };
                var detailTable = maestraDAL.GetDetailTableName(BookName.ToString());

                if (!string.IsNullOrEmpty(detailTable))
                {
                    SqlHelper.ExecuteNonQuery(string.Format("IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE (TABLE_NAME='{0}') AND (COLUMN_NAME='{1}') ) ALTER TABLE {0} ADD [{1}] Float; ",
                                                            detailTable, "IEPSTraslado"), ConnectionString, 99);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Widens the detail Descripcion column to NVARCHAR(MAX) unless it already reports
        /// CHARACTER_MAXIMUM_LENGTH = -1, which is the value INFORMATION_SCHEMA gives for MAX
        /// types. This makes the call a no-op once the change has been applied.
        /// </summary>
        public void VerifyDetailDescription()
        {
            try
            {
                var maestraDAL = new CLS_MAESTRA { ConnectionString = ConnectionString };
                var detailTable = maestraDAL.GetDetailTableName(BookName.ToString());

                StringBuilder SbSentence = new StringBuilder();

                // The resolved table name is concatenated into the statement as it is; unlike the
                // other alter methods, there is no empty-name check here before the SQL runs.
                string tableConstrain = detailTable;
                string databaseFieldName = "Descripcion";


                SbSentence.AppendLine("IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE " +
                                      "TABLE_NAME = '" + tableConstrain + "' " +
                                      "AND COLUMN_NAME = '" + databaseFieldName + "' " +
                                      "AND CHARACTER_MAXIMUM_LENGTH = -1)");
                SbSentence.AppendLine("BEGIN");
                SbSentence.AppendLine("    ALTER TABLE " + tableConstrain + " ALTER COLUMN " + databaseFieldName + " NVARCHAR(MAX)");
                SbSentence.AppendLine("END");

                SqlHelper.ExecuteNonQuery(SbSentence.ToString(),
                                            ConnectionString,
                                            9999);
            }
            catch
            {
                // A bare throw rethrows the same exception with its stack trace intact.
                throw;
            }
        }
        /// <summary>
        /// Registra en la bitácora la verificación de cancelados.
        /// </summary>
        public void insertaBitacora()
        {
            try
            {
                // Runs against CONFIG.CONN_STRING_BOOK rather than the instance ConnectionString.
                // VALUES is positional, so the row depends on the table's column order. Style 108
                // gives hh:mi:ss and char(5) keeps hh:mi, so 14:07:33 is stored as 14:07. Errors
                // are discarded, so callers get no sign of whether the row was written.
                SqlHelper.ExecuteNonQuery("INSERT INTO dbBITACORA VALUES(1,  convert(char(5), GETDATE(), 108), getdate(), 31114323, 'Verificación de cancelados', null);",
                                           CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception)
            {

            }
        }
    }
}
