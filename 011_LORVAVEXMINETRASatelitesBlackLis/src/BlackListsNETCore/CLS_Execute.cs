/*
 * Runs one batch option from a single space-separated argument string and returns its outcome as a
 * Response. ExecuteOption splits the string and calls Login, which loads GLOBAL.CONFIG if needed,
 * checks the database and the user, and stores the option key, the remaining arguments and the
 * path in fields. GetParameters then rewrites c_param.dat, and the key picks a download, a
 * web-service verification or a local report. Each handler's pipe-delimited result string is
 * cleaned and turned by getResponse into a Response with a one-row XML table. Any failure becomes
 * a response built from "21|idBitacora|message".
 */
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Process;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using static LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.CLS_Enums_Info;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Response = LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response;

namespace BlackListsNETCore
{
    public class CLS_Execute
    {
        /// <summary>
        /// Filled by Login from the third argument; ExecuteOption switches on it, so Login must run
        /// first.
        /// </summary>
        private string OPTION_KEY;
        /// <summary>
        /// Arguments from the fourth onward; stays null on a fresh instance when Login gets three
        /// or fewer arguments.
        /// </summary>
        private List<string> PARAMETER_LIST;
        /// <summary>
        /// Account number used by GetProjectInfo; starts at 0, so project loading is skipped unless
        /// a handler parses a positive value into it.
        /// </summary>
        private int gIdCuenta;
        /// <summary>
        /// Response that ExecuteOption returns; each handler overwrites it, and option 3 with no
        /// parameters returns it unchanged.
        /// </summary>
        private Response gr = new Response();
        /// <summary>
        /// Log entry id put into the error response; stays "0" unless option 1 reaches the line
        /// that sets it.
        /// </summary>
        private string idBitacora = "0";
        /// <summary>
        /// Set by Login and passed to the local report in VerifyLocal.
        /// </summary>
        private string PathLorvavex = string.Empty;

        public CLS_Execute()
        {
        }
        #region ** Properties **
        /// <summary>
        /// Obtiene el Código Extraído en el archivo de configuración
        /// </summary>
        public string OptionKey
        {
            get { return OPTION_KEY; }
            set { OPTION_KEY = value; }
        }

        /// <summary>
        /// Holds arguments from index 3 on; for "u p 3 1 0 1" it is ["1","0","1"].
        /// </summary>
        public List<string> ParameterList
        {
            get { return PARAMETER_LIST; }
            set { PARAMETER_LIST = value; }
        }
        #endregion ** Properties **

        /// <summary>
        /// Método que abre conexión e Inicia Sesión en el DataBase con el UserName y Password especificados
        /// </summary>
        /// <param name="Parameters">arreglo de objetos tipo String que indican el UserName y Password para iniciar Sesión.</param>
        public string Login(string[] Parameters, string Path)
        {
            // Any failure is reported as the returned message, never thrown; an empty string means
            // success.
            string strRes = string.Empty;
            try
            {
                // Stored before anything can fail, so VerifyLocal sees this path even when later
                // steps return early.
                PathLorvavex = Path;
                //Cargar Variables Globales
                if (GLOBAL.CONFIG == null || string.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString))
                {
                    // Configuration is read only when none is loaded or its system connection
                    // string is empty. After GetProjectInfo fills that string, later calls in the
                    // same process keep the project settings.
                    GLOBAL.CONFIG = new CLS_Config99("PngDemoAud", Path);
                    GLOBAL.CONFIG.Read();

                    // The same mapping appears at the end of GetProjectInfo: the SIST string takes
                    // the Estuder connection, PASS takes the Pass connection and BOOK takes the
                    // System connection.
                    GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
                    GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
                    GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;
                    // GetProjectInfo replaces this key when it loads a project.
                    GLOBAL.CONFIG.CLAVE_SISTEMA = "BLACKLISTSCORE";

                }
                // Checked before the credentials, so a missing database is reported even when the
                // user and password are valid.
                if (!SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
                {
                    return string.Format("No se ha establecido la comunicación con el servidor de base de datos {0}, por favor acceda al Asistente Correspondiente en el área de Atacama Service y realice el proceso correspondiente.", GLOBAL.CONFIG.ProjectName);
                }

                //Acceder a Sistema
                if (Parameters.Length > 1)
                {
                    // Index 0 is the user name and index 1 the password. On a match the user
                    // record is kept in GLOBAL.gUsuario for the rest of the process.
                    if (CLS_USUARIO.ExistUsuario_(Parameters[0], Parameters[1]))
                    {
                        GLOBAL.gUsuario = CLS_USUARIO.GetUsuaurioByLogin_(Parameters[0]);
                    }
                    else
                    {
                        return "El usuario y contraseña no coinciden con los datos del sistema";
                    }
                }
                else
                {
                    return "\n Se requiere Usuario y Contraseña \n";
                }

                // Index 2 is the option key, so a valid call needs at least three arguments.
                if (Parameters.Length > 2)
                    OptionKey = Parameters[2];
                else
                    return "No se encontró la línea especificada en el archivo de configuración";

                // With exactly three arguments ParameterList is left as it was, not reset to an
                // empty list.
                if (Parameters.Length > 3)
                {
                    ParameterList = new List<string>();
                    for (int i = 3; i < Parameters.Length; i++)
                    {
                        ParameterList.Add(Parameters[i]);
                    }
                }

                return string.Empty;
            }
            catch (Exception e)
            {
                return e.Message;
            }
        }

        /// <summary>
        /// Método encargado de ejecutar el Algoritmo Seleccionado
        /// </summary>
        /// <param name="Id">Identificador de la bitácora del proceso</param>
        /// <param name="args">arreglo de objetos tipo String que indican los parametros a enviar de acuerdo al opción a utilizar</param>
        public object ExecuteOption(string Id, string args, string path)
        {
            string errMsg = null;
            string[] arrArgs = null;
            try
            {
                // Split on single spaces keeps empty entries, so "a  b" gives ["a","","b"] and
                // shifts every later index.
                arrArgs = args.Split(' ');

                errMsg = Login(arrArgs, path);
                if (!string.IsNullOrEmpty(errMsg))
                    throw new Exception(errMsg);

                // Runs before any option is dispatched, on every call that passes Login.
                GetParameters();

                switch (OptionKey)
                {
                    case "1":
                        // Option 1 reads the account number from the first parameter; without one
                        // gIdCuenta keeps its value and GetProjectInfo skips loading when it is 0.
                        if (ParameterList != null && ParameterList.Count > 0)
                            this.gIdCuenta = Convert.ToInt32(ParameterList[0].ToString());
                        this.GetProjectInfo(this.gIdCuenta);

                        CLS_DownloadBL objDownBL = new CLS_DownloadBL(Id);
                        objDownBL.Start();
                        // Characters with codes 127 and 126 and each "|||" run are removed before
                        // getResponse splits on '|'. Removing "|||" joins its neighbours, so
                        // "a|||b" becomes "ab". VerifyWebService and VerifyLocal clean their
                        // results the same way.
                        string resultDownload = objDownBL.strResult
                            .Replace(((char)127).ToString(), string.Empty)
                            .Replace(((char)126).ToString(), string.Empty)
                            .Replace("|||", string.Empty);
                        this.gr = this.getResponse(resultDownload);
                        // Set only after getResponse succeeds, so an earlier failure reports the
                        // previous id.
                        this.idBitacora = objDownBL.BitacoraInfo.Id.ToString();
                        break;
                    case "2":
                        this.VerifyWebService(ParameterList, Id);
                        break;
                    case "3":
                        // With no parameters option 3 does nothing and returns the current gr.
                        if (ParameterList == null)
                            break;
                        this.VerifyLocal(ParameterList, Id);
                        break;
                    default:
                        // Any key other than "1", "2" or "3" lands here and, through the catch,
                        // becomes an error response.
                        throw new Exception(string.Format("No se encontró la opción que inicie con {0}", this.OptionKey));
                }
                return this.gr;
            }
            catch (Exception ex)
            {
                // Exceptions from Login, the handlers and getResponse all end here. The message is
                // packed as field 2 after code 21 and the log id.
                gr = getResponse(string.Format("21|{0}|{1}", idBitacora, ex.Message));
                return gr;
            }
        }

        private void VerifyWebService(List<string> Parameters, string idBitacora)
        {
            // An empty or null list is rejected by the exception in the else branch.
            if (Parameters != null && Parameters.Count > 0)
            {
                // Defaults used when a parameter is absent or has an unlisted value: module
                // Ninguno, Local verification, Articulo69, all origins, totals not saved, no
                // auto-send.
                InvoicesModule modAplicativo = InvoicesModule.Ninguno;
                VerificationType VerType = VerificationType.Local;
                ArticleType ArtType = ArticleType.Articulo69;
                OriginType OType = OriginType.Todos;
                SaveInvoiceTotals BolGuardar = SaveInvoiceTotals.NoGuardar;
                bool BolSend = false;
                if (Parameters != null)
                {
                    // The account number sits at index 4 here, unlike option 1 where it is the
                    // first parameter. Convert.ToInt32 throws on non-numeric text.
                    if (Parameters.Count > 4)
                        this.gIdCuenta = Convert.ToInt32(Parameters[4].ToString());
                }

                this.GetProjectInfo(this.gIdCuenta);
                CLS_VerificationLNBL objVerif = new CLS_VerificationLNBL(idBitacora);
                // Index 0: "1" selects web-service verification, "0" local, anything else keeps
                // Local.
                if (Parameters[0].ToString() == "1") { VerType = VerificationType.WebService; }
                if (Parameters[0].ToString() == "0") { VerType = VerificationType.Local; }
                if (Parameters.Count > 1)
                {
                    // Index 1 reads the opposite way round: "1" gives Articulo69 and "0" gives
                    // Articulo69B.
                    if (Parameters[1].ToString() == "1") { ArtType = ArticleType.Articulo69; }
                    if (Parameters[1].ToString() == "0") { ArtType = ArticleType.Articulo69B; }
                }
                if (Parameters.Count > 2 && Parameters[2] != null)
                {
                    if (Parameters[2].ToString() == "1") { OType = OriginType.Todos; }
                    else if (Parameters[2].ToString() == "0") { OType = OriginType.Proveedores; }
                    else if (Parameters[2].ToString() == "2") { OType = OriginType.Clientes; }
                }
                // AutoSend is true only when index 3 is "0"; for example "1" or "x" both give
                // false.
                if (Parameters.Count > 3) { BolSend = Parameters[3].ToString() == "0"; }
                // Index 5 "1" means do not save totals, and any other present value means save.
                // When absent the default is also NoGuardar.
                if (Parameters.Count > 5)
                {
                    if (Parameters[5].ToString() == "1") { BolGuardar = SaveInvoiceTotals.NoGuardar; }
                    else { BolGuardar = SaveInvoiceTotals.Guardar; }
                }
                // Example: parameters ["1","0","2","0","15","0","2"] give web-service
                // verification, Articulo69B, Clientes, auto-send on, account 15, totals saved and
                // module Ambos.
                if (Parameters.Count > 6)
                {
                    if (Parameters[6].ToString() == "1") { modAplicativo = InvoicesModule.Guardata; }
                    else if (Parameters[6].ToString() == "0") { modAplicativo = InvoicesModule.AuditaNET; }
                    else if (Parameters[6].ToString() == "2") { modAplicativo = InvoicesModule.Ambos; }
                    else if (Parameters[6].ToString() == "3") { modAplicativo = InvoicesModule.Ninguno; }
                }
                // Every option is set before Start, which runs the verification and fills
                // strResult.
                objVerif.VerifyType = VerType;
                objVerif.ArtType = ArtType;
                objVerif.OriginType = OType;
                objVerif.AutoSend = BolSend;
                objVerif.InvoiceMod = modAplicativo;
                objVerif.SaveInvoice = BolGuardar;
                objVerif.Start();
                string resultWebVerification = objVerif.strResult
                    .Replace(((char)127).ToString(), string.Empty)
                    .Replace(((char)126).ToString(), string.Empty)
                    .Replace("|||", string.Empty);
                this.gr = this.getResponse(resultWebVerification);
            }
            else
            {
                throw new Exception("Opciones de envío incorrectas, revise el archivo de configuración");
            }
        }

        /// <summary>
        /// Splits on '|' and fills OK from field 1 ("1" is true) and Description from field 2.
        /// Fields 0 to 9 go into columns N1 to N10 of a single row, whose DataSet XML becomes Data.
        /// Fields past index 9 are dropped. With fewer than ten fields, for example "21|0|text",
        /// the Response is returned as constructed, without OK, Description or Data set.
        /// </summary>
        private Response getResponse(string resultado)
        {
            string[] packageResult = null;

            try
            {
                Response r = new Response();
                packageResult = resultado.Split('|');

                if (packageResult.Length >= 10)
                {
                    r.OK = packageResult[1] == "1";
                    r.Description = packageResult[2];

                    DataTable dt = new DataTable("Information");
                    for (int i = 1; i <= 10; i++)
                        dt.Columns.Add(string.Format("N{0}", i.ToString()), typeof(System.String));

                    DataRow row = dt.NewRow();
                    for (int i = 0; i < 10; i++)
                        row[i] = packageResult[i];

                    dt.Rows.Add(row);

                    DataSet ds = new DataSet("Minetra");
                    ds.Tables.Add(dt);
                    r.Data = ds.GetXml();
                }

                return r;
            }
            catch (Exception ex)
            {
                // Rethrows with only the message, so ExecuteOption's catch receives the same text.
                throw new Exception(ex.Message);
            }
        }

        private void GetProjectInfo(int gIdCuenta) 
        {
            // Zero or negative account numbers leave GLOBAL.CONFIG as it is.
            if (Convert.ToInt32(gIdCuenta) > 0)
            {
                // The local project store is tried first, and the license service is used only
                // when it returns null.
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo ProjectInfo = new CLS_Project().GetProjectFromSys(Convert.ToInt32(gIdCuenta));
                //Si no se encuentra el Proyecto Local lo busca en Serivicios
                if (ProjectInfo == null)
                {
                    Service service = new Service();
                    LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.CLS_ProjectInfo objProj;
                    try
                    {
                        // The service calls are authenticated by a SOAP header holding encrypted
                        // credentials, set before GetProject.
                        service.AuthSoapHdValue = new AuthSoapHd();
                        service.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<ENCRYPTED_SERVICE_USERNAME>"));
                        service.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<ENCRYPTED_SERVICE_PASSWORD>"));
                        objProj = service.GetProject(Convert.ToInt32(gIdCuenta));
                        // A project unknown to the service as well stops processing with this
                        // message.
                        if(objProj == null)
                            throw new Exception(string.Format("No se encontró el Proyecto Número {0}. Habilite la Conexión a Internet y Reinicie el Proceso de Autenticación",gIdCuenta));
                        
                        // Projects taken from the service get IdSerial 0 and an empty
                        // LicenseSerial, which become LicenseCode "0" and an empty LicenseSerial
                        // below.
                        ProjectInfo = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo()
                        {
                            EstuderDatabase = objProj.EstuderDatabsase,
                            PasswordDatabase = objProj.PasswordDatabase,
                            EbookDatabase = objProj.EbookDatabase,
                            PasswordPassword = objProj.PasswordPassword,
                            ConfigurationName = objProj.ConfigurationName,
                            PasswordServer = objProj.PasswordServer,
                            PasswordUser = objProj.PasswordUser,
                            IdSerial = 0,
                            Id = objProj.Id,
                            LicenseObjectId = objProj.LicenseObjectId,
                            LicenseSerial = string.Empty
                        };
                    }
                    finally
                    {
                        // Disposes the service whether GetProject succeeded, returned null or
                        // threw.
                        service.Dispose();
                    }
                }
                
                GLOBAL.CONFIG.DbEstuder = ProjectInfo.EstuderDatabase;
                GLOBAL.CONFIG.DbPass = ProjectInfo.PasswordDatabase;
                GLOBAL.CONFIG.DbSystem = ProjectInfo.EbookDatabase;
                GLOBAL.CONFIG.Password = ProjectInfo.PasswordPassword;
                GLOBAL.CONFIG.ProjectName = ProjectInfo.ConfigurationName;
                GLOBAL.CONFIG.Server = ProjectInfo.PasswordServer;
                GLOBAL.CONFIG.Username = ProjectInfo.PasswordUser;
                GLOBAL.CONFIG.LicenseCode = ProjectInfo.IdSerial.ToString();
                GLOBAL.CONFIG.ProjectCode = ProjectInfo.Id.ToString();
                GLOBAL.CONFIG.LicenseObjectId = ProjectInfo.LicenseObjectId;
                GLOBAL.CONFIG.LicenseSerial = ProjectInfo.LicenseSerial;
                // A non-empty user name gives SQL logins built from Server, Username and Password.
                // Otherwise each string uses integrated security with the same server and database
                // names. All parts are trimmed, and a null part would throw.
                if (!string.IsNullOrEmpty(GLOBAL.CONFIG.Username))
                {
                    GLOBAL.CONFIG.SystemConnectionString = string.Format(@"Server={0};User ID={1};Password={2};Database={3};",
                        GLOBAL.CONFIG.Server.ToString().Trim(), GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(),
                        GLOBAL.CONFIG.DbSystem.ToString().Trim());
                    GLOBAL.CONFIG.PassConnectionString = string.Format(@"Server={0};User ID={1};Password={2};Database={3};",
                        GLOBAL.CONFIG.Server.ToString().Trim(), GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(),
                        GLOBAL.CONFIG.DbPass.ToString().Trim());
                    GLOBAL.CONFIG.EstuderConnectionString = string.Format(@"Server={0};User ID={1};Password={2};Database={3};",
                        GLOBAL.CONFIG.Server.ToString().Trim(), GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(),
                        GLOBAL.CONFIG.DbEstuder.ToString().Trim());
                }
                else
                {
                    GLOBAL.CONFIG.SystemConnectionString = string.Format(@"Data Source={1};Integrated Security=True;Database={0}",
                        GLOBAL.CONFIG.DbSystem.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
                    GLOBAL.CONFIG.PassConnectionString = string.Format(@"Data Source={1};Integrated Security=True;Database={0}",
                        GLOBAL.CONFIG.DbPass.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
                    GLOBAL.CONFIG.EstuderConnectionString = string.Format(@"Data Source={1};Integrated Security=True;Database={0}",
                        GLOBAL.CONFIG.DbEstuder.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
                }
                // Repeats Login's mapping so the SIST, PASS and BOOK strings follow the newly
                // built connections.
                GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
                GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
                GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;
                GLOBAL.CONFIG.CLAVE_SISTEMA = LSetup.gl();

                // Only the system connection is tested; a failure is reported with the account
                // number.
                if (!SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
                {
                    throw new Exception(string.Format("El Proyecto Número {0} no es válido, no se encontró la conexión a la Base de Datos. Si el dispositivo se encuentra sin conexión a Internet, por favor Actívela para realizar la Autenticación del Proyecto.", gIdCuenta));
                }
            }
        }

        /// <summary>
        /// Needs at least seven parameters. A shorter list makes the indexing throw, which is
        /// rethrown with the report-error prefix. No project is loaded here, so the report runs
        /// against the configuration Login left.
        /// </summary>
        private void VerifyLocal(List<string> Parameters, string idBitacora)
        {
            //Iniciar variables banderas
            try
            {
                //Ver parametros
                CLS_VerificationLNBL objLocalVer = new CLS_VerificationLNBL(idBitacora);


                #region ***** Load and Set Parameters *****
                TotalInvoices TotInvoices;
                ArticleType Art69;
                ConcentratedReport RepConc;
                InvoicesModule Module;
                    SendMail BolSend;
                    DeleteFile DelFile;
                OriginType Origin = OriginType.Todos;

                // Index 0 "1" gives Articulo69 and any other value gives Articulo69B, with no
                // default.
                if (Parameters[0].ToString() == "1")
                    Art69 = ArticleType.Articulo69;
                else
                    Art69 = ArticleType.Articulo69B;

                // Index 1 "1" means no details; index 2 "1" means no invoice totals.
                if (Parameters[1].ToString() == "1")
                    RepConc = ConcentratedReport.SinDetalles;
                else
                    RepConc = ConcentratedReport.ConDetalles;

                // 9/Dic Se verifica si se seleccionó el Total de Facturación
                if (Parameters[2].ToString() == "1")
                    TotInvoices = TotalInvoices.SinTotalFacturacion;
                else
                    TotInvoices = TotalInvoices.ConTotalFacturacion;

                // Index 3: "1" and "0" pick single modules and any other value picks Ambos, so
                // Ninguno is never chosen here.
                if (Parameters[3].ToString() == "1")
                    Module = InvoicesModule.Guardata;
                else if (Parameters[3].ToString() == "0")
                    Module = InvoicesModule.AuditaNET;
                else
                    Module = InvoicesModule.Ambos;


                // Index 4 "1" means do not send mail, while index 5 "1" means delete the file.
                if (Parameters[4].ToString() == "1")
                    BolSend = SendMail.NoEnviar;
                else
                    BolSend = SendMail.Enviar;

                if (Parameters[5].ToString() == "1")
                    DelFile = DeleteFile.Eliminar;
                else
                    DelFile = DeleteFile.NoELiminar;

                // 9/Dic 3 Opciones, Proveedores (0), Clientes (2) o Ambos (1)
                if (Parameters[6].ToString() == "1")
                    Origin = OriginType.Todos;
                else if (Parameters[6].ToString() == "0")
                    Origin = OriginType.Proveedores;
                else if (Parameters[6].ToString() == "2")
                    Origin = OriginType.Clientes;

                #endregion ***** Load and Set Parameters *****
                // Set before the report call so the report uses the path Login stored.
                objLocalVer.PathLORVAVEX = PathLorvavex;
                // The fourth argument is passed as null, and the report fills strResult, which is
                // cleaned as in the other handlers.
                objLocalVer.ReporteConcentradoXDivision(Art69, RepConc, Module, null, BolSend, DelFile, Origin, TotInvoices);


                string resultLocalVerification = objLocalVer.strResult
                    .Replace(((char)127).ToString(), string.Empty)
                    .Replace(((char)126).ToString(), string.Empty)
                    .Replace("|||", string.Empty);
                this.gr = this.getResponse(resultLocalVerification);
            }
            catch (Exception ex)
            {
                throw new Exception("Error al general reporte. " + ex.Message);
            }
        }

        public void GetParameters()
        {
            try
            {
                string filename = string.Empty;
                // The file lives in the application start-up folder, so it is rewritten on every
                // run for that folder.
                filename = string.Format(@"{0}\c_param.dat", Application.StartupPath);

                // Both branches end with a fresh file holding LSetup.gj(); an existing file is
                // deleted first rather than appended to.
                if (!System.IO.File.Exists(filename))
                {
                    System.IO.StreamWriter sw = new System.IO.StreamWriter(filename);
                    sw.Write(LSetup.gj());
                    sw.Close();
                }
                else
                {
                    string filename2 = filename;
                    System.IO.File.Delete(filename2);
                    System.IO.StreamWriter sw = new System.IO.StreamWriter(filename2);
                    sw.Write(LSetup.gj());
                    sw.Close();
                }

            }
            catch
            {
            }
        }
    }
}
