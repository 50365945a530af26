/*
 * Downloads a zipped update archive, checks and unpacks it into a configured folder, and imports
 * the unpacked files into two database tables through the data layer. It also builds field
 * templates that describe those tables. DownloadLN drives the update: it reads the general
 * configuration and logs a start event. It then downloads with retries through DownloadDescarga,
 * rewrites the structure files and alters both tables through EliminaArchivosDescargados, extracts
 * the archive, and hands each file to an import. The structure files are XML documents saved under
 * .csv names, used both to alter the tables and as the structure path of each import.
 * GetBookStructure69 and GetBookStructure69B choose a fixed or an XML-driven field list by CHK,
 * and the XML-driven builders also set the Version fields those methods copy afterwards.
 */
using Ionic.Zip;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Download;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Download;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.ValidateSettingsLN;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Download
{
    /// <summary>
    /// Clase para realizar el proceso de actualización
    /// </summary>
    public class CLS_DowloadBAL
    {
        /// <summary>
        /// Folder written by Descargar_XML_Configuracion_CHK each time it runs; it is reset there
        /// before use, so no value carries over between calls.
        /// </summary>
        private string DirTemporal;

        #region Atributos Privados
        /// <summary>
        /// Shared data-layer object used by every import, alter, drop and result call in this
        /// class; the ConnectionString property reads and writes its connection string directly, so
        /// setting the property configures this instance.
        /// </summary>
        private CLS_DownloadDAL objDataLayer = new CLS_DownloadDAL();
        /// <summary>
        /// Despite its name this holds the XML download directory taken from the configuration in
        /// DownloadLN; it is joined to file names by plain concatenation, so the configured value
        /// must end with a path separator.
        /// </summary>
        private string _connectionString = string.Empty;
        /// <summary>
        /// CSV directory from the configuration, set in DownloadLN before
        /// EliminaArchivosDescargados and the import loop use it; it is also concatenated directly
        /// with file names, so it needs a trailing separator.
        /// </summary>
        private string _dirDescargaCSV = string.Empty;
        /// <summary>
        /// Backing value for CHK: when true, GetBookStructure69 and GetBookStructure69B use the
        /// fixed field lists instead of reading the structure XML.
        /// </summary>
        private bool _chk;
        #endregion
        /// <summary>
        /// Table names handed to the data layer; TableName pairs with Structure69.csv and
        /// TableName69 with Structure69B.csv, both in the AlterTable calls and in the import loop
        /// of DownloadLN.
        /// </summary>
        private string TableName = "SAT.BlackList";
        private string TableName69 = "SAT.Structure69List";
        /// <summary>
        /// Template versions, "0" until a dynamic field builder finds a Version table in its XML;
        /// they live on the instance, so a later call with CHK true reuses whatever an earlier
        /// dynamic call on the same object stored.
        /// </summary>
        private string Version = "0";
        private string VersionS69 = "0";
        public CLS_DowloadBAL()
        {
        }

        /// <summary>
        /// Has no storage of its own and forwards to objDataLayer; the dynamic field builders fall
        /// back to this value when they receive an empty connection string.
        /// </summary>
        public string ConnectionString
        {
            get { return objDataLayer.ConnectionString; }
            set { objDataLayer.ConnectionString = value; }
        }

        /// <summary>
        /// Set this before calling GetBookStructure69 or GetBookStructure69B, since it is read only
        /// there to choose between the fixed and the XML-driven field list.
        /// </summary>
        public bool CHK
        {
            get { return _chk; }
            set { _chk = value; }
        }

        #region Metodos Publicos
        /// <summary>
        /// Metodo que se utiliza para realizar la descarga de la BD y estructura
        /// </summary>
        public void DownloadLN()
        {
            int Time = DateTime.Now.Year;
            // Builds a run identifier by joining year, month, day, hour, minute, second and
            // millisecond as plain numbers without zero padding; the same string is stored on the
            // log entry saved below.
            string NoControl = Time.ToString() + DateTime.Now.Month.ToString()
            + DateTime.Now.Day.ToString() + DateTime.Now.Hour.ToString()
            + DateTime.Now.Minute.ToString() + DateTime.Now.Second.ToString() + DateTime.Now.Millisecond.ToString();
            try
            {
                CLS_ConfiguracionLNBAL objCLS_ConfiguracionLNBAL = new CLS_ConfiguracionLNBAL();
                CLS_ConfiguracionLNInfo objInfo = null;
                // Both directories must be configured; each missing piece throws before anything
                // is logged or downloaded, and the outer catch rewraps the message with the method
                // prefix.
                objInfo = objCLS_ConfiguracionLNBAL.GetGeneralConfigInfo();
                if (objInfo == null)
                {
                    throw new Exception("No se ha configurado la información de los WS del Sat y Apps, solicite al administrador del sistema configurar la información requerida.");
                }

                if (string.IsNullOrEmpty(objInfo.DirDescargaXML))
                {
                    throw new Exception("No se ha configurado el Directorio de Descarga XML, favor de configurar cada uno de los equipos, consulta la guía rápida de SATBlacklistsNET.");
                }

                if (string.IsNullOrEmpty(objInfo.DirDescargaCSV))
                {
                    throw new Exception("No se ha configurado el Directorio de Descarga CSV, favor de configurar cada uno de los equipos, consulta la guía rápida de SATBlacklistsNET.");
                }

                // The start entry is saved before any network work, so it exists even when the
                // download or import that follows fails.
                CLS_BitacoraControl_LN_BAL objBal = new CLS_BitacoraControl_LN_BAL();
                var objBitacora = new CLS_BitacoraControl_LN_Info();
                objBitacora.FHA_INICIO = DateTime.Now;
                objBitacora.Evento = "Descargando Archivo de Actualización";
                objBitacora.Articulo = Convert.ToInt32(CLS_DownloadInfo.ArticuloLN.Ambos);
                objBitacora.TipoAccion = Convert.ToInt32(CLS_DownloadInfo.TipoEventosLN.Descargar);
                objBitacora.NoControl = NoControl;
                objBal.Save(objBitacora);

                _connectionString = objInfo.DirDescargaXML;
                _dirDescargaCSV = objInfo.DirDescargaCSV;
                // Retry budget: up to ten attempts, each followed on failure by a 5000 ms pause,
                // so ten failures cost about fifty seconds of waiting.
                int count = 10;
                bool retry = true;
                ConsultaConfiguracionesWS objConsultaConfiguracionesWS = new ConsultaConfiguracionesWS();
                string UrlFinal = string.Empty;

                // Each pass requests the archive URL again and downloads it; success clears retry,
                // while any exception is swallowed and costs one attempt. After ten failures the
                // loop just ends and the method continues, so the failure surfaces later when the
                // archive is opened and is reported through the outer catch.
                while (retry && count > 0)
                {
                    try
                    {
                        UrlFinal = objConsultaConfiguracionesWS.VerificarURLCVS().ToString();
                        DownloadDescarga(UrlFinal, _connectionString);
                        retry = false;
                    }
                    catch (Exception ee)
                    {
                        string err = ee.Message;
                        count--;
                        System.Threading.Thread.Sleep(5000);
                    }
                }

                // Runs after the download and before extraction; it rewrites both structure files
                // in the CSV folder and alters both tables. The import loop below depends on this,
                // since it passes those same files as the structure of each import.
                EliminaArchivosDescargados();

                // The archive's local name is the last URL segment, the same name DownloadDescarga
                // saved it under; for example ".../files/update.zip" gives "update.zip", read from
                // the XML folder.
                string[] dataSection = UrlFinal.Split('/');
                string data = dataSection[dataSection.Length - 1].ToString();

                using (ZipFile zip = ZipFile.Read(_connectionString + data))
                {
                    // Every entry is checked before anything is extracted, so a single entry that
                    // resolves outside the download folder aborts the whole extraction and no file
                    // is written.
                    foreach (ZipEntry entry in zip)
                    {
                        if (!EntradaDentroDeDirectorio(_connectionString, entry.FileName))
                        {
                            throw new Exception("La entrada " + entry.FileName + " del archivo comprimido apunta fuera del directorio de descarga.");
                        }
                    }
                    // Files already in the folder with the same names are replaced without any
                    // prompt.
                    zip.ExtractAll(_connectionString, ExtractExistingFileAction.OverwriteSilently);
                    zip.Dispose();
                }

                string[] ficheros;
                string file;
                // The listing is unfiltered, so the downloaded archive itself passes through the
                // same routing rules as the extracted files.
                ficheros = Directory.GetFiles(_connectionString);

                for (int i = 0; i < ficheros.Length; i++)
                {
                    file = ficheros[i];
                    try
                    {
                        // Routing is by path text: paths containing "Structure69" are skipped;
                        // other paths containing ".csv" go to TableName69 with Structure69B.csv as
                        // structure; all remaining files go to TableName with Structure69.csv.
                        // Example: "data.csv" goes to SAT.Structure69List and "data.txt" to
                        // SAT.BlackList. The check covers the whole path, so a folder name
                        // containing these strings affects every file.
                        if (!file.Contains("Structure69"))
                        {
                            if (file.Contains(".csv"))
                            {
                                objDataLayer.ImportarCSVLN(_dirDescargaCSV + "Structure69B.csv", file ?? string.Empty, TableName69);
                            }
                            else
                            {
                                objDataLayer.ImportarCSVLN(_dirDescargaCSV + "Structure69.csv", file, TableName);
                            }
                        }
                    }
                    catch (Exception)
                    {
                        //En caso de error, no se hace nada y continua con el ciclo
                    }
                }
            }
            catch (Exception ex)
            {
                // Every failure, the configuration checks included, leaves as a new plain
                // Exception that carries the method prefix and only the message of the original.
                throw new Exception("SATBlackListsDW.CLS_DownloadBAL.DownloadLN()--> " + ex.Message);
            }
        }
        /// <summary>
        /// Función para guardar en archivo los XML descargados
        /// </summary>
        /// <param name="URL">String</param>
        /// <param name="destinationPath">String</param>
        private void DownloadDescarga(string URL, string destinationPath)
        {
            try
            {
                string[] dataSection = URL.Split('/');
                string data = dataSection[dataSection.Length - 1].ToString();
                string Archivo = destinationPath + data;

                // Clearing the folder first removes the previous archive and extracted files, so
                // the later import loop sees only what this run fetched; a delete that throws, for
                // example on a locked file, fails this attempt and counts as a retry in
                // DownloadLN.
                string[] files = Directory.GetFiles(destinationPath);
                for (int i = 0; i < files.Length; i++)
                {
                    File.Delete(files[i]);
                }

                Uri myURI = new Uri(URL);
                using (WebClient webClient = new WebClient())
                {
                    // A failed request throws out of DownloadFile; the catch below rethrows a new
                    // exception that keeps only the message.
                    webClient.DownloadFile(myURI, Archivo ?? string.Empty);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns true only when entryName, resolved against baseDir, stays inside baseDir;
        /// DownloadLN calls it for every archive entry before extracting anything.
        /// </summary>
        private static bool EntradaDentroDeDirectorio(string baseDir, string entryName)
        {
            string raiz = Path.GetFullPath(baseDir);
            // The trailing separator keeps a sibling folder with the same prefix from passing:
            // with root "C:\dl", an entry resolving to "C:\dl2\a.txt" would otherwise start with
            // the root text.
            if (!raiz.EndsWith(Path.DirectorySeparatorChar.ToString()))
            {
                raiz += Path.DirectorySeparatorChar;
            }
            // GetFullPath collapses ".." segments, so root "C:\dl\" with entry "../x.txt" resolves
            // to "C:\x.txt" and fails the check; when entryName is rooted, Path.Combine returns it
            // alone, and it passes only if it lies under the root.
            string destino = Path.GetFullPath(Path.Combine(raiz, entryName));
            // The comparison ignores case, the way Windows treats paths, so "C:\DL\a.txt" counts
            // as inside "C:\dl\".
            return destino.StartsWith(raiz, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Rebuilds the two structure files in the CSV folder from the strings returned by
        /// ConsultaConfiguracionesWS and then alters both tables from them; DownloadLN must set
        /// _dirDescargaCSV before this runs.
        /// </summary>
        private void EliminaArchivosDescargados()
        {
            ConsultaConfiguracionesWS objWSBlacklists = new ConsultaConfiguracionesWS();

            // Here destino holds the Structure69 content and origen the Structure69B content, the
            // opposite pairing from Descargar_XML_Configuracion_CHK; only the file names passed to
            // GuardaArchivo decide where each one lands.
            string destino = objWSBlacklists.GetStructureVersionFileSatLocal69();
            string origen = objWSBlacklists.GetStructureVersionFileSatLocal69B();

            if (!Directory.Exists(_dirDescargaCSV))
            {
                Directory.CreateDirectory(_dirDescargaCSV);
            }

            // Every file in the CSV folder is removed; a per-file delete error is ignored, so a
            // locked file stays, and GuardaArchivo throws if it then cannot overwrite it.
            string[] archivos = Directory.GetFiles(_dirDescargaCSV);
            foreach (string ar in archivos)
            {
                try
                {
                    File.Delete(ar);
                }
                catch (Exception)
                {
                    //En caso de error, no se hace nada y continua con el ciclo
                }
            }

            // An empty string skips its file. Because the folder was just emptied, the matching
            // AlterTable call then finds no file, and ReadXml throws, which AlterTable rewraps.
            if (!string.IsNullOrEmpty(origen))
            {
                GuardaArchivo("Structure69B.csv", _dirDescargaCSV, origen);
            }

            if (!string.IsNullOrEmpty(destino))
            {
                GuardaArchivo("Structure69.csv", _dirDescargaCSV, destino);
            }

            //Intenta modificar y guardar el encabezado de la tabla, los siguientes dos metodos realizan esa acción
            AlterTable(_dirDescargaCSV + "Structure69.csv", TableName);
            // TableName69 is altered from Structure69B.csv, the same pairing the import loop in
            // DownloadLN uses for .csv files.
            AlterTable(_dirDescargaCSV + "Structure69B.csv", TableName69);
        }

        /// <summary>
        /// Parses contenidoArchivo as XML and writes it to path plus nombreArchivo, so the
        /// .csv-named files hold XML; malformed content throws during LoadXml and is rewrapped with
        /// the file name.
        /// </summary>
        private void GuardaArchivo(string nombreArchivo, string path, string contenidoArchivo)
        {
            try
            {
                XmlDocument fl = new XmlDocument();
                fl.LoadXml(contenidoArchivo);
                // The flag is set only after LoadXml, so insignificant whitespace in the source
                // has already been dropped; it affects only how Save writes the document.
                fl.PreserveWhitespace = true;
                fl.Save(path + nombreArchivo);
            }
            catch (Exception ex)
            {
                throw new Exception("Ha ocurrido un error al guardar el archivo " + nombreArchivo + ". La operacion no se ha realizado correctamente: " + ex.Message);
            }
        }

        /// <summary>
        /// Reads the XML file at path into a DataSet, letting ReadXml infer tables from the
        /// content, and passes it with the table name to the data layer. The TableName parameter
        /// hides the field of the same name, so the table altered is always the argument.
        /// </summary>
        private void AlterTable(string path, string TableName)
        {
            try
            {
                DataSet dataSet = new DataSet();
                dataSet.ReadXml(path);
                objDataLayer.AlterTableDinamic(dataSet, TableName);
            }
            catch (Exception ex)
            {
                throw new Exception("Error al actualizar el encabezado de la tabla " + ex.Message);
            }
        }

        /// <summary>
        /// Returns whatever table the data layer reports for the import; any failure comes back as
        /// a new exception prefixed with this method's name.
        /// </summary>
        public DataTable ResultImport()
        {
            try
            {
                DataTable dataTable = this.objDataLayer.GetResultImport();
                return dataTable;
            }
            catch (Exception ex)
            {
                throw new Exception("SATBlackListsDW.CLS_DownloadBAL.ResultImport()--> " + ex.Message);
            }
        }

        /// <summary>
        /// Looks up a log comparison for one run by its NoControl, the identifier format DownloadLN
        /// builds. A new log data-layer object is created on each call, and no connection string is
        /// set on it here.
        /// </summary>
        public DataTable ResultImport2(string NoControl)
        {
            try
            {
                DataLayer.CLS_BitacoraControl_LN_DAL objDO = new DataLayer.CLS_BitacoraControl_LN_DAL();
                DataTable dataTable = objDO.GetPreviousVSCURRENTBitacora(NoControl);
                return dataTable;
            }
            catch (Exception ex)
            {
                throw new Exception("SATBlackListsDW.CLS_DownloadBAL.ResultImport2()--> " + ex.Message);
            }
        }

        /// <summary>
        /// Writes the two structure XML strings into a CONFIG folder under the current working
        /// directory and returns that folder path. It follows the same steps as
        /// EliminaArchivosDescargados but alters no table, so nothing in the database changes.
        /// </summary>
        public string Descargar_XML_Configuracion_CHK()
        {
            try
            {
                ConsultaConfiguracionesWS objWSBlacklists = new ConsultaConfiguracionesWS();
                string destino = string.Empty, origen = string.Empty;
                origen = objWSBlacklists.GetStructureVersionFileSatLocal69();
                destino = objWSBlacklists.GetStructureVersionFileSatLocal69B();

                // Built from the process's current directory at call time with a Windows
                // backslash; the path ends in a separator, so callers can append file names
                // directly.
                DirTemporal = Directory.GetCurrentDirectory() + @"\CONFIG\";

                if (!Directory.Exists(DirTemporal))
                {
                    Directory.CreateDirectory(DirTemporal);
                }

                // Old files are removed first, and a file that cannot be deleted is left in place
                // without any error.
                string[] archivos = Directory.GetFiles(DirTemporal);
                foreach (string ar in archivos)
                {
                    try
                    {
                        File.Delete(ar);
                    }
                    catch (Exception)
                    {

                    }
                }

                // Each string is written only when non-empty, so the returned folder can hold one,
                // both or neither of the two files.
                if (!string.IsNullOrEmpty(destino))
                {
                    GuardaArchivo("Structure69B.csv", DirTemporal, destino);
                }

                if (!string.IsNullOrEmpty(origen))
                {
                    GuardaArchivo("Structure69.csv", DirTemporal, origen);
                }

                return DirTemporal;
            }
            catch (Exception ex)
            {
                throw new Exception("SATBlackListsDW.CLS_DownloadBAL.Descargar_XML_Configuracion_CHK()--> " + ex.Message);
            }
        }

        /// <summary>
        /// Any table name passed in goes straight to the data layer; the parameter hides the
        /// TableName field, and the error message names the table that failed.
        /// </summary>
        public void DropTablaLN(string TableName)
        {
            try
            {
                objDataLayer.DropTablaLN(TableName);
            }
            catch (Exception ex)
            {
                throw new Exception("SATBlackListsDW.CLS_DownloadBAL.DropTablaLN()--> Error al remover la tabla: " + TableName + " --> " + ex.Message);
            }
        }
        #endregion

        /// <summary>
        /// Builds the Structure69 field list from the structure XML instead of a fixed list. It
        /// reads the configuration through OriginalConnection, loads Structure69.xml from the
        /// configured XML folder, turns accepted Definition rows into comma-joined records and lays
        /// them out as template fields. As a side effect it stores the XML's version in Version.
        /// </summary>
        public CLS_Template_Field_Collection GetFieldCollectionStructure69Dinamic(string OriginalConnection)
        {
            // An empty argument falls back to the data layer's connection string, so
            // ConnectionString must be set first when callers pass "".
            if (string.IsNullOrEmpty(OriginalConnection))
                OriginalConnection = this.ConnectionString;

            CLS_Template_Fields cll_temp_field;
            List<string> listOfStructure = new List<string>();
            CLS_Template_Field_Collection col = new CLS_Template_Field_Collection();

            // A null configuration is not checked here; it fails with a NullReferenceException at
            // the next line that uses it, and nothing in this method catches it.
            CLS_ConfiguracionLNBAL objConfCLS = new CLS_ConfiguracionLNBAL() { ConnectionString = OriginalConnection };
            CLS_ConfiguracionLNInfo objConf = null;
            objConf = objConfCLS.GetGeneralConfigInfo();

            DataSet ds = new DataSet();
            // No try block here: a missing or malformed Structure69.xml throws straight to the
            // caller, and through GetBookStructure69 when CHK is false.
            ds.ReadXml(objConf.DirDescargaXML + "Structure69.xml");
            // Without a non-empty Definition table no record is built, an empty collection is
            // returned, and Version keeps its previous value.
            if (ds != null && ds.Tables.Contains("Definition") && ds.Tables["Definition"].Rows.Count > 0)
            {
                if (ds.Tables.Contains("Version") && ds.Tables["Version"].Rows.Count > 0)
                {
                    // Only the first Version row is read; GetBookStructure69 copies this value
                    // into the template right after the fields are built.
                    Version = ds.Tables["Version"].Rows[0]["Version"].ToString();
                }

                foreach (DataRow dr in ds.Tables["Definition"].Rows)
                {
                    // Ten field names are excluded, compared in upper case, so "curp" is skipped
                    // as well as "CURP"; every other row goes through the type checks below.
                    if (dr["Field"].ToString().ToUpper() != "IS_PAYMENT" && dr["Field"].ToString().ToUpper() != "CHAR_INV_PAY"
                        && dr["Field"].ToString().ToUpper() != "IS_IMMEX" && dr["Field"].ToString().ToUpper() != "CHARACTSPEZIELLEUNTERNEHMEN"
                        && dr["Field"].ToString().ToUpper() != "CURP" && dr["Field"].ToString().ToUpper() != "STATUS_OP"
                        && dr["Field"].ToString().ToUpper() != "NO_CURP" && dr["Field"].ToString().ToUpper() != "REASON"
                        && dr["Field"].ToString().ToUpper() != "DATE_PU" && dr["Field"].ToString().ToUpper() != "NUMBER_PU")
                    {
                        // Each record has twelve comma parts: name, description, type, length or
                        // NOTHING, hide, mandatory, base field, multiline, read-only, email,
                        // default value, section. Only VARCHAR, DATE, SMALLINT and CHAR types, in
                        // any case, add a record; any other type is left out. Names are copied
                        // unescaped, so a comma inside a field name would shift every later part.
                        if (dr["Type"].ToString().ToUpper() == "VARCHAR")
                        {
                            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}",
                            dr["Field"].ToString()
                            , dr["Field"].ToString()
                            , "VARCHAR"
                            , dr["Length"].ToString().ToUpper() == "MAX" ? "8000" : dr["Length"].ToString()
                            , "N"
                            , "N"
                            , "NOTHING"
                            , "N"
                            , "N"
                            , "N"
                            , string.Empty
                            , "E"));
                        }

                        if (dr["Type"].ToString().ToUpper() == "DATE")
                        {
                            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}",
                            dr["Field"].ToString()
                            , dr["Field"].ToString()
                            , "DATE"
                            , "NOTHING"
                            , "N"
                            , "N"
                            , "NOTHING"
                            , "N"
                            , "N"
                            , "N"
                            , string.Empty
                            , "E"));
                        }

                        // SMALLINT is stored as INT, and its default-value part is the literal
                        // "NOTHING", which the layout loop copies into DefaultValue unchanged,
                        // unlike the empty default of the other types.
                        if (dr["Type"].ToString().ToUpper() == "SMALLINT")
                        {
                            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}",
                            dr["Field"].ToString()
                            , dr["Field"].ToString()
                            , "INT"
                            , "NOTHING"
                            , "N"
                            , "N"
                            , "NOTHING"
                            , "N"
                            , "N"
                            , "N"
                            , "NOTHING"
                            , "E"));
                        }

                        if (dr["Type"].ToString().ToUpper() == "CHAR")
                        {
                            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}",
                            dr["Field"].ToString()
                            , dr["Field"].ToString()
                            , "CHAR"
                            , "NOTHING"
                            , "N"
                            , "N"
                            , "NOTHING"
                            , "N"
                            , "N"
                            , "N"
                            , string.Empty
                            , "E"));
                        }
                    }

                }
            }

            // Layout: Y starts at 5 and grows by 20 before each field, and TabIndex grows by 5, so
            // the first field gets Y 25 and TabIndex 5, the second Y 45 and TabIndex 10.
            int coordY_Counter = 5;
            int tabIndex = 0;
            int tabIndexDelta = 5;
            foreach (string structure in listOfStructure)
            {
                cll_temp_field = new CLS_Template_Fields();
                string[] dataRow_Section = structure.Split(',');
                coordY_Counter += 20;
                tabIndex += tabIndexDelta;
                cll_temp_field.Coord_X = 5;
                cll_temp_field.Coord_Y = coordY_Counter;
                cll_temp_field.TabIndex = tabIndex;
                // A flag is true only for the exact text "Y"; this method's builders emit "N" for
                // hide, mandatory, multiline, read-only and email, so all of those come out false.
                cll_temp_field.Hide = dataRow_Section[4] == "Y";
                cll_temp_field.isMandatory = dataRow_Section[5] == "Y";
                cll_temp_field.FieldName = dataRow_Section[0];
                cll_temp_field.Description = dataRow_Section[1];

                // Matching is exact and case-sensitive; the builders above emit only VARCHAR, INT,
                // CHAR and DATE, and CHAR also resets Letter to empty.
                string structureCheck = dataRow_Section[2];
                switch (structureCheck)
                {
                    case "VARCHAR":
                        cll_temp_field.FieldType = "VARCHAR";
                        break;
                    case "INT":
                        cll_temp_field.FieldType = "INT";
                        break;
                    case "CHAR":
                        cll_temp_field.FieldType = "CHAR";
                        cll_temp_field.Letter = string.Empty;
                        break;
                    case "BIT":
                        cll_temp_field.FieldType = "BIT";
                        break;
                    case "RELATIONAL":
                        cll_temp_field.FieldType = "RELATIONAL";
                        break;
                    case "DATE":
                        cll_temp_field.FieldType = "DATE";
                        break;
                }

                // "NOTHING" leaves Length unassigned. Any other text must parse as an integer;
                // otherwise Convert.ToInt32 throws a FormatException out of this method.
                if (dataRow_Section[3] != "NOTHING")
                    cll_temp_field.Length = Convert.ToInt32(dataRow_Section[3]);
                if (dataRow_Section[6] != "NOTHING")
                    cll_temp_field.BaseField = Convert.ToInt32(dataRow_Section[6]);

                cll_temp_field.MultiLine = dataRow_Section[7] == "Y";
                cll_temp_field.IsEmail = dataRow_Section[9] == "Y";
                // Width is Length clamped to the range 112 to 500: length 36 gives 112, 300 gives
                // 300, and 3000 gives 500.
                cll_temp_field.Width = cll_temp_field.Length > 112
                    ? cll_temp_field.Length > 500 ? 500 : cll_temp_field.Length
                    : 112;
                cll_temp_field.Read_Only = dataRow_Section[8] == "Y";
                // Copied as is, including the literal "NOTHING" carried by the INT records.
                cll_temp_field.DefaultValue = dataRow_Section[10];

                // Every record built here ends in "E", so each field gets section 'E' and
                // ActualizaChecka set to true.
                if (dataRow_Section[11] == "E")
                {
                    cll_temp_field.SectionType = 'E';
                    cll_temp_field.ActualizaChecka = true;
                }
                else if (dataRow_Section[11] == "D")
                {
                    cll_temp_field.SectionType = 'D';
                    cll_temp_field.ActualizaChecka = true;
                }
                col.Add(cll_temp_field);
            }



            return col;
        }

        /// <summary>
        /// Fixed counterpart of GetFieldCollectionStructure69Dinamic, used when CHK is true:
        /// seventeen hard-coded records run through the same layout loop with no file or
        /// configuration access and no change to Version. The last field lands at Y 345 with
        /// TabIndex 85.
        /// </summary>
        public CLS_Template_Field_Collection GetFieldCollectionStructure69()
        {
            CLS_Template_Fields cll_temp_field;
            List<string> listOfStructure = new List<string>();
            CLS_Template_Field_Collection col = new CLS_Template_Field_Collection();

            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "CFDI", "CFDI", "VARCHAR", "36", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            // Lengths above 500, such as 10000 or 3000, still give Width 500, while Length keeps
            // the full number.
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ART_69B_DOF_PRESUNTOS", "ART_69B_DOF_PRESUNTOS", "VARCHAR", "10000", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ART_69B_DOF_DESVIRTUADOS", "ART_69B_DOF_DESVIRTUADOS", "VARCHAR", "3000", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ART_69B_SAT_PRESUNTOS", "ART_69B_SAT_PRESUNTOS", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ART_69B_SAT_DESVIRTUADOS", "ART_69B_SAT_DESVIRTUADOS", "VARCHAR", "3000", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ART_69_SUPPLEMENT", "ART_69_SUPPLEMENT", "VARCHAR", "3000", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "CANCEL_STATUS", "CANCEL_STATUS", "VARCHAR", "10000", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "CANCEL_NOTICE", "CANCEL_NOTICE", "VARCHAR", "10000", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "CANCEL_TYPE", "CANCEL_TYPE", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "CHAR_CUMP_OBLIG_FISC", "CHAR_CUMP_OBLIG_FISC", "INT", "NOTHING", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "TIMBER_FISCAL_FOLIOS", "TIMBER_FISCAL_FOLIOS", "VARCHAR", "10000", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "CANCELATION_DATE", "CANCELATION_DATE", "DATE", "NOTHING", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "DEFINITIONS", "DEFINITIONS", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "SOCIAL_REASON", "SOCIAL_REASON", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "REQUEST_NUMBER", "REQUEST_NUMBER", "INT", "NOTHING", "N", "N", "NOTHING", "N", "N", "N", "NOTHING", "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "DATE_SAT_PUBLICATION", "DATE_SAT_PUBLICATION", "DATE", "NOTHING", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ID_SECTION", "ID_SECTION", "INT", "NOTHING", "N", "N", "NOTHING", "N", "N", "N", "NOTHING", "E"));
            int coordY_Counter = 5;
            int tabIndex = 0;
            int tabIndexDelta = 5;
            foreach (string structure in listOfStructure)
            {
                cll_temp_field = new CLS_Template_Fields();
                string[] dataRow_Section = structure.Split(',');
                coordY_Counter += 20;
                tabIndex += tabIndexDelta;
                cll_temp_field.Coord_X = 5;
                cll_temp_field.Coord_Y = coordY_Counter;
                cll_temp_field.TabIndex = tabIndex;
                cll_temp_field.Hide = dataRow_Section[4] == "Y";
                cll_temp_field.isMandatory = dataRow_Section[5] == "Y";
                cll_temp_field.FieldName = dataRow_Section[0];
                cll_temp_field.Description = dataRow_Section[1];

                string structureCheck = dataRow_Section[2];
                switch (structureCheck)
                {
                    case "VARCHAR":
                        cll_temp_field.FieldType = "VARCHAR";
                        break;
                    case "INT":
                        cll_temp_field.FieldType = "INT";
                        break;
                    case "CHAR":
                        cll_temp_field.FieldType = "CHAR";
                        cll_temp_field.Letter = string.Empty;
                        break;
                    case "BIT":
                        cll_temp_field.FieldType = "BIT";
                        break;
                    case "RELATIONAL":
                        cll_temp_field.FieldType = "RELATIONAL";
                        break;
                    case "DATE":
                        cll_temp_field.FieldType = "DATE";
                        break;
                }

                if (dataRow_Section[3] != "NOTHING")
                    cll_temp_field.Length = Convert.ToInt32(dataRow_Section[3]);
                if (dataRow_Section[6] != "NOTHING")
                    cll_temp_field.BaseField = Convert.ToInt32(dataRow_Section[6]);

                cll_temp_field.MultiLine = dataRow_Section[7] == "Y";
                cll_temp_field.IsEmail = dataRow_Section[9] == "Y";
                cll_temp_field.Width = cll_temp_field.Length > 112
                    ? cll_temp_field.Length > 500 ? 500 : cll_temp_field.Length
                    : 112;
                cll_temp_field.Read_Only = dataRow_Section[8] == "Y";
                cll_temp_field.DefaultValue = dataRow_Section[10];

                if (dataRow_Section[11] == "E")
                {
                    cll_temp_field.SectionType = 'E';
                    cll_temp_field.ActualizaChecka = true;
                }
                else if (dataRow_Section[11] == "D")
                {
                    cll_temp_field.SectionType = 'D';
                    cll_temp_field.ActualizaChecka = true;
                }
                col.Add(cll_temp_field);
            }



            return col;
        }


        /// <summary>
        /// Assembles the book definition for TableName: a header with folios starting at 1, the
        /// current user as last user and active status, plus a template whose fields come from the
        /// fixed or the XML-driven list according to CHK.
        /// </summary>
        public CLS_BookStructure GetBookStructure69(string AssemblyName, string OriginalConnection = "")
        {
            string description = "Listado de Facturas Apócrifas69";
            CoreFoundation.eBook.EntityObjects.CLS_BookInfo headerInfo = new CoreFoundation.eBook.EntityObjects.CLS_BookInfo();

            headerInfo.ActualFolio = 1;
            headerInfo.InitialFolio = 1;
            // This reads LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, so that object must be set before
            // this method runs.
            headerInfo.LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
            headerInfo.Name = TableName;
            headerInfo.Description = "Listado de Facturas Apócrifas69";
            headerInfo.HeaderTableName = TableName;
            headerInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Active;
            CLS_Template cll_Template = new CLS_Template();
            cll_Template.Description = TableName;
            // The fields are built before Version is read, so a dynamic build refreshes Version
            // first; with CHK true the template gets "0" or whatever an earlier dynamic call on
            // this instance stored.
            cll_Template.Fields = CHK == true ? GetFieldCollectionStructure69() : GetFieldCollectionStructure69Dinamic(OriginalConnection);
            cll_Template.Version = Version;

            return new CLS_BookStructure(AssemblyName, headerInfo, description, cll_Template);
        }


        /// <summary>
        /// Same steps as GetFieldCollectionStructure69Dinamic, but it reads Structure69B.xml from
        /// the configured XML folder and stores the version in VersionS69, which
        /// GetBookStructure69B copies right after.
        /// </summary>
        public CLS_Template_Field_Collection GetFieldCollectionStructure69BDinamic(string OriginalConnection)
        {


            if (string.IsNullOrEmpty(OriginalConnection))
                OriginalConnection = this.ConnectionString;

            CLS_Template_Fields cll_temp_field;
            List<string> listOfStructure = new List<string>();
            CLS_Template_Field_Collection col = new CLS_Template_Field_Collection();

            CLS_ConfiguracionLNBAL objConfCLS = new CLS_ConfiguracionLNBAL() { ConnectionString = OriginalConnection };
            CLS_ConfiguracionLNInfo objConf = null;
            objConf = objConfCLS.GetGeneralConfigInfo();

            DataSet ds = new DataSet();
            ds.ReadXml(objConf.DirDescargaXML + "Structure69B.xml");
            if (ds != null && ds.Tables.Contains("Definition") && ds.Tables["Definition"].Rows.Count > 0)
            {
                if (ds.Tables.Contains("Version") && ds.Tables["Version"].Rows.Count > 0)
                {
                    // Only the first Version row counts; it replaces the value from any earlier
                    // call on this instance.
                    VersionS69 = ds.Tables["Version"].Rows[0]["Version"].ToString();
                }

                foreach (DataRow dr in ds.Tables["Definition"].Rows)
                {

                    // The same ten names as in the Structure69 builder are excluded, compared in
                    // upper case.
                    if (dr["Field"].ToString().ToUpper() != "IS_PAYMENT" && dr["Field"].ToString().ToUpper() != "CHAR_INV_PAY"
                        && dr["Field"].ToString().ToUpper() != "IS_IMMEX" && dr["Field"].ToString().ToUpper() != "CHARACTSPEZIELLEUNTERNEHMEN"
                        && dr["Field"].ToString().ToUpper() != "CURP" && dr["Field"].ToString().ToUpper() != "STATUS_OP"
                        && dr["Field"].ToString().ToUpper() != "NO_CURP" && dr["Field"].ToString().ToUpper() != "REASON"
                        && dr["Field"].ToString().ToUpper() != "DATE_PU" && dr["Field"].ToString().ToUpper() != "NUMBER_PU")
                    {
                        if (dr["Type"].ToString().ToUpper() == "VARCHAR")
                        {
                            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}",
                            dr["Field"].ToString()
                            , dr["Field"].ToString()
                            , "VARCHAR"
                            , dr["Length"].ToString().ToUpper() == "MAX" ? "8000" : dr["Length"].ToString()
                            , "N"
                            , "N"
                            , "NOTHING"
                            , "N"
                            , "N"
                            , "N"
                            , string.Empty
                            , "E"));
                        }

                        if (dr["Type"].ToString().ToUpper() == "DATE")
                        {
                            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}",
                            dr["Field"].ToString()
                            , dr["Field"].ToString()
                            , "DATE"
                            , "NOTHING"
                            , "N"
                            , "N"
                            , "NOTHING"
                            , "N"
                            , "N"
                            , "N"
                            , string.Empty
                            , "E"));
                        }

                        // As in the Structure69 builder, SMALLINT becomes INT with the literal
                        // "NOTHING" as its default value.
                        if (dr["Type"].ToString().ToUpper() == "SMALLINT")
                        {
                            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}",
                            dr["Field"].ToString()
                            , dr["Field"].ToString()
                            , "INT"
                            , "NOTHING"
                            , "N"
                            , "N"
                            , "NOTHING"
                            , "N"
                            , "N"
                            , "N"
                            , "NOTHING"
                            , "E"));
                        }

                        if (dr["Type"].ToString().ToUpper() == "CHAR")
                        {
                            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}",
                            dr["Field"].ToString()
                            , dr["Field"].ToString()
                            , "CHAR"
                            , "NOTHING"
                            , "N"
                            , "N"
                            , "NOTHING"
                            , "N"
                            , "N"
                            , "N"
                            , string.Empty
                            , "E"));
                        }
                    }

                }
            }


            // Same layout as the other builders: Y 25, 45, 65 and so on, with TabIndex 5, 10, 15,
            // and Width clamped to 112 through 500.
            int coordY_Counter = 5;
            int tabIndex = 0;
            int tabIndexDelta = 5;
            foreach (string structure in listOfStructure)
            {
                cll_temp_field = new CLS_Template_Fields();
                string[] dataRow_Section = structure.Split(',');
                coordY_Counter += 20;
                tabIndex += tabIndexDelta;
                cll_temp_field.Coord_X = 5;
                cll_temp_field.Coord_Y = coordY_Counter;
                cll_temp_field.TabIndex = tabIndex;
                cll_temp_field.Hide = dataRow_Section[4] == "Y";
                cll_temp_field.isMandatory = dataRow_Section[5] == "Y";
                cll_temp_field.FieldName = dataRow_Section[0];
                cll_temp_field.Description = dataRow_Section[1];

                string structureCheck = dataRow_Section[2];
                switch (structureCheck)
                {
                    case "VARCHAR":
                        cll_temp_field.FieldType = "VARCHAR";
                        break;
                    case "INT":
                        cll_temp_field.FieldType = "INT";
                        break;
                    case "CHAR":
                        cll_temp_field.FieldType = "CHAR";
                        cll_temp_field.Letter = string.Empty;
                        break;
                    case "BIT":
                        cll_temp_field.FieldType = "BIT";
                        break;
                    case "RELATIONAL":
                        cll_temp_field.FieldType = "RELATIONAL";
                        break;
                    case "DATE":
                        cll_temp_field.FieldType = "DATE";
                        break;
                }

                if (dataRow_Section[3] != "NOTHING")
                    cll_temp_field.Length = Convert.ToInt32(dataRow_Section[3]);
                if (dataRow_Section[6] != "NOTHING")
                    cll_temp_field.BaseField = Convert.ToInt32(dataRow_Section[6]);

                cll_temp_field.MultiLine = dataRow_Section[7] == "Y";
                cll_temp_field.IsEmail = dataRow_Section[9] == "Y";
                cll_temp_field.Width = cll_temp_field.Length > 112
                    ? cll_temp_field.Length > 500 ? 500 : cll_temp_field.Length
                    : 112;
                cll_temp_field.Read_Only = dataRow_Section[8] == "Y";
                cll_temp_field.DefaultValue = dataRow_Section[10];

                if (dataRow_Section[11] == "E")
                {
                    cll_temp_field.SectionType = 'E';
                    cll_temp_field.ActualizaChecka = true;
                }
                else if (dataRow_Section[11] == "D")
                {
                    cll_temp_field.SectionType = 'D';
                    cll_temp_field.ActualizaChecka = true;
                }
                col.Add(cll_temp_field);
            }

            return col;
        }

        /// <summary>
        /// Fixed counterpart of GetFieldCollectionStructure69BDinamic, used when CHK is true:
        /// twenty-four hard-coded records, with no file or configuration access and no change to
        /// VersionS69; the last field lands at Y 485 with TabIndex 120.
        /// </summary>
        public CLS_Template_Field_Collection GetFieldCollectionStructure69B()
        {
            CLS_Template_Fields cll_temp_field;
            List<string> listOfStructure = new List<string>();
            CLS_Template_Field_Collection col = new CLS_Template_Field_Collection();

            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "CFDI", "CFDI", "VARCHAR", "36", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ART_69B_DOF_PRESUNTOS", "ART_69B_DOF_PRESUNTOS", "VARCHAR", "10000", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ART_69B_DOF_DESVIRTUADOS", "ART_69B_DOF_DESVIRTUADOS", "VARCHAR", "3000", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "PRESUMED_SAT_ART_69B", "PRESUMED_SAT_ART_69B", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "VIRTUAL_SAT_ART_69B", "VIRTUAL_SAT_ART_69B", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "STAMP_NUMBERS", "STAMP_NUMBERS", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ISSUE", "ISSUE", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "TRANSLATOR", "TRANSLATOR", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "SENDER", "SENDER", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "DELIVERY", "DELIVERY", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "STATUS_PERIOD", "STATUS_PERIOD", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "RECEIVERS", "RECEIVERS", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "RFC", "RFC", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "SERIE_LAYOUT_DEFAULT", "SERIE_LAYOUT_DEFAULT", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "RECEIVERS_LAYOUT", "RECEIVERS_LAYOUT", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "FOLIO_LAYOUT", "FOLIO_LAYOUT", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "IS_SUPPLEMENT", "IS_SUPPLEMENT", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "CHAR_CUMP_OBLIG_FISC", "CHAR_CUMP_OBLIG_FISC", "INT", "NOTHING", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            // Unlike the same field in GetFieldCollectionStructure69, this record carries the
            // literal default "NOTHING", which ends up in DefaultValue.
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "TIMBER_FISCAL_FOLIOS", "TIMBER_FISCAL_FOLIOS", "VARCHAR", "10000", "N", "N", "NOTHING", "N", "N", "N", "NOTHING", "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "CANCELLATION_DATE", "CANCELLATION_DATE", "DATE", "NOTHING", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "DEFINITIONS", "DEFINITIONS", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "SOCIAL_REASON", "SOCIAL_REASON", "VARCHAR", "300", "N", "N", "NOTHING", "N", "N", "N", string.Empty, "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ID_SECTION", "ID_SECTION", "INT", "NOTHING", "N", "N", "NOTHING", "N", "N", "N", "NOTHING", "E"));
            listOfStructure.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "REQUEST_NUMBER", "REQUEST_NUMBER", "INT", "NOTHING", "N", "N", "NOTHING", "N", "N", "N", "NOTHING", "E"));
            int coordY_Counter = 5;
            int tabIndex = 0;
            int tabIndexDelta = 5;
            foreach (string structure in listOfStructure)
            {
                cll_temp_field = new CLS_Template_Fields();
                string[] dataRow_Section = structure.Split(',');
                coordY_Counter += 20;
                tabIndex += tabIndexDelta;
                cll_temp_field.Coord_X = 5;
                cll_temp_field.Coord_Y = coordY_Counter;
                cll_temp_field.TabIndex = tabIndex;
                cll_temp_field.Hide = dataRow_Section[4] == "Y";
                cll_temp_field.isMandatory = dataRow_Section[5] == "Y";
                cll_temp_field.FieldName = dataRow_Section[0];
                cll_temp_field.Description = dataRow_Section[1];

                string structureCheck = dataRow_Section[2];
                switch (structureCheck)
                {
                    case "VARCHAR":
                        cll_temp_field.FieldType = "VARCHAR";
                        break;
                    case "INT":
                        cll_temp_field.FieldType = "INT";
                        break;
                    case "CHAR":
                        cll_temp_field.FieldType = "CHAR";
                        cll_temp_field.Letter = string.Empty;
                        break;
                    case "BIT":
                        cll_temp_field.FieldType = "BIT";
                        break;
                    case "RELATIONAL":
                        cll_temp_field.FieldType = "RELATIONAL";
                        break;
                    case "DATE":
                        cll_temp_field.FieldType = "DATE";
                        break;
                }

                if (dataRow_Section[3] != "NOTHING")
                    cll_temp_field.Length = Convert.ToInt32(dataRow_Section[3]);
                if (dataRow_Section[6] != "NOTHING")
                    cll_temp_field.BaseField = Convert.ToInt32(dataRow_Section[6]);

                cll_temp_field.MultiLine = dataRow_Section[7] == "Y";
                cll_temp_field.IsEmail = dataRow_Section[9] == "Y";
                cll_temp_field.Width = cll_temp_field.Length > 112
                    ? cll_temp_field.Length > 500 ? 500 : cll_temp_field.Length
                    : 112;
                cll_temp_field.Read_Only = dataRow_Section[8] == "Y";
                cll_temp_field.DefaultValue = dataRow_Section[10];

                if (dataRow_Section[11] == "E")
                {
                    cll_temp_field.SectionType = 'E';
                    cll_temp_field.ActualizaChecka = true;
                }
                else if (dataRow_Section[11] == "D")
                {
                    cll_temp_field.SectionType = 'D';
                    cll_temp_field.ActualizaChecka = true;
                }
                col.Add(cll_temp_field);
            }
            return col;
        }


        /// <summary>
        /// Assembles the book definition for TableName69 in the same way as GetBookStructure69,
        /// with its fields from GetFieldCollectionStructure69B or
        /// GetFieldCollectionStructure69BDinamic according to CHK.
        /// </summary>
        public CLS_BookStructure GetBookStructure69B(string AssemblyName, string OriginalConnection = "")
        {
            string description = "When information is required from the SAT";
            CoreFoundation.eBook.EntityObjects.CLS_BookInfo headerInfo = new CoreFoundation.eBook.EntityObjects.CLS_BookInfo();

            headerInfo.ActualFolio = 1;
            headerInfo.InitialFolio = 1;
            // This reads LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, so that object must be set before
            // this method runs.
            headerInfo.LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
            headerInfo.Name = TableName69;
            headerInfo.Description = "When information is required from the SAT";
            headerInfo.HeaderTableName = TableName69;
            headerInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Active;
            CLS_Template cll_Template = new CLS_Template();
            cll_Template.Description = TableName69;
            // Fields are built before VersionS69 is read, so a dynamic build refreshes the version
            // that is copied next; with CHK true the template keeps the value already stored on
            // this instance.
            cll_Template.Fields = CHK == true ? GetFieldCollectionStructure69B() : GetFieldCollectionStructure69BDinamic(OriginalConnection);
            cll_Template.Version = VersionS69;
            return new CLS_BookStructure(AssemblyName, headerInfo, description, cll_Template);
        }
    }
}
