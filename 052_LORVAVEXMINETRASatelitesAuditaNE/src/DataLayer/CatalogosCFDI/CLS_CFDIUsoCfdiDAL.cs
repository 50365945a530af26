/*
 * Rebuilds the CFDI use catalog from a spreadsheet. The catalog has a header table of uses and a
 * detail table of the fiscal regime codes allowed for each use. InsertByExcelData gets the sheet
 * from GetSimpleHelpTableFromExcelFile, which tries DownloadExcelCatalogo first and falls back to
 * a copy embedded in the assembly resources. It stages header and detail rows in a book dataset,
 * linked by row_guid. Both tables are truncated and the dataset saved with Update only after every
 * row has passed validation.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using System.Net;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using System.Text.RegularExpressions;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CatalogosCFDI;
using System.IO;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CatalogosCFDI
{
    public class CLS_CFDIUsoCfdiDAL
    {
        public const string BookName = "UsoCFDISAT_ENC";
        public const string BookNameDet = "UsoCFDISAT_DET";

        /// <summary>
        /// Used both as the remote file name appended to the web folder and as the local file name
        /// under Temp.
        /// </summary>
        private const string CatalogoExcelFileName = "UsoCFDI4_0.xlsx";
        private const string CatalogosSATWebFolder = @"https://www.downloads.example/catalogosSAT/";

        public string ConnectionString { get; set; }

        public CLS_CFDIUsoCfdiDAL()
        {
            if (LORVAVEX.EVRERA.GLOBAL.CONFIG != null && !string.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
            {
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            }
        }

        /// <summary>
        /// Columns are read by position: 0 Clave, 1 Descripcion, 2 and 3 the two person-type flags,
        /// 4 the regime code list. A row with any of the first four cells empty is skipped and uses
        /// no row_guid.
        /// </summary>
        public void InsertByExcelData()
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                string HeaderTableName = maestra.GetHeaderTableName(BookName);
                string DetailTableName = maestra.GetDetailTableName(BookName);

                int BookId = new CLS_Book().GetBook(BookName).Id;
                // Rows added to this dataset are written by ds.Update only after the old table
                // contents have been truncated.
                CLS_BookDataset ds = new CLS_BookDataset(BookId, "NUM_DOC > 0", "", true);

                if (ds != null)
                {
                    DataTable HelpTable = GetSimpleHelpTableFromExcelFile();

                    if (HelpTable != null)
                    {
                        int folio_ID = 1;
                        string inconsistent = null;
                        foreach (DataRow dr in HelpTable.Rows)
                        {
                            string Clave = dr[0].ToString().Trim();
                            string Descripcion = dr[1].ToString().Trim();
                            string EsPersonaFisica = dr[2].ToString().Trim();
                            string EsPersonaMoral = dr[3].ToString().Trim();

                            if (!string.IsNullOrEmpty(Clave) && !string.IsNullOrEmpty(Descripcion) && !string.IsNullOrEmpty(EsPersonaFisica) && !string.IsNullOrEmpty(EsPersonaMoral))
                            {
                                // row_guid counts accepted rows from 1 and links each header to
                                // its detail rows through parent_row_guid. The error message below
                                // reports this count, so it identifies an accepted row, not a
                                // spreadsheet row.
                                int row_guid = folio_ID++;
                                DataRow newRowheader = ds.HeaderTable.NewRow();
                                newRowheader[CFDIUsoCfdiFieldNames.Clave] = Clave;
                                newRowheader[CFDIUsoCfdiFieldNames.Descripcion] = Descripcion;
                                newRowheader[CFDIUsoCfdiFieldNames.Fisica] = EsPersonaFisica;
                                newRowheader[CFDIUsoCfdiFieldNames.Moral] = EsPersonaMoral;
                                newRowheader[CFDIUsoCfdiFieldNames.row_guid] = row_guid;

                                ds.HeaderTable.Rows.Add(newRowheader);

                                string ClaveRegimenFiscal = dr[4].ToString().Trim();

                                // Accepts one or more three-digit codes separated by commas with
                                // optional spaces, such as "601" or "601, 603". An empty cell or
                                // "601;603" fails.
                                if (Regex.IsMatch(ClaveRegimenFiscal, @"^\d{3}(\s*[,]\s*\d{3})*$"))
                                {

                                    // Splitting "601, 603" gives "601" and " 603"; the Trim below
                                    // turns them into two detail rows, and each code also serves
                                    // as its own description.
                                    string[] ClaveRegimenFiscalList = (ClaveRegimenFiscal).Split(new char[] { ',' });

                                    foreach (string s in ClaveRegimenFiscalList)
                                    {
                                        DataRow newRowdetail = ds.DetailsTable.NewRow();
                                        string Descrip = s.Trim();
                                        newRowdetail[CFDIUsoCfdiDetFieldNames.parent_row_guid] = row_guid;
                                        newRowdetail[CFDIUsoCfdiDetFieldNames.ClaveRegimenFiscal] = Descrip;
                                        newRowdetail[CFDIUsoCfdiDetFieldNames.DescRegimenFiscal] = Descrip;
                                        ds.DetailsTable.Rows.Add(newRowdetail);
                                    }
                                }
                                else
                                {
                                    // Errors are collected rather than thrown at once, so the
                                    // final message lists every bad row.
                                    inconsistent += string.Format("Fila #{1} de la {3} ({2}) no tiene el formato{0}", Environment.NewLine, row_guid, dr[0].ToString().Trim(), "Clave Regimen Fiscal");
                                }
                            }
                        }

                        // Throwing here, before any truncate, leaves both tables with their
                        // previous contents whenever any row is bad.
                        if (!string.IsNullOrEmpty(inconsistent))
                            throw new Exception(string.Format("Hemos detectado estos problemas al importar el UsoCFDI: {0}Error en formato: 111, 222, ...{0}{1}", Environment.NewLine, inconsistent));

                        if (!string.IsNullOrEmpty(HeaderTableName))
                        {
                            SqlHelper.ExecuteNonQuery("TRUNCATE TABLE " + HeaderTableName, ConnectionString);
                        }

                        if (!string.IsNullOrEmpty(DetailTableName))
                        {
                            SqlHelper.ExecuteNonQuery("TRUNCATE TABLE " + DetailTableName, ConnectionString);
                        }

                        ds.Update();
                    }
                }
            }
            catch (Exception e)
            {
                // The message is prefixed with the name of the method where the exception arose,
                // which for the validation error above is this method.
                throw new Exception(string.Format("{0} : {1}", e.TargetSite.Name, e.Message));
            }
        }

        /// <summary>
        /// The file is written to a Temp folder under the current directory, read, and then
        /// deleted, so only the returned table remains.
        /// </summary>
        public DataTable GetSimpleHelpTableFromExcelFile()
        {
            try
            {
                string TempFolder = System.IO.Path.Combine(Environment.CurrentDirectory, "Temp");
                string CatalogoExcelFullPathFileName = System.IO.Path.Combine(TempFolder, CatalogoExcelFileName);

                if (!Directory.Exists(TempFolder))
                    Directory.CreateDirectory(TempFolder);

                // Download latest catalog
                if (!DownloadExcelCatalogo(CatalogoExcelFullPathFileName))
                    CLS_FileAccess.WriteFile(CatalogoExcelFullPathFileName, LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.UsoCFDI4_0);

                DataSet sourceds = CLS_Excel.GetExcelDataXLSX(CatalogoExcelFullPathFileName);

                if (System.IO.File.Exists(CatalogoExcelFullPathFileName))
                    System.IO.File.Delete(CatalogoExcelFullPathFileName);

                // Only the workbook's first table is used, and InsertByExcelData reads at least
                // five columns from each of its rows.
                return sourceds.Tables[0];
            }

            catch (Exception e)
            {
                throw new Exception(string.Format("{0} : {1}", e.TargetSite.Name, e.Message));
            }
        }

        /// <summary>
        /// Any exception yields false instead of propagating, which lets the caller fall back to
        /// the embedded copy.
        /// </summary>
        private bool DownloadExcelCatalogo(string ExcelFileName)
        {
            try
            {
                // Download the excel catalog
                using (WebClient Client = new WebClient())
                {
                    Client.DownloadFile(new System.Uri(string.Format(@"{0}{1}", CatalogosSATWebFolder, CatalogoExcelFileName)), ExcelFileName);
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }

}
