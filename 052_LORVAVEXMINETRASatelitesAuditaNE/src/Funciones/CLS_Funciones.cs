/*
 * Gathers static and instance helpers for the AuditaNET core. The static part detects marker files
 * beside the executable and turns Projects.sys into per-project SQL Server connection tables: the
 * file is read, decrypted when its whole text parses as Base64, and parsed as XML into a DataSet.
 * Each field of every project row is then decrypted before a connection string is built from it.
 * The instance part registers help and filter definitions through the eBook business layer and
 * finds the newest versioned reference of a DLL inside an executable. It also offers a reversible
 * text masking, which Base64-encodes text and inserts a weekday-dependent number of random
 * characters at index 2, and an MD5 hex digest.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Xml;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones
{
    public class CLS_Funciones
    {
        /// <summary>
        /// Defaults to the application's base directory; the methods shown here build their paths
        /// from AppDomain.CurrentDomain.BaseDirectory directly, so changing this property does not
        /// redirect them.
        /// </summary>
        public static string ExecPath { get; set; } = AppDomain.CurrentDomain.BaseDirectory;
        private const string ProjectsSysFileName = "Projects.sys";
        private const string LorvavexSysFileName = "Lorvavex.sys";
        private const string MinetraCorpSysFileName = "MinetraCorp.sys";

        /// <summary>
        /// Presence of MinetraCorp.sys beside the executable is the only signal; the file's
        /// content is never read here.
        /// </summary>
        public static bool EsMultiEmpresaByMinetraCorpSys()
        {
            try
            {
                return File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, MinetraCorpSysFileName));
            }
            catch (Exception ex)
            {
                // Failures are rethrown as a plain Exception whose message is the method name
                // followed by the original message.
                throw new Exception("EsMultiEmpresaByMinetraCorpSys: " + ex.Message);
            }
        }

        /// <summary>
        /// Same presence check as EsMultiEmpresaByMinetraCorpSys, but for Projects.sys, the file
        /// that the three project-table methods below read.
        /// </summary>
        public static bool EsMultiEmpresaByProjectsSys()
        {
            try
            {
                return File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ProjectsSysFileName));
            }
            catch (Exception ex)
            {
                throw new Exception("EsMultiEmpresaByProjectsSys: " + ex.Message);
            }
        }

        /// <summary>
        /// Builds a table with PROJECTID, PROJECTNAME and a SQL Server connection string per
        /// project element, using the Ebook-prefixed fields; File.ReadAllText throws when
        /// Projects.sys is missing, and the catch rethrows that unchanged.
        /// </summary>
        public static DataTable GetProjectsEBookInfoByProjectSys()
        {
            try
            {
                // Obtenemos el archivo
                var projectsSysFileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ProjectsSysFileName);
                // The content is decrypted only when the whole file parses as Base64; plain XML
                // passes through as it is.
                var sysFileXmlData = GetXmlDataFromSys(projectsSysFileName);

                // recorremos la información del sys en busca de los proyectos
                var projectsTable = XmlToTable(sysFileXmlData, "project");

                // Creamos tabla de destino
                var ebookConnections = new DataTable("EBookConnections");
                ebookConnections.Columns.Add(new DataColumn { ColumnName = "PROJECTID", DataType = typeof(string) });
                ebookConnections.Columns.Add(new DataColumn { ColumnName = "PROJECTNAME", DataType = typeof(string) });
                ebookConnections.Columns.Add(new DataColumn { ColumnName = "ConnectionString", DataType = typeof(string) });

                // If the XML has no project element, XmlToTable returns null and reading Rows
                // throws here; otherwise one output row is added per project element, in document
                // order.
                foreach (DataRow projectRow in projectsTable.Rows)
                {
                    // Insertamos en la tabla
                    DataRow row = ebookConnections.NewRow();
                    row["PROJECTID"] = GetValueByRow(projectRow, "ProjectId");
                    row["PROJECTNAME"] = GetValueByRow(projectRow, "ProjectName");
                    // Every field goes through GetValueByRow, which decrypts it, so each value in
                    // the file must be in the form CLS_Encryption.Decrypt accepts, even when the
                    // file as a whole is plain XML.
                    row["ConnectionString"] = GenerateConnectionString(GetValueByRow(projectRow, "EbookServer"), GetValueByRow(projectRow, "EbookUser"), GetValueByRow(projectRow, "EbookPassword"), GetValueByRow(projectRow, "EbookDatabase"));
                    ebookConnections.Rows.Add(row);
                }

                return ebookConnections;
            }
            catch (Exception ex)
            {
                // throw; keeps the original exception and stack trace; the catch adds nothing.
                throw;
            }
        }

        /// <summary>
        /// Same pipeline as GetProjectsEBookInfoByProjectSys, but the connection string comes from
        /// the Password-prefixed fields and the table is named PasswordConnections.
        /// </summary>
        public static DataTable GetProjectsPasswordInfoByProjectSys()
        {
            try
            {
                // Obtenemos el archivo
                var projectsSysFileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ProjectsSysFileName);
                var sysFileXmlData = GetXmlDataFromSys(projectsSysFileName);

                // recorremos la información del sys en busca de los proyectos
                var projectsTable = XmlToTable(sysFileXmlData, "project");

                // Creamos tabla de destino
                var passwordConnections = new DataTable("PasswordConnections");
                passwordConnections.Columns.Add(new DataColumn { ColumnName = "PROJECTID", DataType = typeof(string) });
                passwordConnections.Columns.Add(new DataColumn { ColumnName = "PROJECTNAME", DataType = typeof(string) });
                passwordConnections.Columns.Add(new DataColumn { ColumnName = "ConnectionString", DataType = typeof(string) });

                foreach (DataRow projectRow in projectsTable.Rows)
                {
                    // Insertamos en la tabla
                    DataRow row = passwordConnections.NewRow();
                    row["PROJECTID"] = GetValueByRow(projectRow, "ProjectId");
                    row["PROJECTNAME"] = GetValueByRow(projectRow, "ProjectName");
                    row["ConnectionString"] = GenerateConnectionString(GetValueByRow(projectRow, "PasswordServer"), GetValueByRow(projectRow, "PasswordUser"), GetValueByRow(projectRow, "PasswordPassword"), GetValueByRow(projectRow, "PasswordDatabase"));
                    passwordConnections.Rows.Add(row);
                }

                return passwordConnections;
            }
            catch (Exception ex)
            {
                throw;
            }
        }

        /// <summary>
        /// Same pipeline again, with the Estuder-prefixed fields and a table named
        /// EstuderConnections.
        /// </summary>
        public static DataTable GetProjectsEstuderInfoByProjectSys()
        {
            try
            {
                // Obtenemos el archivo
                var projectsSysFileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ProjectsSysFileName);
                var sysFileXmlData = GetXmlDataFromSys(projectsSysFileName);

                // recorremos la información del sys en busca de los proyectos
                var projectsTable = XmlToTable(sysFileXmlData, "project");

                // Creamos tabla de destino
                var estuderConnections = new DataTable("EstuderConnections");
                estuderConnections.Columns.Add(new DataColumn { ColumnName = "PROJECTID", DataType = typeof(string) });
                estuderConnections.Columns.Add(new DataColumn { ColumnName = "PROJECTNAME", DataType = typeof(string) });
                estuderConnections.Columns.Add(new DataColumn { ColumnName = "ConnectionString", DataType = typeof(string) });

                foreach (DataRow projectRow in projectsTable.Rows)
                {
                    // Insertamos en la tabla
                    DataRow row = estuderConnections.NewRow();
                    row["PROJECTID"] = GetValueByRow(projectRow, "ProjectId");
                    row["PROJECTNAME"] = GetValueByRow(projectRow, "ProjectName");
                    row["ConnectionString"] = GenerateConnectionString(GetValueByRow(projectRow, "EstuderServer"), GetValueByRow(projectRow, "EstuderUser"), GetValueByRow(projectRow, "EstuderPassword"), GetValueByRow(projectRow, "EstuderDatabase"));
                    estuderConnections.Rows.Add(row);
                }

                return estuderConnections;
            }
            catch (Exception ex)
            {
                throw;
            }
        }

        /// <summary>
        /// SqlConnectionStringBuilder quotes values that contain semicolons, quotes or equals
        /// signs; Integrated Security stays at its default of false, so the login uses the given
        /// user and password.
        /// </summary>
        private static string GenerateConnectionString(string server, string user, string pass, string db)
        {
            var sqlConnString = new System.Data.SqlClient.SqlConnectionStringBuilder
            {
                DataSource = server,
                UserID = user,
                Password = pass,
                InitialCatalog = db
            };
            return sqlConnString.ConnectionString;
        }

        /// <summary>
        /// Reads the whole .sys file and returns XML text, decrypting it with AES256_Decrypt when
        /// IsBase64String accepts the content.
        /// </summary>
        private static string GetXmlDataFromSys(string sysFileName)
        {
            var content = File.ReadAllText(sysFileName);
            if (IsBase64String(content))
            {
                content = CLS_Encryption.AES256_Decrypt(content);
            }
            return content;
        }
        /// <summary>
        /// Tests by attempting a full decode and catching the failure; text with characters outside
        /// the Base64 alphabet, such as XML's angle brackets, or with an invalid length returns
        /// false.
        /// </summary>
        private static bool IsBase64String(string str)
        {
            try
            {
                Convert.FromBase64String(str);
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Parses the XML into a DataSet with an inferred schema and returns the table named
        /// tableName, which holds one row per repeated element of that name, or null when there is
        /// no such element.
        /// </summary>
        private static DataTable XmlToTable(string xml, string tableName)
        {
            var dataSet = new DataSet();
            var dataTable = new DataTable();
            using (var reader = new StringReader(xml))
            using (var xmlReader = XmlReader.Create(reader, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }))
            {
                // The reader prohibits DTD processing and has no resolver, so a DOCTYPE
                // declaration makes ReadXml fail instead of resolving external content.
                dataSet.ReadXml(xmlReader);
                dataTable = dataSet.Tables[tableName];
            }
            return dataTable;
        }

        /// <summary>
        /// Reads one cell and decrypts it; a DBNull cell becomes an empty string through ToString
        /// before Decrypt, and a column missing from the row throws from the DataRow indexer.
        /// </summary>
        static string GetValueByRow(DataRow row, string columnName)
        {
            return CLS_Encryption.Decrypt(row?[columnName]?.ToString());
        }

        /// <summary>
        /// Returns the file name of the highest-versioned assembly referenced by programCode.exe
        /// whose name starts with dll followed by ".v"; any failure, including a missing executable
        /// or no matching reference, returns null.
        /// </summary>
        public string GetReferenceVersionDll(string programCode, string dll)
        {
            try
            {
                // CodeBase is a file URI; GetDirectoryName turns it into a path starting with
                // file:\, which the Replace strips to leave a local folder.
                var path = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase).Replace(@"file:\", "");

                if (!File.Exists(path + @"\" + programCode + ".exe")) throw new Exception("No existe el ejecutable '" + programCode + "'");

                var referenceVersion = Assembly.LoadFile(path + @"\" + programCode + ".exe")
                         .GetReferencedAssemblies()
                         .Where(a => a.Name.StartsWith(dll + ".v"))
                         .OrderByDescending(a => a.Version)
                         .First();

                var dllName = referenceVersion.Name.ToString();

                if (!string.IsNullOrEmpty(dllName)) dllName += ".dll";

                return dllName;
            }
            catch (Exception ex)
            {
                return null;
            }
        }

        /// <summary>
        /// Looks up the help id registered as AYUDA-{bookName}{sufix}; when bookName and helpInfo
        /// are both given and the book exists with a positive Id, it saves a help definition and
        /// returns Save's result instead.
        /// </summary>
        public int GetOrCreateHelpId(string bookName, CLS_TabEstInfo helpInfo = null, string sufix = "")
        {
            int retValue;
            try
            {

                retValue = new CLS_HELP().GetHelpId("AYUDA-" + bookName + sufix);
                /*Agrega la definición de la ayuda en caso de NO existir*/
                if (bookName != null && helpInfo != null)
                {
                    var book = new CLS_Book().GetBook(bookName);
                    // Example: book gOrigen with Id 12 and sufix FiltradoSinNomina gives Code
                    // AF4-12FiltradoSinNomina and Description AYUDA-gOrigenFiltradoSinNomina.
                    if (book != null && book.Id > 0)
                    {
                        var cLS_HELP = new CLS_HELP();
                        // The save runs whether or not the lookup found an id; the looked-up
                        // value, possibly 0, is passed as the definition's Id.
                        var helpInfo2 = new CLS_TabEstInfo
                        {
                            Id = retValue,
                            Header1 = helpInfo.Header1,
                            Field1 = helpInfo.Field1,
                            Header2 = helpInfo.Header2,
                            Field2 = helpInfo.Field2,
                            Code = "AF4-" + book.Id + sufix,
                            Description = "AYUDA-" + bookName + sufix,
                            TableName = book.HeaderTableName,
                            FilterId = helpInfo.FilterId
                        };
                        retValue = cLS_HELP.Save(helpInfo2);
                    }
                }

            }
            catch (Exception ex)
            {
                // TargetSite names the method that threw, which may be a callee rather than this
                // method; the new exception carries only that name and the message.
                throw new Exception(string.Format(string.Format("{0}(): {1}", ex.TargetSite.Name, ex.Message)));
            }
            return retValue;
        }

        /// <summary>
        /// Returns the id of the filter named filterName, creating it only when the lookup returns
        /// 0 and both templateName and filterData are supplied; otherwise the looked-up id,
        /// possibly 0, is returned unchanged.
        /// </summary>
        public int GetOrCreateFilterId(string filterName, string templateName = null, List<CLS_TemplateFilters_Detail> filterData = null)
        {
            int retValue;
            try
            {
                retValue = CLS_TemplateFilters.GetFilterId(filterName);
                /*Agrega la definición del filtro en caso de NO existir*/
                if (templateName != null && filterData != null && retValue == 0)
                {
                    var consecutivo = 1;
                    var filtersCollection = new List<CLS_TemplateFilters_Detail>();
                    // Copies each condition in list order with sequential variable names, so three
                    // entries become @ftro1, @ftro2 and @ftro3; any VariableName in the input is
                    // not used.
                    foreach (var key in filterData)
                    {
                        filtersCollection.Add(new CLS_TemplateFilters_Detail
                        {
                            VariableName = "@ftro" + (consecutivo++),
                            Concatena = key.Concatena,
                            FieldName = key.FieldName,
                            FieldDescription = key.FieldDescription,
                            FieldBookType = key.FieldBookType,
                            SectionType = key.SectionType,
                            Operator = key.Operator,
                            DefValue = key.DefValue
                        });
                    }
                    // FilterSelection is generated from the renumbered collection, and FilterId is
                    // 0 here because this branch runs only when the lookup found nothing; Save's
                    // return becomes the result.
                    retValue = new CLS_TemplateFilters
                    {
                        FilterDescription = filterName,
                        FilterSelection = CLS_TemplateFilters.GenerateFilterString(filtersCollection, true),
                        TemplateId = new CLS_Template(templateName).Id,
                        FilterCollection = filtersCollection,
                        FilterId = retValue
                    }.Save();

                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(string.Format("{0}(): {1}", ex.TargetSite.Name, ex.Message)));
            }
            return retValue;
        }

        /// <summary>
        /// The filter argument is evaluated before the help call, so FiltroAOrigenSN is found or
        /// created first and its id goes into the help definition for gOrigen with suffix
        /// FiltradoSinNomina.
        /// </summary>
        public void AyudaOrigenFiltradoSinNomina()
        {
            // The filter holds two conditions on Nombre with operator =, whose default values are
            // Clientes and Proveedores.
            GetOrCreateHelpId("gOrigen", new CLS_TabEstInfo
            {
                Header1 = "ORIGEN",
                Field1 = "Nombre",
                Header2 = "DESCRIPCION",
                Field2 = "Descripcion",
                FilterId = GetOrCreateFilterId("FiltroAOrigenSN", "gOrigen", new List<CLS_TemplateFilters_Detail>(){
                    new CLS_TemplateFilters_Detail(){FieldName = "Nombre", FieldDescription= "Nombre", FieldBookType = "TEXTO", DefValue = "Clientes", SectionType = "E", Concatena = "O", Operator = "="},
                    new CLS_TemplateFilters_Detail(){FieldName = "Nombre", FieldDescription= "Nombre", FieldBookType = "TEXTO", DefValue = "Proveedores", SectionType = "E", Concatena = "O", Operator = "="},
                })

            }, "FiltradoSinNomina");
        }

        /// <summary>
        /// Returns the characters from start up to, but not including, end, and a negative end
        /// means the end of the text. Slice("abcdef", 2) gives "cdef" and Slice("abcdef", 0, 2)
        /// gives "ab". Substring throws when start or end falls outside the text or end is less
        /// than start.
        /// </summary>
        public string Slice(string text, int start, int end = -1)
        {
            if (end < 0)
                end = text.Length;
            return text.Substring(start, end - start);
        }

        /// <summary>
        /// Gives 0 on Sunday through 6 on Saturday from the local date; GetDimStringSAT uses it as
        /// the number of random characters to insert.
        /// </summary>
        public int GetKeySAT()
        {
            return (int)DateTime.Today.DayOfWeek;
        }

        /// <summary>
        /// Draws one character from the alpha string with a new Random on each call; the character
        /// only pads the masked text and is cut out again when decoding.
        /// </summary>
        public char GetCharacterB64SAT()
        {
            var alpha = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz012345679";
            return alpha.ElementAt(new Random().Next(0, alpha.Length));
        }

        /// <summary>
        /// Masks text by URL-encoding it, Base64-encoding the UTF-8 bytes and inserting limitChars
        /// random characters at startIndex; null or empty text gives an empty string.
        /// </summary>
        public string GetDimSAT(string text, int startIndex, int limitChars)
        {
            if (String.IsNullOrEmpty(text))
                return "";

            var diming = "";
            var base64Enc = Convert.ToBase64String(Encoding.UTF8.GetBytes(System.Web.HttpUtility.UrlEncode(text)));

            for (var a = 0; a < limitChars; a++)
            {
                diming += GetCharacterB64SAT().ToString();
            }

            // Example: "ab" encodes to YWI=, so startIndex 2 with three random characters such as
            // xQz gives YWxQzI=. A startIndex beyond the Base64 length makes Slice throw.
            return Slice(base64Enc, 0, startIndex) + diming + Slice(base64Enc, startIndex, -1);
        }

        /// <summary>
        /// Reverses GetDimSAT for a known insert count by cutting limitChars characters out at
        /// startIndex and decoding the rest; any failure returns an empty string.
        /// </summary>
        public string GetUndimSAT(string textDimmed, int startIndex, int limitChars)
        {
            try
            {
                // Rejects counts that would cut past the end of the text, before any slicing.
                if (limitChars > textDimmed.Length - startIndex)
                    throw new Exception("LimiteRandomChar no hace posible la inversa");

                var decodeDiming = Convert.FromBase64String(Slice(textDimmed, 0, startIndex) + Slice(textDimmed, startIndex + limitChars, -1));
                var dedcode = System.Web.HttpUtility.UrlDecode(
                    Encoding.UTF8.GetString(decodeDiming)
                ).ToString();

                // Re-encodes the decoded text and compares the result with the decoded bytes, so a
                // cut that yields valid Base64 is still rejected unless those bytes are exactly
                // what UrlEncode produces for the decoded text.
                if (Convert.ToBase64String(
                    Encoding.UTF8.GetBytes(
                        System.Web.HttpUtility.UrlEncode(dedcode)
                    )) != Convert.ToBase64String(decodeDiming))
                    throw new Exception("No es el texto inverso");

                return dedcode;
            }
            catch (Exception ex)
            {
                return "";
            }
        }

        /// <summary>
        /// Tries insert counts 0 through 6, the range GetKeySAT can produce, and returns the first
        /// non-empty result, so text masked on one weekday decodes on another; if no count works
        /// the result is empty.
        /// </summary>
        public string GetUnDimStringSAT(string textDimmed)
        {
            var decode = "";
            // Example: for YWxQzI=, counts 0, 1 and 2 leave seven, six and five characters, which
            // are invalid Base64 lengths, and count 3 restores YWI= and returns "ab".
            for (var a = 0; a < 7; a++)
            {
                decode = GetUndimSAT(textDimmed, 2, a);
                if (!String.IsNullOrEmpty(decode))
                    break;
            }
            return decode;
        }

        /// <summary>
        /// Masks text with today's weekday number of random characters placed after the first two
        /// Base64 characters.
        /// </summary>
        public string GetDimStringSAT(string text)
        {
            return GetDimSAT(text, 2, GetKeySAT());
        }

        /// <summary>
        /// Hashes the UTF-8 bytes of text and returns 32 lowercase hex digits with BitConverter's
        /// hyphens removed; null text throws from GetBytes.
        /// </summary>
        public string ComputeMD5(string text)
        {
            using (var md5 = System.Security.Cryptography.MD5.Create())
            {
                return BitConverter.ToString(md5.ComputeHash(Encoding.UTF8.GetBytes(text)))
                      .Replace("-", "")
                      .ToLower();
            }
        }
    }
}
