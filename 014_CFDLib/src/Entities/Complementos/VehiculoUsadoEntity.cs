/*
 * Holds the data of a used vehicle complement as plain get/set pairs over private fields, with a
 * constructor that gives every field a starting value so that no string property reads as null on
 * a new instance. No property checks or transforms its value, so any range or format rule for the
 * amounts, keys or numbers has to be applied by the code that fills or reads the object.
 */
using System;

namespace CFDLib.Entities.Complementos
{
    public class VehiculoUsadoEntity
    {
        private int id;
        private string version;
        private decimal montoAdquisicion;
        private decimal montoEnajenacion;
        private string claveVehicular;
        private string marca;
        private string tipo;
        private string modelo;
        private string numeroMotor;
        private string numeroSerie;
        private string nIV;
        private decimal valor;
        private string aduanaNumero;
        private DateTime aduanaFecha;
        private string aduana;

        /// <summary>
        /// Starts Version at "1.0", the three decimal amounts at zero and each string at the empty
        /// string, so a caller that skips a setter gets empty or zero values rather than null.
        /// </summary>
        public VehiculoUsadoEntity()
        {
            id = 0;
            version = "1.0";
            montoAdquisicion = 0.0m;
            montoEnajenacion = 0.0m;
            claveVehicular = string.Empty;
            marca = string.Empty;
            tipo = string.Empty;
            modelo = string.Empty;
            numeroMotor = string.Empty;
            numeroSerie = string.Empty;
            nIV = string.Empty;
            valor = 0.0m;
            aduanaNumero = string.Empty;
            // AduanaFecha starts as the local clock time at construction, not as
            // DateTime.MinValue, so an unset date cannot be told apart from a real one by
            // comparing it with the default.
            aduanaFecha = DateTime.Now;
            aduana = string.Empty;
        }

        public int Id
        {
            get { return id; }
            set { id = value; }
        }

        public string Version
        {
            get { return version; }
            set { version = value; }
        }

        /// <summary>
        /// Held as decimal, like MontoEnajenacion and Valor, so the amounts keep exact decimal
        /// digits instead of binary floating-point rounding.
        /// </summary>
        public decimal MontoAdquisicion
        {
            get { return montoAdquisicion; }
            set { montoAdquisicion = value; }
        }

        public decimal MontoEnajenacion
        {
            get { return montoEnajenacion; }
            set { montoEnajenacion = value; }
        }

        public string ClaveVehicular
        {
            get { return claveVehicular; }
            set { claveVehicular = value; }
        }

        public string Marca
        {
            get { return marca; }
            set { marca = value; }
        }

        public string Tipo
        {
            get { return tipo; }
            set { tipo = value; }
        }

        public string Modelo
        {
            get { return modelo; }
            set { modelo = value; }
        }

        public string NumeroMotor
        {
            get { return numeroMotor; }
            set { numeroMotor = value; }
        }

        public string NumeroSerie
        {
            get { return numeroSerie; }
            set { numeroSerie = value; }
        }

        public string NIV
        {
            get { return nIV; }
            set { nIV = value; }
        }

        public decimal Valor
        {
            get { return valor; }
            set { valor = value; }
        }

        public string AduanaNumero
        {
            get { return aduanaNumero; }
            set { aduanaNumero = value; }
        }

        public DateTime AduanaFecha
        {
            get { return aduanaFecha; }
            set { aduanaFecha = value; }
        }

        public string Aduana
        {
            get { return aduana; }
            set { aduana = value; }
        }
    }
}
