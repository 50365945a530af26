/*
 * Handles historical download-center requests for one company. For a user request on a document
 * processed as HISTORICO, it looks up the matching records in the central and project databases
 * and gets the period's missing issued or received invoices. It then downloads them by UUID,
 * completes the request when none are missing, or leaves it in Procesando. Both copies get the
 * same status and are saved. If the user request is a completed scheduled one, the daily
 * metadata-vs-CFDI squaring and the missing-CFDI list are then re-imported for the period. The
 * class also keeps per-instance BAL helpers and working lists, plus two equality comparers keyed
 * on IdInterno ignoring case.
 */
using HtmlAgilityPack;
using Ionic.Zip;
using Microsoft.Win32.TaskScheduler;
using ReaderCFDI;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using static LORVAVEX.EVRERA.GLOBAL;
using SATDownloaderCore;
using SATProcessCore.BusinessLayer.DownloadCenter;
using SATProcessCore.BusinessLayer.MissingInvoices;
using SATProcessCore.BusinessLayer.SATProcess;
using SATProcessCore.BusinessLayer.Service;
using SATProcessCore.BusinessLayer.WebScraping;
using SATProcessCore.DataLayer;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;
using static SATProcessCore.EntityObjects.Enums.SolicitudSAT;
using SATProcessCore.EntityObjects.Historics;
using SATProcessCore.EntityObjects.MissingInvoices;
using SATProcessCore.EntityObjects.SATProcess;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Net.Mail;
using System.Threading.Tasks;
using System.Web;
using System.Web.Services.Protocols;
using System.Windows.Forms;
using System.Xml.XPath;
using Task = System.Threading.Tasks.Task;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public partial class CLS_MonitorSolicitudesSat_BAL
    {
        /// <summary>
        /// BAL para el control de las solicitudes de descarga pendientes.
        /// </summary>
        private CLS_SolicitudesPendientes_BAL _SolicitudesPendientes = new CLS_SolicitudesPendientes_BAL();

        /// <summary>
        /// BAL para el control de las descargas pendientes.
        /// </summary>
        private CLS_DescargasPendientes_BAL _DescargasPendientes = new CLS_DescargasPendientes_BAL();

        /// <summary>
        /// BAL para el control de las extracciones pendientes.
        /// </summary>
        private CLS_ExtraccionesPendientes_BAL _ExtraccionesPendientes = new CLS_ExtraccionesPendientes_BAL();

        /// <summary>
        /// BAL para el control de las importaciones pendientes.
        /// </summary>
        private CLS_ImportacionesPendientes_BAL _ImportacionesPendientes = new CLS_ImportacionesPendientes_BAL();

        /// <summary>
        /// Lista temporal de las solicitudes del SAT
        /// </summary>
        private List<CLS_SolicitudInfo> TempSolicitudes = new List<CLS_SolicitudInfo>();

        /// <summary>
		/// Lista de comporbantes para descargar Metadatos
		/// </summary>
		private List<CLS_SolicitudUsuario_Info> ListDescargaMetadatos = new List<CLS_SolicitudUsuario_Info>();

        List<CLS_SolicitudUsuario_Info> MetadataUserRequests = new List<CLS_SolicitudUsuario_Info>();

        /// <summary>
        /// Tiempo de espera, (aqui se procesan las solicitudes del sat)
        /// </summary>
        int TiempoEspera = 5000;

        /// <summary>
        /// Cadena de conexion general
        /// </summary>
        string ConneccionCentral = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;

        /// <summary>
        /// BAL para el control de la linea de produccion
        /// </summary>
        private ServerZeroCore.BusinessLayer.CLS_Execution_BAL ExecutionBal = new ServerZeroCore.BusinessLayer.CLS_Execution_BAL();

        /// <summary>
        /// BAL para la verificacion de los recursos del sistema
        /// </summary>
        private SATProcessCore.BusinessLayer.SystemResources.CLS_CustomVerifyResources Verify = new SATProcessCore.BusinessLayer.SystemResources.CLS_CustomVerifyResources();

        /// <summary>
        /// Interval of minutes for sending process errors to the UPDATER.
        /// </summary>
        private Int32 StatSendErrorsInterval = 10;

        /// <summary>
        /// List of analysis to be sent to the UPDATER.
        /// </summary>
        private List<CLS_Analysis_Info> AnalysisList = new List<CLS_Analysis_Info>();

        private List<CLS_SolicitudInfo> SolicitudesSat = new List<CLS_SolicitudInfo>();

        /// <summary>
        /// Runs only for documents processed as HISTORICO. Errors are handled in two tiers. A
        /// negative missing-invoice total is an integrity error that is rethrown to the caller. Any
        /// other exception in the method, from the lookups or the saves, is caught and dropped. If
        /// it happens before the saves, nothing is saved for that request.
        /// </summary>
        private void ValidateHistoricalUserRequests(SATProcessCore.BusinessLayer.Service.ProjectSettings projectSettings, SATProcessCore.EntityObjects.DownloadCenter.CLS_SchedulingDocument_Info currentDocument, CLS_SolicitudUsuario_Info userRequest)
        {
            // Set just before the integrity exception is thrown, so the outer catch can tell that
            // case apart from every other failure.
            Boolean isCriticalError = false;
            try
            {
                if (currentDocument.ProcessAs != SATProcessCore.EntityObjects.Enums.DownloadCenter.eProcessAs.HISTORICO)
                    return;

                // A negative count from GetTotalMissingInvoices is read as an inconsistent period
                // in the database; zero or more lets processing go on.
                if (projectSettings.VerificacionCFDIBAL.GetTotalMissingInvoices(userRequest) < 0)
                {
                    isCriticalError = true;
                    throw new Exception("Error de integridad, revise el periodo abarcado en db.");
                }

                // Both lookups use the same filter (document id, invoice type, start and end
                // date), so each finds this request's copy in its own database.
                var companyRequest = projectSettings.CentralSolicitudUsuario_BAL.GetUserRequestsByFilter(currentDocument.Id, userRequest.TipoComprobante, userRequest.FechaInicial, userRequest.FechaFinal);
                var projectRequest = projectSettings.ProjectSolicitudUsuario_BAL.GetUserRequestsByFilter(currentDocument.Id, userRequest.TipoComprobante, userRequest.FechaInicial, userRequest.FechaFinal);

                // Si no existe la solicitud en ambas bases de datos se aborta el proceso
                if (companyRequest == null && projectRequest == null)
                    return;

                // A copy missing from one database stands in for the found one in memory, but is
                // saved only to the database that holds it.
                bool saveCompanyRequest = companyRequest != null;
                bool saveProjectRequest = projectRequest != null;
                companyRequest = companyRequest ?? projectRequest;
                projectRequest = projectRequest ?? companyRequest;

                // After the fallback above, companyRequest is never null here, so the log can
                // always be written against it.
                SaveLog(companyRequest, SATProcessCore.EntityObjects.Enums.DownloadCenter.eLogType.Information, "Procesando Solicitud", $"La solicitud de {userRequest.TipoComprobante} se ha iniciado [Web Service]", true);

                // Only the document's first company supplies the RFC. It drives the
                // missing-invoice lookup and the emisor/receptor fields of the SAT request built
                // below.
                var companyRfc = currentDocument.Companies.FirstOrDefault().Rfc;

                var missingInvoicesBal = new SATProcessCore.BusinessLayer.MissingInvoices.CLS_MissingInvoices_BAL(projectSettings.EbookConnectionString);
                List<SATProcessCore.EntityObjects.MissingInvoices.CLS_MissingInvoice_Info> missingInvoices = null;
                // Emitidos requests look up missing issued invoices; every other type looks up
                // received ones. Both lookups are limited to the request's date range and the
                // company RFC.
                if (userRequest.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos)
                {
                    missingInvoices = missingInvoicesBal.GetMissingIssuedInvoices(userRequest.FechaInicial, userRequest.FechaFinal, companyRfc);
                }
                else
                {
                    missingInvoices = missingInvoicesBal.GetMissingReceivedInvoices(userRequest.FechaInicial, userRequest.FechaFinal, companyRfc);
                }

                // isTimeOut is true only for Recibidos requests with at least one missing invoice,
                // all of them with Status false. For example, 3 received invoices all false give
                // true, 3 with one true give false, and any Emitidos request gives false.
                var isTimeOut = missingInvoices.Any() && missingInvoices.Count == missingInvoices.Count(x => !x.Status) && userRequest.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos;

                // Si hay comprobantes faltantes e intenta descargarlos por web service los descarga si son menos de N UUIDS y no hubo timeout, en caso contrario se completa la solicitud sin descargarlos.
                if (missingInvoices.Any() && missingInvoices.Count <= 100 || isTimeOut)
                {
                    // Reached because && binds tighter than ||. There is at least one missing
                    // invoice and either at most 100 of them, or isTimeOut holds. For example, 80
                    // missing of either type come here, and so do 250 received ones with every
                    // Status false. 250 issued ones fall through to the Procesando branch.
                    try
                    {
                        var bal = new SATProcessCore.BusinessLayer.WebScraping.CLS_PhpWebScraping_BAL(projectSettings.ProjectId, projectSettings.EbookConnectionString,"");
                        var missingUUIDs = new List<string>();
                        missingInvoices.ForEach(x => missingUUIDs.Add(x.UUID));
                        // All missing UUIDs go in one call with the request's date range. Emitidos
                        // maps to Emited and every other type to Received.
                        var invoiceType = userRequest.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType.Emited : SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType.Received;
                        bal.DownloadAndImportXmlByUUIDs(missingUUIDs, userRequest.FechaInicial, userRequest.FechaFinal, invoiceType, false);

                        // These completion fields are set only after DownloadAndImportXmlByUUIDs
                        // returns; if it throws, the catch below marks Detenido and they stay as
                        // they were.
                        companyRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                        companyRequest.CheckSolicitudesSAT = true;
                        companyRequest.CheckCFDI = true;
                        companyRequest.PorcentajeDescarga = 100;
                        companyRequest.TotalComprobantes = userRequest.TotalComprobantes;
                        // The count is the number of UUIDs passed to the download, not a figure
                        // returned by it.
                        companyRequest.Mensaje = $"Se descargaron {missingUUIDs.Count} CFDIs faltantes";

                        projectRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                        projectRequest.CheckSolicitudesSAT = true;
                        projectRequest.CheckCFDI = true;
                        projectRequest.PorcentajeDescarga = 100;
                        projectRequest.TotalComprobantes = userRequest.TotalComprobantes;
                        projectRequest.Mensaje = $"Se descargaron {missingUUIDs.Count} CFDIs faltantes";

                        // A SAT request is created already finished (Status.Finalizado, code 5000,
                        // ByWebScraping and SplitByMetadata set) and linked to the user request
                        // through IdInterno. Emitidos fills RFCEmisor, Recibidos fills
                        // RFCReceptor, and the other field stays empty.
                        var solicitud = new CLS_SolicitudInfo
                        {
                            IdSolicitud = Guid.NewGuid().ToString(),
                            IdSolicitudUsuario = companyRequest.IdInterno,
                            FechaSolicitud = SATProcessCore.Global.Funciones.GetDateTimeNow(),
                            FechaInicial = userRequest.FechaInicial,
                            FechaFinal = userRequest.FechaFinal,
                            RFCSolicitante = companyRfc,
                            RFCEmisor = userRequest.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? companyRfc : "",
                            RFCReceptor = userRequest.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos ? companyRfc : "",
                            TipoSolicitud = "CFDI",
                            SplitByMetadata = true,
                            ByWebScraping = true,
                            EstatusAuditaNET = Status.Finalizado,
                            NumeroCFDIs = userRequest.TotalComprobantes,
                            ProjectId = userRequest.IdProject,
                            CodEstatus = "5000",
                            Mensaje = "Solicitud finalizada"
                        };
                        // If this save throws, the catch below still turns both copies to Detenido
                        // with the exception message, while the completion flags set above remain
                        // on them.
                        projectSettings.Solicitud_BAL.Save(solicitud);
                        SaveLog(companyRequest, SATProcessCore.EntityObjects.Enums.DownloadCenter.eLogType.Information, "Procesando Solicitud", $"La solicitud de {userRequest.TipoComprobante} se ha completado [Web Service]", true);
                    }
                    catch (Exception ex)
                    {
                        // Failures inside the download branch end here instead of in the outer
                        // catch, so control goes on to the saves below with Detenido and the
                        // exception text.
                        companyRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                        companyRequest.Mensaje = ex.Message;

                        projectRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                        projectRequest.Mensaje = ex.Message;

                        SaveLog(companyRequest, SATProcessCore.EntityObjects.Enums.DownloadCenter.eLogType.Error, "Deteniendo Solicitud", $"La solicitud de {userRequest.TipoComprobante} se ha detenido [Web Service]", false);
                    }
                }
                else if (!missingInvoices.Any())
                {
                    // Si no hay comprobantes faltantes se completan las solicitudes y se registra un mensaje informativo, por tanto no se entabla comunicación con el SAT.
                    companyRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                    // No SAT request record is created in this branch. TotalComprobantes is copied
                    // from userRequest, as in the download branch.
                    companyRequest.CheckSolicitudesSAT = true;
                    companyRequest.CheckCFDI = true;
                    companyRequest.PorcentajeDescarga = 100;
                    companyRequest.Mensaje = $"No se encontraron comprobantes faltantes en el periodo";
                    companyRequest.TotalComprobantes = userRequest.TotalComprobantes;

                    projectRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                    projectRequest.CheckSolicitudesSAT = true;
                    projectRequest.CheckCFDI = true;
                    projectRequest.PorcentajeDescarga = 100;
                    projectRequest.Mensaje = $"No se encontraron comprobantes faltantes en el periodo";
                    projectRequest.TotalComprobantes = userRequest.TotalComprobantes;

                    SaveLog(companyRequest, SATProcessCore.EntityObjects.Enums.DownloadCenter.eLogType.Information, "Procesando Solicitud", $"La solicitud de {userRequest.TipoComprobante} se ha completado [Web Service]", true);
                }
                else
                {
                    // Reached only with more than 100 missing invoices and isTimeOut false, e.g.
                    // 150 issued ones. Only the status moves to Procesando; no log is written and
                    // no completion flags are set.
                    companyRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                    projectRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                }

                // Each existing copy is saved in every branch, including after a failed download, so
                // the central and project databases keep the same status and message.
                if (saveCompanyRequest)
                    projectSettings.CentralSolicitudUsuario_BAL.Save(companyRequest);
                if (saveProjectRequest)
                    projectSettings.ProjectSolicitudUsuario_BAL.Save(projectRequest);

                // The squaring step reads userRequest, not the two copies whose status was set
                // above. It acts only if userRequest itself is already Completado, scheduled and
                // has a positive ScheduledDocumentID.
                ExecuteDailySquaringByInvoiceType(userRequest, projectSettings);
            }
            catch (Exception ex)
            {
                // Only the integrity error leaves the method; every other exception ends here
                // without a log.
                if (isCriticalError)
                {
                    throw ex;
                }
            }
        }

        /// <summary>
        /// Re-imports, for one invoice type and the request's period, the daily squaring of
        /// metadata against CFDIs and then the missing-CFDI list in the project's ebook database.
        /// It acts only for completed scheduled requests whose scheduling document exists and is
        /// HISTORICO. Any exception is dropped, so a failure here never reaches
        /// ValidateHistoricalUserRequests.
        /// </summary>
        private void ExecuteDailySquaringByInvoiceType(CLS_SolicitudUsuario_Info userRequest, SATProcessCore.BusinessLayer.Service.ProjectSettings projectSettings)
        {
            if (!userRequest.IsScheduled ||
                userRequest.ScheduledDocumentID <= 0 ||
                userRequest.EstatusSolicitud != CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado)
                return;

            try
            {
                // The scheduling document is reloaded by the request's ScheduledDocumentID rather
                // than taken from the caller, so its existence and ProcessAs are checked again
                // here.
                var standarScheduledDocument = new SATProcessCore.BusinessLayer.DownloadCenter.CLS_StandardSchedulingDocument(new CLS_SchedulingDocument_BAL(""), new CLS_SchedulingCompanies_BAL(""), "");
                var scheduledDocument = standarScheduledDocument.GetScheduledDocument(userRequest.ScheduledDocumentID);

                if (scheduledDocument == null || scheduledDocument.ProcessAs != SATProcessCore.EntityObjects.Enums.DownloadCenter.eProcessAs.HISTORICO)
                {
                    return;
                }

                // The RFC comes from the document company whose CompanyId equals the project id.
                // If none matches, the resulting exception lands in the empty catch and nothing is
                // imported.
                var companyRfc = scheduledDocument.Companies.Find(x => x.CompanyId == projectSettings.ProjectId).Rfc;
                // Emitidos maps to eInvoiceType.Emitidos; any other type is treated as Recibidos.
                var invoiceType = userRequest.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? SATProcessCore.EntityObjects.SATProcess.eInvoiceType.Emitidos : SATProcessCore.EntityObjects.SATProcess.eInvoiceType.Recibidos;
                var squaringBal = new SATProcessCore.BusinessLayer.SATProcess.CLS_CuadresDiariosBAL(projectSettings.EbookConnectionString);
                var invoiceDifferencesBal = new SATProcessCore.BusinessLayer.SATProcess.CLS_CFDIsFaltantesBAL(projectSettings.EbookConnectionString);

                // The squaring import runs first. If it throws, the missing-CFDI import is skipped
                // too.
                squaringBal.ImportarCuadresDiariosMetadatosVsCFDIsPorTipoComprobante(userRequest.FechaInicial, userRequest.FechaFinal, companyRfc, invoiceType, 0);
                invoiceDifferencesBal.ImportarCFDIsFaltantesPorTipoComprobante(userRequest.FechaInicial, userRequest.FechaFinal, companyRfc, invoiceType, 0);
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Treats user requests as equal when their IdInterno values match after ToLower, so "ABC"
        /// and "abc" are equal and hash alike; a null IdInterno makes Equals and GetHashCode throw.
        /// </summary>
        private class UserRequestComparer : IEqualityComparer<CLS_SolicitudUsuario_Info>
        {
            public bool Equals(CLS_SolicitudUsuario_Info x, CLS_SolicitudUsuario_Info y)
            {
                return x.IdInterno.ToLower() == y.IdInterno.ToLower();
            }
            public int GetHashCode(CLS_SolicitudUsuario_Info obj)
            {
                return obj.IdInterno.ToLower().GetHashCode();
            }
        }

        /// <summary>
        /// Compares user requests by id and status, but makes a pair unequal when it is judged
        /// expired. That judgement is reached by reading the project's SAT requests inside Equals,
        /// so each comparison can query the database.
        /// </summary>
        private class UserRequestFlagsComparer : IEqualityComparer<CLS_SolicitudUsuario_Info>
        {
            public bool Equals(CLS_SolicitudUsuario_Info x, CLS_SolicitudUsuario_Info y)
            {
                var isExpired = false;
                // The expiry lookups run only when both requests share a status and both have
                // CheckSolicitudesSAT set. Otherwise isExpired stays false and only id and status
                // decide.
                if (x.EstatusSolicitud == y.EstatusSolicitud && x.CheckSolicitudesSAT && y.CheckSolicitudesSAT)
                {
                    // Project settings come from the global monitored-projects collection keyed by
                    // x's IdProject; y's project is not consulted.
                    var projectBAL = SATProcessCore.Global.CLS_ServiceSettings.ProjectsMonitored[x.IdProject];

                    if (x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido &&
                        y.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido)
                    {
                        var solicitudes = projectBAL.Solicitud_BAL.GetAllSATRequestsByIDRequest(x.IdInterno);

                        // With both Detenido, the pair is expired if x's IdInterno has at least
                        // one SAT request and every one of them is Finalizado.
                        if (solicitudes.Any() && solicitudes.Count == solicitudes.Count(z => z.EstatusAuditaNET == Status.Finalizado))
                        {
                            isExpired = true;
                        }
                        else
                        {
                            // Otherwise only CFDI-type requests count, with the type compared
                            // upper-cased. The pair is expired when there is at least one and each
                            // is in a stopped, split, expired or failed status. For example,
                            // Detenido, Expirada and DescargaFallida give true; one Finalizado
                            // among them gives false.
                            var btoSolicitudes = projectBAL.Solicitud_BAL.GetRequestsInfoByIDRequest(x.IdInterno).FindAll(z => z.TipoSolicitud.ToUpper() == "CFDI");
                            var estatusSolicitudes = btoSolicitudes.FindAll(z => z.EstatusAuditaNET == Status.Detenido | z.EstatusAuditaNET == Status.Dividida | z.EstatusAuditaNET == Status.Expirada | z.EstatusAuditaNET == Status.DescargaFallida | z.EstatusAuditaNET == Status.ExtraccionFallida | z.EstatusAuditaNET == Status.ImportacionFallida | z.EstatusAuditaNET == Status.ErrorInterno);
                            isExpired = btoSolicitudes.Any() && estatusSolicitudes.Any() && btoSolicitudes.Count == estatusSolicitudes.Count;
                        }
                    }
                    else
                    {
                        // For any other shared status, expired means at least one request exists
                        // and all of them are Expirada.
                        var solicitudes = projectBAL.Solicitud_BAL.GetRequestsInfoByIDRequest(x.IdInterno);

                        if (solicitudes.Any() && solicitudes.Count == solicitudes.Count(z => z.EstatusAuditaNET == Status.Expirada))
                        {
                            isExpired = true;
                        }
                        else
                        {
                            // With no requests at all, the pair is expired unless the shared
                            // status is Completado. The statuses are equal here, so the check on y
                            // adds no case.
                            isExpired = !solicitudes.Any() && x.EstatusSolicitud != CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado && !(y.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado);
                        }
                    }
                }
                // Equality needs the same id ignoring case, the same status and no expiry. Two
                // identical Detenido copies whose SAT requests are all Finalizado therefore
                // compare unequal.
                return x.IdInterno.ToLower() == y.IdInterno.ToLower() && x.EstatusSolicitud == y.EstatusSolicitud && !isExpired;
            }

            /// <summary>
            /// Hashing uses only the lower-cased id, which every equal pair shares. Requests
            /// differing in status or expiry share a bucket and are separated by Equals.
            /// </summary>
            public int GetHashCode(CLS_SolicitudUsuario_Info obj)
            {
                return obj.IdInterno.ToLower().GetHashCode();
            }
        }
    }
}
