using System;
using System.Reflection;

namespace ServerZeroCore.Global
{
    /// <summary>
    /// Scheduling enumerations shared by the service and the download center forms.
    /// </summary>
    public class Enumeradores
    {
        /// <summary>
        /// The upper- and mixed-case names are the same periodicity under the spellings that the
        /// callers use.
        /// </summary>
        public enum ePeriodicidad
        {
            InDefinido = 0,
            UNICA = 1,
            DIARIO = 2,
            SEMANAL = 3,
            MENSUAL = 4,
            Horas = 5,
            Diario = DIARIO,
            Diaria = DIARIO,
            DIARIA = DIARIO,
            Semanal = SEMANAL,
            Mensual = MENSUAL
        }

        /// <summary>
        /// The first six follow the order of the monthly rule combo of the download center
        /// ("Días específicos", "Primer" ... "Ultimo"), whose index is cast to this enum.
        /// </summary>
        public enum eReglasMensuales
        {
            SIN_REGLA = -1,
            DiasEspecificosNum = 0,
            PrimerDia = 1,
            SegundoDia = 2,
            TercerDia = 3,
            CuartoDia = 4,
            UltimoDia = 5,
            MismosDias = 6
        }

        public enum eReglasGenerales
        {
            [StringValue("Ultimos")]
            Ultimos = 0
        }

        /// <summary>
        /// The text values are the units that the document schedules store and compare.
        /// </summary>
        public enum eUnidadesTiempo
        {
            [StringValue("Dia(s)")]
            Dias = 0,
            [StringValue("Semana(s)")]
            Semanas = 1,
            [StringValue("Mes(es)")]
            Meses = 2,
            [StringValue("Año(s)")]
            Años = 3
        }

        [AttributeUsage(AttributeTargets.Field)]
        public class StringValueAttribute : Attribute
        {
            public string Value { get; private set; }

            public StringValueAttribute(string value)
            {
                Value = value;
            }
        }

        public static class StringEnum
        {
            /// <summary>
            /// Text of the member's StringValue attribute, or the member name when it has none.
            /// </summary>
            public static string GetStringValue(Enum value)
            {
                FieldInfo field = value.GetType().GetField(value.ToString());
                if (field == null)
                    return value.ToString();
                StringValueAttribute[] attributes = (StringValueAttribute[])field.GetCustomAttributes(typeof(StringValueAttribute), false);
                return attributes.Length > 0 ? attributes[0].Value : value.ToString();
            }
        }
    }
}
