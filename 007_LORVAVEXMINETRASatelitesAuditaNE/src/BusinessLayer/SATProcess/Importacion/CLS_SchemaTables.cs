/*
 * Builds six empty DataTable shapes, each from its own static method that creates a named table,
 * adds a fixed list of typed columns in a fixed order and returns it with no rows. All six open
 * with the same eleven columns, CVE_ENC through CONT_ENC, with identical names, types and order,
 * before their own columns. Five carry an OperacionId column of type double, and the gBitacora
 * table carries IdgMaestra and SolicitudId instead. The methods read or write no fields, and each
 * call returns a new table, so callers can fill or change one without touching another. Any
 * failure is rethrown as a plain Exception whose message is prefixed with the class and method
 * name.
 */
using System;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_SchemaTables
    {
        /// <summary>
        /// Returns a 32-column table named "ComplementosPagosPago": the eleven shared columns plus
        /// 21 of its own. The name passed to the constructor becomes TableName, which must be
        /// unique if several of these tables are added to one DataSet.
        /// </summary>
        public static DataTable ComplementosPagosPago()
        {
            try
            {
                DataTable dt = new DataTable("ComplementosPagosPago");
                // These eleven columns are repeated unchanged in every method here, so a change to
                // one of them has to be made in all six to keep the shapes aligned.
                dt.Columns.Add(new DataColumn() { ColumnName = "CVE_ENC", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CVE_BLOQ", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "NUM_DOC", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "FHA_ALTA", DataType = typeof(DateTime) });
                dt.Columns.Add(new DataColumn() { ColumnName = "FHA_CAMBIO", DataType = typeof(DateTime) });
                dt.Columns.Add(new DataColumn() { ColumnName = "USUARIO", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ULTIMOUSR", DataType = typeof(string) });
                // ACTUALIZADO is the only bool column in the shared prefix; every other flag-like
                // column in these tables, such as IsGenerated below, is typed string.
                dt.Columns.Add(new DataColumn() { ColumnName = "ACTUALIZADO", DataType = typeof(bool) });
                dt.Columns.Add(new DataColumn() { ColumnName = "NUMDOCPADRE", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "BLQPADRE", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CONT_ENC", DataType = typeof(int) });
                dt.Columns.Add(new DataColumn() { ColumnName = "Version", DataType = typeof(string) });
                // Amounts and rates such as TipoCambioP and Monto are typed string, so values are
                // kept exactly as text and are not parsed or rounded when a row is filled; summing
                // or comparing them needs an explicit conversion by the caller.
                dt.Columns.Add(new DataColumn() { ColumnName = "FormaDePagoP", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "MonedaP", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "TipoCambioP", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "Monto", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "NumOperacion", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "RfcEmisorCtaOrd", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "NomBancoOrdExt", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CtaOrdenante", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "RfcEmisorCtaBen", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CtaBeneficiario", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "TipoCadPago", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CertPago", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CadPago", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "SelloPago", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "RFC", DataType = typeof(string) });
                // IsGenerated is a string column, so assigning a bool stores its text form, for
                // example "True", rather than a bool value.
                dt.Columns.Add(new DataColumn() { ColumnName = "IsGenerated", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ComprobanteId", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ComprobanteBookId", DataType = typeof(string) });
                // FechaPago is typed DateTime, so a string assigned to it is converted when the
                // row field is set, and text that cannot convert makes that assignment throw.
                dt.Columns.Add(new DataColumn() { ColumnName = "FechaPago", DataType = typeof(DateTime) });
                // OperacionId is a double here and in the other four payment tables, while the
                // shared key columns are decimal, so copying a key into it changes its numeric
                // type.
                dt.Columns.Add(new DataColumn() { ColumnName = "OperacionId", DataType = typeof(double) });

                // The table has no rows, no primary key and no constraints; columns keep the
                // default AllowDBNull of true, so any field left unset in a new row reads as
                // DBNull.Value.
                return dt;

            }
            catch (Exception ex)
            {
                // Only the column adds can fail in practice, for example by a repeated column
                // name, and each table's names are distinct; the new exception carries only the
                // original message text, not the original exception as its inner exception.
                throw new Exception("CLS_SchemaTables.ComplementosPagosPago: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns a 23-column table named "ComplementosPagosDoctoRelacionado": the shared prefix
        /// plus 12 columns of its own. ObjetoImpDR is added after OperacionId, so OperacionId is
        /// not the last column here as it is in the Pago table.
        /// </summary>
        public static DataTable ComplementosPagosDoctoRelacionado()
        {
            try
            {
                DataTable dt = new DataTable("ComplementosPagosDoctoRelacionado");
                dt.Columns.Add(new DataColumn() { ColumnName = "CVE_ENC", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CVE_BLOQ", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "NUM_DOC", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "FHA_ALTA", DataType = typeof(DateTime) });
                dt.Columns.Add(new DataColumn() { ColumnName = "FHA_CAMBIO", DataType = typeof(DateTime) });
                dt.Columns.Add(new DataColumn() { ColumnName = "USUARIO", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ULTIMOUSR", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ACTUALIZADO", DataType = typeof(bool) });
                dt.Columns.Add(new DataColumn() { ColumnName = "NUMDOCPADRE", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "BLQPADRE", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CONT_ENC", DataType = typeof(int) });
                // IdDocumento, Serie and Folio are plain strings with no MaxLength set, so the
                // table enforces no length on them.
                dt.Columns.Add(new DataColumn() { ColumnName = "IdDocumento", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "Serie", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "Folio", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "MonedaDR", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "TipoCambioDR", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "MetodoDePagoDR", DataType = typeof(string) });
                // NumParcialidad is a string, so sorting or comparing on it is textual: "10" sorts
                // before "2".
                dt.Columns.Add(new DataColumn() { ColumnName = "NumParcialidad", DataType = typeof(string) });
                // ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto are text, so a check such as
                // ImpSaldoAnt minus ImpPagado equals ImpSaldoInsoluto, for example 100.00 - 40.00
                // = 60.00, works only after each is converted to a number.
                dt.Columns.Add(new DataColumn() { ColumnName = "ImpSaldoAnt", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ImpPagado", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ImpSaldoInsoluto", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "OperacionId", DataType = typeof(double) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ObjetoImpDR", DataType = typeof(string) });

                return dt;
            }
            catch (Exception ex)
            {
                // The prefix names this method so the source table is visible in the rethrown
                // message.
                throw new Exception("CLS_SchemaTables.ComplementosPagosDoctoRelacionado: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns the smallest of the six shapes, 14 columns: the shared prefix, the two tax
        /// totals and OperacionId.
        /// </summary>
        public static DataTable ComplementosPagosImpuestos()
        {
            try
            {
                DataTable dt = new DataTable("ComplementosPagosImpuestos");
                dt.Columns.Add(new DataColumn() { ColumnName = "CVE_ENC", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CVE_BLOQ", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "NUM_DOC", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "FHA_ALTA", DataType = typeof(DateTime) });
                dt.Columns.Add(new DataColumn() { ColumnName = "FHA_CAMBIO", DataType = typeof(DateTime) });
                dt.Columns.Add(new DataColumn() { ColumnName = "USUARIO", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ULTIMOUSR", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ACTUALIZADO", DataType = typeof(bool) });
                dt.Columns.Add(new DataColumn() { ColumnName = "NUMDOCPADRE", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "BLQPADRE", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CONT_ENC", DataType = typeof(int) });
                // Both totals are strings like the other amounts, so an absent total can be stored
                // either as DBNull or as an empty string, and readers have to handle both.
                dt.Columns.Add(new DataColumn() { ColumnName = "TotalImpuestosRetenidos", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "TotalImpuestosTrasladados", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "OperacionId", DataType = typeof(double) });

                return dt;
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_SchemaTables.ComplementosPagosImpuestos: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns an 18-column table named "ComplementosPagosTraslado": the shared prefix plus
        /// seven columns of its own.
        /// </summary>
        public static DataTable ComplementosPagosTraslado()
        {
            try
            {
                DataTable dt = new DataTable("ComplementosPagosTraslado");
                dt.Columns.Add(new DataColumn() { ColumnName = "CVE_ENC", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CVE_BLOQ", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "NUM_DOC", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "FHA_ALTA", DataType = typeof(DateTime) });
                dt.Columns.Add(new DataColumn() { ColumnName = "FHA_CAMBIO", DataType = typeof(DateTime) });
                dt.Columns.Add(new DataColumn() { ColumnName = "USUARIO", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ULTIMOUSR", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ACTUALIZADO", DataType = typeof(bool) });
                dt.Columns.Add(new DataColumn() { ColumnName = "NUMDOCPADRE", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "BLQPADRE", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CONT_ENC", DataType = typeof(int) });
                dt.Columns.Add(new DataColumn() { ColumnName = "Impuesto", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "TipoFactor", DataType = typeof(string) });
                // TasaOCuota and Importe are stored as text here, but Base on the next lines is
                // decimal, so rows for this table mix textual and numeric amounts.
                dt.Columns.Add(new DataColumn() { ColumnName = "TasaOCuota", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "Importe", DataType = typeof(string) });
                // Base is decimal, so assigning text converts it when the field is set and text
                // that is not a number makes the assignment throw.
                dt.Columns.Add(new DataColumn() { ColumnName = "Base", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "Traslado", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "OperacionId", DataType = typeof(double) });

                return dt;
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_SchemaTables.ComplementosPagosTraslado: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns an 18-column table named "ComplementosPagosRetencion" with the same seven
        /// non-prefix column names as the Traslado table except Retencion in place of Traslado, but
        /// in a different order and with TasaOCuota typed differently.
        /// </summary>
        public static DataTable ComplementosPagosRetencion()
        {
            try
            {
                DataTable dt = new DataTable("ComplementosPagosRetencion");
                dt.Columns.Add(new DataColumn() { ColumnName = "CVE_ENC", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CVE_BLOQ", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "NUM_DOC", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "FHA_ALTA", DataType = typeof(DateTime) });
                dt.Columns.Add(new DataColumn() { ColumnName = "FHA_CAMBIO", DataType = typeof(DateTime) });
                dt.Columns.Add(new DataColumn() { ColumnName = "USUARIO", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ULTIMOUSR", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ACTUALIZADO", DataType = typeof(bool) });
                dt.Columns.Add(new DataColumn() { ColumnName = "NUMDOCPADRE", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "BLQPADRE", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CONT_ENC", DataType = typeof(int) });
                dt.Columns.Add(new DataColumn() { ColumnName = "Impuesto", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "Importe", DataType = typeof(string) });
                // OperacionId sits in the middle of the non-prefix columns here rather than at the
                // end, so code that reads columns by position cannot treat this table and the
                // Traslado table alike.
                dt.Columns.Add(new DataColumn() { ColumnName = "OperacionId", DataType = typeof(double) });
                dt.Columns.Add(new DataColumn() { ColumnName = "Base", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "TipoFactor", DataType = typeof(string) });
                // TasaOCuota is decimal here but string in the Traslado table, so copying a value
                // between the two tables needs a conversion; for example, the string "0.160000"
                // from Traslado must parse to a number before it can go here.
                dt.Columns.Add(new DataColumn() { ColumnName = "TasaOCuota", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "Retencion", DataType = typeof(string) });

                return dt;
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_SchemaTables.ComplementosPagosRetencion: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns a 22-column table named "gBitacora": the shared prefix plus eleven columns of
        /// its own, with no OperacionId.
        /// </summary>
        public static DataTable gBitacora()
        {
            try
            {
                DataTable dt = new DataTable("gBitacora");
                dt.Columns.Add(new DataColumn() { ColumnName = "CVE_ENC", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CVE_BLOQ", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "NUM_DOC", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "FHA_ALTA", DataType = typeof(DateTime) });
                dt.Columns.Add(new DataColumn() { ColumnName = "FHA_CAMBIO", DataType = typeof(DateTime) });
                dt.Columns.Add(new DataColumn() { ColumnName = "USUARIO", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ULTIMOUSR", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "ACTUALIZADO", DataType = typeof(bool) });
                dt.Columns.Add(new DataColumn() { ColumnName = "NUMDOCPADRE", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "BLQPADRE", DataType = typeof(decimal) });
                dt.Columns.Add(new DataColumn() { ColumnName = "CONT_ENC", DataType = typeof(int) });
                // gUsuario is a separate column from USUARIO in the shared prefix; both exist in
                // every row and nothing here links their values.
                dt.Columns.Add(new DataColumn() { ColumnName = "gUsuario", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "FileName", DataType = typeof(string) });
                // FileName and FullFileName are both plain strings, and nothing here derives one
                // from the other or enforces a relation between them.
                dt.Columns.Add(new DataColumn() { ColumnName = "FullFileName", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "Origen", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "Message", DataType = typeof(string) });
                // XML is an unbounded string column, since no MaxLength is set, so a whole
                // document text can be stored in one field.
                dt.Columns.Add(new DataColumn() { ColumnName = "XML", DataType = typeof(string) });
                dt.Columns.Add(new DataColumn() { ColumnName = "Evento", DataType = typeof(string) });
                // FechaImportacion and FechaDeEvento are separate DateTime columns and are set
                // independently; nothing here orders or compares them.
                dt.Columns.Add(new DataColumn() { ColumnName = "FechaImportacion", DataType = typeof(DateTime) });
                dt.Columns.Add(new DataColumn() { ColumnName = "FechaDeEvento", DataType = typeof(DateTime) });
                // IdgMaestra and SolicitudId are doubles like OperacionId in the other tables, so
                // identifiers copied in from decimal columns change numeric type.
                dt.Columns.Add(new DataColumn() { ColumnName = "IdgMaestra", DataType = typeof(double) });
                dt.Columns.Add(new DataColumn() { ColumnName = "SolicitudId", DataType = typeof(double) });

                return dt;
            }
            catch (Exception ex)
            {
                // As in the other methods, only the message text survives; the rethrown exception
                // has no inner exception.
                throw new Exception("CLS_SchemaTables.gBitacora: " + ex.Message);
            }
        }

    }
}
