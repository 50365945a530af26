/*
 * Tracks one downloadable package by IdPaquete, with a Downloaded flag and a message, and
 * implements IPaquete.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    using ConnectorSATCore.EntityObjects.Interfaces;

    public class CLS_PaqueteInfo : IPaquete
    {
        #region - Constructors -

        public CLS_PaqueteInfo() { }
        /// <summary>
        /// Copies only IdPaquete, so Downloaded starts false and Message starts null.
        /// </summary>
        public CLS_PaqueteInfo(IPaquete idPaquete)
        {
            this.IdPaquete = idPaquete.IdPaquete;
        }

        #endregion - Constructors -

        #region - Properties -

        public string IdPaquete { get; set; }
        public bool Downloaded { get; set; }
        public string Message { get; set; }

        #endregion - Properties -

        #region - Nombre de campos en la base de datos -

        /// <summary>
        /// Unlike the other records there is no NUM_DOC column here; the package id is the only
        /// key.
        /// </summary>
        public class FieldNames
        {
            public const string IdPaquete = "IdPaquete";
            public const string Downloaded = "Downloaded";
            public const string Message = "Message";
        }

        #endregion - Nombre de campos en la base de datos -
    }
}
