/*
 * Row shape for a stored temporary FIEL record: certificate and key paths, private-key password,
 * RFC, validity range and a notify flag. FieldNames gives the database column for each property.
 * CLS_FIEL_BAL uses the Id, ClavePrivada and RFC, and the RutaCertificado and RutaKey names double
 * as attachment field names.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    using System;

    public class CLS_FielTemporalInfo
    {
        #region - Properties -

        public int Id { get; set; }
        public string RutaCertificado { get; set; }
        public string RutaKey { get; set; }
        public string ClavePrivada { get; set; }
        public string RFC { get; set; }
        public DateTime ValidoDe { get; set; }
        public DateTime ValidoHasta { get; set; }
        public bool Notificar { get; set; }

        #endregion - Properties -

        #region - Nombre de campos en la base de datos -

        public class FieldNames
        {
            /// <summary>
            /// The Id property maps to the Num_Doc column.
            /// </summary>
            public const string Id = "Num_Doc";
            public const string RutaCertificado = "RutaCertificado";
            public const string RutaKey = "RutaKey";
            public const string RFC = "RFC";
            public const string ClavePrivada = "ClavePrivada";
            public const string ValidoDe = "ValidoDe";
            public const string ValidoHasta = "ValidoHasta";
            public const string Notificar = "Notificar";
        }

        #endregion - Nombre de campos en la base de datos -
    }
}
