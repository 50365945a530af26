' Holds the data of one payroll receipt as a flat set of settable properties. It covers issuer and
' recipient identity, address, pay period, bank details, totals, concept amounts, overtime,
' disability, retirement, severance, other-payment and compensation figures, plus processing
' bookkeeping such as a status, a log id and error text. Two nested classes name the same members:
' FieldNames returns each property's own name through overridable instance properties, and
' DataBaseFieldNames gives the column each value is stored under as compile-time constants. Most
' names match across the two, but the record key and the retirement and severance groups use
' different column text, so code moving data between rows and objects must take column names from
' DataBaseFieldNames. Nothing here validates or computes; each value is whatever a caller last
' assigned, and Option Strict On means values read from a data source must be converted explicitly
' before assignment.
Option Compare Binary
Option Explicit On
Option Strict On
Option Infer Off

Imports System

Namespace Entity
''' <summary>
''' A plain mutable object with only auto-implemented properties and no declared constructor. A new
''' instance therefore starts with Nothing in every String, zero in every Integer and Decimal, False
''' in both Booleans and DateTime.MinValue in the four dates. None of the types is nullable, so a
''' caller that must tell "not set" apart from a real zero or an empty date has to track that
''' itself.
''' </summary>
Public Class CLS_ReciboInfo
    ''' <summary>The program section under which the receipts' attached files are kept (the receipts' origin in Guardata).</summary>
    Public Const PROGRAM_SEC As String = "Recibos de Nómina"

    ''' <summary>
    ''' Key of the record; DataBaseFieldNames maps it to the NUM_DOC column rather than to a column
    ''' named Id, while FieldNames.Id still returns "Id".
    ''' </summary>
    Public Property Id As Integer
    Public Property Folio As String
    ''' <summary>
    ''' An Integer rather than a Boolean, so it can carry more than two states; this class gives no
    ''' value a meaning, and a new instance reads 0.
    ''' </summary>
    Public Property Procesado As Integer
    Public Property IdOperation As Integer
    ''' <summary>
    ''' The overtime group: the paid amount is Decimal, while the hours and days below are Integers,
    ''' so a value such as 2.5 hours cannot be held in HorasExtra or DiasHorasExtra.
    ''' </summary>
    Public Property ImportePagadoHorasExtra As Decimal
    Public Property HorasExtra As Integer
    Public Property TipoHorasExtra As String
    Public Property DiasHorasExtra As Integer
    ''' <summary>
    ''' The disability group: DiasIncapacidad is Decimal while DiasHorasExtra is Integer, so
    ''' disability days can hold a fraction such as 1.5 and overtime days cannot. TipoIncapacidad is
    ''' a bare numeric code with no mapping here.
    ''' </summary>
    Public Property DescuentoIncapacidad As Decimal
    Public Property TipoIncapacidad As Integer
    Public Property DiasIncapacidad As Decimal
    ''' <summary>
    ''' Exempt and taxed parts are kept apart and never summed here; for 100.00 taxed and 20.00
    ''' exempt, a caller wanting 120.00 must add them itself.
    ''' </summary>
    Public Property ImporteExento As Decimal
    Public Property ImporteGravado As Decimal
    ''' <summary>
    ''' With one Concepto, one Clave and one pair of amounts per object, a single instance carries
    ''' exactly one perception or deduction concept at a time.
    ''' </summary>
    Public Property Concepto As String
    Public Property Clave As String
    ''' <summary>
    ''' The underscore is part of the name in the property, in FieldNames and in the column, so all
    ''' three read "TipoPercepcion_Deduccion".
    ''' </summary>
    Public Property TipoPercepcion_Deduccion As String
    Public Property TipoMovimiento As String
    ''' <summary>
    ''' Salary figures are stored as given; nothing derives SalarioDiarioIntegrado from
    ''' SalarioBaseCotApor or the reverse.
    ''' </summary>
    Public Property SalarioDiarioIntegrado As Decimal
    Public Property RiesgoPuesto As String
    Public Property SalarioBaseCotApor As Decimal
    Public Property PeriodicidadPago As String
    Public Property TipoJornada As String
    Public Property TipoContrato As String
    Public Property Puesto As String
    ''' <summary>
    ''' Seniority is plain text in whatever format the caller writes; it is not computed from
    ''' FechaInicioRelLaboral.
    ''' </summary>
    Public Property Antiguedad As String
    ''' <summary>
    ''' A DateTime value type, so an unassigned start date reads DateTime.MinValue rather than
    ''' Nothing.
    ''' </summary>
    Public Property FechaInicioRelLaboral As DateTime
    Public Property Banco As String
    Public Property CLABE As String
    Public Property Departamento As String
    ''' <summary>
    ''' Decimal, so partial days such as 7.5 are allowed; nothing checks it against the span from
    ''' FechaInicialPago to FechaFinalPago.
    ''' </summary>
    Public Property NumDiasPagados As Decimal
    ''' <summary>
    ''' No ordering is enforced among the three pay dates; FechaInicialPago may be later than
    ''' FechaFinalPago without any error from this class.
    ''' </summary>
    Public Property FechaFinalPago As DateTime
    Public Property FechaInicialPago As DateTime
    Public Property FechaPago As DateTime
    Public Property NumSeguridadSocial As String
    Public Property TipoRegimen As String
    Public Property CURP As String
    Public Property NumEmpleado As String
    Public Property RegistroPatronal As String
    ''' <summary>
    ''' Total and Subtotal are stored, not derived: nothing keeps Total equal to Subtotal plus
    ''' IVAImporte, so each one must be assigned on its own.
    ''' </summary>
    Public Property Total As Decimal
    Public Property IVAImporte As Integer
    Public Property Subtotal As Decimal
    ''' <summary>
    ''' Email through Calle, together with RazonSocial and RFC, form the party's address and
    ''' identity block; all are free-text strings with no format checks, so postal codes and RFC
    ''' values keep any leading zeros or spacing the caller gives.
    ''' </summary>
    Public Property Email As String
    Public Property CodigoPostal As String
    Public Property Pais As String
    Public Property Estado As String
    Public Property Municipio As String
    Public Property Referencia As String
    Public Property Localidad As String
    Public Property Colonia As String
    Public Property NoExterior As String
    Public Property Calle As String
    Public Property RazonSocial As String
    Public Property RFC As String
    ''' <summary>
    ''' Free text with no format check.
    ''' </summary>
    Public Property NoControl As String
    ''' <summary>
    ''' The exchange rate and Sucursal are Integers, whereas Moneda and Serie are strings.
    ''' </summary>
    Public Property TipodeCambio As Integer
    Public Property Moneda As String
    Public Property Sucursal As Integer
    Public Property Serie As String
    ''' <summary>
    ''' Together with Procesado, these form the processing bookkeeping group that DataBaseFieldNames
    ''' lists on its own; ErrorMessage stays Nothing until a caller sets it.
    ''' </summary>
    Public Property IdBitacora As Integer
    Public Property ErrorMessage As String
    Public Property NoInterior As String
    Public Property MetodoPago As String
    Public Property CondicionesDePago As String
    Public Property FormaPago As String
    Public Property ClaveNomina As String
    Public Property ConceptoPago As String
    ''' <summary>
    ''' Both ids are Integers, so an unassigned one reads 0, which cannot be told apart from an id
    ''' that is actually 0.
    ''' </summary>
    Public Property ComprobanteId As Integer
    Public Property ComprobanteBookId As Integer
    ''' <summary>
    ''' Defaults to False, so a new instance reports not cancelled until a caller sets it.
    ''' </summary>
    Public Property IsCanceled As Boolean
    ''' <summary>
    ''' Kept apart from Serie and Folio; no code here joins or splits them, so the three can
    ''' disagree unless the caller keeps them in step.
    ''' </summary>
    Public Property Series_Folios As String
    Public Property Version As String
    ''' <summary>
    ''' Defaults to False, so a new instance reports not present until a caller sets it; PROGRAM_SEC
    ''' above names the section that the existing comment ties to the same system.
    ''' </summary>
    Public Property IsInGuardata As Boolean
    Public Property CuentaBancaria As String
    Public Property TipoNomina As String
    Public Property EmisorCurp As String
    Public Property RfcPatronOrigen As String
    Public Property OrigenRecurso As String
    ''' <summary>
    ''' Decimal with no range check; nothing relates it to OrigenRecurso.
    ''' </summary>
    Public Property MontoRecursoPropio As Decimal
    Public Property Sindicalizado As String
    Public Property ClaveEntFed As String
    Public Property SubRFCLabora As String
    ''' <summary>
    ''' Decimal with no range check, so whether 50 or 0.5 represents half the time is decided by
    ''' whoever fills it.
    ''' </summary>
    Public Property SubPorcentajeTiempo As Decimal
    Public Property AccionValorMercado As Decimal
    Public Property AccionPrecioAlOtorgarse As Decimal
    ''' <summary>
    ''' The retirement group: the property names spell out "Jubilacion", but their
    ''' DataBaseFieldNames columns use the shorter "Jub" prefix, for example JubilacionMontoDiario
    ''' maps to JubMontoDiario.
    ''' </summary>
    Public Property JubilacionTotalPagado As Decimal
    ''' <summary>
    ''' The property and FieldNames say "Pacialidad" while the column is "JubTotalParcialidad", so a
    ''' match by name between the property and the column will not pair these.
    ''' </summary>
    Public Property JubilacionTotalPacialidad As Decimal
    Public Property JubilacionMontoDiario As Decimal
    Public Property JubilacionIngresoAcumulable As Decimal
    Public Property JubilacionIngresoNoAcumulable As Decimal
    ''' <summary>
    ''' The severance group: columns use the "Sep" prefix, for example SeparacionTotalPagado maps to
    ''' SepTotalPagado. SeparacionNumAniosServicio holds whole years only.
    ''' </summary>
    Public Property SeparacionTotalPagado As Decimal
    Public Property SeparacionNumAniosServicio As Integer
    Public Property SeparacionUltimoSueldoMensOrd As Decimal
    Public Property SeparacionIngresoAcumulable As Decimal
    Public Property SeparacionIngresoNoAcumulable As Decimal
    ''' <summary>
    ''' Other-payment data for one entry per object, like the concept fields above; the import and
    ''' subsidy amounts are independent Decimals with no relation enforced.
    ''' </summary>
    Public Property TipoOtroPago As String
    Public Property OtroPagoClave As String
    Public Property OtroPagoConcepto As String
    Public Property OtroPagoImporte As Decimal
    Public Property OtroPagoSubsidioCausado As Decimal
    ''' <summary>
    ''' Compensation data: CompensacionAnio is an Integer year and the two amounts are Decimals;
    ''' nothing checks that the remainder is at most the balance in favour.
    ''' </summary>
    Public Property CompensacionSaldoAFavor As Decimal
    Public Property CompensacionAnio As Integer
    Public Property CompensacionRemanenteSalFav As Decimal
    ''' <summary>
    ''' Declared last here, while FieldNames lists ImporteMonetario earlier; the order does not
    ''' matter, because lookups go by name.
    ''' </summary>
    Public Property ImporteMonetario As Decimal
    Public Property DeduccionImporte As Decimal

    ''' <summary>
    ''' Each member is an Overridable instance property that returns its own name, for example Folio
    ''' returns "Folio". Callers therefore need an instance, such as New
    ''' CLS_ReciboInfo.FieldNames(), and a derived class can override single names without touching
    ''' the rest. Renaming a property of the outer class does not update these strings.
    ''' </summary>
    Public Class FieldNames

        ''' <summary>
        ''' Returns "Id", whereas DataBaseFieldNames.Id is "NUM_DOC"; these two name sets differ for
        ''' the record key.
        ''' </summary>
        Public Overridable ReadOnly Property Id As String
            Get
                Return "Id"
            End Get
        End Property

        Public Overridable ReadOnly Property Folio As String
            Get
                Return "Folio"
            End Get
        End Property


        Public Overridable ReadOnly Property Procesado As String
            Get
                Return "Procesado"
            End Get
        End Property

        Public Overridable ReadOnly Property IdOperation As String
            Get
                Return "IdOperation"
            End Get
        End Property

        Public Overridable ReadOnly Property ImportePagadoHorasExtra As String
            Get
                Return "ImportePagadoHorasExtra"
            End Get
        End Property

        Public Overridable ReadOnly Property HorasExtra As String
            Get
                Return "HorasExtra"
            End Get
        End Property

        Public Overridable ReadOnly Property TipoHorasExtra As String
            Get
                Return "TipoHorasExtra"
            End Get
        End Property

        Public Overridable ReadOnly Property DiasHorasExtra As String
            Get
                Return "DiasHorasExtra"
            End Get
        End Property

        Public Overridable ReadOnly Property DescuentoIncapacidad As String
            Get
                Return "DescuentoIncapacidad"
            End Get
        End Property

        Public Overridable ReadOnly Property TipoIncapacidad As String
            Get
                Return "TipoIncapacidad"
            End Get
        End Property

        Public Overridable ReadOnly Property DiasIncapacidad As String
            Get
                Return "DiasIncapacidad"
            End Get
        End Property

        Public Overridable ReadOnly Property ImporteExento As String
            Get
                Return "ImporteExento"
            End Get
        End Property

        Public Overridable ReadOnly Property ImporteGravado As String
            Get
                Return "ImporteGravado"
            End Get
        End Property

        Public Overridable ReadOnly Property Concepto As String
            Get
                Return "Concepto"
            End Get
        End Property

        Public Overridable ReadOnly Property Clave As String
            Get
                Return "Clave"
            End Get
        End Property

        Public Overridable ReadOnly Property TipoPercepcion_Deduccion As String
            Get
                Return "TipoPercepcion_Deduccion"
            End Get
        End Property

        Public Overridable ReadOnly Property TipoMovimiento As String
            Get
                Return "TipoMovimiento"
            End Get
        End Property

        Public Overridable ReadOnly Property SalarioDiarioIntegrado As String
            Get
                Return "SalarioDiarioIntegrado"
            End Get
        End Property

        Public Overridable ReadOnly Property RiesgoPuesto As String
            Get
                Return "RiesgoPuesto"
            End Get
        End Property

        Public Overridable ReadOnly Property SalarioBaseCotApor As String
            Get
                Return "SalarioBaseCotApor"
            End Get
        End Property

        Public Overridable ReadOnly Property PeriodicidadPago As String
            Get
                Return "PeriodicidadPago"
            End Get
        End Property

        Public Overridable ReadOnly Property TipoJornada As String
            Get
                Return "TipoJornada"
            End Get
        End Property

        Public Overridable ReadOnly Property TipoContrato As String
            Get
                Return "TipoContrato"
            End Get
        End Property

        Public Overridable ReadOnly Property Puesto As String
            Get
                Return "Puesto"
            End Get
        End Property

        Public Overridable ReadOnly Property Antiguedad As String
            Get
                Return "Antiguedad"
            End Get
        End Property

        Public Overridable ReadOnly Property FechaInicioRelLaboral As String
            Get
                Return "FechaInicioRelLaboral"
            End Get
        End Property

        Public Overridable ReadOnly Property Banco As String
            Get
                Return "Banco"
            End Get
        End Property

        Public Overridable ReadOnly Property CLABE As String
            Get
                Return "CLABE"
            End Get
        End Property

        Public Overridable ReadOnly Property Departamento As String
            Get
                Return "Departamento"
            End Get
        End Property

        Public Overridable ReadOnly Property NumDiasPagados As String
            Get
                Return "NumDiasPagados"
            End Get
        End Property

        Public Overridable ReadOnly Property FechaFinalPago As String
            Get
                Return "FechaFinalPago"
            End Get
        End Property

        Public Overridable ReadOnly Property FechaInicialPago As String
            Get
                Return "FechaInicialPago"
            End Get
        End Property

        Public Overridable ReadOnly Property FechaPago As String
            Get
                Return "FechaPago"
            End Get
        End Property

        Public Overridable ReadOnly Property NumSeguridadSocial As String
            Get
                Return "NumSeguridadSocial"
            End Get
        End Property

        Public Overridable ReadOnly Property TipoRegimen As String
            Get
                Return "TipoRegimen"
            End Get
        End Property

        Public Overridable ReadOnly Property CURP As String
            Get
                Return "CURP"
            End Get
        End Property

        Public Overridable ReadOnly Property NumEmpleado As String
            Get
                Return "NumEmpleado"
            End Get
        End Property

        Public Overridable ReadOnly Property RegistroPatronal As String
            Get
                Return "RegistroPatronal"
            End Get
        End Property

        Public Overridable ReadOnly Property Total As String
            Get
                Return "Total"
            End Get
        End Property

        Public Overridable ReadOnly Property IVAImporte As String
            Get
                Return "IVAImporte"
            End Get
        End Property

        Public Overridable ReadOnly Property Subtotal As String
            Get
                Return "Subtotal"
            End Get
        End Property

        Public Overridable ReadOnly Property Email As String
            Get
                Return "Email"
            End Get
        End Property

        Public Overridable ReadOnly Property CodigoPostal As String
            Get
                Return "CodigoPostal"
            End Get
        End Property

        Public Overridable ReadOnly Property Pais As String
            Get
                Return "Pais"
            End Get
        End Property

        Public Overridable ReadOnly Property Estado As String
            Get
                Return "Estado"
            End Get
        End Property

        Public Overridable ReadOnly Property Municipio As String
            Get
                Return "Municipio"
            End Get
        End Property

        Public Overridable ReadOnly Property Referencia As String
            Get
                Return "Referencia"
            End Get
        End Property

        Public Overridable ReadOnly Property Localidad As String
            Get
                Return "Localidad"
            End Get
        End Property

        Public Overridable ReadOnly Property Colonia As String
            Get
                Return "Colonia"
            End Get
        End Property

        Public Overridable ReadOnly Property NoExterior As String
            Get
                Return "NoExterior"
            End Get
        End Property

        Public Overridable ReadOnly Property Calle As String
            Get
                Return "Calle"
            End Get
        End Property

        Public Overridable ReadOnly Property RazonSocial As String
            Get
                Return "RazonSocial"
            End Get
        End Property

        Public Overridable ReadOnly Property RFC As String
            Get
                Return "RFC"
            End Get
        End Property

        Public Overridable ReadOnly Property NoControl As String
            Get
                Return "NoControl"
            End Get
        End Property

        Public Overridable ReadOnly Property TipodeCambio As String
            Get
                Return "TipodeCambio"
            End Get
        End Property

        Public Overridable ReadOnly Property Moneda As String
            Get
                Return "Moneda"
            End Get
        End Property

        Public Overridable ReadOnly Property Sucursal As String
            Get
                Return "Sucursal"
            End Get
        End Property

        Public Overridable ReadOnly Property Serie As String
            Get
                Return "Serie"
            End Get
        End Property

        Public Overridable ReadOnly Property IdBitacora As String
            Get
                Return "IdBitacora"
            End Get
        End Property

        Public Overridable ReadOnly Property ErrorMessage As String
            Get
                Return "ErrorMessage"
            End Get
        End Property

        Public Overridable ReadOnly Property NoInterior As String
            Get
                Return "NoInterior"
            End Get
        End Property

        Public Overridable ReadOnly Property MetodoPago As String
            Get
                Return "MetodoPago"
            End Get
        End Property

        Public Overridable ReadOnly Property CondicionesDePago As String
            Get
                Return "CondicionesDePago"
            End Get
        End Property

        Public Overridable ReadOnly Property FormaPago As String
            Get
                Return "FormaPago"
            End Get
        End Property

        Public Overridable ReadOnly Property ClaveNomina As String
            Get
                Return "ClaveNomina"
            End Get
        End Property

        Public Overridable ReadOnly Property ConceptoPago As String
            Get
                Return "ConceptoPago"
            End Get
        End Property

        Public Overridable ReadOnly Property ComprobanteId As String
            Get
                Return "ComprobanteId"
            End Get
        End Property

        Public Overridable ReadOnly Property ComprobanteBookId As String
            Get
                Return "ComprobanteBookId"
            End Get
        End Property

        Public Overridable ReadOnly Property IsCanceled As String
            Get
                Return "IsCanceled"
            End Get
        End Property

        Public Overridable ReadOnly Property Series_Folios As String
            Get
                Return "Series_Folios"
            End Get
        End Property

        Public Overridable ReadOnly Property Version As String
            Get
                Return "Version"
            End Get
        End Property

        Public Overridable ReadOnly Property IsInGuardata As String
            Get
                Return "IsInGuardata"
            End Get
        End Property

        ''' <summary>
        ''' Placed between IsInGuardata and CuentaBancaria, unlike the outer declaration order; the
        ''' position has no effect.
        ''' </summary>
        Public Overridable ReadOnly Property ImporteMonetario As String
            Get
                Return "ImporteMonetario"
            End Get
        End Property

        Public Overridable ReadOnly Property CuentaBancaria As String
            Get
                Return "CuentaBancaria"
            End Get
        End Property

        Public Overridable ReadOnly Property TipoNomina As String
            Get
                Return "TipoNomina"
            End Get
        End Property

        Public Overridable ReadOnly Property EmisorCurp As String
            Get
                Return "EmisorCurp"
            End Get
        End Property

        Public Overridable ReadOnly Property RfcPatronOrigen As String
            Get
                Return "RfcPatronOrigen"
            End Get
        End Property

        Public Overridable ReadOnly Property OrigenRecurso As String
            Get
                Return "OrigenRecurso"
            End Get
        End Property

        Public Overridable ReadOnly Property MontoRecursoPropio As String
            Get
                Return "MontoRecursoPropio"
            End Get
        End Property

        Public Overridable ReadOnly Property Sindicalizado As String
            Get
                Return "Sindicalizado"
            End Get
        End Property

        Public Overridable ReadOnly Property ClaveEntFed As String
            Get
                Return "ClaveEntFed"
            End Get
        End Property

        Public Overridable ReadOnly Property SubRFCLabora As String
            Get
                Return "SubRFCLabora"
            End Get
        End Property

        Public Overridable ReadOnly Property SubPorcentajeTiempo As String
            Get
                Return "SubPorcentajeTiempo"
            End Get
        End Property

        ''' <summary>
        ''' Shares its text with the matching column constant, so for this member either name set
        ''' gives the same string.
        ''' </summary>
        Public Overridable ReadOnly Property DeduccionImporte As String
            Get
                Return "DeduccionImporte"
            End Get
        End Property

        Public Overridable ReadOnly Property TipoOtroPago As String
            Get
                Return "TipoOtroPago"
            End Get
        End Property
        Public Overridable ReadOnly Property OtroPagoImporte As String
            Get
                Return "OtroPagoImporte"
            End Get
        End Property
        Public Overridable ReadOnly Property OtroPagoClave As String
            Get
                Return "OtroPagoClave"
            End Get
        End Property
        Public Overridable ReadOnly Property OtroPagoConcepto As String
            Get
                Return "OtroPagoConcepto"
            End Get
        End Property
        Public Overridable ReadOnly Property OtroPagoSubsidioCausado As String
            Get
                Return "OtroPagoSubsidioCausado"
            End Get
        End Property
        Public Overridable ReadOnly Property AccionValorMercado As String
            Get
                Return "AccionValorMercado"
            End Get
        End Property
        Public Overridable ReadOnly Property AccionPrecioAlOtorgarse As String
            Get
                Return "AccionPrecioAlOtorgarse"
            End Get
        End Property
        ''' <summary>
        ''' Returns the full property name, while the matching column constant is "JubTotalPagado";
        ''' the same split holds for the other four retirement names below.
        ''' </summary>
        Public Overridable ReadOnly Property JubilacionTotalPagado As String
            Get
                Return "JubilacionTotalPagado"
            End Get
        End Property
        ''' <summary>
        ''' Returns "JubilacionTotalPacialidad", spelled as the property is; the column constant is
        ''' "JubTotalParcialidad".
        ''' </summary>
        Public Overridable ReadOnly Property JubilacionTotalPacialidad As String
            Get
                Return "JubilacionTotalPacialidad"
            End Get
        End Property
        Public Overridable ReadOnly Property JubilacionMontoDiario As String
            Get
                Return "JubilacionMontoDiario"
            End Get
        End Property
        Public Overridable ReadOnly Property JubilacionIngresoAcumulable As String
            Get
                Return "JubilacionIngresoAcumulable"
            End Get
        End Property
        Public Overridable ReadOnly Property JubilacionIngresoNoAcumulable As String
            Get
                Return "JubilacionIngresoNoAcumulable"
            End Get
        End Property
        ''' <summary>
        ''' Returns full "Separacion" names, while the column constants use "Sep", for example
        ''' SepTotalPagado.
        ''' </summary>
        Public Overridable ReadOnly Property SeparacionTotalPagado As String
            Get
                Return "SeparacionTotalPagado"
            End Get
        End Property
        Public Overridable ReadOnly Property SeparacionUltimoSueldoMensOrd As String
            Get
                Return "SeparacionUltimoSueldoMensOrd"
            End Get
        End Property
        Public Overridable ReadOnly Property SeparacionNumAniosServicio As String
            Get
                Return "SeparacionNumAniosServicio"
            End Get
        End Property
        Public Overridable ReadOnly Property SeparacionIngresoAcumulable As String
            Get
                Return "SeparacionIngresoAcumulable"
            End Get
        End Property
        Public Overridable ReadOnly Property SeparacionIngresoNoAcumulable As String
            Get
                Return "SeparacionIngresoNoAcumulable"
            End Get
        End Property
        ''' <summary>
        ''' The compensation names match their column constants exactly, so both name sets give the
        ''' same text here.
        ''' </summary>
        Public Overridable ReadOnly Property CompensacionAnio As String
            Get
                Return "CompensacionAnio"
            End Get
        End Property
        Public Overridable ReadOnly Property CompensacionSaldoAFavor As String
            Get
                Return "CompensacionSaldoAFavor"
            End Get
        End Property
        Public Overridable ReadOnly Property CompensacionRemanenteSalFav As String
            Get
                Return "CompensacionRemanenteSalFav"
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Const members are shared and need no instance, unlike FieldNames. Their values are compiled
    ''' into every assembly that references them, so a changed column name reaches other projects
    ''' only after they are rebuilt.
    ''' </summary>
    Public Class DataBaseFieldNames

        ''' <summary>
        ''' The record key reads and writes the NUM_DOC column, even though the property and
        ''' FieldNames use "Id".
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const Series_Folios As String = "Series_Folios"
        Public Const IdOperation As String = "IdOperation"
        Public Const Serie As String = "Serie"
        Public Const Folio As String = "Folio"
        Public Const Sucursal As String = "Sucursal"
        Public Const Moneda As String = "Moneda"
        Public Const TipodeCambio As String = "TipodeCambio"
        Public Const Version As String = "Version"

        ''' <summary>
        ''' Identity and address columns, named exactly like their properties.
        ''' </summary>
        Public Const NoControl As String = "NoControl"
        Public Const RFC As String = "RFC"
        Public Const RazonSocial As String = "RazonSocial"
        Public Const Calle As String = "Calle"
        Public Const NoExterior As String = "NoExterior"
        Public Const NoInterior As String = "NoInterior"
        Public Const Referencia As String = "Referencia"
        Public Const Colonia As String = "Colonia"
        Public Const Localidad As String = "Localidad"
        Public Const Municipio As String = "Municipio"
        Public Const Estado As String = "Estado"
        Public Const Pais As String = "Pais"
        Public Const CodigoPostal As String = "CodigoPostal"
        Public Const Email As String = "Email"

        ''' <summary>
        ''' Amount columns; the values pass through unchanged, and no relation among them is
        ''' enforced.
        ''' </summary>
        Public Const Subtotal As String = "Subtotal"
        Public Const IVAImporte As String = "IVAImporte"
        Public Const Total As String = "Total"

        Public Const RegistroPatronal As String = "RegistroPatronal"
        Public Const NumEmpleado As String = "NumEmpleado"
        Public Const CURP As String = "CURP"
        Public Const TipoRegimen As String = "TipoRegimen"
        Public Const NumSeguridadSocial As String = "NumSeguridadSocial"
        Public Const FechaPago As String = "FechaPago"
        Public Const FechaInicialPago As String = "FechaInicialPago"
        Public Const FechaFinalPago As String = "FechaFinalPago"
        Public Const NumDiasPagados As String = "NumDiasPagados"
        Public Const Departamento As String = "Departamento"
        Public Const CLABE As String = "CLABE"
        Public Const Banco As String = "Banco"
        Public Const FechaInicioRelLaboral As String = "FechaInicioRelLaboral"
        Public Const Antiguedad As String = "Antiguedad"
        Public Const Puesto As String = "Puesto"
        Public Const TipoContrato As String = "TipoContrato"
        Public Const TipoJornada As String = "TipoJornada"
        Public Const PeriodicidadPago As String = "PeriodicidadPago"
        Public Const SalarioBaseCotApor As String = "SalarioBaseCotApor"
        Public Const RiesgoPuesto As String = "RiesgoPuesto"
        Public Const SalarioDiarioIntegrado As String = "SalarioDiarioIntegrado"
        Public Const TipoMovimiento As String = "TipoMovimiento"

        ''' <summary>
        ''' Concept-level columns, one concept per object, as the properties are.
        ''' </summary>
        Public Const TipoPercepcion_Deduccion As String = "TipoPercepcion_Deduccion"
        Public Const Clave As String = "Clave"
        Public Const Concepto As String = "Concepto"
        Public Const ImporteGravado As String = "ImporteGravado"
        Public Const ImporteExento As String = "ImporteExento"
        Public Const DiasIncapacidad As String = "DiasIncapacidad"
        Public Const TipoIncapacidad As String = "TipoIncapacidad"
        Public Const DescuentoIncapacidad As String = "DescuentoIncapacidad"
        Public Const DiasHorasExtra As String = "DiasHorasExtra"
        Public Const TipoHorasExtra As String = "TipoHorasExtra"
        Public Const HorasExtra As String = "HorasExtra"
        Public Const ImportePagadoHorasExtra As String = "ImportePagadoHorasExtra"

        ''' <summary>
        ''' Processing bookkeeping columns, which are written alongside the receipt data.
        ''' </summary>
        Public Const Procesado As String = "Procesado"
        Public Const IdBitacora As String = "IdBitacora"
        Public Const ErrorMessage As String = "ErrorMessage"

        Public Const MetodoPago As String = "MetodoPago"
        Public Const CondicionesDePago As String = "CondicionesDePago"
        Public Const FormaPago As String = "FormaPago"
        Public Const ClaveNomina As String = "ClaveNomina"
        Public Const ConceptoPago As String = "ConceptoPago"
        Public Const ComprobanteId As String = "ComprobanteId"
        Public Const ComprobanteBookId As String = "ComprobanteBookId"
        Public Const IsCanceled As String = "IsCanceled"
        Public Const IsInGuardata As String = "IsInGuardata"

        Public Const CuentaBancaria As String = "CuentaBancaria"
        Public Const TipoNomina As String = "TipoNomina"
        Public Const EmisorCurp As String = "EmisorCurp"
        Public Const RfcPatronOrigen As String = "RfcPatronOrigen"
        Public Const OrigenRecurso As String = "OrigenRecurso"
        Public Const MontoRecursoPropio As String = "MontoRecursoPropio"
        Public Const Sindicalizado As String = "Sindicalizado"
        Public Const ClaveEntFed As String = "ClaveEntFed"
        Public Const SubRFCLabora As String = "SubRFCLabora"
        Public Const SubPorcentajeTiempo As String = "SubPorcentajeTiempo"

        Public Const AccionValorMercado As String = "AccionValorMercado"
        Public Const AccionPrecioAlOtorgarse As String = "AccionPrecioAlOtorgarse"

        ''' <summary>
        ''' Retirement columns use the shortened "Jub" prefix, so they must be taken from here
        ''' rather than from FieldNames or the property names.
        ''' </summary>
        Public Const JubilacionTotalPagado As String = "JubTotalPagado"
        ''' <summary>
        ''' Column text is "JubTotalParcialidad", while the constant's own name keeps the property's
        ''' spelling "Pacialidad".
        ''' </summary>
        Public Const JubilacionTotalPacialidad As String = "JubTotalParcialidad"
        Public Const JubilacionMontoDiario As String = "JubMontoDiario"
        Public Const JubilacionIngresoAcumulable As String = "JubIngresoAcumulable"
        Public Const JubilacionIngresoNoAcumulable As String = "JubIngresoNoAcumulable"

        ''' <summary>
        ''' Severance columns use the "Sep" prefix; the constant names keep the full "Separacion"
        ''' spelling.
        ''' </summary>
        Public Const SeparacionTotalPagado As String = "SepTotalPagado"
        Public Const SeparacionNumAniosServicio As String = "SepNumAniosServicio"
        Public Const SeparacionUltimoSueldoMensOrd As String = "SepUltimoSueldoMensOrd"
        Public Const SeparacionIngresoAcumulable As String = "SepIngresoAcumulable"
        Public Const SeparacionIngresoNoAcumulable As String = "SepIngresoNoAcumulable"

        ''' <summary>
        ''' Other-payment columns match their property names one to one.
        ''' </summary>
        Public Const TipoOtroPago As String = "TipoOtroPago"
        Public Const OtroPagoClave As String = "OtroPagoClave"
        Public Const OtroPagoConcepto As String = "OtroPagoConcepto"
        Public Const OtroPagoImporte As String = "OtroPagoImporte"
        Public Const OtroPagoSubsidioCausado As String = "OtroPagoSubsidioCausado"

        Public Const CompensacionSaldoAFavor As String = "CompensacionSaldoAFavor"
        Public Const CompensacionAnio As String = "CompensacionAnio"
        Public Const CompensacionRemanenteSalFav As String = "CompensacionRemanenteSalFav"


        ''' <summary>
        ''' Declared last, after the compensation block; the order of constants has no effect.
        ''' </summary>
        Public Const ImporteMonetario As String = "ImporteMonetario"
        Public Const DeduccionImporte As String = "DeduccionImporte"

    End Class
End Class
End Namespace
