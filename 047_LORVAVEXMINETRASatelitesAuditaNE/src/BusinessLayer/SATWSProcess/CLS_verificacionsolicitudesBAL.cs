/*
 * Decides the recovery step for a request that ended in a failed or rejected status, carries that
 * step out, and records it as a control entry. getDescriptionAccionButton stores the request id,
 * the user request id and the current status in fields. It then maps the status to a failure
 * category and asks DeterminarAccion for an action name; DeterminarAccion combines getNextStep
 * with the attempt count. Execute takes an action label and runs one step: a retry method reloads
 * the request, sets a new status, saves it and saves a control record holding the old and new
 * status, while ExecuteDividir splits the request's date range into two new requests and finalizes
 * the original. These methods read the fields that getDescriptionAccionButton sets, so it must run
 * first on the same instance. Each public method except the empty constructor catches exceptions
 * and returns a fallback value instead of throwing.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Per-request state lives in fields, so one instance serves one request at a time. Calling
    /// getDescriptionAccionButton again with another id redirects every later Execute call.
    /// </summary>
    public class CLS_verificacionsolicitudesBAL
    {
        /// <summary>
        /// New status chosen by whichever Execute* method ran last; it is copied into the request
        /// and, converted, into the control record's estatusN.
        /// </summary>
        private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus estatusN;
        /// <summary>
        /// Status passed to getDescriptionAccionButton. Every control record written afterwards
        /// stores it, converted, as the previous status, and until that call it holds the enum's
        /// default value.
        /// </summary>
        private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus estatusA;
        /// <summary>
        /// Helpers created with the instance: solicitud_BAL loads and saves requests,
        /// controlsolicitudesBAL counts attempts and saves control records, and rutassolicitudesBAL
        /// maps a status to its next action.
        /// </summary>
        private CLS_Solicitud_BAL solicitud_BAL = new CLS_Solicitud_BAL();
        private CLS_controlsolicitudBAL controlsolicitudesBAL = new CLS_controlsolicitudBAL();
        private CLS_rutasolicitudesBAL rutassolicitudesBAL = new CLS_rutasolicitudesBAL();
        /// <summary>
        /// Empty until getDescriptionAccionButton runs; the Execute* methods load the request by
        /// this id, so calling them first looks up an empty id.
        /// </summary>
        private string idSolicitud = string.Empty;
        /// <summary>
        /// Read only by DeterminarAccion, as the first argument to GetCantidadDeIntentos.
        /// </summary>
        private string idSolicitudUsuario = string.Empty;

        public CLS_verificacionsolicitudesBAL()
        {
        }

        /// <summary>
        /// Returns the name of the action to offer for a request in a failed state. It returns an
        /// empty string when the status has no action or when any step throws. It also stores its
        /// three arguments in fields that later Execute calls depend on.
        /// </summary>
        public string getDescriptionAccionButton(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus estatus, string idsolicitud, string idSolicitudUsuario)
        {
            try
            {
                // These assignments come before the switch, so the fields change even when the
                // method ends up returning an empty string.
                this.idSolicitud = idsolicitud;
                this.idSolicitudUsuario = idSolicitudUsuario;
                this.estatusA = estatus;

                // Error, Rechazada, Vencida and NoRespondida all collapse into valEstatus.Error,
                // and each failed stage maps to the valEstatus of the same name. ToString then
                // turns the returned Acciones value into its member name.
                switch (estatusA)
                {
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Error:
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Rechazada:
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Vencida:
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.NoRespondida:
                        return DeterminarAccion(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Error, this.idSolicitud).ToString();
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.DescargaFallida:
                        return DeterminarAccion(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.DescargaFallida, this.idSolicitud).ToString();
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.ImportacionFallida:
                        return DeterminarAccion(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.ImportacionFallida, this.idSolicitud).ToString();
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.ExtraccionFallida:
                        return DeterminarAccion(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.ExtraccionFallida, this.idSolicitud).ToString();
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.RecuperacionFallida:
                        return DeterminarAccion(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.RecuperacionFallida, this.idSolicitud).ToString();
                    // Any other status, for example Nueva, EnProceso or Terminada, gets no action.
                    default:
                        return "";
                }
            }
            catch (System.Exception)
            {
                // An exception also yields the empty string, so a caller cannot tell a failure
                // apart from a status that simply has no action.
                return "";
            }
        }

        /// <summary>
        /// Determinar la accion para una solicitud
        /// </summary>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_AccionInfo.Acciones DeterminarAccion(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus estatus, string idSolicitud)
        {
            try
            {
                // The initial Preparar is overwritten by getNextStep at once; Preparar only
                // reaches the caller through the catch below.
                CLS_AccionInfo.Acciones accion = CLS_AccionInfo.Acciones.Preparar;
                int intentos = 0;
                // getNextStep maps the failure category to an action, and only the three decision
                // actions are handled. Any other result reaches the default throw and comes back
                // as Preparar.
                accion = rutassolicitudesBAL.getNextStep(estatus);

                switch (accion)
                {
                    case CLS_AccionInfo.Acciones.DeterminarFalla:
                        // The count is taken per user request, request and category, with
                        // idSolicitudUsuario read from the field set by getDescriptionAccionButton
                        // and idSolicitud from the parameter.
                        intentos = controlsolicitudesBAL.GetCantidadDeIntentos(this.idSolicitudUsuario, idSolicitud, estatus);
                        // A count of 0 or less resolves to the step for DetenidoPorEntorno, and
                        // one or more resolves to the step for PorDividir. For example, count 0
                        // asks getNextStep for DetenidoPorEntorno and count 3 asks it for
                        // PorDividir.
                        if (intentos < 1)
                            return rutassolicitudesBAL.getNextStep(CLS_EstatusInfo.valEstatus.DetenidoPorEntorno);
                        else
                            return rutassolicitudesBAL.getNextStep(CLS_EstatusInfo.valEstatus.PorDividir);
                    // Extraction failures have three tiers, each resolved again through
                    // getNextStep: count 0 gives ExtraccionDetenidaPorEntorno, count 1 gives
                    // PaqueteIcompleto, and count 2 or more gives PorDividir.
                    case CLS_AccionInfo.Acciones.DeterminarFallaExtraccion:
                        intentos = controlsolicitudesBAL.GetCantidadDeIntentos(this.idSolicitudUsuario, idSolicitud, estatus);
                        if (intentos < 1)
                            return rutassolicitudesBAL.getNextStep(CLS_EstatusInfo.valEstatus.ExtraccionDetenidaPorEntorno);
                        else if (intentos < 2)
                            return rutassolicitudesBAL.getNextStep(CLS_EstatusInfo.valEstatus.PaqueteIcompleto);
                        else
                            return rutassolicitudesBAL.getNextStep(CLS_EstatusInfo.valEstatus.PorDividir);
                    // Same three tiers as extraction, except that the first tier is
                    // ImportacionDetenidaPorEntorno.
                    case CLS_AccionInfo.Acciones.DeterminarFallaImportacion:
                        intentos = controlsolicitudesBAL.GetCantidadDeIntentos(this.idSolicitudUsuario, idSolicitud, estatus);
                        if (intentos < 1)
                            return rutassolicitudesBAL.getNextStep(CLS_EstatusInfo.valEstatus.ImportacionDetenidaPorEntorno);
                        else if (intentos < 2)
                            return rutassolicitudesBAL.getNextStep(CLS_EstatusInfo.valEstatus.PaqueteIcompleto);
                        else
                            return rutassolicitudesBAL.getNextStep(CLS_EstatusInfo.valEstatus.PorDividir);
                    // This throw is caught just below, so an unexpected action from getNextStep
                    // becomes Preparar.
                    default:
                        throw new System.Exception();
                }
            }
            catch
            {
                // Exceptions from getNextStep or GetCantidadDeIntentos also land here and return
                // Preparar.
                return CLS_AccionInfo.Acciones.Preparar;
            }
        }



        /// <summary>
        /// Runs the step named by a label and returns 1 when that step succeeded, 0 otherwise. A
        /// branch returns 1 only when its Execute* method returned non-zero. A zero result breaks
        /// out to the throw after the switch, and the catch turns that into 0.
        /// </summary>
        public int Execute(string accion)
        {
            try
            {
                // C# string switches compare ordinally and case-sensitively, so a label must match
                // exactly; a null label matches no case and falls to default.
                switch (accion)
                {
                    // This branch tests != 0 while the others test == 0 and break, but both forms
                    // give the same outcome.
                    case "Reintentar Descarga":
                        if (this.ExecuteReintentarDescarga() != 0)
                            return 1;
                        break;
                    case "Reintentar Extraccion":
                        if (this.ExecuteReintentarExtraccion() == 0)
                            break;
                        return 1;
                    case "Reintentar Importacion":
                        if (this.ExecuteReintentarImportacion() == 0)
                            break;
                        return 1;

                    // This label runs the date-range split instead of a retry.
                    case "Solicitud Nueva":
                        if (ExecuteDividir() == 0)
                            break;
                        return 1;
                    // Unknown labels throw and end up as 0, the same value a failed step produces.
                    default:
                        throw new System.Exception();
                }
                // Reached only after a break, that is when the chosen step returned 0; throwing
                // routes that case to the catch.
                throw new System.Exception();
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Re-queues the request for download. It loads the request by idSolicitud, sets its status
        /// to EnColaDescarga, saves it, and then saves a control record. It returns 1 on success
        /// and 0 when any step throws; if the lookup returns null, the property reads below throw
        /// and the result is 0.
        /// </summary>
        public int ExecuteReintentarDescarga()
        {
            try
            {
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo solicitudInfoSAT = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo();
                solicitudInfoSAT = solicitud_BAL.getSolicitudInfobyID(this.idSolicitud);
                // estatusN is a field, so this value stays visible to later calls on the same
                // instance.
                estatusN = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.EnColaDescarga;
                // The record pairs the converted previous and new status. Fecha round-trips the
                // current time through the sortable "s" format, which drops fractional seconds, so
                // 10:15:42.731 becomes 10:15:42. Statuses without a case in
                // ConvertToEstatusAuditaNet are stored as Desconocido.
                CLS_controlsolicitudInfo controlsolicitudInfo = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_AccionInfo.Acciones.ReintentarDescarga,
                    estatusA = ConvertToEstatusAuditaNet(estatusA),
                    estatusN = ConvertToEstatusAuditaNet(estatusN),
                    resultado = "Descargando",
                    Fecha = System.Convert.ToDateTime(System.DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = "5000",
                    mensaje = "Reintentando Descarga"
                };
                // The request's status is assigned after the control record is built, so both
                // carry the same new status.
                solicitudInfoSAT.EstatusAuditaNET = estatusN;
                solicitud_BAL.Save(solicitudInfoSAT);
                // The request is passed to Save before the control record. If this second save
                // throws, the method returns 0 even though the request's new status has already
                // been saved.
                controlsolicitudesBAL.Save(controlsolicitudInfo);
                return 1;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Same sequence as ExecuteReintentarDescarga, but the new status is PorImportar, and the
        /// record is filled property by property with the ReintentarImportacion action and the
        /// result "Importando".
        /// </summary>
        public int ExecuteReintentarImportacion()
        {
            try
            {
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo solicitudInfoSAT = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo();
                solicitudInfoSAT = solicitud_BAL.getSolicitudInfobyID(this.idSolicitud);
                estatusN = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.PorImportar;
                CLS_controlsolicitudInfo controlsolicitudInfo = new CLS_controlsolicitudInfo();
                controlsolicitudInfo.idsolicitud = solicitudInfoSAT.IdSolicitud;
                controlsolicitudInfo.idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario;
                controlsolicitudInfo.accion = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_AccionInfo.Acciones.ReintentarImportacion;
                controlsolicitudInfo.estatusA = ConvertToEstatusAuditaNet(estatusA);
                controlsolicitudInfo.estatusN = ConvertToEstatusAuditaNet(estatusN);
                controlsolicitudInfo.resultado = "Importando";
                controlsolicitudInfo.Fecha = System.Convert.ToDateTime(System.DateTime.Now.ToString("s"));
                controlsolicitudInfo.intentos = 0;
                controlsolicitudInfo.encola = 0;
                controlsolicitudInfo.codigo = "5000";
                controlsolicitudInfo.mensaje = "Reintentando Importacion";
                solicitudInfoSAT.EstatusAuditaNET = estatusN;
                solicitud_BAL.Save(solicitudInfoSAT);
                controlsolicitudesBAL.Save(controlsolicitudInfo);
                return 1;

            }
            catch
            {
                return 0;
            }


        }

        /// <summary>
        /// Same sequence again, with PorExtraer as the new status, ReintentarExtraccion as the
        /// action and "Extrayendo" as the result.
        /// </summary>
        public int ExecuteReintentarExtraccion()
        {
            try
            {
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo solicitudInfoSAT = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo();
                solicitudInfoSAT = solicitud_BAL.getSolicitudInfobyID(this.idSolicitud);
                estatusN = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.PorExtraer;
                CLS_controlsolicitudInfo controlsolicitudInfo = new CLS_controlsolicitudInfo();
                controlsolicitudInfo.idsolicitud = solicitudInfoSAT.IdSolicitud;
                controlsolicitudInfo.idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario;
                controlsolicitudInfo.accion = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_AccionInfo.Acciones.ReintentarExtraccion;
                controlsolicitudInfo.estatusA = ConvertToEstatusAuditaNet(estatusA);
                controlsolicitudInfo.estatusN = ConvertToEstatusAuditaNet(estatusN);
                controlsolicitudInfo.resultado = "Extrayendo";
                controlsolicitudInfo.Fecha = System.Convert.ToDateTime(System.DateTime.Now.ToString("s"));
                controlsolicitudInfo.intentos = 0;
                controlsolicitudInfo.encola = 0;
                controlsolicitudInfo.codigo = "5000";
                controlsolicitudInfo.mensaje = "Reintentando Extraccion";
                solicitudInfoSAT.EstatusAuditaNET = estatusN;
                solicitud_BAL.Save(solicitudInfoSAT);
                controlsolicitudesBAL.Save(controlsolicitudInfo);
                return 1;

            }
            catch
            {
                return 0;
            }


        }


        /// <summary>
        /// Splits the request's date range into two consecutive child requests, each saved with
        /// status Nueva. It then marks the original Finalizado and writes a control record. It
        /// returns 1 on success and 0 if any step throws, and it does not undo child saves made
        /// before a failure.
        /// </summary>
        public int ExecuteDividir()
        {
            try
            {
                // fFinal is declared outside the loops because the second pass starts from the end
                // value left by the first pass.
                System.DateTime fInit = default(System.DateTime);
                System.DateTime fFinal = default(System.DateTime);
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo solicitudInfoSAT = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo();
                solicitudInfoSAT = solicitud_BAL.getSolicitudInfobyID(this.idSolicitud);
                estatusN = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Finalizado;

                System.DateTime initDate = System.Convert.ToDateTime(solicitudInfoSAT.FechaInicial);
                System.DateTime lastDate = System.Convert.ToDateTime(solicitudInfoSAT.FechaFinal);
                // datesdif is lastDate minus initDate; a reversed range gives a negative span.
                System.TimeSpan datesdif = lastDate - initDate;

                // Days keeps only whole days, truncated toward zero: a span of 1 day 20 hours
                // gives 1, and one of 20 hours gives 0.
                int numDays = datesdif.Days;

                // Spans of at least one whole day are split by days; shorter or non-positive spans
                // are split by hours in the else branch.
                if (numDays > 0)
                {
                    // With exactly one day the offset stays at 1 instead of halving to 0. The
                    // first child then ends one day before lastDate and the second child starts one
                    // second after that.
                    if (numDays >= 2)
                    {
                        // Integer division: 10 days gives 5 and 7 days gives 3. For an odd count
                        // the first child gets the larger part, 4 of the 7 days.
                        numDays = numDays / 2;
                    }

                    // Exactly two passes run, and the second depends on fFinal from the first, so
                    // their order matters.
                    for (int i = 0; i <= 1; i++)
                    {
                        if (i == 0)
                        {
                            fInit = System.Convert.ToDateTime(initDate.ToString("s"));
                            // The first child runs from initDate, trimmed to whole seconds, to
                            // lastDate minus numDays days; for a 10-day range that is the first 5
                            // days.
                            fFinal = System.Convert.ToDateTime(lastDate.AddDays(-numDays));
                        }
                        else
                        {
                            // The second child starts one second after the first child's end. For
                            // the 10-day example it covers lastDate - 5 days plus one second through
                            // lastDate, so the two children neither overlap nor leave a gap.
                            fInit = System.Convert.ToDateTime(fFinal.AddSeconds(1).ToString("s"));
                            fFinal = System.Convert.ToDateTime(lastDate);
                        }



                        // Each call saves one child immediately, before the original request
                        // itself is changed.
                        BuildSolicitudInfoSAT(solicitudInfoSAT, fInit, fFinal);
                    }
                }
                else
                {
                    // Here the span is under one whole day or not positive, so it is halved in
                    // fractional hours; a 12-hour span gives halfHrs 6.
                    double time = datesdif.TotalHours;

                    double halfHrs = time / 2;

                    for (int i = 0; i <= 1; i++)
                    {
                        if (i == 0)
                        {
                            fInit = System.Convert.ToDateTime(initDate.ToString("s"));
                            // For a 12-hour range the first child ends 6 hours before lastDate,
                            // which is halfway through.
                            fFinal = System.Convert.ToDateTime(lastDate.AddHours(-halfHrs));
                        }
                        else
                        {
                            // Unlike the day branch, fFinal plus one second is converted without
                            // the "s" round-trip, so any fractional seconds are kept.
                            fInit = System.Convert.ToDateTime(fFinal.AddSeconds(1));
                            fFinal = System.Convert.ToDateTime(lastDate);
                        }



                        BuildSolicitudInfoSAT(solicitudInfoSAT, fInit, fFinal);
                    }

                }

                // The record is dated with the day only, because "yyyy-MM-dd" parsed back gives
                // midnight of the current day. Code "1001" and the result "Solicitud Dividida" set
                // it apart from the retry records, which use "5000".
                CLS_controlsolicitudInfo controlsolicitudInfo = new CLS_controlsolicitudInfo{
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_AccionInfo.Acciones.ReintentarExtraccion,
                    estatusA = ConvertToEstatusAuditaNet(estatusA),
                    estatusN = ConvertToEstatusAuditaNet(estatusN),
                    resultado = "Solicitud Dividida",
                    Fecha = System.Convert.ToDateTime(System.DateTime.Now.ToString("yyyy-MM-dd")),
                    intentos = 0,
                    encola = 0,
                    codigo = "1001",
                    mensaje = "La solicitud se ha dividido"
                };
                // Only the original request becomes Finalizado; its own date range is left
                // unchanged, and the two children carry the halves.
                solicitudInfoSAT.EstatusAuditaNET = estatusN;
                solicitud_BAL.Save(solicitudInfoSAT);
                controlsolicitudesBAL.Save(controlsolicitudInfo);
                return 1;

            }
            catch
            {
                return 0;
            }
        }



        /// <summary>
        /// Maps each request status to the status member of the same name, the form that the
        /// control records store.
        /// </summary>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus ConvertToEstatusAuditaNet(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus estatus)
        {
            try
            {
                switch (estatus)
                {
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Nueva: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Nueva;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Aceptada: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Aceptada;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.EnProceso: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.EnProceso;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Terminada: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Terminada;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Error: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Error;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Rechazada: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Rechazada;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Vencida: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Vencida;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Descargando: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Descargando;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Extrayendo: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Extrayendo;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Importando: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Importando;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.EsperaDescarga: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.EsperaDescarga;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Importada: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Importada;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.DescargaFallida: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.DescargaFallida;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.ExtraccionFallida: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.ExtraccionFallida;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.ImportacionFallida: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.ImportacionFallida;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Recuperacion: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Recuperacion;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.RecuperacionFallida: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.RecuperacionFallida;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Descargada: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Descargada;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.NoRespondida: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.NoRespondida;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Finalizado: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Finalizado;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.PorExtraer: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.PorExtraer;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.PorImportar: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.PorImportar;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.DetenidoPorEntorno: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.DetenidoPorEntorno;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.DetenidoPorSAT: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.DetenidoPorSAT;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Detenido: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Detenido;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.NoLogrado: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.NoLogrado;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.PorDividir: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.PorDividir;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Desconocido: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Desconocido;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.EnColaDescarga: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.EnColaDescarga;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.PorDescargar: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.PorDescargar;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Extraido: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Extraido;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.PaqueteIcompleto: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.PaqueteIcompleto;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.ImportacionDetenidaPorEntorno: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.ImportacionDetenidaPorEntorno;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.ExtraccionDetenidaPorEntorno: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.ExtraccionDetenidaPorEntorno;
                    case LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.aFinalizar: return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.aFinalizar;
                    // Any member not listed above throws here, and the catch returns it as
                    // Desconocido.
                    default: throw new System.Exception();
                }
            }
            catch
            {
                return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo.valEstatus.Desconocido;
            }

        }

        /// <summary>
        /// Builds and saves one child request covering FechaInicial to FechaFinal. It copies the
        /// requester, the RFCs, TipoSolicitud and Padre from the source, and starts the child as
        /// Nueva with the current time as FechaSolicitud. There is no try/catch, so a save failure
        /// propagates to ExecuteDividir's catch; otherwise it returns true, which the callers
        /// ignore.
        /// </summary>
        private bool BuildSolicitudInfoSAT(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo solicitudInfoSAT, System.DateTime FechaInicial, System.DateTime FechaFinal)
        {
            // IdSolicitud is left at its default instead of copying the source's id, and Padre
            // takes the source's own Padre value.
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo solicitudInfoSAT_BASE2 = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo
            {
                IdSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                FechaSolicitud = System.DateTime.Now,
                FechaInicial = FechaInicial,
                FechaFinal = FechaFinal,
                RFCSolicitante = solicitudInfoSAT.RFCSolicitante,
                RFCEmisor = solicitudInfoSAT.RFCEmisor,
                RFCReceptor = solicitudInfoSAT.RFCReceptor,
                EstatusAuditaNET = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo.Estatus.Nueva,
                TipoSolicitud = solicitudInfoSAT.TipoSolicitud,
                Padre = solicitudInfoSAT.Padre
            };
            solicitud_BAL.Save(solicitudInfoSAT_BASE2);
            return true;
        }
    }
}
