/*
 * Reconciles user requests between a central store and a per-project store, then prunes in-memory
 * work queues before processing. Reconciliation runs two mirrored passes over entries that have no
 * match on the other side under UserRequestFlagsComparer. Each such request is re-read from both
 * stores. When the two statuses agree, the request may be marked Completado in both stores;
 * otherwise the copy with the older LastStatusUpdate is corrected from the newer one. Each pass
 * ends with a five-second pause. Pruning walks the download, extraction and import queues:
 * requests a stage is actively working on leave _SolicitudesPendientes, and idle finished or
 * failed entries leave the stage queue.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.EntityObjects.Enums;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using SATProcessCore.BusinessLayer.Service;
using System.Threading;
using Status = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public partial class CLS_MonitorSolicitudesSat_BAL
    {
        #region Miembros
        #region Metodos
        /// <summary>
        /// Both lists are loaded once and reused by both passes, so status changes the first pass
        /// writes into them are present when the second pass computes its difference.
        /// verifyComplete is only forwarded to CompleteScheduledUserRequest. The two Sleep calls
        /// block the calling thread for at least ten seconds in total.
        /// </summary>
        private void VerificateUserRequestsAndSatRequestsStatus(ProjectSettings project, bool verifyComplete = false)
        {
            /*CentralSolicitudes*/
            List<CLS_SolicitudUsuario_Info> centralUserRequest = project.CentralSolicitudUsuario_BAL.GetAllUserRequestWithoutCompleted(project.ProjectId);
            /*ProjectSolicitudes*/
            List<CLS_SolicitudUsuario_Info> projectUserRequest = project.ProjectSolicitudUsuario_BAL.GetAllUserRequestWithoutCompleted(0);


            // Keeps central entries for which UserRequestFlagsComparer finds no match among the
            // project entries; only those are examined in this pass. The query is an identity
            // projection, so the result is just the filtered central list.
            List<CLS_SolicitudUsuario_Info> requestCheckedCenter = (from x in centralUserRequest
                                                                    select x).Except(projectUserRequest, new UserRequestFlagsComparer()).ToList();
            foreach (CLS_SolicitudUsuario_Info centralRequest in requestCheckedCenter)
            {
                // The project record is re-read from its store by IdInterno rather than taken from
                // the list. If the project store has no record, there is nothing to reconcile and
                // the request is skipped.
                CLS_SolicitudUsuario_Info projectRequest = project.ProjectSolicitudUsuario_BAL.GetEntityObjectByIdInterno(centralRequest.IdInterno);
                if (projectRequest == null)
                {
                    continue;
                }
                // Three views of one request are kept. centralRequestFound and projectRequestFound
                // are the entries inside the loaded lists, matched case-insensitively on
                // IdInterno. completeCentralRequest is a fresh read from the central store, used
                // for the decision and for saving.
                CLS_SolicitudUsuario_Info centralRequestFound = centralUserRequest.Find(x => x.IdInterno.Equals(centralRequest.IdInterno, StringComparison.OrdinalIgnoreCase));
                CLS_SolicitudUsuario_Info completeCentralRequest = project.CentralSolicitudUsuario_BAL.GetEntityObjectByIdInterno(centralRequest.IdInterno);
                CLS_SolicitudUsuario_Info projectRequestFound = projectUserRequest.Find(x => x.IdInterno.Equals(centralRequest.IdInterno, StringComparison.OrdinalIgnoreCase));
                //**Comprobar que el estatus sea el mismo
                if (completeCentralRequest.EstatusSolicitud.Equals(projectRequest.EstatusSolicitud))
                {
                    bool completeUserRequest = false;
                    // For Detenido or EnEspera, completion depends on the request kind. Any other
                    // shared status falls to the else branch, which completes only when no SAT
                    // requests exist for this IdInterno.
                    if (completeCentralRequest.EstatusSolicitud.Equals(CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido)
                        || completeCentralRequest.EstatusSolicitud.Equals(CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera))
                    {
                        // Non-check requests delegate the decision. The scheduled routine is used
                        // only when both the central and the project copies are flagged
                        // IsScheduled; a mismatch in that flag uses the plain routine.
                        if (!completeCentralRequest.IsACheck)
                        {
                            if (completeCentralRequest.IsScheduled && projectRequest.IsScheduled)
                            {
                                completeUserRequest = this.CompleteScheduledUserRequest(completeCentralRequest, project, verifyComplete); ;
                            }
                            else
                            {
                                completeUserRequest = this.CompleteUserRequest(completeCentralRequest, project);
                            }
                        }
                        else
                        {
                            // A check request counts as complete once Solicitud_BAL returns no SAT
                            // requests for this IdInterno and neither copy is already Completado.
                            // Example: zero SAT requests and both copies EnEspera gives true.
                            if (!project.Solicitud_BAL.GetRequestsInfoByIDRequest(centralRequest.IdInterno).Any()
                                 && !completeCentralRequest.EstatusSolicitud.Equals(CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado)
                                 && !projectRequest.EstatusSolicitud.Equals(CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado))
                            {
                                completeUserRequest = true;
                            }
                        }
                    }
                    else
                    {

                        // Same test as for check requests, applied to every status other than
                        // Detenido and EnEspera.
                        if (!project.Solicitud_BAL.GetRequestsInfoByIDRequest(centralRequest.IdInterno).Any()
                            && !completeCentralRequest.EstatusSolicitud.Equals(CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado)
                            && !projectRequest.EstatusSolicitud.Equals(CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado))
                        {
                            completeUserRequest = true;
                        }

                    }

                    // Both store records and both list entries are set to Completado, but Mensaje
                    // is cleared on the store records only. The list entries are updated too
                    // because the second pass reuses those lists.
                    if (completeUserRequest)
                    {
                        //**Cambiar los estatus
                        completeCentralRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                        completeCentralRequest.Mensaje = string.Empty;

                        projectRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                        projectRequest.Mensaje = string.Empty;

                        projectRequestFound.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;

                        centralRequestFound.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;

                        // Each store saves its own record, then the central record is also passed
                        // to SaveSolicitudUsuario. All saves follow the four status assignments,
                        // so the persisted records already carry Completado.
                        project.CentralSolicitudUsuario_BAL.Save(completeCentralRequest);
                        project.ProjectSolicitudUsuario_BAL.Save(projectRequest);

                        project.CentralSolicitudUsuario_BAL.SaveSolicitudUsuario(completeCentralRequest);

                        // Historical follow-up runs only when both copies are flagged IsAHistoric;
                        // one flag alone does nothing.
                        if (completeCentralRequest.IsAHistoric && projectRequest.IsAHistoric)
                        {
                            FinishHistoricalUserRequests(project, completeCentralRequest);
                        }

                        // A scheduled child with a non-blank ParentUserRequest looks up its parent
                        // in the central store and hands it to CompleteParentRequest. A parent id
                        // with no central record is ignored.
                        if(completeCentralRequest.IsScheduled && !string.IsNullOrWhiteSpace(completeCentralRequest.ParentUserRequest))
                        {
                            var parentRequest = project.CentralSolicitudUsuario_BAL.GetEntityObjectByIdInterno(completeCentralRequest.ParentUserRequest);
                            if(parentRequest != null)
                            {
                                CompleteParentRequest(parentRequest);
                            }
                        }
                    }
                }
                else
                {
                    #region Correccion de Solicitides
                    // The statuses differ, so the copy with the newer LastStatusUpdate wins and
                    // the other is rewritten through its own store. Ties favour central. With
                    // central stamped T+5 and project T, or both at T, the project copy is
                    // corrected; with project at T+5 and central at T, the central copy is. The
                    // final argument is true only when the central copy is the one corrected.
                    if (completeCentralRequest.LastStatusUpdate >= projectRequest.LastStatusUpdate)
                    {
                        // *** Correccion de la Solicitud en el Projecto
                        this.CorrectUserRequest(projectRequest, completeCentralRequest, project.ProjectSolicitudUsuario_BAL, false);
                    }
                    else
                    {
                        // *** Correccion de la Solicitud en la Central
                        this.CorrectUserRequest(completeCentralRequest, projectRequest, project.CentralSolicitudUsuario_BAL, true);
                    }
                    #endregion
                }
            }
            // Pauses the calling thread five seconds before the mirror pass starts.
            Thread.Sleep(5000);

            #region Actualizar la solicitud de usuario en los proyectos
            // Mirror pass: keeps project entries with no comparer match among the central entries.
            // It runs after the first pass, on the same list objects that pass may have modified.
            List<CLS_SolicitudUsuario_Info> requestCheckedProject = (from x in projectUserRequest
                                                                     select x).Except(centralUserRequest, new UserRequestFlagsComparer()).ToList();
            foreach (CLS_SolicitudUsuario_Info projectRequest in requestCheckedProject)
            {
                // The central record is re-read by IdInterno, and the request is skipped when
                // central has none. This mirrors the first pass with the roles swapped.
                CLS_SolicitudUsuario_Info centralRequest = project.CentralSolicitudUsuario_BAL.GetEntityObjectByIdInterno(projectRequest.IdInterno);
                if (centralRequest == null)
                {
                    continue;
                }
                CLS_SolicitudUsuario_Info projectRequestFound = projectUserRequest.Find(x => x.IdInterno.Equals(projectRequest.IdInterno, StringComparison.OrdinalIgnoreCase));
                // Here centralRequest is already the fresh central read and completeProjectRequest
                // the fresh project read; these two drive the decision and the saves.
                CLS_SolicitudUsuario_Info completeProjectRequest = project.ProjectSolicitudUsuario_BAL.GetEntityObjectByIdInterno(projectRequest.IdInterno);
                CLS_SolicitudUsuario_Info centralRequestFound = centralUserRequest.Find(x => x.IdInterno.Equals(projectRequest.IdInterno, StringComparison.OrdinalIgnoreCase));

                if (centralRequest.EstatusSolicitud.Equals(completeProjectRequest.EstatusSolicitud))
                {
                    bool completeUserRequest = false;
                    if (centralRequest.EstatusSolicitud.Equals(CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido)
                        || centralRequest.EstatusSolicitud.Equals(CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera))
                    {
                        if (!centralRequest.IsACheck)
                        {
                            if (centralRequest.IsScheduled && completeProjectRequest.IsScheduled)
                            {
                                // In this pass the completion routines receive the project copy,
                                // where the first pass gave them the central copy.
                                completeUserRequest = this.CompleteScheduledUserRequest(completeProjectRequest, project, verifyComplete);
                            }
                            else
                            {
                                completeUserRequest = this.CompleteUserRequest(completeProjectRequest, project);
                            }
                        }
                        else
                        {
                            if (!project.Solicitud_BAL.GetRequestsInfoByIDRequest(projectRequest.IdInterno).Any()
                                && !centralRequest.EstatusSolicitud.Equals(CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado)
                                && !completeProjectRequest.EstatusSolicitud.Equals(CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado))
                            {
                                completeUserRequest = true;
                            }
                        }
                    }
                    else
                    {
                        if (!project.Solicitud_BAL.GetRequestsInfoByIDRequest(projectRequest.IdInterno).Any()
                            && !centralRequest.EstatusSolicitud.Equals(CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado)
                            && !completeProjectRequest.EstatusSolicitud.Equals(CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado))
                        {
                            completeUserRequest = true;
                        }
                    }

                    if (completeUserRequest)
                    {
                        //**Cambiar el estatus
                        completeProjectRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                        completeProjectRequest.Mensaje = string.Empty;

                        // As in the first pass, the list entries change alongside the store
                        // records, and Mensaje is cleared only on the store records.
                        projectRequestFound.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;

                        centralRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                        centralRequest.Mensaje = string.Empty;

                        centralRequestFound.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;

                        // Saves follow the first pass's order: project store, central store, then
                        // SaveSolicitudUsuario with the central record.
                        project.ProjectSolicitudUsuario_BAL.Save(completeProjectRequest);
                        project.CentralSolicitudUsuario_BAL.Save(centralRequest);

                        project.CentralSolicitudUsuario_BAL.SaveSolicitudUsuario(centralRequest);

                        if (centralRequest.IsAHistoric && completeProjectRequest.IsAHistoric)
                        {
                            FinishHistoricalUserRequests(project, centralRequest);
                        }

                        // The scheduled flag and parent id are read from the project copy here,
                        // but the parent is still looked up in and completed from the central
                        // store.
                        if (completeProjectRequest.IsScheduled && !string.IsNullOrWhiteSpace(completeProjectRequest.ParentUserRequest))
                        {
                            var parentRequest = project.CentralSolicitudUsuario_BAL.GetEntityObjectByIdInterno(completeProjectRequest.ParentUserRequest);
                            if (parentRequest != null)
                            {
                                CompleteParentRequest(parentRequest);
                            }
                        }
                    }
                }
                else
                {
                    #region Correccion de Solicitides

                    // Same newer-wins rule as the first pass, with ties again correcting the
                    // project copy from central.
                    if (centralRequest.LastStatusUpdate >= completeProjectRequest.LastStatusUpdate)
                    {
                        // *** Correccion de la Solicitud en el Projecto
                        this.CorrectUserRequest(completeProjectRequest, centralRequest, project.ProjectSolicitudUsuario_BAL, false);
                    }
                    else
                    {
                        // *** Correccion de la Solicitud en la Central
                        this.CorrectUserRequest(centralRequest, completeProjectRequest, project.CentralSolicitudUsuario_BAL, true);
                    }
                    #endregion
                }
            }
            // Second five-second pause, after the mirror pass.
            Thread.Sleep(5000);
            #endregion
        }

        /// <summary>
        /// The three stages follow one pattern, each with its own statuses. Every query is
        /// materialised with ToList before any Remove, so no queue is modified while it is being
        /// enumerated.
        /// </summary>
        private void CheckPendientRequestsBeforeProcess()
        {
            try
            {
                #region Comprobar Descargas Pendientes

                #region Remover las Solicitudes Pendientes en Descargando que no se procesan
                // Downloads in Descargando and flagged Procesando are in progress. Their matching
                // entry (same Id and ProjectId) is taken out of _SolicitudesPendientes, while the
                // download queue entry itself stays; a download with no matching pending entry is
                // left alone.
                foreach (CLS_SolicitudInfo solicitud in (this._DescargasPendientes.GetAll().Where(x =>
                                 x.EstatusAuditaNET.Equals(Status.Descargando)
                                 && x.Procesando))
                                .ToList())
                {
                    CLS_SolicitudInfo solicitudInfo = _SolicitudesPendientes.FindByIdAndIdProject(solicitud.Id, solicitud.ProjectId);
                    if (solicitudInfo != null)
                    {
                        _SolicitudesPendientes.Remove(solicitudInfo);
                    }
                }
                #endregion

                #region Remover las Solicitudes Pendientes en Descargadas y que estan en procesando

                // Finished downloads (Descargada) that are no longer Procesando are removed from
                // the download queue itself.
                List<CLS_SolicitudInfo> descargasGrupoPendientesDescargadas = _DescargasPendientes.GetAll()
                        .Where(x => x.EstatusAuditaNET.Equals(Status.Descargada)
                             && !x.Procesando)
                        .ToList();

                if (descargasGrupoPendientesDescargadas.Count > 0)
                {
                    descargasGrupoPendientesDescargadas.ForEach(x => _DescargasPendientes.Remove(x));
                }

                #endregion

                #region Remover las Solicitudes Pendientes en Descargas Fallidas y que estan en procesando

                // Idle failed downloads are removed the same way; a failed download still flagged
                // Procesando stays queued.
                List<CLS_SolicitudInfo> descargasGrupoPendientesDescargaFallida = _DescargasPendientes.GetAll().Where(x =>
                                                        x.EstatusAuditaNET.Equals(Status.DescargaFallida)
                                                        && !x.Procesando)
                                                  .ToList();

                if (descargasGrupoPendientesDescargaFallida.Count > 0)
                {
                    descargasGrupoPendientesDescargaFallida.ForEach(x => _DescargasPendientes.Remove(x));
                }

                #endregion

                #endregion


                #region Comprobar Extracciones Pendientes

                // Extraction stage, same rule: an entry in Extrayendo and flagged Procesando
                // removes the matching pending request, keyed on Id and ProjectId.
                foreach (CLS_SolicitudInfo solicitud in (this._ExtraccionesPendientes.GetAll().Where(x =>
                                x.EstatusAuditaNET.Equals(Status.Extrayendo)
                                && x.Procesando))
                                .ToList())
                {
                    CLS_SolicitudInfo solicitudInfo = _SolicitudesPendientes.FindByIdAndIdProject(solicitud.Id, solicitud.ProjectId);
                    if (solicitudInfo != null)
                    {
                        _SolicitudesPendientes.Remove(solicitudInfo);
                    }
                }

                // Extraido and ExtraccionFallida entries that are not Procesando are dropped from
                // the extraction queue.
                List<CLS_SolicitudInfo> extraccionesGrupoPendientesExtraidas = _ExtraccionesPendientes.GetAll()
                           .Where(x => x.EstatusAuditaNET.Equals(Status.Extraido)
                                && !x.Procesando)
                           .ToList();

                if (extraccionesGrupoPendientesExtraidas.Count > 0)
                {
                    extraccionesGrupoPendientesExtraidas.ForEach(x => _ExtraccionesPendientes.Remove(x));
                }

                List<CLS_SolicitudInfo> extraccionesGrupoPendientesExtraccionesFallidas = _ExtraccionesPendientes.GetAll()
                        .Where(x => x.EstatusAuditaNET.Equals(Status.ExtraccionFallida)
                             && !x.Procesando)
                        .ToList();

                if (extraccionesGrupoPendientesExtraccionesFallidas.Count > 0)
                {
                    extraccionesGrupoPendientesExtraccionesFallidas.ForEach(x => _ExtraccionesPendientes.Remove(x));
                }

                #endregion


                #region Comprobar Importaciones Pendientes

                // Import stage: an entry in Importando and flagged Procesando removes the matching
                // pending request.
                foreach (CLS_SolicitudInfo solicitud in (this._ImportacionesPendientes.GetAll().Where(x =>
                                                            x.EstatusAuditaNET.Equals(Status.Importando)
                                                            && x.Procesando)
                                                        ).ToList())
                {
                    CLS_SolicitudInfo solicitudInfo = _SolicitudesPendientes.FindByIdAndIdProject(solicitud.Id, solicitud.ProjectId);
                    if (solicitudInfo != null)
                    {
                        _SolicitudesPendientes.Remove(solicitudInfo);
                    }
                }

                // Importada and ImportacionFallida entries with Procesando false are dropped from
                // the import queue.
                List<CLS_SolicitudInfo> importacionesGrupoPendientesImportadas = _ImportacionesPendientes.GetAll()
                        .Where(x => x.EstatusAuditaNET.Equals(Status.Importada)
                             && !x.Procesando)
                        .ToList();

                if (importacionesGrupoPendientesImportadas.Count > 0)
                {
                    importacionesGrupoPendientesImportadas.ForEach(x => _ImportacionesPendientes.Remove(x));
                }

                List<CLS_SolicitudInfo> importacionesGrupoPendientesImportacionesFallidas = _ImportacionesPendientes.GetAll()
                       .Where(x => x.EstatusAuditaNET.Equals(Status.ImportacionFallida)
                            && !x.Procesando)
                       .ToList();

                if (importacionesGrupoPendientesImportacionesFallidas.Count > 0)
                {
                    importacionesGrupoPendientesImportacionesFallidas.ForEach(x => _ImportacionesPendientes.Remove(x));
                }
                #endregion
            }
            catch (Exception)
            {

                // Rethrows unchanged with the original stack trace, so the caller sees any
                // failure. Removals made before the failure are not undone.
                throw;
            }
        }
        #endregion

        #endregion
    }
}
