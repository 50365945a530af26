/*
 * Stores and loads one ERP configuration record in a "book" made of a header table and a detail
 * table, whose names are looked up once from the "ConfigERP" book name when the object is built.
 * Insert and Update both turn a CLS_ConfigERPInfo into a header field list plus one field list per
 * template row, then pass them to the shared book functions. The read path goes the other way: a
 * header query by NUM_DOC builds the entity from its row, and that row's Id drives a second query
 * on the detail table for its templates. Every public method catches any exception and throws a
 * new one whose message is prefixed with the method's name.
 */
using System.Linq;
using System;
using System.Data;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.ServicesLayer.BusinessLogic.ERP;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP
{
    /// <summary>
    /// Holds no open connection; each call runs its own query against ConnectionString, so one
    /// instance can serve repeated reads and writes.
    /// </summary>
    class CLS_ConfigERP_DAL
    {
        /// <summary>
        /// Stays null when the constructor skips setup; the read methods check it before building
        /// any SQL.
        /// </summary>
        private string HeaderTableName;
        private string DetailTableName;

        public CLS_MAESTRA MaestraDAL;
        public string ConnectionString { get; set; }

        public const string BookName = "ConfigERP";
        #region Constructor
        /// <summary>
        /// Setup happens only when CONFIG.SystemConnectionString is non-empty. Otherwise
        /// ConnectionString, MaestraDAL and both table names stay null. Reads by id or top-one then
        /// throw the "No encontré la tabla" error, and GetDetails returns null.
        /// </summary>
        public CLS_ConfigERP_DAL()
        {
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
                MaestraDAL = new CLS_MAESTRA();
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                DetailTableName = MaestraDAL.GetDetailTableName(BookName);
            }
        }
        #endregion
        #region Insert
        /// <summary>
        /// Returns whatever Functions.InsertinBook returns for the new header and its detail rows.
        /// A null argument throws inside the try, so the caller sees "Insert: No se recibio
        /// parametro para agregar.".
        /// </summary>
        public int Insert(CLS_ConfigERPInfo ConfigERPInfo)
        {
            List<List<CLS_FieldValues>> details;
            List<CLS_FieldValues> detail, fields;
            int ReturnValue;

            try
            {
                if (ConfigERPInfo != null)
                {
                    // The four fields listed here are always written, and numbers go through
                    // ToString. The optional dates and the tolerance are added after them, so this
                    // is the order the field list takes.
                    fields = new List<CLS_FieldValues>
                    {
                        new CLS_FieldValues("TxtPath", ConfigERPInfo.TxtPath, ModEnums.FieldType.Text),
                        new CLS_FieldValues("ExitososPath", ConfigERPInfo.ExitososPath, ModEnums.FieldType.Text),
                        new CLS_FieldValues("ErroresPath", ConfigERPInfo.ErroresPath, ModEnums.FieldType.Text),
                        new CLS_FieldValues("DiferenciaCantidades", ConfigERPInfo.DiferenciaCantidades.ToString(), ModEnums.FieldType.Number),
                        

                    };
                    //Por qué la fecha de entrada en vigor tiene valor por defecto? Necesario dejar NULL.
                    if(ConfigERPInfo.FechaEntradaVigor != DateTime.MinValue)
                        fields.Add(new CLS_FieldValues("FechaEntradaVigor", ConfigERPInfo.FechaEntradaVigor.ToString(), ModEnums.FieldType.Date));
                    
                    // The tolerance is always added, between the two optional dates, whatever its
                    // value.
                    fields.Add(new CLS_FieldValues("ToleranciaEntregaPendiente", ConfigERPInfo.ToleranciaEntregaPendiente.ToString(), ModEnums.FieldType.Number));

                    // Same rule as the first date: DateTime.MinValue means unset, so the column is
                    // left out rather than written. For example, a record read from a NULL column
                    // keeps MinValue and is saved again without that field.
                    if (ConfigERPInfo.FechaInicioValidacion != DateTime.MinValue)
                        fields.Add(new CLS_FieldValues("FechaInicioValidacion", ConfigERPInfo.FechaInicioValidacion.ToString(), ModEnums.FieldType.Date));

                    // Add in detail one by one
                    details = new List<List<CLS_FieldValues>>();
                    // A null Plantillas sends null details, while an empty list sends an empty
                    // details list. Those are two different inputs to the book functions.
                    if (ConfigERPInfo.Plantillas != null)
                    {
                        // Each template becomes its own field list, in the same order as
                        // Plantillas. Its day values are stored under the shorter column names
                        // DMinimo and DMaximo.
                        foreach (CLS_ConfigPlantillaInfo itm in ConfigERPInfo.Plantillas)
                        {
                            detail = new List<CLS_FieldValues>
                            {
                                new CLS_FieldValues("IdPlantilla",  itm.IdPlantilla.ToString(), ModEnums.FieldType.Number),
                                new CLS_FieldValues("DMinimo", itm.DiasMinimo.ToString(), ModEnums.FieldType.Number),
                                new CLS_FieldValues("DMaximo", itm.DiasMaximo.ToString(), ModEnums.FieldType.Number),
                            };
                            details.Add(detail);
                        }
                    }
                    else
                    {
                        details = null;
                    }

                    // BookName, not the looked-up table names, tells the shared insert which book
                    // to write.
                    ReturnValue = Functions.InsertinBook(BookName, fields, details, ConnectionString);
                }
                else
                {
                    throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Insert: {0}", ex.Message));
            }
            return ReturnValue;
        }
        #endregion
        #region Update
        /// <summary>
        /// Builds the same header and detail lists as Insert, then hands them to UpdateinBook with
        /// ConfigERPInfo.Id as the target record. Any change to the field set must be made in both
        /// methods to keep them in step.
        /// </summary>
        public int Update(CLS_ConfigERPInfo ConfigERPInfo)
        {
            List<List<CLS_FieldValues>> details;
            List<CLS_FieldValues> detail, fields;
            int ReturnValue;

            try
            {
                if (ConfigERPInfo != null)
                {
                    
                    fields = new List<CLS_FieldValues>
                    {
                        new CLS_FieldValues("TxtPath", ConfigERPInfo.TxtPath, ModEnums.FieldType.Text),
                        new CLS_FieldValues("ExitososPath", ConfigERPInfo.ExitososPath, ModEnums.FieldType.Text),
                        new CLS_FieldValues("ErroresPath", ConfigERPInfo.ErroresPath, ModEnums.FieldType.Text),
                        new CLS_FieldValues("DiferenciaCantidades", ConfigERPInfo.DiferenciaCantidades.ToString(), ModEnums.FieldType.Number)
                    };
                    //Por qué la fecha de entrada en vigor tiene valor por defecto? Necesario dejar NULL.
                    if (ConfigERPInfo.FechaEntradaVigor != DateTime.MinValue)
                        fields.Add(new CLS_FieldValues("FechaEntradaVigor", ConfigERPInfo.FechaEntradaVigor.ToString(), ModEnums.FieldType.Date));
                    
                    // The tolerance is always sent, matching Insert.
                    fields.Add(new CLS_FieldValues("ToleranciaEntregaPendiente", ConfigERPInfo.ToleranciaEntregaPendiente.ToString(), ModEnums.FieldType.Number));

                    if (ConfigERPInfo.FechaInicioValidacion != DateTime.MinValue)
                        fields.Add(new CLS_FieldValues("FechaInicioValidacion", ConfigERPInfo.FechaInicioValidacion.ToString(), ModEnums.FieldType.Date));

                    // Add in detail one by one
                    details = new List<List<CLS_FieldValues>>();
                    // When the loaded entity had no detail rows, GetDetails leaves Plantillas
                    // null, so an unchanged round trip reaches here with null details.
                    if (ConfigERPInfo.Plantillas != null)
                    {
                        foreach (CLS_ConfigPlantillaInfo itm in ConfigERPInfo.Plantillas)
                        {
                            detail = new List<CLS_FieldValues>
                            {
                                new CLS_FieldValues("IdPlantilla",  itm.IdPlantilla.ToString(), ModEnums.FieldType.Number),
                                new CLS_FieldValues("DMinimo", itm.DiasMinimo.ToString(), ModEnums.FieldType.Number),
                                new CLS_FieldValues("DMaximo", itm.DiasMaximo.ToString(), ModEnums.FieldType.Number),
                            };
                            details.Add(detail);
                        }
                    }
                    else
                    {
                        details = null;
                    }

                    // The header record is chosen by ConfigERPInfo.Id. An entity built by
                    // GetEntityObject carries the NUM_DOC it was read from.
                    ReturnValue = Functions.UpdateinBook(BookName, fields, details, ConfigERPInfo.Id, ConnectionString);
                }
                else
                {
                    throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Update: {0}", ex.Message));
            }
            return ReturnValue;
        }
        #endregion
        #region GetEntityO bjects
        /// <summary>
        /// Looks up one header row by NUM_DOC and returns null when none matches. A failure inside
        /// the row overload gets wrapped twice, giving a message like "GetEntityObjects:
        /// GetEntityObjects: ...".
        /// </summary>
        public CLS_ConfigERPInfo GetEntityObject(long Id)
        {
            DataTable TableToParse;

            try
            {
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Get table rows from own database
                    TableToParse = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", HeaderTableName, Id), ConnectionString);
                    // Only the first row is used, even if several rows share the NUM_DOC.
                    if (TableToParse != null && TableToParse.Rows.Count > 0)
                    {
                        return GetEntityObject(TableToParse.Rows[0]);
                    }
                    else
                    {
                        return null;
                    }
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Loads the first header with a positive NUM_DOC, for callers that treat the book as a
        /// single configuration. No ORDER BY is given, so the row returned is whichever one the
        /// database yields first.
        /// </summary>
        public CLS_ConfigERPInfo GetEntityObjectTopOne()
        {
            DataTable TableToParse;

            try
            {
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Get table rows from own database
                    TableToParse = SqlHelper.ExecuteDatatable(string.Format("SELECT TOP(1) * FROM {0} WHERE NUM_DOC>0", HeaderTableName), ConnectionString);
                    if (TableToParse != null && TableToParse.Rows.Count > 0)
                    {
                        return GetEntityObject(TableToParse.Rows[0]);
                    }
                    else
                    {
                        return null;
                    }
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Maps header columns onto a new entity, then loads its templates. Every column named here
        /// must be in the row; a missing column makes the DataRow indexer throw.
        /// </summary>
        public CLS_ConfigERPInfo GetEntityObject(DataRow Row)
        {
            CLS_ConfigERPInfo ReturnValue;
          
            try
            {
                if (Row != null)
                {
                    ReturnValue = new CLS_ConfigERPInfo();

                    // A DataRow indexer returns DBNull.Value rather than null for an empty column,
                    // so these null checks pass on each row that has the column.
                    if (Row["NUM_DOC"] != null)
                        ReturnValue.Id = int.Parse(Row["NUM_DOC"].ToString());
                    if (Row["TxtPath"] != null)
                        ReturnValue.TxtPath = Row["TxtPath"].ToString();
                    // For the text paths, a DBNull value becomes an empty string through ToString.
                    if (Row["ErroresPath"] != null)
                        ReturnValue.ErroresPath = Row["ErroresPath"].ToString();
                    if (Row["ExitososPath"] != null)
                        ReturnValue.ExitososPath = Row["ExitososPath"].ToString();
                    // The numeric and date columns are read only when not DBNull, so a NULL column
                    // leaves the property at its default value.
                    if (Row["DiferenciaCantidades"] != DBNull.Value)
                        ReturnValue.DiferenciaCantidades = Convert.ToDecimal(Row["DiferenciaCantidades"].ToString());
                    if (Row["FechaEntradaVigor"] != DBNull.Value)
                        ReturnValue.FechaEntradaVigor = Convert.ToDateTime(Row["FechaEntradaVigor"].ToString());
                    if (Row["ToleranciaEntregaPendiente"] != DBNull.Value)
                        ReturnValue.ToleranciaEntregaPendiente = Convert.ToDecimal(Row["ToleranciaEntregaPendiente"].ToString());
                    if (Row["FechaInicioValidacion"] != DBNull.Value)
                        ReturnValue.FechaInicioValidacion = Convert.ToDateTime(Row["FechaInicioValidacion"].ToString());


                    // Templates are fetched only for a positive Id. With Id 0, Plantillas keeps
                    // whatever the new entity starts with.
                    if (ReturnValue.Id > 0)
                    {
                        ReturnValue.Plantillas = GetDetails(ReturnValue.Id);
                    }

                    return ReturnValue;
                }
                else
                {
                    throw new Exception("No se recibio renglon para iniciar objecto");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Returns null, not an empty list, when the detail table name is unknown or no rows match.
        /// Callers must therefore handle a null Plantillas.
        /// </summary>
        private List<CLS_ConfigPlantillaInfo> GetDetails(long Id)
        {
            DataTable Detalles;
            List<CLS_ConfigPlantillaInfo> ConfigPlantillasInfo;

            try
            {
                if(!string.IsNullOrEmpty(DetailTableName))
                {
                    // Detail rows are tied to their header by the same NUM_DOC value used for the
                    // header query.
                    Detalles = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", DetailTableName, Id), ConnectionString);
                    if (Detalles != null && Detalles.Rows.Count > 0)
                    {
                        ConfigPlantillasInfo = new List<CLS_ConfigPlantillaInfo>();
                        // Templates keep the order in which the database returns the detail rows.
                        foreach (DataRow rw in Detalles.Rows)
                        {
                            ConfigPlantillasInfo.Add(GetDetailObject(rw));
                        }
                        return ConfigPlantillasInfo;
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
                throw new Exception(string.Format("GetDetails: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Turns one detail row into a template, mapping DMinimo and DMaximo back to DiasMinimo and
        /// DiasMaximo. Each DBNull column becomes 0, so a row with an empty DMaximo reads as 0
        /// days.
        /// </summary>
        private CLS_ConfigPlantillaInfo GetDetailObject(DataRow rw)
        {
            CLS_ConfigPlantillaInfo ReturnValue;
            try
            {
                // int.Parse runs on the column's text, so a non-integer value throws and is
                // reported as "GetDetailObject: ..." inside the GetDetails message.
                ReturnValue = new CLS_ConfigPlantillaInfo
                {
                    IdPlantilla = rw["IdPlantilla"] != DBNull.Value ? int.Parse(rw["IdPlantilla"].ToString()) : 0,
                    DiasMinimo = rw["DMinimo"] != DBNull.Value? int.Parse(rw["DMinimo"].ToString()) : 0,
                    DiasMaximo = rw["DMaximo"] != DBNull.Value ? int.Parse(rw["DMaximo"].ToString()) : 0,
                };
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetDetailObject: {0}",ex.Message));
            }

            return ReturnValue;
        }
        #endregion
    }
}
