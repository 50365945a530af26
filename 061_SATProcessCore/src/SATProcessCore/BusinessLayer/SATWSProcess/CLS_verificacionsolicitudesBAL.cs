/*
 * Decides on and carries out recovery for a SAT request that has stalled or failed.
 * getDescriptionAccionButton stores the request ids and current status in fields. It maps that
 * status to one that DeterminarAccion passes to rutassolicitudesBAL.getNextStep, and returns the
 * chosen action's name, or an empty string when nothing applies. Execute then takes an action
 * label and runs one of the Execute methods, which read those same fields, so the description call
 * must come first on the same instance. Each Execute method rewrites the request through
 * solicitud_BAL and logs the move from old to new status through controlsolicitudesBAL.
 * VerificarEstatusSolicitudUsuario separately marks user requests as processing.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.EntityObjects.Enums;
using System;
using System.Collections.Generic;

namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Instance fields carry state from one call to the next, so interleaving calls for different
    /// requests on one instance mixes their ids and statuses.
    /// </summary>
    public class CLS_verificacionsolicitudesBAL
    {
        private string ConnectionString { get; set; }
        /// <summary>
        /// Request loaded by getDescriptionAccionButton only in its Error and Finalizado branch;
        /// DeterminarError reads its CodEstatus and ExecuteReintentarSolicitud saves it, and
        /// neither reloads it.
        /// </summary>
        private CLS_SolicitudInfo solicitudSAT;
        private CLS_rutasolicitudesBAL rutassolicitudesBAL;
        private CLS_EstatusBAL EstatusBAL;

        private CLS_controlsolicitudBAL controlsolicitudesBAL;
        /// <summary>
        /// Status each Execute method moves the request to; it is logged as EstatusN in the control
        /// record.
        /// </summary>
        private SolicitudSAT.Status estatusN;
        /// <summary>
        /// Status given to getDescriptionAccionButton; the Execute methods log it as EstatusA.
        /// </summary>
        private SolicitudSAT.Status estatusA;

        private CLS_Solicitud_BAL solicitud_BAL;
        /// <summary>
        /// Both ids are set by getDescriptionAccionButton; DeterminarAccion counts attempts for
        /// this pair, and the Execute methods load the request by idSolicitud.
        /// </summary>
        private string idSolicitudUsuario = string.Empty;
        private string idSolicitud = string.Empty;

        public CLS_verificacionsolicitudesBAL()
        {
            // Helpers get empty connection strings here, and EstatusBAL is only created by the
            // other constructor.
            controlsolicitudesBAL = new CLS_controlsolicitudBAL("");
            rutassolicitudesBAL = new CLS_rutasolicitudesBAL("");
            solicitud_BAL = new CLS_Solicitud_BAL("");
        }

        public CLS_verificacionsolicitudesBAL(string ConnectionString)
        {
            this.ConnectionString = ConnectionString;

            // The control and route helpers are built with an empty string and then given the
            // connection string through their property, while solicitud_BAL receives it in its
            // constructor.
            controlsolicitudesBAL = new CLS_controlsolicitudBAL("");
            controlsolicitudesBAL.ConnectionString = ConnectionString;

            rutassolicitudesBAL = new CLS_rutasolicitudesBAL("");
            rutassolicitudesBAL.ConnectionString = ConnectionString;

            solicitud_BAL = new CLS_Solicitud_BAL(ConnectionString);
            EstatusBAL = new CLS_EstatusBAL("");
        }

        /// <summary>
        /// Loads every user request and looks up each one's IdInterno with solicitud_BAL; if that
        /// finds a request in processing, the item is marked Procesando and saved, otherwise it is
        /// left unchanged.
        /// </summary>
        public void VerificarEstatusSolicitudUsuario()
        {
            CLS_SolicitudUsuario_BAL solicitudusuario_bal = new CLS_SolicitudUsuario_BAL(ConnectionString);
            List<CLS_SolicitudUsuario_Info> solicitudEncontrada = new List<CLS_SolicitudUsuario_Info>();

            solicitudEncontrada = solicitudusuario_bal.GetSolicitudesUsuario();

            // A null list means nothing to check; an empty list simply skips the loop.
            if (solicitudEncontrada == null)
                return;

            foreach (var item in solicitudEncontrada)
            {
                if (solicitud_BAL.GetSolicitudesByEstatusProcesando(item.IdInterno) != null)
                {
                    item.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                    solicitudusuario_bal.Save(item);
                }
            }
        }

        /// <summary>
        /// Returns the Acciones name to show on the action button for a request in status estatus,
        /// or "" when no action applies. It also stores both ids and the status in fields for
        /// DeterminarAccion and the later Execute call.
        /// </summary>
        public string getDescriptionAccionButton(SolicitudSAT.Status estatus, string idsolicitud, string idSolicitudUsuario)
        {
            try
            {
                idSolicitud = idsolicitud;
                this.idSolicitudUsuario = idSolicitudUsuario;
                estatusA = estatus;
                Acciones accionAEjecutar;

                switch (estatusA)
                {
                    // Rejected, expired and unanswered requests are all routed as Error.
                    case SolicitudSAT.Status.Rechazada:
                    case SolicitudSAT.Status.Vencida:
                    case SolicitudSAT.Status.NoRespondida:
                        accionAEjecutar = DeterminarAccion(SolicitudSAT.Status.Error, idSolicitud);
                        return accionAEjecutar.ToString();

                    // Each failure status is passed through unchanged, so the route table picks
                    // the step for that failure.
                    case SolicitudSAT.Status.DescargaFallida:
                        accionAEjecutar = DeterminarAccion(SolicitudSAT.Status.DescargaFallida, idSolicitud);
                        return accionAEjecutar.ToString();

                    case SolicitudSAT.Status.ImportacionFallida:
                        accionAEjecutar = DeterminarAccion(SolicitudSAT.Status.ImportacionFallida, idSolicitud);
                        return accionAEjecutar.ToString();

                    case SolicitudSAT.Status.ExtraccionFallida:
                        accionAEjecutar = DeterminarAccion(SolicitudSAT.Status.ExtraccionFallida, idSolicitud);
                        return accionAEjecutar.ToString();

                    case SolicitudSAT.Status.RecuperacionFallida:
                        accionAEjecutar = DeterminarAccion(SolicitudSAT.Status.RecuperacionFallida, idSolicitud);
                        return accionAEjecutar.ToString();

                    case SolicitudSAT.Status.Error:
                    case SolicitudSAT.Status.Finalizado:
                        // Only these two statuses load the request, which also fills solicitudSAT
                        // for DeterminarError. A missing request or code "5000" throws, and the
                        // catch turns that into an empty label; any other code is routed as Error.
                        solicitudSAT = solicitud_BAL.getSolicitudInfobyID(idSolicitud);
                        if (solicitudSAT == null)
                            throw new Exception("Para regresar espacio en blanco al no tener una accion a realizar");

                        if (solicitudSAT.CodEstatus != "5000")
                        {
                            accionAEjecutar = DeterminarAccion(SolicitudSAT.Status.Error, idsolicitud);
                            return accionAEjecutar.ToString();
                        }
                        else
                            throw new Exception("Para regresar espacio en blanco al no tener una accion a realizar");

                    // Statuses not listed, such as Nueva, have no action.
                    default:
                        return "";
                }
            }
            catch (Exception)
            {
                // Any failure yields an empty label rather than an exception reaching the caller.
                return "";
            }
        }

        /// <summary>
        /// Asks the route table for the next step of estatus. When that step is one of the
        /// Determinar placeholders, it resolves it into a concrete action by looking up the step of
        /// a substitute status, chosen by attempt count or SAT code. Any other step, and any
        /// exception, ends as Preparar.
        /// </summary>
        public Acciones DeterminarAccion(SolicitudSAT.Status estatus, string idSolicitud)
        {
            try
            {
                // This Preparar is overwritten on the next line; the catch is what actually
                // returns Preparar.
                Acciones accionAEjecutar = Acciones.Preparar;
                int contador = 0;
                accionAEjecutar = rutassolicitudesBAL.getNextStep(estatus);
                switch (accionAEjecutar)
                {
                    case Acciones.DeterminarFalla:
                        // Attempts already logged for this request pair and status: none gives
                        // DetenidoPorEntorno's step, one or more gives PorDividir's. Example:
                        // contador 0 → environment stop, contador 3 → split.
                        contador = controlsolicitudesBAL.GetCantidadDeIntentos(idSolicitudUsuario, idSolicitud, estatus);
                        if (contador < 1)
                            return rutassolicitudesBAL.getNextStep(SolicitudSAT.Status.DetenidoPorEntorno);
                        else
                            return rutassolicitudesBAL.getNextStep(SolicitudSAT.Status.PorDividir);

                    case Acciones.DeterminarFallaExtraccion:
                        // Three tiers: 0 attempts → ExtraccionDetenidaPorEntorno, 1 →
                        // PaqueteIcompleto, 2 or more → PorDividir.
                        contador = controlsolicitudesBAL.GetCantidadDeIntentos(idSolicitudUsuario, idSolicitud, estatus);
                        if (contador < 1)
                            return rutassolicitudesBAL.getNextStep(SolicitudSAT.Status.ExtraccionDetenidaPorEntorno);
                        if (contador < 2)
                            return rutassolicitudesBAL.getNextStep(SolicitudSAT.Status.PaqueteIcompleto);
                        else
                            return rutassolicitudesBAL.getNextStep(SolicitudSAT.Status.PorDividir);

                    case Acciones.DeterminarFallaImportacion:
                        // Same tiers as extraction, with ImportacionDetenidaPorEntorno for the
                        // first.
                        contador = controlsolicitudesBAL.GetCantidadDeIntentos(idSolicitudUsuario, idSolicitud, estatus);
                        if (contador < 1)
                            return rutassolicitudesBAL.getNextStep(SolicitudSAT.Status.ImportacionDetenidaPorEntorno);
                        if (contador < 2)
                            return rutassolicitudesBAL.getNextStep(SolicitudSAT.Status.PaqueteIcompleto);
                        else
                            return rutassolicitudesBAL.getNextStep(SolicitudSAT.Status.PorDividir);

                    case Acciones.DeterminarError:
                        // Reads the SAT code of the request cached in solicitudSAT; if none has
                        // been cached, the null access is caught and Preparar is returned.
                        switch (solicitudSAT.CodEstatus)
                        {
                            case "5003": //reducir consulta
                            case "5004": //reducir consulta
                            case "5005": //reducir consulta
                                return rutassolicitudesBAL.getNextStep(SolicitudSAT.Status.PorDividir);
                            case "404":
                                return rutassolicitudesBAL.getNextStep(SolicitudSAT.Status.Reintento);
                            default:
                                // Any other code falls to the catch and yields Preparar.
                                throw new Exception("Cuando no se cumple ninguna condicion regresa una excepcion");
                        }

                    default:
                        throw new Exception();

                }

            }
            catch
            {
                return Acciones.Preparar;
            }
        }

        /// <summary>
        /// Runs the step named by a button label and returns 1 on success, 0 otherwise. A helper
        /// returning 0 and an unknown label both throw into the catch, so the caller sees only 0
        /// and not the reason. Example: "Reintentar Importacion" for a request that can't be loaded
        /// returns 0.
        /// </summary>
        public int Execute(string accion)
        {
            try
            {
                switch (accion)
                {
                    case "Reintentar Descarga":
                        if (ExecuteReintentarDescarga() != 0) return 1;
                        throw new Exception();

                    case "Reintentar Extraccion":
                        if (ExecuteReintentarExtraccion() != 0) return 1;
                        throw new Exception();

                    case "Reintentar Importacion":
                        if (ExecuteReintentarImportacion() != 0) return 1;
                        throw new Exception();

                    // This label splits the request's date range rather than resending it.
                    case "Solicitud Nueva":
                        if (ExecuteDividir() != 0) return 1;
                        throw new Exception();

                    case "Reintentar el envio de la solicitud":
                        if (ExecuteReintentarSolicitud() != 0) return 1;
                        throw new Exception();

                    default:
                        throw new Exception();

                }
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Puts the cached request back to Nueva with code 5000 so it is sent again. Unlike the
        /// other retries it does not reload the request, so it needs solicitudSAT from an earlier
        /// getDescriptionAccionButton call on an Error or Finalizado request; otherwise the null
        /// access makes it return 0.
        /// </summary>
        private int ExecuteReintentarSolicitud()
        {
            try
            {

                CLS_SolicitudInfo _solicitudinfosolicitudinfosolicitudinfo = solicitudSAT;
                estatusN = SolicitudSAT.Status.Nueva;
                // Fecha goes through the sortable "s" format and back, which drops fractional
                // seconds, e.g. 10:15:30.742 becomes 10:15:30.
                CLS_controlsolicitudInfo _controlsolicitudinfo = new CLS_controlsolicitudInfo()
                {
                    Idsolicitud = _solicitudinfosolicitudinfosolicitudinfo.IdSolicitud,
                    IdSolicitudUsuario = _solicitudinfosolicitudinfosolicitudinfo.IdSolicitudUsuario,
                    Accion = Acciones.ReintentarDescarga,
                    EstatusA = ConvertToEstatusAuditaNet(estatusA),
                    EstatusN = ConvertToEstatusAuditaNet(estatusN),
                    Resultado = "Reintentando",
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    Intentos = 0,
                    EnCola = 0,
                    Codigo = "5000",
                    Mensaje = "Reintentando solicitud"
                };
                // The message is looked up by the code just set; if DiccionarioCodigos lacks it,
                // the lookup throws and the method returns 0 before anything is saved.
                _solicitudinfosolicitudinfosolicitudinfo.CodEstatus = "5000";
                _solicitudinfosolicitudinfosolicitudinfo.Mensaje = EstatusBAL.DiccionarioCodigos[_solicitudinfosolicitudinfosolicitudinfo.CodEstatus];
                _solicitudinfosolicitudinfosolicitudinfo.EstatusAuditaNET = estatusN;

                // The request is saved before the control record, so if the second save fails the
                // method returns 0 even though the request has already changed.
                solicitud_BAL.Save(_solicitudinfosolicitudinfosolicitudinfo);
                controlsolicitudesBAL.Save(_controlsolicitudinfo);
                return 1;

            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Reloads the request by the stored idSolicitud, queues it for download again
        /// (EnColaDescarga) with code 5000, and logs the move from estatusA. A missing request
        /// makes the property reads throw, and the method returns 0.
        /// </summary>
        public int ExecuteReintentarDescarga()
        {
            try
            {
                // The empty instance is replaced at once by the loaded one.
                CLS_SolicitudInfo _solicitudinfosolicitudinfosolicitudinfo = new CLS_SolicitudInfo();
                _solicitudinfosolicitudinfosolicitudinfo = solicitud_BAL.getSolicitudInfobyID(idSolicitud);
                estatusN = SolicitudSAT.Status.EnColaDescarga;
                CLS_controlsolicitudInfo _controlsolicitudinfo = new CLS_controlsolicitudInfo
                {
                    Idsolicitud = _solicitudinfosolicitudinfosolicitudinfo.IdSolicitud,
                    IdSolicitudUsuario = _solicitudinfosolicitudinfosolicitudinfo.IdSolicitudUsuario,
                    Accion = Acciones.ReintentarDescarga,
                    EstatusA = ConvertToEstatusAuditaNet(estatusA),
                    EstatusN = ConvertToEstatusAuditaNet(estatusN),
                    Resultado = "Descargando",
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    Intentos = 0,
                    EnCola = 0,
                    Codigo = "5000",
                    Mensaje = "Reintentando Descarga"
                };
                _solicitudinfosolicitudinfosolicitudinfo.CodEstatus = "5000";
                _solicitudinfosolicitudinfosolicitudinfo.Mensaje = EstatusBAL.DiccionarioCodigos[_solicitudinfosolicitudinfosolicitudinfo.CodEstatus];
                _solicitudinfosolicitudinfosolicitudinfo.EstatusAuditaNET = estatusN;

                solicitud_BAL.Save(_solicitudinfosolicitudinfosolicitudinfo);
                controlsolicitudesBAL.Save(_controlsolicitudinfo);
                return 1;

            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Same steps as the download retry, but the new status is PorImportar.
        /// </summary>
        public int ExecuteReintentarImportacion()
        {
            try
            {
                CLS_SolicitudInfo _solicitudinfosolicitudinfosolicitudinfo = new CLS_SolicitudInfo();
                _solicitudinfosolicitudinfosolicitudinfo = solicitud_BAL.getSolicitudInfobyID(idSolicitud);
                estatusN = SolicitudSAT.Status.PorImportar;
                CLS_controlsolicitudInfo _controlsolicitudinfo = new CLS_controlsolicitudInfo
                {
                    Idsolicitud = _solicitudinfosolicitudinfosolicitudinfo.IdSolicitud,
                    IdSolicitudUsuario = _solicitudinfosolicitudinfosolicitudinfo.IdSolicitudUsuario,
                    Accion = Acciones.ReintentarImportacion,
                    EstatusA = ConvertToEstatusAuditaNet(estatusA),
                    EstatusN = ConvertToEstatusAuditaNet(estatusN),
                    Resultado = "Importando",
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    Intentos = 0,
                    EnCola = 0,
                    Codigo = "5000",
                    Mensaje = "Reintentando Importacion"
                };
                _solicitudinfosolicitudinfosolicitudinfo.CodEstatus = "5000";
                _solicitudinfosolicitudinfosolicitudinfo.Mensaje = EstatusBAL.DiccionarioCodigos[_solicitudinfosolicitudinfosolicitudinfo.CodEstatus];
                _solicitudinfosolicitudinfosolicitudinfo.EstatusAuditaNET = estatusN;

                solicitud_BAL.Save(_solicitudinfosolicitudinfosolicitudinfo);
                controlsolicitudesBAL.Save(_controlsolicitudinfo);
                return 1;

            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Same steps again, moving the request to PorExtraer.
        /// </summary>
        public int ExecuteReintentarExtraccion()
        {
            try
            {
                CLS_SolicitudInfo _solicitudinfosolicitudinfosolicitudinfo = new CLS_SolicitudInfo();
                _solicitudinfosolicitudinfosolicitudinfo = solicitud_BAL.getSolicitudInfobyID(idSolicitud);
                estatusN = SolicitudSAT.Status.PorExtraer;
                CLS_controlsolicitudInfo _controlsolicitudinfo = new CLS_controlsolicitudInfo
                {
                    Idsolicitud = _solicitudinfosolicitudinfosolicitudinfo.IdSolicitud,
                    IdSolicitudUsuario = _solicitudinfosolicitudinfosolicitudinfo.IdSolicitudUsuario,
                    Accion = Acciones.ReintentarExtraccion,
                    EstatusA = ConvertToEstatusAuditaNet(estatusA),
                    EstatusN = ConvertToEstatusAuditaNet(estatusN),
                    Resultado = "Extrayendo",
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    Intentos = 0,
                    EnCola = 0,
                    Codigo = "5000",
                    Mensaje = "Reintentando Extraccion"
                };
                _solicitudinfosolicitudinfosolicitudinfo.CodEstatus = "5000";
                _solicitudinfosolicitudinfosolicitudinfo.Mensaje = EstatusBAL.DiccionarioCodigos[_solicitudinfosolicitudinfosolicitudinfo.CodEstatus];
                _solicitudinfosolicitudinfosolicitudinfo.EstatusAuditaNET = estatusN;

                solicitud_BAL.Save(_solicitudinfosolicitudinfosolicitudinfo);
                controlsolicitudesBAL.Save(_controlsolicitudinfo);
                return 1;

            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Replaces one request with two new Nueva requests, one for each half of its date range.
        /// It then marks the original Finalizado and logs code 1001. Returns 1 on success and 0 on
        /// any exception. The original is updated only after both halves are saved, but a failure
        /// on the second half leaves the first one saved.
        /// </summary>
        public int ExecuteDividir()
        {
            try
            {
                DateTime nuevaFechaInicial, nuevaFechaFinal;
                nuevaFechaInicial = new DateTime();
                nuevaFechaFinal = new DateTime();
                CLS_SolicitudInfo solicitudInfoActualAuditaNET = new CLS_SolicitudInfo();
                solicitudInfoActualAuditaNET = solicitud_BAL.getSolicitudInfobyID(idSolicitud);
                estatusN = SolicitudSAT.Status.Finalizado;

                //Se calcula la nueva fecha
                DateTime FechaI = Convert.ToDateTime(solicitudInfoActualAuditaNET.FechaInicial);
                DateTime FechaF = Convert.ToDateTime(solicitudInfoActualAuditaNET.FechaFinal);
                TimeSpan Ts = FechaF - FechaI;
                // Ts.Days counts whole days only, so a span of 1 day 20 hours gives 1 and still
                // takes the day branch.
                int Dia = Ts.Days;
                CLS_controlsolicitudInfo _controlsolicitudinfo;
                // Two passes: t = 0 builds the half that starts at FechaI, and t = 1 the half that
                // ends at FechaF; each is saved as soon as it is built.
                if (Dia > 0)
                {
                    // With a span of exactly 1 day, Dia stays 1. Example: 1st to 9th is 8 days, so
                    // Dia is 4; the first half runs to the 5th and the second from one second
                    // later to the 9th.
                    if (Dia >= 2)
                    {
                        // Integer division rounds down: 1st to 10th is 9 days, so Dia is 4 and the
                        // first half, measured back from the end, runs to the 6th and gets the
                        // extra day.
                        Dia = Dia / 2;
                    }
                    for (int t = 0; t <= 1; t++)
                    {
                        if (t == 0)
                        {
                            nuevaFechaInicial = Convert.ToDateTime(FechaI.ToString("s"));
                            nuevaFechaFinal = Convert.ToDateTime(FechaF.AddDays(-Dia));
                        }
                        else
                        {

                            // The second half starts one second after the first half ends, so no
                            // moment falls in both requests and none is left out.
                            nuevaFechaInicial = Convert.ToDateTime(nuevaFechaFinal.AddSeconds(1).ToString("s"));
                            nuevaFechaFinal = Convert.ToDateTime(FechaF);

                        }
                        BuildSolicitudInfoSAT(solicitudInfoActualAuditaNET, nuevaFechaInicial, nuevaFechaFinal);
                    }
                }
                else
                {
                    // Under one whole day the span is halved in fractional hours: 00:00 to 12:00
                    // gives Horas 6, so the halves are 00:00–06:00 and 06:00:01–12:00.
                    double Horas = Ts.TotalHours / 2;
                    for (int t = 0; t <= 1; t++)
                    {
                        if (t == 0)
                        {
                            nuevaFechaInicial = Convert.ToDateTime(FechaI.ToString("s"));
                            nuevaFechaFinal = Convert.ToDateTime(FechaF.AddHours(-Horas));
                        }
                        else
                        {

                            // This boundary keeps any fractional seconds, because it skips the "s"
                            // round-trip used in the day branch.
                            nuevaFechaInicial = Convert.ToDateTime(nuevaFechaFinal.AddSeconds(+1));
                            nuevaFechaFinal = Convert.ToDateTime(FechaF);

                        }
                        BuildSolicitudInfoSAT(solicitudInfoActualAuditaNET, nuevaFechaInicial, nuevaFechaFinal);
                    }
                }
                // This Fecha keeps only the date, through the "yyyy-MM-dd" round-trip, unlike the
                // other control records, which keep the time to the second.
                _controlsolicitudinfo = new CLS_controlsolicitudInfo
                {
                    Idsolicitud = solicitudInfoActualAuditaNET.IdSolicitud,
                    IdSolicitudUsuario = solicitudInfoActualAuditaNET.IdSolicitudUsuario,
                    Accion = Acciones.ReintentarExtraccion,
                    EstatusA = ConvertToEstatusAuditaNet(estatusA),
                    EstatusN = ConvertToEstatusAuditaNet(estatusN),
                    Resultado = "Solicitud Dividida",
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("yyyy-MM-dd")),
                    Intentos = 0,
                    EnCola = 0,
                    Codigo = "1001",
                    Mensaje = "La solicitud se ha dividido"
                };
                // The original keeps its CodEstatus; only its message and status change.
                solicitudInfoActualAuditaNET.Mensaje = "La solicitud se ha dividido";
                solicitudInfoActualAuditaNET.EstatusAuditaNET = estatusN;
                solicitud_BAL.Save(solicitudInfoActualAuditaNET);
                controlsolicitudesBAL.Save(_controlsolicitudinfo);

                return 1;

            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Returns each listed status unchanged; any status not listed, such as Reintento, becomes
        /// Desconocido through the thrown exception.
        /// </summary>
        public SolicitudSAT.Status ConvertToEstatusAuditaNet(SolicitudSAT.Status estatus)
        {
            try
            {
                switch (estatus)
                {
                    case SolicitudSAT.Status.Nueva:
                        return SolicitudSAT.Status.Nueva;
                    case SolicitudSAT.Status.Aceptada:
                        return SolicitudSAT.Status.Aceptada;
                    case SolicitudSAT.Status.EnProceso:
                        return SolicitudSAT.Status.EnProceso;
                    case SolicitudSAT.Status.Terminada:
                        return SolicitudSAT.Status.Terminada;
                    case SolicitudSAT.Status.Error:
                        return SolicitudSAT.Status.Error;
                    case SolicitudSAT.Status.Rechazada:
                        return SolicitudSAT.Status.Rechazada;
                    case SolicitudSAT.Status.Vencida:
                        return SolicitudSAT.Status.Vencida;

                    case SolicitudSAT.Status.Descargando:
                        return SolicitudSAT.Status.Descargando;
                    case SolicitudSAT.Status.Extrayendo:
                        return SolicitudSAT.Status.Extrayendo;
                    case SolicitudSAT.Status.Importando:
                        return SolicitudSAT.Status.Importando;

                    case SolicitudSAT.Status.EsperaDescarga:
                        return SolicitudSAT.Status.EsperaDescarga;
                    case SolicitudSAT.Status.Importada:
                        return SolicitudSAT.Status.Importada;

                    case SolicitudSAT.Status.DescargaFallida:
                        return SolicitudSAT.Status.DescargaFallida;
                    case SolicitudSAT.Status.ExtraccionFallida:
                        return SolicitudSAT.Status.ExtraccionFallida;
                    case SolicitudSAT.Status.ImportacionFallida:
                        return SolicitudSAT.Status.ImportacionFallida;

                    case SolicitudSAT.Status.Recuperacion:
                        return SolicitudSAT.Status.Recuperacion;
                    case SolicitudSAT.Status.RecuperacionFallida:
                        return SolicitudSAT.Status.RecuperacionFallida;
                    case SolicitudSAT.Status.Descargada:
                        return SolicitudSAT.Status.Descargada;
                    case SolicitudSAT.Status.NoRespondida:
                        return SolicitudSAT.Status.NoRespondida;

                    case SolicitudSAT.Status.Finalizado:
                        return SolicitudSAT.Status.Finalizado;
                    case SolicitudSAT.Status.PorExtraer:
                        return SolicitudSAT.Status.PorExtraer;
                    case SolicitudSAT.Status.PorImportar:
                        return SolicitudSAT.Status.PorImportar;

                    case SolicitudSAT.Status.DetenidoPorEntorno:
                        return SolicitudSAT.Status.DetenidoPorEntorno;
                    case SolicitudSAT.Status.DetenidoPorSAT:
                        return SolicitudSAT.Status.DetenidoPorSAT;
                    case SolicitudSAT.Status.Detenido:
                        return SolicitudSAT.Status.Detenido;
                    case SolicitudSAT.Status.NoLogrado:
                        return SolicitudSAT.Status.NoLogrado;
                    case SolicitudSAT.Status.PorDividir:
                        return SolicitudSAT.Status.PorDividir;
                    case SolicitudSAT.Status.Desconocido:
                        return SolicitudSAT.Status.Desconocido;
                    case SolicitudSAT.Status.EnColaDescarga:
                        return SolicitudSAT.Status.EnColaDescarga;
                    case SolicitudSAT.Status.PorDescargar:
                        return SolicitudSAT.Status.PorDescargar;
                    case SolicitudSAT.Status.Extraido:
                        return SolicitudSAT.Status.Extraido;

                    case SolicitudSAT.Status.PaqueteIcompleto:
                        return SolicitudSAT.Status.PaqueteIcompleto;
                    case SolicitudSAT.Status.ImportacionDetenidaPorEntorno:
                        return SolicitudSAT.Status.ImportacionDetenidaPorEntorno;
                    case SolicitudSAT.Status.ExtraccionDetenidaPorEntorno:
                        return SolicitudSAT.Status.ExtraccionDetenidaPorEntorno;
                    case SolicitudSAT.Status.aFinalizar:
                        return SolicitudSAT.Status.aFinalizar;

                    default:
                        throw new Exception();
                }

            }
            catch
            {
                return SolicitudSAT.Status.Desconocido;
            }
        }

        /// <summary>
        /// Creates and saves a child request. It copies the user id, RFCs, request type and Padre
        /// from the source, uses the given bounds, sets status Nueva and sets FechaSolicitud to
        /// now. Returns true whenever Save does not throw; ExecuteDividir ignores the value.
        /// </summary>
        private bool BuildSolicitudInfoSAT(CLS_SolicitudInfo solicitudInfoSAT, DateTime FechaInicial, DateTime FechaFinal)
        {
            CLS_SolicitudInfo _solicitudinfo = new CLS_SolicitudInfo
            {
                IdSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,

                FechaSolicitud = DateTime.Now,
                FechaInicial = FechaInicial,
                FechaFinal = FechaFinal,
                RFCSolicitante = solicitudInfoSAT.RFCSolicitante,
                RFCEmisor = solicitudInfoSAT.RFCEmisor,
                RFCReceptor = solicitudInfoSAT.RFCReceptor,
                EstatusAuditaNET = SolicitudSAT.Status.Nueva,
                TipoSolicitud = solicitudInfoSAT.TipoSolicitud,

                Padre = solicitudInfoSAT.Padre
            };
            solicitud_BAL.Save(_solicitudinfo);
            return true;
        }
    }
}
