/*
 * Turns a user's CFDI download request into SAT requests small enough for the per-request CFDI
 * limit, and re-splits a SAT request into shorter periods. SplitByUserRequest either reuses
 * existing non-metadata requests or builds new ones, from stored metadata counts or from an
 * estimated invoice total; it does not save them, so the caller passes the list to
 * SaveSATRequests. SplitBySATRequest halves the period recursively through SplitDates.
 * BuildAndSaveSATRequest then saves each valid piece one level deeper, and the outcome goes into
 * the parent's Mensaje and CodEstatus. The constructor fixes the connection strings and download
 * parameters, while IsDemo, DailyInvoices and SplitLevel are read at split time.
 */
using Microsoft.Win32.TaskScheduler;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using SATProcessCore.Global;
using HtmlAgilityPack;

namespace SATProcessCore.BusinessLayer.Divisions
{
    public class CLS_Division_BAL
    {
        /// <summary>
        /// Division depth limit used by SplitBySATRequest when the download parameters are missing
        /// or have no TotalDivisiones and no demo SplitLevel applies.
        /// </summary>
        public static readonly int MaxLevelOfDivision = 4;
        /// <summary>
        /// Upper bound checked in SplitDates before it cuts a sub-day range again. Reaching it
        /// throws, and SplitBySATRequest reports that as code 999.
        /// </summary>
        public static readonly int MaxDivisionsPerDay = 24;

        private readonly LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_EnvioSolicitudUsuario SendUserRequest;
        private readonly LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_SolicitudUsuario_BAL UserRequestBAL;
        private readonly SATProcessCore.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL SATRequestBAL;
        private readonly SATProcessCore.BusinessLayer.Configuration.AutomaticDownloadParams.CLS_AutomaticDownloadParams_BAL AutomaticDownloadParamsBAL;
        /// <summary>
        /// Loaded once by the constructor through findOne and may be null. SplitBySATRequest reads
        /// TotalDivisiones from it with a fallback.
        /// </summary>
        private readonly SATProcessCore.EntityObjects.AutomaticDownloadParams.IAutomaticDownloadParamsInfo AutomaticDownloadParams;
        private readonly LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_MetadatosSAT_BAL MetadataBAL;
        /// <summary>
        /// Provides the customer list that CalculateTotalInvoicesByAverage searches by project.
        /// </summary>
        private readonly SATProcessCore.BusinessLayer.Configuration.InvoiceVolume.Services.CustomersService CustomersService;

        private string ConnectionString { get; set; }
        private string CentralConnectionString { get; set; }
        private int ProjectId { get; set; }
        /// <summary>
        /// Invoices per day assumed only in demo mode; CalculateDivisions multiplies it by the
        /// number of days in the period.
        /// </summary>
        public int DailyInvoices { get; set; }
        /// <summary>
        /// In demo mode a positive value replaces the configured maximum division level. Zero or
        /// less leaves the configured value in force.
        /// </summary>
        public int SplitLevel { get; set; }
        public TimeSpan LifeHours { get; set; }
        /// <summary>
        /// Demo mode changes several results. It allows the division level override, estimates
        /// invoices from DailyInvoices, uses a zero average, and gives every built request a fresh
        /// GUID and CodEstatus "5000".
        /// </summary>
        public bool IsDemo { get; set; }

        public CLS_Division_BAL(int projectId, string connectionString, string centralConnectionString = "")
        {
            this.ProjectId = projectId;
            this.ConnectionString = connectionString;
            // A blank or whitespace central connection string falls back to the system-wide
            // connection string from the global configuration.
            this.CentralConnectionString = string.IsNullOrWhiteSpace(centralConnectionString)
                ? LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                : centralConnectionString;
            this.SATRequestBAL = new SATProcessCore.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL(this.ConnectionString);
            this.UserRequestBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_SolicitudUsuario_BAL(this.ConnectionString);
            // Used later by SplitDates for IsValidDate and by BuildSATRequestsByRange for
            // GenerarRangosFechas. Its ExecutionPath is set to the application base directory.
            this.SendUserRequest = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_EnvioSolicitudUsuario(this.ConnectionString, this.CentralConnectionString)
            {
                ExecutionPath = AppDomain.CurrentDomain.BaseDirectory
            };

            this.AutomaticDownloadParamsBAL = new Configuration.AutomaticDownloadParams.CLS_AutomaticDownloadParams_BAL(new SATProcessCore.DataLayer.Configuration.AutomaticDownloadParams.CLS_AutomaticDownloadParams_DAL());
            // Read only here, so changes to the stored parameters are not seen by this instance
            // until a new one is created.
            this.AutomaticDownloadParams = this.AutomaticDownloadParamsBAL.findOne();
            this.MetadataBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_MetadatosSAT_BAL(this.ConnectionString);
            this.CustomersService = new Configuration.InvoiceVolume.Services.CustomersService(new SATProcessCore.DataLayer.Customers.CLS_Customer_DAL());
        }

        /// <summary>
        /// Se dividen las solicitudes de descarga de cfdi's en varios peridos
        /// </summary>
        /// <param name="satRequest">Clase que contiene los datos de la solicitud del SAT</param>
        public void SplitBySATRequest(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo satRequest)
        {
            try
            {
                var currentLevel = this.SATRequestBAL.GetMaxLevelOfDivision(satRequest);
                int configuredMaxLevel;
                // Maximum depth comes from a positive SplitLevel in demo mode, otherwise from the
                // configured TotalDivisiones, or MaxLevelOfDivision (4) when the parameters or
                // value are null. Example: with no stored parameters and no demo mode, the limit
                // is 4, so a request already at level 4 is not split.
                if (this.IsDemo
                    && this.SplitLevel > 0) configuredMaxLevel = this.SplitLevel;
                else configuredMaxLevel = this.AutomaticDownloadParams?.TotalDivisiones ?? SATProcessCore.BusinessLayer.Divisions.CLS_Division_BAL.MaxLevelOfDivision;

                // At or past the limit nothing is split or saved. The parent gets code 1015 and a
                // message saying the failed period will be rescheduled.
                if (currentLevel >= configuredMaxLevel)
                {
                    satRequest.Mensaje = "La solicitud ya no podra dividirse a sobrepasado el limite permitido, se reprogramara el periodo fallido";
                    satRequest.CodEstatus = "1015";
                    return;
                }
                var startDate = satRequest.FechaInicial;
                var endDate = satRequest.FechaFinal;

                #region Replanteo

                var splitRequests = new List<SATProcessCore.EntityObjects.CLS_SolicitudesDivididasInfo>();
                int total = 0;
                // SplitDates fills splitRequests with both valid and invalid pieces. The total,
                // passed by ref, counts valid pieces across the whole recursion.
                SplitDates(startDate, endDate, satRequest, splitRequests, ref total);
                // Only entries with FechaValida set become new requests. Each entry was handed to
                // IsValidDate in SplitDates before being added, and invalid ones were split again
                // into further entries in the same list.
                var splitRequestsAux = splitRequests.FindAll(x => x.FechaValida);
                foreach (SATProcessCore.EntityObjects.CLS_SolicitudesDivididasInfo item in splitRequestsAux)
                {
                    // Each piece is saved at once, so if a later save fails, the earlier children
                    // stay stored while the parent ends with code 999.
                    this.BuildAndSaveSATRequest(satRequest, item.FechaInicial, item.FechaFinal);
                }
                #endregion

                // Code 1007 is set only after every valid piece has been saved.
                satRequest.Mensaje = "Se ha dividido la solicitud";
                satRequest.CodEstatus = "1007";
            }
            catch (Exception ex)
            {
                // Any failure from the level lookup, splitting or saving is reported here as code
                // 999 instead of being thrown, including the per-day cap exception from
                // SplitDates.
                satRequest.Mensaje = "Error interno: " + ex.Message;
                satRequest.CodEstatus = "999";
            }
        }

        #region Replanteo
        /// <summary>
        /// Método recursivo que divide las fechas de descarga de las solicitudes
        /// </summary>
        /// <param name="startDate">Fecha inicial</param>
        /// <param name="endDate">Fecha final</param>
        /// <param name="satRequest">Solicitud del SAT a dividir</param>
        /// <param name="splitRequests">Solicitudes divididas para su posterior persistencia en 
        ///     la base de datos</param>
        /// <param name="numberOfDivisions">Numero de divisiones</param>
        private void SplitDates(DateTime startDate, DateTime endDate, LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo satRequest, List<SATProcessCore.EntityObjects.CLS_SolicitudesDivididasInfo> splitRequests, ref int numberOfDivisions, int subDaySplits = 0)
        {
            try
            {
                // True when the range spans at least one whole day. For example, 36 hours gives
                // TotalDays 1.5, cast to 1, so days mode; 20 hours gives 0, so minutes mode.
                bool isTwoDays = (int)(endDate - startDate).TotalDays > 0;

                // Each call cuts the range into two parts; deeper cuts come from the recursion
                // below.
                int partsByDate = 2;

                LORVAVEX.EVRERA.Funciones.eSplitDateMode splitDateMode = isTwoDays ? LORVAVEX.EVRERA.Funciones.eSplitDateMode.Days : LORVAVEX.EVRERA.Funciones.eSplitDateMode.Minutes;
                var ranges = RecalculateDates(startDate, endDate, partsByDate, splitDateMode);

                foreach (BusinessLayer.WebService.DateRange item in ranges)
                {
                    // Only IdSolicitud is set here. The object is passed to IsValidDate, and
                    // SplitBySATRequest later reads its FechaValida and dates.
                    SATProcessCore.EntityObjects.CLS_SolicitudesDivididasInfo splitRequest = new SATProcessCore.EntityObjects.CLS_SolicitudesDivididasInfo()
                    {
                        IdSolicitud = satRequest.IdSolicitud
                    };
                    var sdate = item.StartDate;
                    var edate = item.EndDate;
                    // The user request is looked up again for every range, by the parent's
                    // IdSolicitudUsuario, so it can be passed to IsValidDate.
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info request = this.UserRequestBAL.getSolicitudUsuarioInfobyId(satRequest.IdSolicitudUsuario);

                    // A range that fails validation is kept in the list and then split again; a
                    // range that passes ends this branch.
                    if (!this.SendUserRequest.IsValidDate(sdate, edate, request, this.ConnectionString, splitRequest))
                    {
                        splitRequests.Add(splitRequest);

                        // The cap counts valid ranges found so far and the sub-day splits that
                        // led to this range, and applies only to sub-day ranges.
                        if (!isTwoDays
                            && (numberOfDivisions >= SATProcessCore.BusinessLayer.Divisions.CLS_Division_BAL.MaxDivisionsPerDay
                                || subDaySplits >= SATProcessCore.BusinessLayer.Divisions.CLS_Division_BAL.MaxDivisionsPerDay))
                        {
                            throw new Exception("Se ha excedido el máximo de divisiones por día.");
                        }
                        // The sub-day depth resets to 0 when the current range spanned a day or
                        // more. It grows by one for each further sub-day cut, so it measures
                        // consecutive cuts below a day.
                        SplitDates(sdate, edate, satRequest, splitRequests, ref numberOfDivisions, isTwoDays ? 0 : subDaySplits + 1);
                    }
                    else
                    {
                        // Because it is passed by ref, this counts valid ranges across every level
                        // of the recursion.
                        numberOfDivisions += 1;
                        splitRequests.Add(splitRequest);
                    }
                }
            }
            catch (Exception)
            {
                // Rethrown unchanged so SplitBySATRequest can record the error on the parent.
                throw;
            }
        }

        /// <summary>
        /// Este método se encarga de generar los periodos en base a las fechas indicadas, además cuenta
        /// con 2 parámetros para controlar en cuántas divisiones se separarán los periodos y el modo de separación de los periodos
        /// </summary>
        /// <param name="startDate">Fecha inicial</param>
        /// <param name="endDate">Fecha final</param>
        /// <param name="divisions">Número de divisiones</param>
        /// <param name="splitDateMode">Enumerable que contrala el modo de división de los periodos</param>
        /// <returns>Devuelve y lista de fechas que representan los periodos de las nuevas solicitudes a generar</returns>
        private List<SATProcessCore.BusinessLayer.WebService.DateRange> RecalculateDates(DateTime startDate, DateTime endDate, int divisions, LORVAVEX.EVRERA.Funciones.eSplitDateMode splitDateMode)
        {
            try
            {
                List<SATProcessCore.BusinessLayer.WebService.DateRange> dates = new List<SATProcessCore.BusinessLayer.WebService.DateRange>();

                // SplitDate returns a table whose first two columns hold each part's start and
                // end.
                var dt = LORVAVEX.EVRERA.Funciones.SplitDate(startDate, endDate, divisions, splitDateMode);

                foreach (System.Data.DataRow dr in dt.Rows)
                {
                    // Values are turned into text and parsed back with Convert.ToDateTime, so the
                    // parsing follows the current culture's date format.
                    var startDt = Convert.ToDateTime(dr[0].ToString());
                    var endDt = Convert.ToDateTime(dr[1].ToString());
                    dates.Add(new SATProcessCore.BusinessLayer.WebService.DateRange(startDt, endDt));
                }

                return dates;
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as a new exception whose message starts with
                // "RecalculateDates: ".
                throw new Exception("RecalculateDates: " + ex.Message);
            }
        }

        private void BuildAndSaveSATRequest(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo satRequest, DateTime startDate, DateTime endDate)
        {
            try
            {
                var request = this.BuildSATRequest(satRequest, startDate, endDate);
                // BuildSATRequest leaves the status and level unset. Here the child is marked as
                // new and placed one division level below its parent before saving.
                request.EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Nueva;
                request.NivelDivision = satRequest.NivelDivision + 1;
                this.SaveSATRequest(request);
            }
            catch (Exception)
            {
                // The parent is marked 999 before the exception continues to SplitBySATRequest,
                // whose handler also sets the message.
                satRequest.CodEstatus = "999";
                throw;
            }
        }
        #endregion

        public List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo> SplitByUserRequest(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info userRequest, bool hasMetadata)
        {
            try
            {
                // Earlier results for this user request are reused. Metadata-type requests are
                // dropped, and if any other requests remain they are returned as stored, with no
                // new split.
                var satRequests = this.SATRequestBAL.GetAllSATRequestsByIDRequest(userRequest.IdInterno);
                satRequests.RemoveAll(x => x.TipoSolicitud == "Metadatos");
                if (satRequests.Any()) return satRequests;
                // hasMetadata chooses between splitting by stored per-day metadata counts and an
                // even split by estimated volume.
                if (hasMetadata)
                {
                    return this.SplitUserRequestByMetadata(userRequest);
                }
                else
                {
                    // Requests from either path are built in memory only; saving is left to the
                    // caller through SaveSATRequests.
                    var divisions = this.CalculateDivisions(userRequest);
                    return this.BuildSATRequestByDivision(userRequest, divisions);
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Calcula el número de divisiones dependiendo del volúmen de facturas y del
        /// límite de cfdi's por solicitud
        /// </summary>
        /// <param name="userRequest">Información de la solicitud de usuario</param>
        /// <returns>Número de divisiones</returns>
        private int CalculateDivisions(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info userRequest)
        {
            // Adding one second makes an end time of 23:59:59 count its day. For example, 1 Jan
            // 00:00:00 to 31 Jan 23:59:59 becomes exactly 31 days.
            int totalDays = (userRequest.FechaFinal.AddSeconds(1) - userRequest.FechaInicial).Days;

            bool emitted = userRequest.TipoComprobante == LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos;
            // Demo mode estimates days times DailyInvoices; otherwise the customer's daily average
            // is used.
            var totalInvoices = this.IsDemo
                ? totalDays * this.DailyInvoices
                : CalculateTotalInvoicesByAverage(userRequest.FechaInicial, userRequest.FechaFinal, emitted);

            // Convert.ToInt32 rounds the quotient to the nearest integer, and a nonzero IEEE
            // remainder adds one more part. Example with limit L: 2.4L invoices gives a quotient
            // of 2.4, rounded to 2, with remainder 0.4L, so 3 divisions; exactly 3L gives 3 with
            // remainder 0.
            var divisions = (double)totalInvoices / (double)LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_EnvioSolicitudUsuario._LimiteCFDIsSAT;
            var remainder = Math.IEEERemainder(totalInvoices, LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_EnvioSolicitudUsuario._LimiteCFDIsSAT);
            var realDivisions = Convert.ToInt32(divisions) + (remainder == 0 ? 0 : 1);
            // A total of zero invoices gives a quotient of zero, which still yields one division
            // covering the whole period.
            return divisions != 0
                ? realDivisions
                : 1;
        }

        public int CalculateTotalInvoicesByAverage(DateTime startDate, DateTime endDate, bool isEmited)
        {
            // Same day count as CalculateDivisions, with one second added to the end.
            var totalDays = (endDate.AddSeconds(1) - startDate).Days;

            double? averageToApply = 0;
            if (!this.IsDemo)
            {
                // The first customer whose ProjectId matches this instance's project is used. A
                // null list or no match leaves customer null.
                var customer = CustomersService.find()?.Find(x => x.ProjectId == this.ProjectId);
                if (isEmited)
                {
                    // TipoPromedio 1 selects the calculated average. Any other value, including
                    // null or a missing customer, selects the configured one.
                    averageToApply = customer?.TipoPromedio != 1
                        ? customer?.PromedioConfiguradoEmitido
                        : customer?.PromedioCalculadoEmitido;
                }
                else
                {
                    averageToApply = customer?.TipoPromedio != 1
                        ? customer?.PromedioConfiguradoRecibido
                        : customer?.PromedioCalculadoRecibido;
                }
            }
            // A null average counts as zero. Convert.ToInt32 rounds the daily average before
            // multiplying, e.g. 12.6 per day over 31 days gives 13 × 31 = 403. In demo mode the
            // result is always 0.
            return (Convert.ToInt32(averageToApply ?? 0)) * totalDays;
        }

        public int CalculateTotalInvoicesByDaily(DateTime startDate, DateTime endDate, bool isEmited)
        {
            SATProcessCore.BusinessLayer.SATWSProcess.CLS_SatCfdiDiario_BAL _SatCfdiDiario_BAL = new SATProcessCore.BusinessLayer.SATWSProcess.CLS_SatCfdiDiario_BAL(ConnectionString);
            // Convert.ToInt32 on the flag passes 1 for emitted and 0 for received. The result is
            // the sum of the Cantidad values returned for the range.
            var invoicesByDaily = _SatCfdiDiario_BAL.GetEntityObjectByRankType(startDate, endDate, Convert.ToInt32(isEmited));
            return invoicesByDaily.Sum(x => x.Cantidad);
        }

        private List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo> BuildSATRequestByDivision(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info userRequest, int divisions)
        {
            try
            {
                // The company's RFC becomes the requester and, depending on the voucher type, the
                // issuer or the receiver.
                var cb = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                cb.ConnectionString = this.ConnectionString;
                var companiaInfo = cb.GetCompaniaInfo();
                // Periods of at most one whole day are split by minutes, longer ones by days. This
                // threshold differs from SplitDates: a 36-hour range is split by days there but by
                // minutes here.
                LORVAVEX.EVRERA.Funciones.eSplitDateMode splitDateMode = (userRequest.FechaFinal - userRequest.FechaInicial).Days <= 1 ? LORVAVEX.EVRERA.Funciones.eSplitDateMode.Minutes : LORVAVEX.EVRERA.Funciones.eSplitDateMode.Days;
                System.Data.DataTable dr = LORVAVEX.EVRERA.Funciones.SplitDate(userRequest.FechaInicial, userRequest.FechaFinal, divisions, splitDateMode);

                // An empty table from SplitDate stops the build with an exception instead of
                // returning no requests.
                if (dr.Rows.Count == 0)
                {
                    throw new Exception("La lista de fechas esta vacia");
                }
                var satRequests = new List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo>();
                foreach (System.Data.DataRow item in dr.Rows)
                {
                    // IdSolicitud gets a GUID only for web scraping and is left empty otherwise.
                    // RFCEmisor is filled when the voucher type value is 0 and RFCReceptor when it
                    // is Recibidos; the other stays empty.
                    var requestSAT = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo()
                    {
                        IdSolicitud = userRequest.ByWebScraping ? Guid.NewGuid().ToString() : string.Empty,
                        IdSolicitudUsuario = userRequest.IdInterno,
                        FechaSolicitud = Funciones.GetDateTimeNow(),
                        FechaInicial = Convert.ToDateTime(item[0].ToString()),
                        FechaFinal = Convert.ToDateTime(item[1].ToString()),
                        RFCSolicitante = companiaInfo.Rfc,
                        RFCEmisor = (int)userRequest.TipoComprobante == 0 ? companiaInfo.Rfc : "",
                        RFCReceptor = userRequest.TipoComprobante == LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos ? companiaInfo.Rfc : "",
                        EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Nueva,
                        TipoSolicitud = "CFDI",
                        ProjectId = userRequest.IdProject,
                        SplitByMetadata = false,
                        ByWebScraping = userRequest.ByWebScraping
                    };
                    // In demo mode every request gets its own GUID and status code 5000, replacing
                    // whatever the initializer set.
                    if (this.IsDemo)
                    {
                        requestSAT.IdSolicitud = Guid.NewGuid().ToString();
                        requestSAT.CodEstatus = "5000";
                    }
                    satRequests.Add(requestSAT);
                }
                return satRequests;
            }
            catch (Exception)
            {
                throw;
            }
        }

        private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo BuildSATRequest(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo satRequest, DateTime startDate, DateTime endDate)
        {
            try
            {
                // Copies the parent's RFCs, import flags and modes. Padre holds the parent's
                // IdSolicitud when it is not blank, linking the child to the request it was split
                // from.
                var request = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo()
                {
                    IdSolicitud = satRequest.ByWebScraping ? Guid.NewGuid().ToString() : string.Empty,
                    IdSolicitudUsuario = satRequest.IdSolicitudUsuario,
                    FechaSolicitud = Funciones.GetDateTimeNow(),
                    FechaInicial = startDate,
                    FechaFinal = endDate,
                    RFCSolicitante = satRequest.RFCSolicitante,
                    RFCEmisor = satRequest.RFCEmisor,
                    RFCReceptor = satRequest.RFCReceptor,
                    TipoSolicitud = "CFDI",
                    ImportClients = satRequest.ImportClients,
                    ImportEmployesProduct = satRequest.ImportEmployesProduct,
                    ImportEmployes = satRequest.ImportEmployes,
                    ImportProducts = satRequest.ImportProducts,
                    ImportSuplierProduct = satRequest.ImportSuplierProduct,
                    ImportSuppliers = satRequest.ImportSuppliers,
                    Padre = !string.IsNullOrWhiteSpace(satRequest.IdSolicitud) ? satRequest.IdSolicitud : string.Empty,
                    SplitByMetadata = satRequest.SplitByMetadata,
                    ByWebScraping = satRequest.ByWebScraping
                };
                if (this.IsDemo)
                {
                    request.IdSolicitud = Guid.NewGuid().ToString();
                    request.CodEstatus = "5000";
                }
                return request;
            }
            catch (Exception)
            {
                throw;
            }
        }

        public bool SaveSATRequests(List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo> satRequests)
        {
            // Saves in list order and writes each returned Id back onto its request. If one save
            // throws, the requests before it stay saved and the method does not return; otherwise
            // it returns true.
            satRequests.ForEach(x => x.Id = this.SATRequestBAL.Save(x));
            return true;
        }

        public bool SaveSATRequest(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo satRequest)
        {
            // The stored Id is written back onto the same object, which BuildAndSaveSATRequest
            // relies on for each child.
            satRequest.Id = this.SATRequestBAL.Save(satRequest);
            return true;
        }

        private List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo> SplitUserRequestByMetadata(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info userRequest)
        {
            try
            {
                var requests = new List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo>();

                DataTable dt = new DataTable();
                var cb = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                cb.ConnectionString = this.ConnectionString;
                var ci = cb.GetCompaniaInfo();
                // A null company info gives a null RFC, which is then used for both the metadata
                // query and the requests.
                var rfc = ci?.Rfc;
                // Voucher type value 0 reads the emitted metadata table; any other value reads the
                // received table.
                if ((int)userRequest.TipoComprobante == 0)
                {
                    dt = this.MetadataBAL.GetTableEmitidos(userRequest.FechaInicial, userRequest.FechaFinal, rfc);
                }
                else
                {
                    dt = this.MetadataBAL.GetTableRecibidos(userRequest.FechaInicial, userRequest.FechaFinal, rfc);
                }
                // No metadata rows yields an empty list, which SplitByUserRequest returns as it
                // is.
                if (dt.Rows.Count == 0) return new List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo>();
                // Cantidad is summed across all rows; a DBNull sum counts as zero.
                var suma = dt.Compute("SUM(Cantidad)", String.Empty);

                // Ranges are built from the metadata only when the period holds more CFDIs than
                // one request may carry; otherwise one request covers the whole period.
                if (Convert.ToInt32(suma == DBNull.Value ? 0 : suma) > LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_EnvioSolicitudUsuario._LimiteCFDIsSAT)
                {
                    requests = this.BuildSATRequestsByRange(userRequest, rfc, dt);
                }
                else
                {
                    // Single request for the full period, flagged SplitByMetadata just like the
                    // range-based ones.
                    var request = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo()
                    {
                        IdSolicitud = userRequest.ByWebScraping ? Guid.NewGuid().ToString() : string.Empty,
                        IdSolicitudUsuario = userRequest.IdInterno,
                        FechaSolicitud = Funciones.GetDateTimeNow(),
                        FechaInicial = userRequest.FechaInicial,
                        FechaFinal = userRequest.FechaFinal,
                        RFCSolicitante = rfc,
                        RFCEmisor = (int)userRequest.TipoComprobante == 0 ? rfc : "",
                        RFCReceptor = userRequest.TipoComprobante == LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos ? rfc : "",
                        EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Nueva,
                        TipoSolicitud = "CFDI",
                        SplitByMetadata = true,
                        ByWebScraping = userRequest.ByWebScraping
                    };
                    if (this.IsDemo)
                    {
                        request.IdSolicitud = Guid.NewGuid().ToString();
                        request.CodEstatus = "5000";
                    }
                    requests.Add(request);
                }
                return requests;
            }
            catch (Exception)
            {
                throw;
            }
        }

        private List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo> BuildSATRequestsByRange(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info userRequest, string rfc, DataTable metadataTable)
        {
            try
            {
                // SendUserRequest derives the date ranges from the metadata table; a null or empty
                // result raises an exception.
                var ranges = this.SendUserRequest.GenerarRangosFechas(userRequest, metadataTable);
                if (ranges == null || !ranges.Any())
                {
                    throw new Exception("La lista de fechas esta vacia");
                }
                var satRequests = new List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo>();
                foreach (var item in ranges)
                {
                    // One request is built per generated range, the same way as the single
                    // metadata request but with the range's Inicial and Final.
                    var requestSAT = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo()
                    {
                        IdSolicitud = userRequest.ByWebScraping ? Guid.NewGuid().ToString() : string.Empty,
                        IdSolicitudUsuario = userRequest.IdInterno,
                        FechaSolicitud = Funciones.GetDateTimeNow(),
                        FechaInicial = item.Inicial,
                        FechaFinal = item.Final,
                        RFCSolicitante = rfc,
                        RFCEmisor = (int)userRequest.TipoComprobante == 0 ? rfc : "",
                        RFCReceptor = userRequest.TipoComprobante == LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos ? rfc : "",
                        EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Nueva,
                        TipoSolicitud = "CFDI",
                        SplitByMetadata = true,
                        ByWebScraping = userRequest.ByWebScraping
                    };
                    if (this.IsDemo)
                    {
                        requestSAT.IdSolicitud = Guid.NewGuid().ToString();
                        requestSAT.CodEstatus = "5000";
                    }
                    satRequests.Add(requestSAT);
                }
                return satRequests;
            }
            catch (Exception)
            {
                throw;
            }
        }
    }
}
