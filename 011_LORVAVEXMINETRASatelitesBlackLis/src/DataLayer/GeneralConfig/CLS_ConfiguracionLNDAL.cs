/*
 * Reads and writes the one settings record of the ConfiguracionLN book: the XML and CSV download
 * directories, the project id and the project code. Every method first asks CLS_MAESTRA for the
 * book's physical table name and keeps it in _HeaderTableName. An empty name makes the method
 * return early: null for reads, 0 for Insert, and int.MinValue for Update and Delete. Reads take
 * the first row of the whole table and map it through GetEntityObject. Writes build a list of
 * column, value and type entries and pass it to the shared book insert or update functions.
 */
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.GeneralConfig
{
    public class CLS_ConfiguracionLNDAL
    {
        /// <summary>
        /// Stays null when the global connection string is empty, until a caller sets
        /// ConnectionString.
        /// </summary>
        string _ConnectionString;
        public const string BookName = "ConfiguracionLN";
        /// <summary>
        /// Each method overwrites this with a fresh lookup, so its value reflects only the latest
        /// call on this instance.
        /// </summary>
        private string _HeaderTableName = string.Empty;

        public CLS_ConfiguracionLNDAL()
        {
            if (!string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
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
        /// Any column holding DBNull leaves the matching property at its default. The row must
        /// contain all five columns, because reading a missing column from a DataRow throws. Every
        /// catch in this class throws a new plain Exception that carries only the original message,
        /// so the original exception type and stack trace are not passed on.
        /// </summary>
        public CLS_ConfiguracionLNInfo GetEntityObject(DataRow row)
        {
            try
            {
                CLS_ConfiguracionLNInfo ConfiguracionLNInfo = new CLS_ConfiguracionLNInfo();
                if (row["Id"] != DBNull.Value)
                    ConfiguracionLNInfo.Id = Convert.ToInt32(row["Id"]);
                if (row["CONF_DIRDESCARGAXML"] != DBNull.Value)
                    ConfiguracionLNInfo.DirDescargaXML = row["CONF_DIRDESCARGAXML"].ToString();
                if (row["CONF_DIRDESCARGACSV"] != DBNull.Value)
                    ConfiguracionLNInfo.DirDescargaCSV = row["CONF_DIRDESCARGACSV"].ToString();
                if (row["IdProject"] != DBNull.Value)
                    ConfiguracionLNInfo.IdProject = Convert.ToInt32(row["IdProject"]);
                if (row["CONF_PROJECTCODE"] != DBNull.Value)
                    ConfiguracionLNInfo.Proyecto = row["CONF_PROJECTCODE"].ToString();

                return ConfiguracionLNInfo;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns null when the table name does not resolve, when the query yields no table, or
        /// when the table is empty. Otherwise it maps only the first row, because the query has no
        /// filter or ordering.
        /// </summary>
        public CLS_ConfiguracionLNInfo GetGeneralConfigInfo()
        {
            try
            {
                CLS_ConfiguracionLNInfo ConfiguracionLNInfo = new CLS_ConfiguracionLNInfo();
                CLS_MAESTRA dr = new CLS_MAESTRA();
                dr.ConnectionString = ConnectionString;

                _HeaderTableName = dr.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(_HeaderTableName))
                {
                    // SELECT * must return the column names that GetEntityObject reads.
                    DataTable _Table = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM [{0}]", _HeaderTableName), ConnectionString);

                    if (_Table != null)
                    {
                        if (_Table.Rows.Count > 0)
                        {
                            return GetEntityObject(_Table.Rows[0]);
                        }
                        else
                        {
                            return null;
                        }
                    }

                    return null;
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
        /// DirDescargaXML, DirDescargaCSV and Proyecto are dereferenced with ToString, so a null
        /// value in any of them throws before anything is written.
        /// </summary>
        public int Insert(CLS_ConfiguracionLNInfo ConfiguracionLNInfo)
        {
            try
            {
                if (ConfiguracionLNInfo != null)
                {
                    List<CLS_FieldValues> lstFieldValues = new List<CLS_FieldValues>
                    {
                        new CLS_FieldValues("CONF_DIRDESCARGAXML", ConfiguracionLNInfo.DirDescargaXML.ToString(),
                            ModEnums.FieldType.alphanumeric),
                        new CLS_FieldValues("CONF_DIRDESCARGACSV", ConfiguracionLNInfo.DirDescargaCSV.ToString(),
                            ModEnums.FieldType.alphanumeric)
                    };
                    // The integer is sent as its decimal text with a NUMERIC type; for example,
                    // IdProject 7 becomes "7".
                    int IdValue = ConfiguracionLNInfo.IdProject;
                    lstFieldValues.Add(new CLS_FieldValues("IdProject", IdValue.ToString(), ModEnums.FieldType.NUMERIC));
                    lstFieldValues.Add(new CLS_FieldValues("CONF_PROJECTCODE", ConfiguracionLNInfo.Proyecto.ToString(), ModEnums.FieldType.alphanumeric));

                    CLS_MAESTRA dr = new CLS_MAESTRA();
                    dr.ConnectionString = ConnectionString;

                    _HeaderTableName = dr.GetHeaderTableName(BookName);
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

        /// <summary>
        /// Sends the same four columns as Insert, and ConfiguracionLNInfo.Id selects which book row
        /// is updated.
        /// </summary>
        public int Update(CLS_ConfiguracionLNInfo ConfiguracionLNInfo)
        {
            try
            {
                if (ConfiguracionLNInfo != null)
                {
                    List<CLS_FieldValues> lstFieldValues = new List<CLS_FieldValues>
                    {
                        new CLS_FieldValues("CONF_DIRDESCARGAXML", ConfiguracionLNInfo.DirDescargaXML.ToString(),
                            ModEnums.FieldType.alphanumeric),
                        new CLS_FieldValues("CONF_DIRDESCARGACSV", ConfiguracionLNInfo.DirDescargaCSV.ToString(),
                            ModEnums.FieldType.alphanumeric)
                    };
                    int IdValue = ConfiguracionLNInfo.IdProject;
                    lstFieldValues.Add(new CLS_FieldValues("IdProject", IdValue.ToString(), ModEnums.FieldType.NUMERIC));
                    lstFieldValues.Add(new CLS_FieldValues("CONF_PROJECTCODE", ConfiguracionLNInfo.Proyecto.ToString(), ModEnums.FieldType.alphanumeric));

                    CLS_MAESTRA dr = new CLS_MAESTRA();
                    dr.ConnectionString = ConnectionString;

                    _HeaderTableName = dr.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(_HeaderTableName))
                    {
                        return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, lstFieldValues, null,
                            ConfiguracionLNInfo.Id, ConnectionString);
                    }
                }
                // Reached when the info object is null or the table name is empty.
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        public int Delete(int id)
        {
            try
            {
                CLS_MAESTRA dr = new CLS_MAESTRA();
                dr.ConnectionString = ConnectionString;

                _HeaderTableName = dr.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(_HeaderTableName))
                {
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(
                        string.Format(@"DELETE FROM [{0}]
                                WHERE [Id] = {1}
                                SELECT @@ROWCOUNT", _HeaderTableName, id)
                        , ConnectionString));
                }
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Only checks that the book name resolves to a non-empty table name; it does not query the
        /// table itself.
        /// </summary>
        public bool ValidateBook()
        {
            try
            {
                CLS_ConfiguracionLNInfo ConfiguracionLNInfo = new CLS_ConfiguracionLNInfo();
                CLS_MAESTRA dr = new CLS_MAESTRA();
                dr.ConnectionString = ConnectionString;

                _HeaderTableName = dr.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(_HeaderTableName))
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
    }
}
