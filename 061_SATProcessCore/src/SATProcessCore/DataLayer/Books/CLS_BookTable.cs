using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Reflection;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.EVRERA.GLOBAL;
using CLS_Template = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template;
using Functions = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions;

namespace SATProcessCore.DataLayer.Books
{
    /// <summary>
    /// Access to the header table of one book (the table the CHK installers create from its
    /// structure): rows with NUM_DOC above zero are live, a negated NUM_DOC is a logical delete.
    /// Filters take their values as parameters.
    /// </summary>
    internal class CLS_BookTable
    {
        public string BookName { get; private set; }
        public string ConnectionString { get; set; }
        private string headerTableName;

        public CLS_BookTable(string bookName, string connectionString = "")
        {
            BookName = bookName;
            ConnectionString = string.IsNullOrEmpty(connectionString) ? CONFIG?.SystemConnectionString : connectionString;
        }

        /// <summary>
        /// Name of the book's header table, looked up once; throws when the book is not installed.
        /// </summary>
        public string HeaderTableName
        {
            get
            {
                if (string.IsNullOrWhiteSpace(headerTableName))
                    headerTableName = new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
                if (string.IsNullOrWhiteSpace(headerTableName))
                    throw new Exception(string.Format("No se encontro el book de encabezado {0}", BookName));
                return headerTableName;
            }
        }

        /// <summary>
        /// Live rows matching the filter (SQL with @parameters), in the given order.
        /// </summary>
        public DataTable Select(string filter = null, Hashtable parameters = null, string orderBy = null)
        {
            string sql = string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0{1}{2}", HeaderTableName,
                string.IsNullOrWhiteSpace(filter) ? string.Empty : " AND (" + filter + ")",
                string.IsNullOrWhiteSpace(orderBy) ? string.Empty : " ORDER BY " + orderBy);
            return SqlHelper.ExecuteDatatable(sql, parameters ?? new Hashtable(), ConnectionString, 0) ?? new DataTable();
        }

        public DataRow SelectFirst(string filter = null, Hashtable parameters = null, string orderBy = null)
        {
            DataTable table = Select(filter, parameters, orderBy);
            return table.Rows.Count > 0 ? table.Rows[0] : null;
        }

        public DataRow SelectById(int id)
        {
            return SelectFirst("NUM_DOC = @Id", new Hashtable { { "@Id", id } });
        }

        /// <summary>
        /// Inserts a row and returns its NUM_DOC.
        /// </summary>
        public int Insert(List<CLS_FieldValues> fields)
        {
            return Functions.InsertinBook(BookName, fields, null, ConnectionString);
        }

        public int Update(int id, List<CLS_FieldValues> fields)
        {
            return Functions.UpdateinBook(BookName, fields, null, id, ConnectionString);
        }

        /// <summary>
        /// Inserts when Id is 0, otherwise updates; returns the row's NUM_DOC.
        /// </summary>
        public int Save(int id, List<CLS_FieldValues> fields)
        {
            if (id == 0)
                return Insert(fields);
            Update(id, fields);
            return id;
        }

        public int Delete(int id)
        {
            return Execute(string.Format("DELETE FROM {0} WHERE NUM_DOC = @Id", HeaderTableName), new Hashtable { { "@Id", id } });
        }

        public int LogicallyDelete(int id)
        {
            return Execute(string.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = @Id", HeaderTableName), new Hashtable { { "@Id", id } });
        }

        /// <summary>
        /// Runs a statement on the header table with @parameters and returns the rows affected.
        /// </summary>
        public int Execute(string sql, Hashtable parameters)
        {
            using (SqlCommand command = new SqlCommand(sql))
            {
                foreach (DictionaryEntry parameter in parameters)
                    command.Parameters.AddWithValue((string)parameter.Key, parameter.Value ?? DBNull.Value);
                return SqlHelper.ExecuteNonQuery(command, ConnectionString);
            }
        }

        /// <summary>
        /// Book structure for the installers: a module book with one header field per definition
        /// "Name,Type,Length" (Type TEXTO, NUMERO, FECHA or SINO).
        /// </summary>
        public static CLS_BookStructure GetBookStructure(string assemblyName, string bookName, string version, params string[] fieldDefinitions)
        {
            CLS_BookInfo book = new CLS_BookInfo() { Name = bookName, Description = bookName, HeaderTableName = bookName, DetailTableName = bookName + "DET", IsForModule = true };
            CLS_Template_Field_Collection fields = new CLS_Template_Field_Collection();
            int position = 0;
            foreach (string definition in fieldDefinitions)
            {
                string[] parts = definition.Split(',');
                position++;
                CLS_Template_Fields field = new CLS_Template_Fields()
                {
                    FieldName = parts[0],
                    Description = parts[0],
                    FieldType = parts[1],
                    Coord_X = 5,
                    Coord_Y = 5 + 20 * position,
                    TabIndex = 5 * position,
                    SectionType = 'E'
                };
                if (parts.Length > 2 && parts[2] != "0")
                    field.Length = Convert.ToInt32(parts[2]);
                fields.Add(field);
            }
            CLS_Template template = new CLS_Template() { Description = bookName, Fields = fields, Version = version };
            return new CLS_BookStructure(assemblyName, book, bookName, template);
        }

        /// <summary>
        /// Columns of an entity: every public read-write property except Id/ID (NUM_DOC), the
        /// IsNullObject marker and lists.
        /// </summary>
        private static IEnumerable<PropertyInfo> Columns(Type type)
        {
            return type.GetProperties(BindingFlags.Public | BindingFlags.Instance)
                .Where(p => p.CanRead && p.CanWrite && p.Name != "Id" && p.Name != "ID" && p.Name != "IsNullObject" && p.GetIndexParameters().Length == 0
                    && (p.PropertyType.IsValueType || p.PropertyType == typeof(string) || p.PropertyType.IsArray));
        }

        private static Type Plain(Type type)
        {
            return Nullable.GetUnderlyingType(type) ?? type;
        }

        /// <summary>
        /// Field values of an entity for InsertinBook/UpdateinBook; enums are stored as numbers,
        /// arrays as comma-separated numbers, null values and the excluded properties are left out.
        /// </summary>
        public static List<CLS_FieldValues> ToFields(object data, params string[] exclude)
        {
            List<CLS_FieldValues> fields = new List<CLS_FieldValues>();
            foreach (PropertyInfo property in Columns(data.GetType()).Where(p => !exclude.Contains(p.Name)))
            {
                object value = property.GetValue(data);
                if (value == null)
                    continue;
                Type type = Plain(property.PropertyType);
                if (type.IsArray)
                    fields.Add(new CLS_FieldValues(property.Name, string.Join(",", ((Array)value).Cast<object>().Select(x => Convert.ToInt32(x))), ModEnums.FieldType.Texto));
                else if (type.IsEnum || type == typeof(int) || type == typeof(long))
                    fields.Add(new CLS_FieldValues(property.Name, Convert.ToInt64(value).ToString(), ModEnums.FieldType.Numero));
                else if (type == typeof(double) || type == typeof(decimal))
                    fields.Add(new CLS_FieldValues(property.Name, Convert.ToDecimal(value).ToString(System.Globalization.CultureInfo.InvariantCulture), ModEnums.FieldType.Numero));
                else if (type == typeof(bool))
                    fields.Add(new CLS_FieldValues(property.Name, (bool)value ? "1" : "0", ModEnums.FieldType.Booleano));
                else if (type == typeof(DateTime))
                {
                    if ((DateTime)value != DateTime.MinValue)
                        fields.Add(new CLS_FieldValues(property.Name, ((DateTime)value).ToString("yyyy-MM-dd HH:mm:ss"), ModEnums.FieldType.Fecha));
                }
                else
                    fields.Add(new CLS_FieldValues(property.Name, value.ToString(), ModEnums.FieldType.Texto));
            }
            return fields;
        }

        /// <summary>
        /// Entity from a row of its book: NUM_DOC goes to Id (or ID) and each column to the property of
        /// the same name; missing columns and NULLs keep the default.
        /// </summary>
        public static T ToObject<T>(DataRow row) where T : new()
        {
            if (row == null)
                return default(T);
            T entity = new T();
            PropertyInfo id = typeof(T).GetProperty("Id") ?? typeof(T).GetProperty("ID");
            if (id != null && row.Table.Columns.Contains("NUM_DOC") && row["NUM_DOC"] != DBNull.Value)
                id.SetValue(entity, Convert.ToInt32(row["NUM_DOC"]));
            foreach (PropertyInfo property in Columns(typeof(T)))
            {
                if (!row.Table.Columns.Contains(property.Name) || row[property.Name] == DBNull.Value)
                    continue;
                object value = row[property.Name];
                Type type = Plain(property.PropertyType);
                if (type.IsArray)
                {
                    Type element = type.GetElementType();
                    int[] numbers = value.ToString().Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(x => Convert.ToInt32(x.Trim())).ToArray();
                    Array array = Array.CreateInstance(element, numbers.Length);
                    for (int i = 0; i < numbers.Length; i++)
                        array.SetValue(element.IsEnum ? Enum.ToObject(element, numbers[i]) : (object)numbers[i], i);
                    property.SetValue(entity, array);
                }
                else if (type.IsEnum)
                    property.SetValue(entity, Enum.ToObject(type, Convert.ToInt32(value)));
                else
                    property.SetValue(entity, Convert.ChangeType(value, type, System.Globalization.CultureInfo.InvariantCulture));
            }
            return entity;
        }

        public static List<T> ToObjects<T>(DataTable table) where T : new()
        {
            return table.Rows.Cast<DataRow>().Select(ToObject<T>).ToList();
        }

        /// <summary>
        /// Book structure whose header fields are the entity's columns.
        /// </summary>
        public static CLS_BookStructure GetBookStructure(string assemblyName, string bookName, string version, Type entity)
        {
            return GetBookStructure(assemblyName, bookName, version, Columns(entity).Select(p =>
            {
                Type type = Plain(p.PropertyType);
                if (type == typeof(DateTime)) return p.Name + ",FECHA,0";
                if (type == typeof(bool)) return p.Name + ",SINO,0";
                if (type.IsEnum || type == typeof(int) || type == typeof(long) || type == typeof(double) || type == typeof(decimal)) return p.Name + ",NUMERO,0";
                return p.Name + ",TEXTO,4000";
            }).ToArray());
        }
    }
}
