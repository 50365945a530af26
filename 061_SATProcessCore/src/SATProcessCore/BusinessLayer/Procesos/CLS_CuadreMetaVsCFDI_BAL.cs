/*
 * Reconciles SAT metadata against CFDI records for each project the current user may access, month
 * by month, and lets a form query the stored results and list missing invoices. Each operation has
 * a Start method. When LorvavexProcess.FORM is true it runs the work on a thread through the
 * CLS_BackgroundCallBack; otherwise it runs the work inline and packs the outcome into strResult.
 * Progress goes out as CLS_BackgroundResponseInfo events whose StepCustom tag (SHOWLOADING,
 * HIDELOADING, CONTROLS, SHOWERROR and others) tells the receiver what to do. Errors collect in
 * ErrorList and HasError, and StopByError turns them into a SHOWERROR event. Year, Month and
 * ProjectID act as filters for one reconciliation and return to zero when it ends.
 */
using LORVAVEX.EVRERA.BackgroundTask;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading;
using SATProcessCore.EntityObjects.Procesos;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using SATProcessCore.BusinessLayer.SATProcess;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.DataLayer.Permissions;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;

namespace SATProcessCore.BusinessLayer.Procesos
{
    /// <summary>
    /// Holds the process description, the S0Client connection, the error state and the filters
    /// shared by every operation, so one instance should run one operation at a time.
    /// </summary>
    public class CLS_CuadreMetaVsCFDI_BAL
    {
        /// <summary>
        /// Signature of the events passed on to subscribers of OnCallback, which
        /// Callback_GralCallBack raises only in form mode.
        /// </summary>
        public delegate void Callback(object sender, CLS_BackgroundResponseInfo e);
        public event Callback OnCallback;
        /// <summary>
        /// Every constructor creates this through SetThread, and all FireEvent and RunMethod calls
        /// in the class go through it.
        /// </summary>
        protected CLS_BackgroundCallBack callback;

        /// <summary>
        /// Supplies the current user's project list and each project's eBook connection string.
        /// </summary>
        private IPermissions permissions;
        public virtual CLS_LorvavexProcess_Info LorvavexProcess { get; set; }
        public virtual CLS_ServerZeroClient S0Client { get; set; }
        /// <summary>
        /// Stays null until the first AddError or StopByError call creates it. The Start methods
        /// replace it with an empty list after a run that recorded errors.
        /// </summary>
        public List<string> ErrorList { get; set; }
        public virtual bool HasError { get; set; }
        /// <summary>
        /// Set only by inline runs, as nine pipe-separated fields. A clean run gives
        /// "0|true|OK|||||||", and a failed one gives "0|false|" followed by the joined errors and
        /// the trailing pipes.
        /// </summary>
        public string strResult { get; set; }
        /// <summary>
        /// When null, both SendFeedBackToServerZero overloads do nothing, so progress feedback is
        /// optional.
        /// </summary>
        public CLS_AssemblyManager.FeedBack AssemblyFeedBack { get; set; }
        /// <summary>
        /// Zero means no year filter. The reconciliation then starts at the first year returned for
        /// each project's master book and ends at the current year.
        /// </summary>
        public int Year { get; set; }
        /// <summary>
        /// Zero means every month from 1 to 12. Any other value limits each year to that single
        /// month.
        /// </summary>
        public int Month { get; set; }
        /// <summary>
        /// Zero means all of the user's projects. Any other value keeps only the project with that
        /// id, if the user has it.
        /// </summary>
        public int ProjectID { get; set; }

        /// <summary>
        /// Together with NumeroPaso, this builds the PING reply as "NumeroPaso: DescripcionPaso".
        /// </summary>
        public string DescripcionPaso = string.Empty;
        public string NumeroPaso = string.Empty;
        public string IDProcess_ZS = "";


        /// <summary>
        /// GetProcess("") creates a process with SERVER0 false, so the ConnectToServer0 call that
        /// follows does not open a connection.
        /// </summary>
        public CLS_CuadreMetaVsCFDI_BAL()
        {
            // Must run before ConnectToServer0, which reads the process settings it fills in.
            GetProcess("");
            SetThread();
            ConnectToServer0();
            IDProcess_ZS = "";
            permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
        }
        /// <summary>
        /// With a non-empty id, GetProcess sets SERVER0 true, so ConnectToServer0 tries the default
        /// host and port set in GetProcess.
        /// </summary>
        public CLS_CuadreMetaVsCFDI_BAL(string IDProcess)
        {
            GetProcess(IDProcess);
            SetThread();
            ConnectToServer0();
            IDProcess_ZS = IDProcess;
            permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
        }
        /// <summary>
        /// Copies the given settings. A non-empty IDProcess replaces the process id and turns
        /// SERVER0 on before the connection attempt.
        /// </summary>
        public CLS_CuadreMetaVsCFDI_BAL(CLS_LorvavexProcess_Info _LorvavexProcess, string IDProcess)
        {
            SetProcess(_LorvavexProcess, IDProcess);
            SetThread();
            ConnectToServer0();
            IDProcess_ZS = IDProcess;
            permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
        }



        /// <summary>
        /// Connects only when SERVER0 is set, registering the process id, module, name and
        /// description with S0Client. Any exception is recorded and reported through StopByError
        /// instead of being thrown.
        /// </summary>
        public virtual void ConnectToServer0()
        {
            try
            {
                if (LorvavexProcess != null && LorvavexProcess.SERVER0)
                {
                    CLS_ServerZeroClient.Client_Info _info = new CLS_ServerZeroClient.Client_Info();
                    _info.Id = LorvavexProcess.PROCESSID;
                    _info.Module = LorvavexProcess.MODULE;
                    _info.Name = LorvavexProcess.NAME;
                    _info.Description = LorvavexProcess.DESCRIPTION;

                    S0Client = new CLS_ServerZeroClient(_info);
                    S0Client.Connect(LorvavexProcess.SERVER0IP, LorvavexProcess.SERVER0PORT, 1000);
                }
            }
            catch (Exception e)
            {
                AddError(string.Format("ConnectToServer0:{0}", e.Message));
                StopByError();
            }
        }
        /// <summary>
        /// Builds default settings only when LorvavexProcess is still null, so a process assigned
        /// earlier is kept as it is. An empty IDProcess selects the built-in id and leaves SERVER0
        /// off; any other id is used as given and turns SERVER0 on.
        /// </summary>
        public virtual void GetProcess(string IDProcess)
        {
            try
            {
                if (LorvavexProcess == null)
                {
                    CLS_LorvavexProcess_BAL _LorvavexProcessBAL = new CLS_LorvavexProcess_BAL();
                    LorvavexProcess = new CLS_LorvavexProcess_Info
                    {
                        Id = 1,
                        PROCESSID = string.IsNullOrEmpty(IDProcess) ? "9f4085dd-1ccf-4bfe-814b-fc3456cb38AB" : IDProcess,
                        MODULE = "SATProcess",
                        NAME = "Cuadre de Metadatos vs CFDI",
                        DESCRIPTION = "Cuadre de Metadatos vs CFDI",
                        ISAUTO = true,
                        SERVER0 = string.IsNullOrEmpty(IDProcess) ? false : true,
                        FORM = false,
                        SERVER0IP = "localhost",
                        SERVER0PORT = 3578,
                    };
                }
            }
            catch (Exception e)
            {
                AddError(string.Format("GetProcess:{0}", e.Message));
                StopByError();
            }
        }
        /// <summary>
        /// A non-empty IDProcess overrides two copied values. For example, settings with SERVER0
        /// false plus IDProcess "abc" give PROCESSID "abc" and SERVER0 true. With an empty
        /// IDProcess, both values are copied unchanged.
        /// </summary>
        public virtual void SetProcess(CLS_LorvavexProcess_Info _LorvavexProcess, string IDProcess)
        {
            // If the argument is null, LorvavexProcess is left as an empty instance, so SERVER0
            // and FORM are false.
            if (LorvavexProcess == null)
            {
                LorvavexProcess = new CLS_LorvavexProcess_Info();
            }
            if (_LorvavexProcess != null)
            {
                LorvavexProcess.Id = _LorvavexProcess.Id;
                LorvavexProcess.PROCESSID = string.IsNullOrEmpty(IDProcess) ? _LorvavexProcess.PROCESSID : IDProcess;
                LorvavexProcess.MODULE = _LorvavexProcess.MODULE;
                LorvavexProcess.NAME = _LorvavexProcess.NAME;
                LorvavexProcess.DESCRIPTION = _LorvavexProcess.DESCRIPTION;
                LorvavexProcess.ISAUTO = _LorvavexProcess.ISAUTO;
                LorvavexProcess.SERVER0 = string.IsNullOrEmpty(IDProcess) ? _LorvavexProcess.SERVER0 : true;
                LorvavexProcess.FORM = _LorvavexProcess.FORM;
                LorvavexProcess.SERVER0IP = _LorvavexProcess.SERVER0IP;
                LorvavexProcess.SERVER0PORT = _LorvavexProcess.SERVER0PORT;
            }
        }
        /// <summary>
        /// Copies every field as given, with no override from an id. A null argument leaves the
        /// current values, or a fresh empty instance, in place.
        /// </summary>
        public virtual void SetProcess(CLS_LorvavexProcess_Info _LorvavexProcess)
        {
            if (LorvavexProcess == null)
            {
                LorvavexProcess = new CLS_LorvavexProcess_Info();
            }
            if (_LorvavexProcess != null)
            {
                LorvavexProcess.Id = _LorvavexProcess.Id;
                LorvavexProcess.PROCESSID = _LorvavexProcess.PROCESSID;
                LorvavexProcess.MODULE = _LorvavexProcess.MODULE;
                LorvavexProcess.NAME = _LorvavexProcess.NAME;
                LorvavexProcess.DESCRIPTION = _LorvavexProcess.DESCRIPTION;
                LorvavexProcess.ISAUTO = _LorvavexProcess.ISAUTO;
                LorvavexProcess.SERVER0 = _LorvavexProcess.SERVER0;
                LorvavexProcess.FORM = _LorvavexProcess.FORM;
                LorvavexProcess.SERVER0IP = _LorvavexProcess.SERVER0IP;
                LorvavexProcess.SERVER0PORT = _LorvavexProcess.SERVER0PORT;
            }
        }
        /// <summary>
        /// Creates a fresh CLS_BackgroundCallBack and routes its events to Callback_GralCallBack. A
        /// second call replaces the instance, so events from the earlier one no longer reach this
        /// class.
        /// </summary>
        public virtual void SetThread()
        {
            callback = new CLS_BackgroundCallBack();
            callback.GralCallBack += Callback_GralCallBack;
        }
        /// <summary>
        /// This setter and the two after it do nothing while LorvavexProcess is null.
        /// </summary>
        public virtual void SetIsAuto(bool _IsAuto)
        {
            if (LorvavexProcess != null)
            {
                LorvavexProcess.ISAUTO = _IsAuto;
            }
        }
        public virtual void SetWithServer0(bool _Withserver0)
        {
            if (LorvavexProcess != null)
            {
                LorvavexProcess.SERVER0 = _Withserver0;
            }
        }
        public virtual void SetWithForm(bool _WithForm)
        {
            if (LorvavexProcess != null)
            {
                LorvavexProcess.FORM = _WithForm;
            }
        }
        /// <summary>
        /// Creates the list when needed and marks the instance as failed. Errors only accumulate
        /// here; clearing them is left to the Start methods.
        /// </summary>
        public virtual void AddError(string _error)
        {
            if (ErrorList == null)
            {
                ErrorList = new List<string>();
            }
            ErrorList.Add(_error);
            HasError = true;
        }
        /// <summary>
        /// Disconnects S0Client only when SERVER0 is set, then tells the receiver to hide the
        /// loading view and show the errors. The messages are joined with no separator, so each
        /// should carry its own prefix, such as "SearchYear: ".
        /// </summary>
        public virtual void StopByError()
        {
            if (ErrorList == null)
            {
                ErrorList = new List<string>();
            }

            if (S0Client != null && LorvavexProcess.SERVER0)
            {
                S0Client.Disconnect();
            }
            callback.FireEvent(new CLS_BackgroundResponseInfo
            {
                StepCustom = "HIDELOADING"
            });
            callback.FireEvent(new CLS_BackgroundResponseInfo
            {
                StepCustom = "SHOWERROR",
                MssgGral = string.Join("", ErrorList),
            });
        }
        /// <summary>
        /// Ends a run with an informational message instead of an error, using the same
        /// disconnect-then-two-events order as StopByError.
        /// </summary>
        public virtual void Finish(string _mssg)
        {
            if (S0Client != null && LorvavexProcess.SERVER0)
            {
                S0Client.Disconnect();
            }
            callback.FireEvent(new CLS_BackgroundResponseInfo
            {
                StepCustom = "HIDELOADING"
            });
            callback.FireEvent(new CLS_BackgroundResponseInfo
            {
                StepCustom = "SHOWMSSG",
                MssgGral = _mssg,
            });
        }
        /// <summary>
        /// Sends only a description. Caption and Progress keep whatever defaults FeedBackInfo has.
        /// </summary>
        public void SendFeedBackToServerZero(string description)
        {
            if (AssemblyFeedBack != null)
            {
                CLS_AssemblyManager.FeedBackInfo _semblyFeedBackInfo = new CLS_AssemblyManager.FeedBackInfo
                {
                    Description = description
                };

                AssemblyFeedBack.SendFeedBack(_semblyFeedBackInfo);
            }
        }
        /// <summary>
        /// Overload that also sets a caption and a progress value.
        /// </summary>
        private void SendFeedBackToServerZero(string caption, string description, int progress)
        {
            if (AssemblyFeedBack != null)
            {
                CLS_AssemblyManager.FeedBackInfo _semblyFeedBackInfo = new CLS_AssemblyManager.FeedBackInfo
                {
                    Caption = caption,
                    Description = description,
                    Progress = progress,
                };

                AssemblyFeedBack.SendFeedBack(_semblyFeedBackInfo);
            }
        }

        /// <summary>
        /// Does nothing when LorvavexProcess is null. In form mode the thread runs the
        /// reconciliation and then CallBackFunction, and the method returns before either finishes.
        /// In inline mode it waits for the result and records it in strResult.
        /// </summary>
        public virtual void StartReconcileMetaVsCFDI(Action CallBackFunction)
        {
            if (LorvavexProcess != null)
            {
                if (LorvavexProcess.FORM)
                {
                    callback.RunMethod(new Thread(() =>
                    {
                        ReconcileMetaVsCFDI();
                        CallBackFunction();
                    }));
                }
                else
                {
                    ReconcileMetaVsCFDI();
                    // The error text is read here, before the reset below clears ErrorList.
                    strResult = string.Format("{0}|{1}|{2}|||||||",
                        "0",
                        HasError ? "false" : "true",
                        HasError ? string.Join("", ErrorList) : "OK");
                }
                // Clears the error state so a later run on the same instance does not report old
                // failures.
                if (ErrorList != null && ErrorList.Count > 0)
                {
                    ErrorList = new List<string>();
                    HasError = false;
                }
            }
        }
        /// <summary>
        /// Turns the outcome of the core overload into events. On success it sends HIDELOADING and
        /// then FINISHED. If the core overload returns early because the user has no projects,
        /// _result is still true, so FINISHED is sent then too.
        /// </summary>
        public virtual void ReconcileMetaVsCFDI()
        {
            bool _result = true;
            try
            {
                ReconcileMetaVsCFDI(ref _result);
                if (!_result)
                {
                    // An empty exception only moves control to the catch block, which marks the
                    // run as failed.
                    throw new Exception();
                }
                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDELOADING"
                });
                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "FINISHED"
                });
                return;
            }
            catch (Exception)
            {
                HasError = true;
                return;
            }
            finally
            {
                // Also runs after the successful return, so errors recorded in the core overload,
                // or earlier without being cleared, are still shown.
                if (HasError)
                {
                    StopByError();
                }
            }
        }
        /// <summary>
        /// Returns a newline-separated summary of per-project problems, or the exception message on
        /// failure. _result becomes false only when an exception escapes the project loop; errors
        /// inside one month go into that month's log entry instead. Controls are disabled at the
        /// start and re-enabled in the finally block.
        /// </summary>
        public string ReconcileMetaVsCFDI(ref bool _result)
        {
            try
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "CONTROLS",
                    BoolValue = false
                });

                int AnioInicial = 1900;
                // The last year is fixed for all projects, while the first year is worked out per
                // project below.
                int AnioFinal = Year != 0 ? Year : DateTime.Now.Year;
                string resultado = string.Empty;
                string Resultado = string.Empty;

                SendFeedBackToServerZero("Obteniendo lista de proyectos...");
                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWLOADING",
                    MssgGral = "Por favor espere...",
                    MssgDet = "Obteniendo lista de proyectos..."
                });
                // The current user's initials decide which projects can be reconciled.
                ProjectPermission _userProjs = this.permissions.GetByUserInitials(GLOBAL.gUsuario.Iniciales);
                // Returning here skips SendCuadresGlobales but still runs the finally block, which
                // resets the filters and re-enables controls.
                if (_userProjs.Projects.Count <= 0)
                {
                    SendFeedBackToServerZero("No se encontraron proyectos configurados...");
                    callback.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgGral = "Por favor espere...",
                        MssgDet = "No se encontraron proyectos configurados..."
                    });

                    resultado = "No se encontraron proyectos configurados...";
                    return resultado;
                }

                // If ProjectID is not among the user's projects, the list is empty. No month is
                // processed, but SendCuadresGlobales still runs.
                List<Project> projects = (ProjectID == 0 ? _userProjs.Projects : _userProjs.Projects.FindAll(x => x.Id == ProjectID));

                // These three business objects are created once and reused for every project and
                // month.
                CLS_CuadresGlobales_AUD_BAL bal = new CLS_CuadresGlobales_AUD_BAL();
                CLS_BitacoraCuadre_AUD_BAL baalBitacora = new CLS_BitacoraCuadre_AUD_BAL();
                CLS_GlobalClosings_BAL CierresGenerales = new CLS_GlobalClosings_BAL();

                foreach (Project project in projects)
                {
                    // Inside the loop this local hides the ProjectID property, so the lookups and
                    // saves below use the current project's id.
                    int ProjectID = project.Id;
                    string projectName = project.Name;

                    // Each project keeps its books in its own database, so every query below uses
                    // this connection string.
                    string connString = permissions.GetProjectById(ProjectID).EbookConnectionString;

                    SendFeedBackToServerZero("Revisando proyecto " + projectName);
                    callback.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgGral = "Espere un momento...",
                        MssgDet = "Revisando proyecto " + projectName
                    });
                    
                    CLS_Book _libro = new CLS_Book();
                    _libro.ConnectionString = connString;

                    if (!_libro.ChkifBookExists("gMaestraSAT") || !_libro.ChkifBookExists("gMetadatosSAT"))
                    {
                        // A project is reported here when either book is missing. Only when both
                        // books exist is the project reconciled.
                        resultado += "El proyecto " + projectName + " no contiene el Book gMaestraSAT o gMetadatosSAT\n";
                    }
                    else
                    {
                        CLS_CompaniaBAL cls = new CLS_CompaniaBAL { ConnectionString = connString };
                        // The company RFC is stored as Empresa on every log entry of this project.
                        string Rfc = cls.GetCompaniaInfo().Rfc;

                        // With no Year filter, the first year comes from the project's master
                        // book. A result of 0 skips the project entirely.
                        AnioInicial = Year == 0 ? bal.GetAnioInigMaestra(connString) : Year; 

                        if (AnioInicial != 0)
                        {
                            // For example, Year 0 and Month 3 reconcile March of every year from
                            // the first year to the current year. Year 2023 and Month 0 reconcile
                            // all twelve months from 2023 to 2023.
                            int MesInicial = Month == 0 ? 1 : Month;
                            int MesFinal = Month == 0 ? 12 : Month;
                            for (int Anio = AnioInicial; Anio <= AnioFinal; Anio++)
                            {
                                for (int Mes = MesInicial; Mes <= MesFinal; Mes++)
                                {
                                    // The reconciliation record and the closing record are keyed
                                    // by the month number. The log entry is keyed by the month
                                    // label, such as "03. Marzo" for 3.
                                    CLS_CuadresGlobales_AUD_Info Cuadre = bal.GetEntityObjectbyAnioMesProjectId(Anio, Mes, ProjectID);
                                    CLS_BitacoraCuadre_AUD_Info Bitacora = baalBitacora.GetEntityObjectbyAnioMesProjectId(Anio, ConverMes(Mes), ProjectID);
                                    CLS_GlobalClosings_Info CierreGeneral = CierresGenerales.GetEntityObjectByYearMonthAndProjectID(Anio, Mes, ProjectID);


                                    // A month is skipped only when all three records exist and are
                                    // closed, balanced and closed again. Any missing record or
                                    // open flag sends it back through reconciliation.
                                    if (Cuadre == null || !Cuadre.Cerrado || Bitacora == null || !Bitacora.Cuadrado || CierreGeneral == null || !CierreGeneral.IsClosed)
                                    {
                                        try
                                        {
                                            // The period runs from the first day to the last
                                            // second of the month. For February 2024, DaysInMonth
                                            // gives 29, so FinMes is 2024-02-29 00:00:00, then
                                            // plus one day and minus one second gives 2024-02-29
                                            // 23:59:59.
                                            DateTime InicioMes = new DateTime(Anio, Mes, 1);
                                            DateTime FinMes = new DateTime(Anio, Mes, DateTime.DaysInMonth(Anio, Mes));
                                            FinMes = FinMes.AddDays(1);
                                            FinMes = FinMes.AddSeconds(-1);
                                            SendFeedBackToServerZero(string.Format("Validando Año: {0} y Mes: {1} de {2}", Anio, Mes, projectName));
                                            callback.FireEvent(new CLS_BackgroundResponseInfo
                                            {
                                                StepCustom = "SHOWLOADING",
                                                MssgGral = "Validando...",
                                                MssgDet = string.Format("Año: {0} y Mes: {1} de {2}", Anio, Mes, projectName)
                                            });

                                            // Blank objects stand in for missing records, so their
                                            // Metadatos, CFDI and Porcentaje can be passed below
                                            // with default values.
                                            if (Bitacora == null)
                                            {
                                                Bitacora = new CLS_BitacoraCuadre_AUD_Info();
                                            }
                                            if (Cuadre == null)
                                            {
                                                Cuadre = new CLS_CuadresGlobales_AUD_Info();
                                            }

                                            // Passes the previous counts and percentage along with
                                            // the period. Any message returned through Resultado
                                            // is added to the summary.
                                            DataTable result = bal.ExecReconcileMetaVsCFD(Anio, Mes, ProjectID, projectName, Bitacora.Metadatos, Bitacora.CFDI, Cuadre.Porcentaje, connString, ref Resultado);

                                            if (!string.IsNullOrWhiteSpace(Resultado))
                                            {
                                                resultado += Resultado + "\n";
                                            }

                                            // A missing or empty result is replaced by one zeroed
                                            // row, so the row 0 reads below always find NUEVOS and
                                            // the other columns.
                                            if(result == null || result.Rows.Count == 0)
                                            {
                                                result = EmptyTable(Anio, Mes, ConverMes(Mes), projectName, ProjectID);
                                            }

                                            // Goes through the text form, so the cell must hold a
                                            // value that Convert.ToBoolean accepts, such as "True"
                                            // or "False".
                                            bool Nuevos = Convert.ToBoolean(result.Rows[0]["NUEVOS"].ToString());

                                            // Copies the reconciled row into the Cuadre object,
                                            // including the Cerrado flag used below.
                                            Cuadre = bal.GetEntityObjectWithOutNUM_DOC(result.Rows[0], Cuadre);


                                            Bitacora.ProjectId = ProjectID;
                                            Bitacora.Anio = Anio;
                                            Bitacora.Mes = ConverMes(Mes);
                                            Bitacora.Metadatos = Cuadre.Metadatos;
                                            Bitacora.CFDI = Cuadre.CFDI;
                                            Bitacora.FechaVerificacion = DateTime.Now.Date;
                                            // When there are no new CFDI, DateTime.MinValue is
                                            // stored instead of today's date.
                                            Bitacora.Fha_Nuevos_CFDI = (Nuevos == false ? DateTime.MinValue : DateTime.Now.Date);
                                            Bitacora.Proyecto = projectName;
                                            Bitacora.Empresa = Rfc;
                                            Bitacora.FechaInicio = InicioMes;
                                            Bitacora.FechaFin = FinMes;
                                            Bitacora.Resultado = "Ok";
                                            Bitacora.Mensaje = "Ok";
                                            // Mirrors the closed flag, so the month's log entry
                                            // counts as balanced exactly when its reconciliation
                                            // record is closed.
                                            Bitacora.Cuadrado = Cuadre.Cerrado;

                                            // Saves the reconciliation record and keeps the id
                                            // returned by Save.
                                            Cuadre.Id = bal.Save(Cuadre);
                                        }
                                        catch (Exception ex)
                                        {
                                            Bitacora.Resultado = "Error";
                                            Bitacora.Mensaje = ex.Message;
                                        }
                                        finally
                                        {
                                            // The log entry is saved whether the month succeeded
                                            // or failed.
                                            Bitacora.Id = baalBitacora.Save(Bitacora);
                                        }

                                    }
                                }
                            }
                        }
                    }
                }

                CLS_CuadresGlobales_AUD_BAL CuadresGlobalesBAL = new CLS_CuadresGlobales_AUD_BAL();
                // Runs once, after every selected project has been processed.
                CuadresGlobalesBAL.SendCuadresGlobales();    

                _result = true; 
                return resultado;
            }

            catch (Exception ex)
            {
                // Reached only by exceptions outside the per-month try, such as a failed project
                // lookup or book check. The caller then reports the recorded error.
                _result = false;
                AddError("ReconcileMetaVsCFDI: " + ex.Message);
                return ex.Message;
            }
            finally
            {
                // Resets the filters, so a later run with no new values covers all years, months
                // and projects.
                int nonReset = 0;
                Year = nonReset;
                Month = nonReset;
                ProjectID = nonReset;

                // Re-enables the controls that were disabled at the start, on every path,
                // including the early return and exceptions.
                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "CONTROLS",
                    BoolValue = true
                });
            }
        }

        /// <summary>
        /// Maps 1 to 12 to the "NN. Name" labels used for log entries, such as 3 to "03. Marzo".
        /// Any other number gives an empty string.
        /// </summary>
        public string ConverMes(int Mes)
        {
            try
            {
                string Mesenviar = "";

                switch (Mes)
                {
                    case 1:
                        Mesenviar = "01. Enero";
                        break;
                    case 2:
                        Mesenviar = "02. Febrero";
                        break;
                    case 3:
                        Mesenviar = "03. Marzo";
                        break;
                    case 4:
                        Mesenviar = "04. Abril";
                        break;
                    case 5:
                        Mesenviar = "05. Mayo";
                        break;
                    case 6:
                        Mesenviar = "06. Junio";
                        break;
                    case 7:
                        Mesenviar = "07. Julio";
                        break;
                    case 8:
                        Mesenviar = "08. Agosto";
                        break;
                    case 9:
                        Mesenviar = "09. Septiembre";
                        break;
                    case 10:
                        Mesenviar = "10. Octubre";
                        break;
                    case 11:
                        Mesenviar = "11. Noviembre";
                        break;
                    case 12:
                        Mesenviar = "12. Diciembre";
                        break;
                    default:
                        break;
                }

                return Mesenviar;

            }
            catch (Exception ex)
            {
                throw new Exception("ConverMes: " + ex.Message);
            }
        }

        /// <summary>
        /// Builds a one-row table with the column layout of a reconciliation result. The row holds
        /// only the year, month, project and zero or false values, and NUEVOS and CERRADO are
        /// false.
        /// </summary>
        public DataTable EmptyTable(int Anio, int NumMes, string Mes, string Proyecto, int ProjectID)
        {
            try
            {
                DataTable table = new DataTable();
                table.Columns.Add("ANIO", typeof(int));
                table.Columns.Add("NUMEROMES", typeof(float));
                table.Columns.Add("MES", typeof(string));
                table.Columns.Add("PORCENTAJE", typeof(float));
                table.Columns.Add("PROYECTO", typeof(string));
                table.Columns.Add("PROJECTID", typeof(int));
                table.Columns.Add("METADATOSCOMPLETOS", typeof(bool));
                table.Columns.Add("PORCENTAJEMETADATOS", typeof(float));
                table.Columns.Add("METADATOS", typeof(int));
                table.Columns.Add("TOTALMETADATOS", typeof(int));
                table.Columns.Add("CFDI", typeof(int));
                table.Columns.Add("TOTALCFDI", typeof(int));
                table.Columns.Add("METADATOSCANCELADOS", typeof(int));
                table.Columns.Add("CFDICANCELADOS", typeof(int));
                table.Columns.Add("METADATOSVIGENTES", typeof(int));
                table.Columns.Add("CFDIVIGENTES", typeof(int));
                table.Columns.Add("CUADRACANTIDAD", typeof(bool));
                table.Columns.Add("CUADRATOTAL", typeof(bool));
                table.Columns.Add("CUADRACANCELADOS", typeof(bool));
                table.Columns.Add("CUADRAVIGENTES", typeof(bool));
                table.Columns.Add("CERRADO", typeof(bool));
                table.Columns.Add("NUEVOS", typeof(bool));  

                // Values are in column order: 22 columns and 22 values. The integer month goes
                // into the float NUMEROMES column.
                table.Rows.Add(new object[]{Anio, NumMes ,Mes, 0, Proyecto, ProjectID, false, 0, 0, 0, 0, 0, 0, 0, 0, 0, false, false, false, false, false, false });

                return table;
            }
            catch (Exception ex)
            {
                throw new Exception("EmptyTable: " + ex.Message);
            }
        }

        /// <summary>
        /// Same dispatch as StartReconcileMetaVsCFDI, but it reads LorvavexProcess.FORM without a
        /// null check and passes no callback to run afterwards.
        /// </summary>
        public virtual void StartSearchYear(int Anio, int ProjectId)
        {
            if (LorvavexProcess.FORM)
            {
                callback.RunMethod(new Thread(() =>
                {
                    SearchYear(Anio, ProjectId);
                }));
            }
            else
            {
                SearchYear(Anio, ProjectId);
                strResult = string.Format("{0}|{1}|{2}|||||||",
                    "0",
                    HasError ? "false" : "true",
                    HasError ? string.Join("", ErrorList) : "OK");
            }
            if (ErrorList != null && ErrorList.Count > 0)
            {
                ErrorList = new List<string>();
                HasError = false;
            }
        }
        /// <summary>
        /// Disables controls, shows a loading view and fetches the year's results. It then sends
        /// the table, together with the last verification date for that year, as SETDATASOURCE,
        /// followed by HIDELOADING and FINISHED.
        /// </summary>
        public virtual void SearchYear(int Anio, int ProjectId)
        {
            bool _result = true;
            DataTable dataTable = new DataTable();
            try
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "CONTROLS",
                    BoolValue = false
                });
                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWLOADING",
                    MssgGral = "Por favor espere...",
                    MssgDet = "Iniciando busqueda...",
                });
                dataTable = SearchYear(Anio, ProjectId, ref _result);

                // The last verification date is fetched before the result flag is checked, so it
                // is queried even when the search failed.
                string Fecha = new CLS_BitacoraCuadre_AUD_BAL().GetLastVerification(Anio);     

                if (!_result)
                {
                    throw new Exception();
                }

                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SETDATASOURCE",
                    TableValue = dataTable,
                    StrValue = Fecha,
                });
                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDELOADING"
                });
                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "FINISHED"
                });
                return;
            }
            catch (Exception)
            {
                HasError = true;
                return;
            }
            finally
            {
                // Unlike the reconciliation wrapper, this finally block also re-enables the
                // controls it disabled at the start.
                if (HasError)
                {
                    StopByError();
                }
                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "CONTROLS",
                    BoolValue = true
                });
            }
        }
        /// <summary>
        /// With ProjectId 0, it merges the year's results from every project of the user. Otherwise
        /// it reads only the given project, whose name must be found among the user's projects for
        /// the progress message. Exceptions are recorded and give a null table with _result false.
        /// </summary>
        public DataTable SearchYear(int Anio, int ProjectId, ref bool _result)
        {
            try
            {
                DataTable table = new DataTable();

                ProjectPermission userProjs = permissions.GetByUserInitials(GLOBAL.gUsuario.Iniciales);

                if (ProjectId == 0)
                {
                    foreach (Project project in userProjs.Projects)
                    {
                        callback.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "SHOWLOADING",
                            MssgGral = "Por favor espere...",
                            MssgDet = "Obteniendo datos de " + project.Name + "..."
                        });

                        DataTable TableAux = new CLS_CuadresGlobales_AUD_BAL().GetResultByAnioAndProjectID(Anio, project.Id);

                        // Empty or null results are skipped. The first merge into the empty table
                        // also brings in its columns.
                        if (TableAux != null && TableAux.Rows.Count > 0)
                            table.Merge(TableAux);

                    }
                }
                else
                {
                    Project project = userProjs.Projects.Find(x => x.Id == ProjectId);
                    callback.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgGral = "Por favor espere...",
                        MssgDet = "Obteniendo datos de " + project.Name + "..."
                    });
                    table = new CLS_CuadresGlobales_AUD_BAL().GetResultByAnioAndProjectID(Anio, ProjectId);
                }
                _result = true;
                return table;
            }
            catch (Exception ex)
            {
                _result = false;
                AddError("SearchYear: " + ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Same thread-or-inline dispatch and error reset as the other Start methods.
        /// </summary>
        public virtual void StartFacturasFaltantes(int Anio, int Mes, string StringMes, int ProjectId, bool Analisis)
        {
            if (LorvavexProcess.FORM)
            {
                callback.RunMethod(new Thread(() =>
                {
                    FacturasFaltante(Anio, Mes, StringMes, ProjectId, Analisis);
                }));
            }
            else
            {
                FacturasFaltante(Anio, Mes, StringMes, ProjectId, Analisis);
                strResult = string.Format("{0}|{1}|{2}|||||||",
                    "0",
                    HasError ? "false" : "true",
                    HasError ? string.Join("", ErrorList) : "OK");
            }
            if (ErrorList != null && ErrorList.Count > 0)
            {
                ErrorList = new List<string>();
                HasError = false;
            }
        }
        /// <summary>
        /// Shows a loading view and hides it when the core overload succeeds. No FINISHED event is
        /// sent for this operation.
        /// </summary>
        public virtual void FacturasFaltante(int Anio, int Mes, string StringMes, int ProjectId, bool Analisis)
        {
            bool _result = true;
            try
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWLOADING",
                    MssgGral = "Por favor espere...",
                    MssgDet = "Obteniendo facturas faltantes..."
                });

                FacturasFaltante(Anio, Mes, StringMes, ProjectId, Analisis, ref _result);
                if (!_result)
                {
                    throw new Exception();
                }
                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDELOADING"
                });
                return;
            }
            catch (Exception)
            {
                HasError = true;
                return;
            }
            finally
            {
                if (HasError)
                {
                    StopByError();
                }
            }
        }
        /// <summary>
        /// Fetches the missing documents for the month and project. Rows present send the table as
        /// SETFORM; an empty result sends SHOWMSSG instead. Analisis only chooses the wording:
        /// false describes the metadata as incomplete, and true describes it as complete.
        /// </summary>
        public void FacturasFaltante(int Anio, int Mes, string StringMes, int ProjectId, bool Analisis, ref bool _result)
        {
            try
            {
                CLS_CuadresGlobales_BAL bal = new CLS_CuadresGlobales_BAL("");
                DataTable table = new DataTable();
                table = bal.GetDataTableComprobantesFaltantesMultiempresa2(Anio, Mes, ProjectId);
                // StringMes is expected in the ConverMes label form. For example, "03. Marzo"
                // splits into "03." and "Marzo", and the second word names the month in the
                // messages.
                string[] StringSplit = StringMes.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                if (!Analisis)
                {
                    if (table.Rows.Count > 0)
                    {
                        callback.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "SETFORM",
                            TableValue = table,
                            BoolValue = false,
                            MssgGral = "Metadatos y Comprobantes Incompletos del mes de " + StringSplit[1]
                        });
                    }
                    else
                    {
                        callback.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "SHOWMSSG",
                            MssgGral = "Metadatos Incompletos y Comprobantes Completos del mes de " + StringSplit[1]
                        });
                    }
                }
                else
                {
                    if (table.Rows.Count > 0)
                    {

                        callback.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "SETFORM",
                            TableValue = table,
                            BoolValue = false,
                            MssgGral = "Metadatos Completos y Comprobantes Incompletos del mes de " + StringSplit[1]
                        });
                    }
                    else
                    {
                        callback.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "SHOWMSSG",
                            MssgGral = "Metadatos y Comprobantes Completos del mes de " + StringSplit[1]
                        });
                    }
                }
                _result = true;
            }
            catch (Exception ex)
            {
                _result = false;
                AddError("FacturasFaltante: " + ex.Message);
                return;
            }
        }



        /// <summary>
        /// Passes every event except CONTROLARDESDEAQUI on to OnCallback, but only in form mode.
        /// Inline runs drop all events here.
        /// </summary>
        private void Callback_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            if (e.Response.StepCustom != "CONTROLARDESDEAQUI")
            {
                if (LorvavexProcess != null && LorvavexProcess.FORM)
                {
                    OnCallback(this, e.Response);
                }
            }
        }
        /// <summary>
        /// A lost or failed connection is treated as a run error and reported through StopByError.
        /// </summary>
        private void Client_OnServerZeroConnection(CLS_ServerZeroClient.ConnectionStatus e)
        {
            if (!e.IsConnected)
            {
                AddError("No se pudo conectar con ServerZero");
                StopByError();
            }
        }
        /// <summary>
        /// Replies to each request under the request's id. PING reports the current step, and
        /// START, CLOSE and FINISH are acknowledged with fixed texts. Other request types get a
        /// response whose OK and Description keep their defaults. Any exception while building or
        /// sending the reply is swallowed.
        /// </summary>
        private void SzClient_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request e)
        {
            try
            {
                CLS_ServerZeroClient.Response _response = new CLS_ServerZeroClient.Response(e.Id);
                switch (e.ResquestType)
                {
                    case CLS_ServerZeroClient.eRequestType.PING:
                        _response.OK = true;
                        _response.Description = NumeroPaso + ": " + DescripcionPaso;
                        break;
                    case CLS_ServerZeroClient.eRequestType.START:
                        _response.OK = true;
                        _response.Description = "Proceso iniciado por ServerZero";
                        break;
                    case CLS_ServerZeroClient.eRequestType.CLOSE:
                        _response.OK = true;
                        _response.Description = "Proceso cancelado por ServerZero";
                        break;
                    case CLS_ServerZeroClient.eRequestType.FINISH:
                        _response.OK = true;
                        _response.Description = "Cerrado por ServerZero";
                        break;
                }
                sender.SendResponse(_response);
            }
            catch
            {

            }
        }
    }
}
