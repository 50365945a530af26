/*
 * Reads and writes process definitions (process id, module, name, description and two flags) in
 * the LorvavexProcess book. The constructor looks up the table name only when the global
 * connection string is non-empty. Otherwise _HeaderTableName keeps its initial value and
 * ConnectionString stays null. Reads fetch one row by Id and map it through the private
 * GetEntityObject overload. Insert and Update build a column, value and type list for the shared
 * book functions, and Delete runs a direct SQL batch.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.EVRERA.DataAccess;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Process
{
    /// <summary>
    /// Data access for process definitions in the LorvavexProcess book. Unlike the settings class,
    /// the table name is resolved once, in the constructor.
    /// </summary>
    public class CLS_LorvavexProcess_DAL
    {
        /// <summary>
        /// Used only in the constructor, to resolve the table name.
        /// </summary>
        private CLS_MAESTRA dr;

        string _ConnectionString; 
        public const string BookName = "LorvavexProcess";
        /// <summary>
        /// This initial value is used as is when the constructor skips the lookup.
        /// </summary>
        string _HeaderTableName = "LorvavexProcess";
        
        public CLS_LorvavexProcess_DAL()
        {
            if (!string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
                dr = new CLS_MAESTRA();
                dr.ConnectionString = ConnectionString;
                _HeaderTableName = dr.GetHeaderTableName(BookName);
            }
        }
        
        public string ConnectionString
        {
            get
            {
                return _ConnectionString;
            }
            set
            {
                _ConnectionString = value;
            }
        }

        /// <summary>
        /// Returns null when the table name is empty, when no table comes back, or when no row has
        /// this Id. Otherwise it maps the first matching row.
        /// </summary>
        public CLS_LorvavexProcess_Info GetEntityObject(int Id)
        {
            if (!string.IsNullOrEmpty(_HeaderTableName))
            {
                DataTable _Table = SqlHelper.ExecuteDatatable(string.Format(@"SELECT * FROM [{0}] WHERE [Id] = {1}", _HeaderTableName, Id), ConnectionString);

                if (_Table != null)
                {
                    if (_Table.Rows.Count > 0)
                    {
                        return GetEntityObject(_Table.Rows[0]);
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Booleans go through Convert.ToBoolean, so a bit or numeric column maps nonzero to true
        /// and zero to false. A null row throws ArgumentNullException instead of returning null.
        /// </summary>
        CLS_LorvavexProcess_Info GetEntityObject(DataRow row)
        {
            if (row != null)
            {
                CLS_LorvavexProcess_Info LorvavexProcess_ = new CLS_LorvavexProcess_Info();

                if (row["Id"] != DBNull.Value)
                    LorvavexProcess_.Id = Convert.ToInt32(row["Id"]);
                if (row["NPRO_PROCESSID"] != DBNull.Value)
                    LorvavexProcess_.PROCESSID = row["NPRO_PROCESSID"].ToString();
                if (row["NPRO_MODULE"] != DBNull.Value)
                    LorvavexProcess_.MODULE = row["NPRO_MODULE"].ToString();
                if (row["NPRO_NAME"] != DBNull.Value)
                    LorvavexProcess_.NAME = row["NPRO_NAME"].ToString();
                if (row["NPRO_DESCRIPTION"] != DBNull.Value)
                    LorvavexProcess_.DESCRIPTION = row["NPRO_DESCRIPTION"].ToString();
                if (row["NPRO_ISAUTO"] != DBNull.Value)
                    LorvavexProcess_.ISAUTO = Convert.ToBoolean(row["NPRO_ISAUTO"]);
                if (row["NPRO_SERVER"] != DBNull.Value)
                    LorvavexProcess_.SERVER0 = Convert.ToBoolean(row["NPRO_SERVER"]);

                return LorvavexProcess_;
            }

            throw new ArgumentNullException("row");
        }

        public int Insert(CLS_LorvavexProcess_Info LorvavexProcess_)
        {
            try
            {
                if (LorvavexProcess_ != null)
                {
                    List<CLS_FieldValues> lstFieldValues = new List<CLS_FieldValues>();

                    // The string properties are passed without ToString, so a null value reaches
                    // the field list unchanged.
                    lstFieldValues.Add(new CLS_FieldValues("NPRO_PROCESSID", LorvavexProcess_.PROCESSID, ModEnums.FieldType.alphanumeric));
                    lstFieldValues.Add(new CLS_FieldValues("NPRO_MODULE", LorvavexProcess_.MODULE, ModEnums.FieldType.alphanumeric));
                    lstFieldValues.Add(new CLS_FieldValues("NPRO_NAME", LorvavexProcess_.NAME, ModEnums.FieldType.alphanumeric));
                    lstFieldValues.Add(new CLS_FieldValues("NPRO_DESCRIPTION", LorvavexProcess_.DESCRIPTION, ModEnums.FieldType.alphanumeric));
                    // bool.ToString yields "True" or "False", and that text is what is sent under
                    // the NUMERIC type.
                    lstFieldValues.Add(new CLS_FieldValues("NPRO_ISAUTO", LorvavexProcess_.ISAUTO.ToString(), ModEnums.FieldType.NUMERIC));
                    lstFieldValues.Add(new CLS_FieldValues("NPRO_SERVER", LorvavexProcess_.SERVER0.ToString(), ModEnums.FieldType.NUMERIC));

                    if (!string.IsNullOrEmpty(_HeaderTableName))
                    {
                        // Returns whatever the book insert function returns.
                        return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, lstFieldValues, null, ConnectionString);
                    }
                }
                // Reached when the info object is null or the table name is empty.
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        public int Update(CLS_LorvavexProcess_Info LorvavexProcess_)
        {
            try
            {
                if (LorvavexProcess_ != null)
                {
                    List<CLS_FieldValues> lstFieldValues = new List<CLS_FieldValues>();

                    lstFieldValues.Add(new CLS_FieldValues("NPRO_PROCESSID", LorvavexProcess_.PROCESSID, ModEnums.FieldType.alphanumeric));
                    lstFieldValues.Add(new CLS_FieldValues("NPRO_MODULE", LorvavexProcess_.MODULE, ModEnums.FieldType.alphanumeric));
                    lstFieldValues.Add(new CLS_FieldValues("NPRO_NAME", LorvavexProcess_.NAME, ModEnums.FieldType.alphanumeric));
                    lstFieldValues.Add(new CLS_FieldValues("NPRO_DESCRIPTION", LorvavexProcess_.DESCRIPTION, ModEnums.FieldType.alphanumeric));
                    lstFieldValues.Add(new CLS_FieldValues("NPRO_ISAUTO", LorvavexProcess_.ISAUTO.ToString(), ModEnums.FieldType.NUMERIC));
                    lstFieldValues.Add(new CLS_FieldValues("NPRO_SERVER", LorvavexProcess_.SERVER0.ToString(), ModEnums.FieldType.NUMERIC));

                    if (!string.IsNullOrEmpty(_HeaderTableName))
                    {
                        // LorvavexProcess_.Id selects the book row to update.
                        return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, lstFieldValues, null, LorvavexProcess_.Id, ConnectionString);
                    }
                }
                // Reached when the info object is null or the table name is empty.
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        public int Delete(int Id)
        {
            string _Query = @"DELETE FROM [{0}] WHERE [Id] = {1} SELECT @@ROWCOUNT";
            return Convert.ToInt32(SqlHelper.ExecuteNonQuery(string.Format(_Query, _HeaderTableName, Id), ConnectionString)); 
        }
    }
}
