/*
 * Holds one employee's payroll record as plain mutable state. Each private field has a matching
 * property whose getter returns it and whose setter overwrites it, with no checks, conversions or
 * events. There is no constructor, so a new instance starts with null strings and null nested
 * objects, zero for the int and decimal fields and DateTime.MinValue for the dates. Scalars sit on
 * the class itself, while the percepciones and deducciones entities and the incapacidad and hora
 * extra lists hang off it by reference. The object is therefore the root of a small tree that
 * callers can fill in any order.
 */
using System;
using System.Collections.Generic;

namespace CFDLib.Entities
{
    public class NominaEntity
    {
        private string version;
        private string registroPatronal;
        private string numEmpleado;
        private string curp;
        /// <summary>
        /// Kept as an int rather than a string, so it starts at 0 and any integer is accepted;
        /// callers that need a fixed set of values must enforce it themselves.
        /// </summary>
        private int tipoRegimen;
        private string numSeguridadSocial;
        /// <summary>
        /// The three pay dates are independent. Nothing here requires FechaInicialPago to be on or
        /// before FechaFinalPago, or FechaPago to fall in that range, so the setters will store a
        /// period whose start is after its end.
        /// </summary>
        private DateTime fechaPago;
        private DateTime fechaInicialPago;
        private DateTime fechaFinalPago;
        /// <summary>
        /// Decimal rather than int, so fractional days such as 14.5 are stored exactly; negative
        /// values are not rejected.
        /// </summary>
        private decimal numDiasPagados;
        private string departamento;
        private string clabe;
        private string banco;
        private DateTime fechaInicioRelLaboral;
        /// <summary>
        /// Stored as a plain int with no link to fechaInicioRelLaboral. Changing the start date
        /// does not recompute it, so both must be set together to stay consistent.
        /// </summary>
        private int antiguedad;
        private string puesto;
        private string tipoContrato;
        private string tipoJornada;
        private string periodicidadPago;
        private decimal salarioBaseCotApoor;
        private string riesgoPuesto;
        private decimal salarioDiarioIntegrado;

        /// <summary>
        /// The four members below hold references shared with whoever assigns them. This class
        /// never creates or copies them, so a caller that edits a list after assigning it changes
        /// what this entity returns.
        /// </summary>
        private PercepcionesEntity percepcionesEntity;
        private DeduccionesEntity deduccionesEntity;
        /// <summary>
        /// Null until assigned, so readers must check for null before iterating; an empty list and
        /// a null list are distinct states here.
        /// </summary>
        private List<IncapacidadEntity> incapacidadEntity;
        private List<HoraExtraEntity> horasExtraEntity;

        public string Version
        {
            get
            {
                return version;
            }

            set
            {
                version = value;
            }
        }

        public string RegistroPatronal
        {
            get
            {
                return registroPatronal;
            }

            set
            {
                registroPatronal = value;
            }
        }

        public string NumEmpleado
        {
            get
            {
                return numEmpleado;
            }

            set
            {
                numEmpleado = value;
            }
        }

        public string Curp
        {
            get
            {
                return curp;
            }

            set
            {
                curp = value;
            }
        }

        public int TipoRegimen
        {
            get
            {
                return tipoRegimen;
            }

            set
            {
                tipoRegimen = value;
            }
        }

        public string NumSeguridadSocial
        {
            get
            {
                return numSeguridadSocial;
            }

            set
            {
                numSeguridadSocial = value;
            }
        }

        /// <summary>
        /// The setter keeps the DateTime's Kind exactly as given, with no conversion to local or
        /// UTC time.
        /// </summary>
        public DateTime FechaPago
        {
            get
            {
                return fechaPago;
            }

            set
            {
                fechaPago = value;
            }
        }

        public DateTime FechaInicialPago
        {
            get
            {
                return fechaInicialPago;
            }

            set
            {
                fechaInicialPago = value;
            }
        }

        public DateTime FechaFinalPago
        {
            get
            {
                return fechaFinalPago;
            }

            set
            {
                fechaFinalPago = value;
            }
        }

        public decimal NumDiasPagados
        {
            get
            {
                return numDiasPagados;
            }

            set
            {
                numDiasPagados = value;
            }
        }

        public string Departamento
        {
            get
            {
                return departamento;
            }

            set
            {
                departamento = value;
            }
        }

        public string Clabe
        {
            get
            {
                return clabe;
            }

            set
            {
                clabe = value;
            }
        }

        public string Banco
        {
            get
            {
                return banco;
            }

            set
            {
                banco = value;
            }
        }

        public DateTime FechaInicioRelLaboral
        {
            get
            {
                return fechaInicioRelLaboral;
            }

            set
            {
                fechaInicioRelLaboral = value;
            }
        }

        public int Antiguedad
        {
            get
            {
                return antiguedad;
            }

            set
            {
                antiguedad = value;
            }
        }

        public string Puesto
        {
            get
            {
                return puesto;
            }

            set
            {
                puesto = value;
            }
        }

        public string TipoContrato
        {
            get
            {
                return tipoContrato;
            }

            set
            {
                tipoContrato = value;
            }
        }

        public string TipoJornada
        {
            get
            {
                return tipoJornada;
            }

            set
            {
                tipoJornada = value;
            }
        }

        public string PeriodicidadPago
        {
            get
            {
                return periodicidadPago;
            }

            set
            {
                periodicidadPago = value;
            }
        }

        public decimal SalarioBaseCotApoor
        {
            get
            {
                return salarioBaseCotApoor;
            }

            set
            {
                salarioBaseCotApoor = value;
            }
        }

        public string RiesgoPuesto
        {
            get
            {
                return riesgoPuesto;
            }

            set
            {
                riesgoPuesto = value;
            }
        }

        public decimal SalarioDiarioIntegrado
        {
            get
            {
                return salarioDiarioIntegrado;
            }

            set
            {
                salarioDiarioIntegrado = value;
            }
        }

        public PercepcionesEntity PercepcionesEntity
        {
            get
            {
                return percepcionesEntity;
            }

            set
            {
                percepcionesEntity = value;
            }
        }

        public DeduccionesEntity DeduccionesEntity
        {
            get
            {
                return deduccionesEntity;
            }

            set
            {
                deduccionesEntity = value;
            }
        }

        /// <summary>
        /// Returns the stored list itself, so Add or Remove on the result changes this entity's
        /// contents without going through the setter.
        /// </summary>
        public List<IncapacidadEntity> IncapacidadEntity
        {
            get
            {
                return incapacidadEntity;
            }

            set
            {
                incapacidadEntity = value;
            }
        }

        public List<HoraExtraEntity> HorasExtraEntity
        {
            get
            {
                return horasExtraEntity;
            }

            set
            {
                horasExtraEntity = value;
            }
        }
    }
}
