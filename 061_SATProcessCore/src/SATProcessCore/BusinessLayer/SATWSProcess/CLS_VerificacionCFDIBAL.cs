/*
 * Checks, for one company or a list of projects, whether the invoices held in the local database
 * match the per-day counts in the metadata downloaded from the SAT web service. When gaps remain,
 * it fetches the missing documents by UUID through a web-scraping component or creates CFDI
 * download requests over grouped date ranges. The date-calculation methods fill FechaInicial and
 * FechaFinal. Start then runs ExecuteVerificacionComprobantes, inline or on a thread handed to
 * CLS_BackgroundCallBack, which loads the company, creates a check record (GenerateCheckRegisters)
 * and two user requests (GenerateUserRequest) in both the project database and the central
 * database. ProcessRequestLikeACheck later takes one such request pair through download, daily
 * counting, gap filling and status updates. The methods share instance state (connection strings,
 * CompaniaInfo, ProjectID, the check IDs), so call order matters.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.BusinessLayer.DownloadCenter;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using LORVAVEX.EVRERA;
using SATProcessCore.DataLayer.Permissions;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.EntityObjects.Permissions;
using System.Text;
using SATProcessCore.BusinessLayer.WebScraping;
using SATProcessCore.EntityObjects.MissingInvoices;
using SATProcessCore.BusinessLayer.MissingInvoices;
using SATProcessCore.EntityObjects.Historics;
using SATProcessCore.BusinessLayer.Historics;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer;

namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// One instance carries the state of a run: the project and central connection strings, the
    /// loaded company, the current project and the IDs of the check records. Most methods read what
    /// an earlier call left in these fields rather than taking it as a parameter.
    /// </summary>
    public class CLS_VerificacionCFDIBAL
    {
        #region Variables Globales
        /// <summary>
        /// Only SemanaAtras and MesAtras change anything downstream. GenerateUserRequest and
        /// GenerateCheckRegisters map them to Semanal and Mensual, and every other value ends up as
        /// Especial.
        /// </summary>
        public enum TipoEjecucion
        {
            DiasAtras,
            PorAnio,
            PorMesAnio,
            PorFechas,
            DespuesdelMes,        
            SemanaAtras,
            MesAtras
        }
        CLS_Repaso_BAL RepasoBAL;
        CLS_CompaniaBAL CompaniaBAL;
        CLS_CompaniaInfo CompaniaInfo;
        CLS_EnvioSolicitudUsuario EnvioSolicitudUsuario;
        CLS_MetadatosSAT_BAL MetadatosSATBAL;
        CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Set only by the two constructors that take callbacks. Callback_GralCallBack forwards
        /// background responses to it.
        /// </summary>
        private event GralCallBack GralCallBackEvent;
        /// <summary>
        /// DescargarMetadatos adds one entry per request it downloads. ImportacionMetadatos saves a
        /// daily record for each entry. This class adds entries and never removes any.
        /// </summary>
        private readonly List<CLS_SolicitudUsuario_Info> ListSolicitudUsuario = new List<CLS_SolicitudUsuario_Info>();
        /// <summary>
        /// Largest gap in days between two mismatched days that still lets them merge into one
        /// request range in the GetFechaSolicitudesx and CalcularFechas methods. The
        /// date-calculation methods take a parameter of the same name, which hides this field
        /// inside them.
        /// </summary>
        private readonly int DiasRespaldo = 3;
        /// <summary>
        /// Check-record ID in the project database. GenerateCheckRegisters sets it and
        /// GenerateUserRequest and GenerarSolicitudesUsuariobyFechas stamp it on each request saved
        /// there.
        /// </summary>
        private int IDRepaso;
        /// <summary>
        /// Check-record ID in the central database. It replaces IDRepaso on a request just before
        /// that request is saved to the central database.
        /// </summary>
        private int IDRepasoCentral;
        CLS_ServerZeroClient SZClient;
        /// <summary>
        /// Last message passed to Log with IsFeedBack true. SZCliente_OnResquest returns it when
        /// the client asks on demand.
        /// </summary>
        private string ServerZeroFeedBack;
        /// <summary>
        /// True only when a callback constructor ran. Without it, Callback_GralCallBack forwards
        /// nothing.
        /// </summary>
        private readonly bool ExecuteSinceForm;
        /// <summary> Almacena el ConnectionString del proyecto actual </summary>
        private string _ConnectionString;
        /// <summary> Almacena el ConnectionString de la central </summary>
        private readonly string _ConnectionStringCentral;
        /// <summary>
        /// Used by the multi-project run to turn each project ID into the project's eBook
        /// connection string.
        /// </summary>
        private readonly IPermissions Permissions;
        /// <summary>
        /// Chooses which ExecuteVerificacionComprobantes overload fires the final SEND_COMPLETED,
        /// OPENFORM and HIDELOADING events, so they are raised once per run and not once per
        /// project.
        /// </summary>
        private bool IsMultiCompany;
        #endregion

        #region Constructor
        /// <summary>
        /// A blank ConnectionString leaves _ConnectionString null, but the helper objects below are
        /// still built with that value. The central string is kept only when it is not blank, while
        /// EnvioSolicitudUsuario receives the raw argument either way.
        /// </summary>
        public CLS_VerificacionCFDIBAL(string ConnectionString, string ConnectionStringCentral = "")
        {
            if (!string.IsNullOrWhiteSpace(ConnectionString))
            {
                this.ConnectionString = ConnectionString;
                _ConnectionString = ConnectionString;
            }

            if (!string.IsNullOrWhiteSpace(ConnectionStringCentral))
            {
                _ConnectionStringCentral = ConnectionStringCentral;
            }

            CompaniaBAL = new CLS_CompaniaBAL
            {
                ConnectionString = _ConnectionString,
            };

            EnvioSolicitudUsuario = new CLS_EnvioSolicitudUsuario(_ConnectionString, ConnectionStringCentral);
            MetadatosSATBAL = new CLS_MetadatosSAT_BAL(_ConnectionString);
            RepasoBAL = new CLS_Repaso_BAL(_ConnectionString);
            Permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
        }

        /// <summary>
        /// Same set-up as the first constructor, but subscribes to the background callback and
        /// marks the instance as driven from a form. _CallBack must not be null, because its event
        /// is subscribed at once. EnvioSolicitudUsuario gets an empty central string here, unlike
        /// in the first constructor.
        /// </summary>
        public CLS_VerificacionCFDIBAL(string ConnectionString, CLS_BackgroundCallBack _CallBack, GralCallBack _GralCallBack, string ConnectionStringCentral = "")
        {
            if (!string.IsNullOrWhiteSpace(ConnectionString))
            {
                this.ConnectionString = ConnectionString;
                _ConnectionString = ConnectionString;
            }

            if (!string.IsNullOrWhiteSpace(ConnectionStringCentral))
            {
                _ConnectionStringCentral = ConnectionStringCentral;
            }

            CompaniaBAL = new CLS_CompaniaBAL
            {
                ConnectionString = _ConnectionString,
            };

            EnvioSolicitudUsuario = new CLS_EnvioSolicitudUsuario(_ConnectionString, "");
            MetadatosSATBAL = new CLS_MetadatosSAT_BAL(_ConnectionString);
            RepasoBAL = new CLS_Repaso_BAL(_ConnectionString);
            CallBack = _CallBack;
            CallBack.GralCallBack += Callback_GralCallBack;
            ExecuteSinceForm = true;
            GralCallBackEvent = _GralCallBack;
            Permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
        }

        /// <summary>
        /// Builds only the permissions instance. The company, request, metadata and check helpers
        /// stay null until LoadConnectionString runs, so every method that uses them depends on
        /// that call.
        /// </summary>
        public CLS_VerificacionCFDIBAL()
        {
            Permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
        }

        /// <summary>
        /// Callback set-up without a project connection. As with the parameterless constructor,
        /// LoadConnectionString must run before any work that touches the project database.
        /// </summary>
        public CLS_VerificacionCFDIBAL(CLS_BackgroundCallBack _CallBack, GralCallBack _GralCallBack, string ConnectionStringCentral = "")
        {
            if (!string.IsNullOrWhiteSpace(ConnectionStringCentral))
            {
                _ConnectionStringCentral = ConnectionStringCentral;
            }

            CallBack = _CallBack;
            CallBack.GralCallBack += Callback_GralCallBack;
            ExecuteSinceForm = true;
            GralCallBackEvent = _GralCallBack;
            Permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
        }

        #endregion

        #region Propiedades
        /// <summary>
        /// Set together with _ConnectionString by the constructors and LoadConnectionString. The
        /// multi-project loop changes only _ConnectionString, so code that reads this property
        /// keeps using the string assigned by those calls.
        /// </summary>
        string ConnectionString
        {
            get;
            set;
        }
        /// <summary>
        /// Holds the message of the last exception caught by Start or
        /// ExecuteVerificacionComprobantes, and is otherwise left as it was.
        /// </summary>
        public string ServerZeroResult
        {
            get;
            set;
        }
        /// <summary>
        /// Root for the log folder and the path handed to the download helpers.
        /// ExecuteVerificacionComprobantes fills it with the application base directory when it is
        /// blank.
        /// </summary>
        public string ExecutionPath
        {
            get;
            set;
        }
        /// <summary>
        /// Filled by the Calcular methods. Start takes its dates as parameters that hide these
        /// properties, so callers pass them in explicitly.
        /// </summary>
        public DateTime FechaInicial
        {
            get;
            set;
        }
        public DateTime FechaFinal
        {
            get;
            set;
        }
        public TipoEjecucion TipoDeEjecucion
        {
            get;
            set;
        }
        /// <summary>
        /// Usuario mode turns on the loading, error and completion events sent through CallBack.
        /// GenerateCheckRegisters also maps this value onto the check record's own send mode.
        /// </summary>
        public CLS_SolicitudUsuario_Info.Modo_Envio ModoDeEnvio
        {
            get;
            set;
        }
        /// <summary>
        /// Written into every request as IdProject and used to create the web-scraping component.
        /// The multi-project loop overwrites it for each project, and it keeps the last project's
        /// value afterwards.
        /// </summary>
        public int ProjectID
        {
            get;
            set;
        }
        public string ProjectName
        {
            get;
            set;
        }
        /// <summary>
        /// Each call to DownloadAndImportMetadata adds exactly one entry: its row count, or -1 on
        /// failure. Recursive calls on split ranges add their own entries first.
        /// </summary>
        public List<int> MetadataResults
        {
            get;
            set;
        }
        #endregion

        #region Delegados
        public delegate void GralCallBack(object sender, CLS_BackgroundResponseInfo e);
        #endregion

        /// <summary>
        /// Answers every request with a response carrying the same ID. Only on-demand requests get
        /// OK and the latest feedback text; any other type gets the response as it was constructed.
        /// </summary>
        private void SZCliente_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request e)
        {
            try
            {
                CLS_ServerZeroClient.Response Response = new CLS_ServerZeroClient.Response(e.Id);

                if (e.ResquestType == CLS_ServerZeroClient.eRequestType.OnDemmand)
                {
                    Response.OK = true;
                    Response.Description = ServerZeroFeedBack;
                }

                sender.SendResponse(Response);
            }
            catch (Exception ex)
            {
                // Rethrowing with a prefix keeps only the message; the original stack trace is not
                // carried over.
                throw new Exception("SZCliente_OnResquest: " + ex.Message);
            }
        }
        
        /// <summary>
        /// Responses whose StepCustom is CONTROLARDESDEAQUI are consumed here and never reach the
        /// form. All others are re-raised with this instance as the sender.
        /// </summary>
        void Callback_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            // When Start creates its own callback, ExecuteSinceForm is still false, so in that
            // path no event reaches a listener.
            if (e.Response.StepCustom != "CONTROLARDESDEAQUI" && CallBack != null && ExecuteSinceForm)
            {
                GralCallBackEvent(this, e.Response);
            }
        }

        /// <summary>
        /// Registers this process with the ServerZero client so it can be polled for progress, and
        /// uses a fixed fallback ID when none is given.
        /// </summary>
        public void ServerZeroConnect(string Id)
        {
            try
            {
                var _Info = new CLS_ServerZeroClient.Client_Info()
                {
                    Name = "Repaso en conteo de metadatos y comprobantes.",
                    Description = "Proceso para generar solicitudes usuario a traves de metadatos.",
                    Module = "AuditaNet",
                    Id = string.IsNullOrWhiteSpace(Id) ? "b9f2ea22-3cac-44ec-915d-421b6c28987s" : Id,
                    Monitorable = false
                };

                SZClient = new CLS_ServerZeroClient(_Info);
                // The handler is attached before Connect, so requests that arrive while connecting
                // are already answered.
                SZClient.OnResquest += SZCliente_OnResquest;
                SZClient.Connect(Properties.Settings.Default.ServerZeroHostName, Properties.Settings.Default.ServerZeroPort, 1000);
            }
            catch (Exception ex)
            {
                throw new Exception("ServerZeroConnect: " + ex.Message);
            }
        }

        /// <summary>
        /// Does nothing if ServerZeroConnect never ran, and any failure during disconnect is
        /// swallowed.
        /// </summary>
        public void ServerZeroDisconnect()
        {
            try
            {
                if (SZClient != null)
                {
                    SZClient.Disconnect();
                }
            }
            catch
            { }
        }


        /// <summary>
        /// Example with DiasAtras = 7 and DiaRespaldo = 3 on day D: the start becomes D−10 at 00:00
        /// and the end becomes D−4 at 23:59:59. That covers seven whole days and leaves the three
        /// most recent days plus today out of the range.
        /// </summary>
        public void CalcularFechaByDiasAtras(int DiasAtras, int DiaRespaldo)
        {
            try
            {
                FechaInicial = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);

                // Tomorrow's midnight minus one second gives today at 23:59:59, before the
                // backward shift below.
                DateTime fechaFinal = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);
                fechaFinal = fechaFinal.AddDays(1);
                FechaFinal = fechaFinal.AddSeconds(-1);

                FechaInicial = FechaInicial.AddDays(-(DiaRespaldo + DiasAtras));
                FechaFinal = FechaFinal.AddDays(-(DiaRespaldo + 1));
            }
            catch (Exception ex)
            {
                throw new Exception("CalcularFechasbyDiasAtras: " + ex.Message);
            }
        }

        /// <summary>
        /// The start is always January 1 of AnioInicio. The end depends on whether AnioFin is the
        /// current year, as traced in the branches below.
        /// </summary>
        public void CalcularFechaByAnio(int AnioInicio, int AnioFin, int DiasRespaldo)
        {
            try
            {
                FechaInicial = new DateTime(AnioInicio, 01, 01);

                // FechaFinal briefly holds DateTime.MinValue; every branch below replaces it.
                DateTime fechaFinal = new DateTime();
                FechaFinal = fechaFinal;

                if (AnioFin == DateTime.Now.Year)
                {
                    // Early in the month, the end moves back to 23:59:59 on the last day of the
                    // month before the previous one; in January that is November of last year.
                    if (DateTime.Now.Day < DiasRespaldo)
                    {
                        DateTime previousMonth = DateTime.Now.AddMonths(-1);
                        DateTime firstDayPreviousMonth = new DateTime(previousMonth.Year, previousMonth.Month, 1);
                        FechaFinal = firstDayPreviousMonth.AddSeconds(-1);
                    }
                    else
                    {
                        // Today's midnight minus one second, so the range ends yesterday at
                        // 23:59:59.
                        DateTime actualDate = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);
                        FechaFinal = actualDate.AddSeconds(-1);
                    }
                }
                else
                {
                    // Any AnioFin other than the current one, including a future year, ends at
                    // 23:59:59 on that year's December 31.
                    fechaFinal = new DateTime(AnioFin, 12, 31);
                    fechaFinal = fechaFinal.AddDays(1);
                    FechaFinal = fechaFinal.AddSeconds(-1);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("CalcularFechasbyAnio: " + ex.Message);
            }
        }

        /// <summary>
        /// Accepts only months that have fully ended. A future or current month throws, and the
        /// message is wrapped again by the catch below, so it carries both prefixes.
        /// </summary>
        public void CalcularFechaByMesAnio(int Anio, int Mes, int DiasRespaldo)
        {
            try
            {
                if (Anio > DateTime.Now.Year || (Anio == DateTime.Now.Year && Mes > DateTime.Now.Month))
                {
                    throw new Exception("El Año o Mes no puede ser mayor a la fecha actual");
                }
                else if (Anio == DateTime.Now.Year && Mes == DateTime.Now.Month)
                {
                    throw new Exception("El mes no puede ser igual al mes actual");
                }
                else
                {
                    FechaInicial = new DateTime(Anio, Mes, 1);
                    // The first of the next month minus one day gives the last day number, for
                    // example 29 for February in a leap year. The end keeps a 00:00 time, unlike
                    // the other Calcular methods that end at 23:59:59.
                    FechaFinal = new DateTime(Anio, Mes, FechaInicial.AddMonths(1).AddDays(-1).Day);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("CalcularFechasbyMesAnio: " + ex.Message);
            }
        }

        /// <summary>
        /// DayOfWeek counts Sunday as 0. On a Wednesday (3) the start is today minus 10 days, the
        /// Sunday of last week, and the end is yesterday at 23:59:59. On a Sunday the start is
        /// exactly seven days back.
        /// </summary>
        public void CalcularFechaBySemanaAtras()
        {
            try
            {
                FechaInicial = DateTime.Today.AddDays(-(7 + (int)DateTime.Today.DayOfWeek));
                FechaFinal = DateTime.Today.AddSeconds(-1);
            }
            catch (Exception ex)
            {
                throw new Exception("CalcularFechaBySemanaAtras: " + ex.Message);
            }
        }

        public void CalcularFechaByMesAtras()
        {
            try
            {
                DateTime oPrimerDiaEsteMes = new DateTime(DateTime.Today.Year, DateTime.Today.Month, 1);
                // AddMonths rolls across years, so in January the range becomes December of the
                // previous year.
                FechaInicial = oPrimerDiaEsteMes.AddMonths(-1);
                int year = FechaInicial.Year;
                int month = FechaInicial.Month;
                // DaysInMonth handles 28, 29, 30 and 31 day months; the next two steps turn that
                // day into 23:59:59.
                FechaFinal = new DateTime(year, month, DateTime.DaysInMonth(year, month));
                FechaFinal = FechaFinal.AddDays(1);
                FechaFinal = FechaFinal.AddSeconds(-1);
            }
            catch (Exception ex)
            {
                throw new Exception("CalcularFechaByMesAtras: " + ex.Message);
            }
        }

        /// <summary>
        /// With a callback, the run goes to a new thread through RunMethod. Without one, a callback
        /// is created and the run executes on the caller's thread. ExecuteVerificacionComprobantes
        /// catches its own errors, so this catch sees mainly failures in starting the work.
        /// </summary>
        public void Start(DateTime FechaInicial, DateTime FechaFinal)
        {
            // Usa el projectId por defecto del objeto actual
            Thread thread;

            try
            {
                IsMultiCompany = false;
                if (CallBack != null)
                {
                    // The lambda reads ProjectID when the thread runs, not when it is created.
                    thread = new Thread(()=>ExecuteVerificacionComprobantes(FechaInicial,FechaFinal,ProjectID));
                    CallBack.RunMethod(thread);                    
                }
                else
                {
                    CallBack = new CLS_BackgroundCallBack();
                    CallBack.GralCallBack += Callback_GralCallBack;
                    ExecuteVerificacionComprobantes(FechaInicial, FechaFinal, ProjectID);
                }
            }
            catch (Exception ex)
            {
                ServerZeroResult = ex.Message.ToString();
                throw new Exception("Start: " + ex.Message);
            }
        }

        /// <summary>
        /// Metodo para inicar la verificacion de comprobantes
        /// </summary>
        /// <param name="FechaInicial"></param>
        /// <param name="FechaFinal"></param>
        /// <param name="idProyectos"></param>
        public void Start(DateTime FechaInicial, DateTime FechaFinal, List<int> idProyectos)
        {
            try
            {
                // Marks this run as multi-company. A later single-project Start clears it again.
                IsMultiCompany = true;
                // Each project in idProyectos is run in sequence on the same thread. The outer
                // overload fires the final events itself, because IsMultiCompany suppresses them
                // in the per-project run.
                if (CallBack != null)
                {
                    CallBack.RunMethod(new Thread(() => ExecuteVerificacionComprobantes(FechaInicial, FechaFinal, idProyectos)));
                }
                else
                {
                    CallBack = new CLS_BackgroundCallBack();
                    CallBack.GralCallBack += Callback_GralCallBack;
                    ExecuteVerificacionComprobantes(FechaInicial, FechaFinal, idProyectos);
                }
            }
            catch (Exception ex)
            {
                ServerZeroResult = ex.Message.ToString();
                throw new Exception("Start: " + ex.Message);
            }
        }

        /// <summary>
        /// Order of steps: rebuild the company helper, load and validate the company, derive the
        /// project name, check the dates, create the check records, then create the user requests.
        /// Errors are logged, kept in ServerZeroResult and reported as an ERROR event instead of
        /// being thrown, so a multi-project loop continues with the next project.
        /// </summary>
        private void ExecuteVerificacionComprobantes(DateTime FechaInicial, DateTime FechaFinal, int ProyectId = default)
        {
            try
            {
                if (CallBack == null)
                {
                    throw new Exception("El callback no se inicio");
                }
                            
                if (ModoDeEnvio == CLS_SolicitudUsuario_Info.Modo_Envio.Usuario)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgGral = "Espere un momento", MssgDet = "Verificando Compania" });
                }

                // Rebuilt on each run because the multi-project loop switches _ConnectionString
                // before every call. Reusing the constructor's helper would read the first
                // project's company.
                CompaniaBAL = new CLS_CompaniaBAL
                {
                    ConnectionString = _ConnectionString,
                };

                Log("Conexion CompaniaBAL configurada");

                // The returned company is kept in CompaniaInfo, where the BuildSolicitudSAT and
                // GenerateSATRequests calls made later read it.
                CompaniaInfo = CompaniaBAL.GetCompaniaInfo();

                Log("Compania Info: " + CompaniaInfo?.Rfc);

                if (string.IsNullOrWhiteSpace(ExecutionPath))
                {
                    ExecutionPath = AppDomain.CurrentDomain.BaseDirectory;
                }

                if (CompaniaInfo == null)
                {
                    throw new Exception("No se ha configurado los datos de la empresa");
                }
                // The legal name is preferred; the trade name is used only when the legal name is
                // blank.
                ProjectName = !string.IsNullOrWhiteSpace(CompaniaInfo.RazonSocial) ? CompaniaInfo.RazonSocial : CompaniaInfo.NombreComercial;

                // Only calendar days are compared, so a start later than the end on the same day
                // is allowed.
                if (FechaInicial.Date > FechaFinal.Date)
                {
                    throw new Exception("La fecha de inicio no puede ser mayor a la fecha final");
                }

                if (ModoDeEnvio == CLS_SolicitudUsuario_Info.Modo_Envio.Usuario)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgGral = "Espere un momento", MssgDet = "Determinando las solicitudes a crear" });
                }

                if (ModoDeEnvio == CLS_SolicitudUsuario_Info.Modo_Envio.Usuario)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgGral = "Espere un momento", MssgDet = "Generando solicitudes" });
                }

                // Must run before GenerateUserRequest, which stamps the IDRepaso and
                // IDRepasoCentral values set here onto the new requests. Reversing the order would
                // attach the requests to the previous run's checks or to zero.
                GenerateCheckRegisters(FechaInicial, FechaFinal);

                GenerateUserRequest(FechaInicial, FechaFinal);

                // Fired only for single-company runs; the multi-project overload sends its own
                // summary after the loop.
                if (ModoDeEnvio == CLS_SolicitudUsuario_Info.Modo_Envio.Usuario && !IsMultiCompany)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SEND_COMPLETED", MssgGral = "Se generaron 2 solicitud(es) usuario" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "OPENFORM" });
                }
                return;

            }
            catch (Exception ex)
            {
                // Errors raised from this method's own steps are not rethrown. The caller only
                // learns of them through ServerZeroResult, the log file or the ERROR event.
                ServerZeroResult = ex.Message.ToString();
                Log("Sucedio un error por el siguiente motivo: " + ex.Message);

                if (ModoDeEnvio == CLS_SolicitudUsuario_Info.Modo_Envio.Usuario)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "ExecuteVerificacionComprobantes: " + ex.Message });
                }
                return;
            }
            finally
            {
                // The finally block also runs after the return inside try, so the loading
                // indicator is hidden on both the success path and the error path.
                if (ModoDeEnvio == CLS_SolicitudUsuario_Info.Modo_Envio.Usuario && !IsMultiCompany)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDELOADING" });
                }
            }
        }

        /// <summary>
        /// Runs the single-project flow once per ID, repointing the instance at each project first.
        /// The per-project call swallows its own errors, but a failure in GetProjectById reaches
        /// this catch and stops the remaining projects.
        /// </summary>
        private void ExecuteVerificacionComprobantes(DateTime FechaInicial, DateTime FechaFinal, List<int> idProyectos)
        {
            try
            {
                foreach (var idProyecto in idProyectos)
                {
                    Project project = Permissions.GetProjectById(idProyecto, "");
                    // Both values stay on the last project after the loop. Later calls on this
                    // instance therefore target that project.
                    ProjectID = project.Id;
                    _ConnectionString = project.EbookConnectionString;
                    ExecuteVerificacionComprobantes(FechaInicial, FechaFinal, project.Id);
                }

                if (ModoDeEnvio == CLS_SolicitudUsuario_Info.Modo_Envio.Usuario && IsMultiCompany)
                {
                    // The count is computed as two per project, for example 6 for three projects,
                    // not counted from requests actually saved.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SEND_COMPLETED", MssgGral = string.Format("Se generaron {0} solicitud(es) usuario", (2*idProyectos.Count)) });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "OPENFORM"});
                }
                return;
            }
            catch (Exception ex)
            {
                ServerZeroResult = ex.Message.ToString();
                Log("Sucedio un error por el siguiente motivo: " + ex.Message);

                if (ModoDeEnvio == CLS_SolicitudUsuario_Info.Modo_Envio.Usuario)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "ExecuteVerificacionComprobantes: " + ex.Message });
                }
                return;
            }
            finally
            {
                // Paired with the single-project finally, which skips HIDELOADING while
                // IsMultiCompany is true.
                if (ModoDeEnvio == CLS_SolicitudUsuario_Info.Modo_Envio.Usuario && IsMultiCompany)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDELOADING" });
                }
            }
        }

        /// <summary>
        /// Creates one user request per invoice type for the run's range, each marked as a check
        /// and waiting. Each one is written to the project database and then to the central
        /// database.
        /// </summary>
        private void GenerateUserRequest(DateTime StartDate, DateTime EndDate)
        {
            try
            {
                var TipoRep = CLS_SolicitudUsuario_Info.Tipo_Repaso.Especial;

                switch (TipoDeEjecucion)
                {
                    case TipoEjecucion.SemanaAtras:
                        TipoRep = CLS_SolicitudUsuario_Info.Tipo_Repaso.Semanal;
                        break;
                    case TipoEjecucion.MesAtras:
                        TipoRep = CLS_SolicitudUsuario_Info.Tipo_Repaso.Mensual;
                        break;
                }

                var BAL = new CLS_SolicitudUsuario_BAL(_ConnectionString);
                var BALCentral = new CLS_SolicitudUsuario_BAL(_ConnectionStringCentral);

                // Two passes cast 0 and 1 to Tipo_Comprobante. Elsewhere in this class 0 is
                // treated as Emitidos and anything else as Recibidos.
                for (int i = 0; i <= 1; i++)
                {
                    var SolicitudUsuario_Detail = new CLS_SolicitudUsuario_Info()
                    {
                        Fecha = DateTime.Now,
                        FechaInicial = StartDate,
                        FechaFinal = EndDate,
                        IdInterno = Guid.NewGuid().ToString(),
                        TipoSolicitud = CLS_SolicitudUsuario_Info.Tipo_Solicitud.CFDI.ToString(),
                        TipoComprobante = (CLS_SolicitudUsuario_Info.Tipo_Comprobante)i,
                        ModoEnvio = ModoDeEnvio,
                        EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera,
                        Metadatos = true,
                        CFDI = true,
                        CheckMetadatos = false,
                        CheckCFDI = false,
                        CheckSolicitudesSAT = false,
                        PorcentajeDescarga = 0,
                        IdProject = ProjectID,
                        NombreProyecto = ProjectName,
                        TipoRepaso = TipoRep,
                        IsACheck = true,
                        IdRepaso = IDRepaso
                    };
                    // The same object goes to both saves, so both databases receive the same
                    // IdInterno. If the central save fails, the project row already written stays.
                    BAL.Save(SolicitudUsuario_Detail);
                    // IdRepaso is switched between the saves so each database's request points to
                    // that database's own check record.
                    SolicitudUsuario_Detail.IdRepaso = IDRepasoCentral;
                    BALCentral.Save(SolicitudUsuario_Detail);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("GenerateUserRequest: " + ex.Message);
            }
        }

        /// <summary>
        /// Rebuilds the company, request-sending, check and metadata helpers against the given
        /// database and updates both connection fields. The central connection string is left
        /// unchanged.
        /// </summary>
        public void LoadConnectionString(string ConnectionString)
        {
            try
            {
                CompaniaBAL = new CLS_CompaniaBAL
                {
                    ConnectionString = ConnectionString,
                };
                EnvioSolicitudUsuario = new CLS_EnvioSolicitudUsuario(ConnectionString, "");
                RepasoBAL = new CLS_Repaso_BAL(ConnectionString);
                // Built with an empty string and then given the real connection through its
                // property.
                MetadatosSATBAL = new CLS_MetadatosSAT_BAL("")
                {
                    ConnectionString = ConnectionString
                };

                this.ConnectionString = ConnectionString;
                _ConnectionString = ConnectionString;
            }
            catch (Exception ex)
            {
                throw new Exception("LoadConnectionString: " + ex.Message);
            }
        }

        public void ImportacionMetadatos(DataTable Metadatos, int ProjectId = 0)
        {
            try
            {
                // The connection is re-applied from the property before importing, so a change
                // made through LoadConnectionString is used.
                MetadatosSATBAL.ConnectionString = ConnectionString;
                MetadatosSATBAL.ImportMetadata(Metadatos, ProjectId);

                //Guardar CFDIDiario
                foreach (CLS_SolicitudUsuario_Info item in ListSolicitudUsuario)
                {
                    // Each request collected by DescargarMetadatos gets a daily record built from
                    // the full imported table. If DescargarMetadatos never ran on this instance,
                    // nothing is saved here.
                    EnvioSolicitudUsuario.SaveCfdiDiario(Metadatos, item);
                }
            }
            catch (Exception ex)
            {
                // Wraps ex.ToString, which keeps the stack trace in the message, unlike the other
                // wrappers in this class.
                throw new Exception($"ImportacionMetadatos: {ex}");
            }
        }

        #region FeedBack
        /// <summary>
        /// Every log line written through this overload also becomes the on-demand feedback text.
        /// </summary>
        private void Log(string msg)
        {
            Log(msg, true);
        }

        /// <summary>
        /// The settings switch is checked first, so when log files are disabled ServerZeroFeedBack
        /// is not updated either. The on-demand reply then returns whatever text it held before.
        /// </summary>
        private void Log(string msg, bool IsFeedBack)
        {
            try
            {
                if (!Convert.ToBoolean(Properties.Settings.Default.SaveLogFiles))
                {
                    return;
                }

                DateTime ahora = Global.Funciones.GetDateTimeNow();

                if (IsFeedBack)
                {
                    ServerZeroFeedBack = msg.Trim();
                }
                
                // Files go under ServiceLog/SATProcessTMP beneath ExecutionPath, or beneath the
                // application base directory when the path is blank.
                var path = Path.Combine(string.IsNullOrWhiteSpace(ExecutionPath) ? AppDomain.CurrentDomain.BaseDirectory : ExecutionPath, "ServiceLog", "SATProcessTMP");

                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }

                // One file per day, named from the yyyyMMdd form of the time from GetDateTimeNow,
                // to which each line is appended.
                string filepath = Path.Combine(path, string.Format("LOG_ANCD_{0}.txt", ahora.ToString("yyyyMMdd")));

                var Mensaje = string.Format("{0} - {1}{2}", ahora.ToString("yyyy-MM-dd HH:mm:ss fff"), msg, Environment.NewLine);
                File.AppendAllText(filepath, Mensaje);
            }
            catch (Exception ex)
            {
                // Logging failures go only to the console and never interrupt the calling step.
                Console.WriteLine("LOG: " + ex.Message);
            }
        }
        #endregion

        #region Historics
        /// <summary>
        /// Procesa una solicitud usuario Central y la de un proyecto como si fuera un cuadre
        /// </summary>
        /// <param name="CentralUserRequest"></param>
        /// <param name="ProjectUserRequest"></param>
        public void ProcessRequestLikeACheck(CLS_SolicitudUsuario_Info CentralUserRequest, CLS_SolicitudUsuario_Info ProjectUserRequest)
        {
            // Reconciles one central and project request pair. It downloads metadata, counts per
            // day, fills gaps by scraping or by SAT requests, then updates and saves both
            // requests. The request BALs are created before the try so the catch can save status
            // changes.
            var CentralUserRequestBAL = new CLS_SolicitudUsuario_BAL(_ConnectionStringCentral);
            var ProjectUserRequestBAL = new CLS_SolicitudUsuario_BAL(_ConnectionString);
            var Reinceduler = new CLS_Reschedule_BAL();
            // Distinguishes the 24-hour timeout from other errors in the catch: only non-timeout
            // errors are offered to the rescheduler.
            bool Timeout = false;
            try
            {
                // Returns without changes unless at least one of the two requests is marked as a
                // check.
                if (!CentralUserRequest.IsACheck && !ProjectUserRequest.IsACheck)
                {
                    return;
                }

                DateTime UtcNow = Global.Funciones.GetDateTimeNow();

                // Raises the timeout when the request started 24 hours or more ago.
                if ((UtcNow - CentralUserRequest.ProcessingStartDate).TotalHours >= 24)
                {
                    Timeout = true;
                    throw new Exception("Tiempo máximo de verificación alcanzado (más de 1 día).");
                }

                CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
                // A -1 result comes from any failure inside DownloadAndImportMetadata, which never
                // throws.
                int downloadResults = DownloadAndImportMetadata(ProjectUserRequest);

                // Se reintentará la solicitud usuario en la próxima ejecución del Servicio Recolector
                if (downloadResults.Equals(-1))
                {
                    // Neither request is modified or saved on this path, so both stay in their
                    // current state for the next run.
                    return;
                }

                List<Diario> DiarioList = new List<Diario>();
                List<DiarioEmitidos> ListEmitidos = new List<DiarioEmitidos>();
                List<DiarioRecibidos> ListRecibidos = new List<DiarioRecibidos>();
                List<FechaSolicitudes> ListFechaSolicitudes = new List<FechaSolicitudes>();
                CLS_SolicitudUsuario_Info.Tipo_Comprobante TipoComprobante = ProjectUserRequest.TipoComprobante;
                string Rfc = CompaniaInfo.Rfc;
                DateTime StartDate = ProjectUserRequest.FechaInicial;
                DateTime EndDate = ProjectUserRequest.FechaFinal;
                // Whole days between the dates. A range from day 1 at 00:00 to day 7 at 23:59:59
                // gives 6, and CargarListaDiario then creates 7 daily entries.
                int Diferencia = (EndDate - StartDate).Days;

                #region Verificación de diferencias
                // The order matters: the daily list must exist before either loader, because both
                // only fill entries already present.
                DiarioList = CargarListaDiario(StartDate, Diferencia, DiarioList);
                DiarioList = CargarConteoMetadatos(DiarioList, TipoComprobante, Rfc, StartDate, EndDate);
                DiarioList = CargarConteoComprobantes(DiarioList, TipoComprobante, Rfc, StartDate, EndDate);
                // TotalMissing sums SAT count minus local count per day. Days where the local
                // count is higher add nothing, so surpluses cannot cancel gaps on other days.
                int TotalDifference = TotalMissing(DiarioList, TipoComprobante);
                bool SATRequestsGenerated = false;

                // Created with ProjectID and _ConnectionString, so in multi-project runs it
                // follows the project most recently selected.
                var webScrapingBAL = new SATProcessCore.BusinessLayer.WebScraping.CLS_PhpWebScraping_BAL(ProjectID, _ConnectionString, "");
                // Small gaps inside the scraping limit are fetched document by document using the
                // UUIDs known from metadata but absent locally.
                if (TotalDifference > 0 && TotalDifference <= webScrapingBAL.GetWebScrapingLimit())
                {
                    List<string> UUIDList = GetMissingUUIDs(StartDate, EndDate, TipoComprobante, Rfc);
                    // Tipo_Comprobante 0 maps to invoice type 0 (Emited); every other value maps
                    // to 1.
                    SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType invoiceType = (SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType)((int)TipoComprobante == 0 ? 0 : 1);
                    webScrapingBAL.DownloadAndImportXmlByUUIDs(UUIDList, StartDate, EndDate, invoiceType, false);
                }

                // Gaps above the scraping limit are turned into SAT download requests over date
                // ranges built from the mismatched days.
                if (TotalDifference > 0 && TotalDifference > webScrapingBAL.GetWebScrapingLimit())
                {
                    switch (TipoComprobante)
                    {
                        case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos:
                            ListEmitidos = CargarDiarioEmitidos(DiarioList, ListEmitidos, Rfc);
                            ListFechaSolicitudes = GetFechaSolicitudesxEmitidos(ListEmitidos, ListFechaSolicitudes, "");
                            break;
                        case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos:
                            var missingBAL = new CLS_MissingInvoices_BAL(_ConnectionString);
                            List<CLS_MissingInvoice_Info> missingInvoices = missingBAL.GetMissingReceivedInvoices(StartDate, EndDate, Rfc);

                            // True when every missing received invoice has Status false, and also
                            // when the list is empty (0 equals 0). In that case the whole range is
                            // scraped as received, no date ranges are built, and no SAT requests
                            // follow.
                            if (missingInvoices.Count == missingInvoices.Where(x => !x.Status).Count())
                            {
                                webScrapingBAL.DownloadAndImportXml(StartDate, EndDate, SolicitudSAT.InvoiceType.Received, true);
                            }
                            else
                            {
                                // Days are added whenever the two counts differ in either
                                // direction, not only where SAT has more.
                                ListRecibidos = CargarDiarioRecibidos(DiarioList, ListRecibidos, Rfc);
                                ListFechaSolicitudes = GetFechaSolicitudesxRecibidos(ListRecibidos, ListFechaSolicitudes, Rfc);
                            }

                            break;
                    }

                    // Ranges whose SAT total reaches 200,000 are split before requests are built.
                    ListFechaSolicitudes = VerifyDates(ListFechaSolicitudes, DiarioList, TipoComprobante);
                    
                    var SatRequestInfoList = GenerateSATRequests(ProjectUserRequest, ListFechaSolicitudes);
                    // When requests are created, the pair is left without a Completado status so
                    // it can wait for those downloads.
                    SATRequestsGenerated = SatRequestInfoList.Count > 0;
                    if (SATRequestsGenerated)
                    {
                        // Saved through the ConnectionString property, not _ConnectionString.
                        CLS_Solicitud_BAL SATRequestBAL = new CLS_Solicitud_BAL(ConnectionString);
                        SatRequestInfoList.ForEach(x => SATRequestBAL.Save(x));
                    }
                }

                CentralUserRequest.CheckMetadatos = true;
                CentralUserRequest.DownloadedMetadata = true;
                CentralUserRequest.CheckCFDI = true;
                // The total comes from the SAT counts of the first counting pass, before any
                // scraping.
                CentralUserRequest.TotalComprobantes = TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? DiarioList.Sum(x => x.CantidadEmitidosSAT) : DiarioList.Sum(x => x.CantidadRecibidoSAT);

                ProjectUserRequest.CheckMetadatos = true;
                ProjectUserRequest.DownloadedMetadata = true;
                ProjectUserRequest.CheckCFDI = true;
                ProjectUserRequest.TotalComprobantes = TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? DiarioList.Sum(x => x.CantidadEmitidosSAT) : DiarioList.Sum(x => x.CantidadRecibidoSAT);

                if (SATRequestsGenerated)
                {
                    CentralUserRequest.CheckSolicitudesSAT = true;
                    ProjectUserRequest.CheckSolicitudesSAT = true;
                }
                else
                {
                    // Counted again so the final gap reflects documents the scraping step has just
                    // imported.
                    DiarioList.Clear();
                    DiarioList = CargarListaDiario(StartDate, Diferencia, DiarioList);
                    DiarioList = CargarConteoMetadatos(DiarioList, TipoComprobante, Rfc, StartDate, EndDate);
                    DiarioList = CargarConteoComprobantes(DiarioList, TipoComprobante, Rfc, StartDate, EndDate);
                    var FinalDifference = TotalMissing(DiarioList, TipoComprobante);
                    double PorcentajeDescarga = 0;

                    // The download percentage is asked for only when something is still missing; a
                    // full match records 100.
                    if (FinalDifference > 0)
                    {
                        PorcentajeDescarga = new CLS_SolicitudUsuario_BAL(_ConnectionString).CalcularPorcentajeDescargaBySolicitud(ProjectUserRequest);
                    }

                    CentralUserRequest.CheckSolicitudesSAT = true;
                    CentralUserRequest.PorcentajeDescarga = FinalDifference > 0 ? PorcentajeDescarga : 100;
                    CentralUserRequest.Mensaje = FinalDifference > 0 ? $"No se pudieron descargar {FinalDifference} CFDIs" : string.Empty;

                    ProjectUserRequest.CheckSolicitudesSAT = true;
                    ProjectUserRequest.PorcentajeDescarga = FinalDifference > 0 ? PorcentajeDescarga : 100;
                    ProjectUserRequest.Mensaje = FinalDifference > 0 ? $"No se pudieron descargar {FinalDifference} CFDIs" : string.Empty;

                    CentralUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                    ProjectUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;

                    // A request created by rescheduling names its parent, and that parent is
                    // marked complete along with it.
                    if (!string.IsNullOrWhiteSpace(CentralUserRequest.ParentUserRequest))
                    {
                        Reinceduler.CompleteParentRequest(CentralUserRequest);
                    }
                }

                // Central is saved before the project, and a failure in the project save sends
                // both through the error handling below.
                CentralUserRequestBAL.Save(CentralUserRequest);
                ProjectUserRequestBAL.Save(ProjectUserRequest);
                #endregion
            }
            catch (Exception ex)
            {
                // Any error marks both requests Detenido with the error message before deciding
                // whether to save.
                CentralUserRequest.Mensaje = ex.Message;
                ProjectUserRequest.Mensaje = ex.Message;
                CentralUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                ProjectUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;

                if (!Timeout)
                {
                    // The requests are saved here only when rescheduling is impossible. For every
                    // other rescheduling result this method saves nothing.
                    if (Reinceduler.RescheduleUserRequest(CentralUserRequest, true, ex.Message) == eReschedulingStatus.ImpossibleToReschedule)
                    {
                        CentralUserRequestBAL.Save(CentralUserRequest);
                        ProjectUserRequestBAL.Save(ProjectUserRequest);
                    }
                }
                else
                {
                    // A timed-out pair is stopped and saved directly, without any rescheduling
                    // attempt.
                    CentralUserRequestBAL.Save(CentralUserRequest);
                    ProjectUserRequestBAL.Save(ProjectUserRequest);
                }
            }
        }

        public void ValidateMissingInvoices(CLS_SolicitudUsuario_Info ProjectUserRequest)
        {
            try
            {
                // Runs the same daily counting as ProcessRequestLikeACheck but downloads no
                // metadata and changes no request status; it only starts scraping or request
                // generation.
                CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
                List<Diario> DiarioList = new List<Diario>();
                CLS_SolicitudUsuario_Info.Tipo_Comprobante TipoComprobante = ProjectUserRequest.TipoComprobante;
                string Rfc = CompaniaInfo.Rfc;
                DateTime StartDate = ProjectUserRequest.FechaInicial;
                DateTime EndDate = ProjectUserRequest.FechaFinal;
                int Diferencia = (EndDate - StartDate).Days;

                #region Verificación de diferencias
                DiarioList = CargarListaDiario(StartDate, Diferencia, DiarioList);
                DiarioList = CargarConteoMetadatos(DiarioList, TipoComprobante, Rfc, StartDate, EndDate);
                DiarioList = CargarConteoComprobantes(DiarioList, TipoComprobante, Rfc, StartDate, EndDate);
                int TotalDifference = TotalMissing(DiarioList, TipoComprobante);
                // Logs the total gap under the Porcentaje_Descarga category before choosing how to
                // fill it.
                Global.Funciones.Log($"DIFERENCIA CFDI: {TotalDifference}", "Porcentaje_Descarga");
                if (TotalDifference > 0)
                {
                    var webScrapingBAL = new SATProcessCore.BusinessLayer.WebScraping.CLS_PhpWebScraping_BAL(ProjectID, _ConnectionString, "");
                    if (TotalDifference <= webScrapingBAL.GetWebScrapingLimit())
                    {
                        List<string> UUIDList = GetMissingUUIDs(StartDate, EndDate, TipoComprobante, Rfc);
                        SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType invoiceType = (SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType)((int)TipoComprobante == 0 ? 0 : 1);
                        webScrapingBAL.DownloadAndImportXmlByUUIDs(UUIDList, StartDate, EndDate, invoiceType, false);
                    }
                    else
                    {
                        // Above the limit the ranges come from CalcularFechas and are saved as
                        // requests without the 200,000 split that VerifyDates applies in
                        // ProcessRequestLikeACheck.
                        GenerateSATRequestByDiario(ProjectUserRequest, DiarioList, Rfc);
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                // throw ex resets the stack trace to this line.
                throw ex;
            }
        }

        /// <summary>
        /// Genera solicitudes de descarga a partir de la diferencia de los Diarios
        /// </summary>
        /// <param name="ProjectUserRequest"></param>
        /// <param name="ListDiario"></param>
        /// <param name="rfc"></param>
        private void GenerateSATRequestByDiario(CLS_SolicitudUsuario_Info ProjectUserRequest, List<Diario> ListDiario, string rfc)
        {
            try
            {
                // Builds ranges from every day whose SAT and local counts differ, turns them into
                // CFDI requests and saves them. A type other than Emitidos or Recibidos gives an
                // empty list and saves nothing.
                List<FechaSolicitudes> ListFechaSolicitudes = new List<FechaSolicitudes>();
                CLS_SolicitudUsuario_Info.Tipo_Comprobante TipoComprobante = ProjectUserRequest.TipoComprobante;

                Global.Funciones.Log("----- GenerateSATRequestByDiario -----", "Porcentaje_Descarga");

                switch (TipoComprobante)
                {
                    case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos:
                        ListFechaSolicitudes.AddRange(CalcularFechasEmitidos(ListDiario, rfc));
                        break;
                    case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos:
                        ListFechaSolicitudes.AddRange(CalcularFechasRecibidos(ListDiario, rfc));
                        break;
                }

                // Requests are saved through the ConnectionString property.
                var SatRequestInfoList = GenerateSATRequests(ProjectUserRequest, ListFechaSolicitudes);
                CLS_Solicitud_BAL solicitudBAL = new CLS_Solicitud_BAL(ConnectionString);
                SatRequestInfoList.ForEach(x => solicitudBAL.Save(x));
            }
            catch (Exception ex)
            {
                throw new Exception("GenerateSATRequestByDiario: " + ex.Message);
            }
        }

        public void GenerateHistoricUserRequest(CLS_AnalysisDetail_Info detail, SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType invoiceType)
        {
            try
            {
                // Incidents are sorted by billing date so the first and last give the range
                // bounds.
                var incidents = detail.Incidents.OrderBy(x => x.BillingDate).ToList();

                // Example: incidents on the 5th and the 20th give a range from the 5th at 00:00 to
                // the 20th at 23:59:59. With no incidents, the range is the whole month of
                // detail.Year and detail.MonthNumber.
                var startDate = incidents.Any()
                    ? incidents.First().BillingDate.Date
                    : new DateTime(detail.Year, detail.MonthNumber, 1, 0, 0, 0);
                var endDate = incidents.Any()
                    ? incidents.Last().BillingDate.Date.AddDays(1).AddSeconds(-1)
                    : new DateTime(detail.Year, detail.MonthNumber, DateTime.DaysInMonth(detail.Year, detail.MonthNumber), 23, 59, 59);
                
                CLS_CompaniaInfo compania = CompaniaBAL.GetCompaniaInfo();
                // Falls back to the trade name when the legal name is blank; a null company leaves
                // the name null.
                string projectName = string.IsNullOrWhiteSpace(compania?.RazonSocial) ? compania?.NombreComercial : compania?.RazonSocial;

                // Marked as historic, not as a check, so DownloadAndImportMetadata routes it to
                // the historic import. CheckMetadatos starts true when the analysis already counts
                // invoices, and TotalComprobantes counts only incidents of the requested type
                // while the dates use all incidents.
                CLS_SolicitudUsuario_Info solicitudUsuario_Detail = new CLS_SolicitudUsuario_Info()
                {
                    Fecha = DateTime.SpecifyKind(DateTime.Now, DateTimeKind.Utc),
                    FechaInicial = startDate,
                    FechaFinal = endDate,
                    IdInterno = Guid.NewGuid().ToString(),
                    TipoSolicitud = CLS_SolicitudUsuario_Info.Tipo_Solicitud.CFDI.ToString(),
                    TipoComprobante = (CLS_SolicitudUsuario_Info.Tipo_Comprobante)(invoiceType == SolicitudSAT.InvoiceType.Emited ? 0 : 1),
                    ModoEnvio = CLS_SolicitudUsuario_Info.Modo_Envio.AuditaNetService,
                    EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera,
                    Metadatos = true,
                    CFDI = true,
                    CheckMetadatos = detail.Invoices > 0,
                    CheckCFDI = false,
                    CheckSolicitudesSAT = false,
                    PorcentajeDescarga = 0,
                    IdProject = ProjectID,
                    NombreProyecto = projectName,
                    TotalComprobantes = detail.Incidents.Where(x => x.InvoiceType == invoiceType).ToList().Count,
                    IsAHistoric = true,
                    AnalysisID = detail.AnalysisID
                };

                // The existence check runs independently in each database, so a request already
                // present in one of them is still created in the other.
                var central = new CLS_SolicitudUsuario_BAL(_ConnectionStringCentral);
                if (!central.VerifyIfUserRequestAlreadyExist(solicitudUsuario_Detail))
                {
                    central.Save(solicitudUsuario_Detail);
                }

                var project = new CLS_SolicitudUsuario_BAL(_ConnectionString);
                if (!project.VerifyIfUserRequestAlreadyExist(solicitudUsuario_Detail))
                {
                    project.Save(solicitudUsuario_Detail);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("GenerateHistoricUserRequest: " + ex.Message);
            }
        }
        #endregion

        #region Metodos Privados
        /// <summary>
        /// Genera el repaso de acuerdo a la fecha, tipo de envio y repaso
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="EndDate"></param>
        private void GenerateCheckRegisters(DateTime StartDate, DateTime EndDate)
        {
            // Finds or creates the check record for the run in the project and central databases,
            // and keeps both IDs for the user requests created next.
            try
            {
                CLS_Repaso_BAL RepasoBALCentral = new CLS_Repaso_BAL(_ConnectionStringCentral);
                SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Tipo_Repaso TipoRep = SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Tipo_Repaso.Especial;

                switch (TipoDeEjecucion)
                {
                    case TipoEjecucion.SemanaAtras:
                        TipoRep = SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Tipo_Repaso.Semanal;
                        break;
                    case TipoEjecucion.MesAtras:
                        TipoRep = SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Tipo_Repaso.Mensual;
                        break;
                }

                // Usuario and ServerZero map across by name; any other send mode becomes the
                // service mode.
                SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Modo_Envio ModoEnv = SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Modo_Envio.AuditaNetService;

                switch (ModoDeEnvio)
                {
                    case CLS_SolicitudUsuario_Info.Modo_Envio.Usuario:
                        ModoEnv = SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Modo_Envio.Usuario;
                        break;
                    case CLS_SolicitudUsuario_Info.Modo_Envio.ServerZero:
                        ModoEnv = SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Modo_Envio.ServerZero;
                        break;
                }

                // Rebuilt so that in multi-project runs the lookup and save use the project
                // selected for this iteration.
                RepasoBAL = new CLS_Repaso_BAL(_ConnectionString);
                // Reuses an existing check record for the same dates, type and project in each
                // database, so a repeated run makes no duplicate. It uses the run's dates passed
                // as parameters.
                var ObjRuta = RepasoBAL.GetEntityObjectByDatesTypeAndProjectID(StartDate, EndDate, TipoRep, ProjectID);
                var ObjRutaCentral = RepasoBALCentral.GetEntityObjectByDatesTypeAndProjectID(StartDate, EndDate, TipoRep, ProjectID);

                // Tipo_Comprobante is Emitidos_Recibidos because each run creates requests for
                // both types under one record.
                var Repaso_Detail = new SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info()
                {
                    IdInterno = Guid.NewGuid().ToString(),
                    FechaInicial = StartDate,
                    FechaFinal = EndDate,
                    Fecha = DateTime.Now,
                    EstatusSolicitud = SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Estatus_Solicitud.Procesando,
                    ModoEnvio = ModoEnv,
                    TipoCFDI = SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Tipo_Comprobante.Emitidos_Recibidos,
                    TipoRepaso = TipoRep,
                    IDProyecto = ProjectID
                };

                // Save's return value is used as the new record ID. The same detail object may be
                // saved in both databases when neither holds a match.
                IDRepaso = ObjRuta == null ? RepasoBAL.Save(Repaso_Detail) : ObjRuta.ID;
                IDRepasoCentral = ObjRutaCentral == null ? RepasoBALCentral.Save(Repaso_Detail) : ObjRutaCentral.ID;
            }
            catch (Exception)
            {
                throw;
            }
        }

        private string GenerarSolicitudesUsuariobyFechas(List<FechaSolicitudes> ListFechasSolicitudes)
        {
            try
            {
                // Null or empty input creates nothing and returns a text message rather than
                // throwing.
                if (ListFechasSolicitudes == null || ListFechasSolicitudes.Count < 1)
                {
                    return "No hay solicitudes por generar";
                }

                // One user request per range. A range with an empty RfcReceptor becomes type 0 and
                // any other becomes type 1.
                foreach (FechaSolicitudes item in ListFechasSolicitudes)
                {
                    CLS_SolicitudUsuario_Info SolicitudUsuario_Detail = new CLS_SolicitudUsuario_Info()
                    {
                        Fecha = DateTime.Now,
                        FechaInicial = item.FechaInicial,
                        FechaFinal = item.FechaFinal,
                        IdInterno = Guid.NewGuid().ToString(),
                        TipoSolicitud = CLS_SolicitudUsuario_Info.Tipo_Solicitud.CFDI.ToString(),
                        TipoComprobante = (CLS_SolicitudUsuario_Info.Tipo_Comprobante)(string.IsNullOrEmpty(item.RfcReceptor) ? 0 : 1),
                        ModoEnvio = ModoDeEnvio,
                        EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando,
                        Metadatos = true,
                        CFDI = true,
                        CheckMetadatos = false,
                        CheckCFDI = false,
                        CheckSolicitudesSAT = false,
                        PorcentajeDescarga = 0,
                        IdProject = ProjectID,
                        NombreProyecto = ProjectName
                    };

                    // The check record is read from the project database for each range.
                    // GenerateCheckRegisters must have set IDRepaso first; an unknown ID leaves
                    // this lookup with nothing to read the type from.
                    switch (RepasoBAL.GetEntityObject(IDRepaso).TipoRepaso)
                    {
                        case SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Tipo_Repaso.Semanal:
                            SolicitudUsuario_Detail.TipoRepaso = CLS_SolicitudUsuario_Info.Tipo_Repaso.Semanal;
                            break;
                        case SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Tipo_Repaso.Mensual:
                            SolicitudUsuario_Detail.TipoRepaso = CLS_SolicitudUsuario_Info.Tipo_Repaso.Mensual;
                            break;
                        case SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Tipo_Repaso.Especial:
                            SolicitudUsuario_Detail.TipoRepaso = CLS_SolicitudUsuario_Info.Tipo_Repaso.Especial;
                            break;
                    }
                    // Saves to the project database and then to the central database, switching
                    // IdRepaso between the two saves as GenerateUserRequest does.
                    CLS_SolicitudUsuario_BAL BAL = new CLS_SolicitudUsuario_BAL(ConnectionString);
                    SolicitudUsuario_Detail.IdRepaso = IDRepaso;
                    BAL.Save(SolicitudUsuario_Detail);
                    CLS_SolicitudUsuario_BAL BAL2 = new CLS_SolicitudUsuario_BAL(_ConnectionStringCentral);
                    SolicitudUsuario_Detail.IdRepaso = IDRepasoCentral;
                    BAL2.Save(SolicitudUsuario_Detail);
                }
                return $"Se han generado {ListFechasSolicitudes.Count} Solicitud(es) Usuario";
            }
            catch (Exception ex)
            {
                throw new Exception("GenerarSolicitudesUsuariobyFechas: " + ex.Message);
            }
        }

        /// <summary>
        /// Appends DiffDias + 1 entries, one per day starting at Fecha and keeping Fecha's time of
        /// day. DiffDias 0 gives one entry and a negative value gives none.
        /// </summary>
        public List<Diario> CargarListaDiario(DateTime Fecha, int DiffDias, List<Diario> DiarioList)
        {
            try
            {
                for (int i = 0; i <= DiffDias; i++)
                {
                    DiarioList.Add(new Diario(Fecha));
                    Fecha = Fecha.AddDays(1);
                }
                return DiarioList;
            }
            catch (Exception ex)
            {
                throw new Exception("CargarListDiario: " + ex.Message);
            }
        }

        public List<Diario> CargarConteoMetadatos(List<Diario> ListDiario, string RFC, DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                int CantidaddeDias;

                var data = MetadatosSATBAL.GetEntityObjectByRankFechas(FechaInicial, FechaFinal);
                // Adding one second turns an end of 23:59:59 into the next midnight. Day 1 at
                // 00:00 to day 7 at 23:59:59 gives 7.0 days.
                TimeSpan DateDiff = FechaFinal.AddSeconds(1) - FechaInicial;
                CantidaddeDias = Convert.ToInt32(DateDiff.TotalDays);

                // Each day's counts are taken from the full metadata set by comparing short date
                // strings. Received counts leave out documents the company issued to itself.
                for (int i = 0; i < CantidaddeDias; i++)
                {
                    DateTime Date = FechaInicial.AddDays(i);

                    //EmitidosSAT
                    int Emitidos = data.Count(x => x.RFCEmisor == RFC && x.FechaEmision.ToShortDateString() == Date.ToShortDateString());

                    //RecibidosSAT
                    int Recibidos = data.Count(x => x.RfcReceptor == RFC && x.RFCEmisor != RFC && x.FechaEmision.ToShortDateString() == Date.ToShortDateString());

                    // A day missing from ListDiario makes Find return null, and the assignment
                    // then fails and is wrapped by the catch.
                    Diario diario = ListDiario.Find(x => x.Fecha.ToShortDateString() == Date.ToShortDateString());
                    diario.CantidadEmitidosSAT = Emitidos;
                    diario.CantidadRecibidoSAT = Recibidos;
                    diario.RfcEmisor = RFC;
                    diario.RfcReceptor = RFC;

                }
                return ListDiario;
            }
            catch (Exception ex)
            {
                throw new Exception("CargarConteoMetadatos: " + ex.Message);
            }
        }

        //Optimizacion
        public List<Diario> CargarConteoMetadatos(List<Diario> ListDiario, CLS_SolicitudUsuario_Info.Tipo_Comprobante tipoComprobante, string RFC, DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                DataTable dt;

                // Only the requested type is counted, from a table with one row per day holding
                // Fecha and cantidad.
                if (tipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos)
                {
                    dt = MetadatosSATBAL.GetTableEmitidos(FechaInicial, FechaFinal, RFC);

                    foreach (Diario diario in ListDiario)
                    {
                        // The filter builds the date with ToShortDateString, so it matches only
                        // when the table's Fecha is compared in the same culture format. Days with
                        // no row keep whatever count they held.
                        DataRow[] dr = dt.Select("Fecha = '" + diario.Fecha.ToShortDateString() + "'");
                        if (dr.Length != 0)
                        { diario.CantidadEmitidosSAT = Convert.ToInt32(dr[0]["cantidad"].ToString()); }
                        diario.RfcEmisor = RFC;
                    }
                }
                else if (tipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos)
                {
                    dt = MetadatosSATBAL.GetTableRecibidos(FechaInicial, FechaFinal, RFC);

                    foreach (Diario diario in ListDiario)
                    {
                        DataRow[] dr = dt.Select("Fecha = '" + diario.Fecha.ToShortDateString() + "'");
                        if (dr.Length != 0)
                        { diario.CantidadRecibidoSAT = Convert.ToInt32(dr[0]["cantidad"].ToString()); }
                        diario.RfcReceptor = RFC;
                    }
                }
                return ListDiario;
            }
            catch (Exception ex)
            {
                throw new Exception("CargarConteoMetadatos: " + ex.Message);
            }
        }

        private List<Diario> CargarConteoComprobantes(List<Diario> ListDiario, string RFC, DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                DateTime Fecha;
                // Both tables are read from the database named by the ConnectionString property.
                DataTable DT_Emitidos = MetadatosSATBAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);
                DataTable DT_Recibidos = MetadatosSATBAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);

                foreach (DataRow row in DT_Emitidos.Rows)
                {
                    Fecha = Convert.ToDateTime(row["Fecha"]);
                    int RegEmi = Convert.ToInt32(row["cantidad"]);
                    // Matched by exact DateTime equality, so the list entries must carry the same
                    // time of day as the table dates. A date absent from the list fails on the
                    // assignment and is wrapped by the catch.
                    Diario diario = ListDiario.Find(x => x.Fecha == Fecha);
                    diario.CantidadEmitidosBD = RegEmi;
                    // The RFC is filled in only when the field equals the empty string.
                    if (diario.RfcEmisor == "") { diario.RfcEmisor = RFC; }
                }
                foreach (DataRow row in DT_Recibidos.Rows)
                {
                    Fecha = Convert.ToDateTime(row["Fecha"]);
                    int RegRec = Convert.ToInt32(row["cantidad"]);
                    Diario diario = ListDiario.Find(x => x.Fecha == Fecha);
                    ListDiario.Find(x => x.Fecha == Fecha).CantidadRecibidosBD = RegRec;
                    if (diario.RfcReceptor == "") { diario.RfcReceptor = RFC; }
                }
                return ListDiario;
            }
            catch (Exception ex)
            {
                throw new Exception("CargarConteoComprobantes: " + ex.Message);
            }
        }

        //Optimizacion
        private List<Diario> CargarConteoComprobantes(List<Diario> ListDiario, CLS_SolicitudUsuario_Info.Tipo_Comprobante tipoComprobante, string RFC, DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                DataTable dt;

                // Same matching as the typed metadata loader, but the counts come from the local
                // database through the ConnectionString property.
                if (tipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos)
                {
                    dt = MetadatosSATBAL.ConsultarEmitidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);

                    foreach (Diario diario in ListDiario)
                    {
                        DataRow[] dr = dt.Select("Fecha = '" + diario.Fecha.ToShortDateString() + "'");
                        if (dr.Length != 0)
                        { diario.CantidadEmitidosBD = Convert.ToInt32(dr[0]["cantidad"].ToString()); }
                        diario.RfcEmisor = RFC;
                    }
                }
                else if (tipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos)
                {
                    dt = MetadatosSATBAL.ConsultarRecibidosBD(FechaInicial, FechaFinal, RFC, ConnectionString);

                    foreach (Diario diario in ListDiario)
                    {
                        DataRow[] dr = dt.Select("Fecha = '" + diario.Fecha.ToShortDateString() + "'");
                        if (dr.Length != 0)
                        { diario.CantidadRecibidosBD = Convert.ToInt32(dr[0]["cantidad"].ToString()); }
                        diario.RfcReceptor = RFC;
                    }
                }

                return ListDiario;
            }
            catch (Exception ex)
            {
                throw new Exception("CargarConteoComprobantes: " + ex.Message);
            }
        }

        private List<DiarioRecibidos> CargarDiarioRecibidos(List<Diario> ListDiario, List<DiarioRecibidos> ListRecibidos, string RFC)
        {
            foreach (Diario diario in ListDiario)
            {
                // A blank receiver is filled with RFC, so such days are compared and not skipped.
                if (string.IsNullOrWhiteSpace(diario.RfcReceptor))
                {
                    diario.RfcReceptor = RFC;
                }

                Global.Funciones.Log("Diario - Recibidos");
                Global.Funciones.Log($"Metadatos: {diario.CantidadRecibidoSAT} | DB: {diario.CantidadRecibidosBD}", "Diarios_Recibidos");
                // Days where the counts differ in either direction are listed; TotalMissing, by
                // contrast, sums only days where SAT has more.
                if (diario.CantidadRecibidoSAT != diario.CantidadRecibidosBD && diario.RfcReceptor == RFC)
                {
                    ListRecibidos.Add(new DiarioRecibidos(RFC, diario.Fecha));
                }
            }
            return ListRecibidos;
        }

        private List<DiarioEmitidos> CargarDiarioEmitidos(List<Diario> ListDiario, List<DiarioEmitidos> ListEmitidos, string RFC)
        {
            foreach (Diario diario in ListDiario)
            {
                Global.Funciones.Log("Diario - Emitidos");
                Global.Funciones.Log($"Metadatos: {diario.CantidadEmitidosSAT} | DB: {diario.CantidadEmitidosBD}", "Diarios_Emitidos");
                // There is no blank fill here, so a day whose RfcEmisor differs from RFC is
                // skipped. The typed metadata loader sets RfcEmisor on every day.
                if (diario.CantidadEmitidosBD != diario.CantidadEmitidosSAT && diario.RfcEmisor == RFC)
                {
                    ListEmitidos.Add(new DiarioEmitidos(RFC, diario.Fecha));
                }
            }
            return ListEmitidos;
        }

        /// <summary>
        /// Merges ascending mismatched days into ranges. Consecutive days at most DiasRespaldo
        /// apart share a range. With DiasRespaldo 3, days 1, 2, 5 and 10 give the ranges 1 to 5 and
        /// 10 to 10.
        /// </summary>
        private List<FechaSolicitudes> GetFechaSolicitudesxEmitidos(List<DiarioEmitidos> ListEmitidos, List<FechaSolicitudes> ListSolicitudes, string RFC)
        {
            try
            {
                int Cont = 0;

                if (ListEmitidos == null || ListEmitidos.Count == 0)
                {
                    return ListSolicitudes;
                }

                DateTime FechaInicial = ListEmitidos[Cont].FechaEmision;
                DateTime FechaFinal = ListEmitidos[Cont].FechaEmision;
                TimeSpan DateDiff = new TimeSpan();

                for (int i = 0; i < ListEmitidos.Count; i++)
                {
                    if (i == ListEmitidos.Count - 1)
                    {
                        ListSolicitudes.Add(new FechaSolicitudes(FechaInicial, FechaFinal, RFC));
                    }
                    else
                    {
                        DateDiff = ListEmitidos[i + 1].FechaEmision - ListEmitidos[i].FechaEmision;
                        // The gap is measured to the previous listed day, not to the range start,
                        // so a chain of close days can grow one range without limit.
                        if (DateDiff.Days <= DiasRespaldo)
                        {
                            FechaFinal = ListEmitidos[i + 1].FechaEmision;
                        }
                        else
                        {
                            ListSolicitudes.Add(new FechaSolicitudes(FechaInicial, FechaFinal, RFC));
                            FechaInicial = ListEmitidos[i + 1].FechaEmision;
                            FechaFinal = FechaInicial;
                        }
                    }
                }
                return ListSolicitudes;
            }
            catch (Exception ex)
            {
                throw new Exception("GetFechaSolicitudesxEmitidos: " + ex.Message);
            }
        }

        private List<FechaSolicitudes> CalcularFechasEmitidos(List<Diario> ListDiario, string RFC)
        {
            try
            {
                List<DiarioEmitidos> ListEmitidos = new List<DiarioEmitidos>();
                // Collects days whose counts differ in either direction and then merges them with
                // the same DiasRespaldo rule as GetFechaSolicitudesxEmitidos.
                foreach (Diario diario in ListDiario)
                {
                    if (diario.CantidadEmitidosBD != diario.CantidadEmitidosSAT && diario.RfcEmisor == RFC)
                    {
                        Global.Funciones.Log($"EMITIDOS METADATOS: {diario.CantidadEmitidosSAT}", "Porcentaje_Descarga");
                        Global.Funciones.Log($"EMITIDOS SAT : {diario.CantidadEmitidosBD}", "Porcentaje_Descarga");
                        ListEmitidos.Add(new DiarioEmitidos(RFC, diario.Fecha));
                    }
                }

                List<FechaSolicitudes> ListSolicitudes = new List<FechaSolicitudes>();
                int Cont = 0;

                if (ListEmitidos == null || ListEmitidos.Count == 0)
                {
                    return ListSolicitudes;
                }

                // The input is in the daily list's ascending order, which the merge below depends
                // on.
                DateTime FechaInicial = ListEmitidos[Cont].FechaEmision;
                DateTime FechaFinal = ListEmitidos[Cont].FechaEmision;
                TimeSpan DateDiff = new TimeSpan();

                for (int i = 0; i < ListEmitidos.Count; i++)
                {
                    if (i == ListEmitidos.Count - 1)
                    {
                        ListSolicitudes.Add(new FechaSolicitudes(FechaInicial, FechaFinal, RFC));
                    }
                    else
                    {
                        DateDiff = ListEmitidos[i + 1].FechaEmision - ListEmitidos[i].FechaEmision;
                        if (DateDiff.Days <= DiasRespaldo)
                        {
                            FechaFinal = ListEmitidos[i + 1].FechaEmision;
                        }
                        else
                        {
                            ListSolicitudes.Add(new FechaSolicitudes(FechaInicial, FechaFinal, RFC));
                            FechaInicial = ListEmitidos[i + 1].FechaEmision;
                            FechaFinal = FechaInicial;
                        }
                    }
                }
                return ListSolicitudes;
            }
            catch (Exception ex)
            {
                throw new Exception("GetFechaSolicitudesxEmitidos: " + ex.Message);
            }
        }

        /// <summary>
        /// Same merge as the emitted version, applied to received dates. The RFC passed in is
        /// stored on each range.
        /// </summary>
        private List<FechaSolicitudes> GetFechaSolicitudesxRecibidos(List<DiarioRecibidos> ListRecibidos, List<FechaSolicitudes> ListSolicitudes, string RFC)
        {
            try
            {
                int Cont = 0;

                if (ListRecibidos == null || ListRecibidos.Count == 0)
                {
                    return ListSolicitudes;
                }

                DateTime FechaInicial = ListRecibidos[Cont].FechaRecibido;
                DateTime FechaFinal = ListRecibidos[Cont].FechaRecibido;
                TimeSpan DateDiff = new TimeSpan();

                for (int i = 0; i < ListRecibidos.Count; i++)
                {
                    if (i == ListRecibidos.Count - 1)
                    {
                        ListSolicitudes.Add(new FechaSolicitudes(FechaInicial, FechaFinal, RFC));
                    }
                    else
                    {
                        DateDiff = ListRecibidos[i + 1].FechaRecibido - ListRecibidos[i].FechaRecibido;
                        if (DateDiff.Days <= DiasRespaldo)
                        {
                            FechaFinal = ListRecibidos[i + 1].FechaRecibido;
                        }
                        else
                        {
                            ListSolicitudes.Add(new FechaSolicitudes(FechaInicial, FechaFinal, RFC));
                            FechaInicial = ListRecibidos[i + 1].FechaRecibido;
                            FechaFinal = FechaInicial;
                        }
                    }
                }
                return ListSolicitudes;
            }
            catch (Exception ex)
            {
                throw new Exception("GetFechaSolicitudesxEmitidos: " + ex.Message);
            }
        }

        private List<FechaSolicitudes> CalcularFechasRecibidos(List<Diario> ListDiario, string RFC)
        {
            try
            {
                List<DiarioRecibidos> ListRecibidos = new List<DiarioRecibidos>();
                foreach (var diario in ListDiario)
                {
                    // Blank receivers are filled first so that the comparison below counts them.
                    if (string.IsNullOrWhiteSpace(diario.RfcReceptor))
                    {
                        diario.RfcReceptor = RFC;
                    }

                    // Days that differ in either direction become candidates and are then merged
                    // with the same rule as the other range builders.
                    if (diario.CantidadRecibidoSAT != diario.CantidadRecibidosBD && diario.RfcReceptor == RFC)
                    {
                        Global.Funciones.Log($"RECIBIDOS METADATOS: {diario.CantidadRecibidoSAT}", "Porcentaje_Descarga");
                        Global.Funciones.Log($"RECIBIDOS SAT : {diario.CantidadRecibidosBD}", "Porcentaje_Descarga");
                        ListRecibidos.Add(new DiarioRecibidos(RFC, diario.Fecha));
                    }
                }

                List<FechaSolicitudes> ListSolicitudes = new List<FechaSolicitudes>();
                int Cont = 0;

                if (ListRecibidos == null || ListRecibidos.Count == 0)
                {
                    return ListSolicitudes;
                }

                DateTime FechaInicial = ListRecibidos[Cont].FechaRecibido;
                DateTime FechaFinal = ListRecibidos[Cont].FechaRecibido;
                TimeSpan DateDiff = new TimeSpan();

                for (int i = 0; i < ListRecibidos.Count; i++)
                {
                    if (i == ListRecibidos.Count - 1)
                    {
                        ListSolicitudes.Add(new FechaSolicitudes(FechaInicial, FechaFinal, RFC));
                    }
                    else
                    {
                        DateDiff = ListRecibidos[i + 1].FechaRecibido - ListRecibidos[i].FechaRecibido;
                        if (DateDiff.Days <= DiasRespaldo)
                        {
                            FechaFinal = ListRecibidos[i + 1].FechaRecibido;
                        }
                        else
                        {
                            ListSolicitudes.Add(new FechaSolicitudes(FechaInicial, FechaFinal, RFC));
                            FechaInicial = ListRecibidos[i + 1].FechaRecibido;
                            FechaFinal = FechaInicial;
                        }
                    }
                }
                return ListSolicitudes;
            }
            catch (Exception ex)
            {
                throw new Exception("GetFechaSolicitudesxEmitidos: " + ex.Message);
            }
        }

        private DataTable DescargarMetadatos(DateTime DateFechaInicial, DateTime DateFechaFinal, int ProjectID = 0)
        {
            try
            {
                // Downloads metadata for both invoice types over one range and returns the rows of
                // both in one table. Each request is recorded for ImportacionMetadatos.
                // CompaniaInfo must already be loaded.
                var VerificacionBAL = new CLS_AnalisisMetadatos(ConnectionString)
                {
                    ConnectionString = ConnectionString,
                    ExecutionPath = ExecutionPath
                };

                Log("DescargarMetadatos...");
                EnvioSolicitudUsuario.ExecutionPath = ExecutionPath;

                DataTable Metadata = new DataTable();
                DataTable ResultMetadata = new DataTable();

                // Pass 0 builds an Emitidos request and pass 1 a Recibidos request.
                for (int eM = 0; eM < 2; eM++)
                {
                    Log("armando la solicitud de usuario...");
                    var UserRequest = new CLS_SolicitudUsuario_Info
                    {
                        Fecha = DateTime.Now,
                        FechaInicial = DateFechaInicial,
                        FechaFinal = DateFechaFinal,
                        IdInterno = Guid.NewGuid().ToString(),
                        EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera,
                        TipoSolicitud = "Metadatos",
                        TipoComprobante = (CLS_SolicitudUsuario_Info.Tipo_Comprobante)(eM == 0 ? 0 : 1),
                        ModoEnvio = CLS_SolicitudUsuario_Info.Modo_Envio.Usuario
                    };

                    var SATRequestInfo = BuildSolicitudSAT(UserRequest, DateFechaInicial, DateFechaFinal);
                    SATRequestInfo.ProjectId = ProjectID;

                    //Envio de solicitud
                    Log("envio de solicitud...");
                    VerificacionBAL.ExecEnviarSolicitud(SATRequestInfo);

                    // A null status means the send failed, and the request's message is thrown.
                    if (SATRequestInfo.CodEstatus == null)
                    {
                        throw new Exception(SATRequestInfo.Mensaje);
                    }
                    if (SATRequestInfo.CodEstatus.Contains("5003"))
                    {
                        throw new Exception("La solicitud excede el limite de [comprobantes] comprobantes. Reduzca el rango de fechas.");
                    }

                    //Verificación de solicitud
                    Log("Verificacion de solicitud...");
                    // Verification is asked for once, without polling; a reply lacking package IDs
                    // or packages stops the whole download.
                    var VerificacionInfo = VerificacionBAL.ExecVerificarSolicitud(SATRequestInfo);

                    if (VerificacionInfo == null || string.IsNullOrWhiteSpace(VerificacionInfo.IdsPaquete) || VerificacionInfo.Paquetes.Count <= 0)
                    {
                        throw new Exception("No se obtuvo respuesta en VerificacionCFDI");
                    }

                    //Descargar paquetes
                    Log("Descargando paquetes...");
                    // The returned file path's folder is what LoadFiles reads.
                    string ResultPaths = EnvioSolicitudUsuario.DownloadPackage(SATRequestInfo, VerificacionInfo);

                    if (string.IsNullOrEmpty(ResultPaths))
                    {
                        throw new Exception("Los metadatos no fueron descargados");
                    }

                    string unPath = Path.GetDirectoryName(ResultPaths);
                    Metadata = EnvioSolicitudUsuario.LoadFiles(unPath, 0);

                    // The first table with rows is taken as the result and later ones are merged
                    // into it. If the first pass loads no rows, the second pass replaces the table
                    // instead of merging.
                    if (ResultMetadata == null || ResultMetadata.Rows.Count < 1)
                    {
                        UserRequest.TotalComprobantes = Metadata.Rows.Count;
                        ResultMetadata = Metadata;
                    }
                    else
                    {
                        UserRequest.TotalComprobantes = Metadata.Rows.Count;
                        ResultMetadata.Merge(Metadata);
                    }
                    ListSolicitudUsuario.Add(UserRequest);
                }

                return ResultMetadata;

            }
            catch (Exception ex)
            {
                throw new Exception("DescargarMetadatos: " + ex.Message);
            }
        }

        private CLS_SolicitudInfo BuildSolicitudSAT(CLS_SolicitudUsuario_Info SolicitudUsuario, DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                // Does not load the company itself, so a null CompaniaInfo fails here and is
                // wrapped. Emitidos requests name the company as issuer and all other types name
                // it as receiver.
                CLS_SolicitudInfo Resultado = new CLS_SolicitudInfo
                {
                    IdSolicitudUsuario = SolicitudUsuario.IdInterno,
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = FechaInicial,
                    FechaFinal = FechaFinal,
                    RFCSolicitante = CompaniaInfo.Rfc,
                    RFCEmisor = SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? CompaniaInfo.Rfc : "",
                    RFCReceptor = SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? "" : CompaniaInfo.Rfc,
                    Padre = ""
                };

                return Resultado;
            }
            catch (Exception ex)
            {
                throw new Exception("BuildSolicitudSAT: " + ex.Message);
            }
        }

        public int DownloadAndImportMetadata(CLS_SolicitudUsuario_Info UserRequest)
        {
            try
            {
                // Sends a metadata request, polls its verification once a second, splits the range
                // on certain status codes, and on completion downloads and imports the packages.
                // It returns the imported row count or -1 and never throws.
                int result = default;
                if (MetadataResults == null)
                {
                    MetadataResults = new List<int>();
                }

                var VerificacionBAL = new CLS_Verificacion_BAL(ConnectionString);
                var VerificacionBALReal = new CLS_AnalisisMetadatos(ConnectionString)
                {
                    ConnectionString = ConnectionString,
                    ExecutionPath = ExecutionPath
                };

                EnvioSolicitudUsuario.ExecutionPath = ExecutionPath;

                DataTable Metadata = new DataTable("Metadata");
                EnvioSolicitudUsuario.CargarEstructuraTabla(Metadata);

                // The one-argument BuildSolicitudSAT loads the company when none is cached.
                CLS_SolicitudInfo SATRequestInfo = BuildSolicitudSAT(UserRequest);

                // The request is sent only while it has no status code.
                if (string.IsNullOrWhiteSpace(SATRequestInfo.CodEstatus))
                {
                    VerificacionBALReal.ExecEnviarSolicitud(SATRequestInfo);
                }

                // These codes stop the call at once; the catch at the end logs the message and
                // returns -1.
                if (SATRequestInfo.CodEstatus == "300" 
                    || SATRequestInfo.CodEstatus == "301"
                    || SATRequestInfo.CodEstatus == "302"
                    || SATRequestInfo.CodEstatus == "303"
                    || SATRequestInfo.CodEstatus == "304"
                    || SATRequestInfo.CodEstatus == "305")
                {
                    throw new Exception(SATRequestInfo.Mensaje ?? "");
                }

                var VerificacionInfo = new CLS_VerificacionInfo();

                // Loops until verification reports Terminada or Rechazada, saving every
                // verification and counting it on the request.
                while (VerificacionInfo.EstatusAuditaNET != SolicitudSAT.Status.Terminada && VerificacionInfo.EstatusAuditaNET != SolicitudSAT.Status.Rechazada)
                {
                    Thread.Sleep(1000);

                    VerificacionInfo = VerificacionBALReal.ExecVerificarSolicitud(SATRequestInfo);
                    VerificacionInfo.Id = VerificacionBAL.SaveVerificacionInfo(VerificacionInfo);
                    SATRequestInfo.NumVerificaciones++;

                    // For historic requests, each unfinished poll resets the request and sends it
                    // again as new, so polling continues against a fresh request.
                    if (VerificacionInfo.EstatusAuditaNET != SolicitudSAT.Status.Terminada && UserRequest.IsAHistoric)
                    {
                        SATRequestInfo.CodEstatus = string.Empty;
                        SATRequestInfo.IdSolicitud = string.Empty;
                        SATRequestInfo.EstatusAuditaNET = SolicitudSAT.Status.Nueva;
                        SATRequestInfo.NumVerificaciones = default(int);

                        VerificacionBALReal.ExecEnviarSolicitud(SATRequestInfo);
                    }
                    else
                    {
                        // (2) Si aún no termina la solicitud, regresa -1 para que se quede como pendiente (solo si la solicitud es programada)
                        if (SATRequestInfo.NumVerificaciones == 2 && UserRequest.IsScheduled && !UserRequest.IsACheck && !UserRequest.IsAHistoric)
                        {
                            MetadataResults.Add(-1);
                            return -1;
                        }

                        // A count of -1 ends check and historic requests with -1; other requests
                        // keep polling.
                        if (VerificacionInfo.NumeroCFDIs.Equals(-1))
                        {
                            if (UserRequest.IsACheck || UserRequest.IsAHistoric)
                            {
                                MetadataResults.Add(-1);
                                return -1;
                            }

                        }
                    }
                }

                // These result codes make the range get split into smaller requests, each
                // downloaded recursively. Their counts are added to result, and a failing piece
                // makes this call return -1 as well.
                var SATResultCodes = new string[] { "5003", "5002", "5008", "5009" };

                // Example: a split whose two pieces import 10 and 15 rows returns 25, and
                // MetadataResults receives 10, 15 and then 25.
                if (SATResultCodes.Any(x => x == VerificacionInfo.CodEstatus))
                {
                    List<DateRange> DateRanges = RecalculateDates(SATRequestInfo.FechaInicial, SATRequestInfo.FechaFinal);
                    foreach (DateRange range in DateRanges)
                    {
                        // Each piece is a clone with a new IdInterno and the piece's dates, and it
                        // goes through the full download flow on its own.
                        var newUserRequest = UserRequest.Clone() as CLS_SolicitudUsuario_Info;
                        newUserRequest.IdInterno = Guid.NewGuid().ToString();
                        newUserRequest.FechaInicial = range.StartDate;
                        newUserRequest.FechaFinal = range.EndDate;
                        int rangeResult = DownloadAndImportMetadata(newUserRequest);
                        if (rangeResult.Equals(-1))
                        {
                            MetadataResults.Add(-1);
                            return -1;
                        }
                        result = result + rangeResult;
                    }
                }

                // Both the request and its last verification must carry this code before the
                // request is finalized and its packages downloaded.
                if (VerificacionInfo.CodEstatus == "5000" && SATRequestInfo.CodEstatus == "5000")
                {
                    SATRequestInfo.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;
                    SATRequestInfo.Mensaje = "Solicitud Finalizada";
                    SATRequestInfo.NumeroCFDIs = VerificacionInfo.NumeroCFDIs;
                    new CLS_Solicitud_BAL(ConnectionString).Save(SATRequestInfo);
                    VerificacionInfo.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;
                    VerificacionInfo.EstadoSolicitud = string.Format("{0}", (int)VerificacionInfo.EstatusAuditaNET);
                    VerificacionInfo.Mensaje = "Solicitud Finalizada";
                    VerificacionInfo.Id = VerificacionBAL.SaveVerificacionInfo(VerificacionInfo);

                    // Descargar Metadatos
                    string ResultPaths = string.Empty;
                    // A download error whose message contains 404 is retried once after 15
                    // seconds; any other error, or a second failure, goes to the outer catch.
                    try
                    {
                        ResultPaths = EnvioSolicitudUsuario.DownloadPackage(SATRequestInfo, VerificacionInfo);
                    }
                    catch (Exception ex)
                    {
                        if (ex.Message.Contains("404"))
                        {
                            System.Threading.Thread.Sleep(15000);
                            ResultPaths = EnvioSolicitudUsuario.DownloadPackage(SATRequestInfo, VerificacionInfo);
                        }
                        else
                        {
                            throw;
                        }
                    }
                    
                    if (string.IsNullOrWhiteSpace(ResultPaths))
                    {
                        throw new Exception("Los metadatos no fueron descargados");
                    }

                    string unPath = Path.GetDirectoryName(ResultPaths);
                    Metadata = EnvioSolicitudUsuario.LoadFiles(unPath, 0);

                    // Historic requests import into the historic store only. Other requests import
                    // normally and also record the daily total.
                    if (UserRequest.IsAHistoric)
                    {
                        var historicBAL = new SATProcessCore.BusinessLayer.Historics.CLS_MetadatosHistoricos_BAL(ConnectionString);
                        historicBAL.ImportHistoricMetadata(Metadata, UserRequest.IdProject);
                    }
                    else
                    {
                        MetadatosSATBAL.ImportMetadata(Metadata, UserRequest.IdProject);
                        EnvioSolicitudUsuario.SaveCfdiDiario(Metadata, UserRequest);
                    }
                    result = result + Metadata.Rows.Count;
                }

                // With this code, the daily record is saved from the Metadata table, which here
                // still holds only the column structure set at the start.
                if (VerificacionInfo.CodEstatus == "5004" && !UserRequest.IsAHistoric)
                {
                    EnvioSolicitudUsuario.SaveCfdiDiario(Metadata, UserRequest);
                }

                MetadataResults.Add(result);
                return result;
            }
            catch (Exception ex)
            {
                // Every request that is not a check is logged under the Historics category,
                // whatever its kind.
                var projectId = UserRequest.IdProject;
                var traceCategory = UserRequest.IsACheck ? $"DownloadAndImportMetadata-Checks-{projectId}" : $"DownloadAndImportMetadata-Historics-{projectId}";
                Global.Funciones.Log("DownloadAndImportMetadata: " + ex.Message, traceCategory);
                MetadataResults.Add(-1);
                return -1;
            }
        }

        private CLS_SolicitudInfo BuildSolicitudSAT(CLS_SolicitudUsuario_Info SolicitudUsuario)
        {
            try
            {
                // The company is loaded only when none is cached, so an earlier company stays in
                // use until another method reloads it.
                if (CompaniaInfo == null)
                {
                    CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
                }
                CLS_SolicitudInfo Resultado = new CLS_SolicitudInfo
                {
                    IdSolicitudUsuario = SolicitudUsuario.IdInterno,
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = SolicitudUsuario.FechaInicial,
                    FechaFinal = SolicitudUsuario.FechaFinal,
                    RFCSolicitante = CompaniaInfo.Rfc,
                    RFCEmisor = SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? CompaniaInfo.Rfc : "",
                    RFCReceptor = SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? "" : CompaniaInfo.Rfc,
                    TipoSolicitud = "Metadatos",
                    ProjectId = SolicitudUsuario.IdProject,
                    Padre = ""
                };

                return Resultado;
            }
            catch (Exception ex)
            {
                throw new Exception("BuildSolicitudSAT: " + ex.Message);
            }
        }

        List<DateRange> RecalculateDates(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                List<DateRange> List = new List<DateRange>();
                // Asks SplitDate for two pieces in seconds mode; columns 0 and 1 of each row are
                // read back as start and end.
                DataTable Dt = Funciones.SplitDate(InitialDate, FinalDate, 2, Funciones.eSplitDateMode.Seconds);

                foreach (DataRow item in Dt.Rows)
                {
                    List.Add(new DateRange(Convert.ToDateTime(item[0].ToString()), Convert.ToDateTime(item[1].ToString())));
                }
                return List;
            }
            catch (Exception ex)
            {
                throw new Exception("RecalculateDates: " + ex.Message);
            }
        }

        private List<CLS_SolicitudInfo> GenerateSATRequests(CLS_SolicitudUsuario_Info UserRequest, List<FechaSolicitudes> Dates)
        {
            List<CLS_SolicitudInfo> List = new List<CLS_SolicitudInfo>();

            // One CFDI request per range, all pointing at the same user request. The list is
            // returned and nothing is saved here.
            if (Dates == null || Dates.Count < 1)
            {
                return List;
            }

            foreach (FechaSolicitudes date in Dates)
            {
                // CompaniaInfo must be loaded; the issuer RFC is set only for Emitidos and the
                // receiver RFC only for Recibidos.
                var ClsResult = new CLS_SolicitudInfo
                {
                    IdSolicitudUsuario = UserRequest.IdInterno,
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = date.FechaInicial,
                    FechaFinal = date.FechaFinal,
                    RFCSolicitante = CompaniaInfo.Rfc,
                    RFCEmisor = UserRequest.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? CompaniaInfo.Rfc : string.Empty,
                    RFCReceptor = UserRequest.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos ? CompaniaInfo.Rfc : string.Empty,
                    TipoSolicitud = "CFDI",
                    ProjectId = UserRequest.IdProject
                };
                List.Add(ClsResult);
            }

            return List;
        }

        private int TotalMissing(List<Diario> ListDiario, CLS_SolicitudUsuario_Info.Tipo_Comprobante tipoComprobante)
        {
            if (tipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos)
            {
                // Each entry's Diferencia is overwritten, negative values included, so callers can
                // read the per-day gap afterwards.
                ListDiario.ForEach(x => x.Diferencia = x.CantidadEmitidosSAT - x.CantidadEmitidosBD);
            }
            else
            {
                ListDiario.ForEach(x => x.Diferencia = x.CantidadRecibidoSAT - x.CantidadRecibidosBD);
            }
            // Example: SAT counts 5, 2, 0 against local counts 3, 4, 0 give differences 2, −2, 0
            // and a total of 2.
            return ListDiario.Sum(x => Math.Max(x.Diferencia, 0));
        }

        private List<string> GetMissingUUIDs(DateTime startDate, DateTime endDate, CLS_SolicitudUsuario_Info.Tipo_Comprobante tipoComprobante, string RFC)
        {
            var UUIDs = new List<string>();
            try
            {
                DataTable dt = null;
                if (tipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos)
                {
                    dt = MetadatosSATBAL.GetMissingEmitedUUIDs(startDate, endDate, RFC);
                }
                else
                {
                    dt = MetadatosSATBAL.GetMissingReceivedUUIDs(startDate, endDate, RFC);
                }

                // Duplicate UUIDs are dropped and the first-seen order is kept.
                foreach (DataRow row in dt.Rows)
                {
                    var uuid = Convert.ToString(row["UUID"]);
                    if (!UUIDs.Contains(uuid))
                    {
                        UUIDs.Add(uuid);
                    }
                }
                return UUIDs;
            }
            catch (Exception)
            {
                throw;
            }
        }

        public int GetTotalMissingInvoices(CLS_SolicitudUsuario_Info projectUserRequest)
        {
            try
            {
                CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
                List<Diario> DiarioList = new List<Diario>();
                CLS_SolicitudUsuario_Info.Tipo_Comprobante TipoComprobante = projectUserRequest.TipoComprobante;
                string Rfc = CompaniaInfo.Rfc;
                DateTime StartDate = projectUserRequest.FechaInicial;
                DateTime EndDate = projectUserRequest.FechaFinal;
                // Counts the same way as ProcessRequestLikeACheck and returns only the positive
                // gap total, without downloading or changing anything.
                int Diferencia = (EndDate - StartDate).Days;

                #region Verificación de diferencias
                DiarioList = CargarListaDiario(StartDate, Diferencia, DiarioList);
                DiarioList = CargarConteoMetadatos(DiarioList, TipoComprobante, Rfc, StartDate, EndDate);
                DiarioList = CargarConteoComprobantes(DiarioList, TipoComprobante, Rfc, StartDate, EndDate);
                return TotalMissing(DiarioList, TipoComprobante);
                #endregion
            }
            catch (Exception ex)
            {
                // Unlike most wrappers here, the original exception is kept as the inner
                // exception.
                throw new Exception("GetTotalMissingInvoices: " + ex.Message, ex);
            }
        }

        public void SendAlertForIncompleteInvoices(CLS_SolicitudUsuario_Info solicitudesUsuario, int totalMissingInvoices)
        {
            try
            {
                // Reads the check record from the database of the ConnectionString property using
                // the request's IdRepaso.
                var repasosBAL = new CLS_Repaso_BAL(ConnectionString);
                var repaso = repasosBAL.GetEntityObject(solicitudesUsuario.IdRepaso);
                var companiaInfo = CompaniaBAL.GetCompaniaInfo();
                // The trade name is preferred here, the reverse of the order used when requests
                // are created.
                var projectName = string.IsNullOrWhiteSpace(companiaInfo.NombreComercial) ? companiaInfo.RazonSocial : companiaInfo.NombreComercial;
                var manager = new CLS_Notifications_BAL();
                // The alert is sent as a process result between StartProcess and EndProcess. Any
                // error goes only to Trace and is never thrown.
                var start = manager.StartProcess();
                var result = new CLS_ResultadoProceso_Info("SATPROCESS_RESOURCES_VERIFICATION");

                var build = new StringBuilder();
                build.AppendLine($"El repaso {repaso.TipoRepaso} de {solicitudesUsuario.TipoComprobante} en [{projectName}]");
                build.AppendLine($"del {solicitudesUsuario.FechaInicial.ToShortDateString()} al {solicitudesUsuario.FechaFinal.ToShortDateString()}");
                build.AppendLine($"no se logro cuadrar.");
                build.AppendLine($"Hacen falta: {totalMissingInvoices} comprobantes");

                result.Description = "SatProcess Notificación de Cuadres";
                result.Data0 = "SatProcess Cuadres";
                result.Data1 = build.ToString();

                manager.EndProcess(start, result);
            }
            catch (Exception ex)
            {
                Trace.WriteLine(ex.Message);
            }
        }

        /// <summary>
        /// Calcula el número de solicitudes a realizar para verificar que el número de comprobantes no exceda 200,000
        /// </summary>
        /// <param name="datesOfRequests"></param>
        /// <param name="dailys"></param>
        /// <param name="invoiceType"></param>
        public List<FechaSolicitudes> VerifyDates(List<FechaSolicitudes> datesOfRequests, List<Diario> dailys, CLS_SolicitudUsuario_Info.Tipo_Comprobante invoiceType)
        {
            // Returns the ranges, split so that each one's SAT total stays under 200,000. A range
            // reaching that total is split in two by days and checked again recursively. A range
            // of one day or less is split into total / 200,000 pieces by seconds and is not
            // checked again.
            try
            {
                var totalDailysSAT = 200_000;
                List<FechaSolicitudes> datesOfRequestsByDay = new List<FechaSolicitudes>();
                foreach (var datesOfRequest in datesOfRequests)
                {
                    // The end plus one second minus the start gives whole days. A single-day range
                    // ending at 00:00 gives 0 and one ending at 23:59:59 gives 1, and both count
                    // as daily.
                    var isDaily = (datesOfRequest.FechaFinal.AddSeconds(1) - datesOfRequest.FechaInicial).Days <= 1;
                    // Days are compared by calendar date, so any time on the range ends is ignored
                    // when summing.
                    var filteredDaily = dailys.Where(x => x.Fecha >= datesOfRequest.FechaInicial.Date && x.Fecha <= datesOfRequest.FechaFinal.Date).ToList();
                    var totalDaily = invoiceType == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? filteredDaily.Sum(x => x.CantidadEmitidosSAT) : filteredDaily.Sum(x => x.CantidadRecibidoSAT);
                        
                    // A total of exactly 200,000 is not under the limit and is split.
                    if (totalDaily < totalDailysSAT)
                    {
                        //Se agregan porque tienen menos registros que el total permitido por el SAT
                        datesOfRequestsByDay.Add(datesOfRequest);
                    }
                    else
                    {
                        //Se subdivide a la fecha de 1 día o 1 sola fecha
                        Funciones.eSplitDateMode mode = isDaily ? Funciones.eSplitDateMode.Seconds : Funciones.eSplitDateMode.Days;
                        // Integer division: a daily total of 450,000 gives 2 pieces, and 200,000
                        // to 399,999 gives 1.
                        int times = isDaily ? (int)(totalDaily / totalDailysSAT) : 2;
                        var datesSplitted = Funciones.SplitDate(datesOfRequest.FechaInicial, datesOfRequest.FechaFinal, times, mode);
                        foreach (DataRow date in datesSplitted.Rows)
                        {
                            DateTime startDateSplitted = Convert.ToDateTime(date[0].ToString());
                            DateTime finalDateSplitted = Convert.ToDateTime(date[1].ToString());
                            var newDatesOfRequest = new FechaSolicitudes() { FechaInicial = startDateSplitted, FechaFinal = finalDateSplitted, RfcReceptor = datesOfRequest.RfcReceptor };
                            //Recursividad
                            if (isDaily)
                            {
                                datesOfRequestsByDay.Add(newDatesOfRequest);
                            }
                            else
                            {
                                // Recursion passes only the days of the parent range, so each
                                // deeper call sums over fewer entries.
                                datesOfRequestsByDay.AddRange(VerifyDates(new List<FechaSolicitudes>() { newDatesOfRequest }, filteredDaily, invoiceType));
                            }
                        }
                    }
                }
                return datesOfRequestsByDay;
            }
            catch (Exception ex)
            {
                throw new Exception("VerifyDates: " + ex.Message);
            }
        }
        #endregion
    }
}
