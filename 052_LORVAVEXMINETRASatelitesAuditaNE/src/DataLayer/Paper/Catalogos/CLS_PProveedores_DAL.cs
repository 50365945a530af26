/*
 * Reads and writes supplier records in a book table whose physical name is looked up on each call
 * by passing BookName to CLS_MAESTRA.GetHeaderTableName. Records travel both ways through
 * CLS_PProveedores_Info: GetEntityObject maps a DataRow into it, while Insert and Update turn it,
 * or a DataRow, into a CLS_FieldValues list for InsertinBook or UpdateinBook. Delete is soft and
 * negates NUM_DOC, and every read query filters on num_doc > 0 so negated rows stay out.
 * ConnectionString comes from CONFIG at construction, and most methods overwrite the
 * HeaderTableName field before using it.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper.Catalogos
{
    internal class CLS_PProveedores_DAL
    {
        #region Variable
        /// <summary>
        /// Book key used for the table-name lookup and passed as the book argument to InsertinBook
        /// and UpdateinBook.
        /// </summary>
        public const string BookName = "PProveedor";
        /// <summary>
        /// Holds the table name resolved by the most recent call. Each method that reads it assigns
        /// it first, so nothing depends on its value between calls, but concurrent calls on one
        /// instance all write this same field.
        /// </summary>
        private string HeaderTableName = string.Empty;
        #endregion Variable

        /// <summary>
        /// Connection
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// Constructor
        /// </summary>
        public CLS_PProveedores_DAL()
        {
            // When the configured string is null or empty the property stays null until the caller
            // assigns it, and every method below passes this property on to CLS_MAESTRA and
            // SqlHelper.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
            }
        }

        /// <summary>
        /// Doubles each single quote so a value can sit inside a quoted SQL literal, for example
        /// O'Neil becomes O''Neil. Null stays null, and string.Format then writes it as an empty
        /// string, so the literal becomes ''.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Get from datarow
        /// </summary>
        /// <param name="row"></param>
        /// <returns></returns>
        public CLS_PProveedores_Info GetEntityObject(DataRow row)
        {
            // Each column is copied only when it is not DBNull, so null columns leave the property
            // at its default. The row must contain every column named here, because the DataRow
            // indexer throws for an unknown column name.
            var pentityOBJ = new CLS_PProveedores_Info();
            try
            {
                // NUM_DOC is read as is, so a soft-deleted row passed in directly yields a
                // negative Id.
                if (row["NUM_DOC"] != DBNull.Value)
                    pentityOBJ.Id = Convert.ToInt32(row["NUM_DOC"]);

                if (row["Vendor"] != DBNull.Value)
                    pentityOBJ.Vendor = row["Vendor"].ToString();

                if (row["Country"] != DBNull.Value)
                    pentityOBJ.Country = row["Country"].ToString();

                if (row["Name"] != DBNull.Value)
                    pentityOBJ.Name = row["Name"].ToString();

                if (row["Name2"] != DBNull.Value)
                    pentityOBJ.Name2 = row["Name2"].ToString();

                if (row["City"] != DBNull.Value)
                    pentityOBJ.City = row["City"].ToString();

                if (row["PostalCode"] != DBNull.Value)
                    pentityOBJ.PostalCode = row["PostalCode"].ToString();

                if (row["Street"] != DBNull.Value)
                    pentityOBJ.Street = row["Street"].ToString();

                if (row["TaxNumber1"] != DBNull.Value)
                    pentityOBJ.TaxNumber1 = row["TaxNumber1"].ToString();

                if (row["TaxNumber2"] != DBNull.Value)
                    pentityOBJ.TaxNumber2 = row["TaxNumber2"].ToString();

                if (row["Telephone1"] != DBNull.Value)
                    pentityOBJ.Telephone1 = row["Telephone1"].ToString();

                if (row["VATRegNo"] != DBNull.Value)
                    pentityOBJ.VATRegNo = row["VATRegNo"].ToString();

                if (row["Email"] != DBNull.Value)
                    pentityOBJ.Email = row["Email"].ToString();

                if (row["TipoRFC"] != DBNull.Value)
                    pentityOBJ.TipoRFC = row["TipoRFC"].ToString();

                return pentityOBJ;
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as a base Exception that carries only the original
                // message, as in every method of this class.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Get By ID
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        public CLS_PProveedores_Info GetEntityObject(int id)
        {
            try
            {
                CLS_PProveedores_Info pentityOBJ = new CLS_PProveedores_Info();
                CLS_MAESTRA book = new CLS_MAESTRA { ConnectionString = ConnectionString };
                // Uses a local variable rather than the HeaderTableName field, so this lookup
                // leaves the field unchanged.
                var headerTableName = book.GetHeaderTableName(BookName);
                // Both fallback paths return null: one when no table name is found for the book,
                // the other when no row matches.
                if (!string.IsNullOrEmpty(headerTableName))
                {
                    // id is an int, so it is formatted as a plain number. The num_doc > 0 test
                    // means a zero or negative id never matches. For example, id -5 finds nothing
                    // and the method returns null even if a row holds -5.
                    DataTable dataTable = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where (num_doc >0) and (num_doc ={1})", headerTableName, id), ConnectionString);
                    if (dataTable != null && dataTable.Rows.Count > 0)
                    {
                        // Only the first row is mapped, even if more than one row shares the
                        // number.
                        return GetEntityObject(dataTable.Rows[0]);
                    }
                    else
                    {
                        return null;
                    }
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Insertar
        /// </summary>
        /// <param name="PProveedoresInfo"></param>
        /// <returns></returns>
        public int Insert(CLS_PProveedores_Info PProveedoresInfo)
        {
            try
            {
                if (PProveedoresInfo != null)
                {
                    // Id is not among the fields passed, and property values go through unchanged,
                    // including nulls.
                    List<CLS_FieldValues> FieldValues = new List<CLS_FieldValues>();

                    //Vendor
                    FieldValues.Add(new CLS_FieldValues("Vendor", PProveedoresInfo.Vendor, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Country", PProveedoresInfo.Country, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Name", PProveedoresInfo.Name, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Name2", PProveedoresInfo.Name2, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("City", PProveedoresInfo.City, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("PostalCode", PProveedoresInfo.PostalCode, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Street", PProveedoresInfo.Street, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("TaxNumber1", PProveedoresInfo.TaxNumber1, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("TaxNumber2", PProveedoresInfo.TaxNumber2, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Telephone1", PProveedoresInfo.Telephone1, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("VATRegNo", PProveedoresInfo.VATRegNo, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Email", PProveedoresInfo.Email, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("TipoRFC", PProveedoresInfo.TipoRFC, ModEnums.FieldType.NotSpeflied));

                    CLS_MAESTRA book = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    // The field list is built before the table is resolved. If no table name comes
                    // back, the list is discarded and the method falls through to return 0.
                    HeaderTableName = book.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // The book key, not the resolved table name, is handed to InsertinBook,
                        // and its result is returned to the caller unchanged.
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(
                        BookName, FieldValues, null, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // Reached when the argument is null or no table name was found, so 0 is this method's
            // value for "nothing inserted".
            return 0;
        }

        /// <summary>
        /// Insert
        /// </summary>
        /// <param name="nRow"></param>
        /// <returns></returns>
        public int Insert(DataRow nRow)
        {
            try
            {
                if (nRow != null)
                {
                    // Every column is read with ToString, and DBNull.ToString gives an empty
                    // string. A null column therefore reaches the book as "", whereas the Info
                    // overload passes null. A missing column makes the indexer throw.
                    List<CLS_FieldValues> FieldValues = new List<CLS_FieldValues>();

                    //Vendor
                    FieldValues.Add(new CLS_FieldValues("Vendor", nRow["Vendor"].ToString(), ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Country", nRow["Country"].ToString(), ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Name", nRow["Name"].ToString(), ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Name2", nRow["Name2"].ToString(), ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("City", nRow["City"].ToString(), ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("PostalCode", nRow["PostalCode"].ToString(), ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Street", nRow["Street"].ToString(), ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("TaxNumber1", nRow["TaxNumber1"].ToString(), ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("TaxNumber2", nRow["TaxNumber2"].ToString(), ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Telephone1", nRow["Telephone1"].ToString(), ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("VATRegNo", nRow["VATRegNo"].ToString(), ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Email", nRow["Email"].ToString(), ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("TipoRFC", nRow["TipoRFC"].ToString(), ModEnums.FieldType.NotSpeflied));

                    CLS_MAESTRA book = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    HeaderTableName = book.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // Same insert call as the Info overload, and its return value is passed
                        // through unchanged.
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(
                        BookName, FieldValues, null, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // Returns 0 for a null row or a missing table name, the same as the other Insert.
            return 0;
        }

        /// <summary>
        /// Actualizar
        /// </summary>
        /// <param name="PProveedoresInfo"></param>
        /// <returns></returns>
        public int Update(CLS_PProveedores_Info PProveedoresInfo)
        {
            try
            {
                if (PProveedoresInfo != null)
                {
                    List<CLS_FieldValues> FieldValues = new List<CLS_FieldValues>();

                    //Vendor
                    FieldValues.Add(new CLS_FieldValues("Vendor", PProveedoresInfo.Vendor, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Country", PProveedoresInfo.Country, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Name", PProveedoresInfo.Name, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Name2", PProveedoresInfo.Name2, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("City", PProveedoresInfo.City, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("PostalCode", PProveedoresInfo.PostalCode, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Street", PProveedoresInfo.Street, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("TaxNumber1", PProveedoresInfo.TaxNumber1, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("TaxNumber2", PProveedoresInfo.TaxNumber2, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Telephone1", PProveedoresInfo.Telephone1, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("VATRegNo", PProveedoresInfo.VATRegNo, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("Email", PProveedoresInfo.Email, ModEnums.FieldType.NotSpeflied));
                    FieldValues.Add(new CLS_FieldValues("TipoRFC", PProveedoresInfo.TipoRFC, ModEnums.FieldType.NotSpeflied));

                    CLS_MAESTRA book = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    HeaderTableName = book.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // The record is identified by Id, widened to long, and all thirteen fields
                        // are sent, so a null property is passed as null rather than skipped.
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(
                        BookName, FieldValues, null, Convert.ToInt64(PProveedoresInfo.Id), ConnectionString);
                    }
                }
                // Int32.MinValue signals a null argument or a missing table name, which differs
                // from the 0 that Insert returns in the same cases.
                return Int32.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Eliminar
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        public int Delete(int id)
        {
            try
            {
                CLS_MAESTRA book = new CLS_MAESTRA { ConnectionString = ConnectionString };
                // A negative id matches an already negated row and multiplies it back, for example
                // Delete(-5) turns -5 into 5 and makes the row visible again.
                HeaderTableName = book.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Soft delete: negating NUM_DOC hides the row from every reader that filters
                    // on num_doc > 0, so a second Delete with the same id matches nothing. The
                    // returned value is the number of rows updated, read through SELECT @@ROWCOUNT.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@ROWCOUNT;",
                        HeaderTableName, id), ConnectionString));
                }
                // Int32.MinValue is returned when no table name is found. A result of 0 from the
                // branch above means no row had that number.
                return Int32.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);

            }
        }

        /// <summary>
        /// Validar
        /// </summary>
        /// <param name="RFC"></param>
        /// <param name="NombreProveedor"></param>
        /// <returns></returns>
        public int ValidarProveedor(string RFC, string NombreProveedor, string NumeroProveedor)
        {
            try
            {
                // All three values must match exactly, so a caller treats a result above 0 as
                // "this supplier already exists". A null argument compares against an empty
                // string.
                CLS_MAESTRA book = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = book.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Each quoted value has its single quotes doubled by EscapeSql before it is
                    // embedded in the literal. The table name is not escaped. ExecuteScalar
                    // returns the number of matching rows that are not soft-deleted, and that
                    // value is passed to Convert.ToInt32.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("SELECT COUNT(*) FROM {0} WHERE num_doc>0 AND TaxNumber1='{1}' AND Name='{2}' and Vendor='{3}';",
                        HeaderTableName, EscapeSql(RFC), EscapeSql(NombreProveedor), EscapeSql(NumeroProveedor)), ConnectionString));
                }
                // Int32.MinValue marks a missing table name, distinct from a real count of 0.
                return Int32.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);

            }
        }

        /// <summary>
        /// Physically removes every row of the book table, including soft-deleted ones with
        /// negative NUM_DOC, unlike Delete, which only negates the number.
        /// </summary>
        public void TruncateBook()
        {
            try
            {
                CLS_MAESTRA book = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = book.GetHeaderTableName(BookName);
                // The table name goes into the statement without the emptiness check that the
                // other methods make.
                SqlHelper.ExecuteNonQuery(string.Format("DELETE FROM {0}", HeaderTableName), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns only the NUM_DOC column of live suppliers whose Vendor equals the argument
        /// exactly and whose TaxNumber1 passes the length rule.
        /// </summary>
        public DataTable ListaProveedores(string NumeroProveedor)
        {
            // The table starts empty with no columns, and that empty table is what the caller gets
            // back when no table name is found.
            DataTable dataTable = new DataTable();
            try
            {
                CLS_MAESTRA book = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = book.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Keeps only suppliers whose trimmed TaxNumber1 is 12 or 13 characters long,
                    // for example 12 characters passes and 11 or 14 does not. num_doc > 0 keeps
                    // soft-deleted rows from matching.
                    dataTable = SqlHelper.ExecuteDatatable(string.Format("select NUM_DOC from {0} where num_doc>0 and (Len(rtrim(Ltrim(TaxNumber1)))>=12 and Len(rtrim(Ltrim(TaxNumber1)))<=13) and Vendor='{1}';", HeaderTableName, EscapeSql(NumeroProveedor)), ConnectionString);
                }
                return dataTable;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Builds a lookup list over every live supplier, with no Vendor filter, and returns an
        /// empty column-less table when the book has no table.
        /// </summary>
        public DataTable AyudaProveedores()
        {
            DataTable dataTable = new DataTable();
            try
            {
                CLS_MAESTRA book = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = book.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // The lookup list uses the same 12 to 13 character rule on TaxNumber1 and
                    // excludes soft-deleted rows. The column aliases RFC, NumeroProveedor and
                    // Proveedor are the names callers see.
                    dataTable = SqlHelper.ExecuteDatatable(string.Format("select TaxNumber1 as [RFC], Vendor as [NumeroProveedor],Name as [Proveedor] from {0} where num_doc>0 and (Len(rtrim(Ltrim(TaxNumber1)))>=12 and Len(rtrim(Ltrim(TaxNumber1)))<=13);", HeaderTableName), ConnectionString);
                }
                return dataTable;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns all live suppliers with display aliases such as ID, Name 2 and VAT Reg. No.
        /// Because of those aliases, its rows do not fit GetEntityObject(DataRow) or
        /// Insert(DataRow), which expect NUM_DOC, Name2 and the other raw names.
        /// </summary>
        public DataTable GetProveedores()
        {
            DataTable dataTable = new DataTable();
            try
            {
                CLS_MAESTRA book = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = book.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // NUM_DOC is renamed to ID and TipoRFC to Tipo, so code reading this table
                    // must use the alias names.
                    dataTable = SqlHelper.ExecuteDatatable(string.Format("select NUM_DOC as [ID],Vendor,Country, Name, Name2 as [Name 2], City, PostalCode as [Postal Code], Street,TaxNumber1 as [Tax Number 1],TaxNumber2 as [Tax Number 2],Telephone1 as [Telephone 1],VATRegNo as [VAT Reg. No.], Email,TipoRFC as Tipo from {0}  where num_doc>0;", HeaderTableName), ConnectionString);
                }
                return dataTable;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns the raw column names that GetEntityObject(DataRow) and Insert(DataRow) read,
        /// limited to live suppliers whose Vendor code begins with E.
        /// </summary>
        public DataTable GetProveedoresE()
        {
            DataTable dataTable = new DataTable();
            try
            {
                CLS_MAESTRA book = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = book.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // SUBSTRING(Vendor,1,1) takes the first character, so "E1001" is kept while
                    // "1001" or an empty Vendor is not.
                    dataTable = SqlHelper.ExecuteDatatable(string.Format("select NUM_DOC,Vendor,Country, Name, Name2, City, PostalCode, Street,TaxNumber1,TaxNumber2 ,Telephone1 ,VATRegNo, Email,TipoRFC from {0}  where num_doc>0 and SUBSTRING (Vendor ,1,1)='E';", HeaderTableName), ConnectionString);
                }
                return dataTable;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
    }
}
