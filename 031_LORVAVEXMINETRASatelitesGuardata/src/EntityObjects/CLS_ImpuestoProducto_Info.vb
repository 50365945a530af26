Namespace EntityObjects
    ''' <summary>
    ''' One tax (transferred or withheld) of one line of an imported CFDI (book gImpuestoProducto);
    ''' IdDetalle is the line's Id in the comprobante detail book.
    ''' </summary>
    Public Class CLS_ImpuestoProducto_Info
        Public Property Id As Integer
        Public Property IdDetalle As Integer
        Public Property Importe As Decimal
        Public Property Impuesto As String
        Public Property Base As Decimal
        Public Property TasaOCuota As Decimal
        Public Property Tipo As String
        Public Property TipoFactor As String
        Public Property ClaveGuidDet As String
    End Class
End Namespace
