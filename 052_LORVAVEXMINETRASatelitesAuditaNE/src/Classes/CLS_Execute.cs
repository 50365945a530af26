/*
 * Runs one command-line option against a project and reports the outcome as a pipe-delimited
 * Response. ExecuteOption splits the argument string on spaces, then Login reads or reuses the
 * shared global CONFIG, tests the database connection, checks the user and stores the option key
 * and trailing parameters. A switch then applies the optional project switch, which rewrites the
 * global connection strings, and calls one Perform or Sync method. Each Perform method stores its
 * success in ResponseSZ through GetResponseFromString and throws on failure, and ExecuteOption
 * turns any exception into an OK-false Response. The two viewer options run on a joined STA thread
 * that reports failure only through the ErrorMessage field.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.ServiceModel.Description;
using System.Text.RegularExpressions;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes
{
    /// <summary>
    /// State set by Login and the Perform methods stays on the instance between calls.
    /// ParameterList is replaced only when more than three arguments arrive, so a later call with
    /// fewer arguments keeps the earlier list.
    /// </summary>
    public class CLS_Execute
    {
        private int IdProject;
        /// <summary>
        /// Set by Login from the third space-separated argument; ExecuteOption switches on it with
        /// exact, case-sensitive matches, so "anct" reaches the default branch.
        /// </summary>
        public string OptionKey { get; set; }
        /// <summary>
        /// Holds the arguments from the fourth onward, in order. It is null when the first Login on
        /// this instance saw three or fewer arguments. Any [ProjectId=n] token stays in the list
        /// and takes up a position.
        /// </summary>
        public List<string> ParameterList { get; set; }
        /// <summary>
        /// Base folder passed to ExecuteOption; handed to the process objects and used to resolve a
        /// relative import error path.
        /// </summary>
        private string ExecutionPath { get; set; }
        /// <summary>
        /// Written only by the two Sync viewer methods on their worker thread and read by
        /// RunProcess after Join; a non-blank value makes RunProcess throw.
        /// </summary>
        private string ErrorMessage = string.Empty;
        /// <summary>
        /// Result returned by ExecuteOption: a fresh Response until a Perform method or RunProcess
        /// replaces it on success, or the catch in ExecuteOption replaces it on failure.
        /// </summary>
        private LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response ResponseSZ = new LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response();
        /// <summary>
        /// First pipe field of every result string built in this class, so it becomes Campo1 of the
        /// response data.
        /// </summary>
        private string IDbitacora = "1";
        /// <summary>
        /// Keeps the Path from the latest Login call.
        /// </summary>
        private string PathCorp = string.Empty;

        public CLS_Execute()
        {
        }

        /// <summary>
        /// Returns an empty string on success or a message on failure; it does not throw, since
        /// every exception's message is returned. The first two arguments go to the user existence
        /// check, the first alone to the user lookup, the third is the option key and the rest form
        /// ParameterList. Example: the arguments "u p ANDA 30" give OptionKey "ANDA" and
        /// ParameterList ["30"].
        /// </summary>
        public string Login(string[] Parameters, string Path)
        {
            try
            {
                this.PathCorp = Path;

                // Configuration is read only when there is no global CONFIG or its system
                // connection string is empty. A second Login in the same process therefore reuses
                // whatever the previous run left there, including a project switch.
                if (LORVAVEX.EVRERA.GLOBAL.CONFIG == null || string.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
                {
                    LORVAVEX.EVRERA.GLOBAL.CONFIG = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Lorvavex", Path);
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Read();

                    // SIST receives the Estuder string and BOOK the System string, the same cross
                    // mapping VerifySelectProject applies after a project switch.
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_SIST = LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS = LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CLAVE_SISTEMA = "BlackListsNET";
                }

                // The connection test runs before the user check, and its failure message names
                // the project currently held in CONFIG.
                if (!LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
                {
                    return $"No fue posible conectarse con los datos de conexion: {LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName}";
                }

                // With fewer than two arguments there are no credentials, so the method returns
                // the missing-data message before any index past the array is read.
                if (Parameters.Length > 1)
                {
                    if (LORVAVEX.EVRERA.Classes.CLS_USUARIO.ExistUsuario_(Parameters[0], Parameters[1]))
                    {
                        // The user found here is stored in the global gUsuario, where any code
                        // that reads it sees it.
                        LORVAVEX.EVRERA.GLOBAL.gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(Parameters[0]);
                    }
                    else
                    {
                        return "El usuario especificado no existe, favor de verificar los datos.";
                    }
                }
                else
                {
                    return "No se establecieron los datos de usuario";
                }

                // The option key is required and the parameters are optional. With exactly three
                // arguments ParameterList is left as it was, which is null on a fresh instance.
                if (Parameters.Length > 2)
                {
                    this.OptionKey = Parameters[2];

                    if (Parameters.Length > 3)
                    {
                        ParameterList = new List<string>();

                        for (int i = 3; i < Parameters.Length; i++)
                        {
                            ParameterList.Add(Parameters[i]);
                        }

                    }
                }
                else
                {
                    return "No se ha especificado la opción a ejecutar";
                }

                return string.Empty;
            }
            catch (Exception Ex)
            {
                // Any exception, such as a failure while reading the configuration, becomes the
                // returned message, and ExecuteOption throws it on.
                return Ex.Message;
            }
        }

        /// <summary>
        /// Entry point. Id is passed to the process objects that accept it, args is the whole
        /// space-separated command line, and path becomes ExecutionPath. Exceptions raised in the
        /// try become an OK-false Response. OK is true only when the selected method sets it after
        /// finishing.
        /// </summary>
        public object ExecuteOption(string Id, string args, string path)
        {
            try
            {
                // Splitting on single spaces leaves quote characters inside the tokens, so a
                // quoted path with spaces spreads over several entries; PerformIportarXMLManual
                // rebuilds it from the raw args. Two spaces in a row produce an empty entry that
                // shifts every later position.
                string[] Params = args.Split(' ');

                this.ExecutionPath = path;

                // A non-empty result is a failure message. Throwing sends it to the catch below,
                // so the caller receives it as the response description.
                string Login_Result = this.Login(Params, path);
                if (!string.IsNullOrEmpty(Login_Result))
                    throw new Exception(Login_Result);

                // Every implemented option first applies the optional [ProjectId=n] parameter,
                // which switches the global connection strings before the work starts. The
                // positional parameters must come before that token, because each Perform method
                // reads from position 0.
                switch (this.OptionKey)
                {
                    case "CHK":
                        // CHK always ends with a not-implemented message in an OK-false response.
                        throw new Exception("Proceso no implementado. (En desarrollo...)");

                    case "ANCT":
                        this.VerifySelectProject(ParameterList);
                        PerformAnalisisMetadatos(Id);
                        break;

                    case "ANCM":
                        this.VerifySelectProject(ParameterList);
                        PerformEnvioSolicitud(Id);
                        break;

                    case "ANDA":
                        this.VerifySelectProject(ParameterList);
                        PerformDescargaCFDI();
                        break;

                    case "ANDB":
                        this.VerifySelectProject(ParameterList);
                        PerformImportacionCFDI();
                        break;

                    case "ANRI":
                        this.VerifySelectProject(ParameterList);
                        PerformIportarXMLManual(Id, ParameterList, args);
                        break;

                    case "ANRM":
                        this.VerifySelectProject(ParameterList);
                        // Both viewer options set this process's browser emulation value and the
                        // JSON content-type key before starting the worker thread. The JSON
                        // helper's boolean result is not checked here, so a failure there does not
                        // stop the option.
                        ConfigureIEBrowserEmulator();
                        AddJSONReadRegistryKey();
                        // RunProcess blocks until the thread ends. The viewer method records any
                        // failure in ErrorMessage, and RunProcess turns it into an exception that
                        // reaches the catch below.
                        RunProcess(SyncPerformVisorFacturasO, ParameterList);
                        break;

                    case "ANRN":
                        this.VerifySelectProject(ParameterList);

                        ConfigureIEBrowserEmulator();
                        AddJSONReadRegistryKey();
                        RunProcess(SyncPerformVisorFacturasEmitidasRecibidas, ParameterList);
                        break;

                    default:
                        throw new Exception($"La opción especificada [{this.OptionKey}] no existe");
                }

                return ResponseSZ;
            }
            catch (Exception Ex)
            {
                // Builds ten pipe fields: IDbitacora, False, the message and seven empty fields.
                // bool.ToString gives "False", which GetResponseFromString lowercases and compares
                // with "true". A message that contains '|' is cut at its first pipe in
                // Description, because the extra fields shift past the tenth.
                ResponseSZ = GetResponseFromString(string.Format("{0}|{1}|{2}|||||||", IDbitacora, false, Ex.Message));
                return ResponseSZ;
            }
        }

        /// <summary>
        /// Parses a pipe-delimited result string. Field [1] sets OK and field [2] sets Description,
        /// and fields [0] to [9] become one row of a table with columns Campo1 to Campo10 whose
        /// dataset XML goes into Data. With fewer than ten fields the Response keeps its default
        /// OK, Description and Data. Fields after the tenth are dropped.
        /// </summary>
        private LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response GetResponseFromString(string _result)
        {
            LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response Response_99 = new LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response();

            try
            {
                string[] strPreResult = _result.Split('|');

                // Example: "1|True|Proceso finalizado correctamente.|||||||" splits into exactly
                // ten entries. OK becomes true, Description is the message, and Campo4 to Campo10
                // hold empty strings.
                if (strPreResult.Length >= 10)
                {
                    Response_99.OK = strPreResult[1].Trim().ToLower() == "true";
                    Response_99.Description = strPreResult[2];

                    //Generar el Data para la adaptacion funcional a Lorvavex
                    System.Data.DataTable Table = new System.Data.DataTable("Response");

                    // Column names count from 1 while the row loop indexes from 0, so Campo1 holds
                    // field [0], the IDbitacora value.
                    for (int i = 1; i <= 10; i++)
                    {
                        Table.Columns.Add(string.Format("Campo{0}", i.ToString()), typeof(string));
                    }

                    System.Data.DataRow row = Table.NewRow();
                    for (int i = 0; i < 10; i++)
                    {
                        row[i] = strPreResult[i];
                    }

                    Table.Rows.Add(row);

                    System.Data.DataSet dataSet = new System.Data.DataSet("Result");
                    dataSet.Tables.Add(Table);

                    // The XML takes its element names from the dataset "Result", the table
                    // "Response" and the ten column names.
                    Response_99.Data = dataSet.GetXml();
                }

                return Response_99;
            }
            catch (Exception Ex)
            {
                // Rethrows with only the message, so callers see a plain Exception without the
                // original type or stack trace.
                throw new Exception(Ex.Message);
            }
        }

        /// <summary>
        /// Sobrecarga del metodo
        /// </summary>
        /// <param name="idProject"></param>
        private void VerifySelectProject(int idProject)
        {
            // Same project switch as the list overload, but it takes the id directly. An id of
            // zero or below leaves CONFIG untouched, and Convert.ToInt32 on an int returns it
            // unchanged.
            if (Convert.ToInt32(idProject) > 0)
            {
                // The local project lookup is tried first; the license service is asked only when
                // it returns null.
                CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo project = new CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                    .GetProjectFromSys(Convert.ToInt32(idProject));

                if (project == null)
                {
                    using (CoreFoundation.MinetraLicenseService.Service serviceProject = new CoreFoundation.MinetraLicenseService.Service())
                    {
                        serviceProject.AuthSoapHdValue = new CoreFoundation.MinetraLicenseService.AuthSoapHd();
                        // The service credentials pass through AES256_Decrypt and then Encrypt,
                        // and the results fill the SOAP header's user name and password.
                        serviceProject.AuthSoapHdValue.UserName = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_SERVICE_USER>"));
                        serviceProject.AuthSoapHdValue.Password = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_SERVICE_PASSWORD>"));

                        CoreFoundation.MinetraLicenseService.CLS_ProjectInfo projectFromSys = serviceProject.GetProject(Convert.ToInt32(idProject));

                        if (projectFromSys == null)
                        {
                            throw new Exception($"No fue posible encontrar al proyecto [{idProject}] especificado en el Projects.sys");
                        }

                        // A project rebuilt from the service record gets IdSerial 0 and an empty
                        // LicenseSerial, so LicenseCode becomes "0" below.
                        project = new CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo()
                        {
                            EstuderDatabase = projectFromSys.EstuderDatabsase,
                            PasswordDatabase = projectFromSys.PasswordDatabase,
                            EbookDatabase = projectFromSys.EbookDatabase,
                            PasswordPassword = projectFromSys.PasswordPassword,
                            ConfigurationName = projectFromSys.ConfigurationName,
                            PasswordServer = projectFromSys.PasswordServer,
                            PasswordUser = projectFromSys.PasswordUser,
                            IdSerial = 0,
                            Id = projectFromSys.Id,
                            LicenseObjectId = projectFromSys.LicenseObjectId,
                            LicenseSerial = string.Empty
                        };
                    }
                }

                // Copies the project fields into the shared global CONFIG, so later reads of
                // CONFIG see this project.
                LORVAVEX.EVRERA.GLOBAL.CONFIG.DbEstuder = project.EstuderDatabase;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.DbPass = project.PasswordDatabase;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.DbSystem = project.EbookDatabase;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.Password = project.PasswordPassword;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName = project.ConfigurationName;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.Server = project.PasswordServer;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.Username = project.PasswordUser;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseCode = project.IdSerial.ToString();
                LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode = project.Id.ToString();
                LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseObjectId = project.LicenseObjectId;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial = project.LicenseSerial;

                // A non-empty user name selects SQL authentication with server, uid, pwd and
                // database. An empty one selects integrated security with only catalog and server.
                // Example: server S1, user u, password p and DbSystem Book give
                // "server=S1;uid=u;pwd=p;database=Book". Server, the password and the three
                // database names must be non-null here, because ToString and Trim are called on
                // them.
                if (!string.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.Username))
                {
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = string.Format(
                    "server={0};uid={1};pwd={2};database={3}", LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Username.ToString().Trim(),
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Password.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.DbSystem.ToString().Trim());
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString = string.Format(
                                   "server={0};uid={1};pwd={2};database={3}", LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Username.ToString().Trim(),
                                   LORVAVEX.EVRERA.GLOBAL.CONFIG.Password.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.DbPass.ToString().Trim());
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString = string.Format(
                    "server={0};uid={1};pwd={2};database={3}", LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Username.ToString().Trim(),
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Password.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.DbEstuder.ToString().Trim());
                }
                else
                {
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = string.Format(
                   "Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                   LORVAVEX.EVRERA.GLOBAL.CONFIG.DbSystem.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim());
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString = string.Format(
                                   "Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                                   LORVAVEX.EVRERA.GLOBAL.CONFIG.DbPass.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim());
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString = string.Format(
                    "Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.DbEstuder.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim());
                }

                // SIST again receives the Estuder string and BOOK the System string, matching the
                // mapping in Login.
                LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_SIST = LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS = LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.CLAVE_SISTEMA = "AuditaNET";

                // The connection is tested only after CONFIG has been overwritten. On failure the
                // global settings still point at the new project while the exception travels up.
                if (!LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
                {
                    throw new Exception($"No fue posible contectarse al proyecto especificado: {idProject}");
                }
            }
        }

        /// <summary>
        /// Finds the first parameter that contains "[ProjectId=" (case-sensitive) and uses the
        /// first run of digits in it as the project id. With a null or empty list, or no such
        /// parameter, CONFIG keeps the settings from Login. Example: "[ProjectId=12]" gives 12,
        /// while "[ProjectId=]" matches no digits, so Convert.ToInt32 of the empty match throws
        /// FormatException.
        /// </summary>
        private void VerifySelectProject(List<string> paramList)
        {
            if (paramList != null && paramList.Count > 0)
            {
                string idProject = paramList.Find(x => x.Contains("[ProjectId="));

                if (string.IsNullOrEmpty(idProject) == false)
                {
                    // The digits can come from anywhere in the token: "x7[ProjectId=12]" yields 7,
                    // not 12.
                    string parseProject = Regex.Match(idProject, @"\d+").Value;

                    CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo project = new CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                        .GetProjectFromSys(Convert.ToInt32(parseProject));

                    // Falls back to the license service only when the local lookup returns null,
                    // with the same credential handling as the int overload.
                    if (project == null)
                    {
                        using (CoreFoundation.MinetraLicenseService.Service serviceProject = new CoreFoundation.MinetraLicenseService.Service())
                        {
                            serviceProject.AuthSoapHdValue = new CoreFoundation.MinetraLicenseService.AuthSoapHd();
                            serviceProject.AuthSoapHdValue.UserName = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_SERVICE_USER>"));
                            serviceProject.AuthSoapHdValue.Password = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_SERVICE_PASSWORD>"));

                            CoreFoundation.MinetraLicenseService.CLS_ProjectInfo projectFromSys = serviceProject.GetProject(Convert.ToInt32(parseProject));

                            if (projectFromSys == null)
                            {
                                // Throws like the int overload, so the caller gets an OK-false
                                // response.
                                throw new Exception(String.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", parseProject));
                            }

                            project = new CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo()
                            {
                                EstuderDatabase = projectFromSys.EstuderDatabsase,
                                PasswordDatabase = projectFromSys.PasswordDatabase,
                                EbookDatabase = projectFromSys.EbookDatabase,
                                PasswordPassword = projectFromSys.PasswordPassword,
                                ConfigurationName = projectFromSys.ConfigurationName,
                                PasswordServer = projectFromSys.PasswordServer,
                                PasswordUser = projectFromSys.PasswordUser,
                                IdSerial = 0,
                                Id = projectFromSys.Id,
                                LicenseObjectId = projectFromSys.LicenseObjectId,
                                LicenseSerial = string.Empty
                            };
                        }
                    }

                    // From here on the steps match the int overload: copy the project into CONFIG,
                    // rebuild the three connection strings, remap the CONN_STRING fields and test
                    // the connection.
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.DbEstuder = project.EstuderDatabase;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.DbPass = project.PasswordDatabase;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.DbSystem = project.EbookDatabase;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Password = project.PasswordPassword;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName = project.ConfigurationName;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Server = project.PasswordServer;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Username = project.PasswordUser;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseCode = project.IdSerial.ToString();
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode = project.Id.ToString();
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseObjectId = project.LicenseObjectId;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial = project.LicenseSerial;

                    // A non-empty user name selects SQL authentication; an empty one selects
                    // integrated security, as in the int overload.
                    if (!string.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.Username))
                    {
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = string.Format(
                        "server={0};uid={1};pwd={2};database={3}", LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Username.ToString().Trim(),
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.Password.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.DbSystem.ToString().Trim());
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString = string.Format(
                                       "server={0};uid={1};pwd={2};database={3}", LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Username.ToString().Trim(),
                                       LORVAVEX.EVRERA.GLOBAL.CONFIG.Password.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.DbPass.ToString().Trim());
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString = string.Format(
                        "server={0};uid={1};pwd={2};database={3}", LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Username.ToString().Trim(),
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.Password.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.DbEstuder.ToString().Trim());
                    }
                    else
                    {
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = string.Format(
                       "Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                       LORVAVEX.EVRERA.GLOBAL.CONFIG.DbSystem.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim());
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString = string.Format(
                                       "Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                                       LORVAVEX.EVRERA.GLOBAL.CONFIG.DbPass.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim());
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString = string.Format(
                        "Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.DbEstuder.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim());
                    }

                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_SIST = LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS = LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CLAVE_SISTEMA = "AuditaNet";

                    // On failure CONFIG already holds the new project's settings when the
                    // exception propagates.
                    if (!LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
                    {
                        throw new Exception(String.Format("No fue posible contectarse al proyecto especificado: {0}", parseProject));
                    }
                }
            }
        }

        /// <summary>
        /// Positions: [0] initial date, [1] final date, [2] 0 for issued or 1 for received, [3] day
        /// count, and an optional [4]. Both dates go through Convert.ToDateTime, so their format
        /// follows the current culture.
        /// </summary>
        private void PerformAnalisisMetadatos(string Id)
        {
            try
            {
                // The minimum of four parameters counts any [ProjectId=n] token as one of them.
                if (ParameterList == null || ParameterList.Count < 4)
                    throw new Exception("No se recibieron los parámetros necesarios: ANCT [FechaInicial] [FechaFinal] [Emitidos/Recibidos] [Días]");

                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_AnalisisMetadatos AnalisisMetadatosProcess = new Core.BusinessLayer.SATWSProcess.CLS_AnalisisMetadatos(string.Empty, string.Empty);

                // The finally runs ServerZeroDisconnect even when ServerZeroConnect itself or the
                // later parsing throws.
                try
                {
                    AnalisisMetadatosProcess.ServerZeroConnect(Id);
                    AnalisisMetadatosProcess.ExecutionPath = this.ExecutionPath;

                    AnalisisMetadatosProcess.InitialDate = Convert.ToDateTime(ParameterList[0]);
                    AnalisisMetadatosProcess.FinalDate = Convert.ToDateTime(ParameterList[1]);

                    // Any value other than exactly "0" or "1", including " 0" or "00", is rejected
                    // with the type message.
                    if (ParameterList[2] == "0")//Emitidos
                    {
                        AnalisisMetadatosProcess.Tipo = Core.EntityObjects.SATWSProcess.CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                    }
                    else if (ParameterList[2] == "1")//Recibidos
                    {
                        AnalisisMetadatosProcess.Tipo = Core.EntityObjects.SATWSProcess.CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                    }
                    else
                    {
                        throw new Exception("El parámetro correspondiente al tipo de comprobante no es correcto, debe ser 0 para emitidos y 1 para recibidos.");
                    }

                    // A positive day count overrides both dates with a window that ends yesterday.
                    // With [3]=7, InitialDate becomes today minus 7 days and FinalDate today minus
                    // 1. Zero or a negative count keeps the explicit dates, and a non-numeric
                    // value throws FormatException.
                    if (Convert.ToInt32(ParameterList[3]) > 0)
                    {
                        AnalisisMetadatosProcess.FinalDate = DateTime.Today.AddDays(-1);
                        AnalisisMetadatosProcess.InitialDate = DateTime.Today.AddDays(Convert.ToInt32(ParameterList[3]) * -1);
                    }

                    // With [4] equal to "1" the range shrinks to the single InitialDate day. This
                    // runs after the day-count override, so [3]=7 gives just the day seven days
                    // ago.
                    if (ParameterList.Count >= 5 && ParameterList[4] == "1")
                    {
                        AnalisisMetadatosProcess.FinalDate = AnalisisMetadatosProcess.InitialDate;
                    }

                    AnalisisMetadatosProcess.StartProcess();

                    // The success string already parses to OK true; setting OK again keeps it true
                    // even if the string format changes.
                    this.ResponseSZ = GetResponseFromString(string.Format("{0}|{1}|{2}|||||||", IDbitacora, true, "Proceso finalizado correctamente."));
                    this.ResponseSZ.OK = true;
                }
                finally
                {
                    AnalisisMetadatosProcess.ServerZeroDisconnect();
                }
            }
            catch (Exception Ex)
            {
                // The method name is added as a prefix, and ExecuteOption's catch places this text
                // in the Description.
                throw new Exception("PerformAnalisisMetadatos: " + Ex.Message);
            }
        }

        /// <summary>
        /// Positions: [0] initial date, [1] final date, [2] 0 or 1 for the type, [3] overwrite, [4]
        /// keep XML, [5] days before yesterday, and an optional [6] for last day only. Each flag is
        /// true only for the exact string "1".
        /// </summary>
        private void PerformEnvioSolicitud(string Id)
        {
            try
            {
                if (ParameterList == null || ParameterList.Count < 6)
                    throw new Exception("No se recibieron los parámetros necesarios: ANCM [FechaInicial] [FechaFinal] [Emitidos/Recibidos] [Sobreescribir] [MantenerXML] [Días]");

                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_EnvioSolicitud EnvioSolProcess = new Core.BusinessLayer.SATWSProcess.CLS_EnvioSolicitud();
                // The finally disconnects even when the connect call or the parameter parsing
                // throws.
                try
                {
                    //INICIALIZAR VALORES
                    EnvioSolProcess.ServerZeroConnect(Id);
                    EnvioSolProcess.ExecutionPath = this.ExecutionPath;

                    EnvioSolProcess.FechaInicial = Convert.ToDateTime(ParameterList[0]);
                    EnvioSolProcess.FechaFinal = Convert.ToDateTime(ParameterList[1]);

                    if (ParameterList[2] == "0")
                    {
                        EnvioSolProcess.Tipo = Core.EntityObjects.SATWSProcess.CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                    }
                    else if (ParameterList[2] == "1")
                    {
                        EnvioSolProcess.Tipo = Core.EntityObjects.SATWSProcess.CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                    }
                    else
                    {
                        throw new Exception("El parámetro correspondiente al tipo de comprobante no es correcto, debe ser 0 para emitidos y 1 para recibidos.");
                    }

                    EnvioSolProcess.Sobreescribir = ParameterList[3] == "1";
                    EnvioSolProcess.MantenerXML = ParameterList[4] == "1";
                    // Unlike the metadata analysis, the day count is handed to the process object
                    // instead of being applied to the dates here. A non-numeric value throws
                    // FormatException.
                    EnvioSolProcess.DiasAnterioresAyer = Convert.ToInt32(ParameterList[5]);
                    EnvioSolProcess.SoloUltimoDia = (ParameterList.Count >= 7 && ParameterList[6] == "1");

                    EnvioSolProcess.EnviarSolicitud();
                    string ProcessDescription = "Solicitud enviada correctamente";
                    // A non-blank ServerZeroResult from the process replaces the default success
                    // text in the response description.
                    if (!string.IsNullOrWhiteSpace(EnvioSolProcess.ServerZeroResult))
                        ProcessDescription = EnvioSolProcess.ServerZeroResult;

                    this.ResponseSZ = GetResponseFromString(string.Format("{0}|{1}|{2}|||||||", IDbitacora, true, ProcessDescription));
                    this.ResponseSZ.OK = true;
                }
                finally
                {
                    EnvioSolProcess.ServerZeroDisconnect();
                }
            }
            catch (Exception Ex)
            {
                // The method name is added as a prefix before the exception reaches
                // ExecuteOption's catch.
                throw new Exception("PerformEnvioSolicitud: " + Ex.Message);
            }
        }

        private void PerformDescargaCFDI()
        {
            try
            {
                // Reads one parameter, [0], the wait in seconds passed to StartProcess. A null
                // ParameterList or an empty one makes the index throw, and the catch wraps that
                // with the method name.
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service.CLS_DescargaCFDI_BAL ServiceDescargaCFDI = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service.CLS_DescargaCFDI_BAL();

                int EsperaSegundos = Convert.ToInt32(ParameterList[0]);

                // ProjectCode comes from CONFIG. It holds the selected project's id only when
                // VerifySelectProject found a [ProjectId=n] parameter; otherwise it keeps whatever
                // value CONFIG already had.
                ServiceDescargaCFDI.LogIdentifier = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode;

                ServiceDescargaCFDI.StartProcess(EsperaSegundos);

                this.ResponseSZ = GetResponseFromString(string.Format("{0}|{1}|{2}|||||||", IDbitacora, true, "Descarga realizada correctamente."));
                this.ResponseSZ.OK = true;
            }
            catch (Exception Ex)
            {
                throw new Exception("PerformDescargaCFDI: " + Ex.Message);
            }
        }

        private void PerformImportacionCFDI()
        {
            try
            {
                // Mirrors PerformDescargaCFDI: [0] is the wait in seconds, and the current
                // ProjectCode becomes the log identifier.
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service.CLS_ImportacionCFDI_BAL ImportacionProcess = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service.CLS_ImportacionCFDI_BAL();

                int EsperaSegundos = Convert.ToInt32(ParameterList[0]);

                ImportacionProcess.LogIdentifier = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode;

                ImportacionProcess.StartProcess(EsperaSegundos);

                this.ResponseSZ = GetResponseFromString(string.Format("{0}|{1}|{2}|||||||", IDbitacora, true, "Importación realizada correctamente."));
                this.ResponseSZ.OK = true;
            }
            catch (Exception Ex)
            {
                throw new Exception("PerformImportacionCFDI: " + Ex.Message);
            }
        }

        /// <summary>
        /// Positions: [0] path, [1] overwrite, [2] keep files, then client, supplier, supplier
        /// product, product, worker and worker product. Failures are thrown on, so they reach
        /// ExecuteOption's catch.
        /// </summary>
        public void PerformIportarXMLManual(string Id, List<string> paramList, string args)
        {
            try
            {
                string PathXMLFiles = string.Empty;

                bool AutoImmportClient = false;
                bool AutoImmportSupplier = false;
                bool AutoImmportSupplierProduct = false;
                bool AutoImmportProduct = false;
                bool AutoImmportTrabajador = false;
                bool AutoImmportTrabajadorProduct = false;

                // Overwrite and KeepFiles start as true. The six import flags start as false and
                // take the configured default only for "-1" or an empty value.
                bool Overwrite = true;
                bool KeepFiles = true;//MantenerArchivos

                Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo SolicitudSAT = new Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo();
                Core.BusinessLayer.CLS_GeneralConfig_BAL ConfigGeneralBusiness = new Core.BusinessLayer.CLS_GeneralConfig_BAL();
                // The general configuration is loaded before parsing because it supplies both the
                // import error path and the per-flag defaults.
                Core.EntityObjects.CLS_GeneralConfig_Info ConfigGeneral = ConfigGeneralBusiness.GetGeneralConfigInfo();

                // When any parameter contains a double quote, the list is rebuilt from the raw
                // args. Example: args 'u p ANRI "a b" 1 0 -1 -1 -1 -1 -1 -1 [ProjectId=5]' splits
                // on quotes into three parts, so "a b" becomes position 0. The part after the
                // closing quote starts with a space, so its split begins with an empty entry,
                // which is why copying starts at index 1. At least nine tokens must follow the
                // quote, or the indexing throws.
                if (!string.IsNullOrEmpty(paramList.Find(x => x.Contains('"'))))
                {
                    string[] arrgs = args.Split('"');
                    string[] StringRuta = arrgs[2].Split(' ');

                    paramList = new List<string>();
                    paramList.Add(arrgs[1]);
                    paramList.Add(StringRuta[1]);
                    paramList.Add(StringRuta[2]);
                    paramList.Add(StringRuta[3]);
                    paramList.Add(StringRuta[4]);
                    paramList.Add(StringRuta[5]);
                    paramList.Add(StringRuta[6]);
                    paramList.Add(StringRuta[7]);
                    paramList.Add(StringRuta[8]);
                    paramList.Add(StringRuta[9]);
                }

                // "-1" in place of a path selects the configured import error path. A rooted
                // configured path is used as it is, and a relative one is joined to ExecutionPath:
                // "Errores" with ExecutionPath "D:\app" gives "D:\app\Errores".
                if (paramList[0].ToString() != "-1")
                {
                    PathXMLFiles = paramList[0].ToString();
                }
                else//Si no se recibe la ruta o la ruta esta vacia, se le agrega la errorPath predeterminada, esto por si el AuditaNet no ha ejecutado el Post.
                {
                    if (string.IsNullOrWhiteSpace(System.IO.Path.GetPathRoot(ConfigGeneral.ImportErrorPath)))
                        PathXMLFiles = Path.Combine(this.ExecutionPath, ConfigGeneral.ImportErrorPath);
                    else
                        PathXMLFiles = ConfigGeneral.ImportErrorPath;
                }

                // Values other than "0" or "1", and a missing position, leave Overwrite at its
                // default of true; KeepFiles below follows the same rule.
                if (paramList.Count > 1)
                {
                    if (paramList[1].ToString() == "0")//Sobreescribir_____
                    {
                        Overwrite = false;
                    }
                    if (paramList[1].ToString() == "1")
                    {
                        Overwrite = true;
                    }
                }

                if (paramList.Count > 2)
                {
                    if (paramList[2].ToString() == "0")//MANTENER ARCHIVOS_____
                    {
                        KeepFiles = false;
                    }
                    if (paramList[2].ToString() == "1")
                    {
                        KeepFiles = true;
                    }
                }

                // Each import flag follows one three-way rule: "-1" or empty takes the configured
                // default, "0" and "1" force the value, and any other value or a missing position
                // leaves it false. Positions 3 to 8 map in order to client, supplier, supplier
                // product, product, worker and worker product.
                if (paramList.Count > 3)
                {
                    if (paramList[3].ToString() == "-1" || paramList[3].ToString() == "")
                    {
                        AutoImmportClient = ConfigGeneral.AutoImmportClient;
                    }
                    if (paramList[3].ToString() == "0")//Cliente_____
                    {
                        AutoImmportClient = false;
                    }
                    if (paramList[3].ToString() == "1")
                    {
                        AutoImmportClient = true;
                    }
                }

                if (paramList.Count > 4)
                {
                    if (paramList[4].ToString() == "-1" || paramList[4].ToString() == "")
                    {
                        AutoImmportSupplier = ConfigGeneral.AutoImmportSupplier;
                    }
                    if (paramList[4].ToString() == "0")//Proveedor_____
                    {
                        AutoImmportSupplier = false;
                    }
                    if (paramList[4].ToString() == "1")
                    {
                        AutoImmportSupplier = true;
                    }
                }

                if (paramList.Count > 5)
                {
                    if (paramList[5].ToString() == "-1" || paramList[5].ToString() == "")
                    {
                        AutoImmportSupplierProduct = ConfigGeneral.AutoImportSupplierProduct;
                    }
                    if (paramList[5].ToString() == "0")//Proveedor Producto_____
                    {
                        AutoImmportSupplierProduct = false;
                    }
                    if (paramList[5].ToString() == "1")
                    {
                        AutoImmportSupplierProduct = true;
                    }
                }

                if (paramList.Count > 6)
                {
                    if (paramList[6].ToString() == "-1" || paramList[6].ToString() == "")
                    {
                        AutoImmportProduct = ConfigGeneral.AutoImmportProduct;
                    }
                    if (paramList[6].ToString() == "0")//Producto_____
                    {
                        AutoImmportProduct = false;
                    }
                    if (paramList[6].ToString() == "1")
                    {
                        AutoImmportProduct = true;
                    }
                }

                if (paramList.Count > 7)
                {
                    if (paramList[7].ToString() == "-1" || paramList[7].ToString() == "")
                    {
                        AutoImmportTrabajador = ConfigGeneral.AutoImmportTrabajador;
                    }
                    if (paramList[7].ToString() == "0")//Trabajador_____
                    {
                        AutoImmportTrabajador = false;
                    }
                    if (paramList[7].ToString() == "1")
                    {
                        AutoImmportTrabajador = true;
                    }
                }

                if (paramList.Count > 8)
                {
                    if (paramList[8].ToString() == "-1" || paramList[8].ToString() == "")
                    {
                        AutoImmportTrabajadorProduct = ConfigGeneral.AutoImportTrabajadorProduct;
                    }
                    if (paramList[8].ToString() == "0")//Trabajador Producto_____
                    {
                        AutoImmportTrabajadorProduct = false;
                    }
                    if (paramList[8].ToString() == "1")
                    {
                        AutoImmportTrabajadorProduct = true;
                    }
                }

                //Generar objeto Solicitud SAT
                SolicitudSAT.ImportClients = AutoImmportClient;
                SolicitudSAT.ImportEmployes = AutoImmportTrabajador;
                SolicitudSAT.ImportEmployesProduct = AutoImmportTrabajadorProduct;
                SolicitudSAT.ImportProducts = AutoImmportProduct;
                SolicitudSAT.ImportSuplierProduct = AutoImmportSupplierProduct;
                SolicitudSAT.ImportSuppliers = AutoImmportSupplier;
                SolicitudSAT.Overwrite = Overwrite;
                SolicitudSAT.KeepFiles = KeepFiles;

                // The import object receives the Id passed to ExecuteOption, and Start receives
                // the request flags together with the resolved folder.
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Procesos.Importacion.CLS_ImportCFDI2 ImportProcess = new Core.BusinessLayer.Procesos.Importacion.CLS_ImportCFDI2(Id);
                ImportProcess.Start(SolicitudSAT, PathXMLFiles);

                this.ResponseSZ = GetResponseFromString(string.Format("{0}|{1}|{2}|||||||", IDbitacora, true, "Importación realizada correctamente."));
                this.ResponseSZ.OK = true;
            }
            catch (Exception Ex)
            {
                // The prefix added here reaches the response Description through ExecuteOption's
                // catch.
                throw new Exception("Importarción_Manual: " + Ex.Message);
            }
        }

        /// <summary>
        /// Proceso para ejecutar los visores de facturas SAT
        /// </summary>
        /// <param name="args"></param>
        public void SyncPerformVisorFacturasO(object args)
        {
            // Runs on the worker thread started by RunProcess. args is the ParameterList, and
            // position [0] is the year. Failures are caught and stored in ErrorMessage instead of
            // propagating, because an exception left unhandled on that thread would end the
            // process rather than reach RunProcess's catch.
            CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL CompaniaBusiness = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
            CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo Company;
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_VisorFacturasIngresosSAT VisorFacturasIngresosSAT =
                new Core.BusinessLayer.CLS_VisorFacturasIngresosSAT()
                {
                    ExecutionPath = this.ExecutionPath
                };

            try
            {
                Company = CompaniaBusiness.GetCompaniaInfo();

                // A null company record stops the run before the year is parsed.
                if (Company == null)
                {
                    throw new Exception("No se ha capturado el RFC de la empresa");
                }

                List<string> paramList = args as List<string>;

                if (paramList == null || paramList.Count == 0)
                {
                    throw new Exception("No se recuperaron los parámetros necesarios.");
                }

                VisorFacturasIngresosSAT.RFC = Company.Rfc;
                VisorFacturasIngresosSAT.Year = Convert.ToInt32(paramList[0]);
                // The company's Rfc and the year from [0] are the only inputs taken from outside;
                // a non-numeric year throws FormatException, which lands in ErrorMessage.
                VisorFacturasIngresosSAT.TimeOut = 0;

                VisorFacturasIngresosSAT.Start();
                // The viewer reports its own failure through ErrorMessage instead of throwing.
                // Rethrowing lets the catch below add the method name before storing it.
                if (!string.IsNullOrWhiteSpace(VisorFacturasIngresosSAT.ErrorMessage))
                {
                    throw new Exception(VisorFacturasIngresosSAT.ErrorMessage);
                }
            }
            catch (Exception Ex)
            {
                this.ErrorMessage = String.Format("SyncPerformVisorFacturasO: {0}", Ex.Message);
            }

        }

        /// <summary>
        /// Same pattern as SyncPerformVisorFacturasO for the other viewer endpoint: the company Rfc
        /// and the year in [0] feed the endpoint object. Here the business objects are created
        /// inside the try, so a failure while creating them also ends up in ErrorMessage.
        /// </summary>
        public void SyncPerformVisorFacturasEmitidasRecibidas(object args)
        {
            try
            {
                CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL CompaniaBusiness = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo Company = CompaniaBusiness.GetCompaniaInfo();

                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_VisoresSATEndpointBAL VisoresSATEndpointBAL = new Core.BusinessLayer.CLS_VisoresSATEndpointBAL();

                if (Company == null)
                {
                    throw new Exception("No se ha capturado el RFC de la empresa.");
                }

                List<string> paramList = args as List<string>;

                if (paramList == null || paramList.Count == 0)
                {
                    throw new Exception("No se recuperaron los parámetros necesarios.");
                }

                int Ejercicio = Convert.ToInt32(paramList[0]);
                VisoresSATEndpointBAL.RFC = Company.Rfc;
                VisoresSATEndpointBAL.Ejercicio = Ejercicio;
                VisoresSATEndpointBAL.TimeOut = 0;

                VisoresSATEndpointBAL.Start();

                // Errors the endpoint object records are turned into an exception so the catch
                // stores them with the method name.
                if (!string.IsNullOrWhiteSpace(VisoresSATEndpointBAL.ErrorMessage))
                {
                    throw new Exception(VisoresSATEndpointBAL.ErrorMessage);
                }
            }
            catch (Exception Ex)
            {
                this.ErrorMessage = String.Format("SyncPerformVisorFacturasEmitidasRecibidas: {0}", Ex.Message);
            }
        }

        /// <summary>
        /// Ejecucion del hilo
        /// </summary>
        /// <param name="Process"></param>
        /// <param name="args"></param>
        public void RunProcess(ParameterizedThreadStart Process, List<string> args)
        {
            try
            {
                // The worker runs in a single-threaded apartment. Join blocks until it ends, so
                // ErrorMessage is read only after the worker has finished writing it.
                System.Threading.Thread SyncThread = new System.Threading.Thread(Process);
                SyncThread.SetApartmentState(System.Threading.ApartmentState.STA);
                SyncThread.Start(args);
                SyncThread.Join();

                // The Sync methods never throw out of the thread, so ErrorMessage is the only
                // signal of their failure that RunProcess receives.
                if (!string.IsNullOrWhiteSpace(this.ErrorMessage))
                {
                    throw new Exception(this.ErrorMessage);
                }

                // Reaching this line means the worker left ErrorMessage blank, and the response
                // becomes OK true with the generic completion text.
                this.ResponseSZ = GetResponseFromString(string.Format("{0}|{1}|{2}|||||||", IDbitacora, true, "Proceso termino correctamente."));
                this.ResponseSZ.OK = true;
            }
            catch (Exception Ex)
            {
                throw new Exception(String.Format("RunProcess: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Writes a DWORD named after the running executable (ProcessName plus ".exe") under the
        /// current user's browser emulation feature key and creates the key when it is missing. The
        /// value is rewritten on every call, and the method either returns true or throws.
        /// </summary>
        public bool ConfigureIEBrowserEmulator()
        {
            //Set the proper emulator version in the registry
            Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", true);
            // OpenSubKey with writable access returns null when the key does not exist, so
            // CreateSubKey makes it in that case.
            if (key == null)
                key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION");

            key.SetValue(System.Diagnostics.Process.GetCurrentProcess().ProcessName + ".exe", 11001, Microsoft.Win32.RegistryValueKind.DWord);
            key.Close();

            return true;
        }

        /// <summary>
        /// Habilita la lectura de objetos Json
        /// </summary>
        /// <returns></returns>
        private bool AddJSONReadRegistryKey()
        {
            // Opens the application/json content-type key under HKEY_CLASSES_ROOT for writing,
            // creating it when needed, then sets a CLSID string and a four-byte binary Encoding
            // value. Any exception, such as lacking write access to that hive, makes it return
            // false instead of throwing.
            try
            {
                Microsoft.Win32.RegistryKey JSONKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(@"MIME\Database\Content Type\application/json", true);

                if (JSONKey == null)
                {
                    // GetValue looks up a value with that name on the root key. When it yields
                    // null, CreateSubKey below creates the key with write access.
                    JSONKey = (Microsoft.Win32.RegistryKey)Microsoft.Win32.Registry.ClassesRoot.GetValue(@"MIME\Database\Content Type\application/json");
                    if (JSONKey == null)
                        JSONKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(@"MIME\Database\Content Type\application/json", true);
                }
                if (JSONKey != null)
                {
                    // Both values are rewritten on every call, so running an option again leaves
                    // the same settings in place.
                    JSONKey.SetValue("CLSID", "{25336920-03F9-11cf-8FD0-00AA00686F13}", Microsoft.Win32.RegistryValueKind.String);
                    JSONKey.SetValue("Encoding", new byte[] { 0x08, 0x00, 0x00, 0x00 }, Microsoft.Win32.RegistryValueKind.Binary);
                    JSONKey.Close();

                    return true;
                }
                return false;
            }
            catch
            {
                return false;
            }
        }

    }
}
