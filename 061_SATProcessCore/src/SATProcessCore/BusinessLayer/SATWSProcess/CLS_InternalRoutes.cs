/*
 * Turns the result of one processing step for a SAT request into its next status and the message
 * to store with it. A step is described by a result code, the request's current status and the
 * action just taken. Callers get the one shared instance through GetInstance and call
 * GetNextRoute. That method returns a fixed error route for code "999" and otherwise searches the
 * Routes table for an entry matching all three values. When nothing matches, it logs the inputs
 * and returns a new stop route. Messages for many codes come from the static StatusBal object's
 * DiccionarioCodigos, keyed by the code string.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.Global;
using System;
using System.Collections.Generic;
using System.Text;

namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Each lookup key is the triple of code, current status and action; the route found supplies
    /// NewStatus and Message. Only the private constructor can create an instance, so GetInstance
    /// is the way in.
    /// </summary>
    public class CLS_InternalRoutes
    {
        #region Singleton
        /// <summary>
        /// Stays null until the first GetInstance call, which creates the instance; every later
        /// call returns that same object.
        /// </summary>
        private static CLS_InternalRoutes internalInstance = null;
        #endregion

        #region Atributos
        #region NUEVO IMPLEMENTACION
        /// <summary>
        /// Built once with an empty string argument. ERROR_ROUTE and many Routes entries read their
        /// messages from its DiccionarioCodigos. It must stay declared above ERROR_ROUTE: static
        /// field initializers run in textual order, so moving it lower would leave it null when
        /// ERROR_ROUTE reads it during type initialization.
        /// </summary>
        private static CLS_EstatusBAL StatusBal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_EstatusBAL("");
        #endregion NUEVO IMPLEMENTACION
        /// <summary>
        /// This is the fallback for any code, status and action combination not found in Routes.
        /// On every miss GetNextRoute builds a new route like it, carrying the caller's code and
        /// current status. Its NewStatus is always Detenido.
        /// </summary>
        private static Route DEFAULT_ROUTE = new Route("5000",
            SolicitudSAT.Status.Detenido,
            Acciones.Detener,
            SolicitudSAT.Status.Detenido,
            "La solicitud a sido detenida.");

        /// <summary>
        /// Returned for code "999" with any status or action, without searching Routes. Its
        /// CurrentStatus is Error while its NewStatus is ErrorInterno. It is one shared object with
        /// public setters, so a caller that modifies the returned route changes what every later
        /// "999" lookup receives.
        /// </summary>
        private static Route ERROR_ROUTE = new Route("999",
            SolicitudSAT.Status.Error,
            Acciones.ErrorInterno,
            SolicitudSAT.Status.ErrorInterno,
            StatusBal.DiccionarioCodigos["999"]);
        #endregion Atributos
        /// <summary>
        /// Transition table searched by GetNextRoute, which uses the first entry whose code, status
        /// and action all match, so entry order decides between equal keys. The action is part of
        /// the key: with "5000" and Terminada, Verificar keeps Terminada, while PrepararDescarga
        /// moves to EnColaDescarga. The "5000" rows chain Terminada through EnColaDescarga,
        /// PorDescargar, Descargando, Descargada, PorExtraer, Extrayendo, Extraido, PorImportar,
        /// Importando, Importada and aFinalizar to Finalizado. Other codes send the request aside,
        /// for example to DescargaFallida, PorDividir, Detenido or Vencida. The list is built when
        /// the instance is constructed. It is a public mutable field, so changes made through the
        /// shared instance affect all callers.
        /// </summary>
        public List<Route> Routes = new List<Route>
        {
            #region PROPUESTA 2
                #region NUEVA SOLICITUD
                    // APARECE CUANDO LA SOLICITUD FUE CREADA EXITOSAMENTE
                    new Route("5000",  SolicitudSAT.Status.Nueva, Acciones.Enviar, SolicitudSAT.Status.Nueva, "Solicitud enviada exitosamente"),
                    // SI LA SOLICITUD ESTA ACEPTADA PERO EL WS AUN NO CAMBIA A EN PROCESO, ALGO PASO, VOLVER A VERIFICAR
                    new Route("5000",  SolicitudSAT.Status.Aceptada, Acciones.Verificar, SolicitudSAT.Status.Aceptada, "La solicitud aun esta en proceso"),
                    new Route("5000",  SolicitudSAT.Status.EnProceso, Acciones.Verificar, SolicitudSAT.Status.EnProceso, "La solicitud aun esta en proceso"),
                    new Route("5000",  SolicitudSAT.Status.Terminada, Acciones.Verificar, SolicitudSAT.Status.Terminada, "Solicitud Terminada"),
                #endregion NUEVA SOLICITUD
                #region DESCARGA
                    // APARECE CUANDO SE ENCONTRARON PAQUETES A DESCARGAR
                    new Route("5000",  SolicitudSAT.Status.Terminada, Acciones.PrepararDescarga, SolicitudSAT.Status.EnColaDescarga, "Se esta preparando la descarga"),
                    // APARECE CUANDO LA SOLICITUD ESTA EN LA COLA DE DESCARGA
                    new Route("5000",  SolicitudSAT.Status.EnColaDescarga, Acciones.Esperar, SolicitudSAT.Status.PorDescargar, "Validando requerimientos del sistema"),
                    // APARECE CUANDO LA DESCARGA ESTA EN ESPERA. (REQUISITOS / CUOTA)
                    new Route("5000",  SolicitudSAT.Status.PorDescargar, Acciones.Descargar, SolicitudSAT.Status.Descargando,  "Iniciando descarga de paquetes"),
                    new Route("5000",  SolicitudSAT.Status.Descargando, Acciones.ValidarAvance, SolicitudSAT.Status.Descargada, "Paquetes descargados"),
                #endregion DESCARGA
                #region PORTAREAS EMPAQUETAR Y EXTRAER
                    // SOLO APARECE UNA VEZ
                    new Route("5000",  SolicitudSAT.Status.Descargada, Acciones.MarcarDescargada, SolicitudSAT.Status.PorExtraer, "Preparando extracción de paquetes"),
                    // APARECE CUANDO LA EXTRACCION SE ESTA REALIZANDO
                    new Route("5000",  SolicitudSAT.Status.PorExtraer, Acciones.Extraer, SolicitudSAT.Status.Extrayendo, "Extrayendo Paquetes"),
                    // APARECE CUANDO LA EXTRACCION FINALIZO
                    new Route("5000",  SolicitudSAT.Status.Extrayendo, Acciones.ValidarAvanceExtraccion, SolicitudSAT.Status.Extraido, "Paquetes Extraidos"),
                    // SOLO APARECE UNA VEZ
                    new Route("5000",  SolicitudSAT.Status.Extraido, Acciones.MarcarExtraido, SolicitudSAT.Status.PorImportar, "Preparando Importación de paquetes"),
                    // APARECE CUANDO LA IMPORTACION ESTA EN PROCESO
                    new Route("5000",  SolicitudSAT.Status.PorImportar, Acciones.Importar, SolicitudSAT.Status.Importando, "Importando paquetes"),
                    // APARECE CUANDO LA IMPORTACION FINALIZO
                    new Route("5000",  SolicitudSAT.Status.Importando, Acciones.ValidarImportacion, SolicitudSAT.Status.Importada, "Paquetes Importados"),
                    // SOLO APARECE UNA VEZ
                    new Route("5000",  SolicitudSAT.Status.Importada, Acciones.MarcarImportado, SolicitudSAT.Status.aFinalizar, "Finalizando Solicitud"),
                    new Route("5000",  SolicitudSAT.Status.aFinalizar, Acciones.Terminar, SolicitudSAT.Status.Finalizado, "Solicitud Finalizada"),
                #endregion PORTAREAS EMPAQUETAR Y EXTRAER

                #region CÓDIGOS DE ERROR
                    new Route("404", SolicitudSAT.Status.Nueva, Acciones.Enviar, SolicitudSAT.Status.Nueva, StatusBal.DiccionarioCodigos["404"]),
                    new Route("302", SolicitudSAT.Status.Nueva, Acciones.Enviar, SolicitudSAT.Status.Nueva, StatusBal.DiccionarioCodigos["302"]),
                    new Route("303", SolicitudSAT.Status.Nueva, Acciones.Enviar, SolicitudSAT.Status.Nueva, StatusBal.DiccionarioCodigos["303"]),
                    new Route("304", SolicitudSAT.Status.Nueva, Acciones.Enviar, SolicitudSAT.Status.Nueva, StatusBal.DiccionarioCodigos["304"]),
                    new Route("305", SolicitudSAT.Status.Nueva, Acciones.Enviar, SolicitudSAT.Status.Nueva, StatusBal.DiccionarioCodigos["305"]),
                    new Route("1001", SolicitudSAT.Status.Nueva, Acciones.Enviar, SolicitudSAT.Status.Nueva, StatusBal.DiccionarioCodigos["1001"]),
                    new Route("5002", SolicitudSAT.Status.Nueva, Acciones.Enviar, SolicitudSAT.Status.PorDividir, StatusBal.DiccionarioCodigos["5002"]),
                    new Route("5003", SolicitudSAT.Status.Nueva, Acciones.Enviar, SolicitudSAT.Status.PorDividir, StatusBal.DiccionarioCodigos["5003"]),
                    new Route("5004", SolicitudSAT.Status.Nueva, Acciones.Enviar, SolicitudSAT.Status.PorDividir, StatusBal.DiccionarioCodigos["5004"]),
                    new Route("5005", SolicitudSAT.Status.Nueva, Acciones.Enviar, SolicitudSAT.Status.PorDividir, StatusBal.DiccionarioCodigos["5005"]),
                    new Route("5000", SolicitudSAT.Status.Vencida, Acciones.Preparar, SolicitudSAT.Status.Expirada, "Solicitud detenida por vencimiento"),
                    new Route("5000", SolicitudSAT.Status.Finalizado, Acciones.Preparar, SolicitudSAT.Status.Dividida, "Solicitud detenida por division"),
                    new Route("5000", SolicitudSAT.Status.PorDividir, Acciones.Preparar, SolicitudSAT.Status.Dividida, StatusBal.DiccionarioCodigos["1007"]),
                    new Route("1007", SolicitudSAT.Status.Finalizado, Acciones.Dividir, SolicitudSAT.Status.Dividida, StatusBal.DiccionarioCodigos["1007"]),
                    new Route("1007", SolicitudSAT.Status.PorDividir, Acciones.Dividir, SolicitudSAT.Status.Dividida, "Solicitud dividida por error"),
                    new Route("1007", SolicitudSAT.Status.Vencida, Acciones.Dividir, SolicitudSAT.Status.Expirada, "Solicitud dividida por vencimiento"),
                    new Route("5000", SolicitudSAT.Status.Expirada, Acciones.Preparar, SolicitudSAT.Status.Expirada, "Solicitud detenida por vencimiento"),
                    new Route("1007", SolicitudSAT.Status.Expirada, Acciones.Dividir, SolicitudSAT.Status.Expirada, "Solicitud detenida por vencimiento"),
                    new Route("5000", SolicitudSAT.Status.Dividida, Acciones.Preparar, SolicitudSAT.Status.Dividida, "Solicitud detenida por division"),
                    new Route("1007", SolicitudSAT.Status.Dividida, Acciones.Dividir, SolicitudSAT.Status.Dividida, "Solicitud detenida por division"),
                    new Route("1008", SolicitudSAT.Status.Vencida, Acciones.Dividir, SolicitudSAT.Status.Dividida, "La solicitud ha sido dividida"),
                    new Route("1015", SolicitudSAT.Status.DivisionMaximaAlcanzada, Acciones.Dividir, SolicitudSAT.Status.DivisionMaximaAlcanzada, "La solicitud se descartara"),
                    new Route("5000", SolicitudSAT.Status.DivisionMaximaAlcanzada, Acciones.Descartar, SolicitudSAT.Status.Descartada, "La solicitud ha sido descartada"),
                    new Route("1007", SolicitudSAT.Status.PaqueteIcompleto, Acciones.Dividir, SolicitudSAT.Status.Dividida, "La solicitud ha sido dividida"),
                #endregion Codigos de error

                #region VERIFICACIONES

                #region NUEVA SOLICITUD
                    new Route("300", SolicitudSAT.Status.Nueva, Acciones.Verificar, SolicitudSAT.Status.Nueva, StatusBal.DiccionarioCodigos["300"]),
                    new Route("300", SolicitudSAT.Status.Aceptada, Acciones.Verificar, SolicitudSAT.Status.Aceptada, StatusBal.DiccionarioCodigos["300"]),
                    new Route("300", SolicitudSAT.Status.EnProceso, Acciones.Verificar, SolicitudSAT.Status.EnProceso, StatusBal.DiccionarioCodigos["300"]),
                    new Route("404", SolicitudSAT.Status.Nueva, Acciones.Verificar, SolicitudSAT.Status.Nueva, StatusBal.DiccionarioCodigos["404"]),
                    new Route("302", SolicitudSAT.Status.Aceptada, Acciones.Verificar, SolicitudSAT.Status.Detenido, StatusBal.DiccionarioCodigos["302"]),
                    new Route("303", SolicitudSAT.Status.Aceptada, Acciones.Verificar, SolicitudSAT.Status.Detenido, StatusBal.DiccionarioCodigos["303"]),
                    new Route("304", SolicitudSAT.Status.Aceptada, Acciones.Verificar, SolicitudSAT.Status.Detenido, StatusBal.DiccionarioCodigos["304"]),
                    new Route("305", SolicitudSAT.Status.Aceptada, Acciones.Verificar, SolicitudSAT.Status.Detenido, StatusBal.DiccionarioCodigos["305"]),
                    new Route("404", SolicitudSAT.Status.Aceptada, Acciones.Verificar, SolicitudSAT.Status.Aceptada, StatusBal.DiccionarioCodigos["404"]),
                    new Route("302", SolicitudSAT.Status.EnProceso, Acciones.Verificar, SolicitudSAT.Status.Detenido, StatusBal.DiccionarioCodigos["302"]),
                    new Route("303", SolicitudSAT.Status.EnProceso, Acciones.Verificar, SolicitudSAT.Status.Detenido, StatusBal.DiccionarioCodigos["303"]),
                    new Route("304", SolicitudSAT.Status.EnProceso, Acciones.Verificar, SolicitudSAT.Status.Detenido, StatusBal.DiccionarioCodigos["304"]),
                    new Route("305", SolicitudSAT.Status.EnProceso, Acciones.Verificar, SolicitudSAT.Status.Detenido, StatusBal.DiccionarioCodigos["305"]),
                    new Route("404", SolicitudSAT.Status.EnProceso, Acciones.Verificar, SolicitudSAT.Status.EnProceso, StatusBal.DiccionarioCodigos["404"]),
                    new Route("1001", SolicitudSAT.Status.EnProceso, Acciones.Verificar, SolicitudSAT.Status.EnProceso, StatusBal.DiccionarioCodigos["1001"]),
                    new Route("1008", SolicitudSAT.Status.Nueva, Acciones.Verificar, SolicitudSAT.Status.Vencida, StatusBal.DiccionarioCodigos["1008"]),
                    new Route("1008", SolicitudSAT.Status.Nueva, Acciones.Verificar, SolicitudSAT.Status.Vencida, StatusBal.DiccionarioCodigos["1008"]),
                    new Route("1008", SolicitudSAT.Status.Aceptada, Acciones.Verificar, SolicitudSAT.Status.Vencida, StatusBal.DiccionarioCodigos["1008"]),
                    new Route("1008", SolicitudSAT.Status.EnProceso, Acciones.Verificar, SolicitudSAT.Status.Vencida, StatusBal.DiccionarioCodigos["1008"]),
                    new Route("5000",  SolicitudSAT.Status.Rechazada, Acciones.Verificar, SolicitudSAT.Status.Rechazada, "Solicitud Rechazada"),
                    new Route("1016", SolicitudSAT.Status.Aceptada, Acciones.Verificar, SolicitudSAT.Status.NoEncontrada, StatusBal.DiccionarioCodigos["1016"]),
                    new Route("1016", SolicitudSAT.Status.EnProceso, Acciones.Verificar, SolicitudSAT.Status.NoEncontrada, StatusBal.DiccionarioCodigos["1016"]),
                    new Route("5003", SolicitudSAT.Status.Rechazada, Acciones.Verificar, SolicitudSAT.Status.Rechazada, StatusBal.DiccionarioCodigos["5003"]),
                    new Route("5002", SolicitudSAT.Status.EnProceso, Acciones.Verificar, SolicitudSAT.Status.PorDividir, StatusBal.DiccionarioCodigos["5002"]),
                    new Route("5004", SolicitudSAT.Status.Rechazada, Acciones.Verificar, SolicitudSAT.Status.Finalizado, StatusBal.DiccionarioCodigos["5004"]),
                #endregion NUEVA SOLICITUD

                #region PORTAREAS DESCARGAR Y EMPAQUETAR
                    new Route("1001", SolicitudSAT.Status.EnColaDescarga, Acciones.Esperar, SolicitudSAT.Status.DescargaFallida, StatusBal.DiccionarioCodigos["1001"]),
                    new Route("1002", SolicitudSAT.Status.EnColaDescarga, Acciones.Esperar, SolicitudSAT.Status.DescargaFallida, StatusBal.DiccionarioCodigos["1002"]),
                    new Route("1001", SolicitudSAT.Status.Descargando, Acciones.ValidarAvance, SolicitudSAT.Status.DescargaFallida, StatusBal.DiccionarioCodigos["1001"]),
                    new Route("1005", SolicitudSAT.Status.Descargando, Acciones.ValidarAvance, SolicitudSAT.Status.DescargaFallida, StatusBal.DiccionarioCodigos["1005"]),
                    new Route("1009", SolicitudSAT.Status.Descargando, Acciones.ValidarAvance, SolicitudSAT.Status.DescargaFallida, StatusBal.DiccionarioCodigos["1009"]),
                    new Route("1010", SolicitudSAT.Status.Descargando, Acciones.ValidarAvance, SolicitudSAT.Status.DescargaFallida, StatusBal.DiccionarioCodigos["1010"]),
                    new Route("5007", SolicitudSAT.Status.Descargando, Acciones.ValidarAvance, SolicitudSAT.Status.PorDividir, StatusBal.DiccionarioCodigos["5007"]),
                    new Route("5008", SolicitudSAT.Status.Descargando, Acciones.ValidarAvance, SolicitudSAT.Status.PorDividir, StatusBal.DiccionarioCodigos["5008"]),
                    new Route("1018", SolicitudSAT.Status.Descargando, Acciones.ValidarAvance, SolicitudSAT.Status.PaqueteIcompleto, StatusBal.DiccionarioCodigos["1018"]),
                    new Route("1018", SolicitudSAT.Status.PaqueteIcompleto, Acciones.Esperar, SolicitudSAT.Status.PorDescargar, "Validando requerimientos del sistema"),
                #endregion PORTAREAS DESCARGAR Y EMPAQUETAR

                #region PORTAREAS EMPAQUETAR Y EXTRAER
                    new Route("1002", SolicitudSAT.Status.Extrayendo, Acciones.ValidarAvanceExtraccion, SolicitudSAT.Status.DetenidoPorEntorno, StatusBal.DiccionarioCodigos["1002"]),
                    new Route("1004", SolicitudSAT.Status.Extrayendo, Acciones.ValidarAvanceExtraccion, SolicitudSAT.Status.PaqueteIcompleto, StatusBal.DiccionarioCodigos["1004"]),
                    new Route("1006", SolicitudSAT.Status.Extrayendo, Acciones.ValidarAvanceExtraccion, SolicitudSAT.Status.PorDividir, StatusBal.DiccionarioCodigos["1006"]),
                    new Route("1009", SolicitudSAT.Status.Extrayendo, Acciones.ValidarAvanceExtraccion, SolicitudSAT.Status.Detenido, StatusBal.DiccionarioCodigos["1009"]),
                    new Route("1010", SolicitudSAT.Status.Extrayendo, Acciones.ValidarAvanceExtraccion, SolicitudSAT.Status.Detenido, StatusBal.DiccionarioCodigos["1010"]),

                    new Route("1001", SolicitudSAT.Status.Importando, Acciones.ValidarImportacion, SolicitudSAT.Status.ImportacionFallida, StatusBal.DiccionarioCodigos["1001"]),
                    new Route("1017", SolicitudSAT.Status.Importando, Acciones.ValidarImportacion, SolicitudSAT.Status.ImportacionFallida, StatusBal.DiccionarioCodigos["1017"]),
                #endregion PORTA

                #endregion VERIFICACIONES
            #endregion PROPUESTA 2
        };

        /// <summary>
        /// Private so that code outside this class cannot create a second table; instances come
        /// only through GetInstance.
        /// </summary>
        private CLS_InternalRoutes()
        {
        }
        /// <summary>
        /// Creates the instance lazily on the first call; the Routes list, with its StatusBal
        /// message lookups, is built at that moment.
        /// </summary>
        public static CLS_InternalRoutes GetInstance()
        {
            // The check and the assignment below use no lock.
            if (internalInstance == null)
            {
                internalInstance = new CLS_InternalRoutes();
            }
            // Every caller receives the same object and therefore the same Routes list.
            return internalInstance;
        }

        /// <summary>
        /// Devuelve la siguiente ruta a donde llevara la solicitud, con base al estatus actual y la accion que se realiza.
        /// </summary>
        public Route GetNextRoute(string codeResult, SolicitudSAT.Status currentStatus, Acciones currentAction)
        {
            // codeResult must not be null, because calling Equals on a null reference throws
            // NullReferenceException. The comparison is ordinal and case-sensitive, as is the ==
            // comparison in the search below.
            if (codeResult.Equals("999"))
            {
                // The current status and action are ignored here; code "999" always produces the
                // same shared error route.
                return ERROR_ROUTE;
            }

            // List.Find scans the table from the start and returns the first entry matching all
            // three values, or null when none matches. For example, ("1018", Descargando,
            // ValidarAvance) yields PaqueteIcompleto. A later ("1018", PaqueteIcompleto, Esperar)
            // then yields PorDescargar, which sends the request back into download.
            Route result = Routes.Find(
                new Predicate<Route>(x =>
                        x.CodeResult == codeResult
                        && x.Accion == currentAction
                        && x.CurrentStatus == currentStatus
                    )
                );

            // A miss is not an error to the caller: it is logged and a stop route is returned, so
            // the caller always receives a non-null Route.
            if (result == null)
            {
                // Builds a multi-line record of the three inputs so the missing combination can be
                // found in the log.
                StringBuilder Texto = new StringBuilder();
                Texto.AppendLine("GetInternalStep - Parameters");
                Texto.AppendLine("Code: " + codeResult);
                Texto.AppendLine(string.Format("CurrentStatus: {0}", currentStatus));
                Texto.AppendLine(string.Format("CurrentAction: {0}", currentAction));
                // Passes the record and the category "FailRuta" to Funciones.Log before the
                // fallback route is built. For example, code "1234" with Nueva and Enviar logs
                // those three values. It then returns a route with CodeResult "1234",
                // CurrentStatus Nueva, Accion Detener, NewStatus Detenido and DEFAULT_ROUTE's
                // message.
                Funciones.Log(Texto.ToString(), "FailRuta");

                // This is a new route built like DEFAULT_ROUTE, not the shared object. It echoes
                // the caller's code and status while keeping Accion Detener and NewStatus Detenido.
                Route defaultResut = new Route(codeResult,
                    currentStatus,
                    DEFAULT_ROUTE.Accion,
                    DEFAULT_ROUTE.NewStatus,
                    DEFAULT_ROUTE.Message);

                // Because this is a fresh object, changing it cannot alter DEFAULT_ROUTE or the
                // Routes table.
                return defaultResut;
            }

            // Returns the table's own Route object rather than a copy, so setting its properties
            // changes that entry for every later lookup.
            return result;
        }

    }
}
