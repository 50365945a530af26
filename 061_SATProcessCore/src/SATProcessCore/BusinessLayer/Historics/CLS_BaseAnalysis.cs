/*
 * Reconciles, month by month, the SAT metadata for a historic project against the invoices stored
 * in its eBook database, and records the outcome. StartAnalysis builds or reuses the list of
 * months, passes each unfinished month to ProcessDateRange, marks the analysis solved when every
 * month is Done, and then writes an execution summary. Each month moves forward through three
 * flags: DownloadedMetadata, then Updated, then Downloaded. Metadata is downloaded, daily counts
 * are compared, missing UUIDs become incidents, and those incidents are fetched one by one or
 * through a bulk request. All data access goes through the shared _HistoricProcesses_BAL, and a
 * month is saved after each stage so a later run can resume where it stopped.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Threading;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global.Authorization;
using SATProcessCore.BusinessLayer.Configuration.Historics;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.BusinessLayer.Service;
using SATProcessCore.EntityObjects;
using SATProcessCore.EntityObjects.Configuration.Historics;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Enums.Historics;
using static SATProcessCore.EntityObjects.Enums.SolicitudSAT;
using SATProcessCore.EntityObjects.Historics;
using static LORVAVEX.EVRERA.GLOBAL;

namespace SATProcessCore.BusinessLayer.Historics
{
    /// <summary>
    /// Base for historic analyses. Its virtual steps (range generation, per-month processing,
    /// incident search, download and summary) can be overridden, and the private helpers keep the
    /// fixed month workflow.
    /// </summary>
    public abstract class CLS_BaseAnalysis
    {
        /// <summary>
        /// Supplies every BAL and project setting used here: the log, analysis, detail, incident
        /// and metadata stores, plus HistoricProject and CurrentProject.
        /// </summary>
        protected CLS_HistoricProcesses_BAL _HistoricProcesses_BAL;
        /// <summary>
        /// When true, GetIncidents returns the incidents already stored for the month instead of
        /// computing them from missing UUIDs.
        /// </summary>
        public bool FindIncidents { get; set; }

        public CLS_BaseAnalysis(CLS_HistoricProcesses_BAL historicProcesses_BAL)
        {
            _HistoricProcesses_BAL = historicProcesses_BAL;
        }

        /// <summary>
        /// Errors raised inside a month are caught by ProcessDateRange, so one failing month does
        /// not stop the loop. Only errors outside the months reach this method's catch.
        /// </summary>
        public void StartAnalysis(CLS_Analysis_Info analysis)
        {
            // Reuses the log of an earlier run of this analysis when one exists. A new log is
            // built only when the lookup returns a null object.
            CLS_AnalysisLog_Info log = _HistoricProcesses_BAL.LogBAL.GetEntityObjectByAnalysisID(analysis.ID);
            try
            {
                if (log.IsNullObject)
                {
                    log = new CLS_AnalysisLog_Info
                    {
                        AnalysisID = analysis.ID,
                        RegisterDate = DateTime.SpecifyKind(DateTime.Now, DateTimeKind.Utc),
                        StartDate = DateTime.SpecifyKind(DateTime.Now, DateTimeKind.Utc)
                    };
                }
                log.ProcessStep = "Generando Detalles";
                // Returns the stored months when the analysis already has details. Otherwise it
                // generates one WaitingFor detail per month of the configured range.
                analysis.Details = GetRangeDateToAnalyze(analysis);

                // Stores the analysis with its month list before any month is processed, so the
                // list is saved even if processing is interrupted.
                SaveAnalysis(analysis);

                log.ProcessStep = "Procesando Detalles";
                foreach (var detail in analysis.Details)
                {
                    // Stopped and Done months are skipped, so rerunning an analysis resumes the
                    // months still waiting, failing, part-way through or Processed.
                    if (detail.Step != eHistoricStep.Stopped && detail.Step != eHistoricStep.Done)
                    {
                        ProcessDateRange(detail);
                    }
                }

                if (_HistoricProcesses_BAL.HistoricProject.ImportIncidents)
                {
                    // In ImportIncidents mode, replaces the in-memory analysis with the stored
                    // one, so the Done check below and the final save use the stored details.
                    analysis = _HistoricProcesses_BAL.AnalysisBAL.GetEntityObject(analysis.ID);
                }

                // Solved is set only when every month is Done. An empty Details list also passes,
                // because 0 equals 0.
                if (analysis.Details.Count == analysis.Details.Count(x => x.Step == eHistoricStep.Done))
                {
                    analysis.Solved = true;
                    analysis.Result = "OK";
                }

                log.ProcessStep = "Guardado de Resumen";
                // Runs before the finally block saves this analysis, so the Solved and Result
                // values set above have not yet been stored when the summary reads the analyses.
                SaveAnalysisSummary(analysis.ExecutionID);

                log.ProcessStep = "Proceso Finalizado";
                log.EndDate = DateTime.SpecifyKind(DateTime.Now, DateTimeKind.Utc);
            }
            catch (Exception e)
            {
                // Errors are recorded in the log and not rethrown. The finally block still saves
                // the analysis and the log.
                log.ProcessStep = "Error no controlado";
                log.Message = e.Message;
            }
            finally
            {
                SaveAnalysis(analysis);
                _HistoricProcesses_BAL.LogBAL.Save(log);
            }
        }

        private void SaveAnalysis(CLS_Analysis_Info analysis)
        {
            try
            {
                _HistoricProcesses_BAL.AnalysisBAL.SaveAnalysisWithDetail(analysis);
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Advances one month as far as it can. Each stage is gated by a flag that persists, so a
        /// rerun skips finished stages. Every exit, including the early returns and thrown errors,
        /// runs the finally block that saves the month with its incidents.
        /// </summary>
        protected virtual void ProcessDateRange(CLS_AnalysisDetail_Info detail)
        {
            try
            {
                // The start time is stamped only on the first run of the month and kept on later
                // runs.
                if (detail.StartDate == DateTime.MinValue)
                {
                    detail.StartDate = DateTime.SpecifyKind(DateTime.Now, DateTimeKind.Utc);
                }

                if (!detail.DownloadedMetadata)
                {
                    detail.Step = eHistoricStep.DownloadingMetadata;
                    DownloadMetadata(detail);

                    // If either metadata download failed, the month goes back to WaitingFor. The
                    // throw ends processing here, and the catch below keeps the message so the
                    // next run retries the download.
                    if (!detail.DownloadedMetadata)
                    {
                        detail.Step = eHistoricStep.WaitingFor;
                        throw new Exception("No se completó la descarga de los metadatos, intente de nuevo.");
                    }
                    _HistoricProcesses_BAL.AnalysisDetailBAL.Save(detail);
                }

                // Computes the daily SAT versus database counts once. Updated stays true
                // afterwards, so later runs do not recount.
                if (detail.DownloadedMetadata && !detail.Updated)
                {
                    detail.Step = eHistoricStep.CalculatingDifferences;
                    UpdateDetail(detail);
                    _HistoricProcesses_BAL.AnalysisDetailBAL.Save(detail);
                }

                if (detail.Updated)
                {
                    // More stored invoices than SAT metadata, for example Metadata 10 and Invoices
                    // 12, stops the month. StartAnalysis never reprocesses Stopped months.
                    if (detail.Metadata < detail.Invoices)
                    {
                        detail.Step = eHistoricStep.Stopped;
                        throw new Exception("Se encontraron problemas de integridad en los datos del mes. Favor de revisar su base de datos.");
                    }

                    // With no daily difference in either direction, the month is completed
                    // directly and no incident search or download happens.
                    if (!ExistsDifferences(detail))
                    {
                        CompleteDetail(detail);
                        return;
                    }

                    detail.Step = eHistoricStep.SearchingIncidents;
                    // Incidents already attached to the month are reused, so the incident search
                    // runs only once per month.
                    detail.Incidents = IdentifyIncidents(detail);
                    _HistoricProcesses_BAL.AnalysisDetailBAL.Save(detail);
                    // Downloads only when SAT has more documents in total, for example Metadata 12
                    // and Invoices 10. The Downloaded flag keeps a rerun from downloading again.
                    if (detail.Metadata - detail.Invoices > 0)
                    {
                        detail.Step = eHistoricStep.DownloadingIncidents;
                        if (!detail.Downloaded)
                        {
                            detail.Downloaded = DownloadInvoices(detail);
                        }
                        _HistoricProcesses_BAL.AnalysisDetailBAL.Save(detail);
                    }
                    else
                    if (detail.Metadata - detail.Invoices == 0)
                    {
                        detail.Downloaded = true;
                    }
                }

                if (detail.DownloadedMetadata && detail.Updated && detail.Downloaded)
                {
                    if (_HistoricProcesses_BAL.HistoricProject.ImportIncidents)
                    {
                        var cls_SolicitudUsuario_BAL = new CLS_SolicitudUsuario_BAL("");
                        List<CLS_SolicitudUsuario_Info> requests = cls_SolicitudUsuario_BAL.GetHistoricalUserRequests(detail.AnalysisID, _HistoricProcesses_BAL.ProjectID, detail.Year, detail.MonthNumber);
                        // Completes the month when it has no historic user requests or when all of
                        // them are Completado. A month with any pending request is left Processed,
                        // and because Processed months are not skipped, a later run checks the
                        // requests again.
                        if (!(requests.Any() && requests.Count(x => x.EstatusSolicitud != CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado) > 0))
                        {
                            CompleteDetail(detail);
                            return;
                        }
                    }

                    // Without ImportIncidents, a fully downloaded month always ends here as
                    // Processed rather than Done.
                    detail.Step = eHistoricStep.Processed;
                    detail.Result = string.Empty;
                    detail.EndDate = DateTime.SpecifyKind(DateTime.Now, DateTimeKind.Utc);

                    _HistoricProcesses_BAL.AnalysisDetailBAL.Save(detail);
                }
            }
            catch (Exception e)
            {
                // Keeps the failure message on the month. Step stays at whatever value it had when
                // the error occurred, such as WaitingFor or Stopped.
                detail.Result = e.Message ?? "";
            }
            finally
            {
                // Saves the month together with its incidents after every path through this
                // method.
                SaveAnalysisDetail(detail);
            }
        }

        /// <summary>
        /// Marks the month Done with the current user's initials, saves it, and then calls
        /// BulkHistoricMetadataTogMetadata for the month.
        /// </summary>
        private void CompleteDetail(CLS_AnalysisDetail_Info detail)
        {
            detail.Step = eHistoricStep.Done;
            detail.WhoSolved = gUsuario.Iniciales;
            detail.Result = "OK";
            detail.Solved = true;
            detail.Downloaded = true;
            detail.EndDate = DateTime.SpecifyKind(DateTime.Now, DateTimeKind.Utc);
            _HistoricProcesses_BAL.AnalysisDetailBAL.Save(detail);
            _HistoricProcesses_BAL.HistoricMetadataBAL.BulkHistoricMetadataTogMetadata(detail);
        }

        /// <summary>
        /// Last second of the month, for example 2024 and month 2 give 2024-02-29 23:59:59.
        /// </summary>
        private DateTime GetEndDate(int year, int month)
        {
            return new DateTime(year, month, DateTime.DaysInMonth(year, month), 23, 59, 59);
        }

        /// <summary>
        /// Issues two metadata requests for the whole month, first for issued and then for received
        /// documents. The same request object is reused with a fresh IdInterno each time.
        /// </summary>
        private void DownloadMetadata(CLS_AnalysisDetail_Info detail)
        {
            try
            {
                DateTime dtStartDate = new DateTime(detail.Year, detail.MonthNumber, 1, 0, 0, 0);
                DateTime dtEndDate = GetEndDate(detail.Year, detail.MonthNumber);
                CLS_SolicitudUsuario_Info requestInfo = new CLS_SolicitudUsuario_Info()
                {
                    IdProject = _HistoricProcesses_BAL.ProjectID,
                    FechaInicial = dtStartDate,
                    FechaFinal = dtEndDate,
                    IsAHistoric = true,
                    Fecha = DateTime.SpecifyKind(DateTime.Now, DateTimeKind.Utc)
                };
                requestInfo.IdInterno = Guid.NewGuid().ToString();
                requestInfo.TipoComprobante = CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos;
                // MetadataResults is cleared before each call so that a -1 found below belongs
                // only to that call. Any -1 in the list marks the whole call as failed, even if it
                // returned a non-negative value.
                _HistoricProcesses_BAL.VerificationCFDIBAL.MetadataResults = new List<int>();
                int resultIssued = _HistoricProcesses_BAL.VerificationCFDIBAL.DownloadAndImportMetadata(requestInfo);

                if (_HistoricProcesses_BAL.VerificationCFDIBAL.MetadataResults.Count(x => x == -1) > 0)
                {
                    resultIssued = -1;
                }

                requestInfo.IdInterno = Guid.NewGuid().ToString();
                requestInfo.TipoComprobante = CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos;
                _HistoricProcesses_BAL.VerificationCFDIBAL.MetadataResults = new List<int>();
                int resultReceived = _HistoricProcesses_BAL.VerificationCFDIBAL.DownloadAndImportMetadata(requestInfo);

                if (_HistoricProcesses_BAL.VerificationCFDIBAL.MetadataResults.Count(x => x == -1) > 0)
                {
                    resultReceived = -1;
                }

                // True only when both the issued and the received downloads succeeded.
                detail.DownloadedMetadata = resultIssued >= 0 && resultReceived >= 0;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Any exception, including a non-timeout error rethrown by TryToGetCompanyRFC, is retried
        /// every second without limit, so this call returns only after a successful count.
        /// </summary>
        private void UpdateDetail(CLS_AnalysisDetail_Info detail)
        {
            while (true)
            {
                try
                {
                    int year = detail.Year;
                    int month = detail.MonthNumber;
                    DateTime dtStartDate = new DateTime(year, month, 1, 0, 0, 0);
                    DateTime dtEndDate = GetEndDate(year, month);

                    string rfc = TryToGetCompanyRFC();

                    DataTable dtMetadataEmited = _HistoricProcesses_BAL.HistoricMetadataBAL.GetTableEmitidos(dtStartDate, dtEndDate, rfc);
                    DataTable dtEBookEmited = _HistoricProcesses_BAL.HistoricMetadataBAL.ConsultarEmitidosBD(dtStartDate, dtEndDate, rfc, _HistoricProcesses_BAL.CurrentProject.EbookConnectionString);

                    DataTable dtMetadataReceived = _HistoricProcesses_BAL.HistoricMetadataBAL.GetTableRecibidos(dtStartDate, dtEndDate, rfc);
                    DataTable dtEBookReceived = _HistoricProcesses_BAL.HistoricMetadataBAL.ConsultarRecibidosBD(dtStartDate, dtEndDate, rfc, _HistoricProcesses_BAL.CurrentProject.EbookConnectionString);

                    List<CLS_Daily_Info> dailyInfoList = new List<CLS_Daily_Info>();
                    DataRow[] drMetadataEmited;
                    for (int day = 1; day <= dtEndDate.Day; day++)
                    {
                        var date = new DateTime(year, month, day, 0, 0, 0);

                        // The filter uses month and day without zero padding, for example
                        // Fecha='2024-3-5'. Column 1 of the first matching row is taken as the
                        // day's count, and a null table or a missing row counts as 0.
                        drMetadataEmited = dtMetadataEmited?.Select(string.Format("Fecha='{0}-{1}-{2}'", year, month, day));
                        int amountIssuedSAT = drMetadataEmited != null && drMetadataEmited.Length > 0 ? Convert.ToInt32(drMetadataEmited[0][1]) : 0;

                        drMetadataEmited = dtMetadataReceived?.Select(string.Format("Fecha='{0}-{1}-{2}'", year, month, day));
                        int amountReceivedSAT = drMetadataEmited != null && drMetadataEmited.Length > 0 ? Convert.ToInt32(drMetadataEmited[0][1]) : 0;

                        drMetadataEmited = dtEBookEmited?.Select(string.Format("Fecha='{0}-{1}-{2}'", year, month, day));
                        int amountIssuedBD = drMetadataEmited != null && drMetadataEmited.Length > 0 ? Convert.ToInt32(drMetadataEmited[0][1]) : 0;

                        drMetadataEmited = dtEBookReceived?.Select(string.Format("Fecha='{0}-{1}-{2}'", year, month, day));
                        int amountReceivedBD = drMetadataEmited != null && drMetadataEmited.Length > 0 ? Convert.ToInt32(drMetadataEmited[0][1]) : 0;

                        CLS_Daily_Info dailyInfo = new CLS_Daily_Info
                        {
                            Date = date,
                            AmountIssuedSAT = amountIssuedSAT,
                            AmountIssuedBD = amountIssuedBD,
                            AmountReceivedSAT = amountReceivedSAT,
                            AmountReceivedBD = amountReceivedBD,
                            DifferenceInIssued = amountIssuedSAT - amountIssuedBD,
                            DifferenceInReceived = amountReceivedSAT - amountReceivedBD,
                            RFC = rfc
                        };

                        dailyInfoList.Add(dailyInfo);
                    }

                    // Invoices is the database total and Metadata the SAT total, each summing
                    // issued and received documents over the month.
                    detail.Invoices = dailyInfoList.Sum(x => (x.AmountIssuedBD + x.AmountReceivedBD));
                    detail.Metadata = dailyInfoList.Sum(x => (x.AmountIssuedSAT + x.AmountReceivedSAT));
                    // True when at least one day has a nonzero issued difference, even if the
                    // monthly totals are equal.
                    detail.DifferencesInEmited = dailyInfoList.Count != dailyInfoList.Count(x => x.DifferenceInIssued == 0);
                    detail.DifferencesInReceived = dailyInfoList.Count != dailyInfoList.Count(x => x.DifferenceInReceived == 0);
                    detail.Updated = true;
                }
                catch (Exception)
                {
                    Thread.Sleep(1000);
                    continue;
                }
                break;
            }
        }

        /// <summary>
        /// Waits 500 ms before each attempt. It retries without limit while the error message
        /// contains TIMEOUT, compared case-insensitively, and rethrows any other error.
        /// </summary>
        private string TryToGetCompanyRFC()
        {
            while (true)
            {
                try
                {
                    Thread.Sleep(500);
                    CLS_CompaniaBAL bal = new CLS_CompaniaBAL
                    {
                        ConnectionString = _HistoricProcesses_BAL.CurrentProject.EbookConnectionString
                    };
                    return bal.GetCompaniaInfo().Rfc;
                }
                catch (Exception e)
                {
                    if (e.Message.ToUpper().Contains("TIMEOUT"))
                    {
                        continue;
                    }
                    throw e;
                }
            }
        }

        /// <summary>
        /// Same retry rules as TryToGetCompanyRFC, but returns the whole company record.
        /// </summary>
        private CLS_CompaniaInfo TryToGetCompanyInfo()
        {
            while (true)
            {
                try
                {
                    Thread.Sleep(500);
                    CLS_CompaniaBAL bal = new CLS_CompaniaBAL
                    {
                        ConnectionString = _HistoricProcesses_BAL.CurrentProject.EbookConnectionString
                    };
                    return bal.GetCompaniaInfo();
                }
                catch (Exception e)
                {
                    if (e.Message.ToUpper().Contains("TIMEOUT"))
                    {
                        continue;
                    }
                    throw e;
                }
            }
        }

        protected virtual List<CLS_AnalysisDetail_Info> GetRangeDateToAnalyze(CLS_Analysis_Info analysis)
        {
            try
            {
                System.Diagnostics.Trace.WriteLine("Calculando rangos...");
                if (analysis.Details.Count > 0)
                {
                    return analysis.Details;
                }

                return GenerateDetail();
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Builds one WaitingFor detail per month from StartYear/StartMonth to either the previous
        /// calendar month (UntilActualDate) or EndYear/EndMonth. For example, 2022-11 to 2023-02
        /// gives Nov, Dec, Jan and Feb. A start after the end yields an empty list.
        /// </summary>
        private List<CLS_AnalysisDetail_Info> GenerateDetail()
        {
            try
            {
                List<CLS_AnalysisDetail_Info> details = new List<CLS_AnalysisDetail_Info>();
                DateTimeFormatInfo formatInfo = new CultureInfo("es-MX", false).DateTimeFormat;
                // Uses the current clock marked as UTC, minus one month, as the last month when
                // UntilActualDate is set.
                DateTime lastMonth = DateTime.SpecifyKind(DateTime.Now, DateTimeKind.Utc).AddMonths(-1);

                for (int year = _HistoricProcesses_BAL.HistoricProject.StartYear; year <= (_HistoricProcesses_BAL.HistoricProject.UntilActualDate ? lastMonth.Year : _HistoricProcesses_BAL.HistoricProject.EndYear); year++)
                {
                    // Only the first year starts at StartMonth and only the last year stops at the
                    // end month. Years in between cover months 1 to 12, and a single-year range
                    // uses both limits.
                    int startMonth = year == _HistoricProcesses_BAL.HistoricProject.StartYear ? _HistoricProcesses_BAL.HistoricProject.StartMonth : 1;
                    int endMonth = year == (_HistoricProcesses_BAL.HistoricProject.UntilActualDate ? lastMonth.Year : _HistoricProcesses_BAL.HistoricProject.EndYear) ? (_HistoricProcesses_BAL.HistoricProject.UntilActualDate ? lastMonth.Month : _HistoricProcesses_BAL.HistoricProject.EndMonth) : 12;
                    for (int month = startMonth; month <= endMonth; month++)
                    {
                        CLS_AnalysisDetail_Info detail = new CLS_AnalysisDetail_Info
                        {
                            Year = year,
                            Month = CultureInfo.InvariantCulture.TextInfo.ToTitleCase(formatInfo.GetMonthName(month)),
                            MonthNumber = month,
                            Step = eHistoricStep.WaitingFor
                        };
                        details.Add(detail);
                    }
                }
                return details;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Persists the month together with its incident list.
        /// </summary>
        protected virtual void SaveAnalysisDetail(CLS_AnalysisDetail_Info analysisDetail)
        {
            try
            {
                _HistoricProcesses_BAL.AnalysisDetailBAL.SaveDetailWithIncidents(analysisDetail);
            }
            catch (Exception)
            {
                throw;
            }
        }

        protected virtual List<CLS_Incidents_Info> IdentifyIncidents(CLS_AnalysisDetail_Info detail)
        {
            System.Diagnostics.Trace.WriteLine("Obteniendo incidencias");
            // Computes incidents only when the month has none attached.
            return detail.Incidents != null && detail.Incidents.Any() ? detail.Incidents : GetIncidents(detail);
        }

        /// <summary>
        /// Retries every second with no limit while the error message contains TIMEOUT; any other
        /// error is rethrown. A month with no invoices in the
        /// database returns an empty list, which DownloadInvoicesByVolume handles by requesting the
        /// whole month.
        /// </summary>
        private List<CLS_Incidents_Info> GetIncidents(CLS_AnalysisDetail_Info detail)
        {
            while (true)
            {
                try
                {
                    List<CLS_Incidents_Info> missingInvoices = new List<CLS_Incidents_Info>();

                    // A month with no invoices in the database gets no per-UUID incidents.
                    if (detail.Invoices == 0)
                    {
                        return missingInvoices;
                    }

                    if (FindIncidents)
                    {
                        return _HistoricProcesses_BAL.IncidentsBAL.GetEntityObjectList(detail.ID);
                    }

                    DateTime dtStartDate = new DateTime(detail.Year, detail.MonthNumber, 1, 0, 0, 0);
                    DateTime dtEndDate = GetEndDate(detail.Year, detail.MonthNumber);

                    string stCompanyRFC = TryToGetCompanyRFC();

                    DataTable dtMissingEmitedUuids = _HistoricProcesses_BAL.HistoricMetadataBAL.GetMissingEmitedUUIDs(dtStartDate, dtEndDate, stCompanyRFC);
                    DataTable dtMissingReceivedUuids = _HistoricProcesses_BAL.HistoricMetadataBAL.GetMissingReceivedUUIDs(dtStartDate, dtEndDate, stCompanyRFC);
                    DataTable dtAllIncidents = _HistoricProcesses_BAL.IncidentsBAL.GetAllIncidentsByHistoricMetadata(detail);

                    // Builds an incident for each missing issued UUID. A nonzero Estatus means
                    // InEffect and zero means Canceled, and effect N marks payroll receipts while
                    // other effects are marked as clients.
                    foreach (DataRow drMissingEmitedUuids in dtMissingEmitedUuids.Rows)
                    {
                        int intStatus = Convert.ToInt32(drMissingEmitedUuids["Estatus"]);
                        string efectoComprobante = Convert.ToString(drMissingEmitedUuids["EfectoComprobante"]).ToUpper();
                        CLS_Incidents_Info incident = new CLS_Incidents_Info
                        {
                            IdentificationDate = DateTime.SpecifyKind(DateTime.Now, DateTimeKind.Utc),
                            UUID = Convert.ToString(drMissingEmitedUuids["UUID"]),
                            RFCSender = Convert.ToString(drMissingEmitedUuids["RFCEmisor"]),
                            RFCReceiver = Convert.ToString(drMissingEmitedUuids["RFCReceptor"]),
                            BillingDate = Convert.ToDateTime(drMissingEmitedUuids["FechaEmision"]),
                            CertificationDate = Convert.ToDateTime(drMissingEmitedUuids["FechaCertificacionSAT"]),
                            Total = Convert.ToDouble(drMissingEmitedUuids["Monto"]),
                            InvoiceStatus = Convert.ToBoolean(intStatus) ? InvoiceStatus.InEffect : InvoiceStatus.Canceled,
                            InvoiceOrigin = efectoComprobante.Equals("N") ? "Recibos de Nómina" : "Clientes",
                            InvoiceType = InvoiceType.Emited
                        };

                        // The cancellation date is set only when the column is not null.
                        if (drMissingEmitedUuids["FechaCancelacion"] != DBNull.Value)
                        {
                            incident.CancellationDate = Convert.ToDateTime(drMissingEmitedUuids["FechaCancelacion"]);
                        }

                        // The incident is kept only when its UUID appears in the incidents table
                        // with EXIST equal to 0. UUIDs absent from that table are dropped.
                        DataRow[] incidentInDB = dtAllIncidents.Select("UUID = '" + incident.UUID + "'");
                        if (incidentInDB.Length > 0 && !Convert.ToBoolean((int)incidentInDB[0]["EXIST"]))
                        {
                            missingInvoices.Add(incident);
                        }
                    }

                    // Same rules for received UUIDs, which are always marked as coming from
                    // suppliers.
                    foreach (DataRow drMissingReceivedUuids in dtMissingReceivedUuids.Rows)
                    {
                        int intStatus = Convert.ToInt32(drMissingReceivedUuids["Estatus"]);
                        CLS_Incidents_Info incident = new CLS_Incidents_Info
                        {
                            IdentificationDate = DateTime.SpecifyKind(DateTime.Now, DateTimeKind.Utc),
                            UUID = Convert.ToString(drMissingReceivedUuids["UUID"]),
                            RFCSender = Convert.ToString(drMissingReceivedUuids["RFCEmisor"]),
                            RFCReceiver = Convert.ToString(drMissingReceivedUuids["RFCReceptor"]),
                            BillingDate = Convert.ToDateTime(drMissingReceivedUuids["FechaEmision"]),
                            CertificationDate = Convert.ToDateTime(drMissingReceivedUuids["FechaCertificacionSAT"]),
                            Total = Convert.ToDouble(drMissingReceivedUuids["Monto"]),
                            InvoiceStatus = Convert.ToBoolean(intStatus) ? InvoiceStatus.InEffect : InvoiceStatus.Canceled,
                            InvoiceOrigin = "Proveedores",
                            InvoiceType = InvoiceType.Received
                        };

                        if (drMissingReceivedUuids["FechaCancelacion"] != DBNull.Value)
                        {
                            incident.CancellationDate = Convert.ToDateTime(drMissingReceivedUuids["FechaCancelacion"]);
                        }

                        DataRow[] incidentInDB = dtAllIncidents.Select("UUID = '" + incident.UUID + "'");
                        if (incidentInDB.Length > 0 && !Convert.ToBoolean((int)incidentInDB[0]["EXIST"]))
                        {
                            missingInvoices.Add(incident);
                        }
                    }

                    return missingInvoices;
                }
                catch (Exception e)
                {
                    if (!e.Message.ToUpper().Contains("TIMEOUT"))
                    {
                        throw;
                    }
                    Thread.Sleep(1000);
                }
            }
        }

        /// <summary>
        /// A month has differences when any day differs in either issued or received counts.
        /// </summary>
        protected virtual bool ExistsDifferences(CLS_AnalysisDetail_Info analysisDetail)
        {
            System.Diagnostics.Trace.WriteLine("Conteo de incidencias");
            return analysisDetail.DifferencesInEmited || analysisDetail.DifferencesInReceived;
        }

        protected virtual bool DownloadInvoices(CLS_AnalysisDetail_Info detail)
        {
            System.Diagnostics.Trace.WriteLine("Descargando comprobantes");
            return DownloadInvoicesByVolume(detail);
        }

        /// <summary>
        /// Chooses how to fetch missing documents for each direction. Fewer than 2000 incidents are
        /// fetched by UUID, while 2000 or more become a bulk historic user request. For example,
        /// 1999 issued incidents are fetched one by one and 2000 produce a request. It returns true
        /// whenever no exception is thrown.
        /// </summary>
        private bool DownloadInvoicesByVolume(CLS_AnalysisDetail_Info detail)
        {
            try
            {
                int upperLimit = 2000;

                if (detail.Invoices != 0)
                {
                    bool importXmlIncidentsMode = _HistoricProcesses_BAL.HistoricProject.ImportIncidents;
                    var issuedList = detail.Incidents.FindAll(x => x.InvoiceType == InvoiceType.Emited);
                    if (issuedList.Any())
                    {
                        if (issuedList.Count < upperLimit)
                        {
                            // In ImportIncidents mode the XML is downloaded and imported by UUID,
                            // and every issued incident of the month is then marked Incorporated
                            // with its message cleared. Otherwise the XML is only downloaded and
                            // saved by year and month.
                            if (importXmlIncidentsMode)
                            {
                                _HistoricProcesses_BAL.PhpWebScrapingBAL.DownloadAndImportXmlByUUIDs(issuedList, detail.StartDate, detail.EndDate, InvoiceType.Emited);
                                foreach (var item in detail.Incidents)
                                {
                                    if (item.InvoiceType == InvoiceType.Emited)
                                    {
                                        item.Incorporated = true;
                                        item.ImportationMessage = string.Empty;
                                    }
                                }
                            }
                            else
                            {
                                _HistoricProcesses_BAL.PhpWebScrapingBAL.DownloadAndSaveXml(issuedList, detail.Year, detail.MonthNumber, InvoiceType.Emited);
                            }
                        }
                        else
                        {
                            _HistoricProcesses_BAL.VerificationCFDIBAL.GenerateHistoricUserRequest(detail, InvoiceType.Emited);
                        }
                    }

                    List<CLS_Incidents_Info> receivedList = new List<CLS_Incidents_Info>();
                    // Import mode takes every received incident. Otherwise only received incidents
                    // that are still in effect are fetched.
                    if (importXmlIncidentsMode)
                    {
                        receivedList = detail.Incidents.FindAll(x => x.InvoiceType == InvoiceType.Received);
                    }
                    else
                    {
                        receivedList = detail.Incidents.FindAll(x => x.InvoiceType == InvoiceType.Received && x.InvoiceStatus == InvoiceStatus.InEffect);
                    }

                    if (receivedList.Any())
                    {
                        if (receivedList.Count < upperLimit)
                        {
                            if (importXmlIncidentsMode)
                            {
                                _HistoricProcesses_BAL.PhpWebScrapingBAL.DownloadAndImportXmlByUUIDs(receivedList, detail.StartDate, detail.EndDate, InvoiceType.Received);
                                foreach (var item in detail.Incidents)
                                {
                                    if (item.InvoiceType == InvoiceType.Received)
                                    {
                                        item.Incorporated = true;
                                        item.ImportationMessage = string.Empty;
                                    }
                                }
                            }
                            else
                            {
                                _HistoricProcesses_BAL.PhpWebScrapingBAL.DownloadAndSaveXml(receivedList, detail.Year, detail.MonthNumber, InvoiceType.Received);
                            }
                        }
                        else
                        {
                            _HistoricProcesses_BAL.VerificationCFDIBAL.GenerateHistoricUserRequest(detail, InvoiceType.Received);
                        }
                    }
                }
                else
                {
                    // With no invoices in the database, both directions are requested in bulk for
                    // the whole month.
                    _HistoricProcesses_BAL.VerificationCFDIBAL.GenerateHistoricUserRequest(detail, InvoiceType.Emited);
                    _HistoricProcesses_BAL.VerificationCFDIBAL.GenerateHistoricUserRequest(detail, InvoiceType.Received);
                }
                return true;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Writes the execution result only when historic configuration is active and has projects.
        /// It stops silently when the configuration or the execution log entry is missing.
        /// </summary>
        protected virtual void SaveAnalysisSummary(int executionId)
        {
            try
            {
                System.Diagnostics.Trace.WriteLine("Guardar resumen");
                var permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
                // The permitted projects of the current user decide which historic projects are
                // considered below.
                var projects = permissions.GetByUserInitials(gUsuario.Iniciales, "").Projects;

                var historicConfig = new CLS_HistoricsConfiguration_BAL();
                CLS_HistoricsConfiguration_Info configuration = historicConfig.GetConfiguration();
                if (configuration == null || configuration.IsDefaultConfiguration || !configuration.Active || configuration.HistoricProjects == null || configuration.HistoricProjects.Any() == false)
                {
                    return;
                }

                CLS_HistoricalExecutionLog_Info execution = _HistoricProcesses_BAL.ExecutionLogBAL.GetEntityObject(executionId);
                if (execution == null)
                {
                    return;
                }

                List<CLS_Analysis_Info> analyzes = new List<CLS_Analysis_Info>();
                foreach (var historicProject in configuration.HistoricProjects.FindAll(x => x.Process))
                {
                    // Historic projects not among the user's permitted projects are skipped.
                    var project = projects.Find(x => x.Id == historicProject.ID);
                    if (project == null)
                    {
                        continue;
                    }
                    // Loads this execution's analysis from the project's own eBook database. Null
                    // analyses are left out.
                    CLS_Analysis_Info analysis = new CLS_Analysis_BAL(project.EbookConnectionString).GetAnalysisByExecutionID(execution.ID, true);
                    if (!analysis.IsNullObject)
                    {
                        analyzes.Add(analysis);
                    }
                }

                if (analyzes.Any())
                {
                    // The execution succeeds only when every collected analysis is AllProcessed.
                    // If none were collected, Status keeps its stored value.
                    execution.Status = analyzes.Count == analyzes.Count(x => x.AllProcessed);
                }

                if (execution.Status)
                {
                    // Indicates that the execution was completed
                    _HistoricProcesses_BAL.ExecutionLogBAL.Save(execution);

                    // By web service, the remote historic configuration for this license and
                    // project is updated and the results are emailed to its address. Otherwise the
                    // local configuration file is updated and the historic notification check
                    // runs.
                    if (configuration.ByWS)
                    {
                        SATProcessWSCredentials satProcessWSCredentials = new SATProcessWSCredentials();
                        CLS_SATProcessWS bal = new CLS_SATProcessWS(satProcessWSCredentials.Username, satProcessWSCredentials.Password);
                        SATProcessWS.CLS_HistoricalConfiguration_Info historicalConfig = bal.GetHistoricalConfigurationByLicenseAndProjectID(CONFIG.LicenseSerial, Convert.ToInt32(CONFIG.ProjectCode));
                        historicalConfig.LastExecution = execution.ExecutionDate;
                        historicalConfig.ExecutedCorrectly = execution.Status;
                        bal.SaveHistoricalConfiguration(historicalConfig);

                        CLS_SendResultsByEmail clsSendResultsByEmail = new CLS_SendResultsByEmail();
                        clsSendResultsByEmail.SendEmail(historicalConfig.Email, executionId);
                    }
                    else
                    {
                        configuration.LastExecution = execution.ExecutionDate;
                        configuration.ExecutedCorrectly = execution.Status;
                        new CLS_HistoricsConfiguration_BAL().SaveToFile(configuration);

                        var notificationBAL = new CLS_Notification_BAL();
                        notificationBAL.CheckingSendingNotification("NOTIFICACION_HISTORICOS");
                    }
                }

            }
            catch (Exception)
            {
                throw;
            }
        }
    }
}
