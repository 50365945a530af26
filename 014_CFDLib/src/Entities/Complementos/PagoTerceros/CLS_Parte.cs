using System.Collections.Generic;

namespace CFDLib.Entities.Complementos.PagoTerceros
{
    public class CLS_Parte
    {
        /// <summary>
        /// Decimal, so fractional quantities are allowed.
        /// </summary>
        private decimal _Cantidad;
        /// <summary>
        /// Campo para expresar la cantidad de bienes o mercancías.
        /// </summary>
        public decimal Cantidad { get => _Cantidad; set => _Cantidad = value; }

        private string _Unidad;
        /// <summary>
        /// Campo para expresar textualmente la unidad de medida de los bienes o mercancias, acorde a la terminología empleada en el Anexo 20.
        /// </summary>
        public string Unidad { get => _Unidad; set => _Unidad = value; }


        private string _NoIdentificacion;
        /// <summary>
        /// Campo para expresar el número de parte o identificación de los bienes o mercancías.
        /// </summary>
        public string NoIdentificacion { get => _NoIdentificacion; set => _NoIdentificacion = value; }

        private string _Descripcion;
        /// <summary>
        /// Campo para expresar la descripción de los bienes o mercancías.
        /// </summary>
        public string Descripcion { get => _Descripcion; set => _Descripcion = value; }

        private decimal _ValorUnitario;
        /// <summary>
        /// Campo para expresar el valor unitario de los bienes o mercancías.
        /// </summary>
        public decimal ValorUnitario { get => _ValorUnitario; set => _ValorUnitario = value; }

        /// <summary>
        /// Set independently. Nothing here computes it from Cantidad and ValorUnitario, so a caller
        /// that changes either must update this too, e.g. 3 × 12.50 = 37.50.
        /// </summary>
        private decimal _Importe;
        /// <summary>
        /// Campo para expresar la totalidad de valor correspondiente a la cantidad de bienes o mercancías.
        /// </summary>
        public decimal Importe { get => _Importe; set => _Importe = value; }

        /// <summary>
        /// Null until assigned, not an empty list. A part may carry several customs entries.
        /// </summary>
        private List<CLS_InformacionAduanera> _InformacionAduanera;
        /// <summary>
        /// Nodo opcional para precisar un rubro de informaciòn aduanera referente a la adquisición y enajenación de las mercancias o bienes que nos ocupan de conformidad con lo estipulado en el Artículo 10o. de la Ley Aduanera.
        /// </summary>
        public List<CLS_InformacionAduanera> InformacionAduanera { get => _InformacionAduanera; set => _InformacionAduanera = value; }
    }
}
