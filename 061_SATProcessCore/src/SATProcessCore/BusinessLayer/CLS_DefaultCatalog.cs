using System;
using System.Data;
using System.IO;
using LORVAVEX.EVRERA.BusinessLayer;
using SATProcessCore.Properties;

namespace SATProcessCore.BusinessLayer
{
    /// <summary>
    /// Default rows of the SATProcess catalogs (statuses, actions, error codes, request routes):
    /// the spreadsheet published under AuditaNetBookDefaultUrl, or the copy built into the
    /// assembly when it cannot be downloaded.
    /// </summary>
    internal static class CLS_DefaultCatalog
    {
        public static DataTable Load(string ExcelFileName, byte[] BuiltIn)
        {
            string fullName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ExcelFileName);
            bool downloaded = false;
            using (System.Net.WebClient client = new System.Net.WebClient())
            {
                try
                {
                    client.DownloadFile(Settings.Default.AuditaNetBookDefaultUrl + ExcelFileName, fullName);
                    downloaded = true;
                }
                catch (Exception) { }
            }
            if (!downloaded)
                File.WriteAllBytes(fullName, BuiltIn);

            try
            {
                return CLS_Excel.GetExcelDataXLSX(fullName).Tables[0];
            }
            finally
            {
                try { File.Delete(fullName); } catch (Exception) { }
            }
        }
    }
}
