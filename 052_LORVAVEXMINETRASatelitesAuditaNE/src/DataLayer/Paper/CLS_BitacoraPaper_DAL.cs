/*
 * Stores an import log as header records with child detail lines, kept in tables whose physical
 * names are looked up through CLS_MAESTRA from a book name on every call. Writes go through the
 * shared book functions as lists of field/value pairs, and reads use SqlHelper with SQL text built
 * by String.Format. Delete marks a header by negating its NUM_DOC, and the id-based read skips
 * rows with NUM_DOC of zero or less. Most read methods return null or 0 instead of throwing, while
 * the mapping and write methods rethrow as a plain Exception carrying only the original message.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Properties;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Xml_Tables;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper
{
    public class CLS_BitacoraPaper_DAL
    {
        #region Attributes & Properties
        
        /// <summary>
        /// Book keys passed to CLS_MAESTRA, which returns the real table names; the code never uses
        /// them as table names directly.
        /// </summary>
        public const string BookName    = "BitacoraPaper";
        public const string BookDetailName = "BitacoraPaperDET";

        /// <summary>
        /// Stays null when the global system connection string is empty, so callers must set it
        /// before any database method runs.
        /// </summary>
        public string ConnectionString{ get; set;}
        /// <summary>
        /// Every method overwrites this with the table it just resolved, and GetDetalle writes the
        /// detail table name into it. Its value therefore only reflects the most recent call on
        /// this instance.
        /// </summary>
        private string HeaderTableName = string.Empty;
        
        public CLS_BitacoraPaper_Info.FielNames m_FielBitacoraPaper = new CLS_BitacoraPaper_Info.FielNames();
        public CLS_BitacoraPaperDet_Info.FielNames m_FielBitacoraPaperDET = new CLS_BitacoraPaperDet_Info.FielNames();

        #endregion

        #region Constructors
        
        public CLS_BitacoraPaper_DAL()
        {
            if (!string.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
            {
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            }
        }
        
        #endregion
        
        #region Public Methods
        /// <summary>
        /// Each column is copied only when it is not DBNull, so the matching properties keep their
        /// defaults for null columns. When NUM_DOC is present, the detail lines are loaded with a
        /// second query through GetDetalle.
        /// </summary>
        public CLS_BitacoraPaper_Info GetEntityObject(System.Data.DataRow row)
        {
            CLS_BitacoraPaper_Info entidad = new CLS_BitacoraPaper_Info();
            try
            {
                if (row["NUM_DOC"] != System.DBNull.Value)
                {
                    entidad.Id = Convert.ToInt32(row["NUM_DOC"]);
                }

                if (row["FileName"] != System.DBNull.Value)
                {
                    entidad.FileName = row["FileName"].ToString();
                }

                if (row["FechaImportacion"] != System.DBNull.Value)
                {
                    // A non-null value whose text is empty becomes DateTime.MinValue instead of
                    // reaching Convert.ToDateTime, which would throw on an empty string.
                    if (!string.IsNullOrEmpty(row["FechaImportacion"].ToString()))
                    {
                        entidad.FechaImportacion = Convert.ToDateTime(row["FechaImportacion"]);
                    }
                    else
                    {
                        entidad.FechaImportacion = DateTime.MinValue;
                    }
                }

                if (row["UsuarioPaper"] != System.DBNull.Value)
                {
                    entidad.UsuarioPaper = row["UsuarioPaper"].ToString();
                }

                if (row["Procesado"] != System.DBNull.Value)
                {
                    // The value is parsed from its text, so only "True" or "False" in any letter
                    // case converts; other text throws and ends up in the catch below.
                    entidad.Procesado = System.Convert.ToBoolean(row["Procesado"].ToString());
                }

                if (row["ErrorImportacion"] != System.DBNull.Value)
                {
                    entidad.ErrorImportacion = row["ErrorImportacion"].ToString();
                }
                if (row["NUM_DOC"] != System.DBNull.Value)
                {
                    entidad.Detalles = this.GetDetalle(entidad.Id);
                }

                return entidad;
            }
            catch (Exception excep)
            {
                // The rethrow keeps only the message, so callers see a plain Exception and lose
                // the original type and stack trace.
                throw new Exception(excep.Message);
            }
        }
        /// <summary>
        /// Returns null when the table name cannot be resolved, when no row matches, or when
        /// anything throws, because the empty catch swallows errors. A found row is mapped by the
        /// DataRow overload, which also loads its details.
        /// </summary>
        public CLS_BitacoraPaper_Info GetEntityObject(int Id)
        {
            try
            {
                CLS_BitacoraPaper_Info Entidad = new CLS_BitacoraPaper_Info();
                var objMaestra = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                {
                    ConnectionString = this.ConnectionString
                };
                HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // NUM_DOC > 0 excludes records marked by Delete. For example, Id 15 after
                    // deletion is stored as -15, so asking for 15 finds nothing and the method
                    // returns null.
                    System.Data.DataTable dt = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE (NUM_DOC > 0) AND (NUM_DOC = {1})", HeaderTableName, Id), ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        return this.GetEntityObject(dt.Rows[0]);
                    }
                }
            }
            catch
            {
            }
            return null;
        }
        /// <summary>
        /// The return value is whatever InsertinBook returns. It is 0 when EntityObject is null or
        /// the header table name does not resolve.
        /// </summary>
        public int Insert(CLS_BitacoraPaper_Info EntityObject)
        {
            List<List<CLS_FieldValues>> FieldsDets;
            System.Collections.Generic.List<CLS_FieldValues> Fields;
            try
            {
                if (EntityObject != null)
                {
                    Fields = new List<CLS_FieldValues>();

                    Fields.Add(new CLS_FieldValues("FileName", EntityObject.FileName, ModEnums.FieldType.CHAR));
                    // The date is sent as DateTime.ToString() text, so its format follows the
                    // current culture of the running thread.
                    Fields.Add(new CLS_FieldValues("FechaImportacion", EntityObject.FechaImportacion.ToString(), ModEnums.FieldType.DateTime));
                    Fields.Add(new CLS_FieldValues("UsuarioPaper", EntityObject.UsuarioPaper, ModEnums.FieldType.CHAR));
                    // Booleans are stored as the strings "1" or "0" with the Int field type, and
                    // the row readers parse them back from the column's text.
                    Fields.Add(new CLS_FieldValues("Procesado", (EntityObject.Procesado ? 1 : 0).ToString(), ModEnums.FieldType.Int));
                    Fields.Add(new CLS_FieldValues("ErrorImportacion", EntityObject.ErrorImportacion, ModEnums.FieldType.CHAR));

                    //Detalles
                    FieldsDets = new List<List<CLS_FieldValues>>();
                    // A null Detalles list becomes a null detail argument, while an empty list
                    // passes an empty list of rows. The book function receives those two cases as
                    // different values.
                    if (EntityObject.Detalles != null)
                    {
                        foreach (CLS_BitacoraPaperDet_Info Entidad in EntityObject.Detalles)
                        {
                            var FieldsDet = new List<CLS_FieldValues>();
                            // Each detail line becomes its own list of fields, in the same column
                            // order for every line.
                            FieldsDet.Add(new CLS_FieldValues("Linea", Entidad.Linea.ToString(), ModEnums.FieldType.Int));
                            FieldsDet.Add(new CLS_FieldValues("Origen", Entidad.Origen, ModEnums.FieldType.CHAR));
                            FieldsDet.Add(new CLS_FieldValues("CfdiUUID", Entidad.CfdiUUID, ModEnums.FieldType.CHAR));
                            FieldsDet.Add(new CLS_FieldValues("Importado", (Entidad.Importado ? 1 : 0).ToString(), ModEnums.FieldType.Int));
                            FieldsDet.Add(new CLS_FieldValues("ErrorPaper", Entidad.ErrorPaper, ModEnums.FieldType.CHAR));
                            FieldsDet.Add(new CLS_FieldValues("PaymentNumRegistroSAP", Entidad.PaymentNumRegistroSAP, ModEnums.FieldType.CHAR));
                            FieldsDet.Add(new CLS_FieldValues("CFDINumRegistroSAP", Entidad.CFDINumRegistroSAP, ModEnums.FieldType.CHAR));
                            FieldsDets.Add(FieldsDet);

                        }
                    }
                    else
                        FieldsDets = null;

                    var objMaestra = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    {
                        ConnectionString = this.ConnectionString
                    };
                    // The resolved name is only checked for emptiness here; InsertinBook receives
                    // the book name and does its own table handling.
                    HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, Fields, FieldsDets, ConnectionString);
                    }
                }
            }
            catch (Exception excep)
            {
                throw new Exception(excep.Message);
            }
            return 0;
        }
        /// <summary>
        /// Builds the same header and detail field lists as Insert and hands them to UpdateinBook
        /// with EntityObject.Id identifying the record. It returns that function's result, or 0
        /// when the entity is null or the table name does not resolve.
        /// </summary>
        public int Update(CLS_BitacoraPaper_Info EntityObject)
        {
            List<List<CLS_FieldValues>> FieldsDets;
            System.Collections.Generic.List<CLS_FieldValues> Fields;
            try
            {
                if (EntityObject != null)
                {
                    Fields = new List<CLS_FieldValues>();

                    Fields.Add(new CLS_FieldValues("FileName", EntityObject.FileName, ModEnums.FieldType.CHAR));
                    Fields.Add(new CLS_FieldValues("FechaImportacion", EntityObject.FechaImportacion.ToString(), ModEnums.FieldType.DateTime));
                    Fields.Add(new CLS_FieldValues("UsuarioPaper", EntityObject.UsuarioPaper, ModEnums.FieldType.CHAR));
                    Fields.Add(new CLS_FieldValues("Procesado", (EntityObject.Procesado ? 1 : 0).ToString(), ModEnums.FieldType.Int));
                    Fields.Add(new CLS_FieldValues("ErrorImportacion", EntityObject.ErrorImportacion, ModEnums.FieldType.CHAR));

                    //Detalles
                    FieldsDets = new List<List<CLS_FieldValues>>();
                    // Null Detalles passes null detail rows to UpdateinBook, and an empty list
                    // passes an empty collection.
                    if (EntityObject.Detalles != null)
                    {
                        foreach (CLS_BitacoraPaperDet_Info Entidad in EntityObject.Detalles)
                        {
                            var FieldsDet = new List<CLS_FieldValues>();
                            FieldsDet.Add(new CLS_FieldValues("Linea", Entidad.Linea.ToString(), ModEnums.FieldType.Int));
                            FieldsDet.Add(new CLS_FieldValues("Origen", Entidad.Origen, ModEnums.FieldType.CHAR));
                            FieldsDet.Add(new CLS_FieldValues("Origen", Entidad.Origen, ModEnums.FieldType.CHAR));
                            FieldsDet.Add(new CLS_FieldValues("CfdiUUID", Entidad.CfdiUUID, ModEnums.FieldType.CHAR));
                            FieldsDet.Add(new CLS_FieldValues("Importado", (Entidad.Importado ? 1 : 0).ToString(), ModEnums.FieldType.Int));
                            FieldsDet.Add(new CLS_FieldValues("ErrorPaper", Entidad.ErrorPaper, ModEnums.FieldType.CHAR));
                            FieldsDet.Add(new CLS_FieldValues("PaymentNumRegistroSAP", Entidad.PaymentNumRegistroSAP, ModEnums.FieldType.CHAR));
                            FieldsDet.Add(new CLS_FieldValues("CFDINumRegistroSAP", Entidad.CFDINumRegistroSAP, ModEnums.FieldType.CHAR));
                            FieldsDets.Add(FieldsDet);

                        }
                    }
                    else
                        FieldsDets = null;

                    var objMaestra = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    {
                        ConnectionString = this.ConnectionString
                    };
                    HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, Fields, FieldsDets, EntityObject.Id, ConnectionString);
                    }
                }
            }
            catch (Exception excep)
            {
                throw new Exception(excep.Message);
            }
            return 0;
        }
        /// <summary>
        /// Marks a header as deleted instead of removing it, and returns the number of rows
        /// changed. It returns 0 when nothing matched, the table name did not resolve, or an error
        /// was swallowed.
        /// </summary>
        public int Delete(int Id)
        {
            try
            {
                var objMaestra = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                {
                    ConnectionString = this.ConnectionString
                };
                HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // Worked example: Delete(7) turns NUM_DOC 7 into -7 and @@RowCount gives 1; a
                    // second Delete(7) matches nothing and gives 0. Delete(-7) would flip the
                    // value back to 7. Detail rows are left unchanged by this statement.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@RowCount ",HeaderTableName,Id), ConnectionString));
                }
            }
            catch
            {

            }
            return 0;
        }
        /// <summary>
        /// Checks for a processed log with the given file name. The result is the first column of
        /// the first matching row converted to int, or 0 when no row matches (Convert.ToInt32 of a
        /// null scalar gives 0) or when an error is swallowed.
        /// </summary>
        public int ValidarArchivo(string FileName)
        {
            try
            {
                var objMaestra = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                {
                    ConnectionString = this.ConnectionString
                };
                HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // Single quotes in the file name are doubled so the value stays inside the
                    // quoted SQL literal, and a null name is searched as an empty string.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(String.Format("SELECT * FROM {0} WHERE FileName='{1}' and Procesado=1", HeaderTableName, (FileName ?? string.Empty).Replace("'", "''")), ConnectionString));
                }
            }
            catch
            {

            }
            return 0;
        }
        /// <summary>
        /// Returns the detail lines of processed logs with the given file name, with columns
        /// renamed (Origen as DocumentCode, CFDIUUID as UUID, ErrorPaper as Error). It returns null
        /// if the header name does not resolve or on any error.
        /// </summary>
        public System.Data.DataTable CargarBitacora(string FileName)
        {
            try
            {
                string DetailTableName = string.Empty;
                int BookId = 0;
                var objMaestra = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                {
                    ConnectionString = this.ConnectionString
                };
                
                HeaderTableName = objMaestra.GetHeaderTableName(BookName);
                // The detail table is found in two steps: first the book id from the header book
                // name, then that book's detail table.
                BookId = objMaestra.GetBookIdbyTableName(BookName);
                DetailTableName = objMaestra.GetDetailTableName(BookId);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // With the left outer join, a matching header that has no detail lines still
                    // yields one row, with null detail columns. The file name is quote-doubled the
                    // same way as in ValidarArchivo.
                    return SqlHelper.ExecuteDatatable(String.Format("select BD.Linea,BD.Origen as DocumentCode,BD.CFDIUUID as UUID,BD.Importado,BD.ErrorPaper as Error,BD.PaymentNumRegistroSAP,BD.CfdiNumRegistroSAP from {0} BP left outer join {1} BD on BP.NUM_DOC=BD.NUM_DOC where filename='{2}' and procesado=1",HeaderTableName,DetailTableName, (FileName ?? string.Empty).Replace("'", "''")), ConnectionString);
                }
            }
            catch
            {

            }
            return null;
        }
        /// <summary>
        /// Returns every header row without any NUM_DOC filter, so rows marked by Delete (negative
        /// NUM_DOC) are included. It returns null on failure.
        /// </summary>
        public System.Data.DataTable CargarBitacora()
        {
            try
            {
                var objMaestra = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                {
                    ConnectionString = this.ConnectionString
                };
                HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    return SqlHelper.ExecuteDatatable(String.Format("select * from {0}",HeaderTableName), ConnectionString);
                }
            }
            catch
            {

            }
            return null;
        }

        /// <summary>
        /// Loads the detail lines of one header through the detail book. The result is null, not an
        /// empty list, when no rows match or any error occurs.
        /// </summary>
        public System.Collections.Generic.List<CLS_BitacoraPaperDet_Info> GetDetalle(int Id)
        {
            System.Data.DataTable dt;
            string sqlCommand = String.Empty;

            try
            {
                var objMaestra = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                {
                    ConnectionString = this.ConnectionString
                };
                // The detail table name is resolved from BookDetailName and stored in the shared
                // HeaderTableName field, replacing whatever the caller had put there.
                HeaderTableName = objMaestra.GetHeaderTableName(BookDetailName);
                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // If the detail table name does not resolve, sqlCommand stays empty but is
                    // still executed on the next line; any exception from that is caught and gives
                    // null.
                    sqlCommand = String.Format("SELECT * FROM {0} WHERE NUM_DOC={1}",HeaderTableName, Id);
                }

                dt = SqlHelper.ExecuteDatatable(sqlCommand, ConnectionString);
                if (dt != null && dt.Rows.Count > 0)
                {
                    System.Collections.Generic.List<CLS_BitacoraPaperDet_Info> Colecciones = 
                        new System.Collections.Generic.List<CLS_BitacoraPaperDet_Info>();

                    foreach (DataRow dr in dt.Rows)
                    {
                        // GetDetalEntityObject returns null for a row it cannot convert, so the
                        // list can contain null entries alongside mapped lines.
                        Colecciones.Add(this.GetDetalEntityObject(dr));
                    }
                    return Colecciones;
                }
            }
            catch
            {
                return null;
            }
            return null;
        }
        /// <summary>
        /// Copies each non-DBNull column onto a new detail entity. Importado is parsed from its
        /// text like Procesado, accepting only "True" or "False". It returns null instead of
        /// throwing when any conversion fails.
        /// </summary>
        public CLS_BitacoraPaperDet_Info GetDetalEntityObject(DataRow Row)
        {
            try
            {
                CLS_BitacoraPaperDet_Info Entidad = new CLS_BitacoraPaperDet_Info();
                if (Row["NUM_DOC"] != System.DBNull.Value)
                {
                    Entidad.Id = System.Convert.ToInt32(Row["NUM_DOC"]);
                }
                if (Row["Linea"] != System.DBNull.Value)
                {
                    Entidad.Linea = System.Convert.ToInt32(Row["Linea"]);
                }
                if (Row["Origen"] != System.DBNull.Value)
                {
                    Entidad.Origen = System.Convert.ToString(Row["Origen"]);
                }
                if (Row["CfdiUUID"] != System.DBNull.Value)
                {
                    Entidad.CfdiUUID = System.Convert.ToString(Row["CfdiUUID"]);
                }
                if (Row["Importado"] != System.DBNull.Value)
                {
                    Entidad.Importado = System.Convert.ToBoolean(Row["Importado"].ToString());
                }
                if (Row["ErrorPaper"] != System.DBNull.Value)
                {
                    Entidad.ErrorPaper = System.Convert.ToString(Row["ErrorPaper"]);
                }
                if (Row["CFDINumRegistroSAP"] != System.DBNull.Value)
                {
                    Entidad.CFDINumRegistroSAP = System.Convert.ToString(Row["CFDINumRegistroSAP"]);
                }
                if (Row["PaymentNumRegistroSAP"] != System.DBNull.Value)
                {
                    Entidad.PaymentNumRegistroSAP = System.Convert.ToString(Row["PaymentNumRegistroSAP"]);
                }
                return Entidad;
            }
            catch 
            {

            }
            return null;
        }

        /// <summary>
        /// Returns the raw detail columns of one header, selected by NUM_DOC equal to id, without
        /// joining the header table. The negative-number filter used by GetEntityObject(int) is not
        /// applied here.
        /// </summary>
        public DataTable CargarDetallesBitacora(int id)
        {
            try
            {
                string DetailTableName = string.Empty;
                DataTable dt;
                int BookId = 0;
                var objMaestra = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                {
                    ConnectionString = this.ConnectionString
                };

                HeaderTableName = objMaestra.GetHeaderTableName(BookName);
                BookId = objMaestra.GetBookIdbyTableName(BookName);
                // Only the header name is checked below, so an empty detail name still produces a
                // query, and its failure lands in the catch that returns null.
                DetailTableName = objMaestra.GetDetailTableName(BookId);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    return SqlHelper.ExecuteDatatable(String.Format("select BD.Linea,BD.Origen,BD.CFDIUUID,BD.Importado,BD.ErrorPaper,BD.PaymentNumRegistroSAP,BD.CFDINumRegistroSAP from {0} BD where BD.NUM_DOC={1}", DetailTableName, id), ConnectionString);
                }
            }
            catch
            {
                return null;
            }
            return null;

        }
        #endregion
    }
}
