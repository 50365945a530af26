/*
 * Holds one record of the Article 69 list in the same shape as the 69-B record. Private fields sit
 * behind pass-through get/set properties, and a nested FielNames class gives the column name for
 * each. Values are stored as given with no validation, and any field left unset keeps its type's
 * default.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects
{
    /// <summary>
    /// Objeto de informacion que contiene los atributos de un registro de la lista del Articulo 69
    /// </summary>
    public class CLS_Articulo69Info
    {
        private int iId;
        private string sRFC;
        private string sRazonSocial;
        private string sTipo;
        private string sPersona;
        /// <summary>
        /// Dates arrive as free text with no parsing, so an empty or malformed value is kept as is.
        /// </summary>
        private string sFechaInicial;
        private string sFechaPublicacion;
        private string sFechaListaSAT;
        private string sFechaActualizacionLista;
        /// <summary>
        /// One of only two DateTime fields here. Left unassigned, it reads as DateTime.MinValue
        /// rather than null.
        /// </summary>
        private DateTime dFechaValidacionRFC;
        private string sEstatusInvestigacion;
        private string sOrigen;
        /// <summary>
        /// Monto is text, not a number: no numeric parsing, rounding or range check happens in this
        /// class.
        /// </summary>
        private string sMonto;
        private string sMotivo;
        private string sEntidadFederativa;
        /// <summary>
        /// False unless set.
        /// </summary>
        private bool bWarning;
        private string sValorOriginal;
        /// <summary>
        /// Kept apart from the string sFechaInicial. Setting one never changes the other, so
        /// keeping them consistent is left to whoever fills the object.
        /// </summary>
        private DateTime dFechaInicialCorregida;
        private string sUsuarioCambioEstatus;

        /// <summary>
        /// Every property is a pass-through with no side effects, so the object holds exactly the
        /// last values assigned.
        /// </summary>
        public int Id { get => iId; set => iId = value; }
        public string RFC { get => sRFC; set => sRFC = value; }
        public string RazonSocial { get => sRazonSocial; set => sRazonSocial = value; }
        public string Tipo { get => sTipo; set => sTipo = value; }
        public string Persona { get => sPersona; set => sPersona = value; }
        public string FechaInicial { get => sFechaInicial; set => sFechaInicial = value; }
        public string FechaPublicacion { get => sFechaPublicacion; set => sFechaPublicacion = value; }
        public string FechaListaSAT { get => sFechaListaSAT; set => sFechaListaSAT = value; }
        public string FechaActualizacionLista { get => sFechaActualizacionLista; set => sFechaActualizacionLista = value; }
        public DateTime FechaValidacionRFC { get => dFechaValidacionRFC; set => dFechaValidacionRFC = value; }
        public string EstatusInvestigacion { get => sEstatusInvestigacion; set => sEstatusInvestigacion = value; }
        public string Origen { get => sOrigen; set => sOrigen = value; }
        public string Monto { get => sMonto; set => sMonto = value; }
        public string Motivo { get => sMotivo; set => sMotivo = value; }
        public string EntidadFederativa { get => sEntidadFederativa; set => sEntidadFederativa = value; }
        public bool Warning { get => bWarning; set => bWarning = value; }
        public string ValorOriginal { get => sValorOriginal; set => sValorOriginal = value; }
        public DateTime FechaInicialCorregida { get => dFechaInicialCorregida; set => dFechaInicialCorregida = value; }
        public string UsuarioCambioEstatus { get => sUsuarioCambioEstatus; set => sUsuarioCambioEstatus = value; }

        /// <summary>
        /// Constantes con los nombres de los campos en la tabla
        /// </summary>
        public class FielNames
        {
            /// <summary>
            /// As in the 69-B record, Id pairs with the NUM_DOC column. Every other constant here
            /// equals its property name.
            /// </summary>
            public const string Id                          = "NUM_DOC";
            public const string RFC                         = "RFC";
            public const string RazonSocial                 = "RazonSocial";
            public const string Tipo                        = "Tipo";
            public const string Persona                     = "Persona";
            public const string FechaInicial                = "FechaInicial";
            public const string FechaPublicacion            = "FechaPublicacion";
            public const string FechaListaSAT               = "FechaListaSAT";
            public const string FechaActualizacionLista     = "FechaActualizacionLista";
            public const string FechaValidacionRFC          = "FechaValidacionRFC";
            public const string EstatusInvestigacion        = "EstatusInvestigacion";
            public const string Origen                      = "Origen";
            public const string Monto                       = "Monto";
            public const string Motivo                      = "Motivo";
            public const string EntidadFederativa           = "EntidadFederativa";
            /// <summary>
            /// The constant names mirror the property names, so a property and its column can be
            /// matched by the same identifier.
            /// </summary>
            public const string Warning                     = "Warning";
            public const string ValorOriginal               = "ValorOriginal";
            public const string FechaInicialCorregida       = "FechaInicialCorregida";
            public const string UsuarioCambioEstatus        = "UsuarioCambioEstatus";
        }
    }
}
