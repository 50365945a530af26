/*
 * Parte is a plain record of line-item data: get/set properties over private fields with no checks
 * or computation, so its strings and the InformacionAduanera list stay null until assigned.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.Cfd33
{
    public class Parte
    {
        private string strClaveProdServ;
        private string strNoIdentificacion;
        /// <summary>
        /// Cantidad is a double while ValorUnitario and Importe are decimal, so multiplying them
        /// needs an explicit cast; Importe is stored as given, not derived.
        /// </summary>
        private double dblCantidad;
        private string strUnidad;
        private string strDescripcion;
        private decimal decValorUnitario;
        private decimal decImporte;
        private List<CFDLib.Entities.Cfd33.InformacionAduanera> _informacionAduanera;

        public string ClaveProdServ { get => strClaveProdServ; set => strClaveProdServ = value; }
        public string NoIdentificacion { get => strNoIdentificacion; set => strNoIdentificacion = value; }
        public double Cantidad { get => dblCantidad; set => dblCantidad = value; }
        public string Unidad { get => strUnidad; set => strUnidad = value; }
        public string Descripcion { get => strDescripcion; set => strDescripcion = value; }
        public decimal ValorUnitario { get => decValorUnitario; set => decValorUnitario = value; }
        public decimal Importe { get => decImporte; set => decImporte = value; }
        public List<InformacionAduanera> InformacionAduanera { get => _informacionAduanera; set => _informacionAduanera = value; }
    }
}
