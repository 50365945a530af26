/*
 * Plain mutable data holders for a version 3.3 invoice document. Comprobante is the root and holds
 * the header values plus references to Emisor, Receptor, Conceptos and Impuestos. Conceptos wraps
 * a list of Concepto lines, and each line can carry its own Impuestos. Every member is a field
 * behind a get/set property with no validation or computation, so values stay exactly as assigned.
 * Unset references stay null, decimals stay 0 and Fecha stays DateTime.MinValue. Callers build the
 * object graph top-down and must keep totals and nested objects consistent themselves.
 */
using System;
using System.Collections.Generic;

namespace CFDLib.Entities.Cfd33
{
    /// <summary>
    /// Root of the document. No constructor assigns anything, so Version starts null rather than
    /// VersionCfdi33 and must be set explicitly, as must every nested object.
    /// </summary>
    public class Comprobante
    {
        /// <summary>The version this model writes (Version of a CFDI 3.3).</summary>
        public const string VersionCfdi33 = "3.3";

        private string _version;
        private string _serie;
        private string _folio;
        /// <summary>
        /// Stays DateTime.MinValue if never assigned.
        /// </summary>
        private DateTime _fecha;
        private string _sello;
        private string _formaPago;
        private string _noCertificado;
        private string _certificado;
        private string _condicionesDePago;
        /// <summary>
        /// _subTotal, _descuento and _total are independent stored values. Nothing here derives
        /// Total from the others or from the Conceptos lines, so whoever fills them must keep them
        /// consistent.
        /// </summary>
        private decimal _subTotal;
        private decimal _descuento;
        private string _moneda;
        /// <summary>
        /// Defaults to 0 when never assigned, and no member ties it to _moneda.
        /// </summary>
        private decimal _tipoCambio;
        private decimal _total;
        private string _tipoDeComprobante;
        private string _metodoPago;
        private string _lugarExpedicion;
        private string _confirmacion;
        private CfdiRelacionados _cfdiRelacionados;
        private Emisor _emisor;
        private Receptor _receptor;
        private Conceptos _conceptos;
        private Impuestos _impuestos;
        private Complemento _complemento;
        private Addenda _addenda;
        /// <summary>
        /// Stored as plain text like _sello. No member here builds the original string or checks
        /// the seal against it.
        /// </summary>
        private string _cadenaOriginal;
        /// <summary>
        /// _isCancelled through _comprobanteBookId hold status and identifiers kept alongside the
        /// document data. They default to false and null.
        /// </summary>
        private bool _isCancelled;
        private string _uuid;
        private string _id;
        private string _comprobanteId;
        private string _comprobanteBookId;
        /// <summary>
        /// A separate reference from _complemento, so setting one leaves the other unchanged.
        /// </summary>
        private ComplementoDetallista _complementoDetallista;

        public string Version
        {
            get => this._version;
            set => this._version = value;
        }

        public string Serie
        {
            get => this._serie;
            set => this._serie = value;
        }

        public string Folio
        {
            get => this._folio;
            set => this._folio = value;
        }

        public DateTime Fecha
        {
            get => this._fecha;
            set => this._fecha = value;
        }

        public string Sello
        {
            get => this._sello;
            set => this._sello = value;
        }

        public string FormaPago
        {
            get => this._formaPago;
            set => this._formaPago = value;
        }

        public string NoCertificado
        {
            get => this._noCertificado;
            set => this._noCertificado = value;
        }

        public string Certificado
        {
            get => this._certificado;
            set => this._certificado = value;
        }

        public string CondicionesDePago
        {
            get => this._condicionesDePago;
            set => this._condicionesDePago = value;
        }

        public decimal SubTotal
        {
            get => this._subTotal;
            set => this._subTotal = value;
        }

        public decimal Descuento
        {
            get => this._descuento;
            set => this._descuento = value;
        }

        public string Moneda
        {
            get => this._moneda;
            set => this._moneda = value;
        }

        public decimal TipoCambio
        {
            get => this._tipoCambio;
            set => this._tipoCambio = value;
        }

        public decimal Total
        {
            get => this._total;
            set => this._total = value;
        }

        public string TipoDeComprobante
        {
            get => this._tipoDeComprobante;
            set => this._tipoDeComprobante = value;
        }

        public string MetodoPago
        {
            get => this._metodoPago;
            set => this._metodoPago = value;
        }

        public string LugarExpedicion
        {
            get => this._lugarExpedicion;
            set => this._lugarExpedicion = value;
        }

        public string Confirmacion
        {
            get => this._confirmacion;
            set => this._confirmacion = value;
        }

        public CfdiRelacionados CfdiRelacionados
        {
            get => this._cfdiRelacionados;
            set => this._cfdiRelacionados = value;
        }

        public Emisor Emisor
        {
            get => this._emisor;
            set => this._emisor = value;
        }

        public Receptor Receptor
        {
            get => this._receptor;
            set => this._receptor = value;
        }

        /// <summary>
        /// The getter returns the stored instance itself, so changes made to its list are seen by
        /// this Comprobante.
        /// </summary>
        public Conceptos Conceptos
        {
            get => this._conceptos;
            set => this._conceptos = value;
        }

        public Impuestos Impuestos
        {
            get => this._impuestos;
            set => this._impuestos = value;
        }

        public Complemento Complemento
        {
            get => this._complemento;
            set => this._complemento = value;
        }

        public Addenda Addenda
        {
            get => this._addenda;
            set => this._addenda = value;
        }

        public string CadenaOriginal
        {
            get => this._cadenaOriginal;
            set => this._cadenaOriginal = value;
        }

        public bool IsCancelled
        {
            get => this._isCancelled;
            set => this._isCancelled = value;
        }

        public string UUID
        {
            get => this._uuid;
            set => this._uuid = value;
        }

        public string ID
        {
            get => this._id;
            set => this._id = value;
        }

        public string ComprobanteId
        {
            get => this._comprobanteId;
            set => this._comprobanteId = value;
        }

        public string ComprobanteBookId
        {
            get => this._comprobanteBookId;
            set => this._comprobanteBookId = value;
        }

        public ComplementoDetallista ComplementoDetallista
        {
            get => this._complementoDetallista;
            set => this._complementoDetallista = value;
        }
    }

    /// <summary>
    /// One line item inside Conceptos. Importe is stored, not computed: with Cantidad 2 and
    /// ValorUnitario 10.5 it stays 0 until the caller assigns 21.
    /// </summary>
    public class Concepto
    {
        private string _claveProdServ;
        private string _noIdentificacion;
        private decimal _cantidad;
        private string _claveUnidad;
        private string _unidad;
        private string _descripcion;
        private decimal _valorUnitario;
        private decimal _importe;
        private decimal _descuento;
        /// <summary>
        /// Per-line taxes use the same Impuestos type as the document level. The two are neither
        /// linked nor summed here.
        /// </summary>
        private Impuestos _impuestos;
        /// <summary>
        /// This field and _parte are null until a list is assigned, so callers must create the list
        /// before adding items to it.
        /// </summary>
        private List<InformacionAduanera> _informacionAduanera;
        private CuentaPredial _cuentaPredial;
        private ComplementoConcepto _complementoConcepto;
        private List<Parte> _parte;

        public string ClaveProdServ
        {
            get => this._claveProdServ;
            set => this._claveProdServ = value;
        }

        public string NoIdentificacion
        {
            get => this._noIdentificacion;
            set => this._noIdentificacion = value;
        }

        public decimal Cantidad
        {
            get => this._cantidad;
            set => this._cantidad = value;
        }

        public string ClaveUnidad
        {
            get => this._claveUnidad;
            set => this._claveUnidad = value;
        }

        public string Unidad
        {
            get => this._unidad;
            set => this._unidad = value;
        }

        public string Descripcion
        {
            get => this._descripcion;
            set => this._descripcion = value;
        }

        public decimal ValorUnitario
        {
            get => this._valorUnitario;
            set => this._valorUnitario = value;
        }

        public decimal Importe
        {
            get => this._importe;
            set => this._importe = value;
        }

        public decimal Descuento
        {
            get => this._descuento;
            set => this._descuento = value;
        }

        public Impuestos Impuestos
        {
            get => this._impuestos;
            set => this._impuestos = value;
        }

        /// <summary>
        /// The getter hands out the stored list itself, so calling Add on it changes this Concepto.
        /// </summary>
        public List<InformacionAduanera> InformacionAduanera
        {
            get => this._informacionAduanera;
            set => this._informacionAduanera = value;
        }

        public CuentaPredial CuentaPredial
        {
            get => this._cuentaPredial;
            set => this._cuentaPredial = value;
        }

        public ComplementoConcepto ComplementoConcepto
        {
            get => this._complementoConcepto;
            set => this._complementoConcepto = value;
        }

        public List<Parte> Parte
        {
            get => this._parte;
            set => this._parte = value;
        }
    }

    /// <summary>
    /// Wrapper whose only content is the list of lines. That list is null until assigned, so a
    /// Conceptos with an empty list and one with no list are different states.
    /// </summary>
    public class Conceptos
    {
        private List<Concepto> _concepto;

        public List<Concepto> Concepto
        {
            get => this._concepto;
            set => this._concepto = value;
        }
    }

    public class CuentaPredial
    {
        private string _numero;

        public string Numero
        {
            get => this._numero;
            set => this._numero = value;
        }
    }
    /// <summary>
    /// Issuer identity. All three values are free text, and Rfc gets no format check.
    /// </summary>
    public class Emisor
    {
        private string _rfc;
        private string _nombre;
        private string _regimenFiscal;

        public string Rfc
        {
            get => this._rfc;
            set => this._rfc = value;
        }

        public string Nombre
        {
            get => this._nombre;
            set => this._nombre = value;
        }

        public string RegimenFiscal
        {
            get => this._regimenFiscal;
            set => this._regimenFiscal = value;
        }
    }

    /// <summary>
    /// Tax block shared by Comprobante and Concepto. The two totals are stored apart from the
    /// Traslados and Retenciones they summarize, and nothing here recalculates them when those
    /// change.
    /// </summary>
    public class Impuestos
    {
        private decimal _totalImpuestosRetenidos;
        private decimal _totalImpuestosTraslados;
        private Traslados _traslados;
        private Retenciones _retenciones;

        public decimal TotalImpuestosRetenidos
        {
            get => this._totalImpuestosRetenidos;
            set => this._totalImpuestosRetenidos = value;
        }

        public decimal TotalImpuestosTraslados
        {
            get => this._totalImpuestosTraslados;
            set => this._totalImpuestosTraslados = value;
        }

        public Traslados Traslados
        {
            get => this._traslados;
            set => this._traslados = value;
        }

        public Retenciones Retenciones
        {
            get => this._retenciones;
            set => this._retenciones = value;
        }
    }

    /// <summary>
    /// Holds a single customs value per instance. Concepto keeps a list of these.
    /// </summary>
    public class InformacionAduanera
    {
        private string _numeroPedimento;

        public string NumeroPedimento
        {
            get => this._numeroPedimento;
            set => this._numeroPedimento = value;
        }
    }
}
