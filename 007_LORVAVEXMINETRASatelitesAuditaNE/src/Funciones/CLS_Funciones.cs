/*
 * Gathers helper routines for the satellite: two checks test for .sys files beside the executable,
 * and the three GetProjects*ByProjectSys methods read Projects.sys, decrypt it when its whole text
 * is Base64, load its project elements into a DataTable and turn each row's decrypted server,
 * user, password and database fields into a SQL Server connection string. Instance methods look up
 * or create eBook help and filter records, with the filter created first so its id can be stored
 * in the help. GetDimStringSAT and GetUnDimStringSAT form a reversible pair that hides random
 * characters inside Base64 text, and the rest compute an MD5 hex digest and find the newest
 * versioned reference of an executable.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Web;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.EVRERA.BusinessLayer;
using System.Data.SqlClient;
using System.Xml;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones
{
    public class CLS_Funciones
    {
        private const string ProjectsSysFileName = "Projects.sys";
        private const string LorvavexSysFileName = "Lorvavex.sys";
        private const string MinetraCorpSysFileName = "MinetraCorp.sys";

        /// <summary>
        /// Defaults to the application's base directory and can be reassigned by callers; the .sys
        /// paths in this class are built from AppDomain.CurrentDomain.BaseDirectory itself.
        /// </summary>
        public static string ExecPath { get; set; } = AppDomain.CurrentDomain.BaseDirectory;
        /// <summary>
        /// Opción donde indica si está habilitado MultiEmpresa en Auditanet (Si existe el sys de Minetra Corp)
        /// </summary>
        public static bool EsMultiEmpresaByMinetraCorpSys()
        {
            // Multi-company mode is on only when Minetra Corp's .sys file is present next to the
            // executable. The file's contents are not read here.
            try
            {
                string minetraCorpSysPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, MinetraCorpSysFileName);
                return File.Exists(minetraCorpSysPath);
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as a plain Exception whose message is prefixed with the
                // method name; the original exception is not attached as the inner exception.
                throw new Exception($"EsMultiEmpresaByMinetraCorpSys: {ex.Message}");
            }
        }

        /// <summary>
        /// Opción donde indica si está habilitado MultiEmpresa en Auditanet (Si existe el sys de Minetra Projects)
        /// </summary>
        public static bool EsMultiEmpresaByProjectsSys()
        {
            // Projects.sys is the file the three GetProjects*ByProjectSys methods read without
            // checking that it exists, so callers can test this first to avoid the
            // FileNotFoundException that File.ReadAllText raises.
            try
            {
                string projectsSysPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ProjectsSysFileName);
                return File.Exists(projectsSysPath);
            }
            catch (Exception ex)
            {
                throw new Exception($"EsMultiEmpresaByProjectsSys: {ex.Message}");
            }
        }

        /// <summary>
        /// Builds the eBook connection table: one row per project element, with PROJECTID,
        /// PROJECTNAME and a connection string from the EbookServer, EbookUser, EbookPassword and
        /// EbookDatabase fields, each value decrypted on its own after the file may already have
        /// been decrypted as a whole.
        /// </summary>
        public static DataTable GetProjectsEBookInfoByProjectSys()
        {
            try
            {
                var rawData = GetXmlDataFromSys(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ProjectsSysFileName));
                // If the XML contains no project element, XmlToTable returns null and the loop
                // below throws a NullReferenceException, which the catch rethrows.
                var projects = XmlToTable(rawData, "project");

                //DataTable
                var dt = new DataTable("EBookConnections");
                dt.Columns.Add(new DataColumn
                {
                    ColumnName = "PROJECTID",
                    DataType = typeof(string),
                });
                dt.Columns.Add(new DataColumn
                {
                    ColumnName = "PROJECTNAME",
                    DataType = typeof(string),
                });
                dt.Columns.Add(new DataColumn
                {
                    ColumnName = "ConnectionString",
                    DataType = typeof(string),
                });

                // A field missing from one project but present in another comes through as DBNull,
                // which ToString turns into an empty string; a field absent from every project
                // leaves no such column and the DataRow indexer throws.
                foreach (DataRow item in projects.Rows)
                {
                    var nRow = dt.NewRow();
                    nRow["PROJECTID"] = GetValueByRow(item, "ProjectId");
                    nRow["PROJECTNAME"] = GetValueByRow(item, "ProjectName");
                    nRow["ConnectionString"] = GenerateConnectionString(
                           GetValueByRow(item, "EbookServer"),
                           GetValueByRow(item, "EbookUser"),
                           GetValueByRow(item, "EbookPassword"),
                           GetValueByRow(item, "EbookDatabase")
                    );
                    dt.Rows.Add(nRow);
                }
                return dt;
            }
            catch (Exception)
            {
                // A bare throw keeps the original exception and stack trace, so callers see the
                // underlying error unchanged.
                throw;
            }
        }

        /// <summary>
        /// Same pipeline as the eBook table, but the connection string comes from the
        /// PasswordServer, PasswordUser, PasswordPassword and PasswordDatabase fields and the table
        /// is named PasswordConnections.
        /// </summary>
        public static DataTable GetProjectsPasswordInfoByProjectSys()
        {
            try
            {
                var rawData = GetXmlDataFromSys(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ProjectsSysFileName));
                var projects = XmlToTable(rawData, "project");

                //DataTable
                var dt = new DataTable("PasswordConnections");
                dt.Columns.Add(new DataColumn
                {
                    ColumnName = "PROJECTID",
                    DataType = typeof(string),
                });
                dt.Columns.Add(new DataColumn
                {
                    ColumnName = "PROJECTNAME",
                    DataType = typeof(string),
                });
                dt.Columns.Add(new DataColumn
                {
                    ColumnName = "ConnectionString",
                    DataType = typeof(string),
                });

                foreach (DataRow item in projects.Rows)
                {
                    var nRow = dt.NewRow();
                    nRow["PROJECTID"] = GetValueByRow(item, "ProjectId");
                    nRow["PROJECTNAME"] = GetValueByRow(item, "ProjectName");
                    nRow["ConnectionString"] = GenerateConnectionString(
                           GetValueByRow(item, "PasswordServer"),
                           GetValueByRow(item, "PasswordUser"),
                           GetValueByRow(item, "PasswordPassword"),
                           GetValueByRow(item, "PasswordDatabase")
                    );
                    dt.Rows.Add(nRow);
                }
                return dt;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Same pipeline as the eBook table, but the connection string comes from the
        /// EstuderServer, EstuderUser, EstuderPassword and EstuderDatabase fields and the table is
        /// named EstuderConnections.
        /// </summary>
        public static DataTable GetProjectsEstuderInfoByProjectSys()
        {
            try
            {
                var rawData = GetXmlDataFromSys(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ProjectsSysFileName));
                var projects = XmlToTable(rawData, "project");

                //DataTable
                var dt = new DataTable("EstuderConnections");
                dt.Columns.Add(new DataColumn
                {
                    ColumnName = "PROJECTID",
                    DataType = typeof(string),
                });
                dt.Columns.Add(new DataColumn
                {
                    ColumnName = "PROJECTNAME",
                    DataType = typeof(string),
                });
                dt.Columns.Add(new DataColumn
                {
                    ColumnName = "ConnectionString",
                    DataType = typeof(string),
                });

                foreach (DataRow item in projects.Rows)
                {
                    var nRow = dt.NewRow();
                    nRow["PROJECTID"] = GetValueByRow(item, "ProjectId");
                    nRow["PROJECTNAME"] = GetValueByRow(item, "ProjectName");
                    nRow["ConnectionString"] = GenerateConnectionString(
                           GetValueByRow(item, "EstuderServer"),
                           GetValueByRow(item, "EstuderUser"),
                           GetValueByRow(item, "EstuderPassword"),
                           GetValueByRow(item, "EstuderDatabase")
                    );
                    dt.Rows.Add(nRow);
                }
                return dt;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// SqlConnectionStringBuilder quotes values that contain semicolons, quotes or equals
        /// signs; the result uses SQL Server authentication with the given user and password, since
        /// integrated security is left at its default of off.
        /// </summary>
        private static string GenerateConnectionString(string server, string user, string pass, string db)
        {
            SqlConnectionStringBuilder sqlConnectionString = new SqlConnectionStringBuilder
            {
                DataSource = server,
                UserID = user,
                Password = pass,
                InitialCatalog = db,
            };
            return sqlConnectionString.ConnectionString;
        }

        private static string GetXmlDataFromSys(string sysFileName)
        {
            string data = File.ReadAllText(sysFileName);
            // The whole file text is tested as Base64: if it parses, it is passed to
            // CLS_Encryption.AES256_Decrypt, otherwise it is taken as plain XML; plain XML never
            // parses as Base64 because characters such as '<' are outside the Base64 alphabet.
            if (IsBase64String(data)) data = CLS_Encryption.AES256_Decrypt(data);
            return data;
        }

        /// <summary>
        /// Convert.FromBase64String throws FormatException on invalid text and
        /// ArgumentNullException on null, and both end in false; whitespace is ignored by the
        /// decoder, so line-wrapped Base64 still counts.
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

        private static DataTable XmlToTable(string xml, string tableName)
        {
            //Dataset
            DataSet dts = new DataSet();
            DataTable dt = new DataTable();
            using (StringReader theReader = new StringReader(xml))
            {
                // ReadXml infers the schema, turning repeated elements into tables named after the
                // element, so Tables[tableName] is the table of matching rows or null when there
                // is none; with DTD processing prohibited, a DTD in the file makes reading throw.
                dts.ReadXml(XmlReader.Create(theReader, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }));
                dt = dts.Tables[tableName];
            }
            return dt;
        }

        private static string GetValueByRow(DataRow row, string columnName)
        {
            // The null-conditional operators only guard a null row or a null indexer result; a
            // missing column still throws, and DBNull becomes an empty string before it reaches
            // Decrypt.
            string value = row?[columnName]?.ToString();
            return CLS_Encryption.Decrypt(value);
        }

        /// <summary>
        /// Loads programCode.exe and returns the name, plus .dll, of its highest-version referenced
        /// assembly whose name starts with dll followed by ".v"; for example with dll "Core" and
        /// references Core.v1 at 1.0 and Core.v2 at 2.0 it returns "Core.v2.dll". Any failure,
        /// including a missing executable or no matching reference (First throws on an empty
        /// sequence), returns null instead of throwing.
        /// </summary>
        public string GetReferenceVersionDll(string programCode, string dll)
        {
            try
            {
                //Sacamos la ruta del Programa
                string est_prog = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase).Replace("file:\\", "");
                // The directory comes from this assembly's CodeBase with the "file:\" prefix
                // removed, so the executable is looked for beside this DLL.
                if (!File.Exists(est_prog + "\\" + programCode + ".exe"))
                    throw new Exception("No existe el ejecutable '" + programCode + "'");
                IEnumerable<AssemblyName> refernces = Assembly.LoadFile(est_prog + "\\" + programCode + ".exe").GetReferencedAssemblies();
                var refers = refernces.Where(a => a.Name.StartsWith(dll + ".v"))
                                    .OrderByDescending(a => a.Version);
                var reference = refers.First().Name.ToString();
                if (!string.IsNullOrEmpty(reference)) reference += ".dll";
                return reference;
            }
            catch (Exception ex)
            {
                return null;
            }
        }

        /// <summary>
        /// Crea o Regresa el Id del Help
        /// </summary>
        public int GetOrCreateHelpId(string bookName, CLS_TabEstInfo helpInfo = null, string sufix = "")
        {
            try
            {
                var help = new CLS_HELP();
                // The help is keyed by the description "AYUDA-" + bookName + sufix; this lookup
                // always runs, and its result is returned unchanged when helpInfo or bookName is
                // null or the book is not found.
                int helpId = help.GetHelpId("AYUDA-" + bookName + sufix);
                // When both arguments are given and the book exists with a positive Id, the help
                // is saved with the looked-up id and Save's return value is returned, so this path
                // writes even when the help already existed. Example: bookName "gOrigen", sufix
                // "FiltradoSinNomina" and book Id 12 give description
                // AYUDA-gOrigenFiltradoSinNomina and code AF4-12FiltradoSinNomina.
                if (bookName != null && helpInfo != null)
                {
                    var book = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(bookName);
                    if (book != null && book.Id > 0)
                    {
                        return help.Save(new CLS_TabEstInfo
                        {
                            Id = helpId,
                            Header1 = helpInfo.Header1,
                            Field1 = helpInfo.Field1,
                            Header2 = helpInfo.Header2,
                            Field2 = helpInfo.Field2,
                            Code = "AF4-" + book.Id + sufix,
                            Description = "AYUDA-" + bookName + sufix,
                            TableName = book.HeaderTableName,
                            FilterId = helpInfo.FilterId
                        });
                    }
                }
                return helpId;
            }
            catch (Exception ex)
            {
                // Errors are rewrapped with the name of the method that threw, taken from
                // TargetSite, which may be a callee rather than this method, followed by the
                // original message.
                throw new Exception(String.Format("{0}(): {1}", ex.TargetSite.Name, ex.Message));
            }
        }

        /// <summary>
        /// Crea o Regresa el Id del Filtro
        /// </summary>
        public int GetOrCreateFilterId(string filterName, string templateName = null, List<CLS_TemplateFilters_Detail> filterData = null)
        {
            try
            {
                int filterId = CLS_TemplateFilters.GetFilterId(filterName);
                // Unlike the help, a filter is only created when the lookup returns 0; any other
                // id is returned as is and filterData is ignored.
                if (templateName != null && filterData != null && filterId == 0)
                {
                    // Parameters are renumbered @ftro1, @ftro2 and so on in the order of
                    // filterData, so any VariableName already on the input items is discarded.
                    int count = 1;
                    var parameters = new List<CLS_TemplateFilters_Detail>();
                    foreach (var item in filterData)
                    {
                        parameters.Add(new CLS_TemplateFilters_Detail
                        {
                            VariableName = "@ftro" + count++,
                            Concatena = item.Concatena,
                            FieldName = item.FieldName,
                            FieldDescription = item.FieldDescription,
                            FieldBookType = item.FieldBookType,
                            SectionType = item.SectionType,
                            Operator = item.Operator,
                            DefValue = item.DefValue
                        });
                    }
                    // FilterId stays 0 because this branch only runs when no filter was found;
                    // Save's result becomes the returned id.
                    var filter = new CLS_TemplateFilters
                    {
                        FilterDescription = filterName,
                        FilterSelection = CLS_TemplateFilters.GenerateFilterString(parameters, true),
                        TemplateId = new CLS_Template(templateName).Id,
                        FilterCollection = parameters,
                        FilterId = filterId
                    };
                    return filter.Save();
                }
                return filterId;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("{0}(): {1}", ex.TargetSite.Name, ex.Message));
            }
        }

        public void AyudaOrigenFiltradoSinNomina()
        {
            // GetOrCreateFilterId runs first, while the object initializer is evaluated, so the
            // filter exists before the help that refers to it is saved. The filter holds two
            // Nombre = conditions, Clientes and Proveedores, joined with "O", and is created on
            // the first call even when the gOrigen book does not exist, in which case the help is
            // only looked up.
            GetOrCreateHelpId("gOrigen", new CLS_TabEstInfo
            {
                Header1 = "ORIGEN",
                Field1 = "Nombre",
                Header2 = "DESCRIPCION",
                Field2 = "Descripcion",
                FilterId = GetOrCreateFilterId(
                        "FiltroAOrigenSN", "gOrigen",
                        new List<CLS_TemplateFilters_Detail> {
                            new CLS_TemplateFilters_Detail{
                                FieldName = "Nombre",
                                FieldDescription = "Nombre",
                                FieldBookType = "TEXTO",
                                DefValue = "Clientes",
                                SectionType = "E",
                                Concatena = "O",
                                Operator = "=",
                            },
                            new CLS_TemplateFilters_Detail{
                                FieldName = "Nombre",
                                FieldDescription = "Nombre",
                                FieldBookType = "TEXTO",
                                DefValue = "Proveedores",
                                SectionType = "E",
                                Concatena = "O",
                                Operator = "=",
                            },
                        })
            }, "FiltradoSinNomina");
        }

        public string Slice(string text, int start, int end = -1)
        {
            // A negative end means up to the end of text. Example: Slice("abcdef", 2) gives "cdef"
            // and Slice("abcdef", 0, 2) gives "ab"; a start past end or an end beyond the length
            // makes Substring throw ArgumentOutOfRangeException.
            if (end < 0)
            {
                end = text.Length;
            }
            return text.Substring(start, end - start);
        }
        public int GetKeySAT()
        {
            // DayOfWeek runs from 0 on Sunday to 6 on Saturday, so GetDimStringSAT inserts 0 to 6
            // filler characters depending on the day of encoding.
            return (int)DateTime.Today.DayOfWeek; // Dependiendo del dia de la semana sera la llave
        }
        public char GetCharacterB64SAT()
        {
            string chars = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz012345679";
            // Random.Next excludes its upper bound, so the index always falls inside the string.
            return chars.ElementAt(new Random().Next(0, chars.Length));
        }
        public string GetDimSAT(string text, int startIndex, int limitChars)
        {
            if (string.IsNullOrEmpty(text))
                return "";
            string restChars = "";
            // Text is URL-encoded, turned into UTF-8 bytes and Base64 encoded, then limitChars
            // random characters are spliced in at startIndex. Example: "ab" encodes to "YWI=";
            // with limitChars 3 and startIndex 2 the result is "YW", three random characters and
            // "I=", seven characters long. Null or empty text returns an empty string with no
            // filler.
            string encode = Convert.ToBase64String(Encoding.UTF8.GetBytes(HttpUtility.UrlEncode(text)));
            for (int i = 0; i < limitChars; i++)
            {
                restChars += GetCharacterB64SAT().ToString();
            }
            return Slice(encode, 0, startIndex) + restChars + Slice(encode, startIndex, -1);
        }
        public string GetUndimSAT(string textDimmed, int startIndex, int limitChars)
        {
            try
            {
                // There must be at least limitChars characters after startIndex to remove;
                // otherwise the exception is caught below and the result is empty.
                if (limitChars > textDimmed.Length - startIndex)
                    throw new Exception("LimiteRandomChar no hace posible la inversa");
                // Continuing the example, dropping 3 characters after index 2 restores "YWI=",
                // which decodes to "ab"; with a count that is off by 1 to 3 the remaining length
                // is not a multiple of four and FromBase64String throws.
                byte[] base64 = Convert.FromBase64String(Slice(textDimmed, 0, startIndex) + Slice(textDimmed, startIndex + limitChars, -1));
                string undim = HttpUtility.UrlDecode(Encoding.UTF8.GetString(base64)).ToString();
                // Re-encoding the decoded text must reproduce the same Base64, which turns away
                // many wrong counts whose leftover text still happens to decode.
                if (Convert.ToBase64String(Encoding.UTF8.GetBytes(HttpUtility.UrlEncode(undim))) != Convert.ToBase64String(base64))
                    throw new Exception("No es el texto inverso");
                return undim;
            }
            catch (Exception)
            {
                // Every failure, including null input, returns an empty string, which
                // GetUnDimStringSAT reads as a signal to try the next count.
                return "";
            }
        }
        public string GetUnDimStringSAT(string textDimmed)
        {
            string result = "";
            // Tries every filler count from 0 to 6 at index 2, so decoding does not need to know
            // the day the text was encoded; the first count that passes GetUndimSAT's checks wins,
            // and an empty string means none did. In the "ab" example counts 0, 1 and 2 leave 7, 6
            // and 5 characters and fail, and count 3 returns "ab".
            for (int i = 0; i < 7; i++)
            {
                result = GetUndimSAT(textDimmed, 2, i);
                if (!string.IsNullOrEmpty(result))
                {
                    break;
                }
            }
            return result;
        }
        public string GetDimStringSAT(string text)
        {
            // The insert position 2 must match the one GetUnDimStringSAT removes from.
            return GetDimSAT(text, 2, GetKeySAT());
        }

        public string ComputeMD5(string text)
        {
            using (var md5 = MD5.Create())
            {
                // Returns the 32-character lowercase hexadecimal MD5 digest of the UTF-8 bytes of
                // text; null text makes GetBytes throw ArgumentNullException.
                return BitConverter.ToString(md5.ComputeHash(Encoding.UTF8.GetBytes(text))).Replace("-", "").ToLower();
            }
        }
    }
}
