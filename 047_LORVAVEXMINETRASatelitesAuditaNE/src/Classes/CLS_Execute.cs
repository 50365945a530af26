/*
 * Runs one command-line option against an AuditaNET project and returns a Response describing the
 * result. ExecuteOption splits the argument string and passes it to Login. Login loads
 * GLOBAL.CONFIG if needed, checks the database and the user, and stores the option key and the
 * remaining arguments in instance fields. A switch then calls VerifySelectProject, which can
 * repoint GLOBAL.CONFIG at another project, and then one Perform method, which stores its outcome
 * in ResponseSZ through GetResponseFromString. Any exception raised on that path is caught in
 * ExecuteOption and turned into a Response with OK false and the message as its description.
 */
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using MinetraLicenseService = LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes
{
    /// <summary>
    /// An instance carries the parsed option and arguments from Login into the dispatch in
    /// ExecuteOption. Its fields only hold meaningful values after Login has returned an empty
    /// string, and the static GLOBAL.CONFIG and GLOBAL.gUsuario it writes are shared with the rest
    /// of the process.
    /// </summary>
    public class CLS_Execute
    {
        #region Propiedades

        private Int32 IdProject;
        /// <summary>
        /// Third token of the argument string; Login sets it and the switch in ExecuteOption uses
        /// it to choose the Perform method.
        /// </summary>
        public String OptionKey { get; set; }
        /// <summary>
        /// Tokens from the fourth one on, kept in their original order. It stays null when there
        /// are three tokens or fewer, which is why the argument-checking Perform methods test for
        /// null before reading Count.
        /// </summary>
        public List<string> ParameterList { get; set; }
        /// <summary>
        /// Value that ExecuteOption returns. It starts as an empty Response and is replaced by each
        /// Perform method on success, or by the catch block in ExecuteOption on failure.
        /// </summary>
        private LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response ResponseSZ = new LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response();
        /// <summary>
        /// First field of every pipe-delimited result string, so it ends up in column Campo1 of the
        /// returned table.
        /// </summary>
        private String IDbitacora = "1";
        #endregion
        /// <summary>
        /// Path passed to ExecuteOption and forwarded to the processes in PerformAnalisisMetadatos,
        /// PerformEnvioSolicitud and PerformEnviarSolicitudUsuario; PerformProcesar uses the
        /// AppDomain base directory instead.
        /// </summary>
        private String ExecutionPath { get; set; }


        #region Constructor

        public CLS_Execute()
        {

        }

        #endregion
        /// <summary>
        /// Copy of the configuration path that was last passed to Login.
        /// </summary>
        String PathCorp = String.Empty;
        /// <summary>
        /// Returns an empty string on success, or a Spanish message describing the first failed
        /// check; exceptions are also returned as messages rather than thrown. For example, the
        /// tokens "u p ANDC 7 1" check user "u" with "p", set OptionKey to "ANDC" and set
        /// ParameterList to ["7", "1"].
        /// </summary>
        public string Login(String[] Parameters, String Path)
        {
            try
            {
                PathCorp = Path;
                // The configuration file is read only when no system connection string is loaded
                // yet. Once this call or VerifySelectProject has set one, a later call with a
                // different path keeps the earlier configuration.
                if (GLOBAL.CONFIG == null || String.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString))
                {
                    string configPath = Path;
                    GLOBAL.CONFIG = new CLS_Config99("Lorvavex", @configPath);
                    GLOBAL.CONFIG.Read();
                    // Copies the three connection strings into the CONN_STRING_* fields: the SIST
                    // field gets the Estuder string and the BOOK field gets the System string.
                    GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
                    GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
                    GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;
                    GLOBAL.CONFIG.CLAVE_SISTEMA = "AuditaNET";
                }

                // The connection is checked right after loading, so a bad configuration fails here
                // with the project name instead of failing later at the user lookup.
                if (!SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
                {
                    return String.Format("No fue posible conectarse con los datos de conexion: {0}", GLOBAL.CONFIG.ProjectName);
                }

                // At least two tokens are needed for the user check. An empty argument string
                // splits into a single empty token and stops here.
                if (Parameters.Length > 1)
                {
                    // On success the user record goes into the static GLOBAL.gUsuario, where it is
                    // visible to everything else in the process.
                    if (CLS_USUARIO.ExistUsuario_(Parameters[0], Parameters[1]) == true)
                    {
                        GLOBAL.gUsuario = CLS_USUARIO.GetUsuaurioByLogin_(Parameters[0]);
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

                // The option key is the third token; with exactly three tokens ParameterList stays
                // null.
                if (Parameters.Length > 2)
                {
                    this.OptionKey = Parameters[2];
                    if (Parameters.Length > 3)
                    {
                        ParameterList = new List<string>();
                        for (Int32 i = 3; i < Parameters.Length; i++)
                        {
                            ParameterList.Add(Parameters[i]);
                        }
                    }
                }
                else
                {
                    return "No se ha especificado la opción a ejecutar";
                }

                return String.Empty;
            }
            catch (Exception ex)
            {
                // Any exception becomes the returned text, so ExecuteOption treats it the same way
                // as a failed check.
                return ex.Message;
            }
        }

        //Method that its apply when the option type is externally 
        public object ExecuteOption(String Id, String args, String path)
        {
            try
            {
                // Splits on single spaces, so an argument cannot contain a space, and two spaces
                // in a row yield an empty token that shifts later positions. For example, "u p
                // ANDC  7" gives u, p, ANDC, "", 7.
                String[] Parameters = args.Split(' ');
                String response = String.Empty;
                ExecutionPath = path;
                String loginResponse = Login(Parameters, path);

                // A login failure is thrown so the catch below formats it like any other error.
                if (!String.IsNullOrEmpty(loginResponse))
                {
                    throw new Exception(loginResponse);
                }

                //Ejecutar la opción indicada
                switch (OptionKey)
                {
                    // CHK always throws, so it always produces an OK-false response.
                    case "CHK": // MINETRA HELPER - CHK_NET
                        {
                            throw new Exception("Proceso no implementado. (En desarrollo...)");
                        }
                    case "ANCT": // Analisis de metadatos
                        {
                            // Each implemented option calls VerifySelectProject first. If a
                            // "[ProjectId=n]" argument is present, the connection strings then
                            // point at that project before the work runs.
                            VerifySelectProject(ParameterList);
                            PerformAnalisisMetadatos(Id);
                            break;
                        }
                    case "ANCM": // Envío de solicitud
                        {
                            VerifySelectProject(ParameterList);
                            PerformEnvioSolicitud(Id);
                            break;
                        }
                    case "ANDA": // Paso 1 Envio de descarga
                        {
                            VerifySelectProject(ParameterList);
                            // ANDA and ANDB take no Id and read ParameterList[0] as the request
                            // number.
                            PerformDescargaCFDI();
                            break;
                        }
                    case "ANDB": // Paso 4 Envio de Importacion
                        {
                            VerifySelectProject(ParameterList);
                            PerformImportacionCFDI();
                            break;
                        }
                    case "ANDC": // Envio para solitar descarga del usuario
                        {
                            VerifySelectProject(ParameterList);
                            PerformEnviarSolicitudUsuario(Id);
                            break;
                        }
                    case "ANDG": // Paso 5 Importacion Usuario
                        {
                            VerifySelectProject(ParameterList);
                            PerformProcesar();
                            break;
                        }
                    default:
                        {
                            throw new Exception(String.Format("La opción especificada [{0}] no existe", this.OptionKey));
                        }
                }

                // On success this returns whatever the Perform method stored. When PerformProcesar
                // finds no request and returns early, the earlier value of ResponseSZ is returned.
                return ResponseSZ;
            }
            catch (Exception ex)
            {
                // Builds ten fields: IDbitacora, "False", the message and seven empty fields. A
                // message that contains '|' is split across fields, so Description keeps only the
                // text before the first pipe.
                ResponseSZ = GetResponseFromString(String.Format("{0}|{1}|{2}|||||||", IDbitacora, false, ex.Message));
                return ResponseSZ;
            }
        }

        /// <summary>
        /// Turns a pipe-delimited string into a Response. OK comes from field 2, Description from
        /// field 3, and Data is the XML of a DataSet "Result" holding a table "Response" with one
        /// row whose columns Campo1 to Campo10 hold the first ten fields. With fewer than ten
        /// fields the Response is returned empty, and fields after the tenth are ignored.
        /// </summary>
        private LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response GetResponseFromString(String _result)
        {
            LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response response = new LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response();
            try
            {
                string[] responseParameters = _result.Split('|');

                if (responseParameters.Length >= 10)
                {
                    // Lowercasing makes "True", which is what bool formatting produces, match
                    // "true".
                    response.OK = responseParameters[1].Trim().ToLower() == "true";
                    response.Description = responseParameters[2];
                    DataTable dTable = new DataTable("Response");
                    // Column names are numbered from 1 (Campo1 to Campo10) while the row below is
                    // filled by index from 0, so field i goes into column Campo(i+1).
                    for (int i = 1; i <= 10; i++)
                    {
                        dTable.Columns.Add(String.Format("Campo{0}", i.ToString()), typeof(String));
                    }

                    // Create new DataRow objects and add to DataTable.
                    DataRow row = dTable.NewRow();
                    for (int i = 0; i < 10; i++)
                    {
                        row[i] = responseParameters[i];
                    }

                    dTable.Rows.Add(row);

                    DataSet dataSet = new DataSet("Result");
                    dataSet.Tables.Add(dTable);

                    response.Data = dataSet.GetXml();
                }

                return response;
            }
            catch (Exception ex)
            {
                // Rethrows as a plain Exception that carries only the original message.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Does the same work as the list overload but takes the project id directly, and does
        /// nothing for zero or negative ids.
        /// </summary>
        private void VerifySelectProject(int idProject)
        {
            if (Convert.ToInt32(idProject) > 0)
            {
                // Looks in the local projects file first, and asks the license web service only
                // when the project is not found there.
                CLS_ProjectInfo _projectInfo = new CLS_Project().GetProjectFromSys(Convert.ToInt32(idProject));
                if (_projectInfo == null)
                {
                    // The service client is disposed by the using block. Its SOAP header is filled
                    // with credentials passed through CLS_Encryption.Encrypt before GetProject is
                    // called.
                    using (MinetraLicenseService.Service _lincenseAccess = new MinetraLicenseService.Service())
                    {
                        _lincenseAccess.AuthSoapHdValue = new MinetraLicenseService.AuthSoapHd();
                        _lincenseAccess.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt("<LICENSE_SERVICE_USER>");
                        _lincenseAccess.AuthSoapHdValue.Password = CLS_Encryption.Encrypt("<LICENSE_SERVICE_PASSWORD>");
                        MinetraLicenseService.CLS_ProjectInfo projectInfo = _lincenseAccess.GetProject(Convert.ToInt32(idProject));

                        if (projectInfo == null)
                        {
                            throw new Exception(String.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", idProject));
                        }

                        // Copies the remote record into the local type. On this path IdSerial is 0
                        // and LicenseSerial is empty, so LicenseCode later becomes "0".
                        _projectInfo = new CLS_ProjectInfo();
                        _projectInfo.EstuderDatabase = projectInfo.EstuderDatabsase;
                        _projectInfo.PasswordDatabase = projectInfo.PasswordDatabase;
                        _projectInfo.EbookDatabase = projectInfo.EbookDatabase;
                        _projectInfo.PasswordPassword = projectInfo.PasswordPassword;
                        _projectInfo.ConfigurationName = projectInfo.ConfigurationName;
                        _projectInfo.PasswordServer = projectInfo.PasswordServer;
                        _projectInfo.PasswordUser = projectInfo.PasswordUser;
                        _projectInfo.IdSerial = 0;
                        _projectInfo.Id = projectInfo.Id;
                        _projectInfo.LicenseObjectId = projectInfo.LicenseObjectId;
                        _projectInfo.LicenseSerial = String.Empty;
                    }
                }

                // Overwrites the process-wide configuration, which affects every later connection.
                // A later Login also skips rereading the file, because SystemConnectionString is
                // now set.
                GLOBAL.CONFIG.DbEstuder = _projectInfo.EstuderDatabase;
                GLOBAL.CONFIG.DbPass = _projectInfo.PasswordDatabase; ;
                GLOBAL.CONFIG.DbSystem = _projectInfo.EbookDatabase;
                GLOBAL.CONFIG.Password = _projectInfo.PasswordPassword;
                GLOBAL.CONFIG.ProjectName = _projectInfo.ConfigurationName;
                GLOBAL.CONFIG.Server = _projectInfo.PasswordServer;
                GLOBAL.CONFIG.Username = _projectInfo.PasswordUser;
                GLOBAL.CONFIG.LicenseCode = _projectInfo.IdSerial.ToString();
                GLOBAL.CONFIG.ProjectCode = _projectInfo.Id.ToString();
                GLOBAL.CONFIG.LicenseObjectId = _projectInfo.LicenseObjectId;
                GLOBAL.CONFIG.LicenseSerial = _projectInfo.LicenseSerial;

                // A non-empty user name selects SQL authentication. For example, server "s", user
                // "u", password "p" and database "d" give "server=s;uid=u;pwd=p;database=d".
                if (!String.IsNullOrEmpty(GLOBAL.CONFIG.Username))
                {
                    GLOBAL.CONFIG.SystemConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}",
                                                                    GLOBAL.CONFIG.Server.ToString().Trim(),
                                                                    GLOBAL.CONFIG.Username.ToString().Trim(),
                                                                    GLOBAL.CONFIG.Password.ToString().Trim(),
                                                                    GLOBAL.CONFIG.DbSystem.ToString().Trim());

                    GLOBAL.CONFIG.PassConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}",
                                                                    GLOBAL.CONFIG.Server.ToString().Trim(),
                                                                    GLOBAL.CONFIG.Username.ToString().Trim(),
                                                                    GLOBAL.CONFIG.Password.ToString().Trim(),
                                                                    GLOBAL.CONFIG.DbPass.ToString().Trim());

                    GLOBAL.CONFIG.EstuderConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}",
                                                                    GLOBAL.CONFIG.Server.ToString().Trim(),
                                                                    GLOBAL.CONFIG.Username.ToString().Trim(),
                                                                    GLOBAL.CONFIG.Password.ToString().Trim(),
                                                                    GLOBAL.CONFIG.DbEstuder.ToString().Trim());
                }
                else
                {
                    // Without a user name, each string uses integrated security and lists the
                    // catalog before the server.
                    GLOBAL.CONFIG.SystemConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                                                                    GLOBAL.CONFIG.DbSystem.ToString().Trim(),
                                                                    GLOBAL.CONFIG.Server.ToString().Trim());

                    GLOBAL.CONFIG.PassConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                                                                    GLOBAL.CONFIG.DbPass.ToString().Trim(),
                                                                    GLOBAL.CONFIG.Server.ToString().Trim());

                    GLOBAL.CONFIG.EstuderConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                                                                    GLOBAL.CONFIG.DbEstuder.ToString().Trim(),
                                                                    GLOBAL.CONFIG.Server.ToString().Trim());
                }

                // Same assignment of the CONN_STRING_* fields as in Login, so code that reads
                // those fields sees the new project.
                GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
                GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
                GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;
                GLOBAL.CONFIG.CLAVE_SISTEMA = "AuditaNET";

                // Only the system database is checked here; the Pass and Estuder strings are not
                // tried.
                if (!SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
                {
                    throw new Exception(String.Format("No fue posible contectarse al proyecto especificado: {0}", idProject));
                }
            }
        }

        /// <summary>
        /// Finds the first argument containing "[ProjectId=". A null list, an empty list, or no
        /// such argument leaves the configuration unchanged.
        /// </summary>
        private void VerifySelectProject(List<string> paramList)
        {
            if (paramList != null && paramList.Count > 0)
            {
                //En caso de MDI viene el parametro con el Id
                string projectIdParam = paramList.Find(x => x.Contains("[ProjectId="));
                if (!String.IsNullOrEmpty(projectIdParam))
                {
                    // Takes the first run of digits in that argument: "[ProjectId=42]" gives "42",
                    // but "x7[ProjectId=42]" gives "7". With no digits the value is empty and
                    // Convert.ToInt32 throws a FormatException. The argument stays in
                    // ParameterList, so it still takes up a position in the Perform methods'
                    // argument checks.
                    string stringnumbers = Regex.Match(projectIdParam, @"\d+").Value;
                    CLS_ProjectInfo _projectInfo = new CLS_Project().GetProjectFromSys(Convert.ToInt32(stringnumbers));
                    if (_projectInfo == null)
                    {
                        using (MinetraLicenseService.Service _lincenseAccess = new MinetraLicenseService.Service())
                        {
                            _lincenseAccess.AuthSoapHdValue = new MinetraLicenseService.AuthSoapHd();
                            _lincenseAccess.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt("<LICENSE_SERVICE_USER>");
                            _lincenseAccess.AuthSoapHdValue.Password = CLS_Encryption.Encrypt("<LICENSE_SERVICE_PASSWORD>");
                            MinetraLicenseService.CLS_ProjectInfo projectInfo = _lincenseAccess.GetProject(Convert.ToInt32(stringnumbers));

                            if (projectInfo == null)
                            {
                                // Throws like the int overload, so ExecuteOption reports it as
                                // an OK-false response.
                                throw new Exception(String.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", stringnumbers));
                            }

                            _projectInfo = new CLS_ProjectInfo();
                            _projectInfo.EstuderDatabase = projectInfo.EstuderDatabsase;
                            _projectInfo.PasswordDatabase = projectInfo.PasswordDatabase;
                            _projectInfo.EbookDatabase = projectInfo.EbookDatabase;
                            _projectInfo.PasswordPassword = projectInfo.PasswordPassword;
                            _projectInfo.ConfigurationName = projectInfo.ConfigurationName;
                            _projectInfo.PasswordServer = projectInfo.PasswordServer;
                            _projectInfo.PasswordUser = projectInfo.PasswordUser;
                            _projectInfo.IdSerial = 0;
                            _projectInfo.Id = projectInfo.Id;
                            _projectInfo.LicenseObjectId = projectInfo.LicenseObjectId;
                            _projectInfo.LicenseSerial = String.Empty;
                        }
                    }

                    // From here on the steps match the int overload: load the project settings
                    // into GLOBAL.CONFIG, build the three connection strings, and verify the
                    // system database.
                    GLOBAL.CONFIG.DbEstuder = _projectInfo.EstuderDatabase;
                    GLOBAL.CONFIG.DbPass = _projectInfo.PasswordDatabase; ;
                    GLOBAL.CONFIG.DbSystem = _projectInfo.EbookDatabase;
                    GLOBAL.CONFIG.Password = _projectInfo.PasswordPassword;
                    GLOBAL.CONFIG.ProjectName = _projectInfo.ConfigurationName;
                    GLOBAL.CONFIG.Server = _projectInfo.PasswordServer;
                    GLOBAL.CONFIG.Username = _projectInfo.PasswordUser;
                    GLOBAL.CONFIG.LicenseCode = _projectInfo.IdSerial.ToString();
                    GLOBAL.CONFIG.ProjectCode = _projectInfo.Id.ToString();
                    GLOBAL.CONFIG.LicenseObjectId = _projectInfo.LicenseObjectId;
                    GLOBAL.CONFIG.LicenseSerial = _projectInfo.LicenseSerial;

                    if (!String.IsNullOrEmpty(GLOBAL.CONFIG.Username))
                    {
                        GLOBAL.CONFIG.SystemConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}",
                                                                        GLOBAL.CONFIG.Server.ToString().Trim(),
                                                                        GLOBAL.CONFIG.Username.ToString().Trim(),
                                                                        GLOBAL.CONFIG.Password.ToString().Trim(),
                                                                        GLOBAL.CONFIG.DbSystem.ToString().Trim());

                        GLOBAL.CONFIG.PassConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}",
                                                                        GLOBAL.CONFIG.Server.ToString().Trim(),
                                                                        GLOBAL.CONFIG.Username.ToString().Trim(),
                                                                        GLOBAL.CONFIG.Password.ToString().Trim(),
                                                                        GLOBAL.CONFIG.DbPass.ToString().Trim());

                        GLOBAL.CONFIG.EstuderConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}",
                                                                        GLOBAL.CONFIG.Server.ToString().Trim(),
                                                                        GLOBAL.CONFIG.Username.ToString().Trim(),
                                                                        GLOBAL.CONFIG.Password.ToString().Trim(),
                                                                        GLOBAL.CONFIG.DbEstuder.ToString().Trim());
                    }
                    else
                    {
                        GLOBAL.CONFIG.SystemConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                                                                        GLOBAL.CONFIG.DbSystem.ToString().Trim(),
                                                                        GLOBAL.CONFIG.Server.ToString().Trim());

                        GLOBAL.CONFIG.PassConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                                                                        GLOBAL.CONFIG.DbPass.ToString().Trim(),
                                                                        GLOBAL.CONFIG.Server.ToString().Trim());

                        GLOBAL.CONFIG.EstuderConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                                                                        GLOBAL.CONFIG.DbEstuder.ToString().Trim(),
                                                                        GLOBAL.CONFIG.Server.ToString().Trim());
                    }

                    GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
                    GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
                    GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;
                    GLOBAL.CONFIG.CLAVE_SISTEMA = "AuditaNet";

                    if (!SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
                    {
                        throw new Exception(String.Format("No fue posible contectarse al proyecto especificado: {0}", stringnumbers));
                    }
                }
            }
        }

        #region Métodos

        /// <summary>
        /// Expects an initial date, a final date, a type (0 or 1) and a day count, plus an optional
        /// fifth flag. The dates are parsed with the current culture's rules.
        /// </summary>
        private void PerformAnalisisMetadatos(String Id)
        {
            try
            {
                if (ParameterList == null || ParameterList.Count < 4)
                {
                    throw new Exception("No se recibieron los parámetros necesarios: ANCT [FechaInicial] [FechaFinal] [Emitidos/Recibidos] [Días]");
                }
                CLS_AnalisisMetadatos _proceso = new CLS_AnalisisMetadatos();
                try
                {
                    // The connection is opened inside the try, so the finally disconnects even
                    // when connecting or any later step throws.
                    _proceso.ServerZeroConnect(Id);
                    _proceso.ExecutionPath = ExecutionPath;
                    _proceso.InitialDate = Convert.ToDateTime(ParameterList[0]);
                    _proceso.FinalDate = Convert.ToDateTime(ParameterList[1]);
                    if (ParameterList[2] == "0")
                    {
                        _proceso.Tipo = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                    }
                    else if (ParameterList[2] == "1")
                    {
                        _proceso.Tipo = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                    }
                    else
                    {
                        throw new Exception("El parámetro correspondiente al tipo de comprobante no es correcto, debe ser 0 para emitidos y 1 para recibidos.");
                    }

                    // A day count above zero overrides the given dates: the final date becomes
                    // yesterday and the initial date becomes today minus the count. With 3, the
                    // range runs from three days ago through yesterday. The supplied dates must
                    // still parse, because they are converted first.
                    if (Convert.ToInt32(ParameterList[3]) > 0)
                    {
                        _proceso.FinalDate = DateTime.Today.AddDays(-1);
                        _proceso.InitialDate = DateTime.Today.AddDays(Convert.ToInt32(ParameterList[3]) * -1);
                    }

                    // A fifth argument of "1" narrows the range to the initial date alone; with a
                    // count of 3, that is only the day three days ago.
                    if (ParameterList.Count >= 5 && ParameterList[4] == "1")
                    {
                        _proceso.FinalDate = _proceso.InitialDate;
                    }

                    _proceso.StartProcess();

                    // The success string formats true as "True", which GetResponseFromString reads
                    // as OK; OK is then set again directly.
                    ResponseSZ = GetResponseFromString(String.Format("{0}|{1}|{2}|||||||", IDbitacora, true, "Proceso finalizado correctamente."));
                    ResponseSZ.OK = true;
                }
                finally
                {
                    _proceso.ServerZeroDisconnect();
                }
            }
            catch (Exception ex)
            {
                // Adds the method name in front of the message; ExecuteOption places the result in
                // the response description.
                throw new Exception("PerformAnalisisMetadatos: " + ex.Message);
            }
        }

        /// <summary>
        /// Expects six arguments: dates, type, overwrite flag, keep-XML flag and a day count, plus
        /// an optional seventh "last day only" flag.
        /// </summary>
        private void PerformEnvioSolicitud(String Id)
        {
            try
            {
                if (ParameterList == null || ParameterList.Count < 6)
                {
                    throw new Exception("No se recibieron los parámetros necesarios: ANCM [FechaInicial] [FechaFinal] [Emitidos/Recibidos] [Sobreescribir] [MantenerXML] [Días]");
                }
                CLS_EnvioSolicitud _proceso = new CLS_EnvioSolicitud();
                try
                {
                    _proceso.ServerZeroConnect(Id);
                    _proceso.ExecutionPath = ExecutionPath;
                    _proceso.FechaInicial = Convert.ToDateTime(ParameterList[0]);
                    _proceso.FechaFinal = Convert.ToDateTime(ParameterList[1]);
                    if (ParameterList[2] == "0")
                    {
                        _proceso.Tipo = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                    }
                    else if (ParameterList[2] == "1")
                    {
                        _proceso.Tipo = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                    }
                    else
                    {
                        throw new Exception("El parámetro correspondiente al tipo de comprobante no es correcto, debe ser 0 para emitidos y 1 para recibidos.");
                    }

                    // Only "1" turns a flag on; any other value, including "true", turns it off.
                    _proceso.Sobreescribir = ParameterList[3] == "1";
                    _proceso.MantenerXML = ParameterList[4] == "1";
                    // The day count must parse as an integer; a non-numeric value throws a
                    // FormatException before the request is sent.
                    _proceso.DiasAnterioresAyer = Convert.ToInt32(ParameterList[5]);

                    _proceso.SoloUltimoDia = ParameterList.Count >= 7 && ParameterList[6] == "1";
                    _proceso.EnviarSolicitud();

                    String resultDescription = "Solicitud enviada correctamente";

                    // The process's own result text is used instead of the default message
                    // whenever it is not blank.
                    if (!String.IsNullOrWhiteSpace(_proceso.ServerZeroResult))
                    {
                        resultDescription = _proceso.ServerZeroResult;
                    }

                    ResponseSZ = GetResponseFromString(String.Format("{0}|{1}|{2}|||||||", IDbitacora, true, resultDescription));
                    ResponseSZ.OK = true;
                }
                finally
                {
                    _proceso.ServerZeroDisconnect();
                }
            }
            catch (Exception ex)
            {
                throw new Exception("PerformEnvioSolicitud: " + ex.Message);
            }
        }

        /// <summary>
        /// Reads ParameterList[0] as the request number without a count check. With no fourth token
        /// ParameterList is null, and the resulting exception is reported with this method's
        /// prefix.
        /// </summary>
        private void PerformDescargaCFDI()
        {
            try
            {
                CLS_DescargaCFDI_BAL _proceso = new CLS_DescargaCFDI_BAL();
                int idSolicitud = Convert.ToInt32(ParameterList[0]);

                // ProjectCode is the value VerifySelectProject set when a ProjectId argument was
                // given; otherwise it is whatever the configuration already held.
                _proceso.LogIdentifier = GLOBAL.CONFIG.ProjectCode;
                _proceso.StartProcess(idSolicitud);

                ResponseSZ = GetResponseFromString(String.Format("{0}|{1}|{2}|||||||", IDbitacora, true, "Descarga realizada correctamente."));
                ResponseSZ.OK = true;
            }
            catch (Exception ex)
            {
                throw new Exception("PerformDescargaCFDI: " + ex.Message);
            }
        }

        /// <summary>
        /// Mirrors PerformDescargaCFDI, but runs the import process for the request number in
        /// ParameterList[0].
        /// </summary>
        private void PerformImportacionCFDI()
        {
            try
            {
                CLS_ImportacionCFDI_BAL _proceso = new CLS_ImportacionCFDI_BAL();
                int idSolicitud = Convert.ToInt32(ParameterList[0]);

                _proceso.LogIdentifier = GLOBAL.CONFIG.ProjectCode;
                _proceso.StartProcess(idSolicitud);

                ResponseSZ = GetResponseFromString(String.Format("{0}|{1}|{2}|||||||", IDbitacora, true, "Importación realizada correctamente."));
                ResponseSZ.OK = true;
            }
            catch (Exception ex)
            {
                throw new Exception("PerformImportacionCFDI: " + ex.Message);
            }
        }

        /// <summary>
        /// Expects a number of days back and a type, 0 for issued or 1 for received.
        /// </summary>
        private void PerformEnviarSolicitudUsuario(String Id)
        {
            try
            {
                if (ParameterList == null || ParameterList.Count < 2)
                {
                    throw new Exception("No se recibieron los parámetros necesarios: ANDC [DiasAtras] [0 = Emitidos, 1 = Recibidos]");
                }


                CLS_EnvioSolicitudUsuario _proceso = new CLS_EnvioSolicitudUsuario();

                try
                {
                    _proceso.ExecutionPath = ExecutionPath;

                    _proceso.ServerZeroConnect(Id);

                    // The range runs from DiasAtras days before the current moment up to the
                    // current moment, time of day included. For example, 7 spans seven full days
                    // ending now, and 0 makes both ends the same instant.
                    int DiasAtras = Convert.ToInt32(ParameterList[0]);

                    DateTime FechaFinal = System.DateTime.Now;
                    DateTime FechaInicial = FechaFinal.AddDays(DiasAtras * -1);

                    // A non-numeric second argument throws a FormatException here, so the switch's
                    // own message is reached only for numbers other than 0 or 1.
                    Convert.ToInt32(ParameterList[1]);

                    // Each run gets a new GUID as its internal id, so repeated calls create
                    // separate requests.
                    String idSolicitud = Guid.NewGuid().ToString();

                    CLS_SolicitudUsuario_Info item = new CLS_SolicitudUsuario_Info()
                    {
                        IdInterno = idSolicitud,
                        Fecha = System.DateTime.Now,
                        FechaInicial = FechaInicial,
                        FechaFinal = FechaFinal,
                        TipoSolicitud = CLS_SolicitudUsuario_Info.Tipo_Solicitud.CFDI.ToString(),
                        ModoEnvio = CLS_SolicitudUsuario_Info.Modo_Envio.ServerZero,
                        EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando
                    };


                    // The comparison is on the exact text: "01" is numeric, passes the parse
                    // above, and is still rejected here.
                    switch (ParameterList[1])
                    {
                        case "0":
                            item.TipoComprobante = CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos;
                            break;
                        case "1":
                            item.TipoComprobante = CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos;
                            break;
                        default:
                            throw new Exception("El parámetro correspondiente al tipo de comprobante no es correcto, debe ser 0 para emitidos y 1 para recibidos.");
                    }

                    // The request is started with status Procesando and send mode ServerZero.
                    _proceso.Start(item);

                    ResponseSZ = GetResponseFromString(String.Format("{0}|{1}|{2}|||||||", IDbitacora, true, "Proceso finalizado correctamente."));
                    ResponseSZ.OK = true;
                }
                finally
                {
                    _proceso.ServerZeroDisconnect();
                }
            }
            catch (Exception ex)
            {
                throw new Exception("PerformEnviarSolicitudUsuario: " + ex.Message);
            }
        }

        /// <summary>
        /// Expects a request id and a phase letter, plus an optional third argument with the
        /// project id used for the connection.
        /// </summary>
        private void PerformProcesar()
        {
            try
            {
                if (ParameterList == null || ParameterList.Count < 2)
                {
                    throw new Exception("No se recibieron los parámetros necesarios: ANDG [IdSolicitud] [D = DESCARGA, E = EXTRACCION, I = IMPORTACION] [PROJECT_ID]");
                }

                // This instance is replaced in both branches below; the finally disconnects
                // whichever engine is current when it runs.
                CLS_smartEngineBAL _engine = new CLS_smartEngineBAL();
                try
                {
                    String idSolicitud = ParameterList[0].ToString();
                    String tipo = ParameterList[1].ToString();
                    CLS_SolicitudInfo item;
                    int IdProject = 0;
                    // A missing third argument or a non-numeric one is ignored and leaves 0, which
                    // selects the global configuration below.
                    try
                    {
                        IdProject = Convert.ToInt32(ParameterList[2].ToString());
                    }
                    catch
                    {

                    }


                    if (IdProject > 0)
                    {
                        // Looks up a connection string for the project id and uses it both for the
                        // engine and for loading the request.
                        String ConnectionString = CLS_Solicitud_DAL.getProject(IdProject);
                        _engine = new CLS_smartEngineBAL(ConnectionString);
                        CLS_Solicitud_BAL _procSolicitud = new CLS_Solicitud_BAL();
                        _procSolicitud.ConnectionString = ConnectionString;
                        item = _procSolicitud.getSolicitudInfobyID(idSolicitud);
                    }
                    else
                    {
                        // Without a project id the engine uses the system connection string, and
                        // the request is loaded without setting ConnectionString on
                        // CLS_Solicitud_BAL.
                        _engine = new CLS_smartEngineBAL(GLOBAL.CONFIG.SystemConnectionString);
                        CLS_Solicitud_BAL _procSolicitud = new CLS_Solicitud_BAL();
                        item = _procSolicitud.getSolicitudInfobyID(idSolicitud);
                    }


                    // Uses the AppDomain base directory here rather than the ExecutionPath given
                    // to ExecuteOption.
                    _engine.ExecutionPath = AppDomain.CurrentDomain.BaseDirectory;
                    // The letters are case-sensitive, so "d" is rejected. Each letter becomes a
                    // word that is passed to ServerZeroConnect together with the request id.
                    switch (tipo)
                    {
                        case "D":
                            tipo = "DESCARGA";
                            _engine.ServerZeroConnect(idSolicitud, tipo);
                            _engine.ExecuteValidarAvance(item);
                            break;
                        case "E":
                            tipo = "EXTRACCION";
                            _engine.ServerZeroConnect(idSolicitud, tipo);
                            _engine.ExecuteValidarAvanceExtraccion(item);
                            break;
                        case "I":
                            tipo = "IMPORTACION";
                            _engine.ServerZeroConnect(idSolicitud, tipo);
                            _engine.ExecuteValidarImportancion(item);
                            break;
                        default:
                            throw new Exception("El parametro [" + tipo + "] no es valido");
                    }

                    // Checked after the engine has run. When no request was found, the method
                    // returns without replacing ResponseSZ.
                    if (item == null)
                    {
                        return;
                    }

                    ResponseSZ = GetResponseFromString(String.Format("{0}|{1}|{2}|||||||", IDbitacora, true, "Proceso finalizado correctamente."));
                    ResponseSZ.OK = true;

                    // Waits one second after a successful run before the finally disconnects the
                    // engine.
                    System.Threading.Thread.Sleep(1000);
                }
                finally
                {
                    _engine.ServerZeroDisconnect();
                }
            }
            catch (Exception ex)
            {
                // Both the message and the stack trace are added, so the error response's
                // description also carries the trace.
                throw new Exception("PerformProcesar: " + ex.Message + " - " + ex.StackTrace);
            }
        }
    }
    #endregion
}
