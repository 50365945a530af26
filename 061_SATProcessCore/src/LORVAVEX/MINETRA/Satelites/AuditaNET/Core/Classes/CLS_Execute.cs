/*
 * Runs one command-line request. ExecuteOption splits the argument string and calls Login, which
 * loads configuration from the given path, checks the database and the user, and takes the option
 * key and its extra parameters. It then dispatches on that key. Project options first call
 * VerifySelectProject, which finds the project in the local projects file or through the license
 * web service and rewrites the connection strings in the shared GLOBAL.CONFIG. The ANDC, ANDD and
 * ANDG handlers connect to ServerZero with the request Id, run a business object, disconnect in a
 * finally block and store their outcome in ResponseSZ, which ExecuteOption returns. Outcomes and
 * errors are encoded as a ten-field pipe-delimited string, which GetResponseFromString turns into
 * a Response carrying the XML of a one-row DataSet.
 */
using Microsoft.Win32;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.BusinessLayer;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.EntityObjects;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.Text;
using System.Text.RegularExpressions;
using static LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient;
using static SATProcessCore.BusinessLayer.SATWSProcess.CLS_VerificacionCFDIBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes
{
    /// <summary>
    /// Holds the state for one request: the option key, its parameters, the execution path and the
    /// Response being built. Login must run before any option method, because it fills these fields
    /// and GLOBAL.CONFIG.
    /// </summary>
    public class CLS_Execute
    {
        /// <summary>
        /// Opcion a ejecutar.
        /// </summary>
        public string OptionKey { get; set; }

        private int IdProject;

        /// <summary>
        /// Result handed back by ExecuteOption. It starts as an empty Response, so options that
        /// never assign it (CHK, CHK_SATPROCESS_PROJECTS, Catalogs and the no-op keys) return this
        /// default object.
        /// </summary>
        Response ResponseSZ = new Response();
        /// <summary>
        /// Taken from the system connection string in Login, before VerifySelectProject replaces
        /// GLOBAL.CONFIG.SystemConnectionString with the project's. It is passed as the second
        /// connection to the ServerZero business objects.
        /// </summary>
        private string ConnectionStringCentral;

        /// <summary>
        /// Tokens after the option key, in order. It stays null when the request has no more than
        /// three tokens, so every consumer checks for null before indexing.
        /// </summary>
        public List<string> ParameterList { get; set; }

        /// <summary>
        /// Set by ExecuteOption before Login runs. It is passed to the business objects and used as
        /// the base for relative import paths.
        /// </summary>
        private string ExecutionPath { get; set; }

        /// <summary>
        /// First field of every response string built here. It is always "1".
        /// </summary>
        private string IDbitacora = "1";
        /// <summary>
        /// Configuration path as last given to Login.
        /// </summary>
        private string PathCorp = string.Empty;

        /// <summary>
        /// Does no setup. All state is filled in by Login, called from ExecuteOption.
        /// </summary>
        public CLS_Execute()
        { }

        /// <summary>
        /// Realizar el login.
        /// </summary>
        /// <param name="Parameters">Contiene login, password</param>
        /// <returns>String con Error.</returns>
        public string Login(string[] Parameters, string Path)
        {
            // Kept so the configuration path used for this login stays on the instance.
            this.PathCorp = Path;
            // Every exception is turned into its message and returned, never thrown. A caller
            // therefore sees failure only as a non-empty string.
            try
            {
                //Obtener parametros de archivo AUDITA.PROCNASA
                GLOBAL.CONFIG = new CLS_Config99("Lorvavex", Path);

                // Read fills the configuration from the file. The next lines copy its connection
                // strings into the legacy CONN_STRING names.
                GLOBAL.CONFIG.Read();
                // The SIST alias gets the Estuder string and BOOK gets the System string.
                // VerifySelectProject repeats this same mapping after it changes project.
                GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
                GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
                GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;
                // The system key always comes from the program's resource name, not from the file.
                GLOBAL.CONFIG.CLAVE_SISTEMA = SATProcessCore.Properties.Resources.ProgramName;

                //Validar que existan los datos de conexion
                if (!SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
                {
                    // The database check uses the system connection string, but the message shows
                    // the configured project name.
                    return string.Format("No fue posible conectarse con los datos de conexion: {0}", GLOBAL.CONFIG.ProjectName);
                }
                // Captured only after the system database has answered, and before any project
                // switch can overwrite it.
                this.ConnectionStringCentral = GLOBAL.CONFIG.SystemConnectionString;

                //Validar si los parametros deseados de usuario son correctos 
                if (Parameters.Length > 1)
                {
                    // Token 0 is the login and token 1 is the password. Both are checked against
                    // the password database named in the configuration.
                    if (this.ExistUsuario_(Parameters[0], Parameters[1], GLOBAL.CONFIG.PassConnectionString))
                    {
                        // Stores the user record in the global state for later work in this
                        // process.
                        GLOBAL.gUsuario = CLS_USUARIO.GetUsuaurioByLogin_(Parameters[0]);
                    }
                    else
                    {
                        // The lookup found no row for this login and password pair.
                        return "El usuario especificado no existe, favor de verificar los datos.";
                    }
                }
                else
                    return "No se establecieron los datos de usuario";

                //Tomar el ID de la Opcion a Ejecutar
                if (Parameters.Length > 2)
                {
                    // Token 2 is the option key that ExecuteOption switches on.
                    this.OptionKey = Parameters[2];
                    if (Parameters.Length > 3)
                    {
                        // The list is created only when there are extra tokens. For example, "user
                        // pwd ANDC 7 0" gives OptionKey "ANDC" and ParameterList ["7","0"].
                        this.ParameterList = new List<string>();
                        for (int i = 3; i < Parameters.Length; i++)
                        {
                            this.ParameterList.Add(Parameters[i]);
                        }
                    }
                }
                else return "No se ha especificado la opción a ejecutar";

                // An empty string is the only success signal ExecuteOption accepts.
                return string.Empty;
            }
            catch (Exception ex)
            {
                // Returns the message so that ExecuteOption rethrows it and reports it in a
                // failure Response.
                return ex.Message;
            }
        }

        /// <summary>
        /// Realiza las tareas a ejecutar seleccionadas por el cliente.
        /// </summary>
        /// <returns>Response.</returns>
        public object ExecuteOption(string Id, string args, string path)
        {
            // Any exception from login, dispatch or an option is caught below and returned as a
            // failure Response. Nothing escapes this method.
            try
            {
                // Splits on single spaces only. Two adjacent spaces produce an empty token and
                // shift the positions of every later token.
                string[] Arg = args.Split(' ');
                // Must be set before the option runs, because the Perform methods copy it into
                // their business objects.
                ExecutionPath = path;
                // Login replaces GLOBAL.CONFIG with a fresh read of the file, so a project chosen
                // by an earlier call does not carry over into this one.
                string Resul = this.Login(Arg, path);//loguea de nuevo al usuario

                if (!string.IsNullOrEmpty(Resul))
                {
                    // Turns the login error text into an exception, so it takes the same failure
                    // path as errors raised by options.
                    throw new Exception(Resul);
                }

                // Logs the request Id under a "Solicitud_" category before dispatching.
                SATProcessCore.Global.Funciones.Log("ExecuteOption ", "Solicitud_" + Id);
                // Keys are compared exactly, with case.
                switch (this.OptionKey)
                {
                    // Runs the structure check once for the central configuration. Its errors are
                    // only logged.
                    case "CHK"://CHK DE LA ESTRUCTURA DESDE AUDITA.EXE
                        this.CHK(Id);
                        break;
                    // Runs the structure check for every project allowed by the default
                    // permissions.
                    case "CHK_SATPROCESS_PROJECTS"://CHK POR PROYECTO DESDE AUDITA.EXE
                        this.RunCHKPerProject(Id);
                        break;
                    // Project selection must come first, so that the request is built against that
                    // project's databases and ProjectCode.
                    case "ANDC"://Enviar Solicitud de Descarga CFDI O Metadatos usuario.
                        this.VerifySelectProject(ParameterList);
                        this.PerformEnviarSolicitudUsuario(Id);
                        break;
                    // ANDD reviews metadata for a date range chosen by the first parameter.
                    case "ANDD"://Perform Repaso Metadatos
                        this.VerifySelectProject(ParameterList);
                        this.PerformRepasoMetadatos(Id);
                        break;
                    // ANDG advances an existing request through download, extraction or import.
                    case "ANDG"://Procesar
                        this.VerifySelectProject(ParameterList);
                        this.PerformProcesar();
                        break;
                    // The project is still selected, although Catalogs itself passes an empty
                    // connection string to its business object.
                    case "ANRU"://Descargar Catalogos
                        this.VerifySelectProject(ParameterList);
                        this.Catalogs();
                        break;
                    // These keys are accepted but do nothing. The current ResponseSZ is returned
                    // unchanged.
                    case "ANCT":
                    case "ANCM":
                    case "ANDA":
                    case "ANDB":
                    case "ANRI":
                        break;
                    // An unknown key becomes a failure Response that names the key.
                    default: throw new Exception(string.Format("La opción especificada [{0}] no existe", this.OptionKey));
                }

                // Returns whatever the chosen option left in ResponseSZ.
                return this.ResponseSZ;
            }
            catch (Exception ex)
            {
                // The format yields ten fields. For example, "1|False|msg|||||||" has nine pipes.
                // A bool formats as "False", which GetResponseFromString lowercases to mark the
                // response not OK.
                this.ResponseSZ = this.GetResponseFromString(string.Format("{0}|{1}|{2}|||||||", this.IDbitacora, false, ex.Message));
                return this.ResponseSZ;
            }
        }

        /// <summary>
        /// Converts a pipe-delimited result into a Response. Field 1 sets OK, field 2 sets
        /// Description, and all ten fields are kept as one XML row in Data.
        /// </summary>
        private Response GetResponseFromString(string _result)
        {
            // Returned as it is when the string has fewer than ten fields, so OK and Description
            // keep their defaults.
            Response R = new Response();
            try
            {
                // With no pipes the split gives one field, which fails the length test below.
                string[] vals = _result.Split('|');
                // For example, "1|True|Proceso finalizado correctamente.|||||||" splits into ten
                // fields: "1", "True", the message and seven empty strings.
                if (vals.Length >= 10)
                {
                    // Case-insensitive and trimmed, so "True", "true" and " TRUE " all set OK.
                    R.OK = vals[1].Trim().ToLower() == "true";
                    R.Description = vals[2];

                    DataTable dt = new DataTable("Response");

                    // Creates the string columns Campo1 to Campo10, one for each expected field.
                    for (int i = 1; i <= 10; i++)
                    {
                        dt.Columns.Add(string.Format("Campo{0}", i.ToString()), typeof(string));
                    }
                    DataRow DR = dt.NewRow();

                    // Copies only the first ten fields. Any extra fields after a tenth pipe are
                    // dropped.
                    for (int i = 0; i < 10; i++)
                    {
                        DR[i] = vals[i];
                    }

                    dt.Rows.Add(DR);
                    DataSet DS = new DataSet("Result");
                    DS.Tables.Add(dt);
                    // Data holds the XML of a DataSet named "Result" with one table named
                    // "Response" and one row.
                    R.Data = DS.GetXml();
                }

                return R;
            }
            catch (Exception ex)
            {
                // Wraps the message in a new exception for the caller.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Selects a project by numeric id: it loads the project's database names and credentials
        /// into GLOBAL.CONFIG, rebuilds the three connection strings and checks the system
        /// database. An id of zero or less changes nothing.
        /// </summary>
        private void VerifySelectProject(int idProject)
        {
            // A zero or negative id leaves the configuration read by Login in place.
            if (Convert.ToInt32(idProject) > 0)
            {
                CoreFoundation.Chk_Net.BusinessLayer.CLS_Project objProject = new CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                // Looks the project up first in the local projects file.
                CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo P = objProject.GetProjectFromSys(Convert.ToInt32(idProject));
                // Not found locally, so the project is requested from the license web service.
                if (P == null)
                {
                    // The using block disposes the service proxy once the project data has been
                    // copied.
                    using (CoreFoundation.MinetraLicenseService.Service service = new CoreFoundation.MinetraLicenseService.Service())
                    {
                        // The service needs a SOAP header whose user and password come from stored
                        // values, decrypted and then re-encrypted with Encrypt.
                        service.AuthSoapHdValue = new CoreFoundation.MinetraLicenseService.AuthSoapHd();
                        service.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<LICENSE_SERVICE_USER>"));
                        service.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<LICENSE_SERVICE_PASSWORD>"));


                        CoreFoundation.MinetraLicenseService.CLS_ProjectInfo p = service.GetProject(Convert.ToInt32(idProject));

                        // Missing both locally and in the service is the only case that stops here
                        // with an error.
                        if (p == null)
                        {
                            throw new Exception(string.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", idProject));
                        }

                        // Builds a local project record from the service data so that both lookups
                        // continue along the same path.
                        P = new CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();

                        P.EstuderDatabase = p.EstuderDatabsase;
                        P.PasswordDatabase = p.PasswordDatabase;
                        P.EbookDatabase = p.EbookDatabase;
                        P.PasswordPassword = p.PasswordPassword;
                        P.ConfigurationName = p.ConfigurationName;
                        P.PasswordServer = p.PasswordServer;
                        P.PasswordUser = p.PasswordUser;
                        // Serial data is not taken from the service. IdSerial becomes 0, so
                        // LicenseCode below becomes "0", and LicenseSerial is empty.
                        P.IdSerial = 0;
                        P.Id = p.Id;
                        P.LicenseObjectId = p.LicenseObjectId;
                        P.LicenseSerial = string.Empty;
                    }
                }

                // From here the shared GLOBAL.CONFIG describes the selected project for the rest
                // of the process, not only for this request.
                GLOBAL.CONFIG.DbEstuder = P.EstuderDatabase;
                GLOBAL.CONFIG.DbPass = P.PasswordDatabase;
                GLOBAL.CONFIG.DbSystem = P.EbookDatabase;
                GLOBAL.CONFIG.Password = P.PasswordPassword;
                GLOBAL.CONFIG.ProjectName = P.ConfigurationName;
                GLOBAL.CONFIG.Server = P.PasswordServer;
                GLOBAL.CONFIG.Username = P.PasswordUser;
                GLOBAL.CONFIG.LicenseCode = P.IdSerial.ToString();
                GLOBAL.CONFIG.ProjectCode = P.Id.ToString();
                GLOBAL.CONFIG.LicenseObjectId = P.LicenseObjectId;
                GLOBAL.CONFIG.LicenseSerial = P.LicenseSerial;

                // A user name means SQL authentication. An empty one switches to Windows
                // integrated security.
                if (!string.IsNullOrEmpty(GLOBAL.CONFIG.Username))
                {
                    // Each string differs only in its database. For example, server SRV1, user app
                    // and database BOOKS give "server=SRV1;uid=app;pwd=...;database=BOOKS". Every
                    // part is trimmed first.
                    GLOBAL.CONFIG.SystemConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", GLOBAL.CONFIG.Server.ToString().Trim(),
                                                                            GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbSystem.ToString().Trim());
                    GLOBAL.CONFIG.PassConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", GLOBAL.CONFIG.Server.ToString().Trim(),
                                                                            GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbPass.ToString().Trim());
                    GLOBAL.CONFIG.EstuderConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", GLOBAL.CONFIG.Server.ToString().Trim(),
                                                                            GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbEstuder.ToString().Trim());

                }
                else
                {
                    // Integrated security needs no user or password, only the catalog and server.
                    GLOBAL.CONFIG.SystemConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", GLOBAL.CONFIG.DbSystem.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
                    GLOBAL.CONFIG.PassConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", GLOBAL.CONFIG.DbPass.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
                    GLOBAL.CONFIG.EstuderConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", GLOBAL.CONFIG.DbEstuder.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
                }
                // Refreshes the legacy aliases with the same mapping Login uses, so code that
                // reads either set of names sees the new project.
                GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
                GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
                GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;
                GLOBAL.CONFIG.CLAVE_SISTEMA = SATProcessCore.Properties.Resources.ProgramName;

                // Checks only the system (book) database. The password and Estuder databases are
                // not tested here.
                if (!SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
                {
                    throw new Exception(string.Format("No fue posible conectarse al proyecto especificado: {0}", idProject));
                }
            }
        }

        /// <summary>
        /// Same selection as the numeric overload, but the id comes from a parameter token such as
        /// "[ProjectId=42]". With no such token, GLOBAL.CONFIG is left as Login set it.
        /// </summary>
        private void VerifySelectProject(List<string> paramList)
        {
            // A null or empty parameter list skips project selection altogether.
            if (paramList != null && paramList.Count > 0)
            {
                // Only the first token that contains "[ProjectId=" is used. Find returns null when
                // there is none.
                string ParamFound = paramList.Find(x => x.Contains("[ProjectId="));

                if (!string.IsNullOrEmpty(ParamFound))
                {
                    // Takes the first run of digits: "[ProjectId=42]" gives "42". "[ProjectId=]"
                    // gives an empty string, and Convert.ToInt32 then throws a FormatException.
                    string Id = Regex.Match(ParamFound, @"\d+").Value;

                    CoreFoundation.Chk_Net.BusinessLayer.CLS_Project objProject = new CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                    CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo P = objProject.GetProjectFromSys(Convert.ToInt32(Id));

                    // Falls back to the license service when the local projects file has no such
                    // id.
                    if (P == null)
                    {
                        // The proxy is disposed when the block ends, after its data has been
                        // copied into a local record.
                        using (CoreFoundation.MinetraLicenseService.Service service = new CoreFoundation.MinetraLicenseService.Service())
                        {
                            service.AuthSoapHdValue = new CoreFoundation.MinetraLicenseService.AuthSoapHd();
                            service.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<LICENSE_SERVICE_USER>"));
                            service.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<LICENSE_SERVICE_PASSWORD>"));


                            CoreFoundation.MinetraLicenseService.CLS_ProjectInfo p = service.GetProject(Convert.ToInt32(Id));

                            // The request fails only when neither source knows the project.
                            if (p == null)
                            {
                                throw new Exception(string.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", Id));
                            }

                            // Maps the service record onto the local type. The serial fields are
                            // set to 0 and empty rather than copied.
                            P = new CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();

                            P.EstuderDatabase = p.EstuderDatabsase;
                            P.PasswordDatabase = p.PasswordDatabase;
                            P.EbookDatabase = p.EbookDatabase;
                            P.PasswordPassword = p.PasswordPassword;
                            P.ConfigurationName = p.ConfigurationName;
                            P.PasswordServer = p.PasswordServer;
                            P.PasswordUser = p.PasswordUser;
                            P.IdSerial = 0;
                            P.Id = p.Id;
                            P.LicenseObjectId = p.LicenseObjectId;
                            P.LicenseSerial = string.Empty;
                        }
                    }

                    // Overwrites the shared configuration with the project's databases and
                    // credentials.
                    GLOBAL.CONFIG.DbEstuder = P.EstuderDatabase;
                    GLOBAL.CONFIG.DbPass = P.PasswordDatabase;
                    GLOBAL.CONFIG.DbSystem = P.EbookDatabase;
                    GLOBAL.CONFIG.Password = P.PasswordPassword;
                    GLOBAL.CONFIG.ProjectName = P.ConfigurationName;
                    GLOBAL.CONFIG.Server = P.PasswordServer;
                    GLOBAL.CONFIG.Username = P.PasswordUser;
                    GLOBAL.CONFIG.LicenseCode = P.IdSerial.ToString();
                    GLOBAL.CONFIG.ProjectCode = P.Id.ToString();
                    GLOBAL.CONFIG.LicenseObjectId = P.LicenseObjectId;
                    GLOBAL.CONFIG.LicenseSerial = P.LicenseSerial;

                    // A non-empty user name gives SQL authentication strings. Otherwise integrated
                    // security is used.
                    if (!string.IsNullOrEmpty(GLOBAL.CONFIG.Username))
                    {
                        GLOBAL.CONFIG.SystemConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", GLOBAL.CONFIG.Server.ToString().Trim(),
                                                                                GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbSystem.ToString().Trim());
                        GLOBAL.CONFIG.PassConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", GLOBAL.CONFIG.Server.ToString().Trim(),
                                                                                GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbPass.ToString().Trim());
                        GLOBAL.CONFIG.EstuderConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", GLOBAL.CONFIG.Server.ToString().Trim(),
                                                                                GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbEstuder.ToString().Trim());

                    }
                    else
                    {
                        // Windows integrated security is used because the project has no SQL user.
                        GLOBAL.CONFIG.SystemConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", GLOBAL.CONFIG.DbSystem.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
                        GLOBAL.CONFIG.PassConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", GLOBAL.CONFIG.DbPass.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
                        GLOBAL.CONFIG.EstuderConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", GLOBAL.CONFIG.DbEstuder.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
                    }
                    // Keeps the legacy aliases in step with the new strings, with SIST taking
                    // Estuder and BOOK taking System.
                    GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
                    GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
                    GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;
                    GLOBAL.CONFIG.CLAVE_SISTEMA = SATProcessCore.Properties.Resources.ProgramName;

                    // Fails the request if the selected project's book database does not answer.
                    if (!SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
                    {
                        throw new Exception(string.Format("No fue posible conectarse al proyecto especificado: {0}", Id));
                    }
                }
            }
        }

        /// <summary>
        /// Works out import options from positional parameters and builds a request object with
        /// them, then reports success. Position 0 is the import path, 1 and 2 are 0/1 switches, and
        /// 3 to 8 accept 0, 1, or -1/empty to use the general configuration default.
        /// </summary>
        public void PerformIportarXMLManual(string Id, List<string> paramList,string args)
        {
            // Any error is rethrown with a "PerformImportacionCFDI:" prefix.
            try
            {
                // Defaults used when a position is missing or holds an unrecognised value: the six
                // import flags start false, and the delete and subfolder switches start true.
                bool impContactos = false;
                bool impEmisor = false;
                bool impEmisorP = false;
                bool impDestinatario = false;
                bool impDestinatarioP = false;
                bool impEmpleado = false;
                bool borrarXML = true;
                bool subCarpeta = true;
                CLS_SolicitudInfo solicitud = new CLS_SolicitudInfo();

                // The general configuration supplies the fallback path and the defaults for
                // positions given as -1 or empty.
                CLS_GeneralConfig_BAL objbalget = new CLS_GeneralConfig_BAL("");
                CLS_GeneralConfig_Info infoget = objbalget.GetGeneralConfigInfo();
                //Opciones a mostrar
                if (!string.IsNullOrEmpty(paramList.Find(x => x.Contains('\"'))))//si existe espacio en el path de la exportacion basado en "" tocara ordenar el array
                {
                    string[] temparg = args.Split('"');
                    string[] Op = temparg[0].Split(' ');
                    // The text after the closing quote starts with a space, so Option[0] is empty
                    // and Option[1] to Option[9] are the nine values that follow the path.
                    string[] Option = temparg[2].Split(' ');
                    paramList = new List<string>();
                    // The path between the quotes becomes position 0 again, spaces included.
                    paramList.Add(temparg[1]);
                    paramList.Add(Option[1]);
                    paramList.Add(Option[2]);
                    paramList.Add(Option[3]);
                    paramList.Add(Option[4]);
                    paramList.Add(Option[5]);
                    paramList.Add(Option[6]);
                    paramList.Add(Option[7]);
                    paramList.Add(Option[8]);
                    paramList.Add(Option[9]);
                }
                string rutaImport = string.Empty;
                // "-1" asks for the configured import error path instead of an explicit one.
                if (paramList[0].ToString() != "-1")
                {
                    rutaImport = paramList[0].ToString();
                }
                else
                {
                    // GetPathRoot is empty only for a relative configured path, which is then
                    // resolved against ExecutionPath. For a rooted configured path, rutaImport
                    // stays empty.
                    if (string.IsNullOrWhiteSpace(System.IO.Path.GetPathRoot(infoget.ImportErrorPath)))
                    {
                        rutaImport = System.IO.Path.Combine(ExecutionPath, infoget.ImportErrorPath);
                    }
                }

                // Position 1: "0" clears and "1" sets the delete flag. Any other value keeps the
                // default of true.
                if (paramList.Count > 1)
                {
                    if (paramList[1].ToString() == "0")
                        borrarXML = false;
                    if (paramList[1].ToString() == "1")
                        borrarXML = true;
                }
                // Position 2 sets the subfolder flag the same way, also defaulting to true.
                if (paramList.Count > 2)
                {
                    if (paramList[2].ToString() == "0")
                        subCarpeta = false;
                    if (paramList[2].ToString() == "1")
                        subCarpeta = true;
                }
                // Positions 3 to 8 share one rule: "-1" or empty takes the matching general
                // configuration flag, "0" and "1" set it directly, and anything else leaves it
                // false.
                if (paramList.Count > 3)
                {
                    if (paramList[3].ToString() == "-1"|| paramList[3].ToString() == "")
                        impContactos = infoget.AutoImmportClient;
                    if (paramList[3].ToString() == "0")
                        impContactos = false;
                    if (paramList[3].ToString() == "1")
                        impContactos = true;
                }
                // Position 4 maps to impEmisor, using AutoImmportSupplier as its default.
                if (paramList.Count > 4)
                {
                    if (paramList[4].ToString() == "-1" || paramList[4].ToString() == "")
                        impEmisor = infoget.AutoImmportSupplier;
                    if (paramList[4].ToString() == "0")
                        impEmisor = false;
                    if (paramList[4].ToString() == "1")
                        impEmisor = true;
                }
                // Position 5 maps to impEmisorP, using AutoImportSupplierProduct as its default.
                if (paramList.Count > 5)
                {
                    if (paramList[5].ToString() == "-1" || paramList[5].ToString() == "")
                        impEmisorP = infoget.AutoImportSupplierProduct;
                    if (paramList[5].ToString() == "0")
                        impEmisorP = false;
                    if (paramList[5].ToString() == "1")
                        impEmisorP = true;
                }
                // Position 6 maps to impDestinatario, using AutoImmportProduct as its default.
                if (paramList.Count > 6)
                {
                    if (paramList[6].ToString() == "-1" || paramList[6].ToString() == "")
                        impDestinatario = infoget.AutoImmportProduct;
                    if (paramList[6].ToString() == "0")
                        impDestinatario = false;
                    if (paramList[6].ToString() == "1")
                        impDestinatario = true;
                }
                // Position 7 maps to impDestinatarioP, using AutoImmportTrabajador as its default.
                if (paramList.Count > 7)
                {
                    if (paramList[7].ToString() == "-1" || paramList[7].ToString() == "")
                        impDestinatarioP = infoget.AutoImmportTrabajador;
                    if (paramList[7].ToString() == "0")
                        impDestinatarioP = false;
                    if (paramList[7].ToString() == "1")
                        impDestinatarioP = true;
                }
                // Position 8 maps to impEmpleado, using AutoImportTrabajadorProduct as its
                // default.
                if (paramList.Count > 8)
                {
                    if (paramList[8].ToString() == "-1" || paramList[8].ToString() == "")
                        impEmpleado = infoget.AutoImportTrabajadorProduct;
                    if (paramList[8].ToString() == "0")
                        impEmpleado = false;
                    if (paramList[8].ToString() == "1")
                        impEmpleado = true;
                }
                // Local flags map onto request fields: impDestinatario goes to ImportProducts,
                // impDestinatarioP to ImportEmployes and impEmpleado to ImportEmployesProduct.
                solicitud.ImportClients = impContactos;
                solicitud.ImportEmployes = impDestinatarioP;
                solicitud.ImportEmployesProduct = impEmpleado;
                solicitud.ImportProducts = impDestinatario;
                solicitud.ImportSuplierProduct = impEmisorP;
                solicitud.ImportSuppliers = impEmisor;
                // The delete switch becomes Overwrite and the subfolder switch becomes KeepFiles.
                solicitud.Overwrite = borrarXML;
                solicitud.KeepFiles = subCarpeta;

                // Sets the shared success response in the ten-field format.
                ResponseSZ = this.GetResponseFromString(string.Format("{0}|{1}|{2}|||||||", IDbitacora, true, "Importación realizada correctamente."));
                ResponseSZ.OK = true;
            }
            catch (Exception ex)
            {
                // Adds a method prefix to the error so that the failure Response shows where it
                // came from.
                throw new Exception("PerformImportacionCFDI: " + ex.Message);
            }
        }

        /// <summary>
        /// Sends a CFDI download request for a span of days ending yesterday. ParameterList[0] is
        /// the number of days and ParameterList[1] is the type (0 issued, 1 received, 2 metadata).
        /// </summary>
        private void PerformEnviarSolicitudUsuario(string Id)
        {
            try
            {
                // Both parameters are required, and this check runs before any ServerZero
                // connection is opened.
                if (ParameterList == null || ParameterList.Count < 2)
                {
                    throw new Exception(string.Format("No se recibieron los parámetros necesarios: {0} {1} {2}", "ANDC", "[DiasAtras]", "[0 = Emitidos, 1 = Recibidos]"));
                }

                // Gets the selected project's system connection and the central connection
                // captured by Login.
                CLS_EnvioSolicitudUsuario EnvioSolicitudUsuario = new CLS_EnvioSolicitudUsuario(GLOBAL.CONFIG.SystemConnectionString, this.ConnectionStringCentral);
                // The finally block disconnects from ServerZero whether the request succeeds or
                // throws.
                try
                {
                    // Company data supplies the project name that is stored on the request.
                    CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo InfS = (new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL() { ConnectionString = GLOBAL.CONFIG.SystemConnectionString }).GetCompaniaInfo();

                    //Parametros
                    EnvioSolicitudUsuario.ExecutionPath = this.ExecutionPath;
                    // Connects the ServerZero channel for this request Id before the request is
                    // built.
                    EnvioSolicitudUsuario.ServerZeroConnect(Id);

                    // A non-numeric value throws here, and the error reaches ExecuteOption with
                    // this method's prefix.
                    int ndias = Convert.ToInt32(ParameterList[0]);

                    // The range always ends on the day before the run.
                    DateTime FechaActual = System.DateTime.Now.AddDays(-1);

                    // Converting to a short date string and back drops the time of day, leaving
                    // yesterday at 00:00:00.
                    DateTime ini = Convert.ToDateTime(FechaActual.ToShortDateString());
                    // The end of the range is yesterday at 23:59:59.
                    DateTime fin = ini.Add(new System.TimeSpan(23, 59, 59));

                    // Counts yesterday as the first day. For example, a run on day 10 with 3 days
                    // gives day 7 00:00:00 to day 9 23:59:59, and both 0 and 1 give only
                    // yesterday.
                    if (ndias > 0)
                        ndias = ndias - 1;

                    DateTime fechaInicial = ini.AddDays(-ndias);
                    // Selects the request type in the switch below.
                    int tipoEsolic = Convert.ToInt32(ParameterList[1]);
                    bool conMetaData = false;


                    // New request with a fresh GUID as its internal id, sent through ServerZero
                    // and left waiting.
                    CLS_SolicitudUsuario_Info solIni = new CLS_SolicitudUsuario_Info();
                    solIni.IdInterno = Guid.NewGuid().ToString();
                    solIni.Fecha = DateTime.Now;
                    solIni.FechaInicial = fechaInicial;
                    solIni.FechaFinal = fin;
                    solIni.TipoSolicitud = CLS_SolicitudUsuario_Info.Tipo_Solicitud.CFDI.ToString();
                    solIni.ModoEnvio = CLS_SolicitudUsuario_Info.Modo_Envio.ServerZero;
                    solIni.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera;
                    // Both metadata and CFDI are requested, and none of the check steps is marked
                    // done yet.
                    solIni.Metadatos = true;
                    solIni.CFDI = true;
                    solIni.CheckMetadatos = false;
                    solIni.CheckCFDI = false;
                    solIni.CheckSolicitudesSAT = false;
                    solIni.PorcentajeDescarga = 0.0;
                    // ProjectCode was set by VerifySelectProject, or by the configuration file
                    // when no project token was given.
                    solIni.IdProject = Convert.ToInt32(GLOBAL.CONFIG.ProjectCode);
                    // Uses the legal name, falling back to the trade name when the legal name is
                    // blank.
                    solIni.NombreProyecto = !string.IsNullOrWhiteSpace(InfS.RazonSocial) ? InfS.RazonSocial : InfS.NombreComercial;
                    // Value 2 leaves TipoComprobante at its default and only turns on the metadata
                    // mode passed to Start.
                    switch (tipoEsolic)
                    {
                        case 0:
                            solIni.TipoComprobante = CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos;
                            break;
                        case 1:
                            solIni.TipoComprobante = CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos;
                            break;
                        case 2:
                            conMetaData = true;
                            break;
                        default:
                            // Any value other than 0, 1 or 2 stops before Start is called.
                            throw new Exception("El parámetro correspondiente al tipo de comprobante no es correcto, debe ser 0 para emitidos y 1 para recibidos.");

                    }

                    // Sends the request. The second argument selects metadata mode.
                    EnvioSolicitudUsuario.Start(solIni, conMetaData);

                    string strResult = EnvioSolicitudUsuario.ServerZeroResult;
                    if (!string.IsNullOrWhiteSpace(strResult))
                    {
                        string Resultados = strResult;
                    }
                    // Success is reported once Start returns without throwing.
                    ResponseSZ = this.GetResponseFromString(string.Format("{0}|{1}|{2}|||||||", IDbitacora, true, "Proceso finalizado correctamente."));
                    ResponseSZ.OK = true;
                }
                finally
                {
                    // Runs even when building or sending the request failed, so the ServerZero
                    // connection is always closed.
                    EnvioSolicitudUsuario.ServerZeroDisconnect();
                }
            }
            catch (Exception ex)
            {
                // Adds a method prefix to the error so the failure Response shows its origin.
                throw new Exception("PerformEnviarSolicitudUsuario: " + ex.Message);
            }
        }

        /// <summary>
        /// Reviews metadata for a date range chosen by ParameterList[0], the TipoEjecucion name or
        /// number. Later parameters depend on that mode. Inside the inner try, any error becomes a
        /// failure Response instead of an exception.
        /// </summary>
        private void PerformRepasoMetadatos(string Id)
        {
            try
            {
                DateTime FechaInicial = default(DateTime);
                DateTime FechaFinal = default(DateTime);
                // Passed as the working-week argument to every date calculation, always as 0.
                int semanalaboral = 0;
                // Built outside the inner try, so an error here reaches the outer catch and is
                // rethrown.
                CLS_VerificacionCFDIBAL SolicitudUsuario = new CLS_VerificacionCFDIBAL(GLOBAL.CONFIG.SystemConnectionString, this.ConnectionStringCentral);
                // Errors from this point on are caught below and stored as a failure response. The
                // finally block still disconnects.
                try
                {
                    CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo InfS = (new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL() { ConnectionString = GLOBAL.CONFIG.SystemConnectionString }).GetCompaniaInfo();

                    SolicitudUsuario.ExecutionPath = this.ExecutionPath;
                    // Connects before the parameters are checked, so a missing parameter still
                    // goes through the disconnect in finally.
                    SolicitudUsuario.ServerZeroConnect(Id);

                    // At least the mode and one more value are required, even for modes that use
                    // only the mode.
                    if (ParameterList == null || ParameterList.Count < 2)
                    {
                        throw new Exception("No se recibieron los parametros necesarios: ANDD [TipoEjecucion] [IdProject]");
                    }
                    // Points the verification object at the selected project's system database.
                    SolicitudUsuario.LoadConnectionString(GLOBAL.CONFIG.SystemConnectionString);
                    // Enum.Parse accepts a member name or a numeric string. An unknown name throws
                    // and becomes a failure response.
                    TipoEjecucion tipo = (TipoEjecucion)Enum.Parse(typeof(TipoEjecucion), ParameterList[0]);

                    //parametros
                    SolicitudUsuario.ModoDeEnvio = CLS_SolicitudUsuario_Info.Modo_Envio.ServerZero;
                    SolicitudUsuario.TipoDeEjecucion = tipo;
                    SolicitudUsuario.ProjectID = Convert.ToInt32(GLOBAL.CONFIG.ProjectCode);
                    SolicitudUsuario.ProjectName = !string.IsNullOrWhiteSpace(InfS.RazonSocial) ? InfS.RazonSocial : InfS.NombreComercial;
                    // Each case fills FechaInicial and FechaFinal on the object and then passes
                    // them to Start. A parsed value that matches no case calls no Start and still
                    // reaches the success response.
                    switch (tipo)
                    {
                        case TipoEjecucion.DiasAtras:
                            if (ParameterList.Count < 2)
                            {
                                throw new Exception("No se recibieron los parametros necesarios para DiasAtras: [TipoEjecucion], [DiasAtras], [DiasHabiles (opcional)]");
                            }
                            // DiasAtras: ParameterList[1] is the number of days back.
                            int diasAtras = Convert.ToInt32(ParameterList[1]);
                            SolicitudUsuario.CalcularFechaByDiasAtras(diasAtras, semanalaboral);

                            DateTime FInicial = SolicitudUsuario.FechaInicial;
                            FechaInicial = SolicitudUsuario.FechaInicial;
                            FechaFinal = SolicitudUsuario.FechaFinal;

                            //Procesar.
                            SolicitudUsuario.Start(FechaInicial, FechaFinal);
                            break;
                        // PorAnio needs a first and a last year in positions 1 and 2.
                        case TipoEjecucion.PorAnio:
                            if (ParameterList.Count < 3)
                            {
                                throw new Exception("No se recibieron los parametros necesarios para PorAnio: [TipoEjecucion], [AñoInicial], [AñoFinal], [DiasHabiles(Opcional)]");
                            }
                            int periodoInicial = Convert.ToInt32(ParameterList[1]);
                            int periodoFinal = Convert.ToInt32(ParameterList[2]);
                            // The object works out the range from the two years and stores it in
                            // its own FechaInicial and FechaFinal.
                            SolicitudUsuario.CalcularFechaByAnio(periodoInicial, periodoFinal, semanalaboral);

                            FInicial = SolicitudUsuario.FechaInicial;
                            FechaInicial = SolicitudUsuario.FechaInicial;
                            FechaFinal = SolicitudUsuario.FechaFinal;

                            //Procesar.
                            SolicitudUsuario.Start(FechaInicial, FechaFinal);
                            break;
                        // PorMesAnio reads the year from position 1 and the month from position 2,
                        // which is the reverse of their order in the call below.
                        case TipoEjecucion.PorMesAnio:
                            if (ParameterList.Count < 3)
                            {
                                throw new Exception("No se recibieron los parametros necesarios para PorMesAnio: [TipoEjecucion], [Anio], [Mes], [DiasHabiles(Opcional)]");
                            }
                            int mes = Convert.ToInt32(ParameterList[2]);
                            int anio = Convert.ToInt32(ParameterList[1]);
                            SolicitudUsuario.CalcularFechaByMesAnio(anio, mes, semanalaboral);
                            FInicial = SolicitudUsuario.FechaInicial;
                            FechaInicial = SolicitudUsuario.FechaInicial;
                            // Moves the end to the last second of the final day: a final date at
                            // 00:00:00 becomes that same day at 23:59:59.
                            DateTime fin = SolicitudUsuario.FechaFinal.AddDays(1);
                            FechaFinal = fin.AddSeconds(-1);

                            //Procesar.
                            SolicitudUsuario.Start(FechaInicial, FechaFinal);
                            break;
                        // SemanaAtras needs only the mode. The object works out the previous week
                        // itself.
                        case TipoEjecucion.SemanaAtras:
                            if (ParameterList.Count < 1)
                            {
                                throw new Exception("No se recibieron los parametros necesarios para SemanaAtras: [TipoEjecucion]");
                            }

                            SolicitudUsuario.CalcularFechaBySemanaAtras();

                            FInicial = SolicitudUsuario.FechaInicial;

                            FechaInicial = SolicitudUsuario.FechaInicial;
                            FechaFinal = SolicitudUsuario.FechaFinal;

                            //Procesar.
                            SolicitudUsuario.Start(FechaInicial, FechaFinal);
                            break;
                        // MesAtras also needs only the mode, and its range comes from the object.
                        case TipoEjecucion.MesAtras:
                            if (ParameterList.Count < 1)
                            {
                                throw new Exception("No se recibieron los parametros necesarios para MesAtras: [TipoEjecucion]");
                            }

                            SolicitudUsuario.CalcularFechaByMesAtras();

                            FInicial = SolicitudUsuario.FechaInicial;

                            FechaInicial = SolicitudUsuario.FechaInicial;
                            FechaFinal = SolicitudUsuario.FechaFinal;

                            //Procesar.
                            SolicitudUsuario.Start(FechaInicial, FechaFinal);
                            break;
                    }

                    //Finalizar proceso.
                    string strResult = SolicitudUsuario.ServerZeroResult;
                    // Reads the ServerZero result text. The response below is set whatever that
                    // text is.
                    if (!string.IsNullOrWhiteSpace(strResult))
                    {
                        string Resultados = strResult;
                    }
                    // Success is reported once the chosen Start call returns.
                    ResponseSZ = this.GetResponseFromString(string.Format("{0}|{1}|{2}|||||||", IDbitacora, true, "Proceso finalizado correctamente."));
                    ResponseSZ.OK = true;
                }
                catch (Exception ex)
                {
                    // Reads the channel result on failure too, before the failure response is
                    // built.
                    string strResult = SolicitudUsuario.ServerZeroResult;
                    if (!string.IsNullOrWhiteSpace(strResult))
                    {
                        string Resultados = strResult;
                    }
                    // The failure text begins with a fixed prefix followed by the original
                    // message.
                    ResponseSZ = this.GetResponseFromString(string.Format("{0}|{1}|{2}|||||||", IDbitacora, false, "Proceso finalizado Incorrectamente. " + ex.Message));
                    ResponseSZ.OK = false;
                }
                finally
                {
                    // Always closes the ServerZero connection, after both success and failure.
                    SolicitudUsuario.ServerZeroDisconnect();
                }
            }
            catch (Exception ex)
            {
                // Reached only when the constructor or the disconnect throws, because the inner
                // catch handles everything else.
                throw new Exception("PerformRepasoMetadatos: " + ex.Message);
            }
        }

        /// <summary>
        /// Advances an existing request one stage. ParameterList[0] is the request id, [1] is D, E
        /// or I, and [2] is an optional project id. A request that cannot be found ends the method
        /// quietly.
        /// </summary>
        private void PerformProcesar()
        {
            try
            {
                // Only two parameters are required. The project id in the third position is
                // optional.
                if (ParameterList == null || ParameterList.Count < 2)
                    throw new Exception("No se recibieron los parámetros necesarios: " + "ANDG" + " " + "[IdSolicitud]" + " " + "[D = DESCARGA, E = EXTRACCION, I = IMPORTACION]" + " " + "[PROJECT_ID]");

                //Instanciar.
                CLS_SolicitudInfo Solicitud;
                // Starts as null so that finally disconnects only an engine that was actually
                // created.
                CLS_smartEngineBAL smartEngine = null;

                try
                {
                    string iq = ParameterList[0].ToString();
                    string Opcion = ParameterList[1].ToString();

                    // A missing or non-numeric third parameter is swallowed and leaves the project
                    // id at 0.
                    int idproj = 0;
                    try
                    {
                        idproj = Convert.ToInt32(ParameterList[2].ToString());
                    }
                    catch
                    {

                    }

                    // A positive id takes the request and engine connection from that project's
                    // own database. Otherwise the selected system connection is used for both.
                    if (idproj > 0)
                    {
                        string conn = CLS_Solicitud_BAL.getConneccion(idproj);
                        smartEngine = new CLS_smartEngineBAL(conn, GLOBAL.CONFIG.SystemConnectionString, "");
                        // Loads the request by its id from the project database.
                        Solicitud = new CLS_Solicitud_BAL(conn).getSolicitudInfobyID(iq);
                    }
                    else
                    {
                        smartEngine = new CLS_smartEngineBAL(GLOBAL.CONFIG.SystemConnectionString, GLOBAL.CONFIG.SystemConnectionString, "");
                        // With no project, the request lookup gets an empty connection string.
                        Solicitud = new CLS_Solicitud_BAL("").getSolicitudInfobyID(iq);
                    }


                    // Uses the process base directory rather than the ExecutionPath passed to
                    // ExecuteOption.
                    smartEngine.ExecutionPath = AppDomain.CurrentDomain.BaseDirectory;


                    // An unknown request returns without changing ResponseSZ. The finally block
                    // still calls ServerZeroDisconnect, although no connection was opened.
                    if (Solicitud == null)
                    {
                        return;
                    }
                    // Overrides the stored project id with the parsed one, which is 0 when no
                    // project was given.
                    Solicitud.ProjectId = idproj;
                    // Trace line appended to the stage's text file below.
                    string text = string.Format("IdSolicitudUsuario={0}   ProjectId={1}", Solicitud.IdSolicitudUsuario, Solicitud.ProjectId);

                    #region Switch
                    // The letter is replaced by the full stage name before it is passed to
                    // ServerZeroConnect.
                    switch (Opcion)
                    {
                        case "D":
                            Opcion = "DESCARGA";

                            // AppendAllText creates DESCARGA.txt in the base directory if it is
                            // missing, and adds one line per run.
                            System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "DESCARGA.txt"), Environment.NewLine + text);


                            SATProcessCore.Global.Funciones.Log("PerformProcesar  DESCARGA", "Solicitud_" + iq);

                            // The channel is opened with the request id and the stage name, then
                            // the download progress is checked.
                            smartEngine.ServerZeroConnect(iq, Opcion);
                            smartEngine.ExecuteValidarAvance(Solicitud);
                            break;
                        case "E":
                            Opcion = "EXTRACCION";


                            // Records the extraction run in EXTRACCION.txt in the base directory.
                            System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "EXTRACCION.txt"), Environment.NewLine + text);

                            SATProcessCore.Global.Funciones.Log("PerformProcesar  EXTRACCION ", "Solicitud_" + iq);

                            smartEngine.ServerZeroConnect(iq, Opcion);
                            // Extraction stage for the same request, after the channel is
                            // connected.
                            smartEngine.ExecuteValidarAvanceExtraccion(Solicitud);
                            break;
                        case "I":
                            Opcion = "IMPORTACION";


                            // Records the import run in IMPORTACION.txt in the base directory.
                            System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "IMPORTACION.txt"), Environment.NewLine + text);


                            SATProcessCore.Global.Funciones.Log("PerformProcesar IMPORTACION ", "Solicitud_" + iq);

                            smartEngine.ServerZeroConnect(iq, Opcion);
                            // Import stage for the same request.
                            smartEngine.ExecuteValidarImportancion(Solicitud);
                            break;
                        // The error shows the letter as it was received, because only known
                        // letters are renamed.
                        default: throw new Exception("El parámetro [" + Opcion + "] no es valido");
                    }
                    #endregion

                    string strResult = smartEngine.ServerZeroResult;
                    if (!string.IsNullOrWhiteSpace(strResult))
                    {
                        string Resultados = strResult;
                    }

                    // Success is reported after the stage call returns.
                    ResponseSZ = this.GetResponseFromString(string.Format("{0}|{1}|{2}|||||||", IDbitacora, true, "Proceso finalizado correctamente."));
                    ResponseSZ.OK = true;
                    // Waits one second after success and before the finally block disconnects.
                    System.Threading.Thread.Sleep(1000);
                }
                catch (Exception ex)
                {
                    // Logs under the request's category, then rethrows with the original stack
                    // intact so the outer catch can add it.
                    SATProcessCore.Global.Funciones.Log("PerformProcesar  fallo=" + ex.Message, "Solicitud_" + ParameterList[0].ToString());
                    throw;
                }
                finally
                {
                    // Disconnects only when the engine was created, whichever path led here.
                    if (smartEngine != null)
                        smartEngine.ServerZeroDisconnect();
                }



            }
            catch (Exception ex)
            {
                // The message carries the stack trace so that it appears in the failure Response.
                throw new Exception("PerformProcesar: " + ex.Message + " - "+ex.StackTrace);
            }
        }

        /// <summary>
        /// Downloads the default catalogs. Errors propagate to ExecuteOption, which reports them in
        /// a failure Response.
        /// </summary>
        private void Catalogs()
        {
            try
            {
                // The business object is created with an empty connection string.
                CLS_InstallBooksDefaultService_BAL newCatalog = new CLS_InstallBooksDefaultService_BAL("");
                newCatalog.DownloadDefaultCatalogs();
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Returns true when the password database has a user whose login matches and whose stored
        /// password equals either encoded form of the given password.
        /// </summary>
        public bool ExistUsuario_(string user, string password, string passConnectionString)
        {
            try
            {
                // The SQL is built as text, with each value passed through SqlLiteral before it is
                // embedded.
                StringBuilder stb = new StringBuilder();
                stb.AppendLine("SELECT");
                stb.AppendLine("ID");
                stb.AppendLine(",LOGIN");
                stb.AppendLine(",PASET");
                stb.AppendLine("FROM dbTABPASS");
                // SqlLiteral doubles any quotes, so a quote in the login does not end the string
                // literal.
                stb.AppendLine("WHERE LOGIN='" + SqlLiteral(user) + "'");
                // The first form, Codifica_ with true, is compared under the column's default
                // collation.
                stb.AppendLine("AND (PASET='" + SqlLiteral(Funciones.Codifica_(password, true)) + "' ");
                // The second form, from plain Codifica_, is compared with a case-sensitive
                // collation. A match on either form is enough.
                stb.AppendLine("OR PASET COLLATE SQL_Latin1_General_CP1_CS_AS = '" + SqlLiteral(Funciones.Codifica_(password)) + "')");
                stb.AppendLine("");
                DataTable DT = SqlHelper.ExecuteDatatable(stb.ToString(), passConnectionString);
                // Any returned row counts as a match. Duplicate logins make no difference.
                return DT.Rows.Count > 0;
            }
            catch (Exception ex)
            {
                // Keeps the original exception as the inner exception.
                throw new Exception("ExistUsuario_: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Turns null into an empty string and doubles every single quote, so "a'b" becomes "a''b".
        /// </summary>
        private static string SqlLiteral(string value)
        {
            return (value ?? string.Empty).Replace("'", "''");
        }

        /// <summary>
        /// Runs the book structure check once. Failures are logged under "CENTRALCHK" and never
        /// reach the caller, so ExecuteOption still returns ResponseSZ unchanged.
        /// </summary>
        private void CHK(string Id)
        {
            try
            {
                ChkSATProcess executechk = new ChkSATProcess();
                executechk.ExecuteAssemblyBookStructure();
            }
            catch (Exception ex)
            {
                SATProcessCore.Global.Funciones.Log("CHK: " + ex.Message, "CENTRALCHK");
            }
        }

        /// <summary>
        /// Runs the structure check for each project in the default permissions, one at a time. One
        /// project's failure is logged and the loop moves on, and the shared system connection
        /// string is put back at the end.
        /// </summary>
        private void RunCHKPerProject(string Id)
        {
            string projectconnstring = string.Empty;
            try
            {

                // Saves the current system connection so that finally can restore it after the
                // loop changes it per project.
                projectconnstring = GLOBAL.CONFIG.SystemConnectionString;

                var perm = SATProcessCore.BusinessLayer.Permissions.CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
                // The default permission set, requested with an empty argument, lists the projects
                // to check.
                SATProcessCore.EntityObjects.Permissions.ProjectPermission permission = perm.GetDefault("");
                // Starts at the number of projects and is reduced by one for each failed check.
                int Projects = permission.Projects.Count;
                foreach (SATProcessCore.EntityObjects.Permissions.Project project in permission.Projects)
                {
                    // Each project has its own try, so one failure does not stop the others.
                    try
                    {
                        // Gets the project's three connection strings and id before it runs.
                        CHKAuditaNET executechk = new CHKAuditaNET();
                        executechk.EBookConnectionString = project.EbookConnectionString;
                        executechk.PasswordConnectionString = project.PasswordConnectionString;
                        executechk.EstuderConnectionString = project.EstuderConnectionString;
                        executechk.ProjectID = project.Id;
                        // Points the shared system connection at this project's book database
                        // while its check runs.
                        GLOBAL.CONFIG.SystemConnectionString = project.EbookConnectionString;
                        executechk.ExecuteAssemblyBookStructure();
                    }
                    catch (Exception ex)
                    {
                        // Counts this project as failed.
                        Projects--;

                        // Logs under a category made from the project name, with the project id in
                        // the message.
                        SATProcessCore.Global.Funciones.Log(String.Format("Project_{0}: {1}", project.Id, ex.Message), "CHK " + project.Name);


                    }
                }




            }
            catch (Exception ex)
            {
                // Errors outside the per-project loop, such as loading permissions, are only
                // logged.
                SATProcessCore.Global.Funciones.Log("RunCHKPerProject: " + ex.Message, "CHKPERPROJECTS");
            }
            finally
            {
                // Restores the saved connection unless it was blank, in which case the last
                // project's connection stays in place.
                if (!string.IsNullOrWhiteSpace(projectconnstring))
                    GLOBAL.CONFIG.SystemConnectionString = projectconnstring;

            }
        }



    }
}
