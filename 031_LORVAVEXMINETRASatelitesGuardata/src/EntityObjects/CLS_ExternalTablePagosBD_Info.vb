' Defines a flat record for one payment row of an external table. Every column is held as a
' String, including amounts, dates, exchange rates and the id, so any parsing or formatting is
' left to whoever fills or reads the object. The nested FieldName class gives a constant for each
' property, so code that reads or writes rows by column name can avoid typing the names by hand.
Namespace EntityObjects
Public Class CLS_ExternalTablePagosBD_Info


    ''' <summary>
    ''' Every property is a String, so empty, Nothing and non-numeric values all pass through
    ''' unchecked; parsing MontoPago, TipoCambio or the dates is left to the caller.
    ''' </summary>
    Public Property id() As String
    Public Property Version() As String
    Public Property RFCEmisor() As String
    Public Property Origencomprobante() As String
    Public Property tipoComprobante() As String
    Public Property IdDocumentoPago() As String
    Public Property SeriePago() As String
    Public Property FolioPago() As String
    Public Property UUIDPago() As String
    Public Property ClaveProveedor() As String
    Public Property RFCProveedor() As String
    Public Property RazonSocialProveesdor() As String
    Public Property FechaPago() As String
    Public Property Moneda() As String
    Public Property TipoCambio() As String
    Public Property MontoPago() As String
    Public Property FechaRegistro() As String
    Public Property SerieFactura() As String
    Public Property FolioFactura() As String
    Public Property UUIDFacturacion() As String
    Public Property FechaFacturacion() As String
    Public Property MonedaDR() As String
    Public Property TipoCambioDR() As String
    Public Property Parcialidad() As String
    Public Property ImporteFactura() As String
    Public Property ImportePagado() As String
    Public Property SaldoFactura() As String
    Public Property Departamento() As String
    Public Property ReferenciaERP() As String
    Public Property MetodoPago() As String
    Public Property Observaciones() As String

    ''' <summary>
    ''' Procesado is kept apart from the data columns above it, and like them it is a plain String
    ''' with no fixed set of allowed values.
    ''' </summary>
    Public Property Procesado() As String

    ''' <summary>
    ''' Each constant repeats its property name character for character, including the spelling
    ''' RazonSocialProveesdor and the lower-case id and tipoComprobante, so a column name built from
    ''' these constants matches the property of the same name.
    ''' </summary>
    Public Class FieldName
        Public Const id As String = "id"
        Public Const Version As String = "Version"
        Public Const RFCEmisor As String = "RFCEmisor"
        Public Const Origencomprobante As String = "Origencomprobante"
        Public Const tipoComprobante As String = "tipoComprobante"
        Public Const IdDocumentoPago As String = "IdDocumentoPago"
        Public Const SeriePago As String = "SeriePago"
        Public Const FolioPago As String = "FolioPago"
        Public Const UUIDPago As String = "UUIDPago"
        Public Const ClaveProveedor As String = "ClaveProveedor"
        Public Const RFCProveedor As String = "RFCProveedor"
        Public Const RazonSocialProveesdor As String = "RazonSocialProveesdor"
        Public Const FechaPago As String = "FechaPago"
        Public Const Moneda As String = "Moneda"
        Public Const TipoCambio As String = "TipoCambio"
        Public Const MontoPago As String = "MontoPago"
        Public Const FechaRegistro As String = "FechaRegistro"
        Public Const SerieFactura As String = "SerieFactura"
        Public Const FolioFactura As String = "FolioFactura"
        Public Const UUIDFacturacion As String = "UUIDFacturacion"
        Public Const FechaFacturacion As String = "FechaFacturacion"
        Public Const MonedaDR As String = "MonedaDR"
        Public Const TipoCambioDR As String = "TipoCambioDR"
        Public Const Parcialidad As String = "Parcialidad"
        Public Const ImporteFactura As String = "ImporteFactura"
        Public Const ImportePagado As String = "ImportePagado"
        Public Const SaldoFactura As String = "SaldoFactura"
        Public Const Departamento As String = "Departamento"
        Public Const ReferenciaERP As String = "ReferenciaERP"
        Public Const MetodoPago As String = "MetodoPago"
        Public Const Observaciones As String = "Observaciones"
        Public Const Procesado As String = "Procesado"
    End Class
End Class
End Namespace
