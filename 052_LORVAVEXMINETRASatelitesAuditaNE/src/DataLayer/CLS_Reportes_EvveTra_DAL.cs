/*
 * Builds the egresos report from a stored procedure whose rows with NoImpuestos = 2 are folded in
 * pairs by GetImpuestos into one header row, while both original tax values are kept in a detail
 * table. The result is a DataSet with table ENC and, when any pair was folded, table DET, which is
 * linked to ENC by IdConcepto through the Impuestos relation. GetReporteEgresos needs the
 * procedure to exist; VerifyStoreProcedureEgresos creates it from a resource script when it is
 * absent.
 */
using MinetraCore.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Collections;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public class CLS_Reportes_EvveTra_DAL
    {
        public string ConnectionString { get; set; }
        /// <summary>
        /// Procedure name used both to call the report and to check whether it exists.
        /// </summary>
        private string SPEgresos = "SP_REPORT_EGRESOS_EVVETRA";

        public CLS_Reportes_EvveTra_DAL()
        {
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
                ConnectionString = CONFIG.SystemConnectionString;
        }

        /// <summary>
        /// Dates are sent as yyyy-MM-dd text and RFC is trimmed, so a null RFC throws; null is
        /// returned when the procedure gives no rows.
        /// </summary>
        public DataSet GetReporteEgresos(DateTime FHAINI, DateTime FHAFN, string RFC)
        {
            try
            {
                Hashtable AParams = new Hashtable();
                AParams.Add("@FHAINI", FHAINI.ToString("yyyy-MM-dd"));
                AParams.Add("@FHAFN", FHAFN.ToString("yyyy-MM-dd"));
                AParams.Add("@RFC", RFC.Trim());
                DataTable dt = SqlHelper.GetTableFromStoredProcedure(SPEgresos, AParams, ConnectionString, 999);
                if (dt != null && dt.Rows.Count > 0)
                {
                    return GetImpuestos(dt);
                }
                return null;
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("GetReporteEgresos: {0}", e.Message));
            }
        }

        /// <summary>
        /// Turns the procedure's table into the ENC/DET DataSet; rows with any NoImpuestos value
        /// other than 2 pass into ENC unchanged.
        /// </summary>
        private DataSet GetImpuestos(DataTable dt)
        {
            try
            {
                if (dt != null && dt.Rows.Count > 0)
                {
                    DataSet __dt = new DataSet();
                    DataTable detalles = new DataTable();
                    DataRow[] duplicados = dt.Select("NoImpuestos=2");
                    if (duplicados != null && duplicados.Length > 0)
                    {
                        detalles.Columns.Add("Importe", typeof(double));
                        detalles.Columns.Add("TasaOCuota", typeof(double));
                        detalles.Columns.Add("Impuesto", typeof(string));
                        detalles.Columns.Add("Base", typeof(double));
                        detalles.Columns.Add("IdConcepto", typeof(decimal));
                        // Pairs are taken in the order Select returns them, index 0 with 1 and 2
                        // with 3; with an odd count the last row stays unpaired and unchanged.
                        // Both detail rows get the first row's IdConcepto so they join to the
                        // header row that survives.
                        for (int i = 0; i < duplicados.Length - 1; i += 2)
                        {
                            addRowDetails(ref detalles, duplicados[i], Convert.ToInt32(duplicados[i]["IdConcepto"]));
                            addRowDetails(ref detalles, duplicados[i + 1], Convert.ToInt32(duplicados[i]["IdConcepto"]));
                            // E.g. ImporteIVA values of 16 and 8 leave 24 on the first row; Tasa
                            // and BaseIva are summed the same way.
                            duplicados[i]["ImporteIVA"] = Convert.ToDouble(duplicados[i]["ImporteIVA"]) + Convert.ToDouble(duplicados[i + 1]["ImporteIVA"]);
                            duplicados[i]["Tasa"] = Convert.ToDouble(duplicados[i]["Tasa"]) + Convert.ToDouble(duplicados[i + 1]["Tasa"]);
                            duplicados[i]["Impuesto"] = "VARIOS";
                            duplicados[i]["BaseIva"] = Convert.ToDouble(duplicados[i]["BaseIva"]) + Convert.ToDouble(duplicados[i + 1]["BaseIva"]);
                            // Removing the second row does not disturb the loop, which indexes the
                            // array Select returned rather than dt.Rows.
                            dt.Rows.Remove(duplicados[i + 1]);
                        }
                    }
                    dt.TableName = "ENC";
                    __dt.Tables.Add(dt);
                    if (detalles != null && detalles.Rows.Count > 0)
                    {
                        detalles.TableName = "DET";
                        __dt.Tables.Add(detalles);
                        // Relations.Add with default arguments also creates constraints, so ENC's
                        // IdConcepto values must be unique; otherwise it throws and the error is
                        // rewrapped.
                        __dt.Relations.Add("Impuestos", __dt.Tables["ENC"].Columns["IdConcepto"], __dt.Tables["DET"].Columns["IdConcepto"]);
                    }
                    return __dt;
                }
                return null;
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("EiminarDuplicados: {0}", e.Message));
            }
        }

        /// <summary>
        /// Copies the tax columns by position, in the column order GetImpuestos defines: amount,
        /// rate, tax name and base, then relacion as IdConcepto.
        /// </summary>
        private void addRowDetails(ref DataTable detalles, DataRow drow, int relacion)
        {
            try
            {
                if (drow != null)
                {
                    DataRow row = detalles.NewRow();
                    row.BeginEdit();
                    row[0] = drow["ImporteIVA"];
                    row[1] = drow["Tasa"];
                    row[2] = drow["Impuesto"];
                    row[3] = drow["BaseIva"];
                    row[4] = relacion;
                    row.EndEdit();
                    detalles.Rows.Add(row);
                }
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("addRowDetails: {0}", e.Message));
            }
        }

        public void VerifyStoreProcedureEgresos()
        {
            try
            {
                System.Text.StringBuilder cmd = new System.Text.StringBuilder();
                // sysobjects is matched on name only, so any object with that name counts as
                // present; the batch returns 1 or 0, which Convert.ToBoolean reads as true or
                // false.
                cmd.AppendFormat("IF EXISTS (SELECT * FROM sysobjects WHERE name='{0}') BEGIN ", SPEgresos);
                cmd.AppendLine("SELECT 1");
                cmd.AppendLine("END");
                cmd.AppendLine("ELSE BEGIN");
                cmd.AppendLine("SELECT 0");
                cmd.AppendLine("END");
                bool item_exists = Convert.ToBoolean(SqlHelper.ExecuteScalar(cmd.ToString(), ConnectionString));
                if (!item_exists)
                {
                    // The procedure is created only when absent, so an existing procedure is never
                    // replaced by the resource script.
                    SqlHelper.ExecuteNonQuery(Properties.Resources.SP_REPORT_EGRESOS_EVVETRA.ToString(), ConnectionString);
                }
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("VerifyStoreProcedureEgresos: {0}",e.Message));
            }
        }
    }
}
