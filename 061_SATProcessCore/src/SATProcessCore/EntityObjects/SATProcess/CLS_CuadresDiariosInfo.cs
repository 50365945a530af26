/*
 * Holds one day's reconciliation. It records the emitted and received counts from metadata and
 * from CFDI, the difference for each direction, an integer status, what the check was validated
 * against, and which invoice type is missing. It also holds the list of missing CFDI records.
 * FieldNames maps properties to columns, and FormField maps them to display labels.
 */
using System;
using System.Collections.Generic;

namespace SATProcessCore.EntityObjects.SATProcess
{
    public class CLS_CuadresDiariosInfo
    {
        public int Id { get; set; }
        public DateTime Fecha { get; set; }
        public int EmitidasMeta { get; set; }
        public int RecibidasMeta { get; set; }
        public int EmitidasCFDI { get; set; }
        public int RecibidasCFDI { get; set; }
        /// <summary>
        /// The differences are plain stored fields, and nothing in this type recalculates them when
        /// the four counts change.
        /// </summary>
        public int DiferenciaEmitidasMetaVsCFDI { get; set; }
        public int DiferenciaRecibidasMetaVsCFDI { get; set; }
        public int Estatus { get; set; }
        public eValidationType ValidadoCon { get; set; }
        public eMissingInvoiceType TipoComprobantesFaltantes { get; set; }

        /// <summary>
        /// No constructor creates Details, so it stays null until a caller assigns a list.
        /// </summary>
        public List<CLS_CFDIsFaltantesInfo> Details { get; set; }

        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string Fecha = "Fecha";
            public const string EmitidasMeta = "EmitidasMeta";
            public const string RecibidasMeta = "RecibidasMeta";
            public const string EmitidasCFDI = "EmitidasCFDI";
            public const string RecibidasCFDI = "RecibidasCFDI";
            public const string DiferenciaEmitidasMetaVsCFDI = "DiferenciaEmitidasMetaVsCFDI";
            public const string DiferenciaRecibidasMetaVsCFDI = "DiferenciaRecibidasMetaVsCFDI";
            public const string Estatus = "Estatus";
            public const string ValidadoCon = "ValidadoCon";
            public const string TipoComprobantesFaltantes = "TipoComprobantesFaltantes";
        }

        /// <summary>
        /// FormField holds the display captions; for example, Estatus shows as Estado and the
        /// counts show with accented labels.
        /// </summary>
        public class FormField
        {
            public const string Id = "ID";
            public const string Fecha = "Fecha";
            public const string EmitidasMeta = "Número Emitidos Meta";
            public const string RecibidasMeta = "Número Recibidos Meta";
            public const string EmitidasCFDI = "Número Emitidos CFDI";
            public const string RecibidasCFDI = "Número Recibidos CFDI";
            public const string DiferenciaEmitidasMetaVsCFDI = "Diferencia Emitidos MetadatosVsCFDI";
            public const string DiferenciaRecibidasMetaVsCFDI = "Diferencia Recibidos MetadatosVsCFDI";
            public const string Estatus = "Estado";
            public const string ValidadoCon = "Validado Con";
            public const string TipoComprobantesFaltantes = "Tipo Comprobantes Faltantes";
        }
    }
}
