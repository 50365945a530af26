/*
 * Carries the vehicle sale complement data (ClaveVehicular, NIV and the customs number, date and
 * name) plus Id and Version, each behind a plain property with no checks.
 */
using System;

namespace CFDLib.Entities.Complementos
{
    public class VentaVehiculosEntity
    {
        private int id;
        private string version;
        private string claveVehicular;
        private string nIV;
        private string aduanaNumero;
        private DateTime aduanaFecha;
        private string aduana;

        /// <summary>
        /// Sets Version to "1.0" and every string to the empty string, so a new instance never
        /// returns null from a string property; AduanaFecha takes the local time of construction,
        /// so a date left unset still looks like a real value.
        /// </summary>
        public VentaVehiculosEntity()
        {
            this.id = 0;
            this.version = "1.0";
            this.claveVehicular = string.Empty;
            this.nIV = string.Empty;
            this.aduanaNumero = string.Empty;
            this.aduanaFecha = DateTime.Now;
            this.aduana = string.Empty;
        }

        public int Id
        {
            get { return this.id; }
            set { this.id = value; }
        }

        public string Version
        {
            get { return this.version; }
            set { this.version = value; }
        }

        public string ClaveVehicular
        {
            get { return this.claveVehicular; }
            set { this.claveVehicular = value; }
        }

        public string NIV
        {
            get { return this.nIV; }
            set { this.nIV = value; }
        }

        public string AduanaNumero
        {
            get { return this.aduanaNumero; }
            set { this.aduanaNumero = value; }
        }

        public DateTime AduanaFecha
        {
            get { return this.aduanaFecha; }
            set { this.aduanaFecha = value; }
        }

        public string Aduana
        {
            get { return this.aduana; }
            set { this.aduana = value; }
        }
    }
}
