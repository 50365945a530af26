/*
 * A review request over a date range, with its type, send mode, status, invoice kind and project.
 * The date getters normalise the stored values: Fecha and FechaInicial read as the start of the
 * day and FechaFinal as its last second, so the range spans whole days.
 */
using System;

namespace SATProcessCore.EntityObjects.SATWSProcess
{
    public class CLS_Repaso_Info
    {
        public class FieldNames
        {
            public const String ID = "NUM_DOC";
            public const String IDINTERNO = "IDINTERNO";
            public const String FECHA = "FECHA";
            public const String FECHAINICIAL = "FECHAINICIAL";
            public const String FECHAFINAL = "FECHAFINAL";
            public const String TIPOREPASO = "TIPOREPASO";
            public const String MODOENVIO = "MODOENVIO";
            public const String ESTATUS = "ESTATUS";
            public const String TIPOCFDI = "TIPOCFDI";
            public const String IDPROYECTO = "IDPROYECTO";
        }

        public int ID { get; set; }

        public String IdInterno { get; set; }

        private DateTime _Fecha;
        public DateTime Fecha
        {
            // Formats the stored value with a midnight time and parses it back: a value set at
            // 14:30 reads as 00:00:00 of the same day, while the field itself keeps 14:30.
            get { return Convert.ToDateTime(_Fecha.ToString("yyyy-MM-dd 00:00:00")); }
            set { _Fecha = value; }
        }


        private DateTime _FechaInicial;
        public DateTime FechaInicial
        {
            get { return Convert.ToDateTime(_FechaInicial.ToString("yyyy-MM-dd 00:00:00")); }
            set { _FechaInicial = value; }
        }


        private DateTime _FechaFinal;
        public DateTime FechaFinal
        {
            // A value set at 08:00 reads as 23:59:59 of that day, so the end of the range takes in
            // the whole final day to the second.
            get { return Convert.ToDateTime(_FechaFinal.ToString("yyyy-MM-dd 23:59:59")); }
            set { _FechaFinal = value; }
        }


        public Tipo_Repaso TipoRepaso { get; set; }

        public Modo_Envio ModoEnvio { get; set; }

        /// <summary>
        /// EstatusSolicitud is stored under ESTATUS and TipoCFDI under TIPOCFDI.
        /// </summary>
        public Estatus_Solicitud EstatusSolicitud { get; set; }

        public Tipo_Comprobante TipoCFDI { get; set; }


        public int IDProyecto { get; set; }

        public enum Tipo_Repaso
        {
            Semanal,
            Mensual,
            Especial
        }

        public enum Modo_Envio
        {
            Usuario,
            ServerZero,
            AuditaNetService
        }

        public enum Estatus_Solicitud
        {
            Procesando,
            Detenido,
            Completado,
            EnEspera
        }

        public enum Tipo_Comprobante
        {
            Emitidos,
            Recibidos,
            Emitidos_Recibidos
        }
    }
}
