/*
 * Holds the data for several kinds of withholding complement, each implementing
 * IComplementoEntity, along with the nested parts some of them carry. Each complement reports its
 * kind through a read-only Tipo property that returns one fixed RetencionesEntity.TipoComplementos
 * value, and its constructor sets Version to "1.0". Every other member is a get/set property over
 * a private field with no validation, so amounts start at 0 and strings and nested parts start at
 * null until a caller assigns them. Nested parts are built on their own and attached through
 * properties of the complement that holds them. Each class declares a nested FieldNames class of
 * string constants whose values often differ from the property names.
 */
using System;

namespace CFDLib.Entities.Retenciones.Complemento
{
    /// <summary>
    /// Complemento Fideicomiso no empresarial
    /// </summary>
    public class FideicomisonoempresarialEntity : IComplementoEntity
    {
        /// <summary>
        /// Versión
        /// </summary>
        private string _version;

        /// <summary>
        /// Ingresos o entradas
        /// </summary>
        private IngresosOEntradasEntity _ingresosOEntradas;

        /// <summary>
        /// Like _ingresosOEntradas, this field and the next start null because the constructor sets
        /// only _version, so callers must check for null before reading members of the nested
        /// parts.
        /// </summary>
        private DeduccOSalidasEntity _deduccOSalidas;

        private RetEfectFideicomisoEntity _retEfectFideicomiso;

        /// <summary>
        /// Constructor
        /// </summary>
        public FideicomisonoempresarialEntity()
        {
            // Every new instance starts at version "1.0". The setter can overwrite it, and nothing
            // here checks the value it is given.
            _version = "1.0";
        }

        /// <summary>
        /// Read-only with no backing field, so code that holds only an IComplementoEntity can tell
        /// which complement this is, and the kind cannot be changed after construction.
        /// </summary>
        public RetencionesEntity.TipoComplementos Tipo
        {
            get { return RetencionesEntity.TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL; }
        }

        /// <summary>
        /// Versión
        /// </summary>
        public string Version
        {
            get { return _version; }
            set { _version = value; }
        }

        /// <summary>
        /// Ingresos o entradas
        /// </summary>
        public IngresosOEntradasEntity IngresosOEntradas
        {
            get { return _ingresosOEntradas; }
            set { _ingresosOEntradas = value; }
        }

        public DeduccOSalidasEntity DeduccOSalidas
        {
            get { return _deduccOSalidas; }
            set { _deduccOSalidas = value; }
        }

        public RetEfectFideicomisoEntity RetEfectFideicomiso
        {
            get { return _retEfectFideicomiso; }
            set { _retEfectFideicomiso = value; }
        }

        /// <summary>
        /// Lists keys only for Version and Clave. The nested parts have no entries here, and
        /// IngresosOEntradasEntity declares its own.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";

            /// <summary>
            /// Clave has no matching property in this class, and the same "NoRetencin" value
            /// appears in most of the complement FieldNames classes in this namespace.
            /// </summary>
            public const string Clave = "NoRetencin";
        }
    }

    /// <summary>
    /// Income part of the trust complement: three decimal amounts plus an optional
    /// IntegracIngresosEntity. There are no range checks, so negative or zero amounts are stored as
    /// given.
    /// </summary>
    public class IngresosOEntradasEntity
    {
        /// <summary>
        /// Monto total de las entradas que, se estime, se reciban durante el periodo en curso
        /// </summary>
        private decimal _montoTotalEntPeriodo;

        /// <summary>
        /// Parte proporcional acumulable en el fideicomiso
        /// </summary>
        private decimal _partPropAcumDelFideicom;

        /// <summary>
        /// Proporción del monto total entregado por la persona física
        /// </summary>
        private decimal _propDelMontTot;

        /// <summary>
        /// Has no key in this class's FieldNames. IntegracIngresosEntity.FieldNames carries the key
        /// for its Concepto.
        /// </summary>
        private IntegracIngresosEntity _integracIngresos;

        /// <summary>
        /// Monto total de las entradas que, se estime, se reciban durante el periodo en curso
        /// </summary>
        public decimal MontTotEntradasPeriodo
        {
            // The property name differs from both its backing field (_montoTotalEntPeriodo) and
            // its key ("MontTotEntradas"), so renaming any one of them leaves the other two
            // unchanged.
            get { return _montoTotalEntPeriodo; }
            set { _montoTotalEntPeriodo = value; }
        }

        /// <summary>
        /// Parte proporcional acumulable en el fideicomiso
        /// </summary>
        public decimal PartPropAcumDelFideicom
        {
            get { return _partPropAcumDelFideicom; }
            set { _partPropAcumDelFideicom = value; }
        }

        /// <summary>
        /// Proporción del monto total entregado por la persona física
        /// </summary>
        public decimal PropDelMontTot
        {
            get { return _propDelMontTot; }
            set { _propDelMontTot = value; }
        }

        public IntegracIngresosEntity IntegracIngresos
        {
            get { return _integracIngresos; }
            set { _integracIngresos = value; }
        }

        public class FieldNames
        {
            /// <summary>
            /// Each key value here is the first 15 characters of its property name:
            /// MontTotEntradasPeriodo gives "MontTotEntradas" and PartPropAcumDelFideicom gives
            /// "PartPropAcumDel". PropDelMontTot is short enough to stay whole.
            /// </summary>
            public const string MontTotEntradasPeriodo = "MontTotEntradas";

            public const string PartPropAcumDelFideicom = "PartPropAcumDel";

            public const string PropDelMontTot = "PropDelMontTot";
        }
    }

    /// <summary>
    /// Same shape as IntegracIngresosEntity. The two differ only in the key value their FieldNames
    /// gives, so code that maps one must not be reused unchanged for the other.
    /// </summary>
    public class IntegracEgresosEntity
    {
        private string _concepto;

        public string Concepto
        {
            get { return _concepto; }
            set { _concepto = value; }
        }

        public class FieldNames
        {
            public const string Concepto = "ConceptoEgresos";
        }
    }

    /// <summary>
    /// Concept text for the trust income part, reached through
    /// IngresosOEntradasEntity.IntegracIngresos and null there until assigned.
    /// </summary>
    public class IntegracIngresosEntity
    {
        private string _concepto;

        public string Concepto
        {
            get { return _concepto; }
            set { _concepto = value; }
        }

        public class FieldNames
        {
            public const string Concepto = "ConceptoIngresos";
        }
    }

    /// <summary>
    /// Complemento Intereses
    /// </summary>
    public class InteresesEntity : IComplementoEntity
    {
        /// <summary>
        /// Versión
        /// </summary>
        string _version;

        /// <summary>
        /// Sistema financiero
        /// </summary>
        string _sistFinanciero;

        /// <summary>
        /// Backs RetiroAORESRetInt, whose name carries an Int suffix that this field lacks. This
        /// field and the next are plain strings, so any text a caller assigns is stored as is.
        /// </summary>
        string _retiroAORESRet;

        string _operFinancDerivad;

        /// <summary>
        /// Interes nominal
        /// </summary>
        decimal _interesNominal;

        /// <summary>
        /// Interes real
        /// </summary>
        decimal _interesReal;

        /// <summary>
        /// Backs Perdida. Like the other amounts it starts at 0, so an unset loss and a zero loss
        /// cannot be told apart.
        /// </summary>
        decimal _perdida;

        /// <summary>
        /// Constructor
        /// </summary>
        public InteresesEntity()
        {
            _version = "1.0";
        }

        public RetencionesEntity.TipoComplementos Tipo
        {
            get { return RetencionesEntity.TipoComplementos.INTERESES; }
        }

        /// <summary>
        /// Versión
        /// </summary>
        public string Version
        {
            get { return _version; }
            set { _version = value; }
        }

        /// <summary>
        /// Sistema financiero
        /// </summary>
        public string SistFinanciero
        {
            get { return _sistFinanciero; }
            set { _sistFinanciero = value; }
        }

        /// <summary>
        /// The key "RetiroAORESRetI" is the first 15 characters of this property name, not of the
        /// field name.
        /// </summary>
        public string RetiroAORESRetInt
        {
            get { return _retiroAORESRet; }
            set { _retiroAORESRet = value; }
        }

        public string OperFinancDerivad
        {
            get { return _operFinancDerivad; }
            set { _operFinancDerivad = value; }
        }

        /// <summary>
        /// Interes nominal
        /// </summary>
        public decimal MontIntNominal
        {
            // MontIntNominal and MontIntReal read _interesNominal and _interesReal. Their keys,
            // "InteresNominal" and "Interesreal", follow the field names rather than the property
            // names.
            get { return _interesNominal; }
            set { _interesNominal = value; }
        }

        /// <summary>
        /// Interes real
        /// </summary>
        public decimal MontIntReal
        {
            get { return _interesReal; }
            set { _interesReal = value; }
        }

        public decimal Perdida
        {
            get { return _perdida; }
            set { _perdida = value; }
        }

        /// <summary>
        /// Several constant names here (InteresNominal, OpFinancieraDerivada) differ from the
        /// properties they go with (MontIntNominal, OperFinancDerivad), so match them by meaning
        /// rather than by name.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";

            public const string SistFinanciero = "Sistemafinancie";

            public const string RetiroAORESRet = "RetiroAORESRetI";

            public const string OpFinancieraDerivada = "Operacinderivad";

            public const string InteresNominal = "InteresNominal";

            public const string InteresReal = "Interesreal";

            public const string Perdida = "Perdida";

            public const string Clave = "NoRetencin";
        }
    }

    /// <summary>
    /// Complemento Intereses hipotecarios
    /// </summary>
    public class IntereseshipotecariosEntity : IComplementoEntity
    {
        /// <summary>
        /// Versión
        /// </summary>
        private string _version;

        /// <summary>
        /// Stored as text, so no format or set of allowed values is enforced here.
        /// </summary>
        private string _creditoDeInstFinanc;

        /// <summary>
        /// These fields have no summaries. Each backs the property whose name matches it without
        /// the underscore, and the decimals start at 0 and the contract number at null.
        /// </summary>
        private decimal _saldoInsoluto;
        private decimal _propDeducDelCredit;
        private decimal _montTotIntNominalesDev;
        private decimal _montTotIntNominalesDevYPag;
        private decimal _montTotIntRealPagDeduc;
        private string _numContrato;

        /// <summary>
        /// Sets only the version: the five amounts stay 0 and both strings stay null until
        /// assigned.
        /// </summary>
        public IntereseshipotecariosEntity()
        {
            _version = "1.0";
        }

        public RetencionesEntity.TipoComplementos Tipo
        {
            get { return RetencionesEntity.TipoComplementos.INTERESES_HIPOTECARIOS; }
        }

        /// Versión
        public string Version
        {
            get { return _version; }
            set { _version = value; }
        }

        public string CreditoDeInstFinanc
        {
            get { return _creditoDeInstFinanc; }
            set { _creditoDeInstFinanc = value; }
        }

        public decimal SaldoInsoluto
        {
            get { return _saldoInsoluto; }
            set { _saldoInsoluto = value; }
        }

        public decimal PropDeducDelCredit
        {
            get { return _propDeducDelCredit; }
            set { _propDeducDelCredit = value; }
        }

        public decimal MontTotIntNominalesDev
        {
            get { return _montTotIntNominalesDev; }
            set { _montTotIntNominalesDev = value; }
        }

        public decimal MontTotIntNominalesDevYPag
        {
            get { return _montTotIntNominalesDevYPag; }
            set { _montTotIntNominalesDevYPag = value; }
        }

        public decimal MontTotIntRealPagDeduc
        {
            get { return _montTotIntRealPagDeduc; }
            set { _montTotIntRealPagDeduc = value; }
        }

        public string NumContrato
        {
            get { return _numContrato; }
            set { _numContrato = value; }
        }

        public class FieldNames
        {
            public const string Version = "Versoin";

            public const string Clave = "NoRetencin";

            /// <summary>
            /// This key and most of the keys below are the first 15 characters of their property
            /// names, for example CreditoDeInstFinanc gives "CreditoDeInstFi".
            /// </summary>
            public const string CreditoDeInstFinanc = "CreditoDeInstFi";

            public const string SaldoInsoluto = "SaldoInsoluto";

            public const string PropDeducDelCredit = "PropDeducDelCre";

            public const string MontTotIntNominalesDev = "MontTotIntNomin";

            /// <summary>
            /// The first 15 characters of MontTotIntNominalesDevYPag would be "MontTotIntNomin",
            /// already the key for MontTotIntNominalesDev, so this value keeps the two keys
            /// distinct.
            /// </summary>
            public const string MontTotIntNominalesDevYPag = "MoTotIntNDevYP";

            public const string MontTotIntRealPagDeduc = "MontTotIntRealP";

            public const string NumContrato = "NumContrato";
        }
    }

    /// <summary>
    /// Complemento Operaciones con derivados
    /// </summary>
    public class OperacionesconderivadosEntity : IComplementoEntity
    {
        /// <summary>
        /// Versión
        /// </summary>
        private string _version;

        /// <summary>
        /// Back MontGanAcum and MontPerdDed. Both start at 0 and accept any decimal, including
        /// negative values.
        /// </summary>
        private decimal _montGanAcum;
        private decimal _montPerdDed;

        public OperacionesconderivadosEntity()
        {
            _version = "1.0";
        }

        public RetencionesEntity.TipoComplementos Tipo
        {
            get { return RetencionesEntity.TipoComplementos.OPERACIONES_CON_DERIVADOS; }
        }

        public string Version
        {
            get { return _version; }
            set { _version = value; }
        }

        public decimal MontGanAcum
        {
            get { return _montGanAcum; }
            set { _montGanAcum = value; }
        }

        public decimal MontPerdDed
        {
            get { return _montPerdDed; }
            set { _montPerdDed = value; }
        }

        /// <summary>
        /// Apart from Clave, which has no property, the key values here equal the property names.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";

            public const string Clave = "NoVersion";

            public const string MontGanAcum = "MontGanAcum";

            public const string MontPerdDed = "MontPerdDed";
        }
    }

    /// <summary>
    /// Payee data held by PagosaextranjerosEntity.Beneficiario. All five values are free text with
    /// no format checks.
    /// </summary>
    public class PEBeneficiarioEntity
    {
        private string _rfc;

        private string _curp;

        private string _razonSocial;

        private string _conceptoPago;

        private string _descripcion;

        public string RFC
        {
            get { return _rfc; }
            set { _rfc = value; }
        }

        public string CURP
        {
            get { return _curp; }
            set { _curp = value; }
        }

        /// <summary>
        /// NomDenRazSocB is backed by _razonSocial, and its key constant is named RazonSocial, so
        /// one value goes by three names.
        /// </summary>
        public string NomDenRazSocB
        {
            get { return _razonSocial; }
            set { _razonSocial = value; }
        }

        public string ConceptoPago
        {
            get { return _conceptoPago; }
            set { _conceptoPago = value; }
        }

        /// <summary>
        /// DescripcionConcepto reads _descripcion, and its key "DescripcionConc" is the first 15
        /// characters of the property name.
        /// </summary>
        public string DescripcionConcepto
        {
            get { return _descripcion; }
            set { _descripcion = value; }
        }

        public class FieldNames
        {
            public const string RFC = "RFC";

            public const string CURP = "CURP";

            public const string RazonSocial = "NomDenRazSocB";

            public const string ConceptoPago = "ConceptoPago";

            public const string Descripcion = "DescripcionConc";
        }
    }

    /// <summary>
    /// Held by PagosaextranjerosEntity.NoBeneficiario. It shares the "ConceptoPago" and
    /// "DescripcionConc" key values with PEBeneficiarioEntity, so a key alone does not tell which
    /// of the two classes a value belongs to.
    /// </summary>
    public class PENoBeneficiarioEntity
    {
        private string _paisDeResidParaEfecFisc;

        private string _conceptoPago;

        private string _descripcion;

        public string PaisDeResidParaEfecFisc
        {
            get { return _paisDeResidParaEfecFisc; }
            set { _paisDeResidParaEfecFisc = value; }
        }

        public string ConceptoPago
        {
            get { return _conceptoPago; }
            set { _conceptoPago = value; }
        }

        public string DescripcionConcepto
        {
            get { return _descripcion; }
            set { _descripcion = value; }
        }

        public class FieldNames
        {
            public const string PaisDeResidParaEfecFisc = "PaisDeResidPara";

            public const string ConceptoPago = "ConceptoPago";

            public const string DescripcionConcepto = "DescripcionConc";
        }
    }

    /// <summary>
    /// Both payee parts start null and are independent: setting one leaves the other as it is, and
    /// nothing ties either of them to the EsBenefEfectDelCobro text.
    /// </summary>
    public class PagosaextranjerosEntity : IComplementoEntity
    {
        private string _version;
        private string _esBenefEfectDelCobro;
        private PEBeneficiarioEntity _beneficiario;
        private PENoBeneficiarioEntity _noBeneficiario;

        public PagosaextranjerosEntity()
        {
            _version = "1.0";
        }

        public string Version
        {
            get { return _version; }
            set { _version = value; }
        }

        public string EsBenefEfectDelCobro
        {
            get { return _esBenefEfectDelCobro; }
            set { _esBenefEfectDelCobro = value; }
        }

        public PEBeneficiarioEntity Beneficiario
        {
            get { return _beneficiario; }
            set { _beneficiario = value; }
        }

        public PENoBeneficiarioEntity NoBeneficiario
        {
            get { return _noBeneficiario; }
            set { _noBeneficiario = value; }
        }

        /// <summary>
        /// Declared after the data properties here, but it behaves like Tipo in the other
        /// complements: one fixed kind with no setter.
        /// </summary>
        public RetencionesEntity.TipoComplementos Tipo
        {
            get { return RetencionesEntity.TipoComplementos.PAGOS_A_EXTRANJEROS; }
        }

        /// <summary>
        /// Has no keys for the two payee parts, whose classes declare their own FieldNames.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";

            /// <summary>
            /// This key is the whole 20-character property name, unlike the keys elsewhere that
            /// take the first 15 characters.
            /// </summary>
            public const string EsBenefEfectDelCobro = "EsBenefEfectDelCobro";
            public const string Clave = "NoRetencin";
        }
    }

    /// <summary>
    /// Holds three text values besides the version and six decimal amounts, with no checks between
    /// them. Nothing keeps a withdrawn amount consistent with the matching HuboRetiros text.
    /// </summary>
    public class PlanesderetiroEntity : IComplementoEntity
    {
        private string _version;
        string _sistemaFinanc;
        decimal _montTotAportAnioInmAnterior;
        decimal _montIntRealesDevengAniooInmAnt;
        /// <summary>
        /// The ...Per fields and their counterparts without the suffix are separate values, each
        /// backing its own property and key.
        /// </summary>
        string _huboRetirosAnioInmAntPer;
        decimal _montTotRetiradoAnioInmAntPer;
        decimal _montTotExentRetiradoAnioInmAnt;
        decimal _montTotExedenteAnioInmAnt;
        string _huboRetirosAnioInmAnt;
        decimal _montTotRetiradoAnioInmAnt;

        public PlanesderetiroEntity()
        {
            _version = "1.0";
        }

        public RetencionesEntity.TipoComplementos Tipo
        {
            get { return RetencionesEntity.TipoComplementos.PLANES_DE_RETIRO; }
        }

        public string Version
        {
            get { return _version; }
            set { _version = value; }
        }

        public string SistemaFinanc
        {
            get { return _sistemaFinanc; }
            set { _sistemaFinanc = value; }
        }

        public decimal MontTotAportAnioInmAnterior
        {
            get { return _montTotAportAnioInmAnterior; }
            set { _montTotAportAnioInmAnterior = value; }
        }

        public decimal MontIntRealesDevengAniooInmAnt
        {
            get { return _montIntRealesDevengAniooInmAnt; }
            set { _montIntRealesDevengAniooInmAnt = value; }
        }

        public string HuboRetirosAnioInmAntPer
        {
            get { return _huboRetirosAnioInmAntPer; }
            set { _huboRetirosAnioInmAntPer = value; }
        }

        public decimal MontTotRetiradoAnioInmAntPer
        {
            get { return _montTotRetiradoAnioInmAntPer; }
            set { _montTotRetiradoAnioInmAntPer = value; }
        }

        public decimal MontTotExentRetiradoAnioInmAnt
        {
            get { return _montTotExentRetiradoAnioInmAnt; }
            set { _montTotExentRetiradoAnioInmAnt = value; }
        }

        public decimal MontTotExedenteAnioInmAnt
        {
            get { return _montTotExedenteAnioInmAnt; }
            set { _montTotExedenteAnioInmAnt = value; }
        }

        public string HuboRetirosAnioInmAnt
        {
            get { return _huboRetirosAnioInmAnt; }
            set { _huboRetirosAnioInmAnt = value; }
        }

        public decimal MontTotRetiradoAnioInmAnt
        {
            get { return _montTotRetiradoAnioInmAnt; }
            set { _montTotRetiradoAnioInmAnt = value; }
        }

        public class FieldNames
        {
            public const string Version = "Version";

            public const string Clave = "NoRetencin";

            /// <summary>
            /// The constant is spelled SistemafFinanc while the property is SistemaFinanc, so code
            /// must use the constant's own spelling.
            /// </summary>
            public const string SistemafFinanc = "SistemaFinanc";

            public const string MontTotAportAnioInmAnterior = "MontTotAportAni";

            /// <summary>
            /// "MontIntRealesDe" is the first 15 characters of MontIntRealesDevengAniooInmAnt.
            /// </summary>
            public const string MontIntRealesDevengAniooInmAnt = "MontIntRealesDe";

            /// <summary>
            /// The first 15 characters of both HuboRetirosAnioInmAntPer and HuboRetirosAnioInmAnt
            /// are "HuboRetirosAnio", so both keys are shortened differently ("HuRetAnioAntPer",
            /// "HuRetAnioInmAnt") to stay distinct.
            /// </summary>
            public const string HuboRetirosAnioInmAntPer = "HuRetAnioAntPer";

            /// <summary>
            /// The first 15 characters, "MontTotRetirado", are already the key for
            /// MontTotRetiradoAnioInmAnt below, so this key uses another abbreviation.
            /// </summary>
            public const string MontTotRetiradoAnioInmAntPer = "MontTotRetAnInA";

            public const string MontTotExentRetiradoAnioInmAnt = "MontTotExentRet";

            public const string MontTotExedenteAnioInmAnt = "MontTotExedente";

            public const string HuboRetirosAnioInmAnt = "HuRetAnioInmAnt";

            public const string MontTotRetiradoAnioInmAnt = "MontTotRetirado";
        }
    }

    /// <summary>
    /// Complemento Premios
    /// </summary>
    public class PremiosEntity : IComplementoEntity
    {
        /// <summary>
        /// Versión
        /// </summary>
        private string _version;

        /// <summary>
        /// Entidad federativa
        /// </summary>
        private string _entFederativa;

        /// <summary>
        /// Monto total de este pago
        /// </summary>
        private decimal _montoTotal;

        /// <summary>
        /// Monto gravado de este pago
        /// </summary>
        private decimal _montoGravado;

        /// <summary>
        /// Monto exento de este pago
        /// </summary>
        private decimal _montoExento;

        /// <summary>
        /// Sets only the version: EntidadFederativa stays null and the three amounts stay 0.
        /// </summary>
        public PremiosEntity()
        {
            _version = "1.0";
        }

        public RetencionesEntity.TipoComplementos Tipo
        {
            get { return RetencionesEntity.TipoComplementos.PREMIOS; }
        }

        public string Version
        {
            get { return _version; }
            set { _version = value; }
        }

        public string EntidadFederativa
        {
            get { return _entFederativa; }
            set { _entFederativa = value; }
        }

        /// <summary>
        /// MontTotPago, MontTotPagoGrav and MontTotPagoExent read _montoTotal, _montoGravado and
        /// _montoExento. Nothing here checks that the taxed and exempt amounts add up to the total.
        /// </summary>
        public decimal MontTotPago
        {
            get { return _montoTotal; }
            set { _montoTotal = value; }
        }

        public decimal MontTotPagoGrav
        {
            get { return _montoGravado; }
            set { _montoGravado = value; }
        }

        public decimal MontTotPagoExent
        {
            get { return _montoExento; }
            set { _montoExento = value; }
        }

        /// <summary>
        /// The constants are named after the fields (MontoTotal, MontoGravado) rather than the
        /// properties, and their values, such as "Montopagado", match neither name.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";

            public const string Clave = "NoRetencin";

            public const string EntidadFedereativa = "EntidadFederati";

            public const string MontoTotal = "Montopagado";

            public const string MontoGravado = "Montogravado";

            public const string MontoExento = "Montoexcento";
        }
    }
}
