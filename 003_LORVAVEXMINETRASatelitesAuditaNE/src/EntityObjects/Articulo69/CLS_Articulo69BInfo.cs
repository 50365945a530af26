/*
 * Carries one taxpayer's entry: RFC, name, type, origin and investigation status, plus the text
 * for each presumed, disproved and definitive stage and the matching SAT and DOF dates. It holds
 * data only and has no logic. The nested FielNames gives one string key per property, each equal
 * to the property name except Id, whose key is "NUM_DOC".
 */
using System;
using LORVAVEX.MINETRA.Tools;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    public class CLS_Articulo69BInfo
    {
        /// <summary>
        /// The keys are const, so the compiler copies their text into every assembly that uses
        /// them. A changed value takes effect there only after that assembly is rebuilt.
        /// </summary>
        public class FielNames
        {
            public const string Id = "NUM_DOC";
            public const string RFC = "RFC";
            public const string RazonSocial = "RazonSocial";
            public const string IsArticulo69 = "IsArticulo69";
            public const string Tipo = "Tipo";
            public const string InfoSATPresunto = "InfoSATPresunto";
            public const string InfoDOFPresunto = "InfoDOFPresunto";
            public const string InfoDesvirtuaron = "InfoDesvirtuaron";
            public const string InfoDefinitivo = "InfoDefinitivo";
            public const string FechaSATPresunto = "FechaSATPresunto";
            public const string FechaDOFPresunto = "FechaDOFPresunto";
            public const string FechaSATDesvirtuaron = "FechaSATDesvirtuaron";
            public const string FechaDOFDesvirtuaron = "FechaDOFDesvirtuaron";
            public const string FechaSATDefinitivo = "FechaSATDefinitivo";
            public const string FechaDOFDefinitivo = "FechaDOFDefinitivo";
            public const string FechaListaSAT = "FechaListaSAT";
            public const string FechaActualizacionLista = "FechaActualizacionLista";
            public const string FechaValidacionRFC = "FechaValidacionRFC";
            public const string EstatusInvestigacion = "EstatusInvestigacion";
            public const string Origen = "Origen";

        }
        public int Id { get; set; }
        public string RFC { get; set; }
        public string RazonSocial { get; set; }
        public bool IsArticulo69 { get; set; }
        public string Tipo { get; set; }
        public String InfoSATPresunto { get; set; }
        public String InfoDOFPresunto { get; set; }
        public String InfoDesvirtuaron { get; set; }
        public String InfoDefinitivo { get; set; }
        /// <summary>
        /// All dates are non-nullable DateTime, so an unset one reads as DateTime.MinValue, and
        /// code cannot tell a missing date from that value.
        /// </summary>
        public DateTime FechaSATPresunto { get; set; }
        public DateTime FechaDOFPresunto { get; set; }
        public DateTime FechaSATDesvirtuaron { get; set; }
        public DateTime FechaDOFDesvirtuaron { get; set; }
        public DateTime FechaSATDefinitivo { get; set; }
        public DateTime FechaDOFDefinitivo { get; set; }
        public DateTime FechaListaSAT { get; set; }
        public DateTime FechaActualizacionLista { get; set; }
        public DateTime FechaValidacionRFC { get; set; }
        public string EstatusInvestigacion { get; set; }
        public string Origen { get; set; }

    }
}
