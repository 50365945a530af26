namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    public class CLS_EstatusInfo
    {
        #region - Enums -

        /// <summary>
        /// Stored as integers in status columns, so existing numbers must not change. Value 35 is
        /// unassigned, and casting 35 yields an unnamed value.
        /// </summary>
        public enum valEstatus
        {
            Nueva = 0,
            Aceptada = 1,
            EnProceso = 2,
            Terminada = 3,
            Error = 4,
            Rechazada = 5,
            Vencida = 6,
            Descargando = 7, //Esperando a que se descargue los paquetes
            Extrayendo = 8, //Esperando a que se extraigan los archivos del paquete
            Importando = 9, //Esperando que se importen al sistema los comprobantes fiscales
            EsperaDescarga = 10,
            Importada = 11,
            DescargaFallida = 12,
            ExtraccionFallida = 13,
            ImportacionFallida = 14,
            Recuperacion = 15, //Esperando a recuperar los comprobantes fiscales de la base de datos
            Recuperando = 16,
            EsperaRecuperacion = 17,
            RecuperacionFallida = 18,
            Recuperada = 19,
            Descargada = 20,
            NoRespondida = 21,
            Detenido = 22, //Detenido debido a algún error, sea interno o por el SAT
            NoLogrado = 23,
            PorDividir = 24,
            Desconocido = 25,
            EnColaDescarga = 26, //Solicitud esperando en la cola de descarga
            PorDescargar = 27, //Solicitud lista para descargar paquetes
            Extraido = 28, //Solicitud con los archivos extraidos
            Finalizado = 29, //Solicitud con la importación terminada
            PorExtraer = 30, //Solicitud lista para extraer archivos
            PorImportar = 31, //Solicitud lista para importar archivos
            DetenidoPorEntorno = 32, //Detenido por variables de entorno
            DetenidoPorSAT = 33,
            ExtraccionDetenidaPorEntorno = 34,
            PaqueteIcompleto = 36,
            ImportacionDetenidaPorEntorno = 37,
            aFinalizar = 38, //Temporalmente, voy aquí, cuando la meto a la cola de importación y antes de marcarla como Finalizada, paso por este estatus. En caso de encontrarse este estatus y haberse reiniciado el servicio, vuelvo a meter una petición a la cola de importación.
            Reintento = 39, //Solicitud aún pendiente pero enviada a recuperar nuevamente. Es distinto del estatus Vencido.
            NoEncontrada = 40, //No hay solicitudes encontradas
            ErrorInterno = 41
        }

        #endregion - Enums -

        #region - Properties -

        /// <summary>
        /// TEstatus is a double, while the enum values are ints.
        /// </summary>
        public int Id { get; set; }
        public double TEstatus { get; set; }
        public string Estatus { get; set; }

        #endregion - Properties -

        #region - Nombre de campos en la base de datos -

        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string TEstatus = "TEstatus";
            public const string Estatus = "Estatus";
        }

        #endregion - Nombre de campos en la base de datos -
    }
}
