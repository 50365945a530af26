/*
 * Reads and writes the header records of the eBOOK book named by BookName, converting between
 * DataRow columns and CLS_PaperB2B_Info properties. Each method that touches the database first
 * asks CLS_MAESTRA, using ConnectionString, for the physical header table of the book. If that
 * name comes back empty, the method stops with a sentinel: 0 for Insert, int.MinValue for Update,
 * Delete, VaciarTemp and VerificarUUID, and null for the id lookup, while CreateMaestraB2BIndex
 * throws instead. Reads and deletes go through SqlHelper with SQL built by string formatting, and
 * inserts and updates go through Functions.InsertinBook and UpdateinBook with a 29-entry field
 * list. Delete only negates NUM_DOC and the id lookup filters on num_doc > 0, so a deleted record
 * disappears from reads while its row stays until VaciarTemp empties the table.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper
{
    /// <summary>
    /// Holds no cached data besides the connection string and the last resolved table name, so
    /// every call looks up the header table again through CLS_MAESTRA before it reads or writes.
    /// </summary>
    class CLS_PaperB2B_DAL
    {
        /// <summary>
        /// Constants
        /// </summary>           
        public const string BookName = "MaestraB2B";        

        /// <summary>
        /// Passed to every CLS_MAESTRA, SqlHelper and Functions call; the constructor seeds it from
        /// the system configuration, and a caller may assign another value before calling any
        /// method to work against a different database.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Holds the header table name resolved by the most recent Insert, Update, Delete,
        /// VaciarTemp, VerificarUUID or CreateMaestraB2BIndex call, each of which overwrites it;
        /// the two GetEntityObject overloads leave it untouched.
        /// </summary>
        private string HeaderTableName = string.Empty;       
       
        public CLS_PaperB2B_DAL()
        {
            // The configured value is copied only when it is non-empty; otherwise ConnectionString
            // stays null until the caller assigns it, and the lookups below would run with no
            // connection string.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
            }
        }       

        /// <summary>
        /// Gets an entity object
        /// </summary>
        /// <param name="row">System.Data.DataRow</param>
        /// <returns>LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.CLS_PaperB2B_Info</returns>
        public CLS_PaperB2B_Info GetEntityObject(DataRow row)
        {
            // Maps one row onto a new entity column by column; a DBNull cell is skipped, leaving
            // that property as the new object set it. Every column named below must exist in the
            // row's table, because the DataRow indexer throws for an unknown name, and that error
            // is rethrown from the catch at the end. A conversion error, such as text that is not
            // a number in a numeric column, fails the whole mapping the same way.
            try
            {
                CLS_PaperB2B_Info PaperInfo = new CLS_PaperB2B_Info();

                // NUM_DOC becomes the entity Id, which Update later passes back to UpdateinBook as
                // the record key; a soft-deleted row carries its negated value here, e.g. -42.
                if (row["NUM_DOC"] != DBNull.Value)
                {
                    PaperInfo.Id = Convert.ToInt32(row["NUM_DOC"]);
                }
                if (row["DocumentCode"] != DBNull.Value)
                {
                    PaperInfo.DocumentCode = row["DocumentCode"].ToString();
                }
                // Dates get two checks: DBNull leaves the property untouched, while a non-null
                // cell whose text is empty is set to DateTime.MinValue. Any other value goes
                // through Convert.ToDateTime, which returns a DateTime cell directly and parses a
                // string cell with the current culture.
                if(row["ReceptionDate"] != DBNull.Value)
                {
                    if(!String.IsNullOrEmpty(row["ReceptionDate"].ToString()))
                    {
                        PaperInfo.ReceptionDate = Convert.ToDateTime(row["ReceptionDate"]);
                    }
                    else
                    {
                        PaperInfo.ReceptionDate = DateTime.MinValue;
                    }
                    
                }
                // Convert.ToInt32 accepts integer, decimal or numeric-string cells; a decimal cell
                // such as 7.5 is rounded to an even integer (8), and 6.5 gives 6.
                if (row["BatchNumber"] != DBNull.Value)
                {
                    PaperInfo.BatchNumber = Convert.ToInt32(row["BatchNumber"]);
                }
                if (row["CompanyCode"] != DBNull.Value)
                {
                    PaperInfo.CompanyCode = row["CompanyCode"].ToString();
                }                
                if (row["CompanyName"] != DBNull.Value)
                {
                    PaperInfo.CompanyName = row["CompanyName"].ToString();
                }
                if (row["CompanyRFC"] != DBNull.Value)
                {
                    PaperInfo.CompanyRFC = row["CompanyRFC"].ToString();
                }
                if (row["CustomerNumber"] != DBNull.Value)
                {
                    PaperInfo.CustomerNumber = row["CustomerNumber"].ToString();
                }
                if (row["CustomerName"] != DBNull.Value)
                {
                    PaperInfo.CustomerName = row["CustomerName"].ToString();
                }
                if (row["CustomerRFC"] != DBNull.Value)
                {
                    PaperInfo.CustomerRFC = row["CustomerRFC"].ToString();
                }                
                if (row["VendorNumber"] != DBNull.Value)
                {
                    PaperInfo.VendorNumber = row["VendorNumber"].ToString();
                }
                if (row["VendorName"] != DBNull.Value)
                {
                    PaperInfo.VendorName = row["VendorName"].ToString();
                }
                if (row["VendorRFC"] != DBNull.Value)
                {
                    PaperInfo.VendorRFC = row["VendorRFC"].ToString();
                }                
                if (row["CfdiDocumentType"] != DBNull.Value)
                {
                    PaperInfo.CfdiDocumentType = row["CfdiDocumentType"].ToString();
                }
                if (row["CfdiUUID"] != DBNull.Value)
                {
                    PaperInfo.CfdiUUID = row["CfdiUUID"].ToString();
                }
                if (row["CfdiMontoTotal"] != DBNull.Value)
                {
                    // Amounts round-trip through text: the cell's ToString() and Decimal.Parse
                    // both use the current culture, so a decimal 1234.50 becomes "1234.50" and
                    // parses back to the same value within one culture.
                    PaperInfo.CfdiMontoTotal = Decimal.Parse(row["CfdiMontoTotal"].ToString());
                }
                if (row["CfdiMoneda"] != DBNull.Value)
                {
                    PaperInfo.CfdiMoneda = row["CfdiMoneda"].ToString();
                }
                if (row["CfdiTipodecambio"] != DBNull.Value)
                {
                    PaperInfo.CfdiTipodeCambio = Decimal.Parse(row["CfdiTipodecambio"].ToString());
                }
                // The column is read under the name fdiTaxCode, the same name both Insert methods
                // and Update write, so renaming it means changing all four places together.
                if (row["fdiTaxCode"] != DBNull.Value)
                {
                    PaperInfo.CfdiTaxCode = Convert.ToInt32(row["fdiTaxCode"]);
                }
                if (row["CfdiPaymentTerms"] != DBNull.Value)
                {
                    PaperInfo.CfdiPaymentTerms = row["CfdiPaymentTerms"].ToString();
                }
                if (row["CfdiNumRegistroSAP"] != DBNull.Value)
                {
                    PaperInfo.CfdiNumRegistroSAP = row["CfdiNumRegistroSAP"].ToString();
                }
                // Same empty-text-to-DateTime.MinValue rule as ReceptionDate; a MinValue read here
                // is written back as its text by Insert or Update if the entity is saved again.
                if (row["CfdiFechaRegistroSAP"] != DBNull.Value)
                {
                    if (!String.IsNullOrEmpty(row["CfdiFechaRegistroSAP"].ToString()))
                    {
                        PaperInfo.CfdiFechaRegistroSAP = Convert.ToDateTime(row["CfdiFechaRegistroSAP"]);
                    }
                    else
                    {
                        PaperInfo.CfdiFechaRegistroSAP = DateTime.MinValue;
                    }                    
                }
                
                // PaymentBanckName is spelled the same way in the writes below, which must keep
                // matching the table's column name.
                if (row["PaymentBanckName"] != DBNull.Value)
                {
                    PaperInfo.PaymentBanckName = row["PaymentBanckName"].ToString();
                }
                if (row["PaymentUUID"] != DBNull.Value)
                {
                    PaperInfo.PaymentUUID = row["PaymentUUID"].ToString();
                }
                if (row["PaymentMontoTotal"] != DBNull.Value)
                {
                    PaperInfo.PaymentMontoTotal = Decimal.Parse(row["PaymentMontoTotal"].ToString());
                }
                if (row["PaymentMoneda"] != DBNull.Value)
                {
                    PaperInfo.PaymentMoneda = row["PaymentMoneda"].ToString();
                }
                if (row["PaymentTipodeCambio"] != DBNull.Value)
                {
                    PaperInfo.PaymentTipodeCambio = Decimal.Parse(row["PaymentTipodeCambio"].ToString());
                }
                if (row["PaymentNumRegistroSAP"] != DBNull.Value)
                {
                    PaperInfo.PaymentNumRegistroSAP = row["PaymentNumRegistroSAP"].ToString();
                }
                if (row["PaymentFechaRegistroSAP"] != DBNull.Value)
                {
                    if (!String.IsNullOrEmpty(row["PaymentFechaRegistroSAP"].ToString()))
                    {
                        PaperInfo.PaymentFechaRegistroSAP = Convert.ToDateTime(row["PaymentFechaRegistroSAP"]);
                    }
                    else
                    {
                        PaperInfo.PaymentFechaRegistroSAP = DateTime.MinValue;
                    }
                    
                }
                // Factura is the last column mapped; if it stays DBNull here, the property keeps
                // whatever value the new object gave it, and Insert and Update call ToString() on
                // it.
                if (row["Factura"] != DBNull.Value)
                {
                    PaperInfo.Factura = row["Factura"].ToString();
                }
                

                return PaperInfo;
            }
            catch (Exception ex)
            {
                // Any failure surfaces to the caller as a plain Exception carrying only the
                // original message, without the original exception type.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Gets an entity object
        /// </summary>
        /// <param name="id">int</param>
        /// <returns>LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.CLS_PaperB2B_Info</returns>
        public CLS_PaperB2B_Info GetEntityObject(int id)
        {
            // Loads one record by NUM_DOC. The id is formatted straight into the SQL, e.g. id 15
            // with table T gives "select * from T where (num_doc >0) and (num_doc =15)". The
            // num_doc > 0 condition hides rows that Delete has negated, and it means an id of zero
            // or less always yields null. Null is also returned when the table name is empty or no
            // row matches.
            try
            {
                CLS_PaperB2B_Info PaperInfo = new CLS_PaperB2B_Info();

                // A local variable is used here, so this lookup does not change the
                // HeaderTableName field that the other methods share.
                string sHeaderTableName = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                }.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(sHeaderTableName))
                {
                    DataTable dtHeader = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where (num_doc >0) and (num_doc ={1})",
                    sHeaderTableName, id), ConnectionString);

                    // Each miss (null table or zero rows) returns null rather than an empty
                    // entity, so callers must check the result before using it.
                    if (dtHeader != null)
                    {
                        if (dtHeader.Rows.Count > 0)
                        {
                            // Only the first row is mapped; any further rows with the same NUM_DOC
                            // are ignored.
                            return GetEntityObject(dtHeader.Rows[0]);
                        }
                        return null;                        
                    }
                    return null;
                }
                return null;
            }
            catch (Exception ex)
            {
                // The message of any query or mapping error is rethrown as a plain Exception, as
                // in the row overload.
                throw new Exception(ex.Message);
            }
        }        
                                    
        /// <summary>
        /// Inserts an entity object
        /// </summary>
        /// <param name="PaperInfo">LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.CLS_PaperB2B_Info</param>
        /// <returns>integer</returns>
        public int Insert(CLS_PaperB2B_Info PaperInfo)
        {
            // Builds 29 name, value and type entries from the entity, with every value turned into
            // text, and hands them to Functions.InsertinBook under BookName. NUM_DOC and Id are
            // not in the list. The result is whatever InsertinBook returns; a null entity or an
            // empty table name falls through to 0.
            try
            {
                if (PaperInfo != null)
                {
                    List<CLS_FieldValues> lstPaperVals = new List<CLS_FieldValues>();
                    lstPaperVals.Add(new CLS_FieldValues("DocumentCode", PaperInfo.DocumentCode, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    // DateTime.ToString() uses the current culture, so the text sent with
                    // FieldType.DateTime depends on the machine's culture; a DateTime.MinValue
                    // read by GetEntityObject is sent as the text of that minimum date.
                    lstPaperVals.Add(new CLS_FieldValues("ReceptionDate", PaperInfo.ReceptionDate.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    // Numbers are also sent as text and tagged NUMERIC; decimals use the current
                    // culture's separator, e.g. 1234.5 becomes "1234.5" or "1234,5".
                    lstPaperVals.Add(new CLS_FieldValues("BatchNumber", PaperInfo.BatchNumber.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    // String properties are passed as they are, so a null property reaches
                    // InsertinBook as a null value rather than as an empty string.
                    lstPaperVals.Add(new CLS_FieldValues("CompanyCode",PaperInfo.CompanyCode ,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CompanyName",PaperInfo.CompanyName,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CompanyRFC",PaperInfo.CompanyRFC,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CustomerNumber",PaperInfo.CustomerNumber,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CustomerName",PaperInfo.CustomerName,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CustomerRFC",PaperInfo.CustomerRFC,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("VendorNumber",PaperInfo.VendorNumber,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("VendorName",PaperInfo.VendorName,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("VendorRFC",PaperInfo.VendorRFC,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiDocumentType",PaperInfo.CfdiDocumentType,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));                 
                    lstPaperVals.Add(new CLS_FieldValues("CfdiUUID",PaperInfo.CfdiUUID,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));                                        
                    lstPaperVals.Add(new CLS_FieldValues("CfdiMontoTotal", PaperInfo.CfdiMontoTotal.ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiMoneda",PaperInfo.CfdiMoneda,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiTipodecambio",PaperInfo.CfdiTipodeCambio.ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    // The entity's CfdiTaxCode is stored in the fdiTaxCode column, matching the
                    // name GetEntityObject reads.
                    lstPaperVals.Add(new CLS_FieldValues("fdiTaxCode",PaperInfo.CfdiTaxCode.ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiPaymentTerms",PaperInfo.CfdiPaymentTerms,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));

                    lstPaperVals.Add(new CLS_FieldValues("CfdiNumRegistroSAP", PaperInfo.CfdiNumRegistroSAP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));                    
                    lstPaperVals.Add(new CLS_FieldValues("CfdiFechaRegistroSAP", PaperInfo.CfdiFechaRegistroSAP.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));

                    lstPaperVals.Add(new CLS_FieldValues("PaymentBanckName", PaperInfo.PaymentBanckName, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentUUID", PaperInfo.PaymentUUID, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentMontoTotal", PaperInfo.PaymentMontoTotal.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentMoneda", PaperInfo.PaymentMoneda, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentTipodeCambio", PaperInfo.PaymentTipodeCambio.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentNumRegistroSAP", PaperInfo.PaymentNumRegistroSAP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentFechaRegistroSAP", PaperInfo.PaymentFechaRegistroSAP.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    // Unlike the other string fields, Factura goes through ToString(), so it must
                    // be non-null; a null Factura raises a NullReferenceException that the catch
                    // rethrows as a plain Exception.
                    lstPaperVals.Add(new CLS_FieldValues("Factura", PaperInfo.Factura.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));

                    // The table lookup runs only after the list is built and only gates the
                    // insert; InsertinBook itself receives BookName, not the resolved table name.
                    HeaderTableName = new CLS_MAESTRA()
                    {
                        ConnectionString = ConnectionString
                    }.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        return Functions.InsertinBook(BookName, lstPaperVals, null, ConnectionString);
                    }
                    
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // Reached when PaperInfo is null or the book has no header table, so 0 means nothing
            // was inserted by this method.
            return 0;
        }

        /// <summary>
        /// Insert an entity object
        /// </summary>
        /// <param name="nRow">System.Data.DataRow</param>
        /// <returns>integer</returns>
        public int Insert(DataRow nRow)
        {
            // Copies the same 29 columns from a DataRow whose table uses the entity's column
            // names, such as one returned by the select in GetEntityObject. Every value is the
            // cell's ToString(), so a DBNull cell is sent as an empty string and a missing column
            // throws. NUM_DOC is not copied. The result is InsertinBook's result, or 0 for a null
            // row or an empty table name.
            try
            {
                if (nRow != null)
                {

                    List<CLS_FieldValues> lstPaperVals = new List<CLS_FieldValues>();
                    lstPaperVals.Add(new CLS_FieldValues("DocumentCode", nRow["DocumentCode"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    // A DateTime cell becomes current-culture text here, while a string cell is
                    // passed exactly as stored, so the text format can differ from what the
                    // entity-based Insert sends.
                    lstPaperVals.Add(new CLS_FieldValues("ReceptionDate", nRow["ReceptionDate"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    lstPaperVals.Add(new CLS_FieldValues("BatchNumber", nRow["BatchNumber"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("CompanyCode", nRow["CompanyCode"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CompanyName", nRow["CompanyName"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CompanyRFC", nRow["CompanyRFC"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CustomerNumber", nRow["CustomerNumber"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CustomerName", nRow["CustomerName"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CustomerRFC", nRow["CustomerRFC"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("VendorNumber", nRow["VendorNumber"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("VendorName", nRow["VendorName"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("VendorRFC", nRow["VendorRFC"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiDocumentType", nRow["CfdiDocumentType"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiUUID", nRow["CfdiUUID"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiMontoTotal", nRow["CfdiMontoTotal"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiMoneda", nRow["CfdiMoneda"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiTipodecambio", nRow["CfdiTipodecambio"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("fdiTaxCode", nRow["fdiTaxCode"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiPaymentTerms", nRow["CfdiPaymentTerms"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));

                    lstPaperVals.Add(new CLS_FieldValues("CfdiNumRegistroSAP", nRow["CfdiNumRegistroSAP"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiFechaRegistroSAP", nRow["CfdiFechaRegistroSAP"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentBanckName", nRow["PaymentBanckName"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentUUID", nRow["PaymentUUID"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentMontoTotal", nRow["PaymentMontoTotal"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentMoneda", nRow["PaymentMoneda"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentTipodeCambio", nRow["PaymentTipodeCambio"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentNumRegistroSAP", nRow["PaymentNumRegistroSAP"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentFechaRegistroSAP", nRow["PaymentFechaRegistroSAP"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    // Because DBNull.ToString() yields an empty string, a null Factura cell does
                    // not fail here as it does in the entity-based Insert.
                    lstPaperVals.Add(new CLS_FieldValues("Factura", nRow["Factura"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));

                    HeaderTableName = new CLS_MAESTRA()
                    {
                        ConnectionString = ConnectionString
                    }.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // The same gating applies as in the entity-based Insert: the table name is
                        // only checked, and InsertinBook receives BookName.
                        return Functions.InsertinBook(BookName, lstPaperVals, null, ConnectionString);
                    }

                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return 0;
        }
        /// <summary>
        /// Updates and entity object
        /// </summary>
        /// <param name="PaperInfo">LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.CLS_PaperB2B_Info</param>
        /// <returns>integer</returns>
        public int Update(CLS_PaperB2B_Info PaperInfo)
        {
            // Sends the same 29 entries as Insert, plus PaperInfo.Id as the key, to
            // Functions.UpdateinBook. The Id normally comes from NUM_DOC via GetEntityObject. A
            // null entity or an empty table name returns int.MinValue, unlike Insert's 0, so
            // callers comparing results must handle the two sentinels separately.
            try
            {
                if (PaperInfo != null)
                {
                    List<CLS_FieldValues> lstPaperVals = new List<CLS_FieldValues>();
                    lstPaperVals.Add(new CLS_FieldValues("DocumentCode", PaperInfo.DocumentCode, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("ReceptionDate", PaperInfo.ReceptionDate.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    lstPaperVals.Add(new CLS_FieldValues("BatchNumber", PaperInfo.BatchNumber.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("CompanyCode", PaperInfo.CompanyCode, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CompanyName", PaperInfo.CompanyName, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CompanyRFC", PaperInfo.CompanyRFC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CustomerNumber", PaperInfo.CustomerNumber, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CustomerName", PaperInfo.CustomerName, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CustomerRFC", PaperInfo.CustomerRFC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("VendorNumber", PaperInfo.VendorNumber, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("VendorName", PaperInfo.VendorName, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("VendorRFC", PaperInfo.VendorRFC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiDocumentType", PaperInfo.CfdiDocumentType, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiUUID", PaperInfo.CfdiUUID, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiMontoTotal", PaperInfo.CfdiMontoTotal.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiMoneda", PaperInfo.CfdiMoneda, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiTipodecambio", PaperInfo.CfdiTipodeCambio.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("fdiTaxCode", PaperInfo.CfdiTaxCode.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiPaymentTerms", PaperInfo.CfdiPaymentTerms, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));

                    lstPaperVals.Add(new CLS_FieldValues("CfdiNumRegistroSAP", PaperInfo.CfdiNumRegistroSAP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("CfdiFechaRegistroSAP", PaperInfo.CfdiFechaRegistroSAP.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentBanckName", PaperInfo.PaymentBanckName, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentUUID", PaperInfo.PaymentUUID, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentMontoTotal", PaperInfo.PaymentMontoTotal.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentMoneda", PaperInfo.PaymentMoneda, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentTipodeCambio", PaperInfo.PaymentTipodeCambio.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentNumRegistroSAP", PaperInfo.PaymentNumRegistroSAP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));
                    lstPaperVals.Add(new CLS_FieldValues("PaymentFechaRegistroSAP", PaperInfo.PaymentFechaRegistroSAP.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    // Factura must be non-null here as well; a null value throws and is rethrown
                    // by the catch below.
                    lstPaperVals.Add(new CLS_FieldValues("Factura", PaperInfo.Factura.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CHAR));

                    HeaderTableName = new CLS_MAESTRA()
                    {
                        ConnectionString = ConnectionString
                    }.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // A record deleted by Delete has a negated NUM_DOC, so an entity still
                        // holding the old positive Id refers to a key that no longer matches that
                        // row.
                        return Functions.UpdateinBook(BookName, lstPaperVals, null,PaperInfo.Id,ConnectionString);                        
                    }

                    // The int.MinValue return marks that the book has no header table, separate
                    // from the null-entity case below, which returns the same value.
                    return int.MinValue;
                }
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
                                
        /// <summary>
        /// Deletes an entity objet
        /// </summary>
        /// <param name="id">integer</param>
        /// <returns>integer</returns>
        public int Delete(int id)
        {
            // Soft-deletes by negating NUM_DOC instead of removing the row. For example,
            // Delete(42) turns NUM_DOC 42 into -42, after which GetEntityObject(42) returns null
            // because of its num_doc > 0 filter. A second Delete(42) matches nothing, and
            // Delete(-42) would turn the row back into 42. The method returns
            // SqlHelper.ExecuteNonQuery's result, or int.MinValue when the table name is empty.
            try
            {
                HeaderTableName = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                }.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // The id is formatted into the statement as an integer, and the same UPDATE
                    // both reads and writes NUM_DOC, so only rows whose current value equals the
                    // id are flipped.
                    return SqlHelper.ExecuteNonQuery(string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1};",
                        HeaderTableName, id), ConnectionString);
                }

                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }                
                
        /// <summary>
        /// Elimina todos los datos en la tabla temporal
        /// </summary>
        public int VaciarTemp()
        {
            // Removes every row of the header table, including rows soft-deleted by Delete, with
            // no filter; it returns ExecuteNonQuery's result, or int.MinValue when the table name
            // is empty.
            try
            {
                HeaderTableName = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                }.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    return SqlHelper.ExecuteNonQuery(string.Format("DELETE FROM {0};",HeaderTableName), ConnectionString);
                }

                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        
        /// <summary>
        /// Verifica si ya exiten datos UUID si existen 
        /// </summary>
        public int VerificarUUID(string CFDIUUID, string PAYMENTUUID)
        {
            // Looks for a row whose CFDIUUID and PAYMENTUUID both equal the given values.
            // isnull(col,'') makes a NULL column compare as an empty string, and a null argument
            // is turned into an empty string first, so passing null matches rows where that column
            // is NULL or empty.
            try
            {
                HeaderTableName = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                }.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Single quotes are doubled before formatting, e.g. ab'c becomes 'ab''c' in
                    // the literal. Convert.ToInt32 turns whatever scalar SqlHelper.ExecuteScalar
                    // returns for this SELECT * into the result, mapping a null scalar to 0 and
                    // throwing on a value it cannot convert.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("SELECT * FROM {0} WHERE isnull(CFDIUUID,'')='{1}' AND isnull(PAYMENTUUID,'')='{2}';",
                        HeaderTableName, (CFDIUUID ?? string.Empty).Replace("'", "''"), (PAYMENTUUID ?? string.Empty).Replace("'", "''")), ConnectionString));
                }

                // int.MinValue again means the book has no header table, separate from the 0 a
                // null scalar gives.
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Adds an index on the ReceptionDate column of the book's header table if none exists yet.
        /// With a table named T, it creates idx_T_ReceptionDate on [dbo].[T]([ReceptionDate]).
        /// Unlike the other methods, it has no try/catch and throws when the table name is empty
        /// instead of returning a sentinel.
        /// </summary>
        public int CreateMaestraB2BIndex()
        {

            HeaderTableName = new CLS_MAESTRA()
            {
                ConnectionString = ConnectionString
            }.GetHeaderTableName(BookName);

            if (!String.IsNullOrEmpty(HeaderTableName))
            {
                StringBuilder sqlCreateIndex = new StringBuilder();
                // The existence check looks only at the index name in sysindexes, so a second call
                // finds idx_T_ReceptionDate and skips creation, making repeated calls harmless.
                sqlCreateIndex.AppendLine(string.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_{1}')", HeaderTableName, "ReceptionDate"));
                // The IF on the previous line governs only this single statement, which is why the
                // batch is exactly these two lines.
                sqlCreateIndex.AppendLine(string.Format("create index [idx_{0}_{1}] ON [dbo].[{0}] ([{1}])", HeaderTableName, "ReceptionDate"));
                // The result is whatever SqlHelper.ExecuteNonQuery returns for the batch, whether
                // or not the index was actually created.
                return SqlHelper.ExecuteNonQuery(sqlCreateIndex.ToString(), ConnectionString);
            }
            else
            {
                // The message (in Spanish) names the book whose header table could not be
                // resolved, so a caller sees which BookName failed the lookup.
                throw new Exception(string.Format("No fue posible encontrar la tabla del book [{0}].", BookName));
            }
        }

    }
}
