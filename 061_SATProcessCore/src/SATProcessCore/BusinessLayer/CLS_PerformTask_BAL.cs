/*
 * Runs the service's scheduled jobs over every project returned by a permissions lookup, and
 * writes each run to a log as one "Encabezado" header entry plus "Detalle" entries per project.
 * Each public Perform method builds its header with the instance's CurrentExecutionKey, saves it
 * before doing any work, then saves it again or saves details once the work ends. Failures inside
 * the work are mostly caught, so a run is not stopped by them: they become log messages, a higher
 * retry counter on the execution info, or a failed Success flag. PerformFillMissingPeriods takes
 * the header returned by PerformDailySquares and acts only on projects whose detail there
 * succeeded, so the daily squares must run first in the same cycle. Where an execution info object
 * is passed in, its attempt counter is reset to zero on success, raised by one on failure, and
 * written out through ExecutionBal in a finally block.
 */
using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.BusinessLayer.Configuration.AutomaticDownloadParams;
using SATProcessCore.BusinessLayer.DownloadCenter;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.BusinessLayer.Procesos;
using SATProcessCore.BusinessLayer.SATProcess;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.BusinessLayer.WebScraping;
using SATProcessCore.DataLayer.Configuration.AutomaticDownloadParams;
using SATProcessCore.EntityObjects;
using SATProcessCore.EntityObjects.Configuration.Service;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.EntityObjects.SATProcess;
using SATProcessCore.EntityObjects.WebScraping;
using SATProcessCore.Global;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using System.Linq;
using Enumeradores = ServerZeroCore.Global.Enumeradores;
using InvoiceType = SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType;
using eExecutionType = SATProcessCore.EntityObjects.Enums.DownloadCenter.eExecutionType;
using eStatus = SATProcessCore.EntityObjects.Enums.DownloadCenter.eStatus;
using System.Threading;

namespace SATProcessCore.BusinessLayer
{
    /// <summary>
    /// One instance fixes one execution key when it is constructed, so every log entry it writes
    /// shares that key; a separate run needs a new instance to get a new key.
    /// </summary>
    public class CLS_PerformTask_BAL
    {
        public List<CLS_Bitacora_Info> BitacoraListInfo = new List<CLS_Bitacora_Info>();
        #region Atributos y Propiedades

        private CLS_TaskResult_Info TaskResult_Info;
        /// <summary>
        /// Each Perform method that receives execution info replaces this with a new instance and
        /// saves through it in its finally block, so the attempt counter change is persisted
        /// whether the work succeeded or threw.
        /// </summary>
        public CLS_Execution_BAL ExecutionBal;

        /// <summary>
        /// Set once per instance and copied onto every header and detail entry this instance
        /// writes, which ties the details of a run to its header.
        /// </summary>
        private string CurrentExecutionKey = Funciones.GenerateId();

        #endregion

        #region Metodos Principales

        /// <summary>
        /// Picks the work from the task's periodicity: daily tasks request downloads for every
        /// project, and weekly or monthly tasks rerun the metadata review one week or one month
        /// back. For each handled case the header is saved before the work starts, so the header
        /// exists even if the work fails. A periodicity outside the three cases does no work and
        /// saves no header, yet still resets the attempt counter to zero and returns the unsaved
        /// header.
        /// </summary>
        public CLS_Bitacora_Info PerformTask(CLS_Task_Info ScheduledTaskInfo, CLS_Execution_Info ExecutionInfo, CLS_Configuration_Info ConfigurationInfo)
        {
            try
            {
                ExecutionBal = new CLS_Execution_BAL();

                CLS_Bitacora_Info BitacoraHeader = new CLS_Bitacora_Info
                {
                    GroupName = "Encabezado",
                    ExecutionDate = DateTime.Now,
                    ScheduledTaskKey = ScheduledTaskInfo.Key,
                    ExecutionKey = CurrentExecutionKey
                };

                // Any exception from the selected work is swallowed here; it only raises the
                // attempt count, and the header is still returned to the caller as if the run had
                // ended normally.
                try
                {
                    switch (ScheduledTaskInfo.Periodicity)
                    {
                        case Enumeradores.ePeriodicidad.Diaria:
                            BitacoraHeader.Description = "Tarea Diaria";
                            CLS_Bitacora_BAL.Save(BitacoraHeader);
                            CreateDescargaDiaria(ScheduledTaskInfo);
                            break;
                        case Enumeradores.ePeriodicidad.Semanal:
                            BitacoraHeader.Description = "Repaso Semanal";
                            CLS_Bitacora_BAL.Save(BitacoraHeader);
                            RepasoMetadatos(CLS_VerificacionCFDIBAL.TipoEjecucion.SemanaAtras, ScheduledTaskInfo.Key);
                            break;
                        case Enumeradores.ePeriodicidad.Mensual:
                            BitacoraHeader.Description = "Repaso Mensual";
                            CLS_Bitacora_BAL.Save(BitacoraHeader);
                            RepasoMetadatos(CLS_VerificacionCFDIBAL.TipoEjecucion.MesAtras, ScheduledTaskInfo.Key);
                            break;
                    }
                    // Reached only when the selected work returned without throwing; a counter of
                    // 0 marks the last run as clean.
                    ExecutionInfo.CurrentAttempt = 0;
                }
                catch (Exception)
                {
                    // Raises the counter by one, so a task that has failed twice in a row and
                    // fails again goes from 2 to 3.
                    ExecutionInfo.CurrentAttempt = ++ExecutionInfo.CurrentAttempt;
                }
                finally
                {
                    // Runs on both paths, so the counter that was reset or raised above is written
                    // out before the header is returned.
                    ExecutionBal.SaveFile(ExecutionInfo);
                }
                return BitacoraHeader;
            }
            catch (Exception)
            {
                // Only failures outside the inner block reach here, such as a null
                // ScheduledTaskInfo (reading Key throws) or an error from saving the header, and
                // they are rethrown to the caller unchanged.
                throw;
            }
        }

        /// <summary>
        /// Requests a download for each project in turn: it checks the project's FIEL dates, reads
        /// the company name, builds a request for a window of days that ends yesterday, and starts
        /// it. Each project gets its own detail entry, saved in a finally block, and any error goes
        /// into that entry's message, so one failing project does not stop the ones after it.
        /// </summary>
        public void CreateDescargaDiaria(CLS_Task_Info ScheduledTask)
        {
            CLS_ProjectPermissionFactory_BAL ProjectFactory = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
            // The project list comes from the permissions of the configured service user, not from
            // the user who may be logged in.
            ProjectPermission permission = ProjectFactory.GetByUserInitials(CLS_ServiceSettings.ServiceUserInitials, "");

            // Recorremos cada proyecto en forma secuencial
            foreach (Project project in permission.Projects)
            {
                // Waits 100 ms before each project, so projects are never started back to back.
                System.Threading.Thread.Sleep(100);

                // Conexion al proyecto activo
                string ebookConection = project.EbookConnectionString;

                // Built per project because it is bound to that project's eBook connection string.
                CLS_EnvioSolicitudUsuario c_solicitud_usuario_bal = new CLS_EnvioSolicitudUsuario(ebookConection, "");

                CLS_Bitacora_Info itemBitacora = new CLS_Bitacora_Info
                {
                    GroupName = "Detalle",
                    ExecutionDate = DateTime.Now,
                    ScheduledTaskKey = ScheduledTask.Key,
                    ExecutionKey = CurrentExecutionKey,
                    IdProject = project.Id,
                    Description = "TareaDiaria"
                };

                try
                {
                    CLS_FielTemporal_BAL fiel_temporal_bal = new CLS_FielTemporal_BAL(project.EbookConnectionString);
                    CLS_FielTemporalInfo fiel_info = fiel_temporal_bal.GetFIELInfo();

                    //*************************************************************************
                    //Verificamos que el servicio tenga configurada la fecha de expiracion de la firma FIEL
                    //*************************************************************************
                    if (fiel_info.ValidoHasta == DateTime.MinValue)
                    {
                        // A FIEL expiry date left at DateTime.MinValue counts as not configured;
                        // throwing here skips the project and records this text as its log
                        // message.
                        throw new Exception("Falta configurar la fecha de expiracion de la FIEL.");
                    }

                    //*************************************************************************
                    // Verificamos que la firma FIEL configurada no haya expirado o sido revocada
                    //*************************************************************************
                    if (fiel_info.ValidoHasta.Date <= Funciones.GetDateTimeNow().Date)
                    {
                        // Compares dates only, with <=, so a FIEL whose validity ends today is
                        // already rejected: a ValidoHasta of the 10th at 18:00, checked on the
                        // 10th, fails this test.
                        throw new Exception("La FIEL ha expirado o sido revocada.");
                    }

                    // The company record supplies the project name for the request, taking
                    // RazonSocial when it is not blank and otherwise NombreComercial.
                    CLS_CompaniaInfo cia_info = new CLS_CompaniaBAL()
                    {
                        ConnectionString = ebookConection
                    }.GetCompaniaInfo();

                    //*************************************************************************
                    // Inicializamos la Solicitud de Usuarios
                    //*************************************************************************
                    c_solicitud_usuario_bal.ExecutionPath = AppDomain.CurrentDomain.BaseDirectory;
                    // Every call passes a freshly generated GUID string, so no two projects or
                    // runs share the value.
                    c_solicitud_usuario_bal.ServerZeroConnect(Guid.NewGuid().ToString());

                    // Worked example of the window: with DaysAgo = 3 and a run on the 15th, the
                    // start is the 12th at 00:00 and the end the 14th at 23:59:59, which is three
                    // whole days ending yesterday. DaysAgo of 0 and of 1 both give yesterday only.
                    int diasexec = ScheduledTask.DaysAgo;
                    DateTime DateTimeHasNow = DateTime.Now.AddDays(-1);
                    // Turning yesterday into a short date string and parsing it back drops the
                    // time of day; this relies on the current culture parsing its own short date
                    // format.
                    DateTime today = Convert.ToDateTime(DateTimeHasNow.ToShortDateString());
                    DateTime todayFinal = today.Add(new TimeSpan(23, 59, 59));
                    if (diasexec > 0)
                        diasexec = diasexec - 1;
                    DateTime yesteaday = today.AddDays(-diasexec);

                    // The request is marked to fetch both metadata and CFDI, starts as waiting,
                    // shows 0% progress, and is tagged with the project id and name so that it can
                    // be traced to this project.
                    CLS_SolicitudUsuario_Info c_solicitud_usuario_info = new CLS_SolicitudUsuario_Info()
                    {
                        IdInterno = Guid.NewGuid().ToString(),
                        Fecha = DateTime.Now,
                        FechaInicial = yesteaday,
                        FechaFinal = todayFinal,            
                        TipoSolicitud = CLS_SolicitudUsuario_Info.Tipo_Solicitud.CFDI.ToString(),
                        ModoEnvio = CLS_SolicitudUsuario_Info.Modo_Envio.AuditaNetService,
                        EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera,
                        Metadatos = true,
                        CFDI = true,
                        CheckMetadatos = false,
                        CheckCFDI = false,
                        CheckSolicitudesSAT = false,
                        PorcentajeDescarga = 0,
                        IdProject = project.Id,
                        NombreProyecto = !string.IsNullOrWhiteSpace(cia_info.RazonSocial) ? cia_info.RazonSocial : cia_info.NombreComercial
                    };

                    // Copies the request's internal id and project name onto the log entry before
                    // starting, so a failure inside Start is still logged with them.
                    itemBitacora.IdInterno = c_solicitud_usuario_info.IdInterno;
                    itemBitacora.ProyectName = c_solicitud_usuario_info.NombreProyecto;

                    //*************************************************************************
                    // Se solicita la propia descarga
                    //*************************************************************************
                    c_solicitud_usuario_bal.Start(c_solicitud_usuario_info, true);
                }
                catch (Exception ex)
                {
                    // Only the message text is kept; the log entry has no other field here that
                    // records a failure.
                    itemBitacora.Message = ex.Message.ToString();
                }
                finally
                {
                    // Saved whether or not the project succeeded, so each project visited gets
                    // exactly one detail entry.
                    CLS_Bitacora_BAL.Save(itemBitacora);
                }
            }
        }

        /// <summary>
        /// Reruns the metadata and CFDI review for each project over a window that the verifier
        /// computes, one week back or one month back depending on TipoEjecucion. Each project's
        /// errors go into that project's detail entry, which is saved in a finally block. An error
        /// outside the loop, such as in the permissions lookup, is thrown again as a new exception
        /// that carries only the prefixed message.
        /// </summary>
        public void RepasoMetadatos(CLS_VerificacionCFDIBAL.TipoEjecucion TipoEjecucion, string ScheduledTaskKey)
        {
            try
            {
                CLS_ProjectPermissionFactory_BAL ProjectFactory = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();

                ProjectPermission permission = ProjectFactory.GetByUserInitials(CLS_ServiceSettings.ServiceUserInitials, "");

                // Placeholders only; each handled case below overwrites both with the dates the
                // verifier computed before they are used.
                DateTime start = new DateTime();
                DateTime end = new DateTime();

                List<CLS_TaskResult_Info> ResultPerformList = new List<CLS_TaskResult_Info>();

                foreach (Project project in permission.Projects)
                {
                    // Created outside the try, so the catch and finally can still fill and save it
                    // even when setup fails.
                    CLS_Bitacora_Info itemBitacora = new CLS_Bitacora_Info();

                    try
                    {
                        itemBitacora.GroupName = "Detalle";
                        itemBitacora.ExecutionDate = DateTime.Now;
                        itemBitacora.ScheduledTaskKey = ScheduledTaskKey;
                        itemBitacora.ExecutionKey = CurrentExecutionKey;
                        itemBitacora.IdProject = project.Id;

                        string ebookConection = project.EbookConnectionString;

                        //*************************************************************************
                        //Verificamos que el servicio tenga configurada la fecha de expiracion de la firma FIEL
                        //*************************************************************************
                        CLS_FielTemporal_BAL fiel_temporal_bal = new CLS_FielTemporal_BAL(project.EbookConnectionString);
                        // Same FIEL checks as the daily download: an unset expiry date, or an
                        // expiry on or before today, skips the project with a message.
                        CLS_FielTemporalInfo fiel_info = fiel_temporal_bal.GetFIELInfo();

                        if (fiel_info.ValidoHasta == DateTime.MinValue)
                        {
                            throw new Exception("Falta configurar la fecha de expiracion de la FIEL.");
                        }

                        //*************************************************************************
                        // Verificamos que la firma FIEL configurada no haya expirado o sido revocada
                        //*************************************************************************
                        if (fiel_info.ValidoHasta.Date <= Funciones.GetDateTimeNow().Date)
                        {
                            throw new Exception("La FIEL ha expirado o sido revocada.");
                        }

                        //*************************************************************************
                        // 1) Inicializamos la clase de uso
                        //*************************************************************************
                        CLS_VerificacionCFDIBAL verifyCFDiBAL = new CLS_VerificacionCFDIBAL(ebookConection, CONFIG.SystemConnectionString);
                        // As in the daily download, the project name prefers RazonSocial and falls
                        // back to NombreComercial.
                        CLS_CompaniaInfo cia_info = new CLS_CompaniaBAL()
                        {
                            ConnectionString = ebookConection
                        }.GetCompaniaInfo();

                        verifyCFDiBAL.ExecutionPath = AppDomain.CurrentDomain.BaseDirectory;
                        // Uses a new GUID each time, as in the daily download.
                        verifyCFDiBAL.ServerZeroConnect(Guid.NewGuid().ToString());

                        //Inicializamos la conexion al proyecto activo
                        verifyCFDiBAL.LoadConnectionString(ebookConection);

                        //*************************************************************************
                        // 2) Inicializamos los parámetros de busqueda para la verificacion de Metadatos y CFDI's
                        //*************************************************************************
                        verifyCFDiBAL.ModoDeEnvio = CLS_SolicitudUsuario_Info.Modo_Envio.AuditaNetService;
                        // The verifier reads the mode and project fields set here; the same
                        // TipoEjecucion value also picks the branch below.
                        verifyCFDiBAL.TipoDeEjecucion = TipoEjecucion;
                        verifyCFDiBAL.ProjectID = project.Id;
                        verifyCFDiBAL.ProjectName = !string.IsNullOrWhiteSpace(cia_info.RazonSocial) ? cia_info.RazonSocial : cia_info.NombreComercial;

                        // A TipoEjecucion other than these two sets no description and never calls
                        // Start, yet the detail entry is still saved without a message.
                        switch (TipoEjecucion)
                        {
                            case CLS_VerificacionCFDIBAL.TipoEjecucion.SemanaAtras:
                                itemBitacora.Description = "Repaso Semanal";
                                // The verifier fills its own FechaInicial and FechaFinal, which
                                // are read back and passed to Start, so the calculation call must
                                // come first.
                                verifyCFDiBAL.CalcularFechaBySemanaAtras();
                                start = verifyCFDiBAL.FechaInicial;
                                end = verifyCFDiBAL.FechaFinal;
                                verifyCFDiBAL.Start(start, end);
                                break;
                            case CLS_VerificacionCFDIBAL.TipoEjecucion.MesAtras:
                                itemBitacora.Description = "Repaso Mensual";
                                verifyCFDiBAL.CalcularFechaByMesAtras();
                                start = verifyCFDiBAL.FechaInicial;
                                end = verifyCFDiBAL.FechaFinal;
                                verifyCFDiBAL.Start(start, end);
                                break;
                        }

                        ResultPerformList.Add(TaskResult_Info);
                    }
                    catch (Exception ex)
                    {
                        itemBitacora.Message = ex.Message;
                    }
                    finally {
                        // Saved after every project, on success and on failure alike.
                        CLS_Bitacora_BAL.Save(itemBitacora);
                    }
                }
            }
            catch (Exception ex)
            {
                // The prefix shows where the failure came from; only the text of the original
                // exception is kept.
                throw new Exception("PerformRepasoMetadatos: " + ex.Message);
            }
        }

        /// <summary>
        /// Writes a header for the metadata-versus-CFDI reconciliation, runs that reconciliation
        /// once for the task key, then adds one detail per project to the header's list. These
        /// details are not saved on their own here; they are only attached to the header, which is
        /// saved a second time in the finally block. If the reconciliation throws, the detail list
        /// is never created and only the attempt counter changes.
        /// </summary>
        public CLS_Bitacora_Info PerformCierre(CLS_Task_Info ScheduledTaskInfo, CLS_Execution_Info ExecutionInfo)
        {
            try
            {
                ExecutionBal = new CLS_Execution_BAL();

                CLS_Bitacora_Info BitacoraHeader = new CLS_Bitacora_Info
                {
                    GroupName = "Encabezado",
                    ExecutionDate = DateTime.Now,
                    ScheduledTaskKey = ScheduledTaskInfo.Key,
                    ExecutionKey = CurrentExecutionKey,
                    Description = "Cuadre de Metadatos vs CFDI",
                    IdProject = Convert.ToInt32(CONFIG.ProjectCode),
                };

                CLS_Bitacora_BAL.Save(BitacoraHeader);

                try
                {
                    string scheduledTaskKey = ScheduledTaskInfo.Key;

                    CLS_CuadreMetaVsCFDI_BAL BALCuadreMetaVsCFDI = new CLS_CuadreMetaVsCFDI_BAL(scheduledTaskKey);
                    // The callback passed in is empty, so nothing runs here when the
                    // reconciliation invokes it.
                    BALCuadreMetaVsCFDI.StartReconcileMetaVsCFDI(() =>
                    {
                    });

                    // Reset only after the reconciliation has returned, before the per-project
                    // details are built.
                    ExecutionInfo.CurrentAttempt = 0;

                    BitacoraHeader.Detalles = new List<CLS_Bitacora_Info>();

                    // This lookup uses the global user's initials, unlike the download and review
                    // methods, which use the service user's initials.
                    ProjectPermission permission = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetByUserInitials(gUsuario.Iniciales, "");

                    foreach (Project project in permission.Projects)
                    {
                        CLS_Bitacora_Info BitacoraDetail = new CLS_Bitacora_Info
                        {
                            GroupName = "Detalle",
                            ExecutionDate = DateTime.Now,
                            ScheduledTaskKey = scheduledTaskKey,
                            ExecutionKey = CurrentExecutionKey,
                            IdProject = project.Id,
                            Description = "Cuadres Globales " + project.Name
                        };
                        // Each detail records only the project and a description; no Success or
                        // Message is set for it.
                        BitacoraHeader.Detalles.Add(BitacoraDetail);
                    }
                }
                catch (Exception ex)
                {
                    // Raises the retry counter by one; the exception itself is not recorded on the
                    // header.
                    ExecutionInfo.CurrentAttempt = ++ExecutionInfo.CurrentAttempt;
                }
                finally
                {
                    // This second save of the header includes the detail list when the work
                    // reached that point.
                    CLS_Bitacora_BAL.Save(BitacoraHeader);
                    ExecutionBal.SaveFile(ExecutionInfo);
                }

                return BitacoraHeader;
            }
            catch (Exception ex)
            {
                throw;
            }
        }

        /// <summary>
        /// Refreshes the daily squares (metadata versus CFDI) and the missing-CFDI records for each
        /// project. From the 4th of the month on it covers the current month from the 1st to the
        /// end of yesterday, and its result decides the detail's Success. On the 1st to 3rd it
        /// tries the whole previous month and ignores any failure, then records a fixed message
        /// without setting Success. The header's Success is worked out in the finally block from
        /// the attempt counter and the details.
        /// </summary>
        public CLS_Bitacora_Info PerformDailySquares(string scheduledTaskKey, CLS_Execution_Info execution)
        {
            try
            {
                ExecutionBal = new CLS_Execution_BAL();

                CLS_Bitacora_Info BitacoraHeader = new CLS_Bitacora_Info
                {
                    GroupName = "Encabezado",
                    ExecutionDate = DateTime.Now,
                    ScheduledTaskKey = scheduledTaskKey,
                    ExecutionKey = CurrentExecutionKey,
                    Description = $"Cuadres Diarios - [{CONFIG.ProjectCode} - {CONFIG.ProjectName}]",
                    IdProject = Convert.ToInt32(CONFIG.ProjectCode),
                };

                CLS_Bitacora_BAL.Save(BitacoraHeader);

                try
                {
                    BitacoraHeader.Detalles = new List<CLS_Bitacora_Info>();

                    ProjectPermission permission = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetByUserInitials(gUsuario.Iniciales, "");

                    foreach (Project project in permission.Projects)
                    {
                        string ebookConnectionString = project.EbookConnectionString;

                        CLS_CompaniaBAL c_cia_bal = new CLS_CompaniaBAL();
                        c_cia_bal.ConnectionString = ebookConnectionString;
                        CLS_CompaniaInfo cia_info = c_cia_bal.GetCompaniaInfo();

                        // The RFC is null when no company record is returned; it is still passed
                        // on to both imports.
                        string rfc = cia_info?.Rfc;

                        CLS_Bitacora_Info BitacoraDetail = new CLS_Bitacora_Info
                        {
                            GroupName = "Detalle",
                            ExecutionDate = DateTime.Now,
                            ScheduledTaskKey = scheduledTaskKey,
                            ExecutionKey = CurrentExecutionKey,
                            IdProject = project.Id,
                            Description = $"Cuadres Diarios - [{project.Id} - {project.Name} - {rfc}]",
                        };

                        var fecha = Funciones.GetDateTimeNow();
                        // On days 1 to 3 the current month is not squared; the previous month is
                        // processed in full instead.
                        if ((fecha.Day <= 3))
                        {
                            try
                            {
                                // Worked example: on the 2nd of a month, the month before is
                                // taken, so the range runs from its 1st at 00:00:00 to its last
                                // day at 23:59:59, where DaysInMonth gives 28, 29, 30 or 31.
                                var mesActual = fecha.Date.AddMonths(-1);
                                DateTime fechaInicial = new DateTime(mesActual.Year, mesActual.Month, 1, 0, 0, 0);
                                DateTime fechaFinal = new DateTime(mesActual.Year, mesActual.Month, DateTime.DaysInMonth(mesActual.Year, mesActual.Month), 23, 59, 59);

                                CLS_CuadresDiariosBAL cuadresDiariosBAL = new CLS_CuadresDiariosBAL(ebookConnectionString);
                                // The messages both imports return are not checked in this branch,
                                // and any exception is swallowed by the empty catch below, so the
                                // previous month is a best-effort step.
                                cuadresDiariosBAL.ImportarCuadresDiariosMetadatosVsCFDIs(fechaInicial, fechaFinal, rfc, ebookConnectionString, project.Id);

                                //ejecutar cuadre de periodos faltantes en el mes pasado
                                CLS_CFDIsFaltantesBAL cfdisFaltantesBAL = new CLS_CFDIsFaltantesBAL(ebookConnectionString);
                                cfdisFaltantesBAL.ImportarCFDIsFaltantes(fechaInicial, fechaFinal, rfc, ebookConnectionString, project.Id);
                            }
                            catch
                            {
                                //continuar con el cuadre de este mes
                            }

                            // Success is not set in this branch, so the detail keeps whatever
                            // value the entry was created with, and InsertBitacora is not called.
                            BitacoraDetail.Message = "Por convención, no se puede realizar el cuadre diario de los primeros 3 dias del mes en curso.";
                            BitacoraHeader.Detalles.Add(BitacoraDetail);
                        }
                        else
                        {
                            CLS_CuadresDiariosBAL cuadresDiariosBAL = new CLS_CuadresDiariosBAL(ebookConnectionString);
                            CLS_CFDIsFaltantesBAL cfdisFaltantesBAL = new CLS_CFDIsFaltantesBAL(ebookConnectionString);

                            // Worked example: on the 15th at 10:00 the range is the 1st at
                            // 00:00:00 through the 14th at 23:59:59, because today's midnight
                            // minus one second ends yesterday.
                            DateTime fechaInicial = new DateTime(fecha.Year, fecha.Month, 1, 0, 0, 0);
                            DateTime fechaFinal = fecha.Date.AddSeconds(-1);

                            // Exceptions from these two imports are not caught per project, so one
                            // exception ends the loop for all remaining projects and is handled by
                            // the outer catch.
                            string msgCuadresDiariosMVSCFDIs = cuadresDiariosBAL.ImportarCuadresDiariosMetadatosVsCFDIs(fechaInicial, fechaFinal, rfc, ebookConnectionString, project.Id);

                            var msgCFDIsFaltantes = cfdisFaltantesBAL.ImportarCFDIsFaltantes(fechaInicial, fechaFinal, rfc, ebookConnectionString, project.Id);

                            // Both imports signal a problem by returning a non-blank message; the
                            // detail succeeds only if both are blank, and otherwise both messages
                            // are joined on separate lines.
                            BitacoraDetail.Success = string.IsNullOrWhiteSpace(msgCuadresDiariosMVSCFDIs) && string.IsNullOrWhiteSpace(msgCFDIsFaltantes);
                            BitacoraDetail.Message = BitacoraDetail.Success ? "Proceso completado correctamente" : $"Error:\n{msgCuadresDiariosMVSCFDIs}\n{msgCFDIsFaltantes}";
                            BitacoraHeader.Detalles.Add(BitacoraDetail);
                            // Adds a row with status 1 to the daily squares log after both imports
                            // return, whatever their messages held.
                            InsertBitacora(project.Id, "Importacion Ok", 1);
                        }
                    }

                    // Reached only when every project finished without an exception escaping the
                    // loop.
                    execution.CurrentAttempt = 0;
                }
                catch (Exception ex)
                {
                    // The header keeps the exception text; the counter rises by one, which by
                    // itself makes the header's Success false below.
                    execution.CurrentAttempt = ++execution.CurrentAttempt;
                    BitacoraHeader.Message = ex.Message;
                }
                finally
                {
                    // The header succeeds only when the run did not fail and every detail
                    // succeeded. An empty list counts as success, because 0 equals 0.
                    BitacoraHeader.Success = execution.CurrentAttempt == 0 && BitacoraHeader.Detalles.Count == BitacoraHeader.Detalles.Where(x => x.Success == true).Count();
                    CLS_Bitacora_BAL.Save(BitacoraHeader);
                    // Written after the header, on both paths, so the counter change is persisted.
                    ExecutionBal.SaveFile(execution);
                }

                return BitacoraHeader;
            }
            catch (Exception ex)
            {
                throw;
            }
        }

        /// <summary>
        /// Inserts one row into the daily squares log for a project, stamped with the current time
        /// from Funciones, and returns whatever Insert returns. Any failure is thrown again as a
        /// new exception that carries only the message prefixed with the method name.
        /// </summary>
        public int InsertBitacora(int ProjectID, string MsgRespuesta, int Estatus)
        {
            try
            {
                CLS_BitacoraCuadresDiariosBAL cls_bah = new CLS_BitacoraCuadresDiariosBAL("");
                CLS_BitacoraCuadresDiariosInfo cls_bai = new CLS_BitacoraCuadresDiariosInfo()
                {
                    ProjectID = ProjectID,
                    FechaDescarga = Funciones.GetDateTimeNow(),
                    MsgRespuesta = MsgRespuesta,
                    Estatus = Estatus,
                };
                return cls_bah.Insert(cls_bai);
            }
            catch (Exception ex)
            {
                throw new Exception("InsertBitacora: " + ex.Message);
            }
        }

        /// <summary>
        /// For each project whose daily squares detail succeeded, looks at the current month's
        /// daily squares rows from the 1st to yesterday and works through the days still marked
        /// Estatus 0. A small gap (at most 1000 UUIDs and within the invoice limit) is fetched at
        /// once, by metadata or by XML, and then squared again. A larger gap is turned into a
        /// one-time scheduled download document instead. There is no execution info here, so a
        /// failure shows up only in the log's Success flags and messages.
        /// </summary>
        public CLS_Bitacora_Info PerformFillMissingPeriods(CLS_Bitacora_Info dailySquaringExecution, string scheduledTaskKey)
        {
            try
            {
                ExecutionBal = new CLS_Execution_BAL();

                CLS_Bitacora_Info BitacoraHeader = new CLS_Bitacora_Info
                {
                    GroupName = "Encabezado",
                    ExecutionDate = DateTime.Now,
                    ScheduledTaskKey = scheduledTaskKey,
                    ExecutionKey = CurrentExecutionKey,
                    Description = $"Cuadrar Periodos Faltantes - [{CONFIG.ProjectCode} - {CONFIG.ProjectName}]",
                    IdProject = Convert.ToInt32(CONFIG.ProjectCode),
                };

                // Plays the role the attempt counter plays elsewhere: set when an exception
                // escapes the project loop, and read in the finally block.
                bool processFailed = false;

                CLS_Bitacora_BAL.Save(BitacoraHeader);

                try
                {
                    BitacoraHeader.Detalles = new List<CLS_Bitacora_Info>();

                    ProjectPermission permission = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetByUserInitials(gUsuario.Iniciales, "");

                    // These helpers are created once and shared by every project in the loop.
                    var schedulingDB = new CLS_SchedulingDocument_BAL("");
                    var schedulingCompanyDB = new CLS_SchedulingCompanies_BAL("");
                    var documentBAL = new CLS_StandardSchedulingDocument(schedulingDB, schedulingCompanyDB, "");

                    var scrapingBAL = new CLS_ScrapingControl_BAL("");

                    // Falls back to 10000 when either the download parameters or LimiteCfdi is
                    // null.
                    var invoiceLimit = CLS_ServiceSettings.DownloadParameters?.LimiteCfdi ?? 10000;

                    foreach (Project project in permission.Projects)
                    {
                        // Read per project, so projects handled on either side of midnight can get
                        // different month windows.
                        var now1 = Funciones.GetDateTimeNow();
                        string ebookConnectionString = project.EbookConnectionString;

                        CLS_CompaniaBAL c_cia_bal = new CLS_CompaniaBAL();
                        c_cia_bal.ConnectionString = ebookConnectionString;
                        CLS_CompaniaInfo cia_info = c_cia_bal.GetCompaniaInfo();

                        string rfc = cia_info?.Rfc;

                        CLS_Bitacora_Info BitacoraDetail = new CLS_Bitacora_Info
                        {
                            GroupName = "Detalle",
                            ExecutionDate = DateTime.Now,
                            ScheduledTaskKey = scheduledTaskKey,
                            ExecutionKey = CurrentExecutionKey,
                            IdProject = project.Id,
                            Description = $"Cuadrar Periodos Faltantes - [{project.Id} - {project.Name} - {rfc}]",
                        };

                        // Needs the daily squares detail for the same project with Success true;
                        // without one, the project is skipped with a message and its Success is
                        // left unset.
                        var dailySquaringHeaderInfo = dailySquaringExecution.Detalles.Find(x => x.IdProject == project.Id && x.Success);

                        if (dailySquaringHeaderInfo == null)
                        {
                            BitacoraDetail.Message = $"Ocurrió un error en el calculo del cuadre diario del proyecto, por lo que no se puede ejecutar este proceso.";
                            BitacoraHeader.Detalles.Add(BitacoraDetail);
                            continue;
                        }

                        var webScraping = new CLS_PhpWebScraping_BAL(project.Id, ebookConnectionString, "");

                        var cuadresDiariosBAL = new CLS_CuadresDiariosBAL(ebookConnectionString);
                        var cfdisFaltantesBAL = new CLS_CFDIsFaltantesBAL(ebookConnectionString);

                        DateTime startDate = new DateTime(now1.Year, now1.Month, 1, 0, 0, 0);
                        // Same window as the daily squares: the 1st of the month at 00:00:00
                        // through yesterday at 23:59:59.
                        DateTime endDate = now1.Date.AddSeconds(-1);

                        var dailySquaringList = cuadresDiariosBAL.GetDailySquaringsByDates(startDate, endDate);

                        // No daily squares rows for the window counts as success, since there is
                        // nothing to fill.
                        if (!dailySquaringList.Any())
                        {
                            BitacoraDetail.Success = true;
                            BitacoraDetail.Message = $"Sin registros en el book {cuadresDiariosBAL.BookName}";
                            BitacoraHeader.Detalles.Add(BitacoraDetail);
                            continue;
                        }


                        var hasError = false;

                        // The period counts as complete only when every row has Estatus 1.
                        // Otherwise only rows with Estatus 0 are processed, so rows with any other
                        // value are left alone.
                        if (dailySquaringList.Count == dailySquaringList.Where(x => x.Estatus == 1).Count())
                        {
                            BitacoraDetail.Message = $"Periodo completo, no se genero ningun documento programado";
                        }
                        else
                        {
                            foreach (var dailySquaringInfo in dailySquaringList.FindAll(x => x.Estatus == 0))
                            {
                                try
                                {
                                    DateTime fechaInicial = dailySquaringInfo.Fecha;
                                    // Covers one calendar day when Fecha is at midnight: a Fecha
                                    // of the 5th at 00:00 gives the 5th at 00:00:00 through the
                                    // 5th at 23:59:59.
                                    DateTime fechaFinal = fechaInicial.AddDays(1).AddSeconds(-1);

                                    var invoices = cfdisFaltantesBAL.GetMissingUUIDs(fechaInicial, fechaFinal);

                                    // A day with no missing UUIDs triggers no download and no
                                    // document, and is not an error.
                                    if (!invoices.Any())
                                    {
                                        continue;
                                    }

                                    // A single invoice with a Ubicacion other than 1 makes this
                                    // false, which switches the day from a metadata download by
                                    // UUID to an XML download over the date range, or to a CD_CFDI
                                    // document instead of CD_METADATOS.
                                    bool stockAvailable = invoices.Count == invoices.Where(x => x.Ubicacion == 1).Count(); // 1 = stock, 2 = sat

                                    List<string> emited = new List<string>();

                                    List<string> received = new List<string>();

                                    int uuidsCount = 0;

                                    // The size of the gap comes from the difference counters on
                                    // the daily row, not from the number of UUIDs found. For Ambos
                                    // with 3 emitted and 4 received differences, uuidsCount is 7.
                                    // Any other TipoComprobantesFaltantes leaves it at 0, so
                                    // nothing is done for that day.
                                    switch (dailySquaringInfo.TipoComprobantesFaltantes)
                                    {
                                        case eMissingInvoiceType.Emitidos:

                                            uuidsCount = dailySquaringInfo.DiferenciaEmitidasMetaVsCFDI;

                                            invoices.FindAll(x => x.TipoComprobante == eInvoiceType.Emitidos).ForEach(x =>
                                            {
                                                emited.Add(x.UUID);
                                            });

                                            break;
                                        case eMissingInvoiceType.Recibidos:

                                            uuidsCount = dailySquaringInfo.DiferenciaRecibidasMetaVsCFDI;

                                            invoices.FindAll(x => x.TipoComprobante == eInvoiceType.Recibidos).ForEach(x =>
                                            {
                                                received.Add(x.UUID);
                                            });

                                            break;
                                        case eMissingInvoiceType.Ambos:

                                            uuidsCount = dailySquaringInfo.DiferenciaEmitidasMetaVsCFDI + dailySquaringInfo.DiferenciaRecibidasMetaVsCFDI;

                                            invoices.FindAll(x => x.TipoComprobante == eInvoiceType.Emitidos).ForEach(x =>
                                            {
                                                emited.Add(x.UUID);
                                            });

                                            invoices.FindAll(x => x.TipoComprobante == eInvoiceType.Recibidos).ForEach(x =>
                                            {
                                                received.Add(x.UUID);
                                            });

                                            break;
                                    }

                                    if (uuidsCount > 0)
                                    {
                                        // The scraping control record for the project supplies
                                        // TotalDownloaded, the running count checked against the
                                        // limit below.
                                        var scrapingInfo = scrapingBAL.GetCurrentEntityObject(project.Id);

                                        // Worked example: with a limit of 10000, TotalDownloaded
                                        // at 9995 and uuidsCount at 7, the total is 10002, so the
                                        // day becomes a scheduled document; a uuidsCount of 1500
                                        // also does, whatever the total.
                                        if (uuidsCount <= 1000 && (scrapingInfo.TotalDownloaded + uuidsCount) <= invoiceLimit)
                                        {
                                            // Each branch downloads only the UUID lists that
                                            // belong to the missing type, so an empty list is
                                            // never fetched for a type the row does not report.
                                            if (stockAvailable)
                                            {
                                                switch (dailySquaringInfo.TipoComprobantesFaltantes)
                                                {
                                                    case eMissingInvoiceType.Emitidos:
                                                        webScraping.DownloadAndImportMetadataByUUIDs(emited, InvoiceType.Emited);
                                                        break;
                                                    case eMissingInvoiceType.Recibidos:
                                                        webScraping.DownloadAndImportMetadataByUUIDs(received, InvoiceType.Received);
                                                        break;
                                                    case eMissingInvoiceType.Ambos:
                                                        webScraping.DownloadAndImportMetadataByUUIDs(emited, InvoiceType.Emited);
                                                        webScraping.DownloadAndImportMetadataByUUIDs(received, InvoiceType.Received);
                                                        break;
                                                }
                                            }
                                            else
                                            {
                                                switch (dailySquaringInfo.TipoComprobantesFaltantes)
                                                {
                                                    case eMissingInvoiceType.Emitidos:
                                                        webScraping.DownloadAndImportXmlByUUIDs(emited, fechaInicial, fechaFinal, InvoiceType.Emited, false);
                                                        break;
                                                    case eMissingInvoiceType.Recibidos:
                                                        webScraping.DownloadAndImportXmlByUUIDs(received, fechaInicial, fechaFinal, InvoiceType.Received, false);
                                                        break;
                                                    case eMissingInvoiceType.Ambos:
                                                        webScraping.DownloadAndImportXmlByUUIDs(emited, fechaInicial, fechaFinal, InvoiceType.Emited, false);
                                                        webScraping.DownloadAndImportXmlByUUIDs(received, fechaInicial, fechaFinal, InvoiceType.Received, false);
                                                        break;
                                                }
                                            }

                                            //actualizar el cuadre diario
                                            var msgCuadresDiariosMVSCFDIs = cuadresDiariosBAL.ImportarCuadresDiariosMetadatosVsCFDIs(fechaInicial, fechaFinal, rfc, ebookConnectionString, project.Id);

                                            //actualizar los faltantes
                                            var msgCFDIsFaltantes = cfdisFaltantesBAL.ImportarCFDIsFaltantes(fechaInicial, fechaFinal, rfc, ebookConnectionString, project.Id);

                                            // After the download, the same day is squared again
                                            // and its missing records rebuilt; a non-blank message
                                            // from either step marks the project as having errors.
                                            if (!string.IsNullOrWhiteSpace(msgCuadresDiariosMVSCFDIs) || !string.IsNullOrWhiteSpace(msgCFDIsFaltantes))
                                            {
                                                hasError = true;
                                            }
                                        }
                                        else
                                        {
                                            // The document key depends on stockAvailable, and
                                            // SaveDownloadFields gets the same flag, so the
                                            // document and its fields always agree on CD_METADATOS
                                            // or CD_CFDI.
                                            var schedulingDocument = GenerateDocument(project, stockAvailable);

                                            // The id returned by the save is stored before the
                                            // fields are written, because the fields refer to the
                                            // document by that id.
                                            schedulingDocument.Id = documentBAL.SaveSchedulingDocument(schedulingDocument);

                                            SaveDownloadFields(schedulingDocument.Id, fechaInicial, fechaFinal, stockAvailable);
                                        }
                                    }

                                }
                                catch (Exception)
                                {
                                    // An exception on one day marks the project as failed but does
                                    // not stop the remaining days.
                                    hasError = true;
                                }
                            }

                            BitacoraDetail.Message = hasError ? "Se presentaron uno o varios errores durante el proceso" : "Proceso completado correctamente";
                        }

                        // When the period was already complete, hasError stays false and the
                        // project counts as successful.
                        BitacoraDetail.Success = !hasError;
                        BitacoraHeader.Detalles.Add(BitacoraDetail);
                    }
                }
                catch (Exception ex)
                {
                    processFailed = true;
                    BitacoraHeader.Message = ex.Message;
                }
                finally
                {
                    // Unlike PerformDailySquares, this method writes no execution file; only the
                    // header's Success and Message reflect the outcome.
                    BitacoraHeader.Success = !processFailed && BitacoraHeader.Detalles.Count == BitacoraHeader.Detalles.Where(x => x.Success == true).Count();
                    CLS_Bitacora_BAL.Save(BitacoraHeader);
                }

                return BitacoraHeader;
            }
            catch (Exception ex)
            {
                throw;
            }
        }

        /// <summary>
        /// Builds, but does not save, a one-time manual scheduled download for a single project. It
        /// is set to start 30 minutes from now, with both the document and its one company marked
        /// TOSTART. metadataDocument picks the key: true gives CD_METADATOS and false gives
        /// CD_CFDI. The RFC is read from the project's own company record through its eBook
        /// connection.
        /// </summary>
        private CLS_SchedulingDocument_Info GenerateDocument(Project project, bool metadataDocument)
        {
            var rfc = new CLS_CompaniaBAL() { ConnectionString = project.EbookConnectionString }.GetCompaniaInfo().Rfc;
            var info = new CLS_SchedulingDocument_Info
            {
                Automatic = false,
                Manual = true,
                DocumentKey = $"{(metadataDocument ? "CD_METADATOS" : "CD_CFDI")}",
                ExecutionDate = Funciones.GetDateTimeNow().AddMinutes(30),
                ExecutionType = eExecutionType.UNICA,
                Status = eStatus.TOSTART,
                Companies = new List<CLS_SchedulingCompanies_Info>
                {
                    new CLS_SchedulingCompanies_Info
                    {
                        CompanyId = project.Id,
                        Company = project.Name,
                        Status = eStatus.TOSTART,
                        Rfc = rfc
                    }
                }
            };

            return info;
        }

        /// <summary>
        /// Saves the date range and document type for a scheduled document whose id has already
        /// been assigned by the save in PerformFillMissingPeriods. TipoDocumento is built with the
        /// same expression as DocumentKey in GenerateDocument, so passing the same flag keeps the
        /// two matching.
        /// </summary>
        private void SaveDownloadFields(int documentId, DateTime startDate, DateTime endDate, bool metadataDocument)
        {
            var info = new CLS_DownloadCenterTemplateFields_Info
            {
                FechaInicial = startDate,
                FechaFinal = endDate,
                IdDocumentoProgramado = documentId,
                TipoDocumento = $"{(metadataDocument ? "CD_METADATOS" : "CD_CFDI")}",
            };

            var balFields = new CLS_DownloadCenterTemplateFields_BAL("");

            balFields.Save(info);
        }

        /// <summary>
        /// Downloads and applies the automatic download parameters through the web service, logging
        /// one header and, on success, one detail. If the download throws, the header is saved with
        /// an empty detail list and the attempt counter rises by one. The header is saved before
        /// the call and again in the finally block, alongside the execution file.
        /// </summary>
        public CLS_Bitacora_Info PerformDownloadParametersByWS(CLS_Task_Info ScheduledTaskInfo, CLS_Execution_Info ExecutionInfo)
        {
            try
            {
                ExecutionBal = new CLS_Execution_BAL();

                CLS_Bitacora_Info BitacoraHeader = new CLS_Bitacora_Info
                {
                    GroupName = "Encabezado",
                    ExecutionDate = DateTime.Now,
                    ScheduledTaskKey = ScheduledTaskInfo.Key,
                    ExecutionKey = CurrentExecutionKey,
                    Description = "Descarga de parametros por WS",
                    IdProject = Convert.ToInt32(CONFIG.ProjectCode),
                };

                CLS_Bitacora_BAL.Save(BitacoraHeader);

                try
                {

                    BitacoraHeader.Detalles = new List<CLS_Bitacora_Info>();

                    // The business object receives its data access object directly through the
                    // constructor.
                    CLS_AutomaticDownloadParams_BAL automaticDownloadParamsBAL = new CLS_AutomaticDownloadParams_BAL(new CLS_AutomaticDownloadParams_DAL());

                    automaticDownloadParamsBAL.downloadAndUpdateParametersByWS();

                    CLS_Bitacora_Info BitacoraDetail = new CLS_Bitacora_Info
                    {
                        GroupName = "Detalle",
                        ExecutionDate = DateTime.Now,
                        ScheduledTaskKey = ScheduledTaskInfo.Key,
                        ExecutionKey = CurrentExecutionKey,
                        IdProject = Convert.ToInt32(CONFIG.ProjectCode),
                        Description = "Descarga de parametros por WS",
                    };
                   
                    // Added only after the download returns without an exception, so an empty
                    // detail list on a saved header marks a failed run.
                    BitacoraHeader.Detalles.Add(BitacoraDetail);
                }
                catch (Exception ex)
                {
                    // Raises the counter by one; the exception text is not recorded on the header.
                    ExecutionInfo.CurrentAttempt = ++ExecutionInfo.CurrentAttempt;
                }
                finally
                {
                    CLS_Bitacora_BAL.Save(BitacoraHeader);
                    ExecutionBal.SaveFile(ExecutionInfo);
                }

                return BitacoraHeader;
            }
            catch (Exception ex)
            {
                // Only failures before the inner try get here, such as a non-numeric
                // CONFIG.ProjectCode or an error from the first header save, and they are rethrown
                // unchanged.
                throw;
            }
        }
        #endregion

    }
}
