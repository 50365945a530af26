' Defines a plain data holder for one payment record and its related documents, plus a nested
' class of string constants that name the matching data columns. Constants and properties are
' paired by name, so row-mapping code can use Fields.X as the column key and property X as the
' value. There are two exceptions: ID, whose column is NUM_DOC, and Documentos, which has no
' column constant. The class has no behavior, and every property starts with a default value
' (empty text, zero, False or an empty list).
Namespace EntityObjects.Complementos
Public Class CLS_InterphasePago


  ''' <summary>
  ''' Column names are Const strings, so they are compile-time values that can appear in Select Case
  ''' labels and attribute arguments, and a mistyped member name fails to compile instead of failing
  ''' at lookup.
  ''' </summary>
  Public Class Fields
    ''' <summary>
    ''' The key column is NUM_DOC rather than ID, so mapping code must use this constant rather than
    ''' the property name when it reads or writes the record's identifier.
    ''' </summary>
    Public Const ID As String = "NUM_DOC"

#Region "Datos Pago"
    Public Const CuentaPago As String = "CuentaPago"
    Public Const FechaPago As String = "FechaPago"
    Public Const FormaDePagoP As String = "FormaDePagoP"
    Public Const MonedaP As String = "MonedaP"
    Public Const TipoCambioP As String = "TipoCambioP"
    Public Const Monto As String = "Monto"
    Public Const NumOperacion As String = "NumOperacion"
    Public Const RfcEmisorCtaOrd As String = "RfcEmisorCtaOrd"
    Public Const NomBancoOrdExt As String = "NomBancoOrdExt"
    Public Const CtaOrdenante As String = "CtaOrdenante"
    Public Const RfcEmisorCtaBen As String = "RfcEmisorCtaBen"
    Public Const CtaBeneficiario As String = "CtaBeneficiario"
    Public Const TipoCadPago As String = "TipoCadPago"
    Public Const CertPago As String = "CertPago"
    Public Const CadPago As String = "CadPago"
    Public Const SelloPago As String = "SelloPago"
#End Region


    Public Const OperacionId As String = "OperacionId"

    Public Const EmisorRFC As String = "EmisorRFC"
    Public Const RFC As String = "RFC"
    Public Const IsGenerated As String = "IsGenerated"
    Public Const ComprobanteId As String = "ComprobanteId"
    Public Const ComprobanteBookId As String = "ComprobanteBookId" ' Pasaje, Estructura, Traslado,
    ''' <summary>
    ''' Unlike its neighbors, this constant's name is lowercase, but its value, Version, matches the
    ''' property name. VB is case-insensitive, so Fields.version and Fields.Version resolve to the
    ''' same member.
    ''' </summary>
    Public Const version As String = "Version"
    Public Const NoDeControl As String = "NoDeControl"
    Public Const RazonSocial As String = "RazonSocial"
    Public Const ReceptorEmail As String = "ReceptorEmail"

    Public Const IdSucursal As String = "IdSucursal"
    Public Const Estatus As String = "Estatus" 'Pro,AUT,FAC,COB,REC
    Public Const Observaciones As String = "Observaciones"
    Public Const Observaciones2 As String = "Observaciones2"
    Public Const Observaciones3 As String = "Observaciones3"
    Public Const Observaciones4 As String = "Observaciones4"
    Public Const Observaciones5 As String = "Observaciones5"
    Public Const Observaciones6 As String = "Observaciones6"
    Public Const Observaciones7 As String = "Observaciones7"
    Public Const Observaciones8 As String = "Observaciones8"
    Public Const Observaciones9 As String = "Observaciones9"
    Public Const Observaciones10 As String = "Observaciones10"
    Public Const Extranumerico As String = "Extranumerico"
    Public Const Extranumerico2 As String = "Extranumerico2"
    Public Const Extranumerico3 As String = "Extranumerico3"
    Public Const Extranumerico4 As String = "Extranumerico4"
    Public Const Extranumerico5 As String = "Extranumerico5"
    Public Const Extranumerico6 As String = "Extranumerico6"
    Public Const Extranumerico7 As String = "Extranumerico7"
    Public Const Extranumerico8 As String = "Extranumerico8"
    Public Const Extranumerico9 As String = "Extranumerico9"
    Public Const Extranumerico10 As String = "Extranumerico10"


    ''Campos de control sistema interfase
    Public Const ERPProcesado As String = "ERPProcesado"
    Public Const FacturakProcesado As String = "FacturakProcesado"
    Public Const FacturakError As String = "FacturakError"
    Public Const FacturakErrorMessage As String = "FacturakErrorMessage" 'XMLF001: No se encontró la serie-folio «A-162» en la bóveda

    Public Const FacturakFolio As String = "FacturakFolio"
    Public Const FacturakSerie As String = "FacturakSerie"
    Public Const FacturakSerieFolio As String = "FacturakSerieFolio"
    Public Const FacturakXml As String = "FacturakXml"
    Public Const FacturakUUID As String = "FacturakUUID"
    Public Const FacturakFhaHoraCFD As String = "FacturakFhaHoraCFD"
    Public Const FacturakFileNameTXT As String = "FacturakFileNameTXT"
    'Poliza Contable
    Public Const TipoRelacionCFDIRelacionado As String = "TipoRelacionCFDIRelacionado"
    Public Const UUIDCFDIRelacionado As String = "UUIDCFDIRelacionado"

    Public Const IDCliente As String = "IDCliente"

    Public Const esEditable As String = "esEditable"

  End Class

#Region "Datos Pago"
  ''' <summary>
  ''' The identifier is an Integer that defaults to zero, so zero is what a caller sees before any
  ''' assignment.
  ''' </summary>
  Public Property ID As Integer = 0
  Public Property CuentaPago As String = String.Empty
  Public Property FechaPago As String = String.Empty
  Public Property FormaDePagoP As String = String.Empty
  Public Property MonedaP As String = String.Empty
  Public Property TipoCambioP As String = String.Empty
  ''' <summary>
  ''' Amounts, the exchange rate and dates in this region are stored as text, so nothing here parses
  ''' or rounds them. A value like 1500.50 stays exactly as supplied, and any format check is up to
  ''' the code that fills or reads the object.
  ''' </summary>
  Public Property Monto As String = String.Empty
  Public Property NumOperacion As String = String.Empty
  Public Property RfcEmisorCtaOrd As String = String.Empty
  Public Property NomBancoOrdExt As String = String.Empty
  Public Property CtaOrdenante As String = String.Empty
  Public Property RfcEmisorCtaBen As String = String.Empty
  Public Property CtaBeneficiario As String = String.Empty
  Public Property TipoCadPago As String = String.Empty
  Public Property CertPago As String = String.Empty
  Public Property CadPago As String = String.Empty
  Public Property SelloPago As String = String.Empty
  ''' <summary>
  ''' Each instance gets its own empty list, so callers can Add related documents without a null
  ''' check. Because there is no Fields constant for it, column-based mapping has to fill it
  ''' separately.
  ''' </summary>
  Public Property Documentos As List(Of CLS_InterphaseDoctoRelacionado) = New List(Of CLS_InterphaseDoctoRelacionado)
#End Region

  Public Property OperacionId As Integer = 0
  Public Property RFC As String = String.Empty
  Public Property EmisorRFC As String = String.Empty
  ''' <summary>
  ''' Stored as text rather than Boolean, so it holds whatever strings the source uses and must be
  ''' compared as a string.
  ''' </summary>
  Public Property IsGenerated As String = String.Empty 'No indica documento no procesado en facturak.
  Public Property ComprobanteId As String = String.Empty ' Cat_FacturasTxt.Tipo
  Public Property ComprobanteBookId As String = String.Empty ' Cat_FacturasTxt.ArchivoTXT
  Public Property Version As String = String.Empty 'Versión del documento
  Public Property NoDeControl As String = String.Empty
  Public Property RazonSocial As String = String.Empty 'Razon social del cliente
  Public Property ReceptorEmail As String = String.Empty 'Correo electrónico a enviarle la el documento del cliente

  Public Property IdSucursal As Integer = 0 'CAT_FACTURAS.IdSucursal
  Public Property Estatus As String = String.Empty 'Pro,AUT,FAC,COB,REC
  Public Property Observaciones As String = String.Empty 'Fecha de instalación del servicio
  Public Property Observaciones2 As String = String.Empty
  Public Property Observaciones3 As String = String.Empty
  Public Property Observaciones4 As String = String.Empty
  Public Property Observaciones5 As String = String.Empty
  Public Property Observaciones6 As String = String.Empty
  Public Property Observaciones7 As String = String.Empty
  Public Property Observaciones8 As String = String.Empty
  Public Property Observaciones9 As String = String.Empty
  Public Property Observaciones10 As String = String.Empty
  ''' <summary>
  ''' The ten numeric extras default to zero, so a stored zero cannot be distinguished from a value
  ''' that was never loaded.
  ''' </summary>
  Public Property Extranumerico As Integer = 0
  Public Property Extranumerico2 As Integer = 0
  Public Property Extranumerico3 As Integer = 0
  Public Property Extranumerico4 As Integer = 0
  Public Property Extranumerico5 As Integer = 0
  Public Property Extranumerico6 As Integer = 0
  Public Property Extranumerico7 As Integer = 0
  Public Property Extranumerico8 As Integer = 0
  Public Property Extranumerico9 As Integer = 0
  Public Property Extranumerico10 As Integer = 0


  'Campos de control sistema interfase
  Public Property ERPProcesado As String = 0
  ''' <summary>
  ''' These flags are String but are initialized with the number 0, which VB converts to the text
  ''' "0". A fresh instance therefore reads "0", not an empty string, and a String.Empty test will
  ''' not treat these flags as unset.
  ''' </summary>
  Public Property FacturakProcesado As String = 0
  Public Property FacturakError As String = 0
  Public Property FacturakErrorMessage As String = String.Empty 'XMLF001: No se encontró la serie-folio «A-162» en la bóveda

  ''' <summary>
  ''' The folio is an Integer, while the series and the combined series-folio are text. The combined
  ''' value is a separate property, so nothing here keeps it in step with the two parts when either
  ''' one changes.
  ''' </summary>
  Public Property FacturakFolio As Integer = 0
  Public Property FacturakSerie As String = String.Empty
  Public Property FacturakSerieFolio As String = String.Empty
  Public Property FacturakXml As String = String.Empty
  Public Property FacturakUUID As String = String.Empty
  Public Property FacturakFhaHoraCFD As String = String.Empty
  Public Property FacturakFileNameTXT As String = String.Empty

  ''' <summary>
  ''' The related UUID and its relation type are independent strings. An instance can carry one
  ''' without the other, since nothing in the class ties them together.
  ''' </summary>
  Public Property UUIDCFDIRelacionado As String = String.Empty

  Public Property TipoRelacionCFDIRelacionado As String = String.Empty

  ''Campos FacturasRelacion
  Public Property IDCliente As Integer = 0
  Public Property esEditable As Boolean = False

End Class
End Namespace
