using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// One query of the SAT's viewers (VisoresSATData_ENC): which viewer, direction, kind of CFDI, regime, year,
    /// payment method and fiscal legend it asked for, and the cut-off and generation dates of the data the SAT gave.
    /// </summary>
    public class CLS_VisoresSATDataInfo
    {
        /// <summary>The SAT's viewers: the form's (Comprobantes, IngresosEgresos, Otros...) and the imports' (ER, IG, PORTAL...).</summary>
        public enum TipoVisorEnum
        {
            _00Comprobantes,
            General,
            Simplificado,
            IngresosEgresos,
            Ingresos,
            Otros,
            Endpoint,
            ER,
            IG,
            PORTAL
        }

        public enum FacturaDireccionEnum
        {
            Emitidas,
            Recibidas,
            Emitida,
            Recibida,
            EMITIDA,
            RECIBIDA
        }

        public enum CFDITipoEnum
        {
            Todos,
            Ingreso,
            Egreso,
            Pago,
            INGRESO,
            EGRESO,
            PAGO
        }

        public int Id { get; set; }
        public string FacturaDireccion { get; set; }
        public string CFDITipo { get; set; }
        public string Regimen { get; set; }
        public int Ejercicio { get; set; }
        public string VisorTipo { get; set; }
        public string MetodoDePago { get; set; }
        public string ConLeyendaFiscalPODEBI { get; set; }
        public DateTime? FechaDeCorte { get; set; }
        public DateTime? FechaDeGeneracion { get; set; }

        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string FacturaDireccion = "FACTURA_DIRECCION";
            public const string CFDITipo = "CFDI_TIPO";
            public const string Regimen = "REGIMEN";
            public const string Ejercicio = "EJERCICIO";
            public const string VisorTipo = "VISOR_TIPO";
            public const string MetodoDePago = "METODO_DE_PAGO";
            public const string ConLeyendaFiscalPODEBI = "CON_LEYENDA_FISCAL_PODEBI";
            public const string FechaDeCorte = "FECHA_DE_CORTE";
            public const string FechaDeGeneracion = "FECHA_DE_GENERACION";
        }
    }
}
