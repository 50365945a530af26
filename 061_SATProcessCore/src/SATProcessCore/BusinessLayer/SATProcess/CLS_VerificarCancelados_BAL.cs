/*
 * Finds SAT invoices that were canceled and records that in the database, either on a weekly
 * schedule per project or on demand. VerificarMetadatosCancelados takes the projects the service
 * user can access and checks a weekly task record for each one. When a project is due, it marks
 * the record as executing and starts SolicitarMetadatosCancelados on a long-running task. That
 * method, like the on-demand RequestCanceledMetadata, cuts a date range with Funciones.SplitDate
 * and calls VerificarCancelados for emitted and then received invoices in each cut, then writes a
 * bitacora entry. ActualizarCanceladosByMetadatos separately flags header rows from a table of
 * canceled metadata.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using ConnectorSATCore.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.EntityObjects.SATWSProcess;
using CLS_Bitacora = LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora;

namespace SATProcessCore.BusinessLayer.SATProcess
{
    public class CLS_VerificarCancelados_BAL
    {
        /// <summary>
        /// Built in the constructor with the same connection string; here it is only used to look
        /// up the header table name.
        /// </summary>
        CLS_MAESTRA MaestraDAL;

        private string ConnectionString { get; set; }

        public CLS_VerificarCancelados_BAL(string ConnectionString = "")
        {
            // A null, empty or whitespace argument falls back to the system connection string from
            // CONFIG.
            if (string.IsNullOrWhiteSpace(ConnectionString))
                this.ConnectionString = CONFIG.SystemConnectionString;
            else
                this.ConnectionString = ConnectionString;
            this.MaestraDAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
        }

        /// <summary>
        /// Runs one UPDATE per canceled row, each on its own and outside any transaction, so rows
        /// updated before a failure stay updated; the exception is rethrown to the caller.
        /// </summary>
        public void ActualizarCanceladosByMetadatos(CLS_SolicitudInfo solicitud)
        {
            try
            {
                CLS_MetadatosSAT_BAL Bal = new CLS_MetadatosSAT_BAL(ConnectionString);
                string TableSAT = MaestraDAL.GetHeaderTableName("gMaestraSAT");
                DateTime startDate = solicitud.FechaInicial;
                DateTime endDate = solicitud.FechaFinal;
                SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType invoiceType = solicitud.InvoiceType;
                // The RFC filter is the emitter for emitted invoices and the receiver for every
                // other type.
                string rfcEmisorOrigen = solicitud.InvoiceType == SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType.Emited ? solicitud.RFCEmisor : solicitud.RFCReceptor;
                // Read once before the loop, so every row updated in this call gets the same
                // FHA_CAMBIO value.
                DateTime currentDate = DateTime.Now;
                DataTable canceled = Bal.GetCanceled(startDate, endDate, invoiceType, rfcEmisorOrigen);

                StringBuilder query = new StringBuilder();
                string FechaCancelacion = "FechaCancelacion";
                string UUID = "UUID";

                foreach (DataRow row in canceled.Rows)
                {
                    // The builder is reused for each row, so it must be cleared or earlier
                    // statements would run again.
                    query.Clear();
                    string value_fechaCancelacion = string.Empty;
                    // A DBNull cancellation date becomes the unquoted SQL keyword NULL; any other
                    // value becomes a quoted 'yyyy-MM-dd HH:mm:ss' literal.
                    if (row[FechaCancelacion] != DBNull.Value)
                    {
                        DateTime fechaCancelacion = Convert.ToDateTime(row[FechaCancelacion].ToString());
                        value_fechaCancelacion = string.Format("'{0:yyyy-MM-dd HH:mm:ss}'", fechaCancelacion);
                    }
                    else
                        value_fechaCancelacion = "NULL";

                    query.AppendLine("UPDATE " + TableSAT);
                    query.AppendLine("SET CanceladoSAT = 1");
                    // Null initials become an empty string, and single quotes are doubled so the
                    // value stays inside its SQL string literal.
                    query.AppendLine(", ULTIMOUSR = '" + (gUsuario.Iniciales ?? string.Empty).Replace("'", "''") + "'");
                    query.AppendLine(string.Format(", FHA_CAMBIO = '{0:yyyy-MM-dd HH:mm:ss}'", currentDate));
                    query.AppendLine(", FechaCancelacionSAT = " + value_fechaCancelacion);
                    // The UUID gets the same quote doubling before it is matched against UUIDSAT.
                    query.AppendLine(string.Format("WHERE UUIDSAT = '{0}'", Convert.ToString(row[UUID]).Replace("'", "''")));
                    // Only rows whose NUM_DOC is greater than zero are updated.
                    query.AppendLine("AND NUM_DOC > 0");

                    SqlHelper.ExecuteNonQuery(query.ToString(), this.ConnectionString);
                }
            }
            catch (Exception)
            {
            	throw;
            }
        }

        /// <summary>
        /// Calls the scheduled overload with a fixed execution time whose time of day is 02:00.
        /// </summary>
        public void VerificarMetadatosCancelados(CancellationTokenSource MonitoringTokenSource)
        {
            DateTime executionTime = new DateTime(2000, 1, 1, 2, 0, 0);
            VerificarMetadatosCancelados(MonitoringTokenSource, executionTime);
        }

        public void VerificarMetadatosCancelados(CancellationTokenSource MonitoringTokenSource, DateTime time)
        {
            try
            {
                // The project list comes from the permission source in the service settings,
                // filtered by the service user's initials.
                ProjectPermission projectAccess = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance(Global.CLS_ServiceSettings.SourcePermissions).GetByUserInitials(Global.CLS_ServiceSettings.ServiceUserInitials);
                CLS_Execution_BAL exec_bal = new CLS_Execution_BAL();

                foreach (Project iproject in projectAccess.Projects)
                {
                    // Each project has its own try, so an error on one project is logged and the
                    // loop moves on to the next.
                    try
                    {
                        // Projects with an Id of zero or less are skipped.
                        if (iproject.Id > 0)
                        {
                            CLS_Execution_Info exec_info = new CLS_Execution_Info();
                            CLS_ScheduledTask_Info task_info = new CLS_ScheduledTask_Info();
                            // Each project gets its own weekly schedule record, for example
                            // "CANCELADOS_7" for project 7.
                            task_info.Key = string.Format("CANCELADOS_{0}", iproject.Id);
                            task_info.Periodicity = ServerZeroCore.Global.Enumeradores.ePeriodicidad.Semanal;
                            task_info.Time = time;

                            exec_info = exec_bal.IsTimeToExecuteTask(task_info);
                            // Skips the project when no record comes back, when it is not yet due,
                            // or when an earlier run is still marked as executing.
                            if (exec_info == null || !exec_info.IsTimeToExecute || exec_info.Executing)
                                continue;

                            // The record is saved as executing before the task starts, so a later
                            // pass skips this project while the run is in progress.
                            exec_info.LastExecution = DateTime.Now;
                            exec_info.Executing = true;
                            exec_bal.SaveFile(exec_info);
                            // The continuation runs only if the task is canceled before its
                            // delegate starts. In that case the finally block of
                            // SolicitarMetadatosCancelados never runs, so the continuation clears
                            // the Executing flag itself. Any other ending is handled by that
                            // finally block.
                            Task.Factory.StartNew(() => SolicitarMetadatosCancelados(iproject, exec_bal, exec_info), MonitoringTokenSource.Token, TaskCreationOptions.LongRunning, TaskScheduler.Default)
                                .ContinueWith(t => { try { exec_info.Executing = false; exec_bal.SaveFile(exec_info); } catch { } }, CancellationToken.None, TaskContinuationOptions.OnlyOnCanceled, TaskScheduler.Default);
                        }
                    }
                    catch (Exception ex)
                    {
                        Global.Funciones.Log("Verificación de cancelados: " + ex.Message, EventLogEntryType.Error, 0);
                    }
                }
            }
            catch (Exception ex)
            {
                Global.Funciones.Log("VerificarMetadatosCancelados: " + ex.Message, EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Búsqueda de metadatos cancelados 1 año atrás
        /// </summary>
        private void SolicitarMetadatosCancelados(Project project, CLS_Execution_BAL exec_bal, CLS_Execution_Info exec_info)
        {
            // Declared before the try so the finally block can log the range even when the try
            // fails early. endDate always holds a value, so endDate.Value does not throw.
            DateTime startDate = DateTime.MinValue;
            DateTime? endDate = DateTime.MinValue;

            try
            {
                Funciones.eSplitDateMode splitMode = Funciones.eSplitDateMode.Months;
                DateTime currentDate = DateTime.Now;
                startDate = new DateTime(currentDate.Year, 1, 1);
                // The range starts on January 1 of the current year, or of the previous year when
                // run from January to April. A run in March covers about fourteen months, while a
                // run in May covers about five.
                if (currentDate.Month <= 4)
                    startDate = startDate.AddYears(-1);
                endDate = currentDate;

                DataTable spliter = Funciones.SplitDate(startDate, endDate.Value, 100, splitMode);

                // The cuts are processed from the last row of the split table to the first.
                for (int i = spliter.Rows.Count - 1; i >= 0; i--)
                {
                    DataRow dr = spliter.Rows[i];
                    DateTime start_date = Convert.ToDateTime(dr["cut_ini"]);
                    DateTime end_date = Convert.ToDateTime(dr["cut_fin"]);

                    // Emitted and received checks each have their own try, so a failure in one
                    // does not skip the other or the remaining cuts.
                    try
                    {
                        VerificarCancelados(project, start_date, end_date, CLS_SatCfdiDiarioInfo.Tipo.Emitidos);
                    }
                    catch (Exception ex)
                    {
                        Global.Funciones.Log($"Verificar Emitidos Cancelados: ProjectId={project.Id}, ProjectName={project.Name}, FechaInicial={start_date}, FechaFinal={end_date}, Error={ex.Message}", EventLogEntryType.Error, 0);
                    }

                    try
                    {
                        VerificarCancelados(project, start_date, end_date, CLS_SatCfdiDiarioInfo.Tipo.Recibidos);
                    }
                    catch (Exception ex)
                    {
                        Global.Funciones.Log($"Verificar Recibidos Cancelados: ProjectId={project.Id}, ProjectName={project.Name}, FechaInicial={start_date}, FechaFinal={end_date}, Error={ex.Message}", EventLogEntryType.Error, 0);
                    }
                }
            }
            catch (Exception ex)
            {
                Global.Funciones.Log("SolicitarMetadatosCancelados: " + ex.Message, EventLogEntryType.Error, 0);
            }
            finally
            {
                // Always clears the executing flag, ignoring any error from saving it, and then
                // writes the bitacora entry for the whole range.
                try
                {
                    exec_info.Executing = false;
                    exec_bal.SaveFile(exec_info);
                }
                catch { }

                SaveExecutionInBitacora(project, startDate, endDate.Value);
            }
        }

        /// <summary>
        /// On-demand version that reports to the callback. It sends CONTROLS false at the start,
        /// SHOWLOADING before each step and FINISHED or ERROR at the end. CONTROLS true is always
        /// sent last from the finally block.
        /// </summary>
        public void RequestCanceledMetadata(List<Project> projects, DateTime startDate, DateTime endDate, CLS_BackgroundCallBack callBack)
        {
            DateTime start_date = startDate, end_date = endDate;
            // Holds the last project reached, and only that project is written to the bitacora.
            // With an empty list it stays null, and SaveExecutionInBitacora then logs the error
            // from reading project.Id.
            Project currentProject = null;
            try
            {
                callBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CONTROLS", BoolValue = false });
                callBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgGral = "Verificando Cancelados", MssgDet = "Iniciando proceso" });

                Funciones.eSplitDateMode splitMode = Funciones.eSplitDateMode.Months;
                // The date range is split once, and the same cuts are reused for every project.
                DataTable spliter = Funciones.SplitDate(start_date, end_date, 100, splitMode);

                foreach (Project project in projects)
                {
                    currentProject = project;
                    for (int i = spliter.Rows.Count - 1; i >= 0; i--)
                    {
                        DataRow dr = spliter.Rows[i];
                        DateTime startDate2 = Convert.ToDateTime(dr["cut_ini"]);
                        DateTime endDate2 = Convert.ToDateTime(dr["cut_fin"]);

                        try
                        {
                            callBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgGral = "Verificando emitidos cancelados", MssgDet = "Fechas: " + startDate2.ToShortDateString() + " - " + endDate2.ToShortDateString() });
                            VerificarCancelados(project, startDate2, endDate2, CLS_SatCfdiDiarioInfo.Tipo.Emitidos);
                        }
                        catch (Exception ex)
                        {
                            // Errors for a single cut are logged under a category name and do not
                            // stop the loop, so the run can still report FINISHED.
                            Global.Funciones.Log($"Verificar Emitidos Cancelados: ProjectId={project.Id}, ProjectName={project.Name}, FechaInicial={startDate2}, FechaFinal={endDate2}, Error={ex.Message}", "VerifyEmitedMetadata");
                        }

                        try
                        {
                            callBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING", MssgGral = "Verificando recibidos cancelados", MssgDet = "Fechas: " + startDate2.ToShortDateString() + " - " + endDate2.ToShortDateString() });
                            VerificarCancelados(project, startDate2, endDate2, CLS_SatCfdiDiarioInfo.Tipo.Recibidos);
                        }
                        catch (Exception ex)
                        {
                            Global.Funciones.Log($"Verificar Recibidos Cancelados: ProjectId={project.Id}, ProjectName={project.Name}, FechaInicial={startDate2}, FechaFinal={endDate2}, Error={ex.Message}", "VerifyReceivedMetadata");
                        }
                    }
                }

                callBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", MssgGral = "Proceso finalizado correctamente." });
            }
            catch (Exception ex)
            {
                Global.Funciones.Log("RequestCanceledMetadata: " + ex.Message, "RequestCanceledMetadata");
                callBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = ex.Message });
            }
            finally
            {
                callBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CONTROLS", BoolValue = true });
                SaveExecutionInBitacora(currentProject, start_date, end_date);
            }
        }

        /// <summary>
        /// Builds the metadata analyzer against the project's eBook database, with log output under
        /// CANCELADOS.{Id} for the given range and invoice type.
        /// </summary>
        private void VerificarCancelados(Project project, DateTime InitialDate, DateTime FinalDate, CLS_SatCfdiDiarioInfo.Tipo TipoComprobante)
        {
            CLS_AnalisisMetadatos AuditaCore = new CLS_AnalisisMetadatos(project.EbookConnectionString)
            {
                ConnectionString = project.EbookConnectionString,
                ExecutionPath = AppDomain.CurrentDomain.BaseDirectory,
                LogSubdir = $"CANCELADOS.{project.Id}",
                InitialDate = InitialDate,
                FinalDate = FinalDate,
                Tipo = TipoComprobante
            };

            // The identifier returned here is passed to VerificacionCancelados, so StartProcess
            // must run first.
            string IdentificadorUnico = AuditaCore.StartProcess(ConnectorSATCore.EntityObjects.Enumeradores.Estado_Comprobante.Vigente, false);
            // Emitidos maps to Emited, and any other type maps to Received.
            SolicitudSAT.InvoiceType invoiceType = TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos ? SolicitudSAT.InvoiceType.Emited : SolicitudSAT.InvoiceType.Received;

            AuditaCore.VerificacionCancelados(project, invoiceType, IdentificadorUnico);
        }

        /// <summary>
        /// Writes a VerificacionCanceladosSAT bitacora entry for the current user, with both dates
        /// in yyyy-MM-dd HH:mm:ss format. Errors are logged and not thrown, so the finally blocks
        /// that call this method cannot fail because of it.
        /// </summary>
        private void SaveExecutionInBitacora(Project project, DateTime start_date, DateTime end_date)
        {
            try
            {
                StringBuilder str_bit = new StringBuilder();
                str_bit.Append($"Se ejecutó la verificación de cancelados de forma autompatica: " +
                    $"ProjectId={project.Id}, ProjectName={project.Name}, " +
                    $"FechaInicial={start_date.ToString("yyyy-MM-dd HH:mm:ss")}, FechaFinal={end_date.ToString("yyyy-MM-dd HH:mm:ss")}");
                (new CLS_Bitacora()).PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.VerificacionCanceladosSAT, str_bit.ToString(), "VerificacionCanceladosAuto");
            }
            catch (Exception ex)
            {
                Global.Funciones.Log("SaveExecutionInBitacora: " + ex.Message, EventLogEntryType.Error, 0);
            }
        }
    }
}
