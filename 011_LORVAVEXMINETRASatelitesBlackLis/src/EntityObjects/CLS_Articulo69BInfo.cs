/*
 * Holds one record of the Article 69-B list as a plain mutable object. Each private field backs
 * one public property whose getter returns it and whose setter overwrites it. The nested FielNames
 * class pairs each property with a column name. Nothing here reads or writes a table itself. No
 * constructor or setter validates anything, so null, empty or oddly formatted text is stored
 * exactly as given, and unset fields keep their type's default.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects
{
    /// <summary>
    /// Objeto de informacion que contiene los atributos de un registro de la lista del Articulo 69-B
    /// </summary>
    public class CLS_Articulo69BInfo
    {
        /// <summary>
        /// Stays 0 until assigned, since no constructor sets it.
        /// </summary>
        private int iId;
        private string sRFC;
        private string sRazonSocial;
        private string sTipo;
        /// <summary>
        /// These text fields are unbounded strings; no length or content rule is enforced here.
        /// </summary>
        private string sInfoSATPresunto;
        private string sInfoDOFPresunto;
        private string sInfoDesvirtuaron;
        private string sInfoDefinitivo;
        /// <summary>
        /// The list's dates are held as text, so no format or range is checked, and sorting these
        /// values compares characters rather than calendar order unless the text is already in a
        /// sortable form.
        /// </summary>
        private string sFechaSATPresunto;
        private string sFechaDOFPresunto;
        private string sFechaSATDesvirtuaron;
        private string sFechaDOFDesvirtuaron;
        private string sFechaSATDefinitivo;
        private string sFechaDOFDefinitivo;
        private string sFechaListaSAT;
        private string sFechaActualizacionLista;
        /// <summary>
        /// One of only two DateTime fields in this class; if never assigned it holds
        /// default(DateTime), which is DateTime.MinValue, and it can never be null.
        /// </summary>
        private DateTime dFechaValidacionRFC;
        private string sEstatusInvestigacion;
        private string sOrigen;
        private string sFechaSATsentenciafavorable;
        private string sInfosentenciafavorable;
        private string sFechaDOFsentenciafavorable;
        private string sInfosentenciafavorable2;
        /// <summary>
        /// False unless a caller sets it.
        /// </summary>
        private bool bWarning;
        private string sValorOriginal;
        /// <summary>
        /// Lives apart from the text field sFechaSATPresunto: assigning one never updates the
        /// other, so nothing in this class keeps the pair in agreement.
        /// </summary>
        private DateTime dFechaSATPresuntoCorregida;
        private string sUsuarioCambioEstatus;

        /// <summary>
        /// Each property is a thin pass-through with no checks or side effects, so reading a
        /// property always returns exactly what was last written to it or to its field.
        /// </summary>
        public int Id { get => iId; set => iId = value; }
        public string RFC { get => sRFC; set => sRFC = value; }
        public string RazonSocial { get => sRazonSocial; set => sRazonSocial = value; }
        public string Tipo { get => sTipo; set => sTipo = value; }
        public string InfoSATPresunto { get => sInfoSATPresunto; set => sInfoSATPresunto = value; }
        public string InfoDOFPresunto { get => sInfoDOFPresunto; set => sInfoDOFPresunto = value; }
        public string InfoDesvirtuaron { get => sInfoDesvirtuaron; set => sInfoDesvirtuaron = value; }
        public string InfoDefinitivo { get => sInfoDefinitivo; set => sInfoDefinitivo = value; }
        public string FechaSATPresunto { get => sFechaSATPresunto; set => sFechaSATPresunto = value; }
        public string FechaDOFPresunto { get => sFechaDOFPresunto; set => sFechaDOFPresunto = value; }
        public string FechaSATDesvirtuaron { get => sFechaSATDesvirtuaron; set => sFechaSATDesvirtuaron = value; }
        public string FechaDOFDesvirtuaron { get => sFechaDOFDesvirtuaron; set => sFechaDOFDesvirtuaron = value; }
        public string FechaSATDefinitivo { get => sFechaSATDefinitivo; set => sFechaSATDefinitivo = value; }
        public string FechaDOFDefinitivo { get => sFechaDOFDefinitivo; set => sFechaDOFDefinitivo = value; }
        public string FechaListaSAT { get => sFechaListaSAT; set => sFechaListaSAT = value; }
        public string FechaActualizacionLista { get => sFechaActualizacionLista; set => sFechaActualizacionLista = value; }
        public DateTime FechaValidacionRFC { get => dFechaValidacionRFC; set => dFechaValidacionRFC = value; }
        public string EstatusInvestigacion { get => sEstatusInvestigacion; set => sEstatusInvestigacion = value; }
        public string Origen { get => sOrigen; set => sOrigen = value; }
        public string FechaSATsentenciafavorable { get => sFechaSATsentenciafavorable; set => sFechaSATsentenciafavorable = value; }
        public string Infosentenciafavorable { get => sInfosentenciafavorable; set => sInfosentenciafavorable = value; }
        public string FechaDOFsentenciafavorable { get => sFechaDOFsentenciafavorable; set => sFechaDOFsentenciafavorable = value; }
        public string Infosentenciafavorable2 { get => sInfosentenciafavorable2; set => sInfosentenciafavorable2 = value; }
        public bool Warning { get => bWarning; set => bWarning = value; }
        public string ValorOriginal { get => sValorOriginal; set => sValorOriginal = value; }
        /// <summary>
        /// Like FechaValidacionRFC, this reads as DateTime.MinValue when never set, so callers
        /// cannot tell "unset" from a real value without checking for that default.
        /// </summary>
        public DateTime FechaSATPresuntoCorregida { get => dFechaSATPresuntoCorregida; set => dFechaSATPresuntoCorregida = value; }
        public string UsuarioCambioEstatus { get => sUsuarioCambioEstatus; set => sUsuarioCambioEstatus = value; }

        /// <summary>
        /// Constantes con los nombres de los campos en la tabla
        /// </summary>
        public class FielNames
        {
            /// <summary>
            /// The Id property maps to the NUM_DOC column, not to a column named Id. Every other
            /// constant in this class repeats its property's name as the column name.
            /// </summary>
            public const string Id                              = "NUM_DOC";
            public const string RFC                             = "RFC";
            public const string RazonSocial                     = "RazonSocial";
            public const string Tipo                            = "Tipo";
            public const string InfoSATPresunto                 = "InfoSATPresunto";
            public const string InfoDOFPresunto                 = "InfoDOFPresunto";
            public const string InfoDesvirtuaron                = "InfoDesvirtuaron";
            public const string InfoDefinitivo                  = "InfoDefinitivo";
            public const string FechaSATPresunto                = "FechaSATPresunto";
            public const string FechaDOFPresunto                = "FechaDOFPresunto";
            public const string FechaSATDesvirtuaron            = "FechaSATDesvirtuaron";
            public const string FechaDOFDesvirtuaron            = "FechaDOFDesvirtuaron";
            public const string FechaSATDefinitivo              = "FechaSATDefinitivo";
            public const string FechaDOFDefinitivo              = "FechaDOFDefinitivo";
            public const string FechaListaSAT                   = "FechaListaSAT";
            public const string FechaActualizacionLista         = "FechaActualizacionLista";
            public const string FechaValidacionRFC              = "FechaValidacionRFC";
            public const string EstatusInvestigacion            = "EstatusInvestigacion";
            public const string Origen                          = "Origen";
            public const string FechaSATsentenciafavorable      = "FechaSATsentenciafavorable";
            public const string Infosentenciafavorable          = "Infosentenciafavorable";
            public const string FechaDOFsentenciafavorable      = "FechaDOFsentenciafavorable";
            public const string Infosentenciafavorable2         = "Infosentenciafavorable2";
            /// <summary>
            /// Column names are plain string constants. Renaming a column means changing only the
            /// value here, while code that refers to the constant by name keeps compiling.
            /// </summary>
            public const string Warning                         = "Warning";
            public const string ValorOriginal                   = "ValorOriginal";
            public const string FechaSATPresuntoCorregida       = "FechaSATPresuntoCorregida";
            public const string UsuarioCambioEstatus            = "UsuarioCambioEstatus";
        }
    }
}
