/*
 * Runs one request's extraction, importation or download step as a separate process and waits for
 * it to finish. ExecuteSmart chooses the step from the request's status. Each Execute method
 * builds a parameter string and an "id|STEP" alias, then calls PerformExecuteProcess. That method
 * registers the request id with the shared socket server, starts ExecuteProcess on a background
 * thread and starts MonitoringProcess as a polling task. It then waits up to ten minutes on an
 * event that ExecuteProcess signals when it finishes. Both background paths write to the same
 * result object, and cancelling the token in the finally block ends the polling loop.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SystemProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CatalogProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.SpreadSheetGear;
using LORVAVEX.CORP.RPAs.BusinessLayer.FacElectronica;
using LORVAVEX.CORP.RPAs.BusinessLayer.SATWS;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using System;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SystemProcess.CLS_ProcessUserCatalog;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global.Enumeradores;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    class CLS_PerformAction
    {
        /// <summary>
        /// Main manual wait event for async tasks
        /// </summary>
        ManualResetEvent ManualResetEvent = new ManualResetEvent(true);
        /// <summary>
        /// Server Socket
        /// </summary>
        CLS_SocketServer Server = GeneralProperties.SocketServer;

        /// <summary>
        /// The three execution branches set and clear Procesando themselves. Only the default
        /// branch clears it here, right after Smart.Processing returns synchronously.
        /// </summary>
        public void ExecuteSmart(CLS_smartEngineBAL Smart, CLS_SolicitudInfo solicitudSat)
        {
            switch (solicitudSat.EstatusAuditaNET)
            {
                case CLS_SolicitudInfo.Estatus.Extrayendo:
                    /*Revisa si el proceso de extracción se fue a muerto o se puede actualizar con la respuesta recibida */
                    ExecuteExtraction(solicitudSat);
                    break;
                case CLS_SolicitudInfo.Estatus.Importando:
                    /*Revisa si el proceso de importacion se fue a muerto o se puede actualizar con la respuesta recibida */
                    ExecuteImportation(solicitudSat);
                    break;
                case CLS_SolicitudInfo.Estatus.EnColaDescarga:
                    /*Revisa si el proceso de descarga de archivos se fue a muerto o se puede actualizar con la respuesta recibida */
                    ExecuteDownload(solicitudSat);
                    break;
                default:
                    Smart.Processing(solicitudSat);
                    solicitudSat.Procesando = false;
                    break;
            }
        }

        /// <summary>
        /// Procesando stays true after a successful run and is cleared only on ERROR, on TIME_OUT
        /// or on an exception. An exception is rethrown as a new Exception that carries only the
        /// original message with a "ExecuteDownload: " prefix.
        /// </summary>
        public void ExecuteDownload(CLS_SolicitudInfo solicitudSat)
        {
            try
            {
                // The flag is raised before the parameter string is built, so an exception at any
                // later point reaches the catch with the flag set and clears it there.
                solicitudSat.Procesando = true;
                string parameters = string.Empty;
                // In multi-company mode the project id is appended. For request 15 in project 3
                // this gives "LORVAVEX XXXX ANDG 15 D 3". Otherwise it gives "LORVAVEX XXXX ANDG
                // 15 D " with a trailing space.
                if (Funciones.EsMultiEmpresa())
                {
                    //Lorvavex XXXX ANDG 1   | El "1" representa el ID de la solicitud que se ejecuta
                    parameters = $"LORVAVEX XXXX ANDG {solicitudSat.IdSolicitud} D {solicitudSat.ProjectId}";
                }
                else
                {
                    //Lorvavex XXXX ANDG 1   | El "1" representa el ID de la solicitud que se ejecuta
                    parameters = "LORVAVEX XXXX ANDG " + solicitudSat.IdSolicitud + " D ";
                }

                // For request 15 the alias is "15|DESCARGA". MonitoringProcess uses the id
                // together with this alias to find the launched process among the socket server's
                // connected clients.
                string alias = solicitudSat.IdSolicitud + "|DESCARGA";
                CLS_TaskResult_Info result = PerformExecuteProcess(solicitudSat.IdSolicitud,parameters, alias);
                if ((result != null && result.Status == eTaskStatus.ERROR) || result.Status == eTaskStatus.TIME_OUT)
                {
                    solicitudSat.Procesando = false;
                }
            }
            catch (Exception e)
            {
                solicitudSat.Procesando = false;
                throw new Exception("ExecuteDownload: " + e.Message);
            }
        }

        /// <summary>
        /// Works the same way as ExecuteDownload, but uses step letter "E" and the alias suffix
        /// "|EXTRACCION". Here Procesando is raised after the parameter string is built.
        /// </summary>
        public void ExecuteExtraction(CLS_SolicitudInfo solicitudSat)
        {
            try
            {
                string parameters = string.Empty;
                if (Funciones.EsMultiEmpresa())
                {
                    //Lorvavex XXXX ANDG 1   | El "1" representa el ID de la solicitud que se ejecuta
                    parameters = $"LORVAVEX XXXX ANDG {solicitudSat.IdSolicitud} E {solicitudSat.ProjectId}";
                }
                else
                {
                    //Lorvavex XXXX ANDG 1   | El "1" representa el ID de la solicitud que se ejecuta
                    parameters = "LORVAVEX XXXX ANDG " + solicitudSat.IdSolicitud + " E ";
                }
                solicitudSat.Procesando = true;
                string alias = solicitudSat.IdSolicitud + "|EXTRACCION";
                CLS_TaskResult_Info result = PerformExecuteProcess(solicitudSat.IdSolicitud, parameters, alias);
                if ((result != null && result.Status == eTaskStatus.ERROR) || result.Status == eTaskStatus.TIME_OUT)
                {
                    solicitudSat.Procesando = false;
                }
            }
            catch (Exception e)
            {
                solicitudSat.Procesando = false;
                throw new Exception("ExecuteExtraction: " + e.Message);
            }
        }

        /// <summary>
        /// Works the same way as ExecuteExtraction, but uses step letter "I" and the alias
        /// "id|IMPORTACION".
        /// </summary>
        public void ExecuteImportation(CLS_SolicitudInfo solicitudSat)
        {
            try
            {
                string parameters = string.Empty;
                if (Funciones.EsMultiEmpresa())
                {
                    //Lorvavex XXXX ANDG 1   | El "1" representa el ID de la solicitud que se ejecuta
                    parameters = $"LORVAVEX XXXX ANDG {solicitudSat.IdSolicitud} I {solicitudSat.ProjectId}";
                }
                else
                {
                    //Lorvavex XXXX ANDG 1   | El "1" representa el ID de la solicitud que se ejecuta
                    parameters = "LORVAVEX XXXX ANDG " + solicitudSat.IdSolicitud + " I ";
                }
                solicitudSat.Procesando = true;
                string alias = solicitudSat.IdSolicitud + "|IMPORTACION";
                CLS_TaskResult_Info result = PerformExecuteProcess(solicitudSat.IdSolicitud, parameters, alias);
                if ((result != null && result.Status == eTaskStatus.ERROR) || result.Status == eTaskStatus.TIME_OUT)
                {
                    solicitudSat.Procesando = false;
                }

            }
            catch (Exception e)
            {
                solicitudSat.Procesando = false;
                throw new Exception("ExecuteImportation: " + e.Message);
            }
        }

        /// <summary>
        /// The result object is shared by the worker thread, which fills in Status, Message and
        /// Data, and by this method, which marks TIME_OUT. The caller reads Status and compares it
        /// with ERROR and TIME_OUT.
        /// </summary>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_TaskResult_Info PerformExecuteProcess(string IdSolicitud,string parameters,string Alias)
        {
            CLS_TaskResult_Info result = new CLS_TaskResult_Info();

            var cancellationTokenSource = new CancellationTokenSource();

            LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response SCResponse = new LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response();

            try
            {
                if (Server != null)
                {
                    // The id is registered before the worker starts. This step is skipped when
                    // GeneralProperties provided no socket server.
                    Server.AnonymousClient_Add(IdSolicitud);
                }

                // This local event starts unsignaled and belongs to this call only. It hides the
                // class field of the same name.
                ManualResetEvent ManualResetEvent = new ManualResetEvent(false);

                CLS_BackgroundCallBack backgroundCallBack = new CLS_BackgroundCallBack();

                // ExecuteProcess runs on the thread passed to RunMethod. Whatever happens inside
                // it, its finally block sets the event.
                backgroundCallBack.RunMethod(new Thread(() =>
                {
                    ExecuteProcess(ManualResetEvent, result, parameters, IdSolicitud);

                    return;
                }));

                // MonitoringProcess returns at once because its work runs in Task.Run. The loop
                // keeps polling until the token is cancelled in the finally block below.
                MonitoringProcess(IdSolicitud, Alias, cancellationTokenSource.Token);

                // Se espera la señal con un tiempo máximo (WaitOne con tiempo de espera)
                bool timeOut = ManualResetEvent.WaitOne(600000);

                // WaitOne returns false after 600000 ms (10 minutes) without a signal. TimeOut and
                // the TIME_OUT status are then recorded and the method returns. The event is left
                // to the still running worker, which signals it later.
                if (!timeOut)
                {
                    result.TimeOut = true;

                    result.Status = eTaskStatus.TIME_OUT;
                    return result;
                }
                // The event is disposed only after it has been signaled.
                ManualResetEvent.Dispose();
                return result;
            }
            catch (Exception ex)
            {
                // Only exceptions raised on this thread land here. A TimeOut flag that was already
                // set still maps to TIME_OUT, and anything else maps to ERROR.
                result.Message = ex.Message;
                if (result.TimeOut)
                    result.Status = eTaskStatus.TIME_OUT;
                else
                    result.Status = eTaskStatus.ERROR;
                return result;
            }
            finally
            {
                // This runs on every return path, including a timeout. Monitoring therefore stops
                // even when the worker thread may still be executing.
                cancellationTokenSource.Cancel();
                cancellationTokenSource.Dispose();
            }
        }
        /// <summary>
        /// Loads the file named by the executing assembly's InternalName from the base directory
        /// and runs ExecuteOption with the id and parameters. It copies the response into a new
        /// Response and stores it as JSON in result.Data. An OK response gives status OK. A failed
        /// response, and any other exception, gives ERROR with the message.
        /// </summary>
        private void ExecuteProcess(ManualResetEvent mre, CLS_TaskResult_Info result, string Parameters,string Id)
        {
            try
            {
                System.Diagnostics.FileVersionInfo infoVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location);

                string FilePath = string.Empty;

                // When InternalName is null, the path becomes the base directory itself.
                // File.Exists returns false for a directory, so the next check throws.
                FilePath = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, infoVersion.InternalName ?? "");

                if (!System.IO.File.Exists(FilePath))
                {
                    throw new Exception("El archivo DLL especificado no existe");
                }

                if (string.IsNullOrEmpty(Parameters))
                {
                    throw new Exception("No se recibieron los parámetros para la ejecución");
                }


                CLS_AssemblyManager dllAssemblyManager = new CLS_AssemblyManager();
                PROCNASA.BusinessLayer.CLS_ServerZeroClient.Response response = null;

                // The assembly is unloaded even when LoadAssembly or ExecuteOption throws. The
                // exception then still reaches the outer catch.
                try
                {
                    dllAssemblyManager.LoadAssembly("ExecuteProcess", FilePath);
                    response = dllAssemblyManager.ExecuteOption(Id,Parameters);
                }
                finally
                {
                    dllAssemblyManager.UnloadAssembly();
                }

                if (response == null)
                {
                    throw new Exception("No se obtuvo una respuesta después de ejecutar el proceso.");
                }
                PROCNASA.BusinessLayer.CLS_ServerZeroClient.Response cLS_ServerZeroClientResponse = new PROCNASA.BusinessLayer.CLS_ServerZeroClient.Response();
                // Only the properties OK, Description and Data are copied, matched by name, and
                // every other property is ignored. If a value has a different runtime type, the
                // cast throws InvalidCastException, which ends in ERROR.
                foreach (var prop in response.GetType().GetProperties())
                {
                    var value = prop.GetValue(response);
                    switch (prop.Name)
                    {
                        case "OK":
                            cLS_ServerZeroClientResponse.OK = (bool)value;
                            break;
                        case "Description":
                            cLS_ServerZeroClientResponse.Description = (string)value;
                            break;
                        case "Data":
                            cLS_ServerZeroClientResponse.Data = (string)value;
                            break;
                        default:
                            break;
                    }
                }
                Funciones.Log("ExecuteProcess : " + cLS_ServerZeroClientResponse.Id + " | " + cLS_ServerZeroClientResponse.Description + " ", "ExecuteProcess");
                if (cLS_ServerZeroClientResponse == null)
                {
                    throw new Exception("No se obtuvo una respuesta después de ejecutar el proceso.");
                }
                // Data is serialized before OK is checked, so a failed run still leaves the
                // process's response in result.Data.
                result.Data = PROCNASA.BusinessLayer.CLS_Json.SerializeObject<PROCNASA.BusinessLayer.CLS_ServerZeroClient.Response>(cLS_ServerZeroClientResponse);

                if (cLS_ServerZeroClientResponse.OK)
                {
                    result.Message = $"DLL ejecutado: {System.IO.Path.GetFileName(FilePath)}. Resultado: {cLS_ServerZeroClientResponse.Description}";
                    result.Status = eTaskStatus.OK;
                    return;
                }

                // Throwing here sends the process's own Description into the catch, where it
                // becomes result.Message with status ERROR.
                throw new Exception(cLS_ServerZeroClientResponse.Description);
            }
            catch (Exception ex)
            {
                result.Message = ex.Message;
                result.Status = eTaskStatus.ERROR;
            }
            finally
            {
                // The event is set on every path, including failures. PerformExecuteProcess
                // therefore returns as soon as the worker ends instead of waiting out the ten
                // minutes.
                mre.Set();
            }
        }

        /// <summary>
        /// Runs a fire-and-forget task. Each round looks the process up by id and alias, sends it a
        /// GetServiceStatus request if it is found, logs the reply and sleeps five seconds. It
        /// repeats until the token is cancelled.
        /// </summary>
        private void MonitoringProcess(string ClientId, string ClientAlias, CancellationToken cancellationToken)
        {
            Task.Run(() =>
            {
                try
                {
                    while (!cancellationToken.IsCancellationRequested)
                    {
                        string ProcessResponse = string.Empty;
                        try
                        {
                            // A missing server is thrown and logged on each round rather than
                            // ending the loop.
                            if (Server == null)
                            {
                                throw new Exception("Servidor de comunicación por sockets no encontrado.");
                            }

                            // Up to 10 lookups are made back to back with no delay between them.
                            // The inner loop stops early as soon as the client is found or
                            // cancellation is requested.
                            int Wait = 10;
                            bool Continue = false;
                            while (Wait > 0 && !Continue)
                            {
                                //Si encontramos nuestro cliente en memoria cortamos la espera del ciclo.
                                Continue = Server.ConnectedClientBal.FindClientContains(ClientId, ClientAlias) != null;

                                //si se solicitó la cancelacion rompemos el ciclo y el while.
                                if (Continue || cancellationToken.IsCancellationRequested)
                                {
                                    break;
                                }
                                Wait--;
                            }

                            //si se solicitó la cancelacion rompemos el ciclo del while

                            if (cancellationToken.IsCancellationRequested)
                            {
                                break;
                            }

                            PROCNASA.BusinessLayer.CLS_ServerZeroClient.Response SCResponse = null;

                            //Si encontramos nuestro cliente solicitamos al proceso una respuesta e informamos en ProcessResponse
                            if (Continue)
                            {
                                PROCNASA.BusinessLayer.CLS_ServerZeroClient.Request SCRequest = new PROCNASA.BusinessLayer.CLS_ServerZeroClient.Request()
                                {
                                    ResquestType = PROCNASA.BusinessLayer.CLS_ServerZeroClient.eRequestType.GetServiceStatus,
                                    RequestDate = DateTime.Now,
                                    Description = "AuditaNetService está solicitando el estatus de la aplicación."
                                };

                                // The request is sent only when the client was found. Otherwise
                                // SCResponse stays null.
                                SCResponse = Server.SendRequest(ClientId, ClientAlias, SCRequest);
                            }

                            // The message tells the two null cases apart: the client was found but
                            // did not answer, or the client was never found.
                            if (SCResponse == null)
                            {
                                if (Continue)
                                    ProcessResponse = "No se logró obtener una respuesta del proceso.";
                                else
                                    ProcessResponse = "No se pudo obtener retroalimentación del proceso.";
                            }
                            else ProcessResponse = SCResponse.Description;

                            Funciones.Log($"RESPUESTA MONITOR: {ClientAlias} | {Continue} |{ProcessResponse} | {SCResponse?.Id}", "Monitor_Response");
                        }
                        catch (Exception ex)
                        {
                            Funciones.Log(ex.Message, System.Diagnostics.EventLogEntryType.Error);
                            ProcessResponse = ex.Message;
                        }
                        finally
                        {
                            // The sleep follows every round, including failed ones. Cancellation
                            // is therefore noticed within about five seconds plus the time of any
                            // pending request.
                            System.Threading.Thread.Sleep(5000);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Only exceptions raised outside the per-round try block reach here. Logging
                    // them ends the task.
                    Funciones.Log($"MonitoringProcess: {ex.Message}", System.Diagnostics.EventLogEntryType.Error);
                }

            });
        }
    }
}
