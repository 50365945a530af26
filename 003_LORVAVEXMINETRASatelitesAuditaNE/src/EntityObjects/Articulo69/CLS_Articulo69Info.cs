/*
 * Carries one taxpayer's entry: RFC, name, type, message, Persona, start and publication dates,
 * list and validation dates, investigation status and origin. FielNames keys equal the property
 * names except Id, which maps to "NUM_DOC".
 */
using System;
using LORVAVEX.MINETRA.Tools;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    public class CLS_Articulo69Info
    {
        /// <summary>
        /// Members are numbered from 1, so default(TypeOrigen) is 0 and matches neither member.
        /// Origen below is a string, and this class does not convert between the two.
        /// </summary>
        public enum TypeOrigen
        {
            AuditaNet=1,
            Guardata=2
        }
        public class FielNames
        {
            public const string Id = "NUM_DOC";
            public const string RFC = "RFC";
            public const string RazonSocial = "RazonSocial";
            public const string IsArticulo69 = "IsArticulo69";
            public const string Tipo = "Tipo";
            public const string Message = "Message";
            public const string Persona = "Persona";
            public const string FechaInicial = "FechaInicial";
            public const string FechaPublicacion = "FechaPublicacion";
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
        public String Message { get; set; }
        public string Persona { get; set; }
        /// <summary>
        /// Unset DateTime properties hold DateTime.MinValue rather than null.
        /// </summary>
        public DateTime FechaInicial { get; set; }
        public DateTime FechaPublicacion { get; set; }
        public DateTime FechaListaSAT { get; set; }
        public DateTime FechaActualizacionLista { get; set; }
        public DateTime FechaValidacionRFC { get; set; }
        public string EstatusInvestigacion { get; set; }
        public string Origen { get; set; }

    }
}
