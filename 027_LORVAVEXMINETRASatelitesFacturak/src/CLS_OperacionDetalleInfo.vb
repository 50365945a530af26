''' <summary>
''' Holds one detail line of an operation as a mutable record: quantities, codes, descriptions,
''' prices, discount, tax and retention amounts, exclusion flags, customs data, free-text and
''' numeric extra slots, and pharmacy data. Every property is a direct get/set over one private
''' field, with no validation, conversion or calculation. None of the amounts, such as Importe,
''' IvaImporte, DescuentoImporte or BaseGravada, is derived here from Cantidad, ValorUnitario or the
''' percentages, so whoever fills the object must set each one. The nested EnumFieldsDetail class
''' supplies string constants naming fields, and several of those strings differ from the property
''' names they sit beside.
''' </summary>
Public Class CLS_OperacionDetalleInfo

    ''' <summary>
    ''' Only calls Object's constructor; all starting state comes from the field initializers, so a
    ''' new instance has zero amounts, empty strings and False flags.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Integer keys start at 0, and nothing here can tell that default apart from a 0 that was
    ''' assigned on purpose.
    ''' </summary>
    Private intId As Integer = 0
    Private intOperacionId As Integer = 0
    ''' <summary>
    ''' Amounts are Decimal rather than Double, so sums of them keep exact base-10 digits until a
    ''' caller rounds them: 0.1 plus 0.2 gives exactly 0.3.
    ''' </summary>
    Private decCantidad As Decimal = 0
    ''' <summary>
    ''' String fields start as String.Empty, so a getter returns an empty string rather than Nothing
    ''' on a fresh instance; the setters store whatever is passed, including Nothing, so that holds
    ''' only until the first assignment.
    ''' </summary>
    Private strUnidades As String = String.Empty
    Private strIdentificacion As String = String.Empty
    Private strCodigo As String = String.Empty
    Private strDescripcion As String = String.Empty
    Private decValorUnitario As Decimal = 0
    Private decDescuentoPorciento As Decimal = 0
    Private decDescuentoImporte As Decimal = 0
    Private decIvaPorciento As Decimal = 0
    Private decIvaImporte As Decimal = 0
    ''' <summary>
    ''' These two Decimal fields have no initializer, but a Decimal field defaults to 0 in .NET, so
    ''' they start exactly like the initialized amounts around them.
    ''' </summary>
    Private decIepsPorcentaje As Decimal
    Private decIepsImporte As Decimal
    Private decImporte As Decimal = 0
    Private strObservaciones As String = String.Empty
    ''' <summary>
    ''' Both Boolean fields default to False by language rule; the class only stores them and
    ''' nothing in it reads them.
    ''' </summary>
    Private blnExcluirDelCFD As Boolean
    Private blnExcluirDeImpresion As Boolean

    Private strPedimento As String = String.Empty
    ''' <summary>
    ''' The pedimento date is kept as a string, so no parsing or format check happens here and the
    ''' text keeps whatever format its writer used.
    ''' </summary>
    Private strFhaPedimento As String = String.Empty
    Private strAduanaPedimento As String = String.Empty
    ''' <summary>
    ''' This field backs the CuentaPredial property; no property carries the field's own name, so a
    ''' search for it by property name finds nothing.
    ''' </summary>
    Private strSegmento3 As String = String.Empty
    Private strDescripcionLarga As String = String.Empty
    ''' <summary>
    ''' Observaciones2 to Observaciones10 and ExtraNumerico1 to ExtraNumerico10 are independent
    ''' slots with identical get/set behaviour, each starting empty or zero.
    ''' </summary>
    Private strObservaciones2 As String = String.Empty
    Private strObservaciones3 As String = String.Empty
    Private strObservaciones4 As String = String.Empty
    Private strObservaciones5 As String = String.Empty
    Private strObservaciones6 As String = String.Empty
    Private strObservaciones7 As String = String.Empty
    Private strObservaciones8 As String = String.Empty
    Private strObservaciones9 As String = String.Empty
    Private strObservaciones10 As String = String.Empty
    Private decExtraNumerico1 As Decimal = 0
    Private decExtraNumerico2 As Decimal = 0
    Private decExtraNumerico3 As Decimal = 0
    Private decExtraNumerico4 As Decimal = 0
    Private decExtraNumerico5 As Decimal = 0
    Private decExtraNumerico6 As Decimal = 0
    Private decExtraNumerico7 As Decimal = 0
    Private decExtraNumerico8 As Decimal = 0
    Private decExtraNumerico9 As Decimal = 0
    Private decExtraNumerico10 As Decimal = 0
    ''' <summary>
    ''' The fields from here through decPrecioDescuento are exposed by the properties inside the
    ''' Farmacia region further down.
    ''' </summary>
    Private strClaveGrupo As String = String.Empty
    Private decPrecioPublico As Decimal = 0
    Private decMargenFarmacia As Decimal = 0
    Private strUbicacion As String = String.Empty
    Private strObsequio As String = String.Empty
    Private strLaboratorio As String = String.Empty
    Private decPrecioOferta As Decimal = 0
    Private decPrecioDescuento As Decimal = 0
    ''' <summary>
    ''' Each retention tax keeps a percentage and an amount side by side; setting one never
    ''' recalculates the other, and the order in which the pairs are declared has no effect.
    ''' </summary>
    Private decIVARetPorcentaje As Decimal = 0
    Private decIVARetImporte As Decimal = 0
    Private decISRRetImporte As Decimal = 0
    Private decISRRetPorcentaje As Decimal = 0
    Private decIepsRetPorcentaje As Decimal = 0
    Private decIepsRetImporte As Decimal = 0
    ''' <summary>
    ''' These catalogue keys are stored alongside Codigo and Unidades; none of the four is filled
    ''' from another.
    ''' </summary>
    Private strClaveProdServ As String = String.Empty
    Private strClaveUnidad As String = String.Empty
    Private strTipoIVATrasladado As String = String.Empty
    Private strTipoIEPSTrasladado As String = String.Empty
    ''' <summary>
    ''' Stored as given; it is not computed from Cantidad, ValorUnitario or DescuentoImporte, so it
    ''' stays 0 until a caller assigns it.
    ''' </summary>
    Private decBaseGravada As Decimal = 0
    Private blnGeneraISH As Boolean


    ''' <summary>
    ''' The percentage and amount properties for IEPS retention are separate; after the percentage
    ''' changes, the amount keeps its old value until it is set too.
    ''' </summary>
    Public Property IepsRetPorcentaje() As Decimal
        Get
            Return decIepsRetPorcentaje
        End Get
        Set(ByVal Value As Decimal)
            decIepsRetPorcentaje = Value
        End Set
    End Property

    Public Property IepsRetImporte() As Decimal
        Get
            Return decIepsRetImporte
        End Get
        Set(ByVal Value As Decimal)
            decIepsRetImporte = Value
        End Set
    End Property

    Public Property ClaveProdServ() As String
        Get
            Return strClaveProdServ
        End Get
        Set(ByVal Value As String)
            strClaveProdServ = Value
        End Set
    End Property

    Public Property ClaveUnidad() As String
        Get
            Return strClaveUnidad
        End Get
        Set(ByVal Value As String)
            strClaveUnidad = Value
        End Set
    End Property

    ''' <summary>
    ''' Identifier of this detail line; it has no EnumFieldsDetail caption.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return intId
        End Get
        Set(ByVal Value As Integer)
            intId = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored beside Id with no check that the operation it names exists, and without an
    ''' EnumFieldsDetail caption.
    ''' </summary>
    Public Property OperacionId() As Integer
        Get
            Return intOperacionId
        End Get
        Set(ByVal Value As Integer)
            intOperacionId = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts any Decimal, including zero or negative values; a negative quantity is stored
    ''' unchanged.
    ''' </summary>
    Public Property Cantidad() As Decimal
        Get
            Return decCantidad
        End Get
        Set(ByVal Value As Decimal)
            decCantidad = Value
        End Set
    End Property

    Public Property Unidades() As String
        Get
            Return strUnidades
        End Get
        Set(ByVal Value As String)
            strUnidades = Value
        End Set
    End Property

    Public Property Identificacion() As String
        Get
            Return strIdentificacion
        End Get
        Set(ByVal Value As String)
            strIdentificacion = Value
        End Set
    End Property

    Public Property Codigo() As String
        Get
            Return strCodigo
        End Get
        Set(ByVal Value As String)
            strCodigo = Value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return strDescripcion
        End Get
        Set(ByVal Value As String)
            strDescripcion = Value
        End Set
    End Property

    ''' <summary>
    ''' The matching EnumFieldsDetail caption is PrecioUnitario, not ValorUnitario, so code that
    ''' turns a caption into a property name must map this pair by hand.
    ''' </summary>
    Public Property ValorUnitario() As Decimal
        Get
            Return decValorUnitario
        End Get
        Set(ByVal Value As Decimal)
            decValorUnitario = Value
        End Set
    End Property

    ''' <summary>
    ''' Percentage and amount are independent: with Importe at 200, setting DescuentoPorciento to 10
    ''' leaves DescuentoImporte at whatever it held before, not 20.
    ''' </summary>
    Public Property DescuentoPorciento() As Decimal
        Get
            Return decDescuentoPorciento
        End Get
        Set(ByVal Value As Decimal)
            decDescuentoPorciento = Value
        End Set
    End Property

    Public Property DescuentoImporte() As Decimal
        Get
            Return decDescuentoImporte
        End Get
        Set(ByVal Value As Decimal)
            decDescuentoImporte = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the discount pair, the IVA percentage and IvaImporte are stored separately and must be
    ''' kept consistent by the caller.
    ''' </summary>
    Public Property IvaPorciento() As Decimal
        Get
            Return decIvaPorciento
        End Get
        Set(ByVal Value As Decimal)
            decIvaPorciento = Value
        End Set
    End Property

    Public Property IvaImporte() As Decimal
        Get
            Return decIvaImporte
        End Get
        Set(ByVal Value As Decimal)
            decIvaImporte = Value
        End Set
    End Property

    ''' <summary>
    ''' Has a caption in EnumFieldsDetail, unlike the retention percentages that follow.
    ''' </summary>
    Public Property IepsPorcentaje() As Decimal
        Get
            Return decIepsPorcentaje
        End Get
        Set(ByVal Value As Decimal)
            decIepsPorcentaje = Value
        End Set
    End Property


    Public Property IVARetPorcentaje() As Decimal
        Get
            Return decIVARetPorcentaje
        End Get
        Set(ByVal Value As Decimal)
            decIVARetPorcentaje = Value
        End Set
    End Property

    Public Property IVARetImporte() As Decimal
        Get
            Return decIVARetImporte
        End Get
        Set(ByVal Value As Decimal)
            decIVARetImporte = Value
        End Set
    End Property

    Public Property ISRRetImporte() As Decimal
        Get
            Return decISRRetImporte
        End Get
        Set(ByVal Value As Decimal)
            decISRRetImporte = Value
        End Set
    End Property

    Public Property ISRRetPorcentaje() As Decimal
        Get
            Return decISRRetPorcentaje
        End Get
        Set(ByVal Value As Decimal)
            decISRRetPorcentaje = Value
        End Set
    End Property

    ''' <summary>
    ''' Set independently of IepsPorcentaje; no calculation ties the two together.
    ''' </summary>
    Public Property IepsImporte() As Decimal
        Get
            Return decIepsImporte
        End Get
        Set(ByVal Value As Decimal)
            decIepsImporte = Value
        End Set
    End Property

    ''' <summary>
    ''' A plain stored value: with Cantidad 3 and ValorUnitario 5, Importe still reads 0 until some
    ''' caller assigns 15 or another total.
    ''' </summary>
    Public Property Importe() As Decimal
        Get
            Return decImporte
        End Get
        Set(ByVal Value As Decimal)
            decImporte = Value
        End Set
    End Property

    Public Property Observaciones() As String
        Get
            Return strObservaciones
        End Get
        Set(ByVal Value As String)
            strObservaciones = Value
        End Set
    End Property

    ''' <summary>
    ''' Its EnumFieldsDetail caption is ExcluirCfd, which differs from this property name.
    ''' </summary>
    Public Property ExcluirDelCFD() As Boolean
        Get
            Return blnExcluirDelCFD
        End Get
        Set(ByVal Value As Boolean)
            blnExcluirDelCFD = Value
        End Set
    End Property

    ''' <summary>
    ''' Its EnumFieldsDetail caption is ExcluirImpresion, which differs from this property name.
    ''' </summary>
    Public Property ExcluirDeImpresion() As Boolean
        Get
            Return blnExcluirDeImpresion
        End Get
        Set(ByVal Value As Boolean)
            blnExcluirDeImpresion = Value
        End Set
    End Property


    ''' <summary>
    ''' The three customs-document strings have no EnumFieldsDetail captions and are stored without
    ''' format checks.
    ''' </summary>
    Public Property Pedimento() As String
        Get
            Return strPedimento
        End Get
        Set(ByVal Value As String)
            strPedimento = Value
        End Set
    End Property

    Public Property FhaPedimento() As String
        Get
            Return strFhaPedimento
        End Get
        Set(ByVal Value As String)
            strFhaPedimento = Value
        End Set
    End Property

    Public Property AduanaPedimento() As String
        Get
            Return strAduanaPedimento
        End Get
        Set(ByVal Value As String)
            strAduanaPedimento = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes strSegmento3; no other member touches that field, so renaming either side
    ''' must keep this pairing.
    ''' </summary>
    Public Property CuentaPredial() As String
        Get
            Return strSegmento3
        End Get
        Set(ByVal Value As String)
            strSegmento3 = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored separately from Descripcion; setting one leaves the other unchanged.
    ''' </summary>
    Public Property DescripcionLarga() As String
        Get
            Return strDescripcionLarga
        End Get
        Set(ByVal Value As String)
            strDescripcionLarga = Value
        End Set
    End Property

    Public Property Observaciones2() As String
        Get
            Return strObservaciones2
        End Get
        Set(ByVal Value As String)
            strObservaciones2 = Value
        End Set
    End Property

    Public Property Observaciones3() As String
        Get
            Return strObservaciones3
        End Get
        Set(ByVal Value As String)
            strObservaciones3 = Value
        End Set
    End Property

    Public Property Observaciones4() As String
        Get
            Return strObservaciones4
        End Get
        Set(ByVal Value As String)
            strObservaciones4 = Value
        End Set
    End Property

    Public Property Observaciones5() As String
        Get
            Return strObservaciones5
        End Get
        Set(ByVal Value As String)
            strObservaciones5 = Value
        End Set
    End Property

    Public Property Observaciones6() As String
        Get
            Return strObservaciones6
        End Get
        Set(ByVal Value As String)
            strObservaciones6 = Value
        End Set
    End Property

    Public Property Observaciones7() As String
        Get
            Return strObservaciones7
        End Get
        Set(ByVal Value As String)
            strObservaciones7 = Value
        End Set
    End Property

    Public Property Observaciones8() As String
        Get
            Return strObservaciones8
        End Get
        Set(ByVal Value As String)
            strObservaciones8 = Value
        End Set
    End Property

    Public Property Observaciones9() As String
        Get
            Return strObservaciones9
        End Get
        Set(ByVal Value As String)
            strObservaciones9 = Value
        End Set
    End Property

    Public Property Observaciones10() As String
        Get
            Return strObservaciones10
        End Get
        Set(ByVal Value As String)
            strObservaciones10 = Value
        End Set
    End Property

    ''' <summary>
    ''' Extra numeric slots have no fixed meaning in this class; each simply holds the Decimal last
    ''' assigned, starting at 0.
    ''' </summary>
    Public Property ExtraNumerico1() As Decimal
        Get
            Return decExtraNumerico1
        End Get
        Set(ByVal Value As Decimal)
            decExtraNumerico1 = Value
        End Set
    End Property

    Public Property ExtraNumerico2() As Decimal
        Get
            Return decExtraNumerico2
        End Get
        Set(ByVal Value As Decimal)
            decExtraNumerico2 = Value
        End Set
    End Property

    Public Property ExtraNumerico3() As Decimal
        Get
            Return decExtraNumerico3
        End Get
        Set(ByVal Value As Decimal)
            decExtraNumerico3 = Value
        End Set
    End Property

    Public Property ExtraNumerico4() As Decimal
        Get
            Return decExtraNumerico4
        End Get
        Set(ByVal Value As Decimal)
            decExtraNumerico4 = Value
        End Set
    End Property

    Public Property ExtraNumerico5() As Decimal
        Get
            Return decExtraNumerico5
        End Get
        Set(ByVal Value As Decimal)
            decExtraNumerico5 = Value
        End Set
    End Property

    Public Property ExtraNumerico6() As Decimal
        Get
            Return decExtraNumerico6
        End Get
        Set(ByVal Value As Decimal)
            decExtraNumerico6 = Value
        End Set
    End Property

    Public Property ExtraNumerico7() As Decimal
        Get
            Return decExtraNumerico7
        End Get
        Set(ByVal Value As Decimal)
            decExtraNumerico7 = Value
        End Set
    End Property

    Public Property ExtraNumerico8() As Decimal
        Get
            Return decExtraNumerico8
        End Get
        Set(ByVal Value As Decimal)
            decExtraNumerico8 = Value
        End Set
    End Property

    Public Property ExtraNumerico9() As Decimal
        Get
            Return decExtraNumerico9
        End Get
        Set(ByVal Value As Decimal)
            decExtraNumerico9 = Value
        End Set
    End Property

    Public Property ExtraNumerico10() As Decimal
        Get
            Return decExtraNumerico10
        End Get
        Set(ByVal Value As Decimal)
            decExtraNumerico10 = Value
        End Set
    End Property

    ''' <summary>
    ''' Free strings with no check against any list of allowed values; they start empty.
    ''' </summary>
    Public Property TipoIVATrasladado() As String
        Get
            Return strTipoIVATrasladado
        End Get
        Set(ByVal Value As String)
            strTipoIVATrasladado = Value
        End Set
    End Property

    Public Property TipoIEPSTrasladado() As String
        Get
            Return strTipoIEPSTrasladado
        End Get
        Set(ByVal Value As String)
            strTipoIEPSTrasladado = Value
        End Set
    End Property

    ''' <summary>
    ''' Not recomputed when Cantidad, ValorUnitario or the discount changes, so a caller that edits
    ''' those must reassign it.
    ''' </summary>
    Public Property BaseGravada() As Decimal
        Get
            Return decBaseGravada
        End Get
        Set(ByVal Value As Decimal)
            decBaseGravada = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts False by language default and is only stored here.
    ''' </summary>
    Public Property GeneraISH() As Boolean
        Get
            Return blnGeneraISH
        End Get
        Set(ByVal Value As Boolean)
            blnGeneraISH = Value
        End Set
    End Property

#Region "Farmacia"

    ''' <summary>
    ''' The pharmacy properties behave like the rest: plain stored values with no link between
    ''' PrecioPublico, PrecioOferta, PrecioDescuento and MargenFarmacia.
    ''' </summary>
    Public Property ClaveGrupo() As String
        Get
            Return strClaveGrupo
        End Get
        Set(ByVal Value As String)
            strClaveGrupo = Value
        End Set
    End Property

    Public Property PrecioPublico() As Decimal
        Get
            Return decPrecioPublico
        End Get
        Set(ByVal Value As Decimal)
            decPrecioPublico = Value
        End Set
    End Property

    Public Property MargenFarmacia() As Decimal
        Get
            Return decMargenFarmacia
        End Get
        Set(ByVal Value As Decimal)
            decMargenFarmacia = Value
        End Set
    End Property

    Public Property Ubicacion() As String
        Get
            Return strUbicacion
        End Get
        Set(ByVal Value As String)
            strUbicacion = Value
        End Set
    End Property

    Public Property Obsequio() As String
        Get
            Return strObsequio
        End Get
        Set(ByVal Value As String)
            strObsequio = Value
        End Set
    End Property

    Public Property Laboratorio() As String
        Get
            Return strLaboratorio
        End Get
        Set(ByVal Value As String)
            strLaboratorio = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting an offer price does not change ValorUnitario or Importe.
    ''' </summary>
    Public Property PrecioOferta() As Decimal
        Get
            Return decPrecioOferta
        End Get
        Set(ByVal Value As Decimal)
            decPrecioOferta = Value
        End Set
    End Property

    Public Property PrecioDescuento() As Decimal
        Get
            Return decPrecioDescuento
        End Get
        Set(ByVal Value As Decimal)
            decPrecioDescuento = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Each nested class exists only to hold one Const Caption string and has no instance members.
    ''' Because these are constants, the compiler copies their values into any code that uses them,
    ''' so a changed caption takes effect in another assembly only after that assembly is rebuilt.
    ''' Several properties, among them Id, OperacionId, Identificacion, the pedimento fields, the
    ''' retention pairs, ClaveProdServ, ClaveUnidad, BaseGravada and GeneraISH, have no caption
    ''' here.
    ''' </summary>
    Public NotInheritable Class EnumFieldsDetail
        ''' <summary>
        ''' Entries are in ordinal text order, which is why ExtraNumerico10 and Observaciones10 sit
        ''' before their 2 counterparts; keep that order when adding an entry.
        ''' </summary>
        Public NotInheritable Class Cantidad : Public Const Caption As String = "Cantidad" : End Class
        Public NotInheritable Class ClaveGrupo : Public Const Caption As String = "ClaveGrupo" : End Class
        Public NotInheritable Class Codigo : Public Const Caption As String = "Codigo" : End Class
        Public NotInheritable Class Descripcion : Public Const Caption As String = "Descripcion" : End Class
        Public NotInheritable Class DescripcionLarga : Public Const Caption As String = "DescripcionLarga" : End Class
        Public NotInheritable Class DescuentoImporte : Public Const Caption As String = "DescuentoImporte" : End Class
        Public NotInheritable Class DescuentoPorciento : Public Const Caption As String = "DescuentoPorciento" : End Class
        ''' <summary>
        ''' ExcluirCfd and ExcluirImpresion are shortened forms of the property names ExcluirDelCFD
        ''' and ExcluirDeImpresion.
        ''' </summary>
        Public NotInheritable Class ExcluirCfd : Public Const Caption As String = "ExcluirCfd" : End Class
        Public NotInheritable Class ExcluirImpresion : Public Const Caption As String = "ExcluirImpresion" : End Class
        Public NotInheritable Class ExtraNumerico1 : Public Const Caption As String = "ExtraNumerico1" : End Class
        Public NotInheritable Class ExtraNumerico10 : Public Const Caption As String = "ExtraNumerico10" : End Class
        Public NotInheritable Class ExtraNumerico2 : Public Const Caption As String = "ExtraNumerico2" : End Class
        Public NotInheritable Class ExtraNumerico3 : Public Const Caption As String = "ExtraNumerico3" : End Class
        Public NotInheritable Class ExtraNumerico4 : Public Const Caption As String = "ExtraNumerico4" : End Class
        Public NotInheritable Class ExtraNumerico5 : Public Const Caption As String = "ExtraNumerico5" : End Class
        Public NotInheritable Class ExtraNumerico6 : Public Const Caption As String = "ExtraNumerico6" : End Class
        Public NotInheritable Class ExtraNumerico7 : Public Const Caption As String = "ExtraNumerico7" : End Class
        Public NotInheritable Class ExtraNumerico8 : Public Const Caption As String = "ExtraNumerico8" : End Class
        Public NotInheritable Class ExtraNumerico9 : Public Const Caption As String = "ExtraNumerico9" : End Class
        Public NotInheritable Class IepsImporte : Public Const Caption As String = "IepsImporte" : End Class
        Public NotInheritable Class IepsPorcentaje : Public Const Caption As String = "IepsPorcentaje" : End Class
        Public NotInheritable Class Importe : Public Const Caption As String = "Importe" : End Class
        Public NotInheritable Class IvaImporte : Public Const Caption As String = "IvaImporte" : End Class
        Public NotInheritable Class IvaPorciento : Public Const Caption As String = "IvaPorciento" : End Class
        Public NotInheritable Class Laboratorio : Public Const Caption As String = "Laboratorio" : End Class
        Public NotInheritable Class MargenFarmacia : Public Const Caption As String = "MargenFarmacia" : End Class
        Public NotInheritable Class Obsequio : Public Const Caption As String = "Obsequio" : End Class
        Public NotInheritable Class Observaciones : Public Const Caption As String = "Observaciones" : End Class
        Public NotInheritable Class Observaciones10 : Public Const Caption As String = "Observaciones10" : End Class
        Public NotInheritable Class Observaciones2 : Public Const Caption As String = "Observaciones2" : End Class
        Public NotInheritable Class Observaciones3 : Public Const Caption As String = "Observaciones3" : End Class
        Public NotInheritable Class Observaciones4 : Public Const Caption As String = "Observaciones4" : End Class
        Public NotInheritable Class Observaciones5 : Public Const Caption As String = "Observaciones5" : End Class
        Public NotInheritable Class Observaciones6 : Public Const Caption As String = "Observaciones6" : End Class
        Public NotInheritable Class Observaciones7 : Public Const Caption As String = "Observaciones7" : End Class
        Public NotInheritable Class Observaciones8 : Public Const Caption As String = "Observaciones8" : End Class
        Public NotInheritable Class Observaciones9 : Public Const Caption As String = "Observaciones9" : End Class
        Public NotInheritable Class PrecioDescuento : Public Const Caption As String = "PrecioDescuento" : End Class
        Public NotInheritable Class PrecioOferta : Public Const Caption As String = "PrecioOferta" : End Class
        Public NotInheritable Class PrecioPublico : Public Const Caption As String = "PrecioPublico" : End Class
        ''' <summary>
        ''' No property is named PrecioUnitario; the closest stored value is ValorUnitario.
        ''' </summary>
        Public NotInheritable Class PrecioUnitario : Public Const Caption As String = "PrecioUnitario" : End Class
        ''' <summary>
        ''' Prov has no matching property or field in this class.
        ''' </summary>
        Public NotInheritable Class Prov : Public Const Caption As String = "Prov" : End Class
        Public NotInheritable Class Ubicacion : Public Const Caption As String = "Ubicacion" : End Class
        ''' <summary>
        ''' The caption is Unidad, while the property is Unidades.
        ''' </summary>
        Public NotInheritable Class Unidad : Public Const Caption As String = "Unidad" : End Class
    End Class
End Class
