/*
 * Reads and writes SAT invoice (comprobante) headers and their detail lines, which live in the
 * eBook books named by BookName and BookDetailName. The physical table names are looked up again
 * through CLS_MAESTRA with the inherited ConnectionString on every call. GetStoredProcedureScript
 * builds a SELECT that joins detail rows, their header and the SAT maestra book, filtered by a
 * comma-separated @gMaestraIds parameter. InsertMetadata and UpdateMetadata pass a fixed list of
 * typed field values to Functions, and GetIDByUUID finds a header NUM_DOC by UUID. When no table
 * is registered, the script is an empty string and the int methods return 0.
 */
using System.Collections.Generic;
using System.Data;
using System.Text;
using System;
using System.Xml.Serialization;

using LORVAVEX.MINETRA.Satelites.Facturak.Data;
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;

using LORVAVEX.MINETRA.Drivers.SQL;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.QueryBuilder;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Overrides the base DAL's book names and field-name sets, so inherited comprobante logic
    /// works against the SAT books and SAT column names.
    /// </summary>
    public class CLS_gComprobanteSAT_DAL : CLS_gComprobanteDAL
    {
        #region Properties
        /// <summary>
        /// One instance, created with the object and returned by FieldName on every call, so every
        /// header column name used below comes from it.
        /// </summary>
        private CLS_gComprobanteSATFieldNames _FieldNames = new CLS_gComprobanteSATFieldNames();
        /// <summary>
        /// Returned by DetalleFieldName; supplies the detail-line column names used in the SELECT
        /// script.
        /// </summary>
        private CLS_gComprobanteDetalleSATFieldNames _detalleFIeldNames = new CLS_gComprobanteDetalleSATFieldNames();

        public override object BookDetailName
        {
            get { return "gComprobanteSATDET"; }
        }

        public override object BookName
        {
            // This is the key given to CLS_MAESTRA in every method here, so changing it moves all
            // reads and writes to another book.
            get { return "gComprobanteSATENC"; }
        }

        /// <summary>
        /// Exposes the SAT field names under the base type, so base-class code and this class share
        /// the same column names.
        /// </summary>
        public override CLS_gComprobanteInfo.FieldNames FieldName
        {
            get { return _FieldNames; }
        }

        public override CLS_gComprobanteDetalleInfo.FieldNames DetalleFieldName
        {
            get { return _detalleFIeldNames; }
        }

        public override string GetStoredProcedureScript()
        {
            // Both the header and the detail table names are resolved from BookName;
            // BookDetailName is not consulted here.
            CLS_MAESTRA cls_MAESTRA = new CLS_MAESTRA { ConnectionString = ConnectionString };
            string receptorTable = cls_MAESTRA.GetHeaderTableName(BookName.ToString());
            string detailTableName = cls_MAESTRA.GetDetailTableName(BookName.ToString());

            // If either table is unregistered, no SQL is built and callers get "" from the final
            // return.
            if (!String.IsNullOrEmpty(detailTableName) && !String.IsNullOrEmpty(receptorTable))
            {
                CLS_gMaestraSAT_DAL cls_gMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();

                StringBuilder sqlBuilder = new StringBuilder();

                // Every column is qualified with the upper-cased table name and each fragment ends
                // in ", ", so the fragments join into one select list. Append versus AppendLine
                // only changes the line breaks.
                sqlBuilder.Append(String.Format("SELECT {0}.{1}, {0}.{2}, {0}.{3}, ", receptorTable.ToUpper(), FieldName.IdgMaestra.ToUpper(), FieldName.Total.ToUpper(), FieldName.Subtotal.ToUpper()));
                sqlBuilder.Append(String.Format("{0}.{1}, {0}.{2}, {0}.{3}, ", receptorTable.ToUpper(), FieldName.Iva.ToUpper(), FieldName.FechaTimbrado.ToUpper(), FieldName.UUID.ToUpper()));
                sqlBuilder.AppendLine(String.Format("{0}.{1}, {0}.{2}, {0}.{3}, ", receptorTable.ToUpper(), FieldName.Serie.ToUpper(), FieldName.SelloSAT.ToUpper(), FieldName.SelloCFD.ToUpper()));
                sqlBuilder.Append(String.Format("{0}.{1}, {0}.{2}, {0}.{3}, ", receptorTable.ToUpper(), FieldName.ReceptorRFC.ToUpper(), FieldName.ReceptorRazonSocial.ToUpper(), FieldName.ReceptorPais.ToUpper()));
                sqlBuilder.AppendLine(String.Format("{0}.{1}, {0}.{2}, {0}.{3}, ", receptorTable.ToUpper(), FieldName.ReceptorNoExterior.ToUpper(), FieldName.ReceptorMunicipio.ToUpper(), FieldName.ReceptorEstado.ToUpper()));
                sqlBuilder.AppendLine(String.Format("{0}.{1}, {0}.{2}, {0}.{3}, ", receptorTable.ToUpper(), FieldName.ReceptorColonia.ToUpper(), FieldName.ReceptorCodigoPostal.ToUpper(), FieldName.ReceptorCalle.ToUpper()));
                sqlBuilder.Append(String.Format("{0}.{1}, {0}.{2}, {0}.{3}, ", receptorTable.ToUpper(), FieldName.NoCertificadoSAT.ToUpper(), FieldName.FormaDePago.ToUpper(), FieldName.Folio.ToUpper()));
                sqlBuilder.AppendLine(String.Format("{0}.{1}, {0}.{2}, {0}.{3}, ", receptorTable.ToUpper(), FieldName.EmisorRFC.ToUpper(), FieldName.EmisorRazonSocial.ToUpper(), FieldName.EmisorPais.ToUpper()));
                sqlBuilder.Append(String.Format("{0}.{1}, {0}.{2}, {0}.{3}, ", receptorTable.ToUpper(), FieldName.EmisorNoExterior.ToUpper(), FieldName.EmisorMunicipio.ToUpper(), FieldName.EmisorEstado.ToUpper()));
                // The last three field names here are inserted without ToUpper, unlike the other
                // columns.
                sqlBuilder.AppendLine(String.Format("{0}.{1}, {0}.{2}, {0}.{3},{0}.{4}, {0}.{5}, {0}.{6}, ", receptorTable.ToUpper(), FieldName.EmisorColonia.ToUpper(), FieldName.EmisorCodigoPostal.ToUpper(), FieldName.EmisorCalle.ToUpper(),FieldName.ReceptorUsoCFDI,FieldName.CfdiRelacionadoTipoRelacion,FieldName.CfdiRelacionadoUUID));
                // These columns come from the maestra book. Its book name is used directly as the
                // table name, without the CLS_MAESTRA lookup, and only the first column name is
                // upper-cased.
                sqlBuilder.AppendLine(String.Format("{0}.{1}, {0}.{2}, {0}.{3}, {0}.{4},  ", cls_gMaestraSAT_DAL.BookName.ToUpper(), "FechaFacturacionSAT".ToUpper(), "VersionSAT", "MonedaSAT", "LugarExpedicionSAT"));
                sqlBuilder.AppendLine(String.Format("{0}.{1}, {0}.{2}, ", receptorTable.ToUpper(), FieldName.Descuento.ToUpper(), FieldName.CondicionesDePago.ToUpper()));
                sqlBuilder.Append(String.Format("{0}.{1}, {0}.{2}, {0}.{3}, ", detailTableName.ToUpper(), DetalleFieldName.ValorUnitario.ToUpper(), DetalleFieldName.Importe.ToUpper(), DetalleFieldName.Cantidad.ToUpper()));
                // The last column has no trailing comma, which closes the select list before FROM.
                sqlBuilder.AppendLine(String.Format("{0}.{1}, {0}.{2}, {0}.{3}, {0}.{4}, {0}.{5} ", detailTableName.ToUpper(), DetalleFieldName.Unidad.ToUpper(), DetalleFieldName.NoIdentificacion.ToUpper(), DetalleFieldName.Descripcion.ToUpper(),DetalleFieldName.ClaveProdServ,DetalleFieldName.ClaveUnidad));


                // Detail is the left side, so each detail line becomes one output row. The inner
                // join and WHERE that follow test header columns, so detail rows with no matching
                // header are dropped in the end.
                sqlBuilder.AppendLine(String.Format("FROM {0} LEFT OUTER JOIN {1} ON {0}.NUM_DOC = {1}.NUM_DOC", detailTableName.ToUpper(), receptorTable.ToUpper()));
                // Links each header to its maestra row through the header's IdgMaestra column,
                // which matches NUM_DOC in the maestra table.
                sqlBuilder.AppendLine(String.Format("JOIN {0} ON {0}.NUM_DOC = {1}.{2}", cls_gMaestraSAT_DAL.BookName.ToUpper(), receptorTable.ToUpper(), FieldName.IdgMaestra.ToUpper()));
                // Splits @gMaestraIds inside SQL Server. Commas become tag boundaries, the string
                // is cast to XML, the nodes are shredded, and blank entries are dropped. Example:
                // "12,,7" becomes <i>12</i><i></i><i>7</i>, then "12", "" and "7", and the filter
                // is IN ('12','7'). Entries must not contain XML markup characters, or the CAST
                // fails.
                sqlBuilder.AppendLine(String.Format(" WHERE  {0}.{1} IN (SELECT x.i.value('.', 'nvarchar(50)') FROM (SELECT CAST('<i>' + REPLACE(@gMaestraIds, ',', '</i><i>') + '</i>' AS XML) AS d) AS s CROSS APPLY s.d.nodes('/i') AS x(i) WHERE LTRIM(RTRIM(x.i.value('.', 'nvarchar(50)'))) <> '')", receptorTable.ToUpper(), FieldName.IdgMaestra.ToUpper()));
                
                return sqlBuilder.ToString();
            }
            return "";
        }

        /// <summary>
        /// Altera la estructura de la tabla gComprobanteSAT
        /// </summary>
        public void AltergComprobanteENC()
        {
            // Widens the header table's CfdiRelacionadoUUIDSAT column to a nullable
            // Nvarchar(4000).
            try
            {
                CLS_MAESTRA cls_MAESTRA = new CLS_MAESTRA { ConnectionString = ConnectionString };
                string receptorTable = cls_MAESTRA.GetHeaderTableName(BookName.ToString());
                // When the book has no header table, the method returns without doing anything.
                if (!String.IsNullOrEmpty(receptorTable))
                {
                    string sqlCmd = string.Format(
                           @"ALTER TABLE {0} ALTER COLUMN [{1}] Nvarchar(4000) null;",
                           receptorTable, "CfdiRelacionadoUUIDSAT");

                    SqlHelper.ExecuteNonQuery(sqlCmd, ConnectionString, 99);
                }
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as a new Exception whose message is the method name plus
                // the original message.
                throw new Exception(string.Format("AltergComprobanteENC: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Writes eight header fields to the existing record identified by gComprobanteSAT.Id and
        /// returns the result of Functions.UpdateinBook. It returns 0 for null input or when no
        /// header table is registered.
        /// </summary>
        public int UpdateMetadata(CLS_gComprobanteInfo gComprobanteSAT)
        {
            try
            {
                if (gComprobanteSAT != null)
                {
                    List<CLS_FieldValues> listFieldValues = new List<CLS_FieldValues>();

                    // Each entry pairs a column name with a string value and a type tag. Numbers
                    // and dates are turned into strings with ToString before they are stored.
                    listFieldValues.Add(new CLS_FieldValues(FieldName.UUID, gComprobanteSAT.UUID, ModEnums.FieldType.Text));
                    listFieldValues.Add(new CLS_FieldValues(FieldName.EmisorRFC, gComprobanteSAT.EmisorRFC, ModEnums.FieldType.Text));
                    listFieldValues.Add(new CLS_FieldValues(FieldName.EmisorRazonSocial, gComprobanteSAT.EmisorRazonSocial, ModEnums.FieldType.Text));
                    listFieldValues.Add(new CLS_FieldValues(FieldName.ReceptorRFC, gComprobanteSAT.ReceptorRFC, ModEnums.FieldType.Text));
                    listFieldValues.Add(new CLS_FieldValues(FieldName.ReceptorRazonSocial, gComprobanteSAT.ReceptorRazonSocial, ModEnums.FieldType.Text));
                    listFieldValues.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gComprobanteSAT.FechaTimbrado.ToString(), ModEnums.FieldType.Date));
                    listFieldValues.Add(new CLS_FieldValues(FieldName.Total, gComprobanteSAT.Total.ToString(), ModEnums.FieldType.Numeric));
                    // IdgMaestra is the column that GetStoredProcedureScript joins to the maestra
                    // book, so it must be kept correct for the script to find this record.
                    listFieldValues.Add(new CLS_FieldValues(FieldName.IdgMaestra, gComprobanteSAT.IdgMaestra.ToString(), ModEnums.FieldType.Numeric));

                    CLS_MAESTRA cls_MAESTRA = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    string receptorTable = cls_MAESTRA.GetHeaderTableName(BookName.ToString());
                    // The resolved table name only serves as an existence check; Functions
                    // receives the book name, not the table name.
                    if (!String.IsNullOrWhiteSpace(receptorTable))
                        return Functions.UpdateinBook( BookName.ToString(),  listFieldValues,  null, gComprobanteSAT.Id, ConnectionString);
                } 
                
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("UpdateMetadata: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds the same list as UpdateMetadata plus InvoiceDate, and creates a new record
        /// through Functions.InsertinBook. No Id is passed. It returns 0 for null input or a
        /// missing header table.
        /// </summary>
        public int InsertMetadata(CLS_gComprobanteInfo gComprobanteSAT)
        {
            try
            {
                if (gComprobanteSAT != null)
                {
                    List<CLS_FieldValues> listFieldValues = new List<CLS_FieldValues>();

                    listFieldValues.Add(new CLS_FieldValues(FieldName.UUID, gComprobanteSAT.UUID, ModEnums.FieldType.Text));
                    listFieldValues.Add(new CLS_FieldValues(FieldName.EmisorRFC, gComprobanteSAT.EmisorRFC, ModEnums.FieldType.Text));
                    listFieldValues.Add(new CLS_FieldValues(FieldName.EmisorRazonSocial, gComprobanteSAT.EmisorRazonSocial, ModEnums.FieldType.Text));
                    listFieldValues.Add(new CLS_FieldValues(FieldName.ReceptorRFC, gComprobanteSAT.ReceptorRFC, ModEnums.FieldType.Text));
                    listFieldValues.Add(new CLS_FieldValues(FieldName.ReceptorRazonSocial, gComprobanteSAT.ReceptorRazonSocial, ModEnums.FieldType.Text));
                    listFieldValues.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gComprobanteSAT.FechaTimbrado.ToString(), ModEnums.FieldType.Date));
                    listFieldValues.Add(new CLS_FieldValues(FieldName.Total, gComprobanteSAT.Total.ToString(), ModEnums.FieldType.Numeric));
                    // InvoiceDate is set only here; the UpdateMetadata list has no entry for it.
                    listFieldValues.Add(new CLS_FieldValues(FieldName.InvoiceDate, gComprobanteSAT.InvoiceDate.ToString(), ModEnums.FieldType.Date));
                    listFieldValues.Add(new CLS_FieldValues(FieldName.IdgMaestra, gComprobanteSAT.IdgMaestra.ToString(), ModEnums.FieldType.Numeric));

                    CLS_MAESTRA cls_MAESTRA = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    string receptorTable = cls_MAESTRA.GetHeaderTableName(BookName.ToString());
                    if (!String.IsNullOrWhiteSpace(receptorTable))
                        return Functions.InsertinBook(BookName.ToString(), listFieldValues, null, ConnectionString);
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InsertMetadata: {0}", ex.Message));
            }

        }

        /// <summary>
        /// Obtiene el NUM_DOC de la entidad consultando el UUID.
        /// </summary>
        public int GetIDByUUID(string UUID)
        {
            // Returns the NUM_DOC of the header whose UUIDSAT equals the argument, or 0 when
            // nothing matches or no header table is registered.
            try
            {
                CLS_MAESTRA cls_MAESTRA = new CLS_MAESTRA { ConnectionString = ConnectionString };
                string receptorTable = cls_MAESTRA.GetHeaderTableName(BookName.ToString());
                if (!String.IsNullOrEmpty(receptorTable))
                {
                    // The UUID travels as a parameter; only the table name is formatted into the
                    // text. Rows with NUM_DOC of zero or less are excluded, so any real match is
                    // above 0 and 0 can mean "not found".
                    string sqlCommand = String.Format(@"SELECT {0} FROM {1} WHERE ({2} = @UUID) AND (NUM_DOC > 0)",
                                       "Num_Doc", receptorTable, "UUIDSAT");

                    DataTable dataTable = new DataTable();
                    using (SqlConnection connection = new SqlConnection(ConnectionString))
                    using (SqlCommand command = new SqlCommand(sqlCommand, connection))
                    using (SqlDataAdapter adapter = new SqlDataAdapter(command))
                    {
                        // A null UUID is sent as an empty string, because a parameter added with a
                        // null value would be reported as not supplied.
                        command.Parameters.AddWithValue("@UUID", UUID ?? String.Empty);
                        adapter.Fill(dataTable);
                    }
                    if (dataTable != null && dataTable.Rows.Count > 0)
                    {
                        // When several rows match, the first row returned is used; with no ORDER
                        // BY, which row that is depends on the server.
                        return Int32.Parse(dataTable.Rows[0]["Num_Doc"].ToString());
                    }
                }

                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObjectsByUUID: {0}", ex.Message));
            }
        }
        #endregion

    }
}
