using System;
using System.Collections.Generic;

namespace CFDLib.Entities.Complementos.PagoTerceros
{
    /// <summary>
    /// Root of the third-party complement. Every child node and list starts as null, so an optional
    /// node left unset is absent rather than empty.
    /// </summary>
    public class CLS_PorCuentadeTerceros
    {

        /// <summary>
        /// Free text, and nothing here fills in a default version.
        /// </summary>
        private string _Version;
        /// <summary>
        /// Campo que indica la versión de acuerdo al Anexo correspondiente de este complemento.
        /// </summary>
        public string Version { get => _Version; set =>_Version = value; }
            
        private string _RFC;
        /// <summary>
        /// Registro Federal de Contribuyentes del receptor del CFDI .
        /// </summary>
        public string RFC { get => _RFC; set => _RFC = value; }

        private string _Nombre;
        /// <summary>
        /// Nombre, denominación o razón social del receptor del CFDI.
        /// </summary>
        public string Nombre { get => _Nombre; set => _Nombre = value; }


        /// <summary>
        /// Uses the CLS_Impuestos of this namespace. RecepcionPagos has its own class with the same
        /// name, so importing both namespaces makes the name ambiguous.
        /// </summary>
        private CLS_Impuestos _Impuestos;
        /// <summary>
        /// Nodo opcional para expresar la suma de todos los impuestos trasladados y retenidos de los bienes o mercancías dictaminados.
        /// </summary>
        public CLS_Impuestos Impuestos { get => _Impuestos; set => _Impuestos = value; }


        /// <summary>
        /// A single entry here, whereas each CLS_Parte holds a list of them.
        /// </summary>
        private CLS_InformacionAduanera _InformacionAduanera;
        /// <summary>
        /// Nodo opcional para precisar un rubro de informaciòn aduanera referente a la adquisición y enajenación de las mercancias o bienes que nos ocupan de conformidad con lo estipulado en el Artículo 10o. de la Ley Aduanera.
        /// </summary>
        public CLS_InformacionAduanera InformacionAduanera { get => _InformacionAduanera; set =>_InformacionAduanera = value; }

        private CLS_InformacionFiscalTercero _InformacionFiscalTercero;
        public CLS_InformacionFiscalTercero InformacionFiscalTercero { get => _InformacionFiscalTercero; set => _InformacionFiscalTercero = value; }

        private List<CLS_Parte> _Parte;
        /// <summary>
        /// Nodo opcional para expresar el rubro de Partes o Conceptos asociados a mercancías(Ampara bienes o mercancías objeto de la transacción)
        /// </summary>
        public List<CLS_Parte> Parte { get => _Parte; set => _Parte = value; }

        private CLS_CuentaPredial _CuentaPredial;
        /// <summary>
        /// Nodo condicional para expresar la cuenta predial del inmueble objeto de la transacción, con el que fue registrado en el sistema catastral de la entidad federativa donde se localice dicho inmueble.
        /// </summary>
        public CLS_CuentaPredial CuentaPredial { get => _CuentaPredial; set => _CuentaPredial = value; }

    }
}
