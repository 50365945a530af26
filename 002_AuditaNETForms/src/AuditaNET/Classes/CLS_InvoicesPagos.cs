/*
 * Exports a payment-complement report for the year and month of a given date to an Excel file,
 * then opens that file. The rows come from CLS_ComplementosPagosSATBAL.GetRepSubPagosAnt, after
 * which the user is asked for a file name, with a different prompt when the result is large. An
 * empty result and any exception are both shown to the user in a message box rather than thrown.
 */
using System;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using System.Data;
using LORVAVEX.MINETRA.WinForms.Common.Classes;

namespace AuditaNET.Classes
{
    class CLS_InvoicesPagos
    {
        public void ExportToExcelLineal(DateTime FechaAlta, string rfcemisor, string Porfechapago, string VerCancelados)
        {

            try
            {
                CLS_ComplementosPagosSATBAL CompPagos = new CLS_ComplementosPagosSATBAL();

                string anio = FechaAlta.Year.ToString();
                // The month has no zero padding, so March is passed as "3", not "03".
                string mesperiod = FechaAlta.Month.ToString();

                DataTable dt = CompPagos.GetRepSubPagosAnt(anio, mesperiod, rfcemisor, Porfechapago, VerCancelados);

                if (dt != null && dt.Rows.Count > 0)
                {
                    string cFileName = "";
                    // Only more than 65000 rows uses the alternate save prompt; exactly 65000
                    // still uses the standard one.
                    if (dt.Rows.Count > 65000)
                    {
                        cFileName = CLS_Excel.AskForExcelFileNameToSave2();
                    }
                    else
                    {
                        cFileName = CLS_Excel.AskForExcelFileNameToSave();
                    }

                    if (!string.IsNullOrEmpty(cFileName))
                    {
                        LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.Save2ExcelFile(dt, cFileName);
                        LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.OpenExcelFile(cFileName);
                    }
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show("No se pudo obtener información", string.Empty,
                                    System.Windows.Forms.MessageBoxButtons.OK,
                                    System.Windows.Forms.MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                // Failures in the query, the save or the open all end here, so the method never
                // rethrows.
                System.Windows.Forms.MessageBox.Show(ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }
    }
}
