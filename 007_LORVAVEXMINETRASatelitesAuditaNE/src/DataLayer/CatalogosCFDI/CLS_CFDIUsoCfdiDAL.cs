/*
 * Loads the SAT CFDI use catalog from an Excel workbook into the UsoCFDISAT header/detail book.
 * GetSimpleHelpTableFromExcelFile downloads the workbook from the web catalog folder into a Temp
 * folder, falls back to a copy embedded in the resources when the download fails, and returns its
 * first sheet. InsertByExcelData turns each sheet row into a header row plus one detail row per
 * fiscal regime code. It then empties both book tables and saves the new rows. Every row is
 * validated before anything is truncated.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Data;
using System.IO;
using System.Net;
using System.Text.RegularExpressions;
using CLS_Book = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CatalogosCFDI
{
    public class CLS_CFDIUsoCfdiDAL
    {
        public const string BookName = "UsoCFDISAT_ENC";
        public const string BookNameDet = "UsoCFDISAT_DET";

        /// <summary>
        /// The same file name serves for the download URL and for the temporary local copy.
        /// </summary>
        private const string CatalogoExcelFileName = "UsoCFDI4_0.xlsx";
        private const string CatalogosSATWebFolder = "https://catalogos.example/catalogosSAT/";

        public string ConnectionString { get; set; }

        public CLS_CFDIUsoCfdiDAL()
        {
            if (GLOBAL.CONFIG != null && !string.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString))
            {
                ConnectionString = GLOBAL.CONFIG.SystemConnectionString;
            }
        }

        #region Public Methods

        /// <summary>
        /// Obtiene la información del archivo Excel del Catálogo de CFDI Uso del SAT y la sube a SQL Server con la estructura de los Books
        /// </summary>   
        public void InsertByExcelData()
        {
            try
            {
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };

                //Traemos la tabla Header y detalle y nos quedamos con el nombre de la tabla
                string headerTableName = objMaestra.GetHeaderTableName(BookName);
                // Both table names are taken from the header book and are used only to truncate
                // the tables before saving.
                string detailTableName = objMaestra.GetDetailTableName(BookName);

                CLS_Book objBook = new CLS_Book();
                CLS_BookInfo bookInfo = objBook.GetBook(BookName);
                // Opens the book's dataset filtered to NUM_DOC > 0. Its HeaderTable and
                // DetailsTable receive the new rows, and Update writes them.
                CLS_BookDataset eBookDataset = new CLS_BookDataset(bookInfo.Id, "NUM_DOC > 0", "", true);
                if (eBookDataset != null)
                {
                    //Obtenemos la información del archivo Excel y la vaceamos en un Datatable
                    DataTable excelDT = GetSimpleHelpTableFromExcelFile();
                    if (excelDT != null)
                    {
                        int row_guid = 1;
                        String dataError = null;

                        foreach (DataRow drexcelDT in excelDT.Rows)
                        {
                            string clueClaveUso = drexcelDT[0].ToString().Trim();
                            string clueDescripcion = drexcelDT[1].ToString().Trim();
                            string clueFisica = drexcelDT[2].ToString().Trim();
                            string clueMoral = drexcelDT[3].ToString().Trim();

                            // A row missing any of its first four cells is skipped without an
                            // error and uses no row_guid.
                            if (!string.IsNullOrEmpty(clueClaveUso) && 
                                !string.IsNullOrEmpty(clueDescripcion) &&
                                !string.IsNullOrEmpty(clueFisica) && 
                                !string.IsNullOrEmpty(clueMoral))
                            {

                                // row_guid starts at 1 and advances only for accepted rows. Detail
                                // rows link to their header through this value.
                                int parent_row_guid = row_guid++;

                                DataRow drHeader = eBookDataset.HeaderTable.NewRow();
                                drHeader["Clave"] = clueClaveUso;
                                drHeader["Descripcion"] = clueDescripcion;
                                drHeader["Fisica"] = clueFisica;
                                drHeader["Moral"] = clueMoral;
                                drHeader["row_guid"] = parent_row_guid;
                                eBookDataset.HeaderTable.Rows.Add(drHeader);

                                string clueRegimenesFiscales = drexcelDT[4].ToString().Trim();

                                // Accepts one or more three-digit codes separated by commas, with
                                // optional spaces: 601 and 601 , 603 match, while an empty cell or
                                // 601;603 does not.
                                if (Regex.IsMatch(clueRegimenesFiscales, @"^\d{3}(\s*[,]\s*\d{3})*$"))
                                {
                                    string[] subClues = clueRegimenesFiscales.Split(',');

                                    foreach (string clueRegimenFiscal in subClues)
                                    {
                                        //Vaceamos la información a la tabla Detalle
                                        DataRow drDetail = eBookDataset.DetailsTable.NewRow();
                                        string clueUsoCfdi = clueRegimenFiscal.Trim();
                                        drDetail["parent_row_guid"] = parent_row_guid;
                                        drDetail["ClaveRegimenFiscal"] = clueUsoCfdi;
                                        // Both detail columns receive the same trimmed code, for
                                        // example 603.
                                        drDetail["DescRegimenFiscal"] = clueUsoCfdi;
                                        eBookDataset.DetailsTable.Rows.Add(drDetail);

                                    }
                                }
                                else
                                {
                                    // Errors accumulate so that every malformed row is reported at
                                    // once, numbered by its header row_guid. Appending to the
                                    // initial null works because string concatenation treats null
                                    // as empty.
                                    dataError += string.Format("Fila #{1} de la {3} ({2}) no tiene el formato{0}", Environment.NewLine, parent_row_guid, drexcelDT[0].ToString().Trim(), "Clave Regimen Fiscal");
                                }
                            }
                        }
                        // Throwing here, before the truncates, leaves the existing catalog
                        // unchanged when any row is malformed.
                        if (!string.IsNullOrEmpty(dataError))
                            throw new Exception(string.Format("Hemos detectado estos problemas al importar el UsoCFDI: {0}Error en formato: 111, 222, ...{0}{1}", Environment.NewLine, dataError));

                        if (!string.IsNullOrEmpty(headerTableName))
                            SqlHelper.ExecuteNonQuery("TRUNCATE TABLE " + headerTableName, ConnectionString);
                        if (!string.IsNullOrEmpty(detailTableName))
                            SqlHelper.ExecuteNonQuery("TRUNCATE TABLE " + detailTableName, ConnectionString);

                        // Writes the collected header and detail rows into the tables that were
                        // just emptied.
                        eBookDataset.Update();
                    }
                }

            }
            catch (Exception ex)
            {
                // Rewraps any failure, putting the name of the method that threw in front of its
                // message.
                throw new Exception(string.Format(ex.TargetSite.Name + " : " + ex.Message));
            }
        }

        public DataTable GetSimpleHelpTableFromExcelFile()
        {
            try
            {
                // The workbook is staged in a Temp folder under the current working directory, and
                // the folder is created on first use.
                string ExcelTempFolderName = Path.Combine(Environment.CurrentDirectory, "Temp");
                string ExcelTempFilePath = Path.Combine(ExcelTempFolderName, CatalogoExcelFileName);
                if (!Directory.Exists(ExcelTempFolderName))
                    Directory.CreateDirectory(ExcelTempFolderName);
                if ((!DownloadExcelCatalogo(ExcelTempFilePath)))
                    //Proporcionamos Catalogo Interno Anterior Sino puede descargarlo/obtenerlo
                    CLS_FileAccess.WriteFile(ExcelTempFilePath, Properties.Resources.UsoCFDI4_0);
                // Reads the staged workbook. The temp copy is deleted afterwards, so each call
                // downloads or writes the file again.
                DataSet dS = CLS_Excel.GetExcelDataXLSX(ExcelTempFilePath);
                if (File.Exists(ExcelTempFilePath))
                {
                    File.Delete(ExcelTempFilePath);
                }
                // Only the first worksheet is returned.
                return dS.Tables[0];
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(ex.TargetSite.Name + " : " + ex.Message));
            }
        }

        private bool DownloadExcelCatalogo(string ExcelFileName)
        {
            try
            {
                // Create a new WebClient instance.
                using (WebClient myWebClient = new WebClient())
                {
                    // Concatenate the domain with the Web resource filename. 
                    myWebClient.DownloadFile(new Uri(string.Format("{0}{1}", CatalogosSATWebFolder, CatalogoExcelFileName)), ExcelFileName);
                }
                return true;
            }
            catch (Exception)
            {
                // Any download failure returns false, and the caller then writes the embedded
                // workbook instead.
                return false;
            }
        }
        #endregion
    }

}
