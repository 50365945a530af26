' Holds one stored invoice record as plain read-write properties, with nested helpers that give
' the storage column names and origin labels the record is read and written with. FieldNames
' builds most column names from its own property names through NameOf and turns to the
' DataBaseFieldName constants for the few columns spelled differently. DataBaseFieldName is a flat
' table of compile-time constants, and OrigenDatos pairs three label constants with a name check.
' The enums are selectors with fixed integer values. Nothing here keeps shared mutable state, and
' no call order is required, except that FieldNames needs an instance before its names can be
' read.
Namespace Entity
Public Class CLS_gMaestraInfo
#Region "ENUM"
    ''' <summary>
    ''' Values are set explicitly, so adding a member later cannot shift the integer of an existing
    ''' one; any stored or compared number keeps its meaning only while these assignments stay as
    ''' they are.
    ''' </summary>
    Public Enum PaquetesFenreVik
        FACTELECI_AUDITANET_CFDI = 0
        PRVD_AUDITANET_CFDI = 1
    End Enum
    ''' <summary>
    ''' Numbered 0 to 4 explicitly. The record's own TipoComprobante property is a String, not this
    ''' enum, so any conversion between the two happens outside this class.
    ''' </summary>
    Public Enum TipoComprobanteFenreVik
        PROVEEDOR = 0
        ACREEDOR = 1
        CLIENTE = 2
        INGRESO = 3
        EGRESO = 4
    End Enum
    ''' <summary>
    ''' As with any enum, ToString returns the member name, so UFN_GENERAR_REPORTE.ToString() yields
    ''' "UFN_GENERAR_REPORTE" and the integer 2 maps back to that same member.
    ''' </summary>
    Public Enum FuncionesFenreVik
        UFN_GENERAR_REPORTE_PROVEEDOR = 0
        UFN_GENERAR_REPORTE_ACREEDOR = 1
        UFN_GENERAR_REPORTE = 2
    End Enum

#End Region
#Region "Propiedades"
    ''' <summary>
    ''' FieldNames.ID returns "ID" through NameOf, while DataBaseFieldName.Id is "Num_Doc", so the
    ''' two helpers give different column names for this property.
    ''' </summary>
    Public Property ID As Integer
    ''' <summary>
    ''' Date is a value type, so an unset date here holds Date.MinValue (1/1/0001) rather than
    ''' Nothing; code that needs "no date" has to compare against that value.
    ''' </summary>
    Public Property FechaPago As Date
    Public Property FechaFacturacion As Date
    Public Property PeriodicidadPago As String
    Public Property TipoNomina As String
    Public Property IsValid As Boolean
    Public Property Cancelado As Boolean
    Public Property AcuseCancelado As String
    Public Property Moneda As String
    Public Property Informacion As String
    ''' <summary>
    ''' Año is an Integer while Mes is a String. FieldNames.Año and DataBaseFieldName.Año both give
    ''' the column "Anio", which avoids the ñ in the stored name.
    ''' </summary>
    Public Property Año As Integer
    Public Property Mes As String
    Public Property AgrupacionId As Integer
    Public Property TipoComprobante As String
    Public Property FechaTimbrado As Date
    Public Property Origen As String
    Public Property uuid As String
    Public Property Serie As String
    Public Property Folio As String
    Public Property RFCEmisor As String
    Public Property RFCReceptor As String
    Public Property RazonSocialEmisor As String
    Public Property RazonSocialReceptor As String
    ''' <summary>
    ''' The amounts are Double, which is binary floating point, so a sum such as 0.1 + 0.2 is not
    ''' exactly 0.3; MontoPago below is Decimal and keeps exact decimal digits.
    ''' </summary>
    Public Property Subtotal As Double
    Public Property Descuento As Double
    Public Property Iva As Double
    Public Property Total As Double
    Public Property XML As String
    Public Property IdPDF As Integer
    ''' <summary>
    ''' Its column is "TipoCambio", not the property name; FieldNames.TipoDeCambio returns that
    ''' constant.
    ''' </summary>
    Public Property TipoDeCambio As Double
    Public Property ClaveNomina As String
    Public Property PolizaGenerada As Boolean
    Public Property FechaGeneracionPoliza As Date
    Public Property CanceladoContabilizado As Boolean
    Public Property ISHPorcentaje As Double
    Public Property ISHImporte As Double
    Public Property Sucursal As Integer
    'Se agrego para compatibilidad con SQL LITE ...
    Public Property VersionCFDI As String
        Set(value As String)
            _VersionCFDI_ = value
        End Set
        Get
            Return _VersionCFDI_
        End Get
    End Property
    ''' <summary>
    ''' This is a private auto-property, not a field, so it stays invisible to code outside the
    ''' class while keeping the value for VersionCFDI.
    ''' </summary>
    Private Property _VersionCFDI_ As String
    'Se agrego para compatibilidad con SQL LITE ...
    Public Property Version As String
        Set(value As String)
            _Version_ = value
        End Set
        Get
            Return _Version_
        End Get
    End Property
    Private Property _Version_ As String
    ''' <summary>
    ''' Same pass-through pattern as VersionCFDI. Whatever string is set is returned unchanged,
    ''' including Nothing.
    ''' </summary>
    Public Property FormaDePago As String
        Set(value As String)
            _FormaDePago_ = value
        End Set
        Get
            Return _FormaDePago_
        End Get
    End Property
    Private Property _FormaDePago_ As String
    Public Property MetodoDePago As String
        Set(value As String)
            _MetodoDePago_ = value
        End Set
        Get
            Return _MetodoDePago_
        End Get
    End Property
    Private Property _MetodoDePago_ As String
    ''' <summary>
    ''' FechaIniSAT and FechaUltSAT are Strings, not Dates, so their format is whatever the writer
    ''' stored; FechaUltSAT's column is "FechaActualizacionSAT".
    ''' </summary>
    Public Property EstatusSAT As String
    Public Property FechaIniSAT As String
    Public Property FechaUltSAT As String
    Public Property Addenda As Boolean
    ''' <summary>
    ''' MontoPago is Decimal, unlike the Double amounts above. Under Option Strict, assigning a
    ''' Double to it needs an explicit conversion because that direction narrows.
    ''' </summary>
    Public Property MontoPago As Decimal
    Public Property FechaCancelacion As Date
    Public Property FechaCambioEstatus As Date
    Public Property LugarExpedicion As String
    Public Property SeConvirtioMXN As Boolean
    Public Property DeduccionImporteSAT As Double
    ''' <summary>
    ''' The entity has ten Observaciones properties, but FieldNames and DataBaseFieldName name
    ''' columns only for Observaciones1 through Observaciones5.
    ''' </summary>
    Public Property Observaciones1 As String
    Public Property Observaciones2 As String
    Public Property Observaciones3 As String
    Public Property Observaciones4 As String
    Public Property Observaciones5 As String
    Public Property Observaciones6 As String
    Public Property Observaciones7 As String
    Public Property Observaciones8 As String
    Public Property Observaciones9 As String
    Public Property Observaciones10 As String
    ''' <summary>
    ''' Declared as String, so these hold text and any numeric meaning has to be parsed by the
    ''' caller. Neither FieldNames nor DataBaseFieldName lists a column for them.
    ''' </summary>
    Public Property ExtraNumerico1 As String
    Public Property ExtraNumerico2 As String
    Public Property ExtraNumerico3 As String
    Public Property ExtraNumerico4 As String
    Public Property ExtraNumerico5 As String
    Public Property ExtraNumerico6 As String
    Public Property ExtraNumerico7 As String
    Public Property ExtraNumerico8 As String
    Public Property ExtraNumerico9 As String
    Public Property ExtraNumerico10 As String

    ''' <summary>
    ''' The columns of the master book gMaestra as Guardata's installer makes them: most properties
    ''' return their own name through NameOf, those whose column is spelled otherwise (Año,
    ''' TipoDeCambio, VersionCFDI, FechaUltSAT) the DataBaseFieldName below. The properties are
    ''' Overridable, so a derived class can return other names without changing callers that hold a
    ''' FieldNames reference.
    ''' </summary>
    Public Class FieldNames
        ''' <summary>
        ''' The members are instance properties, not Shared, so callers first create New
        ''' CLS_gMaestraInfo.FieldNames() or a derived instance. NameOf(ID) is evaluated at compile
        ''' time to "ID".
        ''' </summary>
        Public Overridable ReadOnly Property ID As String
            Get
                Return NameOf(ID)
            End Get
        End Property
        Public Overridable ReadOnly Property EstatusSAT As String
            Get
                Return NameOf(EstatusSAT)
            End Get
        End Property
        Public Overridable ReadOnly Property FechaIniSAT As String
            Get
                Return NameOf(FechaIniSAT)
            End Get
        End Property
        ''' <summary>
        ''' Returns the constant "FechaActualizacionSAT", so a column list built from FieldNames
        ''' uses that name rather than "FechaUltSAT".
        ''' </summary>
        Public Overridable ReadOnly Property FechaUltSAT As String
            Get
                Return DataBaseFieldName.FechaUltSAT
            End Get
        End Property
        Public Overridable ReadOnly Property FechaPago As String
            Get
                Return NameOf(FechaPago)
            End Get
        End Property
        Public Overridable ReadOnly Property FechaFacturacion As String
            Get
                Return NameOf(FechaFacturacion)
            End Get
        End Property
        Public Overridable ReadOnly Property PeriodicidadPago As String
            Get
                Return NameOf(PeriodicidadPago)
            End Get
        End Property
        Public Overridable ReadOnly Property TipoNomina As String
            Get
                Return NameOf(TipoNomina)
            End Get
        End Property
        Public Overridable ReadOnly Property IsValid As String
            Get
                Return NameOf(IsValid)
            End Get
        End Property
        Public Overridable ReadOnly Property Cancelado As String
            Get
                Return NameOf(Cancelado)
            End Get
        End Property
        Public Overridable ReadOnly Property AcuseCancelado As String
            Get
                Return NameOf(AcuseCancelado)
            End Get
        End Property
        Public Overridable ReadOnly Property Moneda As String
            Get
                Return NameOf(Moneda)
            End Get
        End Property
        Public Overridable ReadOnly Property Informacion As String
            Get
                Return NameOf(Informacion)
            End Get
        End Property
        ''' <summary>
        ''' Returns "Anio" from DataBaseFieldName, where NameOf would have given "Año".
        ''' </summary>
        Public Overridable ReadOnly Property Año As String
            Get
                Return DataBaseFieldName.Año
            End Get
        End Property
        Public Overridable ReadOnly Property Mes As String
            Get
                Return NameOf(Mes)
            End Get
        End Property
        Public Overridable ReadOnly Property Addenda As String
            Get
                Return NameOf(Addenda)
            End Get
        End Property
        Public Overridable ReadOnly Property AgrupacionId As String
            Get
                Return NameOf(AgrupacionId)
            End Get
        End Property
        Public Overridable ReadOnly Property TipoComprobante As String
            Get
                Return NameOf(TipoComprobante)
            End Get
        End Property
        Public Overridable ReadOnly Property FechaTimbrado As String
            Get
                Return NameOf(FechaTimbrado)
            End Get
        End Property
        Public Overridable ReadOnly Property Origen As String
            Get
                Return NameOf(Origen)
            End Get
        End Property
        ''' <summary>
        ''' NameOf gives "uuid" in lower case, while DataBaseFieldName.uuid is "UUID". The two names
        ''' match only where column names are compared without regard to case.
        ''' </summary>
        Public Overridable ReadOnly Property uuid As String
            Get
                Return NameOf(uuid)
            End Get
        End Property
        Public Overridable ReadOnly Property Serie As String
            Get
                Return NameOf(Serie)
            End Get
        End Property
        Public Overridable ReadOnly Property Folio As String
            Get
                Return NameOf(Folio)
            End Get
        End Property
        Public Overridable ReadOnly Property RFCEmisor As String
            Get
                Return NameOf(RFCEmisor)
            End Get
        End Property
        Public Overridable ReadOnly Property RFCReceptor As String
            Get
                Return NameOf(RFCReceptor)
            End Get
        End Property
        Public Overridable ReadOnly Property RazonSocialEmisor As String
            Get
                Return NameOf(RazonSocialEmisor)
            End Get
        End Property
        Public Overridable ReadOnly Property RazonSocialReceptor As String
            Get
                Return NameOf(RazonSocialReceptor)
            End Get
        End Property
        Public Overridable ReadOnly Property Subtotal As String
            Get
                Return NameOf(Subtotal)
            End Get
        End Property
        Public Overridable ReadOnly Property Descuento As String
            Get
                Return NameOf(Descuento)
            End Get
        End Property
        Public Overridable ReadOnly Property Iva As String
            Get
                Return NameOf(Iva)
            End Get
        End Property
        Public Overridable ReadOnly Property Total As String
            Get
                Return NameOf(Total)
            End Get
        End Property
        ''' <summary>
        ''' Gives "XML", while DataBaseFieldName.XML is "Xml"; as with uuid, the two agree only
        ''' under case-insensitive name matching.
        ''' </summary>
        Public Overridable ReadOnly Property XML As String
            Get
                Return NameOf(XML)
            End Get
        End Property
        Public Overridable ReadOnly Property IdPDF As String
            Get
                Return NameOf(IdPDF)
            End Get
        End Property
        ''' <summary>
        ''' Gives "TipoCambio" from DataBaseFieldName, which differs from the property name
        ''' TipoDeCambio.
        ''' </summary>
        Public Overridable ReadOnly Property TipoDeCambio As String
            Get
                Return DataBaseFieldName.TipoDeCambio
            End Get
        End Property
        Public Overridable ReadOnly Property ClaveNomina As String
            Get
                Return NameOf(ClaveNomina)
            End Get
        End Property
        Public Overridable ReadOnly Property PolizaGenerada As String
            Get
                Return NameOf(PolizaGenerada)
            End Get
        End Property
        Public Overridable ReadOnly Property FechaGeneracionPoliza As String
            Get
                Return NameOf(FechaGeneracionPoliza)
            End Get
        End Property
        Public Overridable ReadOnly Property CanceladoContabilizado As String
            Get
                Return NameOf(CanceladoContabilizado)
            End Get
        End Property
        Public Overridable ReadOnly Property ISHPorcentaje As String
            Get
                Return NameOf(ISHPorcentaje)
            End Get
        End Property
        Public Overridable ReadOnly Property ISHImporte As String
            Get
                Return NameOf(ISHImporte)
            End Get
        End Property
        Public Overridable ReadOnly Property Sucursal As String
            Get
                Return NameOf(Sucursal)
            End Get
        End Property
        ''' <summary>
        ''' Both VersionCFDI and the Version property below return DataBaseFieldName.Version, so a
        ''' column list that takes both gets "Version" twice.
        ''' </summary>
        Public Overridable ReadOnly Property VersionCFDI As String
            Get
                Return DataBaseFieldName.Version
            End Get
        End Property
        Public Overridable ReadOnly Property Version As String
            Get
                Return DataBaseFieldName.Version
            End Get
        End Property
        Public Overridable ReadOnly Property FormaDePago As String
            Get
                Return NameOf(FormaDePago)
            End Get
        End Property
        Public Overridable ReadOnly Property MetodoDePago As String
            Get
                Return NameOf(MetodoDePago)
            End Get
        End Property
        Public Overridable ReadOnly Property MontoPago As String
            Get
                Return NameOf(MontoPago)
            End Get
        End Property
        Public Overridable ReadOnly Property FechaCancelacion As String
            Get
                Return NameOf(FechaCancelacion)
            End Get
        End Property
        Public Overridable ReadOnly Property FechaCambioEstatus As String
            Get
                Return NameOf(FechaCambioEstatus)
            End Get
        End Property
        Public Overridable ReadOnly Property LugarExpedicion As String
            Get
                Return NameOf(LugarExpedicion)
            End Get
        End Property
        'Columnas nuevas integracion validacfdi
        Public Overridable ReadOnly Property DeduccionImporteSAT As String
            Get
                Return NameOf(DeduccionImporteSAT)
            End Get
        End Property
        ''' <summary>
        ''' The entries end at Observaciones5, matching the Observaciones constants in
        ''' DataBaseFieldName.
        ''' </summary>
        Public Overridable ReadOnly Property Observaciones1 As String
            Get
                Return NameOf(Observaciones1)
            End Get
        End Property
        Public Overridable ReadOnly Property Observaciones2 As String
            Get
                Return NameOf(Observaciones2)
            End Get
        End Property
        Public Overridable ReadOnly Property Observaciones3 As String
            Get
                Return NameOf(Observaciones3)
            End Get
        End Property
        Public Overridable ReadOnly Property Observaciones4 As String
            Get
                Return NameOf(Observaciones4)
            End Get
        End Property
        Public Overridable ReadOnly Property Observaciones5 As String
            Get
                Return NameOf(Observaciones5)
            End Get
        End Property

    End Class
#End Region
#Region "OrigenDatos"
    ''' <summary>
    ''' The three constants hold Spanish labels ("Clientes", "Proveedores", "Recibos de Nómina").
    ''' Exist below checks the constant names, not these values.
    ''' </summary>
    Public Class OrigenDatos
        Public Const Facturak As String = "Clientes"
        Public Const ValidaNET As String = "Proveedores"
        Public Const ReciboNET As String = "Recibos de Nómina"
        ''' <summary>
        ''' Upper-cases the argument, then matches it against the three constant names.
        ''' Exist("ValidaNet") becomes "VALIDANET" and returns True, while
        ''' Exist(OrigenDatos.ValidaNET) becomes "PROVEEDORES" and returns False. A Nothing argument
        ''' throws NullReferenceException at ToUpper.
        ''' </summary>
        Public Shared Function Exist(Origen As String) As Boolean
            Select Case Origen.ToUpper
                Case "FACTURAK"
                    ' Assigning to the function name sets the value Exist returns; the Select ends
                    ' the function, so each branch returns exactly one result.
                    Exist = True
                Case "VALIDANET"
                    Exist = True
                Case "RECIBONET"
                    Exist = True
                Case Else
                    Exist = False
            End Select
        End Function
    End Class
#End Region
#Region "DataBaseFieldName"
    ''' <summary>
    ''' These are Const fields, so their values are copied into calling assemblies at compile time,
    ''' and changing a value takes effect in a dependent assembly only after that assembly is
    ''' recompiled.
    ''' </summary>
    Public Class DataBaseFieldName
        ''' <summary>
        ''' The id column is "Num_Doc", unlike the "ID" that FieldNames.ID returns.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const IdPDF As String = "IdPDF"
        Public Const AgrupacionId As String = "AgrupacionId"
        Public Const Año As String = "Anio"
        Public Const Mes As String = "Mes"
        Public Const Cancelado As String = "Cancelado"
        Public Const FechaTimbrado As String = "FechaTimbrado"
        Public Const FechaFacturacion As String = "FechaFacturacion"
        Public Const Origen As String = "Origen"
        Public Const uuid As String = "UUID"
        Public Const Serie As String = "Serie"
        Public Const Folio As String = "Folio"
        Public Const RFCEmisor As String = "RFCEmisor"
        Public Const RFCReceptor As String = "RFCReceptor"
        Public Const RazonSocialEmisor As String = "RazonSocialEmisor"
        Public Const RazonSocialReceptor As String = "RazonSocialReceptor"
        Public Const Subtotal As String = "Subtotal"
        Public Const Iva As String = "Iva"
        Public Const Total As String = "Total"
        Public Const XML As String = "Xml"
        Public Const TipoComprobante As String = "TipoComprobante"
        Public Const Moneda As String = "Moneda"
        Public Const TipoDeCambio As String = "TipoCambio"
        Public Const Informacion As String = "Informacion"
        Public Const IsValid As String = "IsValid"
        Public Const ClaveNomina As String = "ClaveNomina"
        Public Const TipoNomina As String = "TipoNomina"
        Public Const PeriodicidadPago As String = "PeriodicidadPago"
        Public Const FechaPago As String = "FechaPago"
        Public Const PolizaGenerada As String = "PolizaGenerada"
        Public Const FechaGeneracionPoliza As String = "FechaGeneracionPoliza"
        Public Const CanceladoContabilizado As String = "CanceladoContabilizado"
        Public Const AcuseCancelado As String = "AcuseCancelado"
        Public Const Descuento As String = "Descuento"
        Public Const ISHPorcentaje As String = "ISHPorcentaje"
        Public Const ISHImporte As String = "ISHImporte"
        Public Const Sucursal As String = "Sucursal"
        ''' <summary>
        ''' This single "Version" column serves both the VersionCFDI and the Version properties
        ''' through FieldNames.
        ''' </summary>
        Public Const Version As String = "Version"
        Public Const FormaDePago As String = "FormaDePago"
        Public Const MetodoDePago As String = "MetodoDePago"
        Public Const EstatusSAT As String = "EstatusSAT"
        Public Const FechaIniSAT As String = "FechaIniSAT"
        ''' <summary>
        ''' The key FechaUltSAT maps to the column "FechaActualizacionSAT"; FieldNames.FechaUltSAT
        ''' returns this value.
        ''' </summary>
        Public Const FechaUltSAT As String = "FechaActualizacionSAT"
        Public Const Addenda As String = "Addenda"
        Public Const MontoPago As String = "MontoPago"
        Public Const FechaCancelacion As String = "FechaCancelacion"
        Public Const FechaCambioEstatus As String = "FechaCambioEstatus"
        Public Const LugarExpedicion As String = "LugarExpedicion"
        'Columnas nuevas integracion validacfdi
        Public Const DeduccionImporteSAT As String = "DeduccionImporteSAT"
        Public Const Observaciones1 As String = "Observaciones1"
        Public Const Observaciones2 As String = "Observaciones2"
        Public Const Observaciones3 As String = "Observaciones3"
        Public Const Observaciones4 As String = "Observaciones4"
        Public Const Observaciones5 As String = "Observaciones5"

    End Class


#End Region

    ''' <summary>
    ''' With no explicit values the members number from zero: Folio_Comprobante = 0, Folio_Maestra =
    ''' 1, FolioS_Comprobante = 2. Inserting a member before an existing one shifts every later
    ''' number.
    ''' </summary>
    Public Enum ColumnasGMaestra
        Folio_Comprobante
        Folio_Maestra
        FolioS_Comprobante
    End Enum
    ''' <summary>
    ''' Its only member, Emision, is 0, which is also the default of an unset variable of this type,
    ''' so an unassigned FechasBuscar already reads as Emision.
    ''' </summary>
    Public Enum FechasBuscar
        Emision
    End Enum
    ''' <summary>
    ''' The members number 0 to 4 in order, and ToString gives the upper-case member name, for
    ''' example "GMRECIBO" for 4.
    ''' </summary>
    Public Enum TableFolios
        GMAESTRA
        GMCOMPROBANTE
        GMCOMPROBANTEDETALLE
        GMETEMPORAL
        GMRECIBO
    End Enum
End Class
End Namespace
