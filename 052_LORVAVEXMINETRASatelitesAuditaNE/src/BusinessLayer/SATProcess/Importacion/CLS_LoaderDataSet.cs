/*
 * Loads CFDI invoice XML files into one shared DataSet, one file at a time, and files each
 * processed file as deleted, kept or moved to an error folder. The expected order is a
 * constructor, SetConfig and SetConfigImport for the tables and settings, and SetLoaderQuery for
 * the stored-UUID lookup, then Load or LoadFile. Each file is read and cleaned in IsValid, its
 * version is picked by GetVersion, and it goes to LoadCFDI32, LoadCFDI33 or LoadCFDI40, which skip
 * UUIDs already loaded or stored and then fill the generic tables. Failures come back to
 * Load(string) as exceptions that decide whether the file is retried, moved or logged, and each
 * finished file is passed to Load_gBitacora.
 */
using MinetraData;
using LORVAVEX.MINETRA.Administrator.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Audita.Core;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.GeneradorEXCEL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Xml;
using CFDlibSerializer.Entities.CfdComunes;
using Comercioexterior11;
using CPlib32c = Comercioexterior11;
using Comercioexterior20;
using CPlib20 = Comercioexterior20;
using LORVAVEX.MINETRA.Administrator.Core.EntityObjects;
using LORVAVEX.MINETRA.Core.Reportes;
using System.Diagnostics;
using LORVAVEX.MINETRA.Satelites.Audita.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        #region Variables locales

        /// <summary>
        /// Generic DataSet that collects the rows of every file loaded, across all calls; the
        /// parameterised constructor or SetConfig builds it, and every LoadCFDI method and
        /// Load_FailImport write into its tables.
        /// </summary>
        private DataSet data;
        /// <summary>
        /// Separate DataSet for the additional catalog tables; only the parameterless constructor
        /// builds it, and GetDsAditionals returns it as is.
        /// </summary>
        private DataSet dataAditionals;
        private List<CLS_AgrupacionesInfo> _Agrupaciones;
        private CLS_AgrupacionesSAT_BAL _AgrupacionesSAT_BAL;
        CLS_ComConBAL _ComConBAL;
        List<CLS_CompConInfo> _CompConInfos;
        /// <summary>
        /// UUID of the file being loaded, set by each LoadCFDI method from the TimbreFiscalDigital
        /// table before the duplicate checks run.
        /// </summary>
        string UUIDActive = string.Empty;
        /// <summary>
        /// Stored-UUID lookup used by CanContinueByUUID; it stays null until SetLoaderQuery is
        /// called.
        /// </summary>
        CLS_LoaderQuerys LoaderQuerys;
        /// <summary>
        /// Running suffix shared by the two DataSet event handlers; each LoadCFDI method sets it to
        /// 0 before reading its file, so the suffixes start again at 0 for every document.
        /// </summary>
        int DataSetCounter;

        #endregion Variables locales

        #region Propiedades

        /// <summary>
        /// Raw text of the current file as read from disk, before IsValid edits its local copy;
        /// Load(string) passes it to RestoreXmlSchema to write the file back after a schema repair.
        /// </summary>
        public string XmlContent { get; set; }

        /// <summary>
        /// Rows of NUM_DOC and UUID for stored documents that CanContinueByUUID allows to be
        /// replaced because Overwrite is on.
        /// </summary>
        public DataTable dtUUIDsExistentes { get; set; }

        public CLS_LoaderSettings LoaderSettings { get; set; }

        /// <summary>
        /// Must be assigned before Load(List) runs, since that method writes Title and Content on
        /// it outside its per-file try.
        /// </summary>
        public CLS_ImportMessage ImportMessage { get; internal set; }

        /// <summary>
        /// Raised once per path by Load(List) and never reset in this class, so it counts files
        /// over all calls on the instance.
        /// </summary>
        public int Counter { get; set; }

        #endregion Propiedades

        #region Metodos Publicos

        /// <summary>
        /// Builds the generic DataSet and the table of UUIDs to replace, but not dataAditionals, so
        /// GetDsAditionals returns null on an instance built this way.
        /// </summary>
        public CLS_LoaderDataSet(CLS_SolicitudInfo WSSolicitud)
        {
            data = CLS_SchemaTables.StructureGenericDataset();
            _AgrupacionesSAT_BAL = new CLS_AgrupacionesSAT_BAL();
            _Agrupaciones = _AgrupacionesSAT_BAL.GetAgreupacionesDefault();
            _ComConBAL = new CLS_ComConBAL();
            _CompConInfos = _ComConBAL.GetEntityObjects();
            dtUUIDsExistentes = CLS_SchemaTables.UUIDExistentes();
        }

        /// <summary>
        /// Builds only the additional-catalog DataSet; data stays null until SetConfig runs, so
        /// SetConfig must come before any Load call.
        /// </summary>
        public CLS_LoaderDataSet()
        {
            _AgrupacionesSAT_BAL = new CLS_AgrupacionesSAT_BAL();
            _Agrupaciones = _AgrupacionesSAT_BAL.GetAgreupacionesDefault();
            _ComConBAL = new CLS_ComConBAL();
            _CompConInfos = _ComConBAL.GetEntityObjects();
            dataAditionals = CLS_SchemaTables.StructureAditionalsDataset();
        }

        /// <summary>
        /// Replaces data and dtUUIDsExistentes with new empty structures, which drops any rows
        /// loaded before.
        /// </summary>
        public void SetConfig(CLS_SolicitudInfo WSSolicitud)
        {
            data = CLS_SchemaTables.StructureGenericDataset();
            dtUUIDsExistentes = CLS_SchemaTables.UUIDExistentes();
        }

        /// <summary>
        /// Copies the import flags into a new CLS_LoaderSettings with an empty RFCCompany.
        /// FolderErrorsDefault is not set here, so the error folder is whatever CLS_LoaderSettings
        /// supplies. BookAdditional and InitFolders run last because both read LoaderSettings.
        /// </summary>
        public void SetConfigImport(ImportType _iType, bool _overwrite, string _fErrors, string _idSolicitud, bool _importClients, bool _importSuppliers, bool _importEmployees, bool _importProducts, bool _importProductSuppliers, bool _importProductEmployees, int _solicitudId, bool _keepFiles)
        {
            LoaderSettings = new CLS_LoaderSettings()
            {
                Overwrite = _overwrite,
                Clients = _importClients,
                Suppliers = _importSuppliers,
                Employees = _importEmployees,
                Products = _importProducts,
                ProductSuppliers = _importProductSuppliers,
                ProductEmployees = _importProductEmployees,               
                IdSolicitud = _idSolicitud,
                SolicitudId = _solicitudId,
                KeepFiles = _keepFiles,
                RFCCompany = "",
            };

            BookAdditional();
            InitFolders();
        }

        /// <summary>
        /// Takes a prepared settings object as is; as in the other overload, BookAdditional and
        /// InitFolders need LoaderSettings to be set first.
        /// </summary>
        public void SetConfigImport(CLS_LoaderSettings loaderSettings)
        {
            LoaderSettings = loaderSettings;
            BookAdditional();
            InitFolders();
        }

        /// <summary>
        /// Creates the folder that failed files are moved into, so File.Move in Load(string) has a
        /// target; Directory.CreateDirectory does nothing if the folder already exists.
        /// </summary>
        void InitFolders()
        {
            if (!Directory.Exists(LoaderSettings.FolderErrorsDefault))
            {
                Directory.CreateDirectory(LoaderSettings.FolderErrorsDefault);
            }
        }

        /// <summary>
        /// For each catalog flag that is on, registers its table with AddBookAditionalToImport,
        /// passing one or two column names and false; these are the same flags Load_gMaestra_32All
        /// checks before filling the catalogs.
        /// </summary>
        void BookAdditional()
        {
            if (LoaderSettings.Clients)
            {
                AddBookAditionalToImport("eClient", new string[] { "RFC" }, false);
            }
            if (LoaderSettings.Suppliers)
            {
                AddBookAditionalToImport("eSupplier", new string[] { "RFC" }, false);
            }
            if (LoaderSettings.Employees)
            {
                AddBookAditionalToImport("eEmployee", new string[] { "NumEmpleado" }, false);
            }
            if (LoaderSettings.Products)
            {
                AddBookAditionalToImport("eProduct", new string[] { "Clave" }, false);
            }
            if (LoaderSettings.ProductSuppliers)
            {
                AddBookAditionalToImport("eProductSupplier", new string[] { "Clave", "RFCProveedor" }, false);
            }
            if (LoaderSettings.ProductEmployees)
            {
                AddBookAditionalToImport("eProductTrabajador", new string[] { "Clave", "CodigoProducto" }, false);
            }
        }

        /// <summary>
        /// Must be called before a file reaches CanContinueByUUID, which calls GetIdByUUID on this
        /// object.
        /// </summary>
        public void SetLoaderQuery(string _connectionString, string _tableName, string _fieldName)
        {
            LoaderQuerys = new CLS_LoaderQuerys(_connectionString, _tableName, _fieldName);
        }

        public DataSet GetDsAditionals()
        {
            return dataAditionals;
        }

        /// <summary>
        /// Loads the files one by one into the shared DataSet. An error in one file is caught, its
        /// path is written to the console and the loop goes on, so one bad file does not stop the
        /// batch.
        /// </summary>
        public DataSet Load(List<string> xmlPaths)
        {
            try
            {
                ImportMessage.Title = "Cargando archivos...";
                // Half of the list size, using integer division; with 10 paths the pause below
                // comes after the fifth file, and with one path constIdx is 0, so it never
                // happens.
                int constIdx = xmlPaths.Count / 2;

                int idx = 0;
                foreach (var path in xmlPaths)
                {
                    try
                    {
                        string nameOnly = Path.GetFileNameWithoutExtension(path);
                        Counter++;
                        idx++;
                        // Builds the progress line from the counters held by ImportMessage;
                        // Counter 3, Total 10 and Progress 30 give "[3 de 10] (30%) - " followed
                        // by the file name without its extension.
                        ImportMessage.Content = String.Format("[{0} de {1}] ({2}%) - {3}", ImportMessage.Counter, ImportMessage.Total, ImportMessage.Progress, nameOnly);
                        Trace.WriteLine(ImportMessage.Content + " - " + DateTime.Now.ToString());

                        Load(path);

                        if (idx == constIdx)
                        {
                            System.Threading.Thread.Sleep(1);
                        }
                    }
                    catch (Exception ex)
                    {
                        Console.WriteLine(path);
                    }
                }

                // Returns the same shared DataSet, which holds the rows of this batch plus those
                // of any earlier call.
                return data;
            }
            catch (Exception ex)
            {
                throw new Exception("LoadDataSet: " + ex.Message);
            }
        }

        /// <summary>
        /// Loads one file and returns the whole shared DataSet, not only the rows of that file.
        /// </summary>
        public DataSet LoadFile(string xmlPath)
        {
            Load(xmlPath);
            return data;
        }

        //Ejecuta UUID de método Load
        public void Load(string xmlPath)
        {
            // Retries the load of one file, up to three attempts, only for out-of-memory failures.
            // Once a result is final (_eof), the finally block files the source: it is deleted on
            // success or on a duplicate unless KeepFiles is on, or it is moved to the error folder
            // on any other error, and then the outcome is logged.
            string strException = string.Empty;
            string fileName = Path.GetFileName(xmlPath);
            string destFile = string.Empty;

            int attemp = 1;
            int attempLimit = 3;
            bool _eof = true;
            bool validateToSchema = false;

            while (attemp <= attempLimit)
            {
                try
                {
                    // Cleared on each attempt, so a failed read cannot leave the previous file's
                    // text to be written back by RestoreXmlSchema.
                    XmlContent = string.Empty;

                    if (!File.Exists(xmlPath))
                    {
                        // A missing file ends at once with this message; the finally block skips
                        // the move because the file does not exist, but still logs it.
                        throw new Exception("Por error del SAT, el archivo no se descargó.");
                    }

                    string xmlContent = File.ReadAllText(xmlPath, Encoding.UTF8);

                    XmlContent = xmlContent;

                    //Validación del XML
                    if (!IsValid(ref xmlContent))
                    {
                        throw new Exception("Este documento no es valido.");
                    }

                    string schemaVersion = GetVersion(xmlContent);

                    // Schema repair is on only when a file named validate_schema is present in the
                    // application base folder; it is checked again on every attempt.
                    validateToSchema = File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "validate_schema"));

                    // The repair rewrites the file on disk before the loaders run, and the typed
                    // loaders deserialise from xmlPath, so they read the repaired file.
                    if (validateToSchema)
                        RepairXmlSchema(xmlPath, schemaVersion);

                    switch (schemaVersion)
                    {
                        case "3.2":
                            LoadCFDI32(xmlPath, xmlContent);
                            break;
                        case "3.3":
                            LoadCFDI33(xmlPath, xmlContent);
                            break;
                        case "4.0":
                            LoadCFDI40(xmlPath, xmlContent);
                            break;
                        default:
                            // GetVersion returns an empty string when it finds no known version
                            // marker, which lands here.
                            throw new Exception("No se pudo identificar la version del xml");
                    }

                    if (validateToSchema)
                        RestoreXmlSchema(xmlPath, XmlContent);

                    _eof = true;
                    break;
                }
                catch (OutOfMemoryException e)
                {
                    attemp++;
                    // A direct out-of-memory error retries until attemp reaches the limit. With
                    // the limit at 3, the second failure marks the end and the file is logged with
                    // the error message.
                    _eof = (attemp == attempLimit);
                    if (_eof)
                        strException = e.Message;
                }
                catch (Exception ex)
                {
                    // LoadCFDI and Load_gMaestra_32All each wrap the error with the cause kept as
                    // InnerException, so an out-of-memory error inside a loading step shows up two
                    // levels down. With the limit at 3 this path checks before it counts: attempts
                    // 1 and 2 give _eof false, and attempt 3 gives true, so such a file gets three
                    // tries.
                    if (ex.InnerException != null && ex.InnerException.InnerException != null && ex.InnerException.InnerException.GetType() == typeof(OutOfMemoryException))
                    {
                        _eof = (attemp == attempLimit);
                        attemp++;
                    }
                    else
                    {
                        // Any other error is final at once, with no retry.
                        _eof = true;
                    }

                    strException = ex.Message;
                }
                finally
                {
                    // Runs on every attempt, including failed ones, so a repaired file is never
                    // left changed on disk between retries.
                    if (validateToSchema)
                    {
                        RestoreXmlSchema(xmlPath, XmlContent);
                        validateToSchema = false;
                    }

                    // Only a final outcome moves or deletes the file and writes the log; a retry
                    // leaves everything in place for the next pass of the loop.
                    if (_eof)
                    {
                        if (File.Exists(xmlPath))
                        {
                            destFile = Path.Combine(LoaderSettings.FolderErrorsDefault, fileName);

                            #region Limpieza y moviendo de archivos. 

                            //Eliminamos el archivo existente
                            if (File.Exists(destFile))
                            {
                                File.Delete(destFile);
                            }

                            // A success (empty message) and a duplicate are handled alike: the
                            // source is deleted unless KeepFiles is set. Any other message sends
                            // the file to the error folder.
                            if (string.IsNullOrEmpty(strException) || strException.Contains("El comprobante ya existe"))
                            {
                                if (!LoaderSettings.KeepFiles)
                                {
                                    if (File.Exists(xmlPath))
                                    {
                                        File.Delete(xmlPath);
                                    }
                                }
                            }
                            else
                            {
                                //Movemos el archivo
                                if (File.Exists(xmlPath))
                                {
                                    // The copy already in the error folder was deleted above,
                                    // since File.Move fails when the destination file exists.
                                    File.Move(xmlPath, destFile);
                                }
                            }

                            if (!string.IsNullOrEmpty(strException) && strException.Contains("El comprobante ya existe"))
                            {
                                if (strException.Contains("El comprobante ya existe"))
                                {
                                    // A duplicate is logged with only the bare message, without
                                    // the prefixes that the wrapping methods added.
                                    strException = "El comprobante ya existe";
                                }
                                else
                                {
                                    strException = string.Format("{0} [{1}]", strException, destFile);
                                }
                            }
                        }

                        #endregion

                        // Logs the path and the final message, which is empty for a file that
                        // loaded.
                        Load_gBitacora(xmlPath, strException);
                    }
                }

                if (_eof)
                {
                    // Ends the loop once a result is final; otherwise the while condition allows
                    // another attempt.
                    break;
                }
            }
        }

        #endregion

        #region Metodos principales/Privados

        /// <summary>
        /// Rewrites the file on disk so the direct children of cfdi:Comprobante follow the order
        /// given by CfdiNodes.Schema33(). For 3.2 and 4.0 nothing is changed, but the document is
        /// still loaded and saved back. Any error is rethrown as it is, so it reaches Load(string)
        /// and goes through its handling.
        /// </summary>
        void RepairXmlSchema(string xmlPath, string version)
        {
            try
            {
                XmlDocument document = new XmlDocument();
                document.Load(xmlPath);

                XmlNodeList list = document.GetElementsByTagName("cfdi:Comprobante");
                // The first cfdi:Comprobante element is taken as the root; if there is none,
                // invoice is null and the loop below throws.
                XmlNode invoice = list[0];

                List<XmlNode> childs = new List<XmlNode>();

                // The children are copied to a list first because the switch removes them from
                // invoice, and a live ChildNodes list cannot be walked while it is being changed.
                foreach (XmlNode child in invoice.ChildNodes)
                    childs.Add(child);

                switch (version)
                {
                    case "3.3":
                        // Every child is removed and then added back in schema order, so a child
                        // whose name matches no schema entry is not added back.
                        childs.ForEach(x => invoice.RemoveChild(x));

                        foreach (CfdiNodes nodes in CfdiNodes.Schema33())
                        {
                            for (int h = 0; h < childs.Count; h++)
                            {
                                // Substring(5) strips a five-character prefix, so "cfdi:Emisor" is
                                // compared as "Emisor".
                                if (childs[h].Name.Substring(5) == nodes.NodeName)
                                {
                                    if (nodes.NodeName.Equals("Conceptos"))
                                    {
                                        foreach (XmlNode concepts in childs[h].ChildNodes)
                                        {
                                            XmlAttributeCollection atributes = concepts.Attributes;
                                            XmlNode quantity = atributes.GetNamedItem("Cantidad");

                                            char[] valorCantidad = quantity.Value.ToArray();

                                            // Example: a Cantidad value longer than 30 characters
                                            // that holds exactly one '1' becomes "1.0"; one with
                                            // two '1's, or one of 30 characters or fewer, stays as
                                            // it is.
                                            if (valorCantidad.Length > 30) // PARA ALGUNOS XML'S QUE VIENEN SIN PUNTO DECIMAL EN EL VALOR CANTIDAD, CUANDO LA CANTIDAD ES 1
                                            {
                                                if (valorCantidad.Where(ocurrence => ocurrence.Equals('1')).Count() == 1)
                                                {
                                                    atributes.GetNamedItem("Cantidad").Value = "1.0";
                                                }
                                            }
                                        }
                                    }
                                    invoice.AppendChild(childs[h]);
                                }
                            }
                        }
                        Console.WriteLine();
                        break;

                    case "3.2":
                        break;

                    case "4.0":
                        break;
                }

                // Saves back over the source file; Load(string) later restores the original text
                // from XmlContent.
                document.Save(xmlPath);
            }
            catch (Exception ex)
            {
                throw;
            }
        }

        /// <summary>
        /// Writes the saved raw text back over the file and ignores any write error, so a failed
        /// restore does not change the result of the load.
        /// </summary>
        void RestoreXmlSchema(string xmlPath, string xmlContent)
        {
            try
            {
                File.WriteAllText(xmlPath, xmlContent);
            }
            catch (Exception ex)
            {

            }
        }


        /// <summary>
        /// Cleans the text in place and checks that it can be read into a DataSet. It either
        /// returns true or throws an exception that starts with "IsValid: ", so the caller's if
        /// never takes its false branch.
        /// </summary>
        bool IsValid(ref string XmlContent)
        {
            try
            {
                // The first two replacements swap the two listed character sequences for the
                // letters shown, and the third turns each pair of spaces into one.
                XmlContent = XmlContent.Replace("Ã¼", "ü");
                XmlContent = XmlContent.Replace("Ãœ", "Ü");
                XmlContent = XmlContent.Replace("  ", " ");
                var i = 0;
                // Adds spaces inside each NumeroPedimento value. The search literal is 17
                // characters long, so i lands on the second character of the value, and the next
                // search starts from there, so it moves on to the next occurrence. Measured on the
                // original value, the spaces go before characters 3, 6 and 11, so
                // "ABCDEFGHIJKLMNO" becomes "ABC DEF GHIJK LMNO".
                while (true)
                {
                    if (XmlContent.IndexOf("NumeroPedimento=\"", i) == -1)
                    {
                        break;
                    }
                    else
                    {
                        i = XmlContent.IndexOf("NumeroPedimento=\"", i) + 18;
                        XmlContent = XmlContent.Insert(i + 2, " ");
                        XmlContent = XmlContent.Insert(i + 6, " ");
                        XmlContent = XmlContent.Insert(i + 12, " ");
                    }
                }

                // A file that holds this download-limit text instead of an invoice is rejected
                // with its own message.
                if (XmlContent.Contains("Ya no puedes descargar más documentos. Por seguridad únicamente se permite descargar un máximo de 2,000 archivos por día."))
                {
                    throw new Exception("Limite de 2000 xml's diaros alcanzado.");
                }

                // Addenda and most complements are stripped before the DataSet read, so only the
                // nodes kept by these two methods become tables.
                RemoveAddendaNode(ref XmlContent);
                RemoveComplementosNode(ref XmlContent);

                StringReader reader = new StringReader(XmlContent);
                DataSet dataSet = new DataSet();

                // The same renaming handlers as the loaders are attached, so tables and relations
                // get unique names here too; DataSetCounter is not reset here, and LoadCFDI sets
                // it to 0 again before its own read.
                dataSet.Tables.CollectionChanging += new CollectionChangeEventHandler(Tables_CollectionChanging);
                dataSet.Relations.CollectionChanged += new CollectionChangeEventHandler(Relations_CollectionChanged);

                dataSet.ReadXml(reader);

                // Fails only when Emisor is missing while Receptor is present; a document with
                // neither passes.
                if (!dataSet.Tables.Contains("Emisor") && dataSet.Tables.Contains("Receptor"))
                {
                    throw new Exception("Este documento no es valido.");
                }

                return true;
            }
            catch (Exception ex)
            {
                throw new Exception("IsValid: " + ex.Message);
            }
        }

        /// <summary>
        /// Removes the first Addenda node that has children from the document's direct children.
        /// Because the string is rebuilt from the document GetAddendaNode parsed, the Antiguedad
        /// spelling change made there stays in the text only when an Addenda was found.
        /// </summary>
        private static void RemoveAddendaNode(ref string xmlContent)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(xmlContent))
                {
                    throw new Exception("El comprobante no tiene Contenido.");
                }

                //Obtiene el nodo de Addenda si lo tiene.
                XmlNode addendaNode = GetAddendaNode(xmlContent);

                //Si existe el Nodo de Addenda lo remueve.
                if (addendaNode != null)
                {
                    //Obtiene el nodo superior
                    XmlNode parent = addendaNode.ParentNode;

                    //Obtiene el XML completo
                    XmlDocument xmlDoc = parent.OwnerDocument;

                    //Remueve el nodo hijo que debe ser la Addenda
                    parent.RemoveChild(addendaNode);

                    //Convierte el archivo XML a string
                    StringWriter xmlWriter = new StringWriter();
                    // The document is written back through XmlTextWriter into a StringWriter, and
                    // the text it builds replaces the caller's string through ref.
                    XmlWriter output = new XmlTextWriter(xmlWriter);
                    xmlDoc.WriteTo(output);

                    //actualiza el contenido del XML.
                    xmlContent = xmlWriter.ToString();
                }
            }
            catch (Exception ex)
            {
                throw new Exception("RemoveAddendaNode: " + ex.Message);
            }
        }

        /// <summary>
        /// Parses the text and returns the first direct child of the root whose name contains
        /// "Addenda" and that has children, or null when there is none. A root with no children
        /// throws.
        /// </summary>
        private static XmlNode GetAddendaNode(string XmlContent)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(XmlContent))
                {
                    throw new Exception("No recibí los parámetros necesarios para ejecutar esta función.");
                }

                // The spelling change applies only to the parsed copy made here.
                XmlContent = XmlContent.Replace("Antigüedad", "Antiguedad");
                XmlDocument xml = new XmlDocument();

                //Intenta cargar el string XML al objeto XmlDocument
                try
                {
                    xml.LoadXml(XmlContent);
                }
                catch (Exception ex)
                {
                    throw new Exception("Error al cargar el XML: " + ex.Message);
                }

                //Valida que el XML tenga al menos un nodo
                if (xml != null)
                {
                    if (xml.DocumentElement != null)
                    {
                        //Obtiene el primer nodo del XML
                        var xmlNode = xml.DocumentElement;

                        //Valida que el nodo tenga hijos
                        if (xmlNode != null && xmlNode.ChildNodes != null && xmlNode.ChildNodes.Count > 0)
                        {
                            foreach (XmlNode node in xmlNode.ChildNodes)
                            {
                                //Valida si el Nodo se llama Addenda
                                if (node.Name.Contains("Addenda") && node.HasChildNodes)
                                {
                                    //Retorna el Nodo de Addenda
                                    return node;
                                }
                            }
                        }
                        else
                        {
                            throw new Exception("El XML no es válido.");
                        }
                    }
                }

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception("GetAddendaNode: " + ex.Message);
            }
        }

        /// <summary>
        /// Strips complement nodes that the loader does not use, in place. Inside each direct
        /// cfdi:Complemento child of the root it keeps only nodes whose name contains
        /// TimbreFiscalDigital, Pagos or ImpuestosLocales (case-insensitive), and it drops every
        /// ComplementoConcepto child of each Concepto under cfdi:Conceptos. It returns true on both
        /// paths, and IsValid ignores the value.
        /// </summary>
        private static bool RemoveComplementosNode(ref string xmlContent)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(xmlContent))
                {
                    throw new Exception("No recibí todos los parámetros para ejecutar esta función.");
                }

                XmlDocument xml = new XmlDocument();
                xml.LoadXml(xmlContent);
                XmlElement root = xml.DocumentElement;

                if (root == null)
                {
                    throw new Exception("El XML no es válido.");
                }

                foreach (XmlNode iNode in root.ChildNodes)
                {
                    if (iNode.Name.ToString().Contains("cfdi:Complemento") && iNode.HasChildNodes)
                    {
                        List<XmlNode> elementList = new List<XmlNode>();

                        foreach (XmlNode node in iNode.ChildNodes)
                        {
                            // A payroll complement stops the method at once without writing the
                            // text back, so a Nomina file keeps its content unchanged, including
                            // nodes that were marked or removed before this point.
                            if (node.Name.ToString().ToUpper().Contains("nomina:Nomina".ToUpper()) || node.Name.ToString().ToUpper().Contains("nomina12:Nomina".ToUpper()))
                            {
                                return true;
                            }

                            if (!node.Name.ToString().ToUpper().Contains("tfd:TimbreFiscalDigital".ToUpper()) &&
                                !node.Name.ToString().ToUpper().Contains("TimbreFiscalDigital".ToUpper()) &&
                                !node.Name.ToString().ToUpper().Contains("pagos10:Pagos".ToUpper()) &&
                                !node.Name.ToString().ToUpper().Contains("Pagos".ToUpper()) &&
                                !node.Name.ToString().ToUpper().Contains("implocal:ImpuestosLocales".ToUpper()) &&
                                !node.Name.ToString().ToUpper().Contains("ImpuestosLocales".ToUpper()))
                            {
                                // Nodes are collected first and removed after the loop, so the
                                // ChildNodes list is not changed while it is being walked.
                                elementList.Add(node);
                            }
                        }

                        elementList.ForEach(x => iNode.RemoveChild(x));
                    }

                    if (iNode.Name.ToString().Contains("cfdi:Conceptos") && iNode.HasChildNodes)
                    {
                        foreach (XmlNode node in iNode.ChildNodes)
                        {
                            if (node.Name.ToString().ToUpper().Contains("cfdi:Concepto".ToUpper()))
                            {
                                foreach (XmlNode item in node.ChildNodes)
                                {
                                    if (item.Name.ToString().ToUpper().Contains("cfdi:ComplementoConcepto".ToUpper()) || item.Name.ToString().ToUpper().Contains("ComplementoConcepto".ToUpper()))
                                    {
                                        node.RemoveChild(item);
                                    }
                                }
                            }
                        }
                    }
                }

                //// Convierte el archivo XML a string.
                StringWriter xmlWriter = new StringWriter();
                XmlWriter output = new XmlTextWriter(xmlWriter);
                xml.WriteTo(output);

                //Actualiza el contenido del XML.
                xmlContent = xmlWriter.ToString();

                return true;
            }
            catch (Exception ex)
            {
                throw new Exception("RemoveComplementosNode: " + ex.Message);
            }
        }

        /// <summary>
        /// Runs before each table is added during ReadXml. A table with the prefix terceros gets
        /// the current counter appended to its name, and the counter goes up, so repeated elements
        /// land in separate tables; with the counter at 0, a table named Parte becomes Parte0 and
        /// the counter becomes 1.
        /// </summary>
        private void Tables_CollectionChanging(object sender, CollectionChangeEventArgs e)
        {
            DataTable table = (DataTable)e.Element;

            if (table.Prefix.Equals("terceros"))
            {
                table.TableName = table.TableName + DataSetCounter.ToString();
                DataSetCounter++;
            }
        }

        /// <summary>
        /// Runs after each relation is added. When its child table is named exactly
        /// PorCuentadeTerceros, both the table and the relation get the counter appended, and the
        /// counter goes up.
        /// </summary>
        private void Relations_CollectionChanged(object sender, EventArgs e)
        {
            CollectionChangeEventArgs eventArgs = (CollectionChangeEventArgs)e;
            DataRelation dataRelation = (DataRelation)eventArgs.Element;

            if (dataRelation.ChildTable.TableName.Equals("PorCuentadeTerceros"))
            {
                dataRelation.ChildTable.TableName = dataRelation.ChildTable.TableName + DataSetCounter.ToString();
                dataRelation.RelationName = dataRelation.RelationName + DataSetCounter.ToString();
                DataSetCounter++;
            }
        }

        /// <summary>
        /// Picks the version by searching the raw text, in the order 3.2, 3.3 and then 4.0, each in
        /// three spellings of the attribute name. The first match wins, so a 3.2 marker anywhere in
        /// the text takes priority over a 4.0 one. It returns an empty string when none is found.
        /// </summary>
        private string GetVersion(string XmlContent)
        {
            string Resultado = string.Empty;

            if (XmlContent.Contains("VERSION=\"3.2\""))
            {
                return "3.2";
            }
            else if (XmlContent.Contains("Version=\"3.2\""))
            {
                return "3.2";
            }
            else if (XmlContent.Contains("version=\"3.2\""))
            {
                return "3.2";
            }
            else if (XmlContent.Contains("VERSION=\"3.3\""))
            {
                return "3.3";
            }
            else if (XmlContent.Contains("Version=\"3.3\""))
            {
                return "3.3";
            }
            else if (XmlContent.Contains("version=\"3.3\""))
            {
                return "3.3";
            }
            else if (XmlContent.Contains("VERSION=\"4.0\""))
            {
                return "4.0";
            }
            else if (XmlContent.Contains("Version=\"4.0\""))
            {
                return "4.0";
            }
            else if (XmlContent.Contains("version=\"4.0\""))
            {
                return "4.0";
            }

            return Resultado;
        }

        private void Load_FailImport(string UUID, string Path, string Content, string Message)
        {
            try
            {
                // NUM_DOC is the table's row count plus one, so the first failure row gets 1 and
                // the next gets 2.
                int id = data.Tables["FailImportXml"].Rows.Count + 1;

                DataRow newRow = data.Tables["FailImportXml"].NewRow();
                newRow["CVE_ENC"] = 0;
                newRow["CVE_BLOQ"] = DBNull.Value;
                newRow["FHA_ALTA"] = DateTime.Now;
                newRow["FHA_CAMBIO"] = DBNull.Value;
                // The login comes from the global current user, so GLOBAL.gUsuario must be set
                // before a failure is recorded.
                newRow["USUARIO"] = GLOBAL.gUsuario.Login;
                newRow["ULTIMOUSR"] = DBNull.Value;
                newRow["ACTUALIZADO"] = DBNull.Value;

                //Datos Miscelaneos
                newRow["NUMDOCPADRE"] = 0;
                newRow["BLQPADRE"] = 0;
                newRow["CONT_ENC"] = 1;
                newRow["NUM_DOC"] = id;
                newRow["UUID"] = UUID;
                newRow["Path"] = Path;
                newRow["Content"] = Content;
                newRow["ErrorMessage"] = Message;

                newRow.Table.Rows.Add(newRow);
            }
            catch (Exception ex)
            {
                throw new Exception("Load_FailImport: " + ex.Message);
            }
        }

        /// <summary>
        /// Reads the 3.2 text into a temporary DataSet to get the UUID from the first
        /// TimbreFiscalDigital row; a missing table or row throws and is wrapped. A UUID already
        /// present in this batch's gMaestra is skipped with no error, so Load treats it as a
        /// success. A UUID already stored ends with "El comprobante ya existe" unless Overwrite
        /// allows it. Otherwise the typed 3.2 object is loaded from the file on disk and passed on
        /// with the temporary DataSet.
        /// </summary>
        private void LoadCFDI32(string xmlPath, string xmlContent)
        {
            try
            {
                // LOAD DS
                DataSet dataSetXml = new DataSet();
                DataSetCounter = 0;
                dataSetXml.Tables.CollectionChanging += new CollectionChangeEventHandler(Tables_CollectionChanging);
                dataSetXml.Relations.CollectionChanged += new CollectionChangeEventHandler(Relations_CollectionChanged);

                dataSetXml.ReadXml(new StringReader(xmlContent));
                UUIDActive = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();

                // Single quotes in the UUID are doubled so the value fits inside the quoted string
                // of the DataTable.Select filter.
                DataRow[] dataRows = data.Tables["gMaestra"].Select("UUID = '" + dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString().Replace("'", "''") + "'");
                if (dataRows == null || dataRows.Length == 0)
                {
                    if (!CanContinueByUUID(dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString()))
                    {
                        throw new Exception("El comprobante ya existe");
                    }

                    LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante cfdi32 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(xmlPath);

                    Load_gMaestra_32All(dataSetXml, cfdi32, xmlContent, xmlPath);
                }
            }
            catch (Exception ex)
            {
                // The original exception is kept as InnerException, which is what lets
                // Load(string) spot an out-of-memory error two levels down.
                throw new Exception("LoadCFDI32: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Same flow as LoadCFDI32 for version 3.3, with the typed 3.3 object loaded from the file.
        /// </summary>
        private void LoadCFDI33(string xmlPath, string xmlContent)
        {
            try
            {
                // LOAD DS

                DataSet dataSetXml = new DataSet();
                DataSetCounter = 0;
                dataSetXml.Tables.CollectionChanging += new CollectionChangeEventHandler(Tables_CollectionChanging);
                dataSetXml.Relations.CollectionChanged += new CollectionChangeEventHandler(Relations_CollectionChanged);

                dataSetXml.ReadXml(new StringReader(xmlContent));
                UUIDActive = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();

                DataRow[] dataRows = data.Tables["gMaestra"].Select("UUID = '" + dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString().Replace("'", "''") + "'");
                if (dataRows == null || dataRows.Length == 0)
                {
                    if (!CanContinueByUUID(dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString()))
                    {
                        throw new Exception("El comprobante ya existe");
                    }

                    LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante cfdi33 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(xmlPath);

                    Load_gMaestra_33All(dataSetXml, cfdi33, xmlContent, xmlPath);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("LoadCFDI33: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Same flow for version 4.0; the typed object comes from the CFDlibSerializer V40
        /// deserializer reading the file at xmlPath.
        /// </summary>
        private void LoadCFDI40(string xmlPath, string xmlContent)
        {
            try
            {
                DataSet dataSetXml = new DataSet();
                DataSetCounter = 0;
                dataSetXml.Tables.CollectionChanging += new CollectionChangeEventHandler(Tables_CollectionChanging);
                dataSetXml.Relations.CollectionChanged += new CollectionChangeEventHandler(Relations_CollectionChanged);

                dataSetXml.ReadXml(new StringReader(xmlContent));
                UUIDActive = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();

                DataRow[] dataRows = data.Tables["gMaestra"].Select("UUID = '" + dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString().Replace("'", "''") + "'");
                if (dataRows == null || dataRows.Length == 0)
                {
                    if (!CanContinueByUUID(dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString()))
                    {
                        throw new Exception("El comprobante ya existe");
                    }

                    CFDlibSerializer.Entities.Cfd40.Comprobante cfdi40 = new CFDlibSerializer.Entities.Cfd40.Comprobante();

                    cfdi40 = CFDlibSerializer.Serializer.V40.DeserializeFromFile(xmlPath);

                    Load_gMaestra_40All(dataSetXml, cfdi40, xmlContent, xmlPath);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("LoadCFDI40: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Returns true when GetIdByUUID gives 0 or less, and also when a stored document exists
        /// and Overwrite is on; in that case its NUM_DOC and UUID are added to dtUUIDsExistentes.
        /// It returns false when the document exists and Overwrite is off.
        /// </summary>
        private bool CanContinueByUUID(string UUID)
        {
            try
            {
                bool b = false;
                int id = LoaderQuerys.GetIdByUUID(UUID);

                //Si existe algo con el mismo UUID lo pone para reemplazar
                if (id > 0)
                {
                    //Si esta marcado la opción de eliminar comprobantes con el mismo UUID.
                    if (LoaderSettings.Overwrite)
                    {
                        b = true;
                        DataRow row = dtUUIDsExistentes.NewRow();
                        row["NUM_DOC"] = id;
                        row["UUID"] = UUID;
                        dtUUIDsExistentes.Rows.Add(row);
                    }
                    else
                    {
                        //Si no tiene la opción seleccionada para eliminar el comprobante solo lo informará.
                        b = false;
                    }
                }
                else
                {
                    b = true;
                }

                return b;
            }
            catch (Exception ex)
            {
                // Only the message is kept, so an out-of-memory error here reaches Load(string) as
                // a plain Exception with no inner cause, and it is not retried.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Fills the generic tables for one 3.2 invoice in a fixed order, because later steps use
        /// the ids returned by earlier ones. step records the last stage reached, and on any error
        /// RemoveRowTablesBulk gets both ids and that step, so rows already added for this file can
        /// be taken out before the error goes up.
        /// </summary>
        private void Load_gMaestra_32All(DataSet dataSetXml, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante cfdi32, string xmlcadena, string xmlPath)
        {
            int id_gmaestra = 0;
            int id_comprobanteEnc = 0;
            int step = 0;

            try
            {
                id_gmaestra = 0;
                id_comprobanteEnc = 0;
                step = 0;

                id_gmaestra = Load_gMaestra_32(cfdi32, dataSetXml, xmlcadena);
                step = 1;
                id_comprobanteEnc = Load_gComprobanteEnc_32(cfdi32, dataSetXml, id_gmaestra);
                step = 3;
                Load_gComprobanteDet_32(cfdi32, id_comprobanteEnc);
                step = 4;
                LoadImpuestos32(cfdi32, id_gmaestra);
                step = 5;
                Load_Addenda_32_33_40(xmlPath, id_gmaestra);
                step = 6;
                Load_ValesDeDespensa_32_33_40(xmlPath, id_gmaestra);
                step = 7;
                Load_ComplementosComercioExterior_32(cfdi32, id_gmaestra);
                step = 8;
                Load_gRecibos_32_33_40(xmlPath, cfdi32, null, null, id_gmaestra, id_comprobanteEnc, dataSetXml);
                step = 11;
                LoadImpuestoLocales(cfdi32.Complemento.Any.ToList(), id_gmaestra);
                step = 13;

                // Reads Origen from the last gMaestra row, which Load_gMaestra_32 added for this
                // invoice at the start of this method.
                string _idOrigen = data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["Origen"].ToString();

                // Each catalog is filled only when its flag is on, using the same flags
                // BookAdditional used to register the tables; an error here also reaches the catch
                // with step 13.
                if (LoaderSettings.Clients)
                {
                    Load_eClient_32(cfdi32, _idOrigen);
                }
                if (LoaderSettings.Suppliers)
                {
                    Load_eSupplier_32(cfdi32, _idOrigen);
                }
                if (LoaderSettings.Employees)
                {
                    Load_eEmployee_32(dataSetXml, cfdi32, _idOrigen);
                }
                if (LoaderSettings.Products)
                {
                    Load_eProduct_32(cfdi32, _idOrigen);
                }
                if (LoaderSettings.ProductSuppliers)
                {
                    Load_eProductSupplier_32(cfdi32, _idOrigen);
                }
                if (LoaderSettings.ProductEmployees)
                {
                    Load_eEmployeeConcept_32(dataSetXml, cfdi32, _idOrigen);
                }
            }
            catch (Exception ex)
            {
                RemoveRowTablesBulk(id_gmaestra, id_comprobanteEnc, step, false);
                // The cause is kept as InnerException, so an out-of-memory error in a step sits
                // two levels under the exception that Load(string) catches.
                throw new Exception("Load_gMaestra_32All: " + ex.Message, ex);
            }
        }

        #endregion
    }
}
