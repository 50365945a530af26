/*
 * Carries one control-log entry as plain settable properties, with its detail rows, and keeps in
 * the nested FieldNames class the column name used for each property. No logic runs here, so
 * whatever fills or reads the object decides every value.
 */
using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects
{
    public class CLS_BitacoraControl_LN_Info {
        #region Properties

        /// <summary>
        /// Id is the only property whose column name differs from its own name: FieldNames maps it
        /// to NUM_DOC.
        /// </summary>
        public int Id { get; set; }
        public DateTime FHA_INICIO { get; set; }
        public DateTime FHA_FIN { get; set; }
        public string Evento { get; set; }
        public int Articulo { get; set; }
        public int TipoAccion { get; set; }
        public string Estatus { get; set; }
        public string Mensaje { get; set; }
        public string NoControl { get; set; }
        public bool CorreoEnviado { get; set; }
        /// <summary>
        /// The four change-date fields are strings rather than DateTime, so no parsing or format
        /// check happens when they are assigned.
        /// </summary>
        public string FHA_CAMBIO_SAT_69 { get; set; }
        public string FHA_CAMBIO_DOC_69 { get; set; }
        public string FHA_CAMBIO_SAT_69B { get; set; }
        public string FHA_CAMBIO_DOC_69B { get; set; }
        /// <summary>
        /// Detalles has no initializer, so it is null until set, and it has no entry in FieldNames.
        /// </summary>
        public List<CLS_BitacoraControl_LNDET_Info> Detalles { get; set; }

        #endregion

        #region FieldNames

        public class FieldNames {
            public const string Id = "NUM_DOC";
            public const string FHA_INICIO = "FHA_INICIO";
            public const string FHA_FIN = "FHA_FIN";
            public const string Evento = "Evento";
            public const string Articulo = "Articulo";
            public const string TipoAccion = "TipoAccion";
            public const string Estatus = "Estatus";
            public const string Mensaje = "Mensaje";
            public const string NoControl = "NoControl";
            public const string CorreoEnviado = "CorreoEnviado";
            public const string FHA_CAMBIO_SAT_69 = "FHA_CAMBIO_SAT_69";
            public const string FHA_CAMBIO_DOC_69 = "FHA_CAMBIO_DOC_69";
            public const string FHA_CAMBIO_SAT_69B = "FHA_CAMBIO_SAT_69B";
            public const string FHA_CAMBIO_DOC_69B = "FHA_CAMBIO_DOC_69B";
        }

        #endregion
    }
}
