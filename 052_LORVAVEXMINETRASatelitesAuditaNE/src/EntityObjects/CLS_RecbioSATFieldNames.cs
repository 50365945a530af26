/*
 * Supplies the column names for receipt data under a "SAT" variant by overriding every name
 * property of the FieldNames class nested in CLS_ReciboInfo. Code that holds a reference typed as
 * that base class gets these suffixed names when handed an instance of this class, so one
 * receipt-reading routine can serve both column sets just by swapping the instance. Almost every
 * override returns the property name with "SAT" appended. Id returns NUM_DOC instead, and the
 * Jubilacion and Separacion groups shorten their prefixes. The nested DataBaseFieldNames class
 * repeats the same strings as compile-time constants for code that cannot go through an instance.
 */
using System;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// The override keyword means each of these members is declared virtual or abstract in the base
    /// FieldNames. A new column name therefore has to exist in the base first, or the override will
    /// not compile. Each getter only returns a string literal, and literals are interned, so
    /// repeated reads return the same string instance and allocate nothing.
    /// </summary>
    public class CLS_RecbioSATFieldNames : CLS_ReciboInfo.FieldNames
    {
        /// <summary>
        /// Example of the common rule: reading Antiguedad through a base-typed reference that holds
        /// this class yields "AntiguedadSAT". Reading it from a plain base instance yields whatever
        /// the base defines.
        /// </summary>
        public override string Antiguedad
        {
            get { return "AntiguedadSAT"; }
        }

        public override string Banco
        {
            get { return "BancoSAT"; }
        }

        public override string Calle
        {
            get { return "CalleSAT"; }
        }

        /// <summary>
        /// The suffix is appended without changing case, so CLABE becomes "CLABESAT" and not
        /// "ClabeSAT". The same holds for CURP, RFC and IVAImporte.
        /// </summary>
        public override string CLABE
        {
            get { return "CLABESAT"; }
        }

        public override string Clave
        {
            get { return "ClaveSAT"; }
        }

        public override string ClaveNomina
        {
            get { return "ClaveNominaSAT"; }
        }

        public override string CodigoPostal
        {
            get { return "CodigoPostalSAT"; }
        }

        public override string Colonia
        {
            get { return "ColoniaSAT"; }
        }

        public override string ComprobanteBookId
        {
            get { return "ComprobanteBookIdSAT"; }
        }

        public override string ComprobanteId
        {
            get { return "ComprobanteIdSAT"; }
        }

        public override string Concepto
        {
            get { return "ConceptoSAT"; }
        }

        public override string ConceptoPago
        {
            get { return "ConceptoPagoSAT"; }
        }

        public override string CondicionesDePago
        {
            get { return "CondicionesDePagoSAT"; }
        }

        public override string CURP
        {
            get { return "CURPSAT"; }
        }

        public override string Departamento
        {
            get { return "DepartamentoSAT"; }
        }

        public override string DescuentoIncapacidad
        {
            get { return "DescuentoIncapacidadSAT"; }
        }

        public override string DiasHorasExtra
        {
            get { return "DiasHorasExtraSAT"; }
        }

        public override string DiasIncapacidad
        {
            get { return "DiasIncapacidadSAT"; }
        }

        public override string Email
        {
            get { return "EmailSAT"; }
        }

        /// <summary>
        /// The suffix rule has no exception for status-like members such as ErrorMessage,
        /// Procesado, IdBitacora, IsCanceled or IsInGuardata. They are all suffixed like the data
        /// columns.
        /// </summary>
        public override string ErrorMessage
        {
            get { return "ErrorMessageSAT"; }
        }

        public override string Estado
        {
            get { return "EstadoSAT"; }
        }

        public override string FechaFinalPago
        {
            get { return "FechaFinalPagoSAT"; }
        }

        public override string FechaInicialPago
        {
            get { return "FechaInicialPagoSAT"; }
        }

        public override string FechaInicioRelLaboral
        {
            get { return "FechaInicioRelLaboralSAT"; }
        }

        public override string FechaPago
        {
            get { return "FechaPagoSAT"; }
        }

        public override string Folio
        {
            get { return "FolioSAT"; }
        }

        public override string FormaPago
        {
            get { return "FormaPagoSAT"; }
        }

        public override string HorasExtra
        {
            get { return "HorasExtraSAT"; }
        }

        /// <summary>
        /// Id is the one member whose value does not end in "SAT". It returns NUM_DOC, the same key
        /// column name that every other FieldNames class in these entities uses for Id, so the key
        /// column is shared rather than given a SAT variant.
        /// </summary>
        public override string Id
        {
            get { return "NUM_DOC"; }
        }

        public override string IdBitacora
        {
            get { return "IdBitacoraSAT"; }
        }

        public override string IdOperation
        {
            get { return "IdOperationSAT"; }
        }

        public override string ImporteExento
        {
            get { return "ImporteExentoSAT"; }
        }

        public override string ImporteGravado
        {
            get { return "ImporteGravadoSAT"; }
        }

        public override string ImportePagadoHorasExtra
        {
            get { return "ImportePagadoHorasExtraSAT"; }
        }

        public override string IsCanceled
        {
            get { return "IsCanceledSAT"; }
        }

        public override string IsInGuardata
        {
            get { return "IsInGuardataSAT"; }
        }

        public override string IVAImporte
        {
            get { return "IVAImporteSAT"; }
        }

        public override string Localidad
        {
            get { return "LocalidadSAT"; }
        }

        public override string MetodoPago
        {
            get { return "MetodoPagoSAT"; }
        }

        public override string Moneda
        {
            get { return "MonedaSAT"; }
        }

        public override string Municipio
        {
            get { return "MunicipioSAT"; }
        }

        public override string NoControl
        {
            get { return "NoControlSAT"; }
        }

        public override string NoExterior
        {
            get { return "NoExteriorSAT"; }
        }

        public override string NoInterior
        {
            get { return "NoInteriorSAT"; }
        }

        public override string NumDiasPagados
        {
            get { return "NumDiasPagadosSAT"; }
        }

        public override string NumSeguridadSocial
        {
            get { return "NumSeguridadSocialSAT"; }
        }

        public override string NumEmpleado
        {
            get { return "NumEmpleadoSAT"; }
        }

        public override string Pais
        {
            get { return "PaisSAT"; }
        }

        public override string PeriodicidadPago
        {
            get { return "PeriodicidadPagoSAT"; }
        }

        public override string Procesado
        {
            get { return "ProcesadoSAT"; }
        }

        public override string Puesto
        {
            get { return "PuestoSAT"; }
        }

        public override string RazonSocial
        {
            get { return "RazonSocialSAT"; }
        }

        public override string Referencia
        {
            get { return "ReferenciaSAT"; }
        }

        public override string RegistroPatronal
        {
            get { return "RegistroPatronalSAT"; }
        }

        public override string RFC
        {
            get { return "RFCSAT"; }
        }

        public override string RiesgoPuesto
        {
            get { return "RiesgoPuestoSAT"; }
        }

        public override string SalarioBaseCotApor
        {
            get { return "SalarioBaseCotAporSAT"; }
        }

        public override string SalarioDiarioIntegrado
        {
            get { return "SalarioDiarioIntegradoSAT"; }
        }

        public override string Serie
        {
            get { return "SerieSAT"; }
        }

        /// <summary>
        /// Underscores in the property name are kept, giving "Series_FoliosSAT". The same happens
        /// for TipoPercepcion_Deduccion.
        /// </summary>
        public override string Series_Folios
        {
            get { return "Series_FoliosSAT"; }
        }

        public override string Subtotal
        {
            get { return "SubtotalSAT"; }
        }

        public override string Sucursal
        {
            get { return "SucursalSAT"; }
        }

        public override string TipoContrato
        {
            get { return "TipoContratoSAT"; }
        }

        /// <summary>
        /// The lower-case "d" in TipodeCambio is carried into the column name as "TipodeCambioSAT".
        /// </summary>
        public override string TipodeCambio
        {
            get { return "TipodeCambioSAT"; }
        }

        public override string TipoHorasExtra
        {
            get { return "TipoHorasExtraSAT"; }
        }

        public override string TipoIncapacidad
        {
            get { return "TipoIncapacidadSAT"; }
        }

        public override string TipoJornada
        {
            get { return "TipoJornadaSAT"; }
        }

        public override string TipoMovimiento
        {
            get { return "TipoMovimientoSAT"; }
        }

        public override string TipoPercepcion_Deduccion
        {
            get { return "TipoPercepcion_DeduccionSAT"; }
        }

        public override string TipoRegimen
        {
            get { return "TipoRegimenSAT"; }
        }

        public override string Total
        {
            get { return "TotalSAT"; }
        }

        public override string Version
        {
            get { return "VersionSAT"; }
        }

        public override string CuentaBancaria
        {
            get { return "CuentaBancariaSAT"; }
        }

        public override string TipoNomina
        {
            get { return "TipoNominaSAT"; }
        }

        public override string EmisorCurp
        {
            get { return "EmisorCurpSAT"; }
        }

        public override string RfcPatronOrigen
        {
            get { return "RfcPatronOrigenSAT"; }
        }

        public override string OrigenRecurso
        {
            get { return "OrigenRecursoSAT"; }
        }

        public override string MontoRecursoPropio
        {
            get { return "MontoRecursoPropioSAT"; }
        }

        public override string Sindicalizado
        {
            get { return "SindicalizadoSAT"; }
        }

        public override string ClaveEntFed
        {
            get { return "ClaveEntFedSAT"; }
        }

        public override string SubRFCLabora
        {
            get { return "SubRFCLaboraSAT"; }
        }

        public override string SubPorcentajeTiempo
        {
            get { return "SubPorcentajeTiempoSAT"; }
        }

        public override string AccionValorMercado
        {
            get { return "AccionValorMercadoSAT"; }
        }

        public override string AccionPrecioAlOtorgarse
        {
            get { return "AccionPrecioAlOtorgarseSAT"; }
        }

        /// <summary>
        /// The Jubilacion members return names starting with "Jub" instead of the full word. Their
        /// column names therefore cannot be rebuilt as property name plus "SAT"; for example,
        /// JubilacionMontoDiario gives "JubMontoDiarioSAT".
        /// </summary>
        public override string JubilacionTotalPagado
        {
            get { return "JubTotalPagadoSAT"; }
        }

        /// <summary>
        /// The property name spells Pacialidad but the returned column name spells Parcialidad.
        /// Code must refer to the property as spelled here, while the data source sees
        /// "JubTotalParcialidadSAT".
        /// </summary>
        public override string JubilacionTotalPacialidad
        {
            get { return "JubTotalParcialidadSAT"; }
        }

        public override string JubilacionMontoDiario
        {
            get { return "JubMontoDiarioSAT"; }
        }

        public override string JubilacionIngresoAcumulable
        {
            get { return "JubIngresoAcumulableSAT"; }
        }

        public override string JubilacionIngresoNoAcumulable
        {
            get { return "JubIngresoNoAcumulableSAT"; }
        }

        /// <summary>
        /// The Separacion members shorten their prefix to "Sep". For example,
        /// SeparacionNumAniosServicio maps to "SepNumAniosServicioSAT", not
        /// "SeparacionNumAniosServicioSAT".
        /// </summary>
        public override string SeparacionTotalPagado
        {
            get { return "SepTotalPagadoSAT"; }
        }

        public override string SeparacionNumAniosServicio
        {
            get { return "SepNumAniosServicioSAT"; }
        }

        public override string SeparacionUltimoSueldoMensOrd
        {
            get { return "SepUltimoSueldoMensOrdSAT"; }
        }

        public override string SeparacionIngresoAcumulable
        {
            get { return "SepIngresoAcumulableSAT"; }
        }

        public override string SeparacionIngresoNoAcumulable
        {
            get { return "SepIngresoNoAcumulableSAT"; }
        }

        public override string TipoOtroPago
        {
            get { return "TipoOtroPagoSAT"; }
        }

        public override string OtroPagoClave
        {
            get { return "OtroPagoClaveSAT"; }
        }

        public override string OtroPagoConcepto
        {
            get { return "OtroPagoConceptoSAT"; }
        }

        public override string OtroPagoImporte
        {
            get { return "OtroPagoImporteSAT"; }
        }

        public override string OtroPagoSubsidioCausado
        {
            get { return "OtroPagoSubsidioCausadoSAT"; }
        }

        public override string CompensacionSaldoAFavor
        {
            get { return "CompensacionSaldoAFavorSAT"; }
        }

        public override string CompensacionAnio
        {
            get { return "CompensacionAnioSAT"; }
        }

        public override string CompensacionRemanenteSalFav
        {
            get { return "CompensacionRemanenteSalFavSAT"; }
        }

        public override string ImporteMonetario
        {
            get { return "ImporteMonetarioSAT"; }
        }

        public override string DeduccionImporte
        {
            get { return "DeduccionImporteSAT"; }
        }

        /// <summary>
        /// These are const fields, so they can be read without an instance and used where C#
        /// requires constants, such as switch case labels or attribute arguments; the virtual
        /// properties above cannot be used there. This class does not derive from anything, and
        /// each constant repeats the value of the matching override. Nothing in the code ties the
        /// two together, so a changed column name has to be edited in both places.
        /// </summary>
        public class DataBaseFieldNames
        {
            /// <summary>
            /// As with the override, Id stays NUM_DOC with no suffix.
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string Series_Folios = "Series_FoliosSAT";
            public const string IdOperation = "IdOperationSAT";
            public const string Serie = "SerieSAT";
            public const string Folio = "FolioSAT";
            public const string Sucursal = "SucursalSAT";
            public const string Moneda = "MonedaSAT";
            public const string TipodeCambio = "TipodeCambioSAT";
            public const string Version = "VersionSAT";
            public const string NoControl = "NoControlSAT";
            public const string RFC = "RFCSAT";
            public const string RazonSocial = "RazonSocialSAT";
            public const string Calle = "CalleSAT";
            public const string NoExterior = "NoExteriorSAT";
            public const string NoInterior = "NoInteriorSAT";
            public const string Referencia = "ReferenciaSAT";
            public const string Colonia = "ColoniaSAT";
            public const string Localidad = "LocalidadSAT";
            public const string Municipio = "MunicipioSAT";
            public const string Estado = "EstadoSAT";
            public const string Pais = "PaisSAT";
            public const string CodigoPostal = "CodigoPostalSAT";
            public const string Email = "EmailSAT";
            public const string Subtotal = "SubtotalSAT";
            public const string IVAImporte = "IVAImporteSAT";
            public const string Total = "TotalSAT";
            public const string RegistroPatronal = "RegistroPatronalSAT";
            public const string NumEmpleado = "NumEmpleadoSAT";
            public const string CURP = "CURPSAT";
            public const string TipoRegimen = "TipoRegimenSAT";
            public const string NumSeguridadSocial = "NumSeguridadSocialSAT";
            public const string FechaPago = "FechaPagoSAT";
            public const string FechaInicialPago = "FechaInicialPagoSAT";
            public const string FechaFinalPago = "FechaFinalPagoSAT";
            public const string NumDiasPagados = "NumDiasPagadosSAT";
            public const string Departamento = "DepartamentoSAT";
            public const string CLABE = "CLABESAT";
            public const string Banco = "BancoSAT";
            public const string FechaInicioRelLaboral = "FechaInicioRelLaboralSAT";
            public const string Antiguedad = "AntiguedadSAT";
            public const string Puesto = "PuestoSAT";
            public const string TipoContrato = "TipoContratoSAT";
            public const string TipoJornada = "TipoJornadaSAT";
            public const string PeriodicidadPago = "PeriodicidadPagoSAT";
            public const string SalarioBaseCotApor = "SalarioBaseCotAporSAT";
            public const string RiesgoPuesto = "RiesgoPuestoSAT";
            public const string SalarioDiarioIntegrado = "SalarioDiarioIntegradoSAT";
            public const string TipoMovimiento = "TipoMovimientoSAT";
            public const string TipoPercepcion_Deduccion = "TipoPercepcion_DeduccionSAT";
            public const string Clave = "ClaveSAT";
            public const string Concepto = "ConceptoSAT";
            public const string ImporteGravado = "ImporteGravadoSAT";
            public const string ImporteExento = "ImporteExentoSAT";
            public const string DiasIncapacidad = "DiasIncapacidadSAT";
            public const string TipoIncapacidad = "TipoIncapacidadSAT";
            public const string DescuentoIncapacidad = "DescuentoIncapacidadSAT";
            public const string DiasHorasExtra = "DiasHorasExtraSAT";
            public const string TipoHorasExtra = "TipoHorasExtraSAT";
            public const string HorasExtra = "HorasExtraSAT";
            public const string ImportePagadoHorasExtra = "ImportePagadoHorasExtraSAT";
            public const string Procesado = "ProcesadoSAT";
            public const string IdBitacora = "IdBitacoraSAT";
            public const string ErrorMessage = "ErrorMessageSAT";
            public const string MetodoPago = "MetodoPagoSAT";
            public const string CondicionesDePago = "CondicionesDePagoSAT";
            public const string FormaPago = "FormaPagoSAT";
            public const string ClaveNomina = "ClaveNominaSAT";
            public const string ConceptoPago = "ConceptoPagoSAT";
            public const string ComprobanteId = "ComprobanteIdSAT";
            public const string ComprobanteBookId = "ComprobanteBookIdSAT";
            public const string IsCanceled = "IsCanceledSAT";
            public const string IsInGuardata = "IsInGuardataSAT";
            public const string CuentaBancaria = "CuentaBancariaSAT";
            public const string TipoNomina = "TipoNominaSAT";
            public const string EmisorCurp = "EmisorCurpSAT";
            public const string RfcPatronOrigen = "RfcPatronOrigenSAT";
            public const string OrigenRecurso = "OrigenRecursoSAT";
            public const string MontoRecursoPropio = "MontoRecursoPropioSAT";
            public const string Sindicalizado = "SindicalizadoSAT";
            public const string ClaveEntFed = "ClaveEntFedSAT";
            public const string SubRFCLabora = "SubRFCLaboraSAT";
            public const string SubPorcentajeTiempo = "SubPorcentajeTiempoSAT";
            public const string AccionValorMercado = "AccionValorMercadoSAT";
            public const string AccionPrecioAlOtorgarse = "AccionPrecioAlOtorgarseSAT";
            /// <summary>
            /// The constant names keep the full Jubilacion and Separacion words, while their values
            /// use the short "Jub" and "Sep" prefixes, matching the overrides above.
            /// </summary>
            public const string JubilacionTotalPagado = "JubTotalPagadoSAT";
            public const string JubilacionTotalPacialidad = "JubTotalParcialidadSAT";
            public const string JubilacionMontoDiario = "JubMontoDiarioSAT";
            public const string JubilacionIngresoAcumulable = "JubIngresoAcumulableSAT";
            public const string JubilacionIngresoNoAcumulable = "JubIngresoNoAcumulableSAT";
            public const string SeparacionTotalPagado = "SepTotalPagadoSAT";
            public const string SeparacionNumAniosServicio = "SepNumAniosServicioSAT";
            public const string SeparacionUltimoSueldoMensOrd = "SepUltimoSueldoMensOrdSAT";
            public const string SeparacionIngresoAcumulable = "SepIngresoAcumulableSAT";
            public const string SeparacionIngresoNoAcumulable = "SepIngresoNoAcumulableSAT";
            public const string TipoOtroPago = "TipoOtroPagoSAT";
            public const string OtroPagoClave = "OtroPagoClaveSAT";
            public const string OtroPagoConcepto = "OtroPagoConceptoSAT";
            public const string OtroPagoImporte = "OtroPagoImporteSAT";
            public const string OtroPagoSubsidioCausado = "OtroPagoSubsidioCausadoSAT";
            public const string CompensacionSaldoAFavor = "CompensacionSaldoAFavorSAT";
            public const string CompensacionAnio = "CompensacionAnioSAT";
            public const string CompensacionRemanenteSalFav = "CompensacionRemanenteSalFavSAT";
            public const string ImporteMonetario = "ImporteMonetarioSAT";
            public const string DeduccionImporte = "DeduccionImporteSAT";
        }
    }
}
