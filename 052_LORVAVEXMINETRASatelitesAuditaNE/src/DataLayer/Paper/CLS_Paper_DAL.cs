/*
 * Reads, writes and maintains the rows of the MaestraSAP book, whose physical table name is looked
 * up through CLS_MAESTRA.GetHeaderTableName at the start of each operation rather than kept
 * between calls. Rows map to CLS_Paper_Info through GetEntityObject, and the Insert and Update
 * overloads turn an entity or a DataRow into a list of CLS_FieldValues that goes to
 * Functions.InsertinBook or UpdateinBook. Deletion negates NUM_DOC, so most queries keep only
 * num_doc > 0, while VaciarTemp removes rows outright. Other methods relink payment-complement
 * tables from XML stored in gMaestraSAT, load spreadsheets through COM and OLE DB, and run index,
 * function and schema DDL.
 */
#region Using

using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using Excel = Microsoft.Office.Interop.Excel;
using System.Windows.Forms;
using System.Data.OleDb;
using System.IO;
using System.Text;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.EVRERA.GLOBAL;

#endregion Using

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper
{
    /// <summary>
    /// Capa de acceso a datos para el copmplemento de pagos SAP
    /// </summary>
    public class CLS_Paper_DAL
    {
        #region Propiedades

        /// <summary>
        /// Book key for every MaestraSAP operation: GetHeaderTableName turns it into the real table
        /// name, and Functions.InsertinBook and UpdateinBook receive it unchanged. The methods that
        /// work on the payment-complement books, the template book or the schema catalogue use
        /// other names or none.
        /// </summary>
        public const string BookName = "MaestraSAP";

        #endregion Propiedades

        #region Variables Privadas

        /// <summary>
        /// propiedad de cadena de conexión
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// propieda de tabla a usar en el book
        /// </summary>
        string HeaderTableName = string.Empty;

        #endregion Variables Privadas

        #region Constructor

        /// <summary>
        /// Takes the connection string from CONFIG.SystemConnectionString when that setting holds
        /// text. Otherwise ConnectionString stays null and must be assigned before calling any
        /// method that queries through it, because each one copies it into a new CLS_MAESTRA and
        /// into its SqlHelper calls.
        /// </summary>
        public CLS_Paper_DAL()
        {
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
            }
        }

        #endregion Constructor

        #region Métodos Privados

        /// <summary>
        /// Duplica las comillas simples de un valor que se incluye como literal en una sentencia SQL
        /// </summary>
        /// <param name="value">Valor a escapar</param>
        /// <returns>Valor escapado</returns>
        private static string EscapeSql(string value)
        {
            // Only single quotes are doubled, so the result is meant for text placed between
            // quotes in a SQL string: a'b becomes a''b, which SQL Server reads back as a'b. Null
            // passes through as null, and concatenation then puts nothing between the surrounding
            // quotes, giving the empty literal ''.
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// devuelve un registro del dataset
        /// </summary>
        /// <param name="row">Row del Registro</param>
        /// <returns>Complemento de pago SAP</returns>
        public CLS_Paper_Info GetEntityObject(DataRow row)
        {
            //Regresara una entidad de objeto para el book maestro SAP
            CLS_Paper_Info PaperInfo = new CLS_Paper_Info();
            // Every column named below must exist in the row's table even when its value is null,
            // because the DataRow indexer throws for an unknown column name. Any such error, or a
            // failed conversion, reaches the caller as a plain Exception that carries only the
            // original message and not the original type or stack trace.
            try
            {
                // NUM_DOC becomes Id without a sign check, so a row read by a query that lacks the
                // num_doc > 0 condition can yield a negative Id, which is the form Delete leaves
                // behind.
                if (row["NUM_DOC"] != DBNull.Value)
                {
                    PaperInfo.Id = Convert.ToInt32(row["NUM_DOC"]);
                }

                if (row["DocumentCode"] != DBNull.Value)
                {
                    PaperInfo.DocumentCode = row["DocumentCode"].ToString();
                }

                // Dates follow a three-way rule. DBNull leaves the property at whatever
                // CLS_Paper_Info starts it with. Empty text sets DateTime.MinValue. Anything else
                // goes through Convert.ToDateTime with the current culture, so text that the
                // culture cannot parse throws and aborts the whole mapping.
                if (row["ReceptionDate"] != DBNull.Value)
                {
                    if (!string.IsNullOrEmpty(row["ReceptionDate"].ToString()))
                    {
                        PaperInfo.ReceptionDate = Convert.ToDateTime(row["ReceptionDate"]);
                    }
                    else
                    {
                        PaperInfo.ReceptionDate = DateTime.MinValue;
                    }
                }

                // Convert.ToInt32 rounds a numeric value that has decimals to the nearest integer,
                // with ties going to the even one, so 2.5 gives 2 and 3.5 gives 4. Text must be an
                // integer or it throws.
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

                // Amounts are parsed from their string form with decimal.Parse, which reads
                // separators by the current culture. The text the database value produces and the
                // parsing culture must therefore agree, and non-numeric text throws.
                if (row["CfdiMontoTotal"] != DBNull.Value)
                {
                    PaperInfo.CfdiMontoTotal = decimal.Parse(row["CfdiMontoTotal"].ToString());
                }

                if (row["CfdiMoneda"] != DBNull.Value)
                {
                    PaperInfo.CfdiMoneda = row["CfdiMoneda"].ToString();
                }

                if (row["CfdiTipodecambio"] != DBNull.Value)
                {
                    PaperInfo.CfdiTipodeCambio = decimal.Parse(row["CfdiTipodecambio"].ToString());
                }

                // The source column is spelled fdiTaxCode here and in both Insert and both Update
                // overloads, while the entity property is CfdiTaxCode. Renaming the column means
                // changing all five places together.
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

                if (row["CfdiFechaRegistroSAP"] != DBNull.Value)
                {
                    if (!string.IsNullOrEmpty(row["CfdiFechaRegistroSAP"].ToString()))
                    {
                        PaperInfo.CfdiFechaRegistroSAP = Convert.ToDateTime(row["CfdiFechaRegistroSAP"]);
                    }
                    else
                    {
                        PaperInfo.CfdiFechaRegistroSAP = DateTime.MinValue;
                    }
                }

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
                    PaperInfo.PaymentMontoTotal = decimal.Parse(row["PaymentMontoTotal"].ToString());
                }

                if (row["PaymentMoneda"] != DBNull.Value)
                {
                    PaperInfo.PaymentMoneda = row["PaymentMoneda"].ToString();
                }

                if (row["PaymentTipodeCambio"] != DBNull.Value)
                {
                    PaperInfo.PaymentTipodeCambio = decimal.Parse(row["PaymentTipodeCambio"].ToString());
                }

                if (row["PaymentNumRegistroSAP"] != DBNull.Value)
                {
                    PaperInfo.PaymentNumRegistroSAP = row["PaymentNumRegistroSAP"].ToString();
                }

                if (row["PaymentFechaRegistroSAP"] != DBNull.Value)
                {
                    if (!string.IsNullOrEmpty(row["PaymentFechaRegistroSAP"].ToString()))
                    {
                        PaperInfo.PaymentFechaRegistroSAP = Convert.ToDateTime(row["PaymentFechaRegistroSAP"]);
                    }
                    else
                    {
                        PaperInfo.PaymentFechaRegistroSAP = DateTime.MinValue;
                    }
                }

                if (row["ProfitCenter"] != DBNull.Value)
                {
                    PaperInfo.ProfitCenter = row["ProfitCenter"].ToString();
                }

                if (row["InvoiceDocNum"] != DBNull.Value)
                {
                    PaperInfo.InvoiceDocNum = row["InvoiceDocNum"].ToString();
                }

                if (row["MotivoCambio"] != DBNull.Value)
                {
                    PaperInfo.MotivoCambio = row["MotivoCambio"].ToString();
                }
                // Columns whose value is DBNull are skipped. The returned entity keeps its initial
                // values for them rather than receiving null or zero.
                return PaperInfo;
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        #endregion Métodos Privados

        #region Métodos Públicos

        /// <summary>
        /// Loads one live record by NUM_DOC. The book table is resolved, and the first row of the
        /// query is mapped through GetEntityObject(DataRow). Null is returned when the table name
        /// is empty or no positive row matches, so callers must test for null rather than for an
        /// empty entity.
        /// </summary>
        public CLS_Paper_Info GetEntityObject(int id)
        {
            try
            {
                var records = new CLS_Paper_Info();
                CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                var strHeaderTable = mnt.GetHeaderTableName(BookName);

                //se verifica que exista     la tabla
                if (!string.IsNullOrEmpty(strHeaderTable))
                {
                    // For id 15 the text becomes select * from <table> where (num_doc >0) and
                    // (num_doc =15). An id of zero or less can never satisfy both conditions, so
                    // logically deleted rows, whose NUM_DOC Delete made negative, cannot be
                    // reached here.
                    var tabla = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where (num_doc >0) and (num_doc ={1})", strHeaderTable, id), ConnectionString);
                    if (tabla != null && tabla.Rows.Count > 0)
                    {
                        // Only Rows[0] is mapped; any further rows with the same NUM_DOC are
                        // ignored.
                        records = GetEntityObject(tabla.Rows[0]);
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

                return records;
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Runs the stored procedure SP_Audi_ReportesPaper with the seven filters passed through
        /// unchanged as text. The MaestraSAP table lookup only acts as a gate, returning null when
        /// the book has no table, and the table name itself is not passed to the procedure.
        /// </summary>
        public DataTable ReportePaper(string CampoFecha, string FechaInicial, string FechaFinal, string RFC, string UUID, string NumRef, string TipoReporte)
        {
            try
            {
                var records = new CLS_Paper_Info();
                CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                var strHeaderTable = mnt.GetHeaderTableName(BookName);

                //se verifica que exista     la tabla
                if (!string.IsNullOrEmpty(strHeaderTable))
                {
                    Hashtable arParms = new Hashtable();

                    #region InterfazAdicionalParameter

                    arParms.Add("@FHAINI", FechaInicial);
                    arParms.Add("@FHAFIN", FechaFinal);
                    arParms.Add("@CampoFecha", CampoFecha);
                    arParms.Add("@RFCBusqueda", RFC);
                    arParms.Add("@UUIDBusqueda", UUID);
                    arParms.Add("@NumRegistroBusqueda", NumRef);
                    arParms.Add("@Tipo", TipoReporte);

                    #endregion InterfazAdicionalParameter

                    // The procedure runs on CONFIG.SystemConnectionString, not on this instance's
                    // ConnectionString. A ConnectionString assigned after construction therefore
                    // changes the gate lookup but not the database the report is read from.
                    return SqlHelper.GetTableFromStoredProcedure("SP_Audi_ReportesPaper", arParms, CONFIG.SystemConnectionString);
                }
                else
                {
                    return null;
                }
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Runs SP_Aud_PaperComparativo02 through an exec statement whose nine arguments are quoted
        /// literals in a fixed order: the two dates, status, type, date field, include list,
        /// exclude list and the two interval bounds. Each value passes through EscapeSql first, and
        /// a null value becomes the empty literal ''.
        /// </summary>
        public DataTable ReportePaper02(string FechaInicial, string FechaFinal, string Status, string Tipo, string CampoFecha, string Incluir, string Excluir, string Inter_Ini, string Inter_Fin)
        {
            try
            {
                var records = new CLS_Paper_Info();
                CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                var strHeaderTable = mnt.GetHeaderTableName(BookName);

                //se verifica que exista     la tabla
                if (!string.IsNullOrEmpty(strHeaderTable))
                {
                    Hashtable arParms = new Hashtable();

                    #region InterfazAdicionalParameter

                    arParms.Add("@FHAINI", FechaInicial);
                    arParms.Add("@FHAFIN", FechaFinal);
                    arParms.Add("@STATUS", Status);
                    arParms.Add("@TIPO", Tipo);
                    arParms.Add("@CampoFecha", CampoFecha);
                    arParms.Add("@IncluirP", Incluir);
                    arParms.Add("@ExcluirP", Excluir);
                    arParms.Add("@IntervaloINI", Inter_Ini);
                    arParms.Add("@IntervaloFIN", Inter_Fin);

                    #endregion InterfazAdicionalParameter

                    string CadSql = string.Empty;

                    // The three branches differ only in how Incluir and Excluir are quoted. When
                    // both are empty, every argument is a plain literal. When Incluir has text,
                    // only Incluir is wrapped in an extra pair of quotes and Excluir stays plain,
                    // even if it also has text. Only when Incluir is empty and Excluir has text
                    // does Excluir get the extra quotes.
                    if (string.IsNullOrEmpty(Incluir) && string.IsNullOrEmpty(Excluir))
                    {
                        CadSql = "exec SP_Aud_PaperComparativo02 '" + EscapeSql(FechaInicial) + "','" + EscapeSql(FechaFinal) + "','" + EscapeSql(Status) + "','" + EscapeSql(Tipo) + "','" + EscapeSql(CampoFecha) + "','" + EscapeSql(Incluir) + "','" + EscapeSql(Excluir) + "','" + EscapeSql(Inter_Ini) + "','" + EscapeSql(Inter_Fin) + "'";
                    }
                    else if (!string.IsNullOrEmpty(Incluir))
                    {
                        // Tracing Incluir = 10,20: the pieces ',''' then 10,20 then ''',' produce
                        // the argument '''10,20''', which SQL Server reads as the string '10,20'
                        // with its quotes included.
                        CadSql = "exec SP_Aud_PaperComparativo02 '" + EscapeSql(FechaInicial) + "','" + EscapeSql(FechaFinal) + "','" + EscapeSql(Status) + "','" + EscapeSql(Tipo) + "','" + EscapeSql(CampoFecha) + "','''" + EscapeSql(Incluir) + "''','" + EscapeSql(Excluir) + "','" + EscapeSql(Inter_Ini) + "','" + EscapeSql(Inter_Fin) + "'";
                    }
                    else if (!string.IsNullOrEmpty(Excluir))
                    {
                        CadSql = "exec SP_Aud_PaperComparativo02 '" + EscapeSql(FechaInicial) + "','" + EscapeSql(FechaFinal) + "','" + EscapeSql(Status) + "','" + EscapeSql(Tipo) + "','" + EscapeSql(CampoFecha) + "','" + EscapeSql(Incluir) + "','''" + EscapeSql(Excluir) + "''','" + EscapeSql(Inter_Ini) + "','" + EscapeSql(Inter_Fin) + "'";
                    }

                    // The three conditions cover every combination of empty and non-empty Incluir
                    // and Excluir, so CadSql is always set by one of them before it runs. Like
                    // ReportePaper, it runs on CONFIG.SystemConnectionString rather than on
                    // ConnectionString.
                    return SqlHelper.ExecuteDatatable(CadSql, CONFIG.SystemConnectionString, 200000);
                }
                else
                {
                    return null;
                }
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Inserta un registor en la maestra del book correspondiente.
        /// </summary>
        /// <param name="PaperInfo">Entidad de los datos de Paper</param>
        /// <returns>ID generado automáticamente.</returns>

        public int Insert(CLS_Paper_Info PaperInfo)
        {
            try
            {
                // Maps the entity to column-value pairs and inserts them. With a null entity, or
                // with no table for the book, nothing is written and 0 is returned.
                if (PaperInfo != null)
                {
                    //Lista de campos/valores para insertar en la N maestra
                    List<CLS_FieldValues> fieldValList = new List<CLS_FieldValues>();
                    // The list holds 31 pairs, one per mapped column, and each value travels as a
                    // string tagged with a ModEnums.FieldType. Integer and decimal properties
                    // alike are tagged DOUBLE, and the column order matches the three other
                    // overloads that build the same list.
                    fieldValList.Add(new CLS_FieldValues("DocumentCode", PaperInfo.DocumentCode, ModEnums.FieldType.STRING));
                    // DateTime.ToString() formats with the current culture and includes the time.
                    // A date that GetEntityObject left at DateTime.MinValue is therefore sent as
                    // text for year 1 rather than as an empty value.
                    fieldValList.Add(new CLS_FieldValues("ReceptionDate", PaperInfo.ReceptionDate.ToString(), ModEnums.FieldType.Date));
                    fieldValList.Add(new CLS_FieldValues("BatchNumber", PaperInfo.BatchNumber.ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("CompanyCode", PaperInfo.CompanyCode, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CompanyName", PaperInfo.CompanyName, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CompanyRFC", PaperInfo.CompanyRFC, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CustomerNumber", PaperInfo.CustomerNumber, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CustomerName", PaperInfo.CustomerName, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CustomerRFC", PaperInfo.CustomerRFC, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("VendorNumber", PaperInfo.VendorNumber, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("VendorName", PaperInfo.VendorName, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("VendorRFC", PaperInfo.VendorRFC, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiDocumentType", PaperInfo.CfdiDocumentType, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiUUID", PaperInfo.CfdiUUID, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiMontoTotal", PaperInfo.CfdiMontoTotal.ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("CfdiMoneda", PaperInfo.CfdiMoneda, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiTipodecambio", PaperInfo.CfdiTipodeCambio.ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("fdiTaxCode", PaperInfo.CfdiTaxCode.ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("CfdiPaymentTerms", PaperInfo.CfdiPaymentTerms, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiNumRegistroSAP", PaperInfo.CfdiNumRegistroSAP, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiFechaRegistroSAP", PaperInfo.CfdiFechaRegistroSAP.ToString(), ModEnums.FieldType.Date));
                    fieldValList.Add(new CLS_FieldValues("PaymentBanckName", PaperInfo.PaymentBanckName, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentUUID", PaperInfo.PaymentUUID, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentMontoTotal", PaperInfo.PaymentMontoTotal.ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("PaymentMoneda", PaperInfo.PaymentMoneda, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentTipodeCambio", PaperInfo.PaymentTipodeCambio.ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("PaymentNumRegistroSAP", PaperInfo.PaymentNumRegistroSAP, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentFechaRegistroSAP", PaperInfo.PaymentFechaRegistroSAP.ToString(), ModEnums.FieldType.Date));
                    // The string fields above go in as they are and may be null. ProfitCenter,
                    // InvoiceDocNum and MotivoCambio, however, are passed through ToString(), so a
                    // null in any of these three throws NullReferenceException. The catch turns it
                    // into a plain Exception, and no row is inserted.
                    fieldValList.Add(new CLS_FieldValues("ProfitCenter", PaperInfo.ProfitCenter.ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("InvoiceDocNum", PaperInfo.InvoiceDocNum.ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("MotivoCambio", PaperInfo.MotivoCambio.ToString(), ModEnums.FieldType.STRING));
                    //se agrega la conexión del producto, si no trae el parametor se te devolverá el de el book se te vaya a insertar
                    CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales
                    // The resolved name is stored in the shared HeaderTableName field. Every
                    // method that reads this field assigns it first within the same call, so no
                    // value carries over from an earlier call on the same instance.
                    HeaderTableName = mnt.GetHeaderTableName(BookName);

                    //se verifica que exista la tabla
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // The third argument is null, and the last one is ConnectionString, the
                        // same one used for the table lookup. The helper's return value is passed
                        // back unchanged; the summary above describes it as the generated ID.
                        return Functions.InsertinBook(BookName, fieldValList, null, ConnectionString);
                    }
                }
                return 0;
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Insertar un registro a partir de un Datarow
        /// </summary>
        /// <param name="nRow"></param>
        /// <returns></returns>
        public int Insert(DataRow nRow)
        {
            try
            {
                // Same mapping as the entity overload, but read straight from a DataRow. Every
                // value is the column's ToString(), so DBNull becomes an empty string and numbers
                // and dates keep whatever text their type produces under the current culture. A
                // row that lacks any of the 31 column names throws before anything is written.
                if (nRow != null)
                {
                    //Lista de campos/valores para insertar en la tabla de complementos de pago
                    List<CLS_FieldValues> fieldValList = new List<CLS_FieldValues>();
                    fieldValList.Add(new CLS_FieldValues("DocumentCode", nRow["DocumentCode"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("ReceptionDate", nRow["ReceptionDate"].ToString(), ModEnums.FieldType.Date));
                    fieldValList.Add(new CLS_FieldValues("BatchNumber", nRow["BatchNumber"].ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("CompanyCode", nRow["CompanyCode"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CompanyName", nRow["CompanyName"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CompanyRFC", nRow["CompanyRFC"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CustomerNumber", nRow["CustomerNumber"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CustomerName", nRow["CustomerName"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CustomerRFC", nRow["CustomerRFC"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("VendorNumber", nRow["VendorNumber"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("VendorName", nRow["VendorName"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("VendorRFC", nRow["VendorRFC"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiDocumentType", nRow["CfdiDocumentType"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiUUID", nRow["CfdiUUID"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiMontoTotal", nRow["CfdiMontoTotal"].ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("CfdiMoneda", nRow["CfdiMoneda"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiTipodecambio", nRow["CfdiTipodecambio"].ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("fdiTaxCode", nRow["fdiTaxCode"].ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("CfdiPaymentTerms", nRow["CfdiPaymentTerms"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiNumRegistroSAP", nRow["CfdiNumRegistroSAP"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiFechaRegistroSAP", nRow["CfdiFechaRegistroSAP"].ToString(), ModEnums.FieldType.Date));
                    fieldValList.Add(new CLS_FieldValues("PaymentBanckName", nRow["PaymentBanckName"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentUUID", nRow["PaymentUUID"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentMontoTotal", nRow["PaymentMontoTotal"].ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("PaymentMoneda", nRow["PaymentMoneda"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentTipodeCambio", nRow["PaymentTipodeCambio"].ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("PaymentNumRegistroSAP", nRow["PaymentNumRegistroSAP"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentFechaRegistroSAP", nRow["PaymentFechaRegistroSAP"].ToString(), ModEnums.FieldType.Date));
                    fieldValList.Add(new CLS_FieldValues("ProfitCenter", nRow["ProfitCenter"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("InvoiceDocNum", nRow["InvoiceDocNum"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("MotivoCambio", nRow["MotivoCambio"].ToString(), ModEnums.FieldType.STRING));
                    //se agrega la conexión del producto, si no trae el parametor se te devolverá el de el book se te vaya a insertar
                    CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales
                    HeaderTableName = mnt.GetHeaderTableName(BookName);

                    //se verifica que exista la tabla
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        return Functions.InsertinBook(BookName, fieldValList, null, ConnectionString);
                    }
                }
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
            // Reached when nRow is null or the book has no table; this overload reports both cases
            // as 0.
            return 0;
        }

        /// <summary>
        /// actualiza un registro de la 256
        /// </summary>
        /// <param name="PaperInfo">datos para reemplazar en el registro</param>
        /// <returns>el numero de registros actualizados.</returns>
        public int Update(CLS_Paper_Info PaperInfo)
        {
            try
            {
                // Overwrites all 31 mapped columns of the record whose number is PaperInfo.Id.
                // Nothing is updated partially, so a property left at its default replaces what
                // the database held.
                if (PaperInfo != null)
                {
                    //Lista de campos/valores para insertar en la N maestra
                    List<CLS_FieldValues> fieldValList = new List<CLS_FieldValues>();
                    fieldValList.Add(new CLS_FieldValues("DocumentCode", PaperInfo.DocumentCode, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("ReceptionDate", PaperInfo.ReceptionDate.ToString(), ModEnums.FieldType.Date));
                    fieldValList.Add(new CLS_FieldValues("BatchNumber", PaperInfo.BatchNumber.ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("CompanyCode", PaperInfo.CompanyCode, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CompanyName", PaperInfo.CompanyName, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CompanyRFC", PaperInfo.CompanyRFC, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CustomerNumber", PaperInfo.CustomerNumber, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CustomerName", PaperInfo.CustomerName, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CustomerRFC", PaperInfo.CustomerRFC, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("VendorNumber", PaperInfo.VendorNumber, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("VendorName", PaperInfo.VendorName, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("VendorRFC", PaperInfo.VendorRFC, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiDocumentType", PaperInfo.CfdiDocumentType, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiUUID", PaperInfo.CfdiUUID, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiMontoTotal", PaperInfo.CfdiMontoTotal.ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("CfdiMoneda", PaperInfo.CfdiMoneda, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiTipodecambio", PaperInfo.CfdiTipodeCambio.ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("fdiTaxCode", PaperInfo.CfdiTaxCode.ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("CfdiPaymentTerms", PaperInfo.CfdiPaymentTerms, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiNumRegistroSAP", PaperInfo.CfdiNumRegistroSAP, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiFechaRegistroSAP", PaperInfo.CfdiFechaRegistroSAP.ToString(), ModEnums.FieldType.Date));
                    fieldValList.Add(new CLS_FieldValues("PaymentBanckName", PaperInfo.PaymentBanckName, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentUUID", PaperInfo.PaymentUUID, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentMontoTotal", PaperInfo.PaymentMontoTotal.ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("PaymentMoneda", PaperInfo.PaymentMoneda, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentTipodeCambio", PaperInfo.PaymentTipodeCambio.ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("PaymentNumRegistroSAP", PaperInfo.PaymentNumRegistroSAP, ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentFechaRegistroSAP", PaperInfo.PaymentFechaRegistroSAP.ToString(), ModEnums.FieldType.Date));
                    fieldValList.Add(new CLS_FieldValues("ProfitCenter", PaperInfo.ProfitCenter.ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("InvoiceDocNum", PaperInfo.InvoiceDocNum.ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("MotivoCambio", PaperInfo.MotivoCambio.ToString(), ModEnums.FieldType.STRING));

                    CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                    HeaderTableName = mnt.GetHeaderTableName(BookName);//se obtiene el nombre de la tabla de la maestra  N del book.

                    //se verifica que exista la tabla
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // PaperInfo.Id is passed as the record key, and the null third argument
                        // matches the one Insert passes.
                        return Functions.UpdateinBook(BookName, fieldValList, null, PaperInfo.Id, ConnectionString);
                    }
                }
                // This overload signals a null entity or an unresolved table with int.MinValue.
                // Update(DataRow, int) and both Insert overloads return 0 in the same situations,
                // so callers must check the sentinel that belongs to the overload they call.
                return int.MinValue;
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// actualiza un registro de la 256
        /// </summary>
        /// <param name="nRow">datos para reemplazar en el registro</param>
        /// <param name="Id">id de el registro a acualizar</param>
        /// <returns>el numero de registros actualizados.</returns>
        public int Update(DataRow nRow,int Id)
        {
            try
            {
                // Builds the same 31 pairs from the row's column text and updates the record
                // identified by Id. The key comes from the parameter, not from any column of nRow.
                if (nRow != null)
                {
                    //Lista de campos/valores para insertar en la tabla de complementos de pago
                    List<CLS_FieldValues> fieldValList = new List<CLS_FieldValues>();
                    fieldValList.Add(new CLS_FieldValues("DocumentCode", nRow["DocumentCode"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("ReceptionDate", nRow["ReceptionDate"].ToString(), ModEnums.FieldType.Date));
                    fieldValList.Add(new CLS_FieldValues("BatchNumber", nRow["BatchNumber"].ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("CompanyCode", nRow["CompanyCode"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CompanyName", nRow["CompanyName"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CompanyRFC", nRow["CompanyRFC"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CustomerNumber", nRow["CustomerNumber"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CustomerName", nRow["CustomerName"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CustomerRFC", nRow["CustomerRFC"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("VendorNumber", nRow["VendorNumber"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("VendorName", nRow["VendorName"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("VendorRFC", nRow["VendorRFC"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiDocumentType", nRow["CfdiDocumentType"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiUUID", nRow["CfdiUUID"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiMontoTotal", nRow["CfdiMontoTotal"].ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("CfdiMoneda", nRow["CfdiMoneda"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiTipodecambio", nRow["CfdiTipodecambio"].ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("fdiTaxCode", nRow["fdiTaxCode"].ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("CfdiPaymentTerms", nRow["CfdiPaymentTerms"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiNumRegistroSAP", nRow["CfdiNumRegistroSAP"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("CfdiFechaRegistroSAP", nRow["CfdiFechaRegistroSAP"].ToString(), ModEnums.FieldType.Date));
                    fieldValList.Add(new CLS_FieldValues("PaymentBanckName", nRow["PaymentBanckName"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentUUID", nRow["PaymentUUID"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentMontoTotal", nRow["PaymentMontoTotal"].ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("PaymentMoneda", nRow["PaymentMoneda"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentTipodeCambio", nRow["PaymentTipodeCambio"].ToString(), ModEnums.FieldType.DOUBLE));
                    fieldValList.Add(new CLS_FieldValues("PaymentNumRegistroSAP", nRow["PaymentNumRegistroSAP"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("PaymentFechaRegistroSAP", nRow["PaymentFechaRegistroSAP"].ToString(), ModEnums.FieldType.Date));
                    fieldValList.Add(new CLS_FieldValues("ProfitCenter", nRow["ProfitCenter"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("InvoiceDocNum", nRow["InvoiceDocNum"].ToString(), ModEnums.FieldType.STRING));
                    fieldValList.Add(new CLS_FieldValues("MotivoCambio", nRow["MotivoCambio"].ToString(), ModEnums.FieldType.STRING));
                    //se agrega la conexión del producto, si no trae el parametor se te devolverá el de el book se te vaya a insertar
                    CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales
                    HeaderTableName = mnt.GetHeaderTableName(BookName);

                    //se verifica que exista la tabla
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        return Functions.UpdateinBook(BookName, fieldValList, null, Id, ConnectionString);
                    }
                }
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
            // Returned when nRow is null or the table name is not found.
            return 0;
        }

        /// <summary>
        /// marca un registro como eliminado volviendo negativo su NUM_DOC
        /// </summary>
        /// <param name="id">id del sat</param>
        /// <returns>numero de registros afectados.</returns>
        public int Delete(int id)
        {
            // Logical delete: the record stays in the table with its key's sign flipped, and the
            // queries in this class that filter on num_doc > 0 stop seeing it.
            try
            {
                CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                HeaderTableName = mnt.GetHeaderTableName(BookName);//se obtiene el nombre de la tabla de la maestra  N del book.

                //se verifica que exista la tabla
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // For id 42 this runs UPDATE <table> SET NUM_DOC = (NUM_DOC * -1) WHERE
                    // NUM_DOC = 42;, turning the key into -42. Calling it again with 42 affects 0
                    // rows. Calling it with -42 flips the key back to 42, because the statement
                    // does not require a positive key.
                    int nRegistrosAfectados = SqlHelper.ExecuteNonQuery(string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1};", HeaderTableName, id), ConnectionString);

                    return nRegistrosAfectados;
                }
                // int.MinValue marks an unresolved table, distinct from a result of 0 affected
                // rows.
                return int.MinValue;
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Vaciar tabla Temporal Paper SAP
        /// </summary>
        /// <returns></returns>
        public int VaciarTemp()
        {
            // Physically empties the MaestraSAP table, live and logically deleted rows alike. It
            // returns the helper's affected-row count, or int.MinValue when the table name is not
            // found.
            try
            {
                CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                HeaderTableName = mnt.GetHeaderTableName(BookName);//se obtiene el nombre de la tabla de la maestra  N del book.

                //se verifica que exista la tabla
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    int nRegistrosAfectados = SqlHelper.ExecuteNonQuery(string.Format("DELETE FROM {0};", HeaderTableName), ConnectionString);

                    return nRegistrosAfectados;
                }
                return int.MinValue;
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Verifica si el UUID ya se encuentra registrado o no.
        /// </summary>
        /// <param name="DocCode">Código de documento</param>
        /// <param name="CFDIUUID">UUID del CFDI</param>
        /// <param name="PAYMENTUUID">UUID del pago</param>
        /// <param name="CFDITotal">Monto total del CFDI</param>
        /// <param name="PaymentTotal">Monto total del pago</param>
        /// <returns></returns>
        public int VerificarUUID(string DocCode, string CFDIUUID, string PAYMENTUUID, decimal CFDITotal, decimal PaymentTotal)
        {
            // Looks for a row matching all five values. Rows with a negative NUM_DOC are included,
            // because this query has no num_doc > 0 condition.
            try
            {
                CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                HeaderTableName = mnt.GetHeaderTableName(BookName);//se obtiene el nombre de la tabla de la maestra  N del book.

                //se verifica que exista la tabla
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // ExecuteScalar takes the first column of the first row of SELECT *, so the
                    // result is whatever the table's first column holds for a match, not a count;
                    // Convert.ToInt32 turns a null result into 0. The isnull(...,'') wrappers let
                    // an empty UUID argument match NULL: an empty PAYMENTUUID matches rows whose
                    // PaymentUUID is NULL or empty. The two decimals are written with
                    // decimal.ToString() under the current culture.
                    int nRegistrosAfectados = Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("SELECT * FROM {0} WHERE isnull(CFDIUUID,'')='{1}' AND isnull(PAYMENTUUID,'')='{2}' and CFDIMontoTotal={3} and PaymentMontoTotal={4} and DocumentCode='{5}';", HeaderTableName, EscapeSql(CFDIUUID), EscapeSql(PAYMENTUUID), CFDITotal, PaymentTotal, EscapeSql(DocCode)), ConnectionString));

                    return nRegistrosAfectados;
                }
                return int.MinValue;
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Cargar Documento Excel
        /// </summary>
        /// <param name="FileName">Archivo</param>
        /// <returns></returns>
        public DataSet CargarExcel(string FileName)
        {
            // Returns the content of the workbook's last sheet as a DataSet table named after that
            // sheet. The sheet is found through a COM application object, and the data is then
            // read through OLE DB.
            String connectionString;
            string archivo = "";
            string SheetName = "";

            OleDbConnection theConnection = null;
            DataSet TheConnectionDataset = null;

            // The application object is created from a fixed CLSID and driven through dynamic
            // calls. Member names below are therefore resolved at run time: a misspelled name
            // compiles but fails when executed.
            dynamic excelapp = Activator.CreateInstance(Type.GetTypeFromCLSID(new Guid("00024500-0000-0000-C000-000000000046")));

            try
            {
                // Each pass overwrites archivo and SheetName, so after the loop they describe only
                // the last sheet in the workbook's Sheets order; a workbook with sheets A, B and C
                // is read from C alone. With no sheets, both stay empty and the OLE DB query below
                // fails.
                foreach (dynamic workSheet in excelapp.Workbooks.Open(FileName).Sheets)
                {
                    archivo = "Select * from [" + workSheet.Name + "$]";
                    SheetName = workSheet.Name;
                }
            }
            finally
            {
                // The finally block closes the open workbooks and tells the application to quit
                // even when Open throws. An exception from Open still propagates out of this
                // method, because this first block has no catch.
                excelapp.Workbooks.Close();
                excelapp.Quit();
            }
            // The file is read a second time through the ACE OLE DB provider, with its path inside
            // single quotes and Excel 12.0 as the extended properties, using the select text built
            // from the last sheet name.
            connectionString = @"provider=Microsoft.ACE.OLEDB.12.0;Data Source='" + FileName + @"';Extended Properties=Excel 12.0;";
            //Desde C# conectar con hoja de calculo nueva
            try
            {
                theConnection = new OleDbConnection(connectionString);
                theConnection.Open();
                OleDbDataAdapter dataadapter = new OleDbDataAdapter(archivo, theConnection);

                TheConnectionDataset = new DataSet();
                // Fill creates a table named after the sheet inside the new DataSet, so callers
                // can look it up by that name or by index 0.
                dataadapter.Fill(TheConnectionDataset, SheetName);
            }
            catch (Exception ex)
            {
                // Any connection or query error is shown in a message box whose caption is the
                // exception message. The method returns null if opening the connection failed,
                // because the DataSet is created only afterwards, and an empty DataSet if Fill
                // failed.
                MessageBox.Show("Error, Verificar el archivo o el nombre de la hoja", ex.Message);
            }
            finally
            {
                if (theConnection != null)
                    theConnection.Close();
            }

            return TheConnectionDataset;
        }

        /// <summary>
        /// Convertir excel a dataset.
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public DataTable ConvertToDataTable(string path)
        {
            // Reads the active sheet cell by cell. Row 1 supplies the column names, and each
            // following row becomes a DataRow of strings until a row whose first cell is empty.
            // Any exception is swallowed, so the caller gets whatever was built before the
            // failure, possibly a table with no columns.
            DataTable dt = null;
            dynamic excelApp = null;
            try
            {
                int i = 1;
                dt = new DataTable();
                DataRow row;
                excelApp = Activator.CreateInstance(Type.GetTypeFromCLSID(new Guid("00024500-0000-0000-C000-000000000046")));
                // The workbook is opened read-only, which is the third argument of Workbooks.Open,
                // so the file on disk is not changed.
                dynamic excelWorkBook = excelApp.Workbooks.Open(path, 0, true, 5, "", "", true, Excel.XlPlatform.xlWindows, "\t", false, false, 0, true, 1, 0);
                Excel.Worksheet excelWorkSheet = (Excel.Worksheet)excelWorkBook.ActiveSheet;

                int col = 1;
                // Headers are read from row 1, left to right, up to the first empty cell; headers
                // in A1 and B1 with nothing in C1 give two columns. Two equal header texts make
                // Columns.Add throw, which ends the read with columns but no rows.
                while (excelWorkSheet.Cells[i, col].Value2 != null)
                {
                    dt.Columns.Add(Convert.ToString(excelWorkSheet.Cells[i, col].Value2));//AGREGA LA COLUMNA AL DATATABLE
                    col++;
                }
                i = Convert.ToInt32(i) + 1;

                // col now points one past the last header, so cols is the column count plus one.
                // With two headers, cols is 3, and the inner loop below fills j = 1 and 2 into row
                // indexes 0 and 1.
                int cols = col;
                col = 1;
                // Only column 1 decides whether a data row exists, so a row with an empty first
                // cell ends the read even if other cells or later rows hold data. Cells are read
                // through Value2, which gives numbers and dates in their raw form before
                // Convert.ToString turns them into text.
                while (excelWorkSheet.Cells[i, col].Value2 != null)
                {
                    row = dt.NewRow();

                    for (int j = 1; j < cols; j++)//Linea para buscar la columna = cols
                    {
                        row[j - 1] = Convert.ToString(excelWorkSheet.Cells[i, j].Value2);///AGREGA LAS FILAS DE EL REGISTROS AL DATATABLE
                    }

                    dt.Rows.Add(row);
                    i = Convert.ToInt32(i) + 1;
                    col = 1;
                }
            }
            catch (Exception ex)
            {
            }
            finally
            {
                // The application is closed and told to quit whenever it was created, including
                // after a swallowed error.
                if (excelApp != null)
                {
                    excelApp.Workbooks.Close();
                    excelApp.Quit();
                }
            }

            return dt;
        }

        /// <summary>
        /// Se corrigen los problemas en la tabla de ComplementosPagosDoctoRelacionadoSAT
        /// el problema es que no siempre se genera un registro hijo por cada uno de los pagos, eso se corrige
        /// </summary>
        public void CorreccionDocRel()
        {
            // Runs the SQL script stored as the resource scr_CorreccionDuplicadosDocRel against
            // the two payment-complement tables. The script is not run as written: its placeholder
            // tokens are first swapped for the real table names.
            CLS_MAESTRA mnt = new CLS_MAESTRA();//se crea una instancia de la clase de acceso a datos generales
            string MaestraCDOC = mnt.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
            string MaestraCPSAT = mnt.GetHeaderTableName("ComplementosPagosPagoSAT");

            // Replace changes every occurrence, so any text in the script that contains DocRel
            // becomes the DoctoRelacionado table name first, and then PagosPago becomes the Pago
            // table name. The order matters only if the first table name itself contained
            // PagosPago.
            SqlHelper.ExecuteNonQuery(Core.Properties.Resources.scr_CorreccionDuplicadosDocRel.Replace("DocRel",MaestraCDOC).Replace("PagosPago",MaestraCPSAT), ConnectionString);
        }

        /// <summary>
        /// Se corrigen los problemas de duplicidad en la tabla de ComplementosPagosDoctoRelacionadoSAT
        /// el caso surge cuando un archivo xml en tiene nuevos pagos y es sobreescrito en el directorio
        /// donde se traen los archivos de sat, por lo que al insertar los nuevos pagos los anteriores ya existían
        /// por lo que se genera una duplicidad.
        /// Este proceso se realiza con posterioridad a la importacion de la información del sat..
        /// </summary>
        public void FnCorregirDuplicidadDocRel()
        {
            // Works out from the stored XML which DoctoRelacionado rows each duplicated payment
            // set should keep, and deletes the rest. The tables link as gMaestraSAT.NUM_DOC to
            // Pago.OperacionIdSAT, and Pago.NUM_DOC to DoctoRelacionado.OperacionIdSAT. An XML
            // record with more than one Pago row counts as duplicated.
            try
            {
                int j = 0;
                DataTable dtXmlComDuplis = new DataTable();
                DataTable dtDetDuplicis;
                DataTable dotR = new DataTable();
                // Working table with one row per DoctoRelacionado node matched under a Pago node:
                // column 0 the Pago row's NUM_DOC, 1 the IdDocumento, 2 the gMaestraSAT NUM_DOC, 3
                // the payment Monto, 4 the ImpPagado, and 5 the NUM_DOC of the DoctoRelacionado
                // row to keep. The columns are filled by index below, so their order must not
                // change.
                dotR.Columns.Add("ID");
                dotR.Columns.Add("UUID");
                dotR.Columns.Add("OperacionID");
                dotR.Columns.Add("Monto");
                dotR.Columns.Add("MondoDoc");
                dotR.Columns.Add("NUMDOC_D");

                CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                string strHeaderTableDOCR = mnt.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                string strHeaderTablePAGO = mnt.GetHeaderTableName("ComplementosPagosPagoSAT");
                string strHeaderTableGMST = mnt.GetHeaderTableName("gMaestraSAT");
                string strampNmbrRfrnc_DR = string.Empty;
                DataRow fila;
                DataRow[] filasEncontradas;
                // Only the Pago table name is checked here. An empty DoctoRelacionado or
                // gMaestraSAT name shows up as a SQL error that reaches the catch.
                if (!string.IsNullOrEmpty(strHeaderTablePAGO))
                {
                    // Collects the DoctoRelacionado rows whose parent Pago row belongs to a
                    // duplicated XML record. It keeps the fields used later to pick the rows to
                    // keep: NUM_DOC, parent Pago id, IdDocumentoSAT and ImpPagadoSAT.
                    var dtGMaestra = SqlHelper.ExecuteDatatable(string.Format("SELECT DR.NUM_DOC,DR.OperacionIdSAT,DR.IdDocumentoSAT,DR.ImpPagadoSAT FROM {0} DR LEFT OUTER JOIN {1} PP ON PP.NUM_DOC = DR.OperacionIdSAT WHERE PP.OperacionIdSAT  in (select OperacionIdSAT from {1} group by OperacionIdSAT having(count(OperacionIdSAT))>1)", strHeaderTableDOCR, strHeaderTablePAGO), ConnectionString);

                    // Ids of the gMaestraSAT records that have more than one Pago row. Each id
                    // drives one XML read below and later limits the scope of the delete.
                    dtXmlComDuplis = SqlHelper.ExecuteDatatable(string.Format("select OperacionIdSAT from {0} group by OperacionIdSAT having(count(OperacionIdSAT))>1", strHeaderTablePAGO), ConnectionString);
                    // All Pago rows of those records. A Pago row's NUM_DOC is later found from its
                    // MontoSAT and its record id.
                    dtDetDuplicis = SqlHelper.ExecuteDatatable(string.Format("select num_doc,MontoSAT,OperacionIdSAT from {0} where OperacionIdSAT in (select OperacionIdSAT from {0} group by OperacionIdSAT having(count(OperacionIdSAT))>1)", strHeaderTablePAGO), ConnectionString);

                    foreach (DataRow drr in dtXmlComDuplis.Rows)
                    {
                        //Recuperar archivo XML que se quedo sin Pagos
                        foreach (DataRow drrXm in SqlHelper.ExecuteDatatable(string.Format("select NUM_DOC,XmlSAT from {0} where NUM_DOC='{1}'", strHeaderTableGMST, drr["OperacionIdSAT"].ToString()), ConnectionString).Rows)
                        {
                            // The XML text is trimmed, and whitespace between tags is removed,
                            // before it is written to a temporary file for DataSet.ReadXml; for
                            // example, a closing tag, a line break with spaces, and an opening tag
                            // collapse into the two tags side by side.
                            string sValorXML = drrXm["XmlSAT"].ToString().Trim();
                            string strFileCreated = string.Empty;
                            string sClave;
                            DateTime dt = DateTime.Now;
                            // The file name uses the hour, minute and second without zero padding,
                            // so at 9:05:07 it is xmltmp957.xml. The eFactTMP folder under the
                            // current directory must already exist: this method does not create
                            // it, and StreamWriter throws when the folder is absent.
                            sClave = dt.Hour.ToString() + dt.Minute.ToString() + dt.Second.ToString();

                            //Quitar Los Espacios y saltos de linea entre un nodo XML
                            sValorXML = System.Text.RegularExpressions.Regex.Replace(sValorXML, @">\s+<", "><");

                            System.IO.StreamWriter obj = new System.IO.StreamWriter(System.IO.Path.Combine(Environment.CurrentDirectory + "\\eFactTMP\\", string.Format("{0}{1}.xml", "xmltmp", sClave)));
                            obj.Write(sValorXML);
                            obj.Close();

                            strFileCreated = System.IO.Path.Combine(Environment.CurrentDirectory + "\\eFactTMP\\", string.Format("{0}{1}.xml", "xmltmp", sClave));

                            var dsDatosXML = new DataSet();
                            // ReadXml infers one table per repeated element, such as Pago and
                            // DoctoRelacionado. The matching below pairs each DoctoRelacionado row
                            // with its Pago through the Pago_id column of both tables.
                            dsDatosXML.ReadXml(strFileCreated);

                            // j counts the DoctoRelacionado rows already added for the current
                            // Pago node, and it is reset for each XML and for each Pago.
                            j = 0;
                            if (dsDatosXML != null && dsDatosXML.Tables.Contains("Pago") && dsDatosXML.Tables["Pago"].Rows.Count > 0)
                            {
                                foreach (DataRow drDetails in dsDatosXML.Tables["Pago"].Rows)
                                {
                                    // A new match row starts with the payment amount and the
                                    // record id. After each match is added, a blank row replaces
                                    // it, which is why the j > 0 block restores those two columns
                                    // for the second and later matches.
                                    fila = dotR.NewRow();
                                    if (dsDatosXML.Tables["Pago"].Columns.Contains("Monto"))
                                        fila[3] = drDetails["Monto"].ToString();
                                    fila[2] = drrXm["NUM_DOC"].ToString();
                                    if (dsDatosXML != null && dsDatosXML.Tables.Contains("DoctoRelacionado") && dsDatosXML.Tables["DoctoRelacionado"].Rows.Count > 0)
                                    {
                                        foreach (DataRow drr_DR in dsDatosXML.Tables["DoctoRelacionado"].Rows)
                                        {
                                            // When j > 0, the blank row created after the previous
                                            // match lacks columns 2 and 3. They are restored here
                                            // only when the DoctoRelacionado row belongs to the
                                            // current Pago.
                                            if (j > 0)
                                            {
                                                if (drDetails["Pago_id"].ToString() == drr_DR["Pago_id"].ToString())
                                                {
                                                    fila[2] = drrXm["NUM_DOC"].ToString();
                                                    fila[3] = drDetails["Monto"].ToString();
                                                }
                                            }
                                            if (dsDatosXML.Tables["DoctoRelacionado"].Columns.Contains("IdDocumento"))
                                            {
                                                if (drDetails["Pago_id"].ToString() == drr_DR["Pago_id"].ToString())
                                                    fila[1] = drr_DR["IdDocumento"].ToString();
                                            }

                                            if (dsDatosXML.Tables["DoctoRelacionado"].Columns.Contains("ImpPagado"))
                                            {
                                                if (drDetails["Pago_id"].ToString() == drr_DR["Pago_id"].ToString())
                                                {
                                                    fila[4] = drr_DR["ImpPagado"].ToString();

                                                    // Column 0 comes from the first Pago row whose
                                                    // MontoSAT and record id equal the XML amount and
                                                    // record. Column 5 then comes from the dtGMaestra
                                                    // row with the same ImpPagado, that Pago id and the
                                                    // same IdDocumento. When either lookup finds
                                                    // nothing, its column stays empty.
                                                    filasEncontradas = dtDetDuplicis.Select(string.Format("MontoSAT='{0}' and OperacionIdSAT='{1}'", drDetails["Monto"].ToString(), drrXm["NUM_DOC"].ToString()));
                                                    if (filasEncontradas.Length > 0)
                                                        fila[0] = filasEncontradas[0][0].ToString();

                                                    //Buscar el Id de ComplementosPagosDoctoRelacionadoSAT - MAESTRA
                                                    filasEncontradas = dtGMaestra.Select(string.Format("ImpPagadoSAT='{0}' and OperacionIdSAT='{1}' and IdDocumentoSAT='{2}'", drr_DR["ImpPagado"].ToString(), fila[0].ToString(),drr_DR["IdDocumento"].ToString()));
                                                    if (filasEncontradas.Length > 0)
                                                        fila[5] = filasEncontradas[0][0].ToString();

                                                }
                                            }
                                            // A match row is added only for DoctoRelacionado nodes
                                            // of the current Pago, so a Pago node without related
                                            // documents contributes nothing.
                                            if (drDetails["Pago_id"].ToString() == drr_DR["Pago_id"].ToString())
                                            {
                                                dotR.Rows.Add(fila);
                                                fila = dotR.NewRow();
                                                j++;
                                            }
                                        }
                                    }
                                    j = 0;
                                }
                            }

                            // The temporary file is removed once its XML has been loaded into the
                            // DataSet.
                            File.Delete(strFileCreated);
                        }
                    }
                    string strampsReferencias = string.Empty;
                    j = 0;
                    // Builds a comma-separated list of the duplicated record ids, such as 10,12,
                    // skipping empty values. This list limits the delete to those records.
                    foreach (DataRow drr in dtXmlComDuplis.Rows)
                    {
                        if (string.IsNullOrEmpty(strampNmbrRfrnc_DR))
                        {
                            if (!string.IsNullOrEmpty(drr[0].ToString()))
                                strampNmbrRfrnc_DR = drr[0].ToString();
                        }
                        else
                        {
                            if (!string.IsNullOrEmpty(drr[0].ToString()))
                                strampNmbrRfrnc_DR = strampNmbrRfrnc_DR + "," + drr[0].ToString();
                        }
                    }
                    // Builds the list of DoctoRelacionado ids to keep from column 5, such as
                    // 501,503. Rows where no match was found add nothing.
                    foreach (DataRow drr in dotR.Rows)
                    {
                        if (string.IsNullOrEmpty(strampsReferencias))
                        {
                            if (!string.IsNullOrEmpty(drr[5].ToString()))
                                strampsReferencias = drr[5].ToString();
                        }
                        else
                        {
                            if (!string.IsNullOrEmpty(drr[5].ToString()))
                                strampsReferencias = strampsReferencias + "," + drr[5].ToString();
                        }
                    }
                    // The delete runs only when both lists have entries, so nothing is removed if
                    // no DoctoRelacionado row could be matched. Otherwise, with ids 10,12 and
                    // 501,503, every DoctoRelacionado row whose Pago row carries OperacionIdSAT 10
                    // or 12 is deleted outright, except rows 501 and 503; it is removed, not
                    // negated.
                    if (!string.IsNullOrEmpty(strampsReferencias) && !string.IsNullOrEmpty(strampNmbrRfrnc_DR))
                    {
                        //Se borraran los que no hayan salido en el dtdoctrel; se cruza doctre con doc principal

                        SqlHelper.ExecuteScalar(string.Format("DELETE FROM {0} WHERE NUM_DOC IN (", strHeaderTableDOCR) +
                                                string.Format("SELECT DC.NUM_DOC from {0} DC LEFT OUTER JOIN {1} PP ", strHeaderTableDOCR, strHeaderTablePAGO) +
                        string.Format("ON PP.NUM_DOC=DC.OperacionIdSAT WHERE PP.OperacionIdSAT IN ({0}) AND DC.NUM_DOC NOT IN ({1}))", strampNmbrRfrnc_DR, strampsReferencias), ConnectionString);

                    }
                }
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Obtiene las plantillas registradas en el book indicado
        /// </summary>
        /// <returns>Tabla con las plantillas</returns>
        public DataTable GetTempletePaper(string BookNameTempletes)
        {
            // Returns the live rows of the book named by BookNameTempletes with the nine template
            // columns. When that book has no table, it returns the empty DataTable created here.
            DataTable strTable = new DataTable();

            try
            {
                CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                HeaderTableName = mnt.GetHeaderTableName(BookNameTempletes);

                //se verifica que exista la tabla
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Only rows with NUM_DOC > 0 are returned, so templates removed by negating
                    // their key are left out.
                    strTable = SqlHelper.ExecuteDatatable(string.Format("SELECT NUM_DOC,name,EmailSender,DisplayName,Subject,Body,ProgramSec,IdSec,SendViaWebService FROM {0} where NUM_DOC>0;", HeaderTableName), ConnectionString);

                    return strTable;
                }
                else
                {
                    return strTable;
                }
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Eliminar Paper SAP por intervalos de Fecha - campo CfdiFechaRegistroSAP
        /// </summary>
        /// <param name="FechaInicial">Fecha Inicial</param>
        /// <param name="FechaFinal">Fecha Final</param>
        /// <param name="DocumentoCode">Documento Code=AP, AR o ZR</param>
        public int EliminarSAPbyIntervalosDocumentCode(string FechaInicial, string FechaFinal, string DocumentoCode)
        {
            // Logically deletes, by negating NUM_DOC, every live row of one DocumentCode whose
            // CfdiFechaRegistroSAP lies between the two dates; BETWEEN includes both ends, and the
            // date text is compared as SQL Server converts it. Returns the affected count, or 0
            // when the table is unresolved, whereas Delete returns int.MinValue in that case.
            try
            {
                CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                HeaderTableName = mnt.GetHeaderTableName(BookName);

                //se verifica que exista la tabla
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // The inner select is limited to num_doc > 0, so a second call over the same
                    // range does not flip rows that are already negated back to positive.
                    return SqlHelper.ExecuteNonQuery(string.Format("UPDATE {0} SET NUM_DOC= (NUM_DOC *-1) WHERE " +
                                                                " NUM_DOC IN (select NUM_DOC from {0} where (num_doc >0) AND DocumentCode ='{3}' and  CfdiFechaRegistroSAP BETWEEN '{1}' and '{2}')", HeaderTableName, EscapeSql(FechaInicial), EscapeSql(FechaFinal), EscapeSql(DocumentoCode)), ConnectionString);
                }

                return 0;
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Obtiene los registros SAP de un código de documento en un intervalo de fechas - campo CfdiFechaRegistroSAP
        /// </summary>
        /// <returns>Tabla con los registros encontrados</returns>
        public DataTable GetSAPbyIntervalosDocumentCode(string FechaInicial, string FechaFinal, string DocumentoCode)
        {
            // Lists the live rows of one DocumentCode in a date range, with a signed amount and a
            // single pair of RFC and name columns. Returns an empty DataTable when the table is
            // unresolved.
            DataTable strTable = new DataTable();
            string strValores = string.Empty;
            try
            {
                CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                HeaderTableName = mnt.GetHeaderTableName(BookName);

                //se verifica que exista la tabla
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // The ZR query takes CustomerRFC when it is not empty and CustomerName when it
                    // is not empty, each tested on its own, and otherwise falls back to the
                    // vendor's values. The other query takes the customer's RFC and name for AR
                    // and the vendor's for any other code.
                    if (DocumentoCode != "ZR")
                    {
                        // Sign rule for CfdiMontoTotal: it is negated for KG documents under AP or
                        // ZR and for DG documents under AR or ZR, and kept otherwise. An AP row of
                        // type KG with 1500 yields -1500, an AR row of type KG keeps 1500, and a
                        // ZR row of either type is negated.
                        strValores = string.Format("select DocumentCode,CompanyRFC,CompanyName,case when ((DocumentCode = 'AR')) then CustomerRFC else vendorRFC end as RFC,case when ((DocumentCode = 'AR')) then CustomerName else Vendorname end as Nombre,CfdiUUID,case when ((DocumentCode='AP')OR(DocumentCode='ZR')) AND CFDIDocumentType='KG' then (CfdiMontoTotal * -1) when ((DocumentCode='AR')OR(DocumentCode='ZR')) AND CFDIDocumentType='DG' then (CfdiMontoTotal * -1) else CfdiMontoTotal end CfdiMontoTotal ,CfdiMoneda,CfdiTipodecambio,CfdiNumRegistroSAP,CfdiFechaRegistroSAP from {1} where (num_doc >0) AND DocumentCode ='{0}' and  CfdiFechaRegistroSAP BETWEEN '{2}' and '{3}'", EscapeSql(DocumentoCode), HeaderTableName, EscapeSql(FechaInicial), EscapeSql(FechaFinal));
                    }
                    else
                    {
                        strValores = string.Format("select DocumentCode,CompanyRFC,CompanyName,case when ((DocumentCode = 'ZR')and(isnull(CustomerRFC,'') <> '')) then CustomerRFC else vendorRFC end as RFC,case when ((DocumentCode = 'ZR')and(isnull(CustomerName,'') <> '')) then CustomerName else Vendorname end as Nombre,CfdiUUID,case when ((DocumentCode='AP')OR(DocumentCode='ZR')) AND CFDIDocumentType='KG' then (CfdiMontoTotal * -1) when ((DocumentCode='AR')OR(DocumentCode='ZR')) AND CFDIDocumentType='DG' then (CfdiMontoTotal * -1) else CfdiMontoTotal end CfdiMontoTotal ,CfdiMoneda,CfdiTipodecambio,CfdiNumRegistroSAP,CfdiFechaRegistroSAP from {1} where (num_doc >0) AND DocumentCode ='{0}' and  CfdiFechaRegistroSAP BETWEEN '{2}' and '{3}'", EscapeSql(DocumentoCode), HeaderTableName, EscapeSql(FechaInicial), EscapeSql(FechaFinal));
                    }

                    strTable = SqlHelper.ExecuteDatatable(strValores, ConnectionString);

                    return strTable;
                }
                else
                {
                    return strTable;
                }
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// For the payment XML records of one year and month, relinks DoctoRelacionado rows to the
        /// Pago row they belong to. Each Pago node is matched to its stored Pago row on all of its
        /// attributes, and related-document rows with identical values are pointed at that row's
        /// NUM_DOC. Every path that does not throw returns 1.
        /// </summary>
        public int CorregirDocumentosRelacionados(int yyyy, int mm)
        {
            try
            {
                DataTable dtDetalle = new DataTable();
                DataTable dtPagos;

                CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                // strHeaderTablePAGO receives the ComplementosPagosDoctoRelacionadoSAT table, and
                // strHeaderTableXML receives the ComplementosPagosPagoSAT table. The UPDATE below
                // writes to the first, and the payment lookup reads the second.
                string strHeaderTablePAGO = mnt.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                string strHeaderTableXML = mnt.GetHeaderTableName("ComplementosPagosPagoSAT");
                string strHeaderTableGMST = mnt.GetHeaderTableName("gMaestraSAT");

                // Candidates are gMaestraSAT rows typed 'pago' with a positive NUM_DOC and
                // non-empty XmlSAT. The query compares year(fha_alta) and month(fha_alta) with the
                // two integers, so mm must be between 1 and 12 for anything to match.
                dtDetalle = SqlHelper.ExecuteDatatable(string.Format("select num_doc,xmlsat from {0} where tipocomprobantesat='pago' and  year(fha_alta)={1} and month(fha_alta)={2} and num_doc>0 and isnull(XmlSAT,'')<>''",
                strHeaderTableGMST, yyyy, mm), ConnectionString);

                string strvXMLPath = string.Empty;
                if (dtDetalle.Rows.Count > 0)
                {
                    foreach (DataRow drXmlRow in dtDetalle.Rows)
                    {
                        // The eFactTMP1 folder is created on demand before each file is written
                        // and removed at the end. FnCorregirDuplicidadDocRel, by contrast, expects
                        // its eFactTMP folder to exist already.
                        if (!System.IO.Directory.Exists(System.IO.Path.Combine(Environment.CurrentDirectory + "\\eFactTMP1\\")))
                        {
                            System.IO.Directory.CreateDirectory(System.IO.Path.Combine(Environment.CurrentDirectory + "\\eFactTMP1\\"));
                        }

                        string strValorXML = drXmlRow["XmlSAT"].ToString().Trim();
                        // The file name comes from the current hour, minute and second without
                        // padding. Each record's file is written, read and deleted before the next
                        // record starts, so reusing a name within one second does not mix content.
                        strvXMLPath = System.IO.Path.Combine(Environment.CurrentDirectory + "\\eFactTMP1\\", string.Format("{0}{1}{2}{3}.xml", "xmltmp", DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second));

                        //Quitar Los Espacios y saltos de linea entre un nodo XML
                        strValorXML = System.Text.RegularExpressions.Regex.Replace(strValorXML, @">\s+<", "><");
                        StreamWriter obj = new System.IO.StreamWriter(strvXMLPath);
                        obj.Write(strValorXML);
                        obj.Close();

                        var dsDatosXML = new DataSet();

                        // ReadXml infers the Pago and DoctoRelacionado tables from the element
                        // names. An XML without a Pago element adds nothing and moves on to the
                        // next record.
                        dsDatosXML.ReadXml(strvXMLPath);

                        if (dsDatosXML != null && dsDatosXML.Tables.Contains("Pago") && dsDatosXML.Tables["Pago"].Rows.Count > 0)
                        {
                            foreach (DataRow drDetails in dsDatosXML.Tables["Pago"].Rows)
                            {
                                string strFormadePagoP = string.Empty;
                                string strMonedaP = string.Empty;
                                string strTipoCambioP = string.Empty;
                                string strMonto = string.Empty;
                                string strRfcEmisorCtaOrd = string.Empty;
                                string strNomBancoOrdExt = string.Empty;
                                string strCtaOrdenante = string.Empty;
                                string strRfcEmisorCtaBen = string.Empty;
                                string strCtaBeneficiario = string.Empty;
                                string strTipoCadPago = string.Empty;
                                string strCertPago = string.Empty;
                                string strCadPago = string.Empty;
                                // Each attribute defaults to an empty string, and FechaPago to
                                // DateTime's default value, when the node lacks it. The lookup
                                // below compares against those defaults, so a Pago node lacking an
                                // attribute matches only a stored row that holds the same empty
                                // value.
                                DateTime dtFechaPago = new DateTime();

                                if (dsDatosXML.Tables["Pago"].Columns.Contains("FormaDePagoP"))
                                    strFormadePagoP = drDetails["FormaDePagoP"].ToString();

                                if (dsDatosXML.Tables["Pago"].Columns.Contains("MonedaP"))
                                    strMonedaP = drDetails["MonedaP"].ToString();

                                if (dsDatosXML.Tables["Pago"].Columns.Contains("TipoCambioP"))
                                    strTipoCambioP = drDetails["TipoCambioP"].ToString();

                                if (dsDatosXML.Tables["Pago"].Columns.Contains("Monto"))
                                    strMonto = drDetails["Monto"].ToString();

                                if (dsDatosXML.Tables["Pago"].Columns.Contains("RfcEmisorCtaOrd"))
                                    strRfcEmisorCtaOrd = drDetails["RfcEmisorCtaOrd"].ToString();

                                if (dsDatosXML.Tables["Pago"].Columns.Contains("NomBancoOrdExt"))
                                    strNomBancoOrdExt = drDetails["NomBancoOrdExt"].ToString();

                                if (dsDatosXML.Tables["Pago"].Columns.Contains("CtaOrdenante"))
                                    strCtaOrdenante = drDetails["CtaOrdenante"].ToString();

                                if (dsDatosXML.Tables["Pago"].Columns.Contains("RfcEmisorCtaBen"))
                                    strRfcEmisorCtaBen = drDetails["RfcEmisorCtaBen"].ToString();

                                if (dsDatosXML.Tables["Pago"].Columns.Contains("CtaBeneficiario"))
                                    strCtaBeneficiario = drDetails["CtaBeneficiario"].ToString();

                                if (dsDatosXML.Tables["Pago"].Columns.Contains("TipoCadPago"))
                                    strTipoCadPago = drDetails["TipoCadPago"].ToString();

                                if (dsDatosXML.Tables["Pago"].Columns.Contains("CertPago"))
                                    strCertPago = drDetails["CertPago"].ToString();

                                if (dsDatosXML.Tables["Pago"].Columns.Contains("CadPago"))
                                    strCadPago = drDetails["CadPago"].ToString();

                                // Convert.ToDateTime parses the attribute text with the current
                                // culture. Text it cannot read throws and ends the whole run
                                // through the outer catch.
                                if (dsDatosXML.Tables["Pago"].Columns.Contains("FechaPago"))
                                    dtFechaPago = Convert.ToDateTime(drDetails["FechaPago"]);

                                //Buscar el pago registrado que corresponde al nodo Pago del XML
                                dtPagos = null;
                                // The stored Pago row must equal the node on every listed
                                // attribute and belong to this XML record through OperacionIdSat.
                                // FechaPago is written as yyyy-MM-dd H:mm:ss with an unpadded
                                // hour, so seven o'clock gives 7:05:09 after the date. The {6}
                                // slot receives string.Empty, so nothing is added between the
                                // RfcEmisorCtaOrdSAT and CtaOrdenanteSAT conditions.
                                dtPagos = SqlHelper.ExecuteDatatable(string.Format(
                                            "select num_doc from {0} where FormaDePagoPSAT='{1}' and MonedaPSAT='{2}' and TipoCambioPSAT='{3}' and" +
                                            " MontoSAT='{4}' and RfcEmisorCtaOrdSAT='{5}' {6} and CtaOrdenanteSAT='{7}' and RfcEmisorCtaBenSAT='{8}' and CtaBeneficiarioSAT='{9}' and" +
                                            " TipoCadPagoSAT='{10}' and CertPagoSAT='{11}' and CadPagoSAT='{12}' and FechaPagoSAT='{13}' AND OperacionIdSat={14}", strHeaderTableXML,
                                            EscapeSql(strFormadePagoP), EscapeSql(strMonedaP), EscapeSql(strTipoCambioP), EscapeSql(strMonto), EscapeSql(strRfcEmisorCtaOrd), string.Empty, EscapeSql(strCtaOrdenante), EscapeSql(strRfcEmisorCtaBen), EscapeSql(strCtaBeneficiario), EscapeSql(strTipoCadPago), EscapeSql(strCertPago), EscapeSql(strCadPago), dtFechaPago.ToString("yyyy-MM-dd H:mm:ss"), drXmlRow["NUM_DOC"]), ConnectionString);

                                if (dtPagos != null && dtPagos.Rows.Count > 0)
                                {
                                    // The first matching Pago row's NUM_DOC is saved as text
                                    // before dtPagos is reused for the UPDATE results, so later
                                    // reassignments do not change the id.
                                    string intIdComplementoXML = dtPagos.Rows[0][0].ToString();
                                    if (dsDatosXML != null && dsDatosXML.Tables.Contains("DoctoRelacionado") && dsDatosXML.Tables["DoctoRelacionado"].Rows.Count > 0)
                                    {
                                        // The loop walks all DoctoRelacionado nodes of the XML.
                                        // The stored rows it repoints are those equal to a node on
                                        // every attribute listed in the UPDATE.
                                        foreach (DataRow drr_DR in dsDatosXML.Tables["DoctoRelacionado"].Rows)
                                        {
                                            // The UPDATE sets OperacionIdSat to the Pago id on
                                            // DoctoRelacionado rows that equal the node on ten
                                            // attributes and do not already point at that id. Rows
                                            // that are already linked are left untouched, and a
                                            // second run changes nothing new. Absent attributes
                                            // compare as empty strings, as in the payment lookup.
                                            string strIdDocumento = string.Empty;
                                            string strSerie = string.Empty;
                                            string strFolio = string.Empty;
                                            string strMonedaDR = string.Empty;
                                            string strTipoCambioDR = string.Empty;
                                            string strMetodoDePagoDR = string.Empty;
                                            string strParcialidad = string.Empty;
                                            string strImpSaldoAnt = string.Empty;
                                            string strImpPagado = string.Empty;
                                            string strImpSaldoInsoluto = string.Empty;

                                            //Asignar la columna apuntada al nodo XML....
                                            if (dsDatosXML.Tables["DoctoRelacionado"].Columns.Contains("IdDocumento"))
                                                strIdDocumento = drr_DR["IdDocumento"].ToString();

                                            if (dsDatosXML.Tables["DoctoRelacionado"].Columns.Contains("Serie"))
                                                strSerie = drr_DR["Serie"].ToString();

                                            if (dsDatosXML.Tables["DoctoRelacionado"].Columns.Contains("Folio"))
                                                strFolio = drr_DR["Folio"].ToString();

                                            if (dsDatosXML.Tables["DoctoRelacionado"].Columns.Contains("MonedaDR"))
                                                strMonedaDR = drr_DR["MonedaDR"].ToString();

                                            if (dsDatosXML.Tables["DoctoRelacionado"].Columns.Contains("TipoCambioDR"))
                                                strTipoCambioDR = drr_DR["TipoCambioDR"].ToString();

                                            if (dsDatosXML.Tables["DoctoRelacionado"].Columns.Contains("MetodoDePagoDR"))
                                                strMetodoDePagoDR = drr_DR["MetodoDePagoDR"].ToString();

                                            if (dsDatosXML.Tables["DoctoRelacionado"].Columns.Contains("NumParcialidad"))
                                                strParcialidad = drr_DR["NumParcialidad"].ToString();

                                            if (dsDatosXML.Tables["DoctoRelacionado"].Columns.Contains("ImpSaldoAnt"))
                                                strImpSaldoAnt = drr_DR["ImpSaldoAnt"].ToString();

                                            if (dsDatosXML.Tables["DoctoRelacionado"].Columns.Contains("ImpPagado"))
                                                strImpPagado = drr_DR["ImpPagado"].ToString();

                                            if (dsDatosXML.Tables["DoctoRelacionado"].Columns.Contains("ImpSaldoInsoluto"))
                                                strImpSaldoInsoluto = drr_DR["ImpSaldoInsoluto"].ToString();

                                            //Actualizar por multiples filtors el docto relacionado que corresponda....
                                            dtPagos = SqlHelper.ExecuteDatatable(string.Format("update {0} set OperacionIdSat='{1}' where IdDocumentoSAT='{2}' and SerieSAT='{3}' and FolioSAT='{4}' and " +
                                               "MonedaDRSAT='{5}' and TipoCambioDRSAT='{6}' and MetodoDePagoDRSAT='{7}' and NumParcialidadSAT='{8}' and ImpSaldoAntSAT='{9}' and " +
                                               "ImpPagadoSAT='{10}' and ImpSaldoInsolutoSAT='{11}' and OperacionIdSAT<>{12}",
                                               strHeaderTablePAGO, intIdComplementoXML, EscapeSql(strIdDocumento), EscapeSql(strSerie), EscapeSql(strFolio), EscapeSql(strMonedaDR), EscapeSql(strTipoCambioDR), EscapeSql(strMetodoDePagoDR), EscapeSql(strParcialidad), EscapeSql(strImpSaldoAnt), EscapeSql(strImpPagado), EscapeSql(strImpSaldoInsoluto), intIdComplementoXML), ConnectionString);
                                        }
                                    }
                                }
                            }
                        }

                        // A failure to delete the temporary file is ignored, so the next record is
                        // still processed.
                        try
                        {
                            File.Delete(strvXMLPath);
                        }
                        catch (Exception ex)
                        {
                        }
                    }
                    try
                    {
                        // Directory.Delete without the recursive flag removes eFactTMP1 only when
                        // it is empty. If a file remains, the exception is caught and 1 is
                        // returned just as on success.
                        System.IO.Directory.Delete(System.IO.Path.Combine(Environment.CurrentDirectory + "\\eFactTMP1\\"));
                    }
                    catch (Exception ex)
                    {
                        return 1;
                    }
                }
                return 1;
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Crear Indices de las tablas que importa el CCD
        /// </summary>
        /// <returns></returns>
        public int CreateMaestraSAPIndex()
        {
            // Creates four single-column indexes on the MaestraSAP table, on the SAP registration
            // numbers and dates of both the CFDI and the payment. It throws, instead of returning
            // a sentinel, when the table cannot be found. No try block wraps this method, so
            // helper errors propagate unchanged.
            CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales
            HeaderTableName = mnt.GetHeaderTableName(BookName);

            //se verifica que exista la tabla
            if (!string.IsNullOrEmpty(HeaderTableName))
            {
                var stb = new StringBuilder();

                // Each IF NOT EXISTS governs only the create index line after it, so each index is
                // created independently and existing ones are skipped. Names follow
                // idx_<table>_<column>, such as idx_T1_CfdiNumRegistroSAP for a table named T1.
                // The check looks only for the name in sysindexes, whatever table carries it.
                stb.AppendLine(string.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_{1}')", HeaderTableName, "PaymentFechaRegistroSAP"));
                stb.AppendLine(string.Format("create index [idx_{0}_{1}] ON [dbo].[{0}] ([{1}])", HeaderTableName, "PaymentFechaRegistroSAP"));

                stb.AppendLine(string.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_{1}')", HeaderTableName, "PaymentNumRegistroSAP"));
                stb.AppendLine(string.Format("create index [idx_{0}_{1}] ON [dbo].[{0}] ([{1}])", HeaderTableName, "PaymentNumRegistroSAP"));

                stb.AppendLine(string.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_{1}')", HeaderTableName, "CfdiFechaRegistroSAP"));
                stb.AppendLine(string.Format("create index [idx_{0}_{1}] ON [dbo].[{0}] ([{1}])", HeaderTableName, "CfdiFechaRegistroSAP"));

                stb.AppendLine(string.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_{1}')", HeaderTableName, "CfdiNumRegistroSAP"));
                stb.AppendLine(string.Format("create index [idx_{0}_{1}] ON [dbo].[{0}] ([{1}])", HeaderTableName, "CfdiNumRegistroSAP"));

                // All eight lines run as one batch, and the helper's result for that batch is
                // returned.
                return SqlHelper.ExecuteNonQuery(stb.ToString(), ConnectionString);
            }
            else
            {
                throw new Exception(string.Format("No fue posible encontrar la tabla del book [{0}].", BookName));
            }
        }

        /// <summary>
        /// Verifica si el registro SAP ya se encuentra registrado o no.
        /// </summary>
        /// <param name="CfdiNumRegistroSAP">Número de registro SAP del CFDI</param>
        /// <param name="DocumentCode">Código de documento</param>
        /// <param name="PaymentNumRegistroSAP">Número de registro SAP del pago</param>
        /// <returns></returns>
        public int VerificarUUID(string CfdiNumRegistroSAP, string DocumentCode, string PaymentNumRegistroSAP)
        {
            // Returns the NUM_DOC of a live row whose CFDI registration number, document code and
            // payment registration number all match. It returns 0 when no row matches and
            // int.MinValue when the table is unresolved.
            try
            {
                DataTable strOperacion;
                int intOperacion = 0;

                CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                HeaderTableName = mnt.GetHeaderTableName(BookName);//se obtiene el nombre de la tabla de la maestra  N del book.

                //se verifica que exista la tabla
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    strOperacion = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE CfdiNumRegistroSAP='{1}' AND DocumentCode='{2}' and PaymentNumRegistroSAP='{3}' and num_doc>0", HeaderTableName, EscapeSql(CfdiNumRegistroSAP), EscapeSql(DocumentCode), EscapeSql(PaymentNumRegistroSAP)), ConnectionString);

                    if (strOperacion.Rows.Count > 0)
                    {
                        // With several matches, the loop keeps the last row's NUM_DOC. The query
                        // has no ORDER BY, so which row comes last depends on the order the server
                        // returns.
                        foreach (DataRow drr in strOperacion.Rows)
                        {
                            intOperacion = Convert.ToInt32(drr["NUM_DOC"]);
                        }

                        return intOperacion;
                    }
                    else
                    {
                        return 0;
                    }
                }
                return int.MinValue;
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Verifica si el Docto de pago del asiento del 39 ya se encuentra registrado o no.
        /// </summary>
        /// <param name="DoctoPago39">Documento de pago</param>
        /// <returns></returns>
        public int VerificarDoctoPago39(string DoctoPago39)
        {
            // Same pattern as the three-argument VerificarUUID, restricted to AP rows and matched
            // on PaymentNumRegistroSAP alone: it returns the last matching live NUM_DOC, 0 when
            // none matches, or int.MinValue for an unresolved table.
            try
            {
                DataTable strOperacion;
                int intOperacion = 0;

                CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                HeaderTableName = mnt.GetHeaderTableName(BookName);//se obtiene el nombre de la tabla de la maestra  N del book.

                //se verifica que exista la tabla
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    strOperacion = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE PaymentNumRegistroSAP='{1}' and DocumentCode='AP' and num_doc>0", HeaderTableName, EscapeSql(DoctoPago39)), ConnectionString);

                    if (strOperacion.Rows.Count > 0)
                    {
                        foreach (DataRow drr in strOperacion.Rows)
                        {
                            intOperacion = Convert.ToInt32(drr["NUM_DOC"]);
                        }

                        return intOperacion;
                    }
                    else
                    {
                        return 0;
                    }
                }
                return int.MinValue;
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Busca los registros AP cuyo campo indicado tenga el número de registro dado.
        /// </summary>
        /// <param name="NumRegistro">Número de registro a buscar</param>
        /// <param name="Filtro">Campo por el que se busca</param>
        /// <returns></returns>
        public DataTable SearchNumRegistroSAP(string NumRegistro, string Filtro)
        {
            // Filtro is placed in the query as a column name, without quotes or escaping, while
            // NumRegistro is an escaped literal. Filtro CfdiNumRegistroSAP with NumRegistro 5100
            // gives WHERE CfdiNumRegistroSAP='5100' and DocumentCode='AP' and num_doc>0. Filtro
            // must therefore name a column of the table. Returns null when the table is
            // unresolved.
            try
            {
                CLS_MAESTRA mnt = new CLS_MAESTRA { ConnectionString = ConnectionString };//se crea una instancia de la clase de acceso a datos generales

                HeaderTableName = mnt.GetHeaderTableName(BookName);//se obtiene el nombre de la tabla de la maestra  N del book.

                //se verifica que exista la tabla
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    return SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE {2}='{1}' and DocumentCode='AP' and num_doc>0", HeaderTableName, EscapeSql(NumRegistro), Filtro), ConnectionString);
                }
                else
                {
                    return null;
                }
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Reemplazar FUncion de Dividir Cadena
        /// </summary>
        /// <returns></returns>
        public int Alter_UTILfn_Split()
        {
            // Replaces the body of dbo.UTILfn_Split with the split routine assembled below. ALTER
            // requires the function to exist already; otherwise the server rejects the statement
            // and the error is rethrown. Returns 0 whenever the batch runs.
            try
            {
                StringBuilder str = new StringBuilder();

                str.AppendLine("ALTER function [dbo].[UTILfn_Split](@String nvarchar (max),@Delimiter nvarchar (10))");
                str.AppendLine("returns @ValueTable table ([Value] nvarchar(max), [ID] int)");
                str.AppendLine("begin");
                str.AppendLine("declare @NextString nvarchar(max)");
                str.AppendLine("declare @Pos int");
                str.AppendLine("declare @NextPos int");
                str.AppendLine("declare @CommaCheck nvarchar(1)");
                str.AppendLine("declare @Cont int");
                str.AppendLine("");
                str.AppendLine("--Initialize");
                str.AppendLine("set @NextString = ''");
                str.AppendLine("set @CommaCheck = right(@String,1) ");
                str.AppendLine("");
                str.AppendLine("--Check for trailing Comma, if not exists, INSERT");
                str.AppendLine("--if (@CommaCheck <> @Delimiter )");
                // The delimiter is always appended, because the trailing check above it is left as
                // a comment in the SQL. So a,b splits into a with ID 1 and b with ID 2, while a,b
                // with a trailing comma gains a third, empty value with ID 3.
                str.AppendLine("set @String = @String + @Delimiter");
                str.AppendLine("SET @Cont = 1");
                str.AppendLine("");
                str.AppendLine("--Get position of first Comma");
                str.AppendLine("set @Pos = charindex(@Delimiter,@String)");
                str.AppendLine("set @NextPos = 1");
                str.AppendLine("");
                str.AppendLine("--Loop while there is still a comma in the String of levels");
                // Each pass takes the text before the first delimiter as the next value, numbered
                // from 1 by @Cont, and then drops that text and one character after it. The loop
                // ends when no delimiter remains, which happens right after the appended one is
                // consumed.
                str.AppendLine("while (@Pos <>  0)  ");
                str.AppendLine("begin");
                str.AppendLine("set @NextString = substring(@String,1,@Pos - 1)");
                str.AppendLine("");
                str.AppendLine("insert into @ValueTable ( [Value], [ID]) Values (@NextString, @Cont)");
                str.AppendLine("");
                str.AppendLine("set @String = substring(@String,@Pos +1,len(@String))");
                str.AppendLine("");
                str.AppendLine("set @NextPos = @Pos");
                str.AppendLine("set @Pos  = charindex(@Delimiter,@String)");
                str.AppendLine("set @Cont = @Cont + 1");
                str.AppendLine("End");
                str.AppendLine("");
                str.AppendLine("Return");
                str.AppendLine("End");

                SqlHelper.ExecuteNonQuery(str.ToString(), ConnectionString);

                return 0;
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Distinct schemas
        /// </summary>
        /// <returns></returns>
        public DataTable getSchemaDistinct()
        {
            try
            {
                // INFORMATION_SCHEMA.TABLES lists views as well as tables. Every table or view
                // outside the dbo schema is returned, with its catalog, schema, name and type
                // columns.
                return SqlHelper.ExecuteDatatable(string.Format("SELECT *  FROM Information_Schema.Tables where TABLE_SCHEMA <>'dbo'"),ConnectionString);
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Cambiar de schema a DBO
        /// </summary>
        /// <returns></returns>
        public int Cambiar_A_dbo(string SchemaOld,string Tabla)
        {
            try
            {
                // Moves one object from SchemaOld into dbo. Both names are wrapped in brackets
                // here, so they are passed bare. The statement returns no result set, and
                // Convert.ToInt32 turns a null scalar into 0.
                return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("ALTER SCHEMA [dbo] TRANSFER [{0}].[{1}]",SchemaOld,Tabla), ConnectionString));
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        #endregion Métodos Públicos
    }
}
