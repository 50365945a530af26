using System;

namespace CFDLib.Entities.Complementos.PagoTerceros
{
    public class CLS_InformacionAduanera
    {
        private string _Numero;
        /// <summary>
        /// NumerosPedimentoInformacionAduanera: Campo que contienen los números de pedimentos, por los cuales el comitente adquirió los bienes que expende.
        /// </summary>
        public string Numero { get => _Numero; set => _Numero = value; }


        /// <summary>
        /// Unset, this holds DateTime.MinValue rather than null. The eight-digit form describes a
        /// text layout, and any time of day set here is kept.
        /// </summary>
        private DateTime _Fecha;
        /// <summary>
        /// FechaInformacionAduanera: Campo que contiene los ocho dígitos la fecha de pedimento, por el cual el comitente adquirió los bienes que expende.Especificaciones: AAAAMMDD.
        /// </summary>
        public DateTime Fecha { get => _Fecha; set =>_Fecha = value; }

        private string _Aduana;
        /// <summary>
        /// Campo que contienen los números de aduanas en que se tramitaron los respectivos pedimentos, por los cuales el comitente adquirió los bienes.
        /// </summary>
        public string Aduana { get => _Aduana; set => _Aduana = value; }
    
    }
}
