/*
 * Carries one record per Dia with a blocked flag, a message and a downloaded total, plus
 * FieldNames constants giving the column each property maps to.
 */
using System;
using System.Net.Mail;
using System.Runtime.CompilerServices;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_Enums_Info;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_BloqueoDescargas_Info
    {
        public int ID { get; set; }
        public DateTime Dia { get; set; }
        public Boolean Bloqueado { get; set; }
        public String Mensaje { get; set; }
        public Int32 TotalDescargados { get; set; }
        public class FieldNames
        {
            /// <summary>
            /// ID maps to the column NUM_DOC, while every other constant here matches its property
            /// name.
            /// </summary>
            public const String ID = "NUM_DOC";
            public const String Dia = "Dia";
            public const String Bloqueado = "Bloqueado";
            public const String Mensaje = "Mensaje";
            public const String TotalDescargados = "TotalDescargados";
        }
    }
}
