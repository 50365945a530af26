/*
 * Provides generic data access over one book. The constructor resolves the book's header table
 * through ConectorConsoft. Reads run hand-built SQL against that table through SqlHelper, and
 * writes go through Functions.InsertinBook and UpdateinBook. The built-in finders and count filter
 * on NUM_DOC, and delete makes a row's NUM_DOC negative, so a deleted row drops out of them. Empty
 * results come back as null rather than as empty collections. Finders log and rethrow errors;
 * execute, query, create, update and delete wrap them in ConnectionError or ValidationError with
 * code 100.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.Exceptions.Errors;
using SATProcessCore.Infraestructure.Database.ConsoftDB.Helpers;
using SATProcessCore.Infraestructure.Database.ConsoftDB.Interfaces;
using SATProcessCore.Infraestructure.Database.ConsoftDB.ValueObjects;
using SATProcessCore.Shared.Errors;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;

namespace SATProcessCore.Infraestructure.Database.ConsoftDB
{
    public class DefaultCrudConsoft : IDefaultCrud
    {
        /// <summary>
        /// Created in the constructor and shared by every call. It supplies the book name, the
        /// table name used by the built-in finders, and the default connection string.
        /// </summary>
        private IConectorConsoft conectorDB;
        public string TableName { get; set; }
        /// <summary>
        /// Construction already queries the database to resolve the table name, and it throws if
        /// the book or table is empty. TableName is a copy taken now: reassigning it later changes
        /// what subclasses query, but not the base finders, which read conectorDB.TableName.
        /// </summary>
        public DefaultCrudConsoft(string bookName, string connectionString)
        {
            conectorDB = new ConectorConsoft(bookName, connectionString);
            TableName = conectorDB.TableName;
        }

        /// <summary>
        /// An empty theConnectionString means the connector's string is used. Every exception,
        /// whatever its type, is replaced by a ConnectionError that carries the original message,
        /// so callers can't catch the underlying database exception type.
        /// </summary>
        private DataTable execute(string sql, string theConnectionString = "")
        {
            try
            {
                string cc = conectorDB.ConnectionString;
                if (theConnectionString != "")
                {
                    cc = theConnectionString;
                }
                return SqlHelper.ExecuteDatatable(sql, cc);
            }
            catch (Exception e)
            {
                throw new ConnectionError("Imposible ejecutar su consulta, por favor intente más tarde: " + e.Message, 100);
            }
        }

        /// <summary>
        /// Runs caller-built SQL against this book's database, or against another connection if one
        /// is given. It returns null instead of an empty collection when no rows come back, so
        /// callers must check for null before indexing. Because execute already wraps errors, a
        /// failure here is wrapped a second time and its message carries the prefix twice.
        /// </summary>
        public DataRowCollection query(StringBuilder sqlBuilder, string theConnectionString = "")
        {
            try
            {
                string cc = conectorDB.ConnectionString;
                if (theConnectionString != "")
                {
                    cc = theConnectionString;
                }
                string sql = sqlBuilder.ToString();
                DataTable model = execute(sql, cc);
                return model != null && model.Rows.Count > 0 ? model.Rows : null;
            }
            catch (Exception e)
            {
                throw new ConnectionError("Imposible ejecutar su consulta, por favor intente más tarde: " + e.Message, 100);
            }
        }

        /// <summary>
        /// Returns every row with NUM_DOC above zero, or null when there are none.
        /// </summary>
        public DataRowCollection findAll()
        {
            try
            {
                conectorDB.ensureInitParamsIsValid();
                StringBuilder sqlBuilder = new StringBuilder();
                sqlBuilder.Append("SELECT * FROM " + conectorDB.TableName);
                sqlBuilder.Append(" WHERE NUM_DOC > 0;");
                string sql = sqlBuilder.ToString();
                DataTable model = execute(sql);
                return model != null && model.Rows.Count > 0 ? model.Rows : null;
            }
            catch (Exception e)
            {
                HandlerError.Message(e, "Ocurrió un error durante la operación " + nameof(findAll));
                throw;
            }
        }
        /// <summary>
        /// Builds exactly the same query as findAll.
        /// </summary>
        public DataRowCollection find()
        {
            try
            {
                conectorDB.ensureInitParamsIsValid();
                StringBuilder sqlBuilder = new StringBuilder();
                sqlBuilder.Append("SELECT * FROM " + conectorDB.TableName);
                sqlBuilder.Append(" WHERE NUM_DOC > 0;");
                string sql = sqlBuilder.ToString();
                DataTable model = execute(sql);
                return model != null && model.Rows.Count > 0 ? model.Rows : null;
            }
            catch (Exception e)
            {
                HandlerError.Message(e, "Ocurrió un error durante la operación " + nameof(find));
                throw;
            }
        }
        /// <summary>
        /// COUNT(*) always yields one row when it succeeds, so the fallback to 0 applies only when
        /// no table comes back.
        /// </summary>
        public int count()
        {
            try
            {
                conectorDB.ensureInitParamsIsValid();
                StringBuilder sqlBuilder = new StringBuilder();
                sqlBuilder.Append("SELECT COUNT(*) FROM " + conectorDB.TableName);
                sqlBuilder.Append(" WHERE NUM_DOC > 0;");
                string sql = sqlBuilder.ToString();
                DataTable model = execute(sql);
                return model != null && model.Rows.Count > 0 ? Convert.ToInt32(model.Rows[0][0]) : 0;
            }
            catch (Exception e)
            {
                HandlerError.Message(e, "Ocurrió un error durante la operación " + nameof(count));
                throw;
            }
        }
        /// <summary>
        /// The id is matched exactly against NUM_DOC. After delete(7) the row holds -7, so
        /// findById(7) returns null. If NUM_DOC repeats, TOP 1 returns only the first match.
        /// </summary>
        public DataRow findById(int id)
        {
            try
            {
                conectorDB.ensureInitParamsIsValid();
                StringBuilder sqlBuilder = new StringBuilder();
                sqlBuilder.Append("SELECT TOP 1");
                sqlBuilder.Append(" * FROM " + conectorDB.TableName);
                sqlBuilder.Append(" WHERE NUM_DOC = " + id);
                sqlBuilder.Append(" ;");
                string sql = sqlBuilder.ToString();
                DataTable model = execute(sql);
                return model != null && model.Rows.Count > 0 ? model.Rows[0] : null;
            }
            catch (Exception e)
            {
                HandlerError.Message(e, "Ocurrió un error durante la operación " + nameof(findById));
                throw;
            }
        }
        /// <summary>
        /// TOP 1 is used without ORDER BY, so the query leaves it to the database which live row
        /// comes back.
        /// </summary>
        public DataRow findOne()
        {
            try
            {
                conectorDB.ensureInitParamsIsValid();
                StringBuilder sqlBuilder = new StringBuilder();
                sqlBuilder.Append("SELECT TOP 1");
                sqlBuilder.Append(" * FROM " + conectorDB.TableName);
                sqlBuilder.Append(" WHERE NUM_DOC > 0;");
                string sql = sqlBuilder.ToString();
                DataTable model = execute(sql);
                return model != null && model.Rows.Count > 0 ? model.Rows[0] : null;
            }
            catch (Exception e)
            {
                HandlerError.Message(e, "Ocurrió un error durante la operación " + nameof(findOne));
                throw;
            }
        }

        /// <summary>
        /// Properties are read by reflection from data's runtime type. Those whose value is null
        /// are left out of the insert. The rest are sent as ToString text, so numbers and dates
        /// follow the current culture's formatting.
        /// </summary>
        public void create<T>(T data)
        {
            try
            {
                //Create properties
                List<IPropertiesKeyValue> props = Helpers.Helpers.GetProperties(data);
                List<CLS_FieldValues> headerValues = new List<CLS_FieldValues>();
                foreach (IPropertiesKeyValue field in props)
                {
                    if (field.Valor != null)
                    {
                        CLS_FieldValues theProp = new CLS_FieldValues(field.Nombre, field.Valor.ToString(), field.Tipo);
                        headerValues.Add(theProp);
                    }
                }
                //Insert to consoft
                conectorDB.ensureInitParamsIsValid();
                // Validation runs only after the field list is built, so a reflection failure
                // surfaces first, as a ConnectionError.
                Functions.InsertinBook(conectorDB.BookName, headerValues, null, conectorDB.ConnectionString);
            }
            catch (ValidationError e)
            {
                // A ValidationError is replaced by a new ValidationError with the same message and
                // code 100, which starts a new stack trace. Any other failure becomes a
                // ConnectionError.
                throw new ValidationError(e.Message, 100);
            }
            catch (Exception e)
            {
                throw new ConnectionError("Imposible ejecutar su consulta, por favor intente más tarde: " + e.Message, 100);
            }
        }

        /// <summary>
        /// Uses the same reflection mapping as create and sends only the non-null properties,
        /// together with the row id, to UpdateinBook.
        /// </summary>
        public void update<T>(int id, T data)
        {
            try
            {
                //Create properties
                List<IPropertiesKeyValue> props = Helpers.Helpers.GetProperties(data);
                List<CLS_FieldValues> headerValues = new List<CLS_FieldValues>();
                foreach (IPropertiesKeyValue field in props)
                {
                    if (field.Valor != null)
                    {
                        CLS_FieldValues theProp = new CLS_FieldValues(field.Nombre, field.Valor.ToString(), field.Tipo);
                        headerValues.Add(theProp);
                    }
                }
                //Update in consoft
                conectorDB.ensureInitParamsIsValid();
                Functions.UpdateinBook(conectorDB.BookName, headerValues, null, id, conectorDB.ConnectionString);
            }
            catch (ValidationError e)
            {
                throw new ValidationError(e.Message, 100);
            }
            catch (Exception e)
            {
                throw new ConnectionError("Imposible ejecutar su consulta, por favor intente más tarde: " + e.Message, 100);
            }
        }

        /// <summary>
        /// Soft delete: NUM_DOC is multiplied by -1, so row 7 becomes -7 and drops out of every
        /// NUM_DOC &gt; 0 query. A second call with 7 matches nothing, and an id that doesn't exist
        /// changes no row and raises no error.
        /// </summary>
        public void delete(int id)
        {
            try
            {
                conectorDB.ensureInitParamsIsValid();
                StringBuilder sqlBuilder = new StringBuilder();
                sqlBuilder.AppendLine($@"UPDATE {conectorDB.TableName} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {id}");
                // @@RowCount returns the number of rows the UPDATE changed, so the batch ends with
                // a one-row result set.
                sqlBuilder.AppendLine("SELECT @@RowCount");

                string sql = sqlBuilder.ToString();
                DataTable model = execute(sql);

                if (model != null && model.Rows.Count > 0)
                {
                    var affectedRows = model.Rows[0];
                }
            }
            catch (ValidationError e)
            {
                throw new ValidationError(e.Message, 100);
            }
            catch (Exception e)
            {
                throw new ConnectionError("Imposible ejecutar su consulta, por favor intente más tarde: " + e.Message, 100);
            }
        }
    }
}
