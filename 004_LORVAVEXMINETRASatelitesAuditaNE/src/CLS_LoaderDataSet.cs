/*
 * Turns CFDI invoice XML files of versions 3.2, 3.3 and 4.0 into rows of an in-memory DataSet for
 * import, and logs each file's outcome. Before loading, SetConfig (or the solicitud constructor)
 * supplies the target DataSet and the table of known UUIDs. SetConfigImport supplies the settings,
 * the optional catalog books and the error folder, and SetLoaderQuery supplies the database lookup
 * used to detect duplicates. Load cleans and test-parses each file, then picks a version-specific
 * loader from the version attribute. That loader rejects or records existing UUIDs and passes a
 * parsed DataSet and a deserialized comprobante to the Load_gMaestra_*All routines that fill the
 * shared tables. Whatever the outcome, the file is then deleted, kept or moved to the error
 * folder, and a log entry is written.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Xml;

using LORVAVEX.Libraries.CFDi.Entities.Cfd32;
using LORVAVEX.Libraries.CFDi.Entities.Cfd40;
using System.Data;
using System.ComponentModel;
using System.Xml.Serialization;
using System.Net.Mail;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using CFDlibSerializer.Serializer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global;
using CFDlibSerializer.Entities.Cfd32.Addendas;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        #region Variables
        /// <summary>
        /// Target DataSet that every loaded document appends to. Rows build up across files and
        /// calls until SetConfig replaces it, and both Load(list) and LoadFile return this same
        /// instance.
        /// </summary>
        private DataSet data;
        /// <summary>
        /// Only the parameterless constructor builds this. With the other constructor it stays
        /// null, so GetDsAditionals returns null.
        /// </summary>
        private DataSet dataAditionals;
        private List<CLS_AgrupacionesInfo> _Agrupaciones;
        private CLS_AgrupacionesSAT_BAL _AgrupacionesSAT_BAL;
        private CLS_ComConBAL _ComConBAL;
        private List<CLS_CompConInfo> _CompConInfos;
        /// <summary>
        /// UUID of the document being loaded, taken from its TimbreFiscalDigital row before the
        /// duplicate check.
        /// </summary>
        private string UUIDActive;
        /// <summary>
        /// Suffix counter for renaming duplicate third-party tables and relations during ReadXml.
        /// Each version loader resets it to 0, so suffixes start at 0 for every document.
        /// </summary>
        private int DataSetCounter = 0;
        /// <summary>
        /// Only SetLoaderQuery assigns this, and CanContinueByUUID dereferences it, so
        /// SetLoaderQuery must run before any load.
        /// </summary>
        private CLS_LoaderQuerys LoaderQuerys;

        #endregion

        #region Properties
        /// <summary>
        /// Raw text of the last file read. It is assigned before cleaning, so it keeps the addenda
        /// and complements that IsValid strips from the working copy; Load clears it at the start
        /// of each file.
        /// </summary>
        public string XmlContent { get; set; }
        /// <summary>
        /// Holds (NUM_DOC, UUID) rows for documents already in the database that are being
        /// overwritten; CanContinueByUUID adds them.
        /// </summary>
        public DataTable dtUUIDsExistentes { get; set; }
        #endregion

        #region Builders

        public CLS_LoaderSettings LoaderSettings { get; set; }

        /// <summary>
        /// This can only be assigned inside the assembly. Load(list) writes Title and Content and
        /// reads Total, so it must be set before that overload is called.
        /// </summary>
        public CLS_ImportMessage ImportMessage { get; internal set; }

        /// <summary>
        /// Running file number shown in the progress text. It is incremented per file and never
        /// reset here, so a second Load(list) call continues counting from where the first stopped.
        /// </summary>
        public int Counter { get; set; }

        /// <summary>
        /// Prepares the target DataSet, the default groupings, the CompCon entities and the
        /// existing-UUID table, so loading can start without SetConfig. It does not create the
        /// additional-books DataSet.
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
        /// Creates the additional-books DataSet but not the target DataSet or the existing-UUID
        /// table, so SetConfig must be called before loading.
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
        /// Replaces both the target DataSet and the existing-UUID table with empty structures,
        /// discarding rows from earlier loads.
        /// </summary>
        public void SetConfig(CLS_SolicitudInfo WSSolicitud)
        {
            data = CLS_SchemaTables.StructureGenericDataset();

            //uuids existentes
            dtUUIDsExistentes = CLS_SchemaTables.UUIDExistentes();
        }

        /// <summary>
        /// Builds the settings from individual flags, with RFCCompany set to an empty string. It
        /// then registers the selected catalog books and makes sure the error folder exists, in the
        /// same order as the overload below.
        /// </summary>
        public void SetConfigImport(ImportType _iType, bool _overwrite, string _fErrors, string _idSolicitud,
            bool _importClients, bool _importSuppliers, bool _importEmployees, bool _importProducts,
            bool _importProductSuppliers, bool _importProductEmployees, int _solicitudId, bool _keepFiles)
        {
            LoaderSettings = new CLS_LoaderSettings()
            { Overwrite = _overwrite, Clients = _importClients, Suppliers = _importSuppliers,
              Employees = _importEmployees, Products = _importProducts, ProductSuppliers = _importProductSuppliers,
              ProductEmployees = _importProductEmployees, IdSolicitud = _idSolicitud, SolicitudId = _solicitudId,
              KeepFiles = _keepFiles, RFCCompany = ""
            };

            // BookAdditional and InitFolders both read LoaderSettings, so the settings must be
            // assigned first.
            BookAdditional();
            InitFolders();
        }
        public void SetConfigImport(CLS_LoaderSettings loaderSettings)
        {
            LoaderSettings = loaderSettings;

            BookAdditional();
            InitFolders();
        }
        
        /// <summary>
        /// Load moves failed files into this folder, so it must exist beforehand; creation is
        /// skipped when it is already there.
        /// </summary>
        private void InitFolders()
        {
            // Folder for XML with some errors
            if (!Directory.Exists(LoaderSettings.FolderErrorsDefault))
            {
                Directory.CreateDirectory(LoaderSettings.FolderErrorsDefault);
            }
        }

        /// <summary>
        /// Registers one additional book per enabled catalog flag, each with the column names that
        /// identify a row in it. For example, clients and suppliers use RFC, and product suppliers
        /// use Clave plus RFCProveedor.
        /// </summary>
        private void BookAdditional()
        {
            if (LoaderSettings.Clients) AddBookAditionalToImport("eClient", new string[] { "RFC" }, false);
            if (LoaderSettings.Suppliers) AddBookAditionalToImport("eSupplier", new string[] { "RFC" }, false);
            if (LoaderSettings.Employees) AddBookAditionalToImport("eEmployee", new string[] { "NumEmpleado" }, false);
            if (LoaderSettings.Products) AddBookAditionalToImport("eProduct", new string[] { "Clave" }, false);
            if (LoaderSettings.ProductSuppliers) AddBookAditionalToImport("eProductSupplier", new string[] { "Clave", "RFCProveedor" }, false);
            if (LoaderSettings.ProductEmployees) AddBookAditionalToImport("eProductTrabajador", new string[] { "Clave", "CodigoProducto" }, false);
        }

        /// <summary>
        /// Creates the helper whose GetIdByUUID call decides whether a UUID is already stored in
        /// the given table and field.
        /// </summary>
        public void SetLoaderQuery(string _connectionString, string _tableName, string _fieldName)
        {
            LoaderQuerys = new CLS_LoaderQuerys(_connectionString, _tableName, _fieldName);
        }
        #endregion

        #region Methods
        public DataSet GetDsAditionals()
        {
            return dataAditionals;
        }
        /// <summary>
        /// Loads each path in turn and returns the shared target DataSet. Load(string) catches its
        /// own errors, so the inner catch only sees failures from progress reporting or from the
        /// finally block's file handling; such a path is written to the console and the loop moves
        /// on. Anything escaping the loop, such as ImportMessage being null, is rethrown with a
        /// "LoadDataSet: " prefix.
        /// </summary>
        public DataSet Load(List<string> xmlPaths)
        {
            try
            {
                ImportMessage.Title = "Cargando archivos...";

                foreach (string xmlP in xmlPaths)
                {
                    try
                    {
                        string namefile = Path.GetFileNameWithoutExtension(xmlP);
                        Counter++;
                        // For example, the third file "abc.xml" with a Total of 10 shows "abc [3
                        // de 10]".
                        ImportMessage.Content = string.Format("{0} [{1} de {2}]", namefile, Counter, ImportMessage.Total);
                        Load(xmlP);
                    }
                    catch (Exception)
                    {
                        Console.WriteLine(xmlP);
                    }
                }

                return data;
            }
            catch (Exception ex)
            {
                throw new Exception("LoadDataSet: " + ex.Message);
            }
        }
        /// <summary>
        /// Loads a single file and returns the shared target DataSet, which still holds rows from
        /// any earlier loads.
        /// </summary>
        public DataSet LoadFile(string xmlPath)
        {
            Load(xmlPath);
            return data;
        }
        /// <summary>
        /// Does not throw for document problems. Any exception from reading, validating or loading
        /// is caught and kept as ErrorMessage; the finally block then decides what happens to the
        /// file and always writes the log entry.
        /// </summary>
        public void Load(string xmlPath)
        {
            string ErrorMessage = string.Empty;
            string xmlFileName = Path.GetFileName(xmlPath);
            string folder = string.Empty;

            try
            {
                XmlContent = string.Empty;
                // A missing file skips the file handling in the finally block but still gets a log
                // entry with this message.
                if (!File.Exists(xmlPath)) throw new Exception("Por error del SAT, el archivo no se descargó.");

                string xml = File.ReadAllText(xmlPath);
                XmlContent = xml;
                // IsValid rewrites xml in place through ref, so version detection and the loaders
                // both work on the cleaned text. It throws on failure rather than returning false.
                if (!IsValid(ref xml)) throw new Exception("Este documento no es valido.");

                // GetVersion returns an empty string for an unrecognised version, which falls to
                // the default branch, so that file is later moved to the error folder.
                switch (GetVersion(xml))
                {
                    case "3.2":
                        LoadCFDI32(xmlPath, xml);
                        break;
                    case "3.3":
                        LoadCFDI33(xmlPath, xml);
                        break;
                    case "4.0":
                        LoadCFDI40(xmlPath, xml);
                        break;
                    default:
                        throw new Exception("No se pudo identificar la version del xml");
                }
            }
            catch (Exception ex)
            {
                // Loaders wrap messages with prefixes such as "LoadCFDI40: ". That is why the
                // duplicate case below is matched with Contains rather than equality.
                ErrorMessage = ex.Message;
            }
            finally
            {
                if (File.Exists(xmlPath))
                {
                    // Path the file would take in the error folder. Any file already there with
                    // the same name is deleted first, because File.Move fails when the destination
                    // exists.
                    string pathError = Path.Combine(LoaderSettings.FolderErrorsDefault, xmlFileName);
                    if (File.Exists(pathError)) File.Delete(pathError);

                    // A duplicate UUID counts as handled, not failed. The file is deleted like a
                    // successful one (unless KeepFiles is set) instead of being moved to the error
                    // folder.
                    if (string.IsNullOrEmpty(ErrorMessage) || ErrorMessage.Contains("El comprobante ya existe"))
                    {
                        if (!LoaderSettings.KeepFiles)//If normal mode is disabled....Delete Old Files
                            if (File.Exists(xmlPath)) File.Delete(xmlPath);
                    }
                    else
                    {
                        //Fail: Move to Error
                        if (File.Exists(xmlPath)) File.Move(xmlPath, pathError);
                    }

                    // The duplicate message is cut to its plain form; any other message gets the
                    // error-folder path appended in brackets.
                    if (!string.IsNullOrEmpty(ErrorMessage))
                    {
                        if (ErrorMessage.Contains("El comprobante ya existe"))
                            ErrorMessage = "El comprobante ya existe";
                        else
                            ErrorMessage = string.Format("{0} [{1}]", ErrorMessage, pathError);
                    }
                }

                //Always Generate Logs
                Load_gBitacora(xmlPath, ErrorMessage);
            }
        }

        #region Shared

        /// <summary>
        /// Normalises the text, strips addenda and most complements, then test-parses the result
        /// into a throwaway DataSet. Any failure is rethrown with an "IsValid: " prefix. The
        /// parameter shadows the XmlContent property, so only the caller's local copy changes.
        /// </summary>
        private bool IsValid(ref string XmlContent)
        {
            try
            {
                // Replaces these two-character sequences with ü and Ü before any XML parsing.
                XmlContent = XmlContent.Replace("Ã¼", "ü").Replace("Ãœ", "Ü");
                // This is a single pass over non-overlapping pairs, so two spaces become one,
                // while three or four become two.
                XmlContent = XmlContent.Replace("  ", " ");

                // Restores the double spaces of the customs document number
                int position = 0;
                // Worked example: after the collapse above, a value written as "12  34  5678
                // 9012345" reads "12 34 5678 9012345". The attribute prefix is 17 characters, so
                // position lands on the second value character. Inserts at position+2, +6 and +12
                // then add a second space after "12", after "34" and after "5678", restoring "12
                // 34  5678  9012345". The next search starts past this match, so each occurrence
                // is handled once.
                while (XmlContent.IndexOf("NumeroPedimento=\"", position) != -1)
                {
                    position = XmlContent.IndexOf("NumeroPedimento=\"", position) + 18;
                    XmlContent = XmlContent.Insert(position + 2, " ");
                    XmlContent = XmlContent.Insert(position + 6, " ");
                    XmlContent = XmlContent.Insert(position + 12, " ");
                }

                // The addenda is removed first; the complement pass then parses the result again.
                RemoveAddendaNode(ref XmlContent);
                RemoveComplementosNode(ref XmlContent);

                StringReader sr = new StringReader(XmlContent);
                DataSet dsTest = new DataSet();
                // The same renaming handlers used by the loaders keep repeated third-party tables
                // from clashing while ReadXml builds the schema.
                dsTest.Tables.CollectionChanging += Tables_CollectionChanging;
                dsTest.Relations.CollectionChanged += Relations_CollectionChanged;
                dsTest.ReadXml(sr);

                // This fails only when a Receptor table was read without an Emisor table.
                if (!dsTest.Tables.Contains("Emisor") && dsTest.Tables.Contains("Receptor")) throw new Exception("Este documento no es valido.");
                return true;
            }
            catch (Exception ex)
            {
                throw new Exception("IsValid: " + ex.Message);
            }
        }

        /// <summary>
        /// Replaces xmlContent with the document minus its addenda. When no addenda is found, the
        /// text is left as it came in.
        /// </summary>
        private static void RemoveAddendaNode(ref string xmlContent)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(xmlContent))
                    throw new Exception("El comprobante no tiene Contenido.");

                // The node belongs to a document that GetAddendaNode built from its own copy,
                // where "Antigüedad" was already changed to "Antiguedad". That change therefore
                // reaches xmlContent only when an addenda is removed.
                XmlNode xmlNode = GetAddendaNode(xmlContent);
                if (xmlNode != null)
                {
                    XmlNode parentNode = xmlNode.ParentNode;
                    XmlDocument ownerDocument = parentNode.OwnerDocument;
                    parentNode.RemoveChild(xmlNode);
                    StringWriter textWriter = new StringWriter();
                    XmlWriter xmlWriter = new XmlTextWriter(textWriter);
                    ownerDocument.WriteTo(xmlWriter);
                    xmlContent = textWriter.ToString();
                }
            }
            catch (Exception ex)
            {
                throw new Exception("RemoveAddendaNode: " + ex.Message);
            }
        }

        /// <summary>
        /// Parses the text and returns the first direct child of the root whose name contains
        /// "Addenda" and that has children, or null if there is none. A root with no children
        /// throws.
        /// </summary>
        private static XmlNode GetAddendaNode(string XmlContent)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(XmlContent))
                    throw new Exception("No recibí los parámetros necesarios para ejecutar esta función.");

                XmlContent = XmlContent.Replace("Antigüedad", "Antiguedad");
                XmlDocument xml = new XmlDocument();
                try
                {
                    xml.LoadXml(XmlContent);
                }
                catch (Exception ex)
                {
                    throw new Exception("Error al cargar el XML: " + ex.Message);
                }

                if (xml != null && xml.DocumentElement != null)
                {
                    XmlNode nodoPrincipal = xml.DocumentElement;
                    if (nodoPrincipal != null && nodoPrincipal.ChildNodes != null && nodoPrincipal.ChildNodes.Count > 0)
                    {
                        foreach (XmlNode item in nodoPrincipal.ChildNodes)
                        {
                            if (item.Name.Contains("Addenda") && item.HasChildNodes)
                                return item;
                        }
                    }
                    else
                    {
                        throw new Exception("El XML no es válido.");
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
        /// From each direct Complemento child of the root, removes every node except the timbre and
        /// payment ones. It also removes ComplementoConcepto nodes from each Concepto, then
        /// reserialises. If a nomina or nomina12 node is found, it returns true at once without
        /// reserialising, so the text keeps everything, even nodes already removed in memory.
        /// Failures throw with a "RemoveComplementosNode: " prefix.
        /// </summary>
        private static bool RemoveComplementosNode(ref string xmlContent)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(xmlContent))
                    throw new Exception("No recibí todos los parámetros para ejecutar esta función.");

                XmlDocument xml = new XmlDocument();
                xml.LoadXml(xmlContent);

                XmlNode nodoPrincipal = xml.DocumentElement;
                if (nodoPrincipal == null)
                    throw new Exception("El XML no es válido.");

                foreach (XmlNode node1 in nodoPrincipal.ChildNodes)
                {
                    #region Complementos
                    if (node1.Name.ToString().Contains("cfdi:Complemento") && node1.HasChildNodes)
                    {
                        // Iterates over a copied list so that RemoveChild does not disturb the
                        // enumeration.
                        foreach (XmlNode node2 in node1.ChildNodes.Cast<XmlNode>().ToList())
                        {
                            if (node2.Name.ToString().ToUpper().Contains("nomina:Nomina".ToUpper()) || node2.Name.ToString().ToUpper().Contains("nomina12:Nomina".ToUpper()))
                            {
                                return true; // No lo elimino porque me puede ayudar para la extración.
                            }
                            else if (node2.Name.ToString().ToUpper().Contains("tfd:TimbreFiscalDigital".ToUpper())
                                        || node2.Name.ToString().ToUpper().Contains("TimbreFiscalDigital".ToUpper())
                                        || node2.Name.ToString().ToUpper().Contains("pagos10:Pagos".ToUpper())
                                        || node2.Name.ToString().ToUpper().Contains("Pagos".ToUpper())
                                )
                            {
                                // No Os Borre, me ayudan a extraer información
                            }
                            else
                            {
                                // Names are compared upper-cased with Contains. Any node whose
                                // name includes Pagos or TimbreFiscalDigital survives whatever its
                                // prefix; everything else under Complemento is removed here.
                                node1.RemoveChild(node2);
                            }
                        }
                    }
                    #endregion

                    #region Concepto
                    if (node1.Name.ToString().Contains("cfdi:Conceptos") && node1.HasChildNodes)
                    {
                        foreach (XmlNode node2 in node1.ChildNodes)
                        {
                            if (node2.Name.ToString().ToUpper().Contains("cfdi:Concepto".ToUpper()))
                            {
                                foreach (XmlNode node3 in node2.ChildNodes)
                                {
                                    if (node3.Name.ToString().ToUpper().Contains("cfdi:ComplementoConcepto".ToUpper()) || node3.Name.ToString().ToUpper().Contains("ComplementoConcepto".ToUpper()))
                                    {
                                        node2.RemoveChild(node3);
                                    }
                                }
                            }
                        }
                    }

                    #endregion
                }

                // Reached only when no payroll node was found; this writes the modified document
                // back into xmlContent.
                StringWriter textWriter = new StringWriter();
                XmlWriter xmlWriter = new XmlTextWriter(textWriter);
                xml.WriteTo(xmlWriter);

                xmlContent = textWriter.ToString();
                return true;
            }
            catch (Exception ex)
            {
                throw new Exception("RemoveComplementosNode: " + ex.Message);
            }
        }

        /// <summary>
        /// Runs before each table joins a DataSet during ReadXml. A table with the "terceros"
        /// prefix gets the counter appended, so the first becomes name0 and the next name1, and
        /// repeated third-party sections do not collide. The relation handler below shares the same
        /// counter.
        /// </summary>
        void Tables_CollectionChanging(object sender, CollectionChangeEventArgs e)
        {
            DataTable dt = (DataTable)e.Element;

            //Cuenta Terceros has duplicate entries, should change table name
            if (dt.Prefix.Equals("terceros"))
            {
                dt.TableName = dt.TableName + DataSetCounter;
                DataSetCounter++;
            }
        }
        /// <summary>
        /// Runs after each relation is added. A relation whose child table is PorCuentadeTerceros
        /// gets the counter appended to both the table name and the relation name, and the counter
        /// advances.
        /// </summary>
        void Relations_CollectionChanged(object sender, EventArgs e)
        {
            CollectionChangeEventArgs ce = (CollectionChangeEventArgs)e;
            DataRelation dr = (DataRelation)ce.Element;

            //Cuenta Terceros has duplicate entries, should change relation and table name 
            if (dr.ChildTable.TableName.Equals("PorCuentadeTerceros"))
            {
                dr.ChildTable.TableName = dr.ChildTable.TableName + DataSetCounter;
                dr.RelationName = dr.RelationName + DataSetCounter;
                DataSetCounter++;
            }
        }

        #region Version Check

        /// <summary>
        /// Searches the raw text for the version attribute in upper, capitalised and lower case,
        /// with double quotes only. 3.2 is tried before 3.3 and 4.0, so the first matching literal
        /// anywhere in the text decides. Returns an empty string when nothing matches.
        /// </summary>
        private string GetVersion(string XmlContent)
        {
            string version = string.Empty;

            if (XmlContent.Contains("VERSION=\"3.2\""))
                return "3.2";
            else if (XmlContent.Contains("Version=\"3.2\""))
                return "3.2";
            else if (XmlContent.Contains("version=\"3.2\""))
                return "3.2";
            else if (XmlContent.Contains("VERSION=\"3.3\""))
                return "3.3";
            else if (XmlContent.Contains("Version=\"3.3\""))
                return "3.3";
            else if (XmlContent.Contains("version=\"3.3\""))
                return "3.3";
            else if (XmlContent.Contains("VERSION=\"4.0\""))
                return "4.0";
            else if (XmlContent.Contains("Version=\"4.0\""))
                return "4.0";
            else if (XmlContent.Contains("version=\"4.0\""))
                return "4.0";
            else
                return version;
        }

        #endregion

        /// <summary>
        /// Appends a row to FailImportXml with the UUID, path, content and message, stamped with
        /// the current time and the global user's login. Any failure is rethrown with a
        /// "Load_FailImport: " prefix.
        /// </summary>
        private void Load_FailImport(string UUID, string Path, string Content, string Message)
        {
            try
            {
                // NUM_DOC is one more than the current row count; for example, with two rows
                // already present, the new row gets 3.
                int num_doc = data.Tables["FailImportXml"].Rows.Count + 1;
                DataRow newRowV = data.Tables["FailImportXml"].NewRow();
                newRowV["CVE_ENC"] = 0;
                newRowV["CVE_BLOQ"] = DBNull.Value;
                newRowV["FHA_ALTA"] = DateTime.Now;
                newRowV["FHA_CAMBIO"] = DBNull.Value;
                newRowV["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                newRowV["ULTIMOUSR"] = DBNull.Value;
                newRowV["ACTUALIZADO"] = DBNull.Value;
                newRowV["NUMDOCPADRE"] = 0;
                newRowV["BLQPADRE"] = 0;
                newRowV["CONT_ENC"] = 1;
                newRowV["NUM_DOC"] = num_doc;
                newRowV["UUID"] = UUID;
                newRowV["Path"] = Path;
                newRowV["Content"] = Content;
                newRowV["ErrorMessage"] = Message;

                newRowV.Table.Rows.Add(newRowV);
            }
            catch (Exception ex)
            {
                throw new Exception("Load_FailImport: " + ex.Message);
            }
        }

        #endregion

        #region 4.0

        /// <summary>
        /// Parses the cleaned 4.0 text into a fresh DataSet and reads its UUID. If
        /// CanContinueByUUID refuses, it stops with "El comprobante ya existe"; otherwise it
        /// deserialises the same text and passes both forms on. Errors are rethrown with the
        /// original kept as the inner exception.
        /// </summary>
        private void LoadCFDI40(string xmlPath, string xmlContent)
        {
            try
            {
                DataSet dsXMLTest = new DataSet();
                // Reset so that renamed tables and relations in this document start from suffix 0.
                DataSetCounter = 0;
                dsXMLTest.Tables.CollectionChanging += Tables_CollectionChanging;
                dsXMLTest.Relations.CollectionChanged += Relations_CollectionChanged;

                dsXMLTest.ReadXml(new StringReader(xmlContent));
                // Requires a TimbreFiscalDigital table with at least one row; a document without
                // one fails here.
                UUIDActive = dsXMLTest.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();

                if (!CanContinueByUUID(dsXMLTest.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString()))
                    throw new Exception("El comprobante ya existe");

                CFDlibSerializer.Entities.Cfd40.Comprobante cfdi33 = new CFDlibSerializer.Entities.Cfd40.Comprobante();
                // Unlike the 3.2 and 3.3 loaders, this builds the comprobante from the cleaned
                // text rather than re-reading the file.
                cfdi33 = CFDlibSerializer.Serializer.V40.Deserialize(xmlContent);

                Load_gMaestra_40All(dsXMLTest, cfdi33, xmlContent, xmlPath);
            }
            catch (Exception ex)
            {
                throw new Exception("LoadCFDI40: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Returns true for a new UUID, meaning a lookup id of 0 or less. For an existing UUID it
        /// returns true only when Overwrite is on, and then records the id and UUID in
        /// dtUUIDsExistentes; otherwise it returns false. Errors are rethrown with their message
        /// only.
        /// </summary>
        private bool CanContinueByUUID(string UUID)
        {
            try
            {
                bool CanContinue = false;
                int foundID = LoaderQuerys.GetIdByUUID(UUID);
                if (foundID > 0)
                {
                    if (LoaderSettings.Overwrite)
                    {
                        //Allow Overwrite
                        CanContinue = true;

                        DataRow newRow = dtUUIDsExistentes.NewRow();
                        newRow["NUM_DOC"] = foundID;
                        newRow["UUID"] = UUID;
                        dtUUIDsExistentes.Rows.Add(newRow);
                    }
                    else
                    {
                        CanContinue = false;
                    }
                }
                else
                {
                    CanContinue = true;
                }
                return CanContinue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Fills every target table for one 3.2 document in dependency order. The gMaestra row
        /// comes first because its document number keys all later rows, then the header, whose
        /// number keys the detail rows. Taxes, addenda, food vouchers, foreign trade and payment
        /// receipts follow, and the optional catalogs come last. p records the last stage
        /// completed, so a failure can roll back the rows added so far.
        /// </summary>
        private void Load_gMaestra_32All(DataSet dataSetXml, CFDlibSerializer.Entities.Cfd32.Comprobante cfdi32, string xmlcadena, string xmlPath)
        {
            int num_doc_g = 0, num_doc_enc = 0, p = 0;

            try
            {
                num_doc_g = 0; num_doc_enc = 0; p = 0;

                #region Maestra GENERAL
                num_doc_g = Load_gMaestra_32(cfdi32, dataSetXml, xmlcadena);
                p = 1;
                #endregion

                #region Encabezados
                num_doc_enc = Load_gComprobanteEnc_32(cfdi32, dataSetXml, num_doc_g);
                p = 3;
                #endregion

                #region Detalles
                Load_gComprobanteDet_32(cfdi32, num_doc_enc);
                p = 4;
                #endregion

                #region Impuestos
                LoadImpuestos32(cfdi32, num_doc_g);
                p = 5;
                #endregion

                #region Addenda
                Load_Addenda_32_33_40(xmlPath, num_doc_g);
                p = 6;
                #endregion

                #region ValesDeDespensa
                Load_ValesDeDespensa_32_33_40(xmlPath, num_doc_g);
                p = 7;
                #endregion

                #region Comercio Exterior 
                Load_ComplementosComercioExterior_32(cfdi32, num_doc_g);
                p = 8;
                #endregion

                #region Recibo de Pago
                // Passes null for the 3.3 and 4.0 comprobantes, with casts that fix the parameter
                // types, so only the 3.2 data is used.
                Load_gRecibos_32_33_40(xmlPath, cfdi32, (CFDlibSerializer.Entities.Cfd33.Comprobante)null, (CFDlibSerializer.Entities.Cfd40.Comprobante)null, num_doc_g, num_doc_enc, dataSetXml);
                p = 11;
                #endregion

                #region
                // Origen is read from the last gMaestra row, which is the one this document just
                // added.
                string origen = data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["Origen"].ToString();

                // Each catalog load runs only when its flag is set in LoaderSettings. A failure in
                // any of them rolls back with p at 11.
                if (LoaderSettings.Clients) Load_eClient_32(cfdi32, origen);
                if (LoaderSettings.Suppliers) Load_eSupplier_32(cfdi32, origen);
                if (LoaderSettings.Employees) Load_eEmployee_32(dataSetXml, cfdi32, origen);
                if (LoaderSettings.Products) Load_eProduct_32(cfdi32, origen);
                if (LoaderSettings.ProductSuppliers) Load_eProductSupplier_32(cfdi32, origen);
                if (LoaderSettings.ProductEmployees) Load_eEmployeeConcept_32(dataSetXml, cfdi32, origen);
                #endregion
            }
            catch (Exception ex)
            {
                //p for Rows, 0 is By Default
                RemoveRowTablesBulk(num_doc_g, num_doc_enc, p, false);
                // RemoveRowTablesBulk has already been called before this rethrow, with the
                // document numbers and stage reached; a number still at 0 means that stage was
                // never reached.
                throw new Exception("Load_gMaestra_32All: " + ex.Message);
            }
        }
        #endregion

        #region 3.3

        /// <summary>
        /// Same steps as the 4.0 loader, except that the 3.3 comprobante is deserialised from the
        /// file on disk. It therefore still contains the addenda and complements stripped from
        /// xmlContent.
        /// </summary>
        private void LoadCFDI33(string xmlPath, string xmlContent)
        {
            try
            {
                DataSet dsXMLTest = new DataSet();
                DataSetCounter = 0;
                dsXMLTest.Tables.CollectionChanging += Tables_CollectionChanging;
                dsXMLTest.Relations.CollectionChanged += Relations_CollectionChanged;

                dsXMLTest.ReadXml(new StringReader(xmlContent));
                UUIDActive = dsXMLTest.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();

                if (!CanContinueByUUID(dsXMLTest.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString()))
                    throw new Exception("El comprobante ya existe");

                CFDlibSerializer.Entities.Cfd33.Comprobante cfdi33 = CFDlibSerializer.Entities.Cfd33.Comprobante.LoadFromFile(xmlPath);

                Load_gMaestra_33All(dsXMLTest, cfdi33, xmlContent, xmlPath);
            }
            catch (Exception ex)
            {
                throw new Exception("LoadCFDI33: " + ex.Message, ex);
            }
        }

        #endregion

        #region 3.2

        /// <summary>
        /// Same steps as the 3.3 loader for version 3.2, also deserialising from the file on disk
        /// and feeding Load_gMaestra_32All.
        /// </summary>
        private void LoadCFDI32(string xmlPath, string xmlContent)
        {
            try
            {
                DataSet dsXMLTest = new DataSet();
                DataSetCounter = 0;
                dsXMLTest.Tables.CollectionChanging += Tables_CollectionChanging;
                dsXMLTest.Relations.CollectionChanged += Relations_CollectionChanged;

                dsXMLTest.ReadXml(new StringReader(xmlContent));
                UUIDActive = dsXMLTest.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();

                if (!CanContinueByUUID(dsXMLTest.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString()))
                    throw new Exception("El comprobante ya existe");

                CFDlibSerializer.Entities.Cfd32.Comprobante cfdi32 = CFDlibSerializer.Entities.Cfd32.Comprobante.LoadFromFile(xmlPath);

                Load_gMaestra_32All(dsXMLTest, cfdi32, xmlContent, xmlPath);
            }
            catch (Exception ex)
            {
                throw new Exception("LoadCFDI32: " + ex.Message, ex);
            }
        }

        #endregion

        #endregion

    }
}
