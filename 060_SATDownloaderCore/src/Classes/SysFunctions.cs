/*
 * Fills the shared Global with two connection strings (ebook and password databases), a project id
 * and a project name, so other code can reach those databases. The project overload looks up
 * Projects.sys by the encrypted project id. If either string is still empty afterwards, it asks a
 * SOAP web service for the project instead. The overload without a project reads key/value pairs
 * from Lorvavex.sys. Each .sys file may be plain XML or Base64 text passed through
 * Encryption.DecryptAES, and each value taken from it is passed through Encryption.Decrypt.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Data.SqlClient;
using SATDownloaderCore.LicenseService2012;

namespace SATDownloaderCore.Classes
{
    public static class SysFunctions
    {
        private const string _projectSysFileName = "Projects.sys";
        private const string _lorvavexSysFileName = "Lorvavex.sys";

        /// <summary>
        /// The project that ConfigureConnectionString sets up and the static members run on.
        /// </summary>
        public static Global Global { get; } = new Global();

        public static void ConfigureConnectionString(int projectId)
        {
            // File names are relative, so the .sys files are looked up in the current directory.
            if (File.Exists(_projectSysFileName))
            {
                ConfigureConnectionsByProjectSys(projectId);
            }
            // The web service is used when the file is missing, holds no matching project or has
            // empty values. Strings left in Global by an earlier call stop this fallback.
            if (string.IsNullOrEmpty(Global.EbookConnectionString) || string.IsNullOrEmpty(Global.PasswordConnectionString))
            {
                ConfigureConnectionByWS(projectId);
            }
        }

        private static void ConfigureConnectionsByProjectSys(int projectId)
        {
            var xml = GetXmlDataFromSys(_projectSysFileName);
            var dtProjects = XmlToTable(xml, "project");
            // Rows store the id encrypted, so a match depends on Encryption.Encrypt giving the
            // same text for the same id.
            var projectEncrypted = Encryption.Encrypt(projectId.ToString());
            // Select returns an array even when nothing matches, and FirstOrDefault then gives
            // null, which leaves Global unchanged.
            var dr = dtProjects.Select(string.Format("ProjectId='{0}'", projectEncrypted))?.FirstOrDefault();
            if (dr == null) return;

            Global.EbookConnectionString = GenerateConnectionString(
                GetValueByRow(dr, "EbookServer"),
                GetValueByRow(dr, "EbookUser"),
                GetValueByRow(dr, "EbookPassword"),
                GetValueByRow(dr, "EbookDatabase")
            );

            Global.PasswordConnectionString = GenerateConnectionString(
                GetValueByRow(dr, "PasswordServer"),
                GetValueByRow(dr, "PasswordUser"),
                GetValueByRow(dr, "PasswordPassword"),
                GetValueByRow(dr, "PasswordDatabase")
            );
            Global.ProjectId = projectId;
            Global.ProjectName = GetValueByRow(dr, "ProjectName");
        }

        private static void ConfigureConnectionByWS(int projectId)
        {
            var project = GetProjectFromWS(projectId);
            Global.EbookConnectionString = GenerateConnectionString(
                project.EbookServer,
                project.EbookUser,
                project.EbookPassword,
                project.EbookDatabase
            );

            Global.PasswordConnectionString = GenerateConnectionString(
                project.PasswordServer,
                project.PasswordUser,
                project.PasswordPassword,
                project.PasswordDatabase
            );
            Global.ProjectId = projectId;
            Global.ProjectName = project.ConfigurationName;
        }

        private static CLS_ProjectInfo GetProjectFromWS(int projectId)
        {
            var client = new ServiceSoapClient();
            var header = new AuthSoapHd
            {
                UserName = Encryption.Encrypt(Encryption.DecryptAES("1gDNeexae/cAKiKakE3Oig==")),
                Password = Encryption.Encrypt(Encryption.DecryptAES("gU6O+syxiutuxzLfGOES8T=="))
            };
            var project = client.GetProject(header, projectId);
            return project;
        }

        /// <summary>
        /// The builder quotes values that contain separators such as ';', so each part stays a
        /// single field.
        /// </summary>
        public static string GenerateConnectionString(string server, string user, string pass, string db)
        {
            var connectionStringBuilder = new SqlConnectionStringBuilder
            {
                DataSource = server,
                UserID = user,
                Password = pass,
                InitialCatalog = db
            };
            return connectionStringBuilder.ConnectionString;
        }

        /// <summary>
        /// Overload without a project: Lorvavex.sys is mandatory here and there is no web-service
        /// fallback.
        /// </summary>
        public static void ConfigureConnectionString()
        {
            if (File.Exists(_lorvavexSysFileName))
            {
                ConfigureConnectionsByLorvavexSys();
            }
            else
            {
                throw new Exception("No se encontró el archivo Lorvavex.sys");
            }
        }

        private static void ConfigureConnectionsByLorvavexSys()
        {
            var xml = GetXmlDataFromSys(_lorvavexSysFileName);
            // Lorvavex.sys holds key/value "add" elements, read as the table "add".
            var dtKeys = XmlToTable(xml, "add");
            var server = GetValueByTable(dtKeys, "Server");
            var user = GetValueByTable(dtKeys, "Username");
            var pass = GetValueByTable(dtKeys, "Password");
            var db = GetValueByTable(dtKeys, "DbSystem");

            Global.EbookConnectionString = GenerateConnectionString(server, user, pass, db);

            server = GetValueByTable(dtKeys, "ServerPassword");
            user = GetValueByTable(dtKeys, "UsernamePassword");
            pass = GetValueByTable(dtKeys, "PasswordPassword");
            db = GetValueByTable(dtKeys, "DbPassword");
            Global.PasswordConnectionString = GenerateConnectionString(server, user, pass, db);

            var (projectId, projectName) = GetProjectDataByTable(dtKeys);
            Global.ProjectId = projectId;
            Global.ProjectName = projectName;
        }

        private static (int, string) GetProjectDataByTable(DataTable table)
        {
            // ProjectCode must decrypt to an integer; otherwise Convert.ToInt32 throws.
            var projectId = Convert.ToInt32(GetValueByTable(table, "ProjectCode"));
            var projectName = GetValueByTable(table, "ProjectName");
            return (projectId, projectName);
        }

        public static string GetLORVAVEXPassword()
        {
            var query = "select PASET from dbTABPASS where INICPW='LORVAVEX'";
            var value = (string)SQLFunctions.ExecuteScalar(query, Global.PasswordConnectionString);
            // The stored value may be Base64 (DecryptAES) or not (DecryptReverse). A null value,
            // when there is no row, counts as not Base64.
            return IsBase64String(value) ? Encryption.DecryptAES(value) : Encryption.DecryptReverse(value);
        }

        private static string GetValueByTable(DataTable table, string keyName)
        {
            // The ?[0] does not guard an empty result, so a missing key throws
            // IndexOutOfRangeException.
            var keyValue = table.Select(string.Format("key='{0}'", keyName))?[0]?["value"]?.ToString();
            return Encryption.Decrypt(keyValue);
        }

        private static string GetValueByRow(DataRow row, string columnName)
        {
            // A null row gives a null value, while a column name that does not exist throws.
            var keyValue = row?[columnName]?.ToString();
            return Encryption.Decrypt(keyValue);
        }

        private static DataTable XmlToTable(string xml, string tableName)
        {
            var dataSet = new DataSet();
            var dataTable = new DataTable();
            using (StringReader reader = new StringReader(xml))
            {
                dataSet.ReadXml(reader);
                // Tables[tableName] is null when the XML has no such element, and the callers'
                // Select then fails.
                dataTable = dataSet.Tables[tableName];
            }
            return dataTable;
        }

        private static string GetXmlDataFromSys(string sysFileName)
        {
            var content = File.ReadAllText(sysFileName);
            // Plain XML always fails the Base64 check because '<' is not a Base64 character, so it
            // is returned as it is.
            if (IsBase64String(content))
                content = Encryption.DecryptAES(content);
            return content;
        }

        public static bool IsBase64String(string str)
        {
            try
            {
                // Any exception from decoding, including one for null input, counts as not Base64.
                Convert.FromBase64String(str);
                return true;
            }
            catch { return false; }
        }
    }
}
